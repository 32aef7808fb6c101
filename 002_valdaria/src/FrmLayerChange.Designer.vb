<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmLayerChange
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents LabelLayers As System.Windows.Forms.Label
    Friend WithEvents ListBoxLayers As System.Windows.Forms.ListBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelLayers = New System.Windows.Forms.Label
        Me.ListBoxLayers = New System.Windows.Forms.ListBox
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LabelLayers
        '
        Me.LabelLayers.Location = New System.Drawing.Point(12, 9)
        Me.LabelLayers.Name = "LabelLayers"
        Me.LabelLayers.Size = New System.Drawing.Size(200, 16)
        Me.LabelLayers.TabIndex = 0
        Me.LabelLayers.Text = "変更先の画層"
        '
        'ListBoxLayers
        '
        Me.ListBoxLayers.Location = New System.Drawing.Point(12, 28)
        Me.ListBoxLayers.Name = "ListBoxLayers"
        Me.ListBoxLayers.Size = New System.Drawing.Size(216, 264)
        Me.ListBoxLayers.Sorted = True
        Me.ListBoxLayers.TabIndex = 1
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(12, 304)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(96, 24)
        Me.ButtonOK.TabIndex = 2
        Me.ButtonOK.Text = "O K"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(132, 304)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(96, 24)
        Me.ButtonCancel.TabIndex = 3
        Me.ButtonCancel.Text = "キャンセル"
        '
        'FrmLayerChange
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(240, 340)
        Me.Controls.Add(Me.LabelLayers)
        Me.Controls.Add(Me.ListBoxLayers)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmLayerChange"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "画層変更"
        Me.ResumeLayout(False)

    End Sub
End Class
