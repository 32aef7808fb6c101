<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSetScaleViewports
    Inherits System.Windows.Forms.Form

    'Form は dispose をオーバーライドしてコンポーネントのリストをクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonSelect = New System.Windows.Forms.Button()
        Me.ComboBoxScl = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LabelScl = New System.Windows.Forms.Label()
        Me.TextBoxScl = New System.Windows.Forms.TextBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(130, 105)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(113, 21)
        Me.ButtonCancel.TabIndex = 25
        Me.ButtonCancel.Text = "キャンセル"
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(14, 105)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(113, 21)
        Me.ButtonOK.TabIndex = 24
        Me.ButtonOK.Text = "O K"
        '
        'ButtonSelect
        '
        Me.ButtonSelect.Location = New System.Drawing.Point(14, 76)
        Me.ButtonSelect.Name = "ButtonSelect"
        Me.ButtonSelect.Size = New System.Drawing.Size(229, 23)
        Me.ButtonSelect.TabIndex = 26
        Me.ButtonSelect.Text = "ビューポートを選択"
        Me.ButtonSelect.UseVisualStyleBackColor = True
        '
        'ComboBoxScl
        '
        Me.ComboBoxScl.FormattingEnabled = True
        Me.ComboBoxScl.Location = New System.Drawing.Point(101, 18)
        Me.ComboBoxScl.Name = "ComboBoxScl"
        Me.ComboBoxScl.Size = New System.Drawing.Size(80, 20)
        Me.ComboBoxScl.TabIndex = 28
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 12)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "ビューポート尺度 :"
        '
        'LabelScl
        '
        Me.LabelScl.AutoSize = True
        Me.LabelScl.Enabled = False
        Me.LabelScl.Location = New System.Drawing.Point(187, 21)
        Me.LabelScl.Name = "LabelScl"
        Me.LabelScl.Size = New System.Drawing.Size(23, 12)
        Me.LabelScl.TabIndex = 30
        Me.LabelScl.Text = "1／"
        '
        'TextBoxScl
        '
        Me.TextBoxScl.Enabled = False
        Me.TextBoxScl.Location = New System.Drawing.Point(210, 18)
        Me.TextBoxScl.Name = "TextBoxScl"
        Me.TextBoxScl.Size = New System.Drawing.Size(33, 19)
        Me.TextBoxScl.TabIndex = 31
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(101, 44)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(83, 16)
        Me.CheckBox2.TabIndex = 32
        Me.CheckBox2.Text = "ビューをロック"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'FrmSetScaleViewports
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(260, 131)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.TextBoxScl)
        Me.Controls.Add(Me.LabelScl)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboBoxScl)
        Me.Controls.Add(Me.ButtonSelect)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSetScaleViewports"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "ビューポート尺度設定"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonSelect As System.Windows.Forms.Button
    Friend WithEvents ComboBoxScl As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LabelScl As System.Windows.Forms.Label
    Friend WithEvents TextBoxScl As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
End Class
