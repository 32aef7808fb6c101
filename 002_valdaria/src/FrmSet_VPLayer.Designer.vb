<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSet_VPLayer
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CommandButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonReverse As System.Windows.Forms.Button
    Friend WithEvents CommandButtonOK As System.Windows.Forms.Button

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.Label1 = New System.Windows.Forms.Label
        Me.CommandButtonCancel = New System.Windows.Forms.Button
        Me.CommandButtonOK = New System.Windows.Forms.Button
        Me.ButtonReverse = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.CheckBoxes = True
        Me.ListView1.Location = New System.Drawing.Point(16, 40)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(216, 296)
        Me.ListView1.TabIndex = 3
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "ビューポート"
        '
        'CommandButtonCancel
        '
        Me.CommandButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CommandButtonCancel.Location = New System.Drawing.Point(135, 344)
        Me.CommandButtonCancel.Name = "CommandButtonCancel"
        Me.CommandButtonCancel.Size = New System.Drawing.Size(96, 24)
        Me.CommandButtonCancel.TabIndex = 1
        Me.CommandButtonCancel.Text = "キャンセル"
        '
        'CommandButtonOK
        '
        Me.CommandButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CommandButtonOK.Location = New System.Drawing.Point(15, 344)
        Me.CommandButtonOK.Name = "CommandButtonOK"
        Me.CommandButtonOK.Size = New System.Drawing.Size(96, 24)
        Me.CommandButtonOK.TabIndex = 0
        Me.CommandButtonOK.Text = "O K"
        '
        'ButtonReverse
        '
        Me.ButtonReverse.Location = New System.Drawing.Point(135, 9)
        Me.ButtonReverse.Name = "ButtonReverse"
        Me.ButtonReverse.Size = New System.Drawing.Size(96, 23)
        Me.ButtonReverse.TabIndex = 4
        Me.ButtonReverse.Text = "画層選択を反転"
        Me.ButtonReverse.UseVisualStyleBackColor = True
        '
        'FrmSet_VPLayer
        '
        Me.AcceptButton = Me.CommandButtonOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.CommandButtonCancel
        Me.ClientSize = New System.Drawing.Size(246, 376)
        Me.Controls.Add(Me.ButtonReverse)
        Me.Controls.Add(Me.CommandButtonCancel)
        Me.Controls.Add(Me.CommandButtonOK)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ListView1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSet_VPLayer"
        Me.ShowInTaskbar = False
        Me.Text = "フリーズ画層を指定"
        Me.ResumeLayout(False)

    End Sub

End Class
