<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmWall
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmWall))
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.ComboBoxLyr2 = New System.Windows.Forms.ComboBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.ComboBoxLyr = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.TextBoxW1 = New System.Windows.Forms.TextBox
        Me.TextBoxW = New System.Windows.Forms.TextBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.TextBoxW2 = New System.Windows.Forms.TextBox
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.TextBoxWD = New System.Windows.Forms.TextBox
        Me.CheckBoxTxt = New System.Windows.Forms.CheckBox
        Me.CheckBoxDim = New System.Windows.Forms.CheckBox
        Me.TextBoxKigo = New System.Windows.Forms.TextBox
        Me.TextBoxWU = New System.Windows.Forms.TextBox
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox6.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.ComboBoxLyr2)
        Me.GroupBox6.Controls.Add(Me.Label11)
        Me.GroupBox6.Controls.Add(Me.ComboBoxLyr)
        Me.GroupBox6.Controls.Add(Me.Label9)
        Me.GroupBox6.Location = New System.Drawing.Point(12, 123)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(187, 67)
        Me.GroupBox6.TabIndex = 24
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "画層"
        '
        'ComboBoxLyr2
        '
        Me.ComboBoxLyr2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLyr2.FormattingEnabled = True
        Me.ComboBoxLyr2.Location = New System.Drawing.Point(50, 40)
        Me.ComboBoxLyr2.Name = "ComboBoxLyr2"
        Me.ComboBoxLyr2.Size = New System.Drawing.Size(127, 20)
        Me.ComboBoxLyr2.Sorted = True
        Me.ComboBoxLyr2.TabIndex = 16
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(12, 43)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(29, 12)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "破線"
        '
        'ComboBoxLyr
        '
        Me.ComboBoxLyr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLyr.FormattingEnabled = True
        Me.ComboBoxLyr.Location = New System.Drawing.Point(50, 17)
        Me.ComboBoxLyr.Name = "ComboBoxLyr"
        Me.ComboBoxLyr.Size = New System.Drawing.Size(127, 20)
        Me.ComboBoxLyr.Sorted = True
        Me.ComboBoxLyr.TabIndex = 15
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 20)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 12)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "外側"
        '
        'TextBoxW1
        '
        Me.TextBoxW1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxW1.Location = New System.Drawing.Point(210, 17)
        Me.TextBoxW1.Name = "TextBoxW1"
        Me.TextBoxW1.Size = New System.Drawing.Size(56, 19)
        Me.TextBoxW1.TabIndex = 23
        Me.TextBoxW1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxW
        '
        Me.TextBoxW.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxW.Location = New System.Drawing.Point(210, 45)
        Me.TextBoxW.Name = "TextBoxW"
        Me.TextBoxW.Size = New System.Drawing.Size(56, 19)
        Me.TextBoxW.TabIndex = 22
        Me.TextBoxW.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(6, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(215, 88)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 18
        Me.PictureBox1.TabStop = False
        '
        'TextBoxW2
        '
        Me.TextBoxW2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxW2.Location = New System.Drawing.Point(210, 73)
        Me.TextBoxW2.Name = "TextBoxW2"
        Me.TextBoxW2.Size = New System.Drawing.Size(56, 19)
        Me.TextBoxW2.TabIndex = 21
        Me.TextBoxW2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(205, 196)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(89, 24)
        Me.ButtonCancel.TabIndex = 20
        Me.ButtonCancel.Text = "キャンセル"
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.Location = New System.Drawing.Point(113, 196)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(89, 24)
        Me.ButtonOK.TabIndex = 19
        Me.ButtonOK.Text = "O K"
        '
        'TextBoxWD
        '
        Me.TextBoxWD.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxWD.Location = New System.Drawing.Point(65, 58)
        Me.TextBoxWD.Name = "TextBoxWD"
        Me.TextBoxWD.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxWD.TabIndex = 25
        Me.TextBoxWD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CheckBoxTxt
        '
        Me.CheckBoxTxt.AutoSize = True
        Me.CheckBoxTxt.Location = New System.Drawing.Point(205, 127)
        Me.CheckBoxTxt.Name = "CheckBoxTxt"
        Me.CheckBoxTxt.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxTxt.TabIndex = 17
        Me.CheckBoxTxt.Text = "記号記入"
        Me.CheckBoxTxt.UseVisualStyleBackColor = True
        '
        'CheckBoxDim
        '
        Me.CheckBoxDim.AutoSize = True
        Me.CheckBoxDim.Location = New System.Drawing.Point(206, 172)
        Me.CheckBoxDim.Name = "CheckBoxDim"
        Me.CheckBoxDim.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxDim.TabIndex = 17
        Me.CheckBoxDim.Text = "寸法記入"
        Me.CheckBoxDim.UseVisualStyleBackColor = True
        '
        'TextBoxKigo
        '
        Me.TextBoxKigo.Enabled = False
        Me.TextBoxKigo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxKigo.Location = New System.Drawing.Point(206, 149)
        Me.TextBoxKigo.Name = "TextBoxKigo"
        Me.TextBoxKigo.Size = New System.Drawing.Size(72, 19)
        Me.TextBoxKigo.TabIndex = 21
        '
        'TextBoxWU
        '
        Me.TextBoxWU.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxWU.Location = New System.Drawing.Point(65, 33)
        Me.TextBoxWU.Name = "TextBoxWU"
        Me.TextBoxWU.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxWU.TabIndex = 25
        Me.TextBoxWU.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(17, 49)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(14, 13)
        Me.RadioButton1.TabIndex = 26
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(174, 49)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(14, 13)
        Me.RadioButton2.TabIndex = 26
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 12)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "始点"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TextBoxWD)
        Me.GroupBox1.Controls.Add(Me.TextBoxWU)
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Controls.Add(Me.TextBoxW2)
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Controls.Add(Me.TextBoxW)
        Me.GroupBox1.Controls.Add(Me.TextBoxW1)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(277, 105)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "壁形状"
        '
        'FrmWall
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(304, 229)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CheckBoxDim)
        Me.Controls.Add(Me.CheckBoxTxt)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.TextBoxKigo)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmWall"
        Me.Text = "壁作図"
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBoxLyr2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxLyr As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBoxW1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxW As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBoxW2 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents TextBoxWD As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxTxt As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDim As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxKigo As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxWU As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
End Class
