<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmColumn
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmColumn))
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.TextBoxXL = New System.Windows.Forms.TextBox
        Me.TextBoxX = New System.Windows.Forms.TextBox
        Me.TextBoxXR = New System.Windows.Forms.TextBox
        Me.TextBoxYU = New System.Windows.Forms.TextBox
        Me.TextBoxY = New System.Windows.Forms.TextBox
        Me.TextBoxYD = New System.Windows.Forms.TextBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.TextBoxX1 = New System.Windows.Forms.TextBox
        Me.TextBoxY1 = New System.Windows.Forms.TextBox
        Me.CheckBoxLyr = New System.Windows.Forms.CheckBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.ComboBoxLyr2 = New System.Windows.Forms.ComboBox
        Me.LabelL2 = New System.Windows.Forms.Label
        Me.ComboBoxLyr = New System.Windows.Forms.ComboBox
        Me.LabelL1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.PictureBoxSunpo = New System.Windows.Forms.PictureBox
        Me.CheckDimL = New System.Windows.Forms.CheckBox
        Me.CheckDimD = New System.Windows.Forms.CheckBox
        Me.CheckDimR = New System.Windows.Forms.CheckBox
        Me.CheckDimU = New System.Windows.Forms.CheckBox
        Me.CheckBoxDraw = New System.Windows.Forms.CheckBox
        Me.TextBoxX2 = New System.Windows.Forms.TextBox
        Me.TextBoxY2 = New System.Windows.Forms.TextBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBoxSunpo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(360, 268)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(89, 24)
        Me.ButtonCancel.TabIndex = 5
        Me.ButtonCancel.Text = "キャンセル"
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.Location = New System.Drawing.Point(268, 268)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(89, 24)
        Me.ButtonOK.TabIndex = 4
        Me.ButtonOK.Text = "O K"
        '
        'TextBoxXL
        '
        Me.TextBoxXL.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxXL.Location = New System.Drawing.Point(58, 59)
        Me.TextBoxXL.Name = "TextBoxXL"
        Me.TextBoxXL.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxXL.TabIndex = 7
        Me.TextBoxXL.Text = "0"
        Me.TextBoxXL.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxX
        '
        Me.TextBoxX.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxX.Location = New System.Drawing.Point(105, 59)
        Me.TextBoxX.Name = "TextBoxX"
        Me.TextBoxX.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxX.TabIndex = 1
        Me.TextBoxX.Text = "0"
        Me.TextBoxX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxXR
        '
        Me.TextBoxXR.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxXR.Location = New System.Drawing.Point(152, 59)
        Me.TextBoxXR.Name = "TextBoxXR"
        Me.TextBoxXR.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxXR.TabIndex = 8
        Me.TextBoxXR.Text = "0"
        Me.TextBoxXR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxYU
        '
        Me.TextBoxYU.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxYU.Location = New System.Drawing.Point(208, 100)
        Me.TextBoxYU.Name = "TextBoxYU"
        Me.TextBoxYU.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxYU.TabIndex = 9
        Me.TextBoxYU.Text = "0"
        Me.TextBoxYU.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxY
        '
        Me.TextBoxY.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxY.Location = New System.Drawing.Point(208, 150)
        Me.TextBoxY.Name = "TextBoxY"
        Me.TextBoxY.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxY.TabIndex = 2
        Me.TextBoxY.Text = "0"
        Me.TextBoxY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxYD
        '
        Me.TextBoxYD.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxYD.Location = New System.Drawing.Point(208, 193)
        Me.TextBoxYD.Name = "TextBoxYD"
        Me.TextBoxYD.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxYD.TabIndex = 10
        Me.TextBoxYD.Text = "0"
        Me.TextBoxYD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(440, 250)
        Me.TabControl1.TabIndex = 7
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.GroupBox4)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(432, 224)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "角柱"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.PictureBox1)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(231, 206)
        Me.GroupBox4.TabIndex = 24
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "柱形状"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.ColumnR1
        Me.PictureBox1.Location = New System.Drawing.Point(15, 36)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(176, 166)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.GroupBox7)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(432, 224)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "円柱"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.PictureBox2)
        Me.GroupBox7.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(233, 210)
        Me.GroupBox7.TabIndex = 26
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "柱形状"
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(15, 36)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(168, 165)
        Me.PictureBox2.TabIndex = 25
        Me.PictureBox2.TabStop = False
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(15, 26)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(56, 16)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.Text = "柱のみ"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Checked = True
        Me.RadioButton2.Location = New System.Drawing.Point(15, 48)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(47, 16)
        Me.RadioButton2.TabIndex = 0
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "破線"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'TextBoxX1
        '
        Me.TextBoxX1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxX1.Location = New System.Drawing.Point(85, 216)
        Me.TextBoxX1.Name = "TextBoxX1"
        Me.TextBoxX1.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxX1.TabIndex = 3
        Me.TextBoxX1.Text = "0"
        Me.TextBoxX1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxY1
        '
        Me.TextBoxY1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxY1.Location = New System.Drawing.Point(29, 171)
        Me.TextBoxY1.Name = "TextBoxY1"
        Me.TextBoxY1.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxY1.TabIndex = 5
        Me.TextBoxY1.Text = "0"
        Me.TextBoxY1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CheckBoxLyr
        '
        Me.CheckBoxLyr.AutoSize = True
        Me.CheckBoxLyr.Location = New System.Drawing.Point(55, 0)
        Me.CheckBoxLyr.Name = "CheckBoxLyr"
        Me.CheckBoxLyr.Size = New System.Drawing.Size(106, 16)
        Me.CheckBoxLyr.TabIndex = 11
        Me.CheckBoxLyr.Text = "現在画層で作図"
        Me.CheckBoxLyr.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.CheckBoxLyr)
        Me.GroupBox6.Controls.Add(Me.ComboBoxLyr2)
        Me.GroupBox6.Controls.Add(Me.LabelL2)
        Me.GroupBox6.Controls.Add(Me.ComboBoxLyr)
        Me.GroupBox6.Controls.Add(Me.LabelL1)
        Me.GroupBox6.Location = New System.Drawing.Point(259, 140)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(180, 75)
        Me.GroupBox6.TabIndex = 17
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "画層"
        '
        'ComboBoxLyr2
        '
        Me.ComboBoxLyr2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLyr2.FormattingEnabled = True
        Me.ComboBoxLyr2.Location = New System.Drawing.Point(55, 46)
        Me.ComboBoxLyr2.Name = "ComboBoxLyr2"
        Me.ComboBoxLyr2.Size = New System.Drawing.Size(118, 20)
        Me.ComboBoxLyr2.Sorted = True
        Me.ComboBoxLyr2.TabIndex = 13
        '
        'LabelL2
        '
        Me.LabelL2.AutoSize = True
        Me.LabelL2.Location = New System.Drawing.Point(12, 49)
        Me.LabelL2.Name = "LabelL2"
        Me.LabelL2.Size = New System.Drawing.Size(35, 12)
        Me.LabelL2.TabIndex = 0
        Me.LabelL2.Text = "画層2"
        '
        'ComboBoxLyr
        '
        Me.ComboBoxLyr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLyr.FormattingEnabled = True
        Me.ComboBoxLyr.Location = New System.Drawing.Point(55, 23)
        Me.ComboBoxLyr.Name = "ComboBoxLyr"
        Me.ComboBoxLyr.Size = New System.Drawing.Size(118, 20)
        Me.ComboBoxLyr.Sorted = True
        Me.ComboBoxLyr.TabIndex = 12
        '
        'LabelL1
        '
        Me.LabelL1.AutoSize = True
        Me.LabelL1.Location = New System.Drawing.Point(12, 26)
        Me.LabelL1.Name = "LabelL1"
        Me.LabelL1.Size = New System.Drawing.Size(17, 12)
        Me.LabelL1.TabIndex = 0
        Me.LabelL1.Text = "柱"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PictureBoxSunpo)
        Me.GroupBox1.Controls.Add(Me.CheckDimL)
        Me.GroupBox1.Controls.Add(Me.CheckDimD)
        Me.GroupBox1.Controls.Add(Me.CheckDimR)
        Me.GroupBox1.Controls.Add(Me.CheckDimU)
        Me.GroupBox1.Location = New System.Drawing.Point(339, 42)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(100, 91)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "寸法"
        '
        'PictureBoxSunpo
        '
        Me.PictureBoxSunpo.Image = CType(resources.GetObject("PictureBoxSunpo.Image"), System.Drawing.Image)
        Me.PictureBoxSunpo.Location = New System.Drawing.Point(33, 28)
        Me.PictureBoxSunpo.Name = "PictureBoxSunpo"
        Me.PictureBoxSunpo.Size = New System.Drawing.Size(39, 36)
        Me.PictureBoxSunpo.TabIndex = 21
        Me.PictureBoxSunpo.TabStop = False
        '
        'CheckDimL
        '
        Me.CheckDimL.AutoSize = True
        Me.CheckDimL.Location = New System.Drawing.Point(14, 39)
        Me.CheckDimL.Name = "CheckDimL"
        Me.CheckDimL.Size = New System.Drawing.Size(15, 14)
        Me.CheckDimL.TabIndex = 0
        Me.CheckDimL.UseVisualStyleBackColor = True
        '
        'CheckDimD
        '
        Me.CheckDimD.AutoSize = True
        Me.CheckDimD.Location = New System.Drawing.Point(45, 67)
        Me.CheckDimD.Name = "CheckDimD"
        Me.CheckDimD.Size = New System.Drawing.Size(15, 14)
        Me.CheckDimD.TabIndex = 0
        Me.CheckDimD.UseVisualStyleBackColor = True
        '
        'CheckDimR
        '
        Me.CheckDimR.AutoSize = True
        Me.CheckDimR.Location = New System.Drawing.Point(76, 39)
        Me.CheckDimR.Name = "CheckDimR"
        Me.CheckDimR.Size = New System.Drawing.Size(15, 14)
        Me.CheckDimR.TabIndex = 0
        Me.CheckDimR.UseVisualStyleBackColor = True
        '
        'CheckDimU
        '
        Me.CheckDimU.AutoSize = True
        Me.CheckDimU.Location = New System.Drawing.Point(45, 12)
        Me.CheckDimU.Name = "CheckDimU"
        Me.CheckDimU.Size = New System.Drawing.Size(15, 14)
        Me.CheckDimU.TabIndex = 0
        Me.CheckDimU.UseVisualStyleBackColor = True
        '
        'CheckBoxDraw
        '
        Me.CheckBoxDraw.AutoSize = True
        Me.CheckBoxDraw.Location = New System.Drawing.Point(273, 226)
        Me.CheckBoxDraw.Name = "CheckBoxDraw"
        Me.CheckBoxDraw.Size = New System.Drawing.Size(90, 16)
        Me.CheckBoxDraw.TabIndex = 17
        Me.CheckBoxDraw.Text = "連続して作図"
        Me.CheckBoxDraw.UseVisualStyleBackColor = True
        '
        'TextBoxX2
        '
        Me.TextBoxX2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxX2.Location = New System.Drawing.Point(129, 216)
        Me.TextBoxX2.Name = "TextBoxX2"
        Me.TextBoxX2.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxX2.TabIndex = 4
        Me.TextBoxX2.Text = "0"
        Me.TextBoxX2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxY2
        '
        Me.TextBoxY2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxY2.Location = New System.Drawing.Point(28, 127)
        Me.TextBoxY2.Name = "TextBoxY2"
        Me.TextBoxY2.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxY2.TabIndex = 6
        Me.TextBoxY2.Text = "0"
        Me.TextBoxY2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.RadioButton2)
        Me.GroupBox5.Controls.Add(Me.RadioButton1)
        Me.GroupBox5.Location = New System.Drawing.Point(259, 42)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(76, 91)
        Me.GroupBox5.TabIndex = 15
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "作図タイプ"
        '
        'FrmColumn
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(461, 304)
        Me.Controls.Add(Me.TextBoxY)
        Me.Controls.Add(Me.TextBoxYD)
        Me.Controls.Add(Me.TextBoxYU)
        Me.Controls.Add(Me.TextBoxXR)
        Me.Controls.Add(Me.TextBoxX)
        Me.Controls.Add(Me.TextBoxXL)
        Me.Controls.Add(Me.TextBoxX1)
        Me.Controls.Add(Me.TextBoxY2)
        Me.Controls.Add(Me.TextBoxX2)
        Me.Controls.Add(Me.TextBoxY1)
        Me.Controls.Add(Me.CheckBoxDraw)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmColumn"
        Me.Text = "柱作図"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBoxSunpo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents TextBoxXL As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxX As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxXR As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxYU As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxY As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxYD As System.Windows.Forms.TextBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBoxX1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxY1 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxLyr As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBoxLyr2 As System.Windows.Forms.ComboBox
    Friend WithEvents LabelL2 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxLyr As System.Windows.Forms.ComboBox
    Friend WithEvents LabelL1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckDimL As System.Windows.Forms.CheckBox
    Friend WithEvents CheckDimD As System.Windows.Forms.CheckBox
    Friend WithEvents CheckDimR As System.Windows.Forms.CheckBox
    Friend WithEvents CheckDimU As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBoxSunpo As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents CheckBoxDraw As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxX2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxY2 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
End Class
