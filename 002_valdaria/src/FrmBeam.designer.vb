<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBeam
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmBeam))
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.TextBoxSL1 = New System.Windows.Forms.TextBox
        Me.TextBoxSL = New System.Windows.Forms.TextBox
        Me.TextBoxW = New System.Windows.Forms.TextBox
        Me.TextBoxSR1 = New System.Windows.Forms.TextBox
        Me.TextBoxXL = New System.Windows.Forms.TextBox
        Me.TextBoxXR = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.PictureBoxSunpo = New System.Windows.Forms.PictureBox
        Me.CheckDimL = New System.Windows.Forms.CheckBox
        Me.CheckDimD = New System.Windows.Forms.CheckBox
        Me.CheckDimR = New System.Windows.Forms.CheckBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.CheckBoxLyr = New System.Windows.Forms.CheckBox
        Me.ComboBoxLyr = New System.Windows.Forms.ComboBox
        Me.LabelL1 = New System.Windows.Forms.Label
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.TextBoxH = New System.Windows.Forms.TextBox
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.TextBoxSR = New System.Windows.Forms.TextBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.ComboBoxLyr2 = New System.Windows.Forms.ComboBox
        Me.LabelL2 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBoxSunpo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(247, 183)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(90, 16)
        Me.CheckBox1.TabIndex = 14
        Me.CheckBox1.Text = "連続して作図"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'TextBoxSL1
        '
        Me.TextBoxSL1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxSL1.Location = New System.Drawing.Point(21, 182)
        Me.TextBoxSL1.Name = "TextBoxSL1"
        Me.TextBoxSL1.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxSL1.TabIndex = 6
        Me.TextBoxSL1.Text = "0"
        Me.TextBoxSL1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxSL
        '
        Me.TextBoxSL.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxSL.Location = New System.Drawing.Point(5, 62)
        Me.TextBoxSL.Name = "TextBoxSL"
        Me.TextBoxSL.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxSL.TabIndex = 5
        Me.TextBoxSL.Text = "0"
        Me.TextBoxSL.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxW
        '
        Me.TextBoxW.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxW.Location = New System.Drawing.Point(77, 182)
        Me.TextBoxW.Name = "TextBoxW"
        Me.TextBoxW.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxW.TabIndex = 1
        Me.TextBoxW.Text = "0"
        Me.TextBoxW.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxSR1
        '
        Me.TextBoxSR1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxSR1.Location = New System.Drawing.Point(131, 182)
        Me.TextBoxSR1.Name = "TextBoxSR1"
        Me.TextBoxSR1.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxSR1.TabIndex = 8
        Me.TextBoxSR1.Text = "0"
        Me.TextBoxSR1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxXL
        '
        Me.TextBoxXL.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxXL.Location = New System.Drawing.Point(54, 13)
        Me.TextBoxXL.Name = "TextBoxXL"
        Me.TextBoxXL.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxXL.TabIndex = 3
        Me.TextBoxXL.Text = "0"
        Me.TextBoxXL.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxXR
        '
        Me.TextBoxXR.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxXR.Location = New System.Drawing.Point(101, 13)
        Me.TextBoxXR.Name = "TextBoxXR"
        Me.TextBoxXR.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxXR.TabIndex = 4
        Me.TextBoxXR.Text = "0"
        Me.TextBoxXR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PictureBoxSunpo)
        Me.GroupBox1.Controls.Add(Me.CheckDimL)
        Me.GroupBox1.Controls.Add(Me.CheckDimD)
        Me.GroupBox1.Controls.Add(Me.CheckDimR)
        Me.GroupBox1.Location = New System.Drawing.Point(332, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(93, 81)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "寸法"
        '
        'PictureBoxSunpo
        '
        Me.PictureBoxSunpo.Image = CType(resources.GetObject("PictureBoxSunpo.Image"), System.Drawing.Image)
        Me.PictureBoxSunpo.Location = New System.Drawing.Point(27, 18)
        Me.PictureBoxSunpo.Name = "PictureBoxSunpo"
        Me.PictureBoxSunpo.Size = New System.Drawing.Size(39, 36)
        Me.PictureBoxSunpo.TabIndex = 21
        Me.PictureBoxSunpo.TabStop = False
        '
        'CheckDimL
        '
        Me.CheckDimL.AutoSize = True
        Me.CheckDimL.Location = New System.Drawing.Point(9, 29)
        Me.CheckDimL.Name = "CheckDimL"
        Me.CheckDimL.Size = New System.Drawing.Size(15, 14)
        Me.CheckDimL.TabIndex = 0
        Me.CheckDimL.UseVisualStyleBackColor = True
        '
        'CheckDimD
        '
        Me.CheckDimD.AutoSize = True
        Me.CheckDimD.Location = New System.Drawing.Point(38, 60)
        Me.CheckDimD.Name = "CheckDimD"
        Me.CheckDimD.Size = New System.Drawing.Size(15, 14)
        Me.CheckDimD.TabIndex = 0
        Me.CheckDimD.UseVisualStyleBackColor = True
        '
        'CheckDimR
        '
        Me.CheckDimR.AutoSize = True
        Me.CheckDimR.Location = New System.Drawing.Point(70, 29)
        Me.CheckDimR.Name = "CheckDimR"
        Me.CheckDimR.Size = New System.Drawing.Size(15, 14)
        Me.CheckDimR.TabIndex = 0
        Me.CheckDimR.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.ComboBoxLyr2)
        Me.GroupBox6.Controls.Add(Me.LabelL2)
        Me.GroupBox6.Controls.Add(Me.CheckBoxLyr)
        Me.GroupBox6.Controls.Add(Me.ComboBoxLyr)
        Me.GroupBox6.Controls.Add(Me.LabelL1)
        Me.GroupBox6.Location = New System.Drawing.Point(233, 99)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(192, 78)
        Me.GroupBox6.TabIndex = 93
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "画層"
        '
        'CheckBoxLyr
        '
        Me.CheckBoxLyr.AutoSize = True
        Me.CheckBoxLyr.Location = New System.Drawing.Point(57, 0)
        Me.CheckBoxLyr.Name = "CheckBoxLyr"
        Me.CheckBoxLyr.Size = New System.Drawing.Size(106, 16)
        Me.CheckBoxLyr.TabIndex = 9
        Me.CheckBoxLyr.Text = "現在画層で作図"
        Me.CheckBoxLyr.UseVisualStyleBackColor = True
        '
        'ComboBoxLyr
        '
        Me.ComboBoxLyr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLyr.FormattingEnabled = True
        Me.ComboBoxLyr.Location = New System.Drawing.Point(57, 22)
        Me.ComboBoxLyr.Name = "ComboBoxLyr"
        Me.ComboBoxLyr.Size = New System.Drawing.Size(127, 20)
        Me.ComboBoxLyr.Sorted = True
        Me.ComboBoxLyr.TabIndex = 10
        '
        'LabelL1
        '
        Me.LabelL1.AutoSize = True
        Me.LabelL1.Location = New System.Drawing.Point(12, 26)
        Me.LabelL1.Name = "LabelL1"
        Me.LabelL1.Size = New System.Drawing.Size(17, 12)
        Me.LabelL1.TabIndex = 0
        Me.LabelL1.Text = "梁"
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Checked = True
        Me.RadioButton2.Location = New System.Drawing.Point(16, 47)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(69, 16)
        Me.RadioButton2.TabIndex = 90
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "梁とスラブ"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(16, 25)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(56, 16)
        Me.RadioButton1.TabIndex = 89
        Me.RadioButton1.Text = "梁のみ"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'TextBoxH
        '
        Me.TextBoxH.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxH.Location = New System.Drawing.Point(165, 101)
        Me.TextBoxH.Name = "TextBoxH"
        Me.TextBoxH.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxH.TabIndex = 2
        Me.TextBoxH.Text = "0"
        Me.TextBoxH.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(331, 205)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(89, 24)
        Me.ButtonCancel.TabIndex = 109
        Me.ButtonCancel.Text = "キャンセル"
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.Location = New System.Drawing.Point(239, 205)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(89, 24)
        Me.ButtonOK.TabIndex = 108
        Me.ButtonOK.Text = "O K"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.TextBoxSR)
        Me.GroupBox3.Controls.Add(Me.TextBoxXL)
        Me.GroupBox3.Controls.Add(Me.TextBoxH)
        Me.GroupBox3.Controls.Add(Me.TextBoxXR)
        Me.GroupBox3.Controls.Add(Me.TextBoxSL1)
        Me.GroupBox3.Controls.Add(Me.TextBoxSR1)
        Me.GroupBox3.Controls.Add(Me.TextBoxSL)
        Me.GroupBox3.Controls.Add(Me.TextBoxW)
        Me.GroupBox3.Controls.Add(Me.PictureBox1)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(215, 217)
        Me.GroupBox3.TabIndex = 110
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "梁形状"
        '
        'TextBoxSR
        '
        Me.TextBoxSR.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxSR.Location = New System.Drawing.Point(144, 62)
        Me.TextBoxSR.Name = "TextBoxSR"
        Me.TextBoxSR.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxSR.TabIndex = 7
        Me.TextBoxSR.Text = "0"
        Me.TextBoxSR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Beam1
        Me.PictureBox1.Location = New System.Drawing.Point(17, 34)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(179, 178)
        Me.PictureBox1.TabIndex = 102
        Me.PictureBox1.TabStop = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.RadioButton2)
        Me.GroupBox4.Controls.Add(Me.RadioButton1)
        Me.GroupBox4.Location = New System.Drawing.Point(233, 12)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(93, 81)
        Me.GroupBox4.TabIndex = 12
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "作図タイプ"
        '
        'ComboBoxLyr2
        '
        Me.ComboBoxLyr2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLyr2.FormattingEnabled = True
        Me.ComboBoxLyr2.Location = New System.Drawing.Point(57, 48)
        Me.ComboBoxLyr2.Name = "ComboBoxLyr2"
        Me.ComboBoxLyr2.Size = New System.Drawing.Size(127, 20)
        Me.ComboBoxLyr2.Sorted = True
        Me.ComboBoxLyr2.TabIndex = 15
        '
        'LabelL2
        '
        Me.LabelL2.AutoSize = True
        Me.LabelL2.Location = New System.Drawing.Point(14, 51)
        Me.LabelL2.Name = "LabelL2"
        Me.LabelL2.Size = New System.Drawing.Size(29, 12)
        Me.LabelL2.TabIndex = 14
        Me.LabelL2.Text = "破線"
        '
        'FrmBeam
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(432, 241)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox6)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmBeam"
        Me.Text = "梁作成"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBoxSunpo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxSL1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSL As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxW As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSR1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxXL As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxXR As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBoxSunpo As System.Windows.Forms.PictureBox
    Friend WithEvents CheckDimL As System.Windows.Forms.CheckBox
    Friend WithEvents CheckDimD As System.Windows.Forms.CheckBox
    Friend WithEvents CheckDimR As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxLyr As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxLyr As System.Windows.Forms.ComboBox
    Friend WithEvents LabelL1 As System.Windows.Forms.Label
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBoxH As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxSR As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxLyr2 As System.Windows.Forms.ComboBox
    Friend WithEvents LabelL2 As System.Windows.Forms.Label
End Class
