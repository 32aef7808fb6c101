<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmKoubai
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CheckBoxClyr = New System.Windows.Forms.CheckBox
        Me.ComboBoxLyr = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RadioButtonBR = New System.Windows.Forms.RadioButton
        Me.RadioButtonBL = New System.Windows.Forms.RadioButton
        Me.RadioButtonTR = New System.Windows.Forms.RadioButton
        Me.RadioButtonTL = New System.Windows.Forms.RadioButton
        Me.PictureBoxBR = New System.Windows.Forms.PictureBox
        Me.PictureBoxBL = New System.Windows.Forms.PictureBox
        Me.PictureBoxTR = New System.Windows.Forms.PictureBox
        Me.PictureBoxTL = New System.Windows.Forms.PictureBox
        Me.TextBoxRise = New System.Windows.Forms.TextBox
        Me.TextBoxBase = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBoxBR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxBL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxTR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxTL, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CheckBoxClyr
        '
        Me.CheckBoxClyr.AutoSize = True
        Me.CheckBoxClyr.Location = New System.Drawing.Point(86, 215)
        Me.CheckBoxClyr.Name = "CheckBoxClyr"
        Me.CheckBoxClyr.Size = New System.Drawing.Size(105, 16)
        Me.CheckBoxClyr.TabIndex = 40
        Me.CheckBoxClyr.Text = "現在画層に挿入"
        Me.CheckBoxClyr.UseVisualStyleBackColor = True
        '
        'ComboBoxLyr
        '
        Me.ComboBoxLyr.FormattingEnabled = True
        Me.ComboBoxLyr.Location = New System.Drawing.Point(19, 189)
        Me.ComboBoxLyr.Name = "ComboBoxLyr"
        Me.ComboBoxLyr.Size = New System.Drawing.Size(172, 20)
        Me.ComboBoxLyr.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 174)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 12)
        Me.Label2.TabIndex = 38
        Me.Label2.Text = "画層名 :"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(107, 237)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(84, 21)
        Me.ButtonCancel.TabIndex = 5
        Me.ButtonCancel.Text = "キャンセル"
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(19, 237)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(84, 21)
        Me.ButtonOK.TabIndex = 4
        Me.ButtonOK.Text = "O K"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButtonBR)
        Me.GroupBox1.Controls.Add(Me.RadioButtonBL)
        Me.GroupBox1.Controls.Add(Me.RadioButtonTR)
        Me.GroupBox1.Controls.Add(Me.RadioButtonTL)
        Me.GroupBox1.Controls.Add(Me.PictureBoxBR)
        Me.GroupBox1.Controls.Add(Me.PictureBoxBL)
        Me.GroupBox1.Controls.Add(Me.PictureBoxTR)
        Me.GroupBox1.Controls.Add(Me.PictureBoxTL)
        Me.GroupBox1.Location = New System.Drawing.Point(19, 37)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(172, 124)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "方向 : "
        '
        'RadioButtonBR
        '
        Me.RadioButtonBR.AutoSize = True
        Me.RadioButtonBR.Location = New System.Drawing.Point(93, 73)
        Me.RadioButtonBR.Name = "RadioButtonBR"
        Me.RadioButtonBR.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonBR.TabIndex = 3
        Me.RadioButtonBR.UseVisualStyleBackColor = True
        '
        'RadioButtonBL
        '
        Me.RadioButtonBL.AutoSize = True
        Me.RadioButtonBL.Location = New System.Drawing.Point(8, 73)
        Me.RadioButtonBL.Name = "RadioButtonBL"
        Me.RadioButtonBL.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonBL.TabIndex = 2
        Me.RadioButtonBL.UseVisualStyleBackColor = True
        '
        'RadioButtonTR
        '
        Me.RadioButtonTR.AutoSize = True
        Me.RadioButtonTR.Location = New System.Drawing.Point(93, 44)
        Me.RadioButtonTR.Name = "RadioButtonTR"
        Me.RadioButtonTR.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonTR.TabIndex = 1
        Me.RadioButtonTR.UseVisualStyleBackColor = True
        '
        'RadioButtonTL
        '
        Me.RadioButtonTL.AutoSize = True
        Me.RadioButtonTL.Checked = True
        Me.RadioButtonTL.Location = New System.Drawing.Point(8, 44)
        Me.RadioButtonTL.Name = "RadioButtonTL"
        Me.RadioButtonTL.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonTL.TabIndex = 0
        Me.RadioButtonTL.TabStop = True
        Me.RadioButtonTL.UseVisualStyleBackColor = True
        '
        'PictureBoxBR
        '
        Me.PictureBoxBR.Enabled = False
        Me.PictureBoxBR.Image = My.Resources.DeltaBR0
        Me.PictureBoxBR.Location = New System.Drawing.Point(93, 73)
        Me.PictureBoxBR.Name = "PictureBoxBR"
        Me.PictureBoxBR.Size = New System.Drawing.Size(69, 42)
        Me.PictureBoxBR.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBoxBR.TabIndex = 3
        Me.PictureBoxBR.TabStop = False
        '
        'PictureBoxBL
        '
        Me.PictureBoxBL.Enabled = False
        Me.PictureBoxBL.Image = My.Resources.DeltaBL0
        Me.PictureBoxBL.Location = New System.Drawing.Point(8, 73)
        Me.PictureBoxBL.Name = "PictureBoxBL"
        Me.PictureBoxBL.Size = New System.Drawing.Size(69, 42)
        Me.PictureBoxBL.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBoxBL.TabIndex = 2
        Me.PictureBoxBL.TabStop = False
        '
        'PictureBoxTR
        '
        Me.PictureBoxTR.Enabled = False
        Me.PictureBoxTR.Image = My.Resources.DeltaTR0
        Me.PictureBoxTR.Location = New System.Drawing.Point(93, 18)
        Me.PictureBoxTR.Name = "PictureBoxTR"
        Me.PictureBoxTR.Size = New System.Drawing.Size(69, 42)
        Me.PictureBoxTR.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBoxTR.TabIndex = 1
        Me.PictureBoxTR.TabStop = False
        '
        'PictureBoxTL
        '
        Me.PictureBoxTL.Image = My.Resources.DeltaTL
        Me.PictureBoxTL.Location = New System.Drawing.Point(8, 18)
        Me.PictureBoxTL.Name = "PictureBoxTL"
        Me.PictureBoxTL.Size = New System.Drawing.Size(69, 42)
        Me.PictureBoxTL.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBoxTL.TabIndex = 0
        Me.PictureBoxTL.TabStop = False
        '
        'TextBoxRise
        '
        Me.TextBoxRise.Location = New System.Drawing.Point(54, 12)
        Me.TextBoxRise.Name = "TextBoxRise"
        Me.TextBoxRise.Size = New System.Drawing.Size(27, 19)
        Me.TextBoxRise.TabIndex = 0
        Me.TextBoxRise.Text = "5"
        '
        'TextBoxBase
        '
        Me.TextBoxBase.Location = New System.Drawing.Point(141, 12)
        Me.TextBoxBase.Name = "TextBoxBase"
        Me.TextBoxBase.Size = New System.Drawing.Size(50, 19)
        Me.TextBoxBase.TabIndex = 1
        Me.TextBoxBase.Text = "10"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(31, 12)
        Me.Label1.TabIndex = 44
        Me.Label1.Text = "高さ :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(100, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 12)
        Me.Label3.TabIndex = 45
        Me.Label3.Text = "底辺 :"
        '
        'FrmKoubai
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(211, 268)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBoxBase)
        Me.Controls.Add(Me.TextBoxRise)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CheckBoxClyr)
        Me.Controls.Add(Me.ComboBoxLyr)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmKoubai"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "勾配記号"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBoxBR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxBL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxTR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxTL, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBoxClyr As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxLyr As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxRise As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxBase As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents RadioButtonTL As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBoxBR As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxBL As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxTR As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxTL As System.Windows.Forms.PictureBox
    Friend WithEvents RadioButtonTR As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonBR As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonBL As System.Windows.Forms.RadioButton
End Class
