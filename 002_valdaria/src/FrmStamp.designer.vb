<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmStamp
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmStamp))
        Me.ComboBoxText = New System.Windows.Forms.ComboBox()
        Me.TypeUser = New System.Windows.Forms.RadioButton()
        Me.TypeKentiku = New System.Windows.Forms.RadioButton()
        Me.TypeDrawing = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxLine = New System.Windows.Forms.CheckBox()
        Me.RadioButtonBR = New System.Windows.Forms.RadioButton()
        Me.RadioButtonMR = New System.Windows.Forms.RadioButton()
        Me.RadioButtonBC = New System.Windows.Forms.RadioButton()
        Me.RadioButtonTR = New System.Windows.Forms.RadioButton()
        Me.RadioButtonMC = New System.Windows.Forms.RadioButton()
        Me.RadioButtonTC = New System.Windows.Forms.RadioButton()
        Me.RadioButtonBL = New System.Windows.Forms.RadioButton()
        Me.RadioButtonML = New System.Windows.Forms.RadioButton()
        Me.RadioButtonTL = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ComboBoxStyle = New System.Windows.Forms.ComboBox()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxH = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ButtonUndo = New System.Windows.Forms.Button()
        Me.ButtonRef = New System.Windows.Forms.Button()
        Me.ButtonDel = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TextBoxDfile = New System.Windows.Forms.TextBox()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBoxLyr = New System.Windows.Forms.ComboBox()
        Me.CheckBoxLyr = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ComboBoxText
        '
        Me.ComboBoxText.FormattingEnabled = True
        Me.ComboBoxText.Location = New System.Drawing.Point(66, 12)
        Me.ComboBoxText.Name = "ComboBoxText"
        Me.ComboBoxText.Size = New System.Drawing.Size(308, 20)
        Me.ComboBoxText.TabIndex = 0
        '
        'TypeUser
        '
        Me.TypeUser.AutoSize = True
        Me.TypeUser.Location = New System.Drawing.Point(118, 18)
        Me.TypeUser.Name = "TypeUser"
        Me.TypeUser.Size = New System.Drawing.Size(53, 16)
        Me.TypeUser.TabIndex = 0
        Me.TypeUser.Text = "ユーザ"
        Me.TypeUser.UseVisualStyleBackColor = True
        '
        'TypeKentiku
        '
        Me.TypeKentiku.AutoSize = True
        Me.TypeKentiku.Location = New System.Drawing.Point(61, 18)
        Me.TypeKentiku.Name = "TypeKentiku"
        Me.TypeKentiku.Size = New System.Drawing.Size(47, 16)
        Me.TypeKentiku.TabIndex = 0
        Me.TypeKentiku.Text = "建築"
        Me.TypeKentiku.UseVisualStyleBackColor = True
        '
        'TypeDrawing
        '
        Me.TypeDrawing.AutoSize = True
        Me.TypeDrawing.Checked = True
        Me.TypeDrawing.Location = New System.Drawing.Point(12, 18)
        Me.TypeDrawing.Name = "TypeDrawing"
        Me.TypeDrawing.Size = New System.Drawing.Size(47, 16)
        Me.TypeDrawing.TabIndex = 0
        Me.TypeDrawing.TabStop = True
        Me.TypeDrawing.Text = "一般"
        Me.TypeDrawing.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBoxLine)
        Me.GroupBox2.Controls.Add(Me.RadioButtonBR)
        Me.GroupBox2.Controls.Add(Me.RadioButtonMR)
        Me.GroupBox2.Controls.Add(Me.RadioButtonBC)
        Me.GroupBox2.Controls.Add(Me.RadioButtonTR)
        Me.GroupBox2.Controls.Add(Me.RadioButtonMC)
        Me.GroupBox2.Controls.Add(Me.RadioButtonTC)
        Me.GroupBox2.Controls.Add(Me.RadioButtonBL)
        Me.GroupBox2.Controls.Add(Me.RadioButtonML)
        Me.GroupBox2.Controls.Add(Me.RadioButtonTL)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.PictureBox1)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 38)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(140, 109)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "挿入点"
        '
        'CheckBoxLine
        '
        Me.CheckBoxLine.AutoSize = True
        Me.CheckBoxLine.Location = New System.Drawing.Point(43, 84)
        Me.CheckBoxLine.Name = "CheckBoxLine"
        Me.CheckBoxLine.Size = New System.Drawing.Size(48, 16)
        Me.CheckBoxLine.TabIndex = 4
        Me.CheckBoxLine.Text = "下線"
        Me.CheckBoxLine.UseVisualStyleBackColor = True
        '
        'RadioButtonBR
        '
        Me.RadioButtonBR.AutoSize = True
        Me.RadioButtonBR.Location = New System.Drawing.Point(118, 62)
        Me.RadioButtonBR.Name = "RadioButtonBR"
        Me.RadioButtonBR.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonBR.TabIndex = 0
        Me.RadioButtonBR.UseVisualStyleBackColor = True
        '
        'RadioButtonMR
        '
        Me.RadioButtonMR.AutoSize = True
        Me.RadioButtonMR.Location = New System.Drawing.Point(118, 40)
        Me.RadioButtonMR.Name = "RadioButtonMR"
        Me.RadioButtonMR.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonMR.TabIndex = 0
        Me.RadioButtonMR.UseVisualStyleBackColor = True
        '
        'RadioButtonBC
        '
        Me.RadioButtonBC.AutoSize = True
        Me.RadioButtonBC.Location = New System.Drawing.Point(65, 62)
        Me.RadioButtonBC.Name = "RadioButtonBC"
        Me.RadioButtonBC.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonBC.TabIndex = 0
        Me.RadioButtonBC.UseVisualStyleBackColor = True
        '
        'RadioButtonTR
        '
        Me.RadioButtonTR.AutoSize = True
        Me.RadioButtonTR.Location = New System.Drawing.Point(118, 18)
        Me.RadioButtonTR.Name = "RadioButtonTR"
        Me.RadioButtonTR.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonTR.TabIndex = 0
        Me.RadioButtonTR.UseVisualStyleBackColor = True
        '
        'RadioButtonMC
        '
        Me.RadioButtonMC.AutoSize = True
        Me.RadioButtonMC.Location = New System.Drawing.Point(65, 40)
        Me.RadioButtonMC.Name = "RadioButtonMC"
        Me.RadioButtonMC.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonMC.TabIndex = 0
        Me.RadioButtonMC.UseVisualStyleBackColor = True
        '
        'RadioButtonTC
        '
        Me.RadioButtonTC.AutoSize = True
        Me.RadioButtonTC.Location = New System.Drawing.Point(65, 18)
        Me.RadioButtonTC.Name = "RadioButtonTC"
        Me.RadioButtonTC.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonTC.TabIndex = 0
        Me.RadioButtonTC.UseVisualStyleBackColor = True
        '
        'RadioButtonBL
        '
        Me.RadioButtonBL.AutoSize = True
        Me.RadioButtonBL.Checked = True
        Me.RadioButtonBL.Location = New System.Drawing.Point(12, 60)
        Me.RadioButtonBL.Name = "RadioButtonBL"
        Me.RadioButtonBL.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonBL.TabIndex = 0
        Me.RadioButtonBL.TabStop = True
        Me.RadioButtonBL.UseVisualStyleBackColor = True
        '
        'RadioButtonML
        '
        Me.RadioButtonML.AutoSize = True
        Me.RadioButtonML.Location = New System.Drawing.Point(12, 40)
        Me.RadioButtonML.Name = "RadioButtonML"
        Me.RadioButtonML.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonML.TabIndex = 0
        Me.RadioButtonML.UseVisualStyleBackColor = True
        '
        'RadioButtonTL
        '
        Me.RadioButtonTL.AutoSize = True
        Me.RadioButtonTL.Location = New System.Drawing.Point(12, 18)
        Me.RadioButtonTL.Name = "RadioButtonTL"
        Me.RadioButtonTL.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonTL.TabIndex = 0
        Me.RadioButtonTL.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(16, 23)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(116, 48)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "文字"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(6, 88)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(128, 5)
        Me.PictureBox1.TabIndex = 13
        Me.PictureBox1.TabStop = False
        '
        'ComboBoxStyle
        '
        Me.ComboBoxStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxStyle.FormattingEnabled = True
        Me.ComboBoxStyle.Location = New System.Drawing.Point(83, 15)
        Me.ComboBoxStyle.Name = "ComboBoxStyle"
        Me.ComboBoxStyle.Size = New System.Drawing.Size(119, 20)
        Me.ComboBoxStyle.Sorted = True
        Me.ComboBoxStyle.TabIndex = 5
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(295, 234)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(79, 24)
        Me.ButtonCancel.TabIndex = 3
        Me.ButtonCancel.Text = "キャンセル"
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(210, 234)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(79, 24)
        Me.ButtonOK.TabIndex = 1
        Me.ButtonOK.Text = "O K"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(136, 39)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 16)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "mm"
        '
        'TextBoxH
        '
        Me.TextBoxH.Location = New System.Drawing.Point(83, 37)
        Me.TextBoxH.Name = "TextBoxH"
        Me.TextBoxH.Size = New System.Drawing.Size(48, 19)
        Me.TextBoxH.TabIndex = 6
        Me.TextBoxH.Text = "5.0"
        Me.TextBoxH.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(13, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 15)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "文字高さ"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(13, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 16)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "文字スタイル"
        '
        'ButtonUndo
        '
        Me.ButtonUndo.Location = New System.Drawing.Point(1, 248)
        Me.ButtonUndo.Name = "ButtonUndo"
        Me.ButtonUndo.Size = New System.Drawing.Size(79, 24)
        Me.ButtonUndo.TabIndex = 2
        Me.ButtonUndo.Text = "やり直し"
        Me.ButtonUndo.Visible = False
        '
        'ButtonRef
        '
        Me.ButtonRef.Location = New System.Drawing.Point(304, 41)
        Me.ButtonRef.Name = "ButtonRef"
        Me.ButtonRef.Size = New System.Drawing.Size(47, 24)
        Me.ButtonRef.TabIndex = 11
        Me.ButtonRef.Text = "参照"
        '
        'ButtonDel
        '
        Me.ButtonDel.Location = New System.Drawing.Point(272, 14)
        Me.ButtonDel.Name = "ButtonDel"
        Me.ButtonDel.Size = New System.Drawing.Size(79, 24)
        Me.ButtonDel.TabIndex = 13
        Me.ButtonDel.Text = "データ削除"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.TextBoxDfile)
        Me.GroupBox3.Controls.Add(Me.TypeUser)
        Me.GroupBox3.Controls.Add(Me.ButtonRef)
        Me.GroupBox3.Controls.Add(Me.TypeKentiku)
        Me.GroupBox3.Controls.Add(Me.TypeDrawing)
        Me.GroupBox3.Controls.Add(Me.ButtonSave)
        Me.GroupBox3.Controls.Add(Me.ButtonDel)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 153)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(361, 75)
        Me.GroupBox3.TabIndex = 11
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "データファイル"
        '
        'TextBoxDfile
        '
        Me.TextBoxDfile.Location = New System.Drawing.Point(12, 44)
        Me.TextBoxDfile.Name = "TextBoxDfile"
        Me.TextBoxDfile.Size = New System.Drawing.Size(291, 19)
        Me.TextBoxDfile.TabIndex = 10
        '
        'ButtonSave
        '
        Me.ButtonSave.Location = New System.Drawing.Point(188, 14)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(79, 24)
        Me.ButtonSave.TabIndex = 12
        Me.ButtonSave.Text = "データ登録"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(13, 63)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 15)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "画層"
        '
        'ComboBoxLyr
        '
        Me.ComboBoxLyr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLyr.FormattingEnabled = True
        Me.ComboBoxLyr.Location = New System.Drawing.Point(83, 59)
        Me.ComboBoxLyr.Name = "ComboBoxLyr"
        Me.ComboBoxLyr.Size = New System.Drawing.Size(119, 20)
        Me.ComboBoxLyr.Sorted = True
        Me.ComboBoxLyr.TabIndex = 7
        '
        'CheckBoxLyr
        '
        Me.CheckBoxLyr.AutoSize = True
        Me.CheckBoxLyr.Location = New System.Drawing.Point(15, 85)
        Me.CheckBoxLyr.Name = "CheckBoxLyr"
        Me.CheckBoxLyr.Size = New System.Drawing.Size(106, 16)
        Me.CheckBoxLyr.TabIndex = 8
        Me.CheckBoxLyr.Text = "現在画層で作図"
        Me.CheckBoxLyr.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBoxLyr)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.ComboBoxStyle)
        Me.GroupBox1.Controls.Add(Me.ComboBoxLyr)
        Me.GroupBox1.Controls.Add(Me.TextBoxH)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(158, 38)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(215, 109)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "プロパティ"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(10, 15)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(57, 17)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "文字列"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'FrmStamp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(382, 266)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.ButtonUndo)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ComboBoxText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmStamp"
        Me.ShowInTaskbar = False
        Me.Text = "スタンプ"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ComboBoxText As System.Windows.Forms.ComboBox
    Friend WithEvents TypeUser As System.Windows.Forms.RadioButton
    Friend WithEvents TypeKentiku As System.Windows.Forms.RadioButton
    Friend WithEvents TypeDrawing As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonBR As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonMR As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonBC As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonTR As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonMC As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonTC As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonBL As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonML As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonTL As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBoxStyle As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxH As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ButtonUndo As System.Windows.Forms.Button
    Friend WithEvents ButtonRef As System.Windows.Forms.Button
    Friend WithEvents ButtonDel As System.Windows.Forms.Button
    Friend WithEvents CheckBoxLine As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxLyr As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxLyr As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TextBoxDfile As System.Windows.Forms.TextBox
End Class
