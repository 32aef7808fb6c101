<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmRectan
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
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.TextBoxY = New System.Windows.Forms.TextBox
        Me.TextBoxX = New System.Windows.Forms.TextBox
        Me.TextBoxX2 = New System.Windows.Forms.TextBox
        Me.TextBoxY2 = New System.Windows.Forms.TextBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.RadioButtonAH = New System.Windows.Forms.RadioButton
        Me.RadioButtonAW = New System.Windows.Forms.RadioButton
        Me.TextBoxArea = New System.Windows.Forms.TextBox
        Me.CheckBoxArea = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RadioButtonCM = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.RadioButtonRM = New System.Windows.Forms.RadioButton
        Me.RadioButtonLM = New System.Windows.Forms.RadioButton
        Me.RadioButtonCB = New System.Windows.Forms.RadioButton
        Me.RadioButtonLT = New System.Windows.Forms.RadioButton
        Me.RadioButtonCT = New System.Windows.Forms.RadioButton
        Me.RadioButtonLB = New System.Windows.Forms.RadioButton
        Me.RadioButtonRB = New System.Windows.Forms.RadioButton
        Me.RadioButtonRT = New System.Windows.Forms.RadioButton
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.LabelL1 = New System.Windows.Forms.Label
        Me.CheckBoxLyr = New System.Windows.Forms.CheckBox
        Me.ComboBoxLyr = New System.Windows.Forms.ComboBox
        Me.CheckBoxDraw = New System.Windows.Forms.CheckBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.RadioButtonSq = New System.Windows.Forms.RadioButton
        Me.RadioButtonRc = New System.Windows.Forms.RadioButton
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(344, 235)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(89, 24)
        Me.ButtonCancel.TabIndex = 7
        Me.ButtonCancel.Text = "キャンセル"
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.Location = New System.Drawing.Point(252, 235)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(89, 24)
        Me.ButtonOK.TabIndex = 6
        Me.ButtonOK.Text = "O K"
        '
        'TextBoxY
        '
        Me.TextBoxY.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxY.Location = New System.Drawing.Point(180, 104)
        Me.TextBoxY.Name = "TextBoxY"
        Me.TextBoxY.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxY.TabIndex = 10
        Me.TextBoxY.Text = "0"
        Me.TextBoxY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxX
        '
        Me.TextBoxX.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxX.Location = New System.Drawing.Point(88, 13)
        Me.TextBoxX.Name = "TextBoxX"
        Me.TextBoxX.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxX.TabIndex = 8
        Me.TextBoxX.Text = "0"
        Me.TextBoxX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxX2
        '
        Me.TextBoxX2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxX2.Location = New System.Drawing.Point(63, 171)
        Me.TextBoxX2.Name = "TextBoxX2"
        Me.TextBoxX2.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxX2.TabIndex = 11
        Me.TextBoxX2.Text = "0"
        Me.TextBoxX2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxY2
        '
        Me.TextBoxY2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxY2.Location = New System.Drawing.Point(9, 130)
        Me.TextBoxY2.Name = "TextBoxY2"
        Me.TextBoxY2.Size = New System.Drawing.Size(41, 19)
        Me.TextBoxY2.TabIndex = 12
        Me.TextBoxY2.Text = "0"
        Me.TextBoxY2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.RadioButtonAH)
        Me.GroupBox6.Controls.Add(Me.RadioButtonAW)
        Me.GroupBox6.Controls.Add(Me.TextBoxArea)
        Me.GroupBox6.Controls.Add(Me.CheckBoxArea)
        Me.GroupBox6.Location = New System.Drawing.Point(249, 62)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(184, 70)
        Me.GroupBox6.TabIndex = 18
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "オプション"
        '
        'RadioButtonAH
        '
        Me.RadioButtonAH.AutoSize = True
        Me.RadioButtonAH.Checked = True
        Me.RadioButtonAH.Enabled = False
        Me.RadioButtonAH.Location = New System.Drawing.Point(125, 43)
        Me.RadioButtonAH.Name = "RadioButtonAH"
        Me.RadioButtonAH.Size = New System.Drawing.Size(43, 16)
        Me.RadioButtonAH.TabIndex = 22
        Me.RadioButtonAH.TabStop = True
        Me.RadioButtonAH.Text = "高さ"
        Me.RadioButtonAH.UseVisualStyleBackColor = True
        '
        'RadioButtonAW
        '
        Me.RadioButtonAW.AutoSize = True
        Me.RadioButtonAW.Enabled = False
        Me.RadioButtonAW.Location = New System.Drawing.Point(125, 21)
        Me.RadioButtonAW.Name = "RadioButtonAW"
        Me.RadioButtonAW.Size = New System.Drawing.Size(35, 16)
        Me.RadioButtonAW.TabIndex = 21
        Me.RadioButtonAW.Text = "幅"
        Me.RadioButtonAW.UseVisualStyleBackColor = True
        '
        'TextBoxArea
        '
        Me.TextBoxArea.Enabled = False
        Me.TextBoxArea.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxArea.Location = New System.Drawing.Point(17, 42)
        Me.TextBoxArea.Name = "TextBoxArea"
        Me.TextBoxArea.Size = New System.Drawing.Size(92, 19)
        Me.TextBoxArea.TabIndex = 20
        Me.TextBoxArea.Text = "0"
        Me.TextBoxArea.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CheckBoxArea
        '
        Me.CheckBoxArea.AutoSize = True
        Me.CheckBoxArea.Location = New System.Drawing.Point(17, 21)
        Me.CheckBoxArea.Name = "CheckBoxArea"
        Me.CheckBoxArea.Size = New System.Drawing.Size(81, 16)
        Me.CheckBoxArea.TabIndex = 11
        Me.CheckBoxArea.Text = "面積を指定"
        Me.CheckBoxArea.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBoxY2)
        Me.GroupBox1.Controls.Add(Me.TextBoxY)
        Me.GroupBox1.Controls.Add(Me.TextBoxX2)
        Me.GroupBox1.Controls.Add(Me.TextBoxX)
        Me.GroupBox1.Controls.Add(Me.RadioButtonCM)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.RadioButtonRM)
        Me.GroupBox1.Controls.Add(Me.RadioButtonLM)
        Me.GroupBox1.Controls.Add(Me.RadioButtonCB)
        Me.GroupBox1.Controls.Add(Me.RadioButtonLT)
        Me.GroupBox1.Controls.Add(Me.RadioButtonCT)
        Me.GroupBox1.Controls.Add(Me.RadioButtonLB)
        Me.GroupBox1.Controls.Add(Me.RadioButtonRB)
        Me.GroupBox1.Controls.Add(Me.RadioButtonRT)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(231, 212)
        Me.GroupBox1.TabIndex = 19
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "形状"
        '
        'RadioButtonCM
        '
        Me.RadioButtonCM.AutoSize = True
        Me.RadioButtonCM.Location = New System.Drawing.Point(105, 106)
        Me.RadioButtonCM.Name = "RadioButtonCM"
        Me.RadioButtonCM.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonCM.TabIndex = 31
        Me.RadioButtonCM.TabStop = True
        Me.RadioButtonCM.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(92, 92)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "基準点"
        '
        'RadioButtonRM
        '
        Me.RadioButtonRM.AutoSize = True
        Me.RadioButtonRM.Location = New System.Drawing.Point(159, 106)
        Me.RadioButtonRM.Name = "RadioButtonRM"
        Me.RadioButtonRM.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonRM.TabIndex = 30
        Me.RadioButtonRM.TabStop = True
        Me.RadioButtonRM.UseVisualStyleBackColor = True
        '
        'RadioButtonLM
        '
        Me.RadioButtonLM.AutoSize = True
        Me.RadioButtonLM.Location = New System.Drawing.Point(50, 106)
        Me.RadioButtonLM.Name = "RadioButtonLM"
        Me.RadioButtonLM.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonLM.TabIndex = 29
        Me.RadioButtonLM.TabStop = True
        Me.RadioButtonLM.UseVisualStyleBackColor = True
        '
        'RadioButtonCB
        '
        Me.RadioButtonCB.AutoSize = True
        Me.RadioButtonCB.Location = New System.Drawing.Point(105, 160)
        Me.RadioButtonCB.Name = "RadioButtonCB"
        Me.RadioButtonCB.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonCB.TabIndex = 28
        Me.RadioButtonCB.TabStop = True
        Me.RadioButtonCB.UseVisualStyleBackColor = True
        '
        'RadioButtonLT
        '
        Me.RadioButtonLT.AutoSize = True
        Me.RadioButtonLT.Location = New System.Drawing.Point(50, 50)
        Me.RadioButtonLT.Name = "RadioButtonLT"
        Me.RadioButtonLT.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonLT.TabIndex = 22
        Me.RadioButtonLT.TabStop = True
        Me.RadioButtonLT.UseVisualStyleBackColor = True
        '
        'RadioButtonCT
        '
        Me.RadioButtonCT.AutoSize = True
        Me.RadioButtonCT.Location = New System.Drawing.Point(105, 50)
        Me.RadioButtonCT.Name = "RadioButtonCT"
        Me.RadioButtonCT.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonCT.TabIndex = 27
        Me.RadioButtonCT.TabStop = True
        Me.RadioButtonCT.UseVisualStyleBackColor = True
        '
        'RadioButtonLB
        '
        Me.RadioButtonLB.AutoSize = True
        Me.RadioButtonLB.Location = New System.Drawing.Point(50, 160)
        Me.RadioButtonLB.Name = "RadioButtonLB"
        Me.RadioButtonLB.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonLB.TabIndex = 26
        Me.RadioButtonLB.TabStop = True
        Me.RadioButtonLB.UseVisualStyleBackColor = True
        '
        'RadioButtonRB
        '
        Me.RadioButtonRB.AutoSize = True
        Me.RadioButtonRB.Location = New System.Drawing.Point(159, 160)
        Me.RadioButtonRB.Name = "RadioButtonRB"
        Me.RadioButtonRB.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonRB.TabIndex = 25
        Me.RadioButtonRB.TabStop = True
        Me.RadioButtonRB.UseVisualStyleBackColor = True
        '
        'RadioButtonRT
        '
        Me.RadioButtonRT.AutoSize = True
        Me.RadioButtonRT.Location = New System.Drawing.Point(159, 50)
        Me.RadioButtonRT.Name = "RadioButtonRT"
        Me.RadioButtonRT.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonRT.TabIndex = 24
        Me.RadioButtonRT.TabStop = True
        Me.RadioButtonRT.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.Rectan
        Me.PictureBox1.Location = New System.Drawing.Point(22, 33)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(176, 166)
        Me.PictureBox1.TabIndex = 9
        Me.PictureBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.LabelL1)
        Me.GroupBox2.Controls.Add(Me.CheckBoxLyr)
        Me.GroupBox2.Controls.Add(Me.ComboBoxLyr)
        Me.GroupBox2.Location = New System.Drawing.Point(249, 138)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(184, 57)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "画層"
        '
        'LabelL1
        '
        Me.LabelL1.AutoSize = True
        Me.LabelL1.Location = New System.Drawing.Point(15, 27)
        Me.LabelL1.Name = "LabelL1"
        Me.LabelL1.Size = New System.Drawing.Size(41, 12)
        Me.LabelL1.TabIndex = 13
        Me.LabelL1.Text = "画層名"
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
        'ComboBoxLyr
        '
        Me.ComboBoxLyr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLyr.FormattingEnabled = True
        Me.ComboBoxLyr.Location = New System.Drawing.Point(62, 22)
        Me.ComboBoxLyr.Name = "ComboBoxLyr"
        Me.ComboBoxLyr.Size = New System.Drawing.Size(106, 20)
        Me.ComboBoxLyr.Sorted = True
        Me.ComboBoxLyr.TabIndex = 12
        '
        'CheckBoxDraw
        '
        Me.CheckBoxDraw.AutoSize = True
        Me.CheckBoxDraw.Location = New System.Drawing.Point(266, 208)
        Me.CheckBoxDraw.Name = "CheckBoxDraw"
        Me.CheckBoxDraw.Size = New System.Drawing.Size(90, 16)
        Me.CheckBoxDraw.TabIndex = 21
        Me.CheckBoxDraw.Text = "連続して作図"
        Me.CheckBoxDraw.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.RadioButtonSq)
        Me.GroupBox5.Controls.Add(Me.RadioButtonRc)
        Me.GroupBox5.Location = New System.Drawing.Point(249, 12)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(184, 44)
        Me.GroupBox5.TabIndex = 23
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "作図タイプ"
        '
        'RadioButtonSq
        '
        Me.RadioButtonSq.AutoSize = True
        Me.RadioButtonSq.Location = New System.Drawing.Point(95, 18)
        Me.RadioButtonSq.Name = "RadioButtonSq"
        Me.RadioButtonSq.Size = New System.Drawing.Size(59, 16)
        Me.RadioButtonSq.TabIndex = 0
        Me.RadioButtonSq.Text = "正方形"
        Me.RadioButtonSq.UseVisualStyleBackColor = True
        '
        'RadioButtonRc
        '
        Me.RadioButtonRc.AutoSize = True
        Me.RadioButtonRc.Checked = True
        Me.RadioButtonRc.Location = New System.Drawing.Point(15, 18)
        Me.RadioButtonRc.Name = "RadioButtonRc"
        Me.RadioButtonRc.Size = New System.Drawing.Size(59, 16)
        Me.RadioButtonRc.TabIndex = 0
        Me.RadioButtonRc.TabStop = True
        Me.RadioButtonRc.Text = "長方形"
        Me.RadioButtonRc.UseVisualStyleBackColor = True
        '
        'FrmRectan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(445, 271)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.CheckBoxDraw)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmRectan"
        Me.Text = "長方形作図"
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents TextBoxY As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxX As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBoxX2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxY2 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxArea As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxArea As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxLyr As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxLyr As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxDraw As System.Windows.Forms.CheckBox
    Friend WithEvents LabelL1 As System.Windows.Forms.Label
    Friend WithEvents RadioButtonLT As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonSq As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonRc As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonCM As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonRM As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonLM As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonCB As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonCT As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonLB As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonRB As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonRT As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RadioButtonAH As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonAW As System.Windows.Forms.RadioButton
End Class
