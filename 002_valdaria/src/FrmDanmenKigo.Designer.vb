<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDanmenKigo
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmDanmenKigo))
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.TextBoxKigo = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LabelNBR = New System.Windows.Forms.Label()
        Me.LabelNRB = New System.Windows.Forms.Label()
        Me.LabelNTR = New System.Windows.Forms.Label()
        Me.LabelNBL = New System.Windows.Forms.Label()
        Me.LabelNTL = New System.Windows.Forms.Label()
        Me.LabelNRT = New System.Windows.Forms.Label()
        Me.LabelNLB = New System.Windows.Forms.Label()
        Me.LabelNLT = New System.Windows.Forms.Label()
        Me.LabelBR = New System.Windows.Forms.Label()
        Me.LabelBL = New System.Windows.Forms.Label()
        Me.LabelTR = New System.Windows.Forms.Label()
        Me.LabelTL = New System.Windows.Forms.Label()
        Me.CheckBoxBR = New System.Windows.Forms.CheckBox()
        Me.CheckBoxBL = New System.Windows.Forms.CheckBox()
        Me.CheckBoxRB = New System.Windows.Forms.CheckBox()
        Me.CheckBoxRT = New System.Windows.Forms.CheckBox()
        Me.CheckBoxTR = New System.Windows.Forms.CheckBox()
        Me.CheckBoxTL = New System.Windows.Forms.CheckBox()
        Me.CheckBoxLB = New System.Windows.Forms.CheckBox()
        Me.CheckBoxLT = New System.Windows.Forms.CheckBox()
        Me.RadioButtonB = New System.Windows.Forms.RadioButton()
        Me.RadioButtonL = New System.Windows.Forms.RadioButton()
        Me.RadioButtonR = New System.Windows.Forms.RadioButton()
        Me.RadioButtonT = New System.Windows.Forms.RadioButton()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBoxLyr = New System.Windows.Forms.ComboBox()
        Me.CheckBoxClyr = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(128, 315)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(113, 21)
        Me.ButtonCancel.TabIndex = 6
        Me.ButtonCancel.Text = "キャンセル"
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(12, 315)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(113, 21)
        Me.ButtonOK.TabIndex = 5
        Me.ButtonOK.Text = "O K"
        '
        'TextBoxKigo
        '
        Me.TextBoxKigo.Location = New System.Drawing.Point(79, 18)
        Me.TextBoxKigo.Name = "TextBoxKigo"
        Me.TextBoxKigo.Size = New System.Drawing.Size(32, 19)
        Me.TextBoxKigo.TabIndex = 0
        Me.TextBoxKigo.Text = "A"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 12)
        Me.Label1.TabIndex = 30
        Me.Label1.Text = "記号文字 :"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Location = New System.Drawing.Point(138, 22)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(101, 16)
        Me.CheckBox1.TabIndex = 1
        Me.CheckBox1.Text = "文字を○で囲む"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LabelNBR)
        Me.GroupBox1.Controls.Add(Me.LabelNRB)
        Me.GroupBox1.Controls.Add(Me.LabelNTR)
        Me.GroupBox1.Controls.Add(Me.LabelNBL)
        Me.GroupBox1.Controls.Add(Me.LabelNTL)
        Me.GroupBox1.Controls.Add(Me.LabelNRT)
        Me.GroupBox1.Controls.Add(Me.LabelNLB)
        Me.GroupBox1.Controls.Add(Me.LabelNLT)
        Me.GroupBox1.Controls.Add(Me.LabelBR)
        Me.GroupBox1.Controls.Add(Me.LabelBL)
        Me.GroupBox1.Controls.Add(Me.LabelTR)
        Me.GroupBox1.Controls.Add(Me.LabelTL)
        Me.GroupBox1.Controls.Add(Me.CheckBoxBR)
        Me.GroupBox1.Controls.Add(Me.CheckBoxBL)
        Me.GroupBox1.Controls.Add(Me.CheckBoxRB)
        Me.GroupBox1.Controls.Add(Me.CheckBoxRT)
        Me.GroupBox1.Controls.Add(Me.CheckBoxTR)
        Me.GroupBox1.Controls.Add(Me.CheckBoxTL)
        Me.GroupBox1.Controls.Add(Me.CheckBoxLB)
        Me.GroupBox1.Controls.Add(Me.CheckBoxLT)
        Me.GroupBox1.Controls.Add(Me.RadioButtonB)
        Me.GroupBox1.Controls.Add(Me.RadioButtonL)
        Me.GroupBox1.Controls.Add(Me.RadioButtonR)
        Me.GroupBox1.Controls.Add(Me.RadioButtonT)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(22, 53)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(217, 204)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "位置と方向 : "
        '
        'LabelNBR
        '
        Me.LabelNBR.AutoSize = True
        Me.LabelNBR.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelNBR.ForeColor = System.Drawing.Color.DarkRed
        Me.LabelNBR.Location = New System.Drawing.Point(141, 185)
        Me.LabelNBR.Name = "LabelNBR"
        Me.LabelNBR.Size = New System.Drawing.Size(0, 16)
        Me.LabelNBR.TabIndex = 53
        '
        'LabelNRB
        '
        Me.LabelNRB.AutoSize = True
        Me.LabelNRB.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelNRB.ForeColor = System.Drawing.Color.DarkRed
        Me.LabelNRB.Location = New System.Drawing.Point(185, 134)
        Me.LabelNRB.Name = "LabelNRB"
        Me.LabelNRB.Size = New System.Drawing.Size(0, 16)
        Me.LabelNRB.TabIndex = 52
        '
        'LabelNTR
        '
        Me.LabelNTR.AutoSize = True
        Me.LabelNTR.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelNTR.ForeColor = System.Drawing.Color.DarkRed
        Me.LabelNTR.Location = New System.Drawing.Point(141, 15)
        Me.LabelNTR.Name = "LabelNTR"
        Me.LabelNTR.Size = New System.Drawing.Size(0, 16)
        Me.LabelNTR.TabIndex = 51
        '
        'LabelNBL
        '
        Me.LabelNBL.AutoSize = True
        Me.LabelNBL.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelNBL.ForeColor = System.Drawing.Color.DarkRed
        Me.LabelNBL.Location = New System.Drawing.Point(72, 185)
        Me.LabelNBL.Name = "LabelNBL"
        Me.LabelNBL.Size = New System.Drawing.Size(0, 16)
        Me.LabelNBL.TabIndex = 50
        '
        'LabelNTL
        '
        Me.LabelNTL.AutoSize = True
        Me.LabelNTL.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelNTL.ForeColor = System.Drawing.Color.DarkRed
        Me.LabelNTL.Location = New System.Drawing.Point(72, 15)
        Me.LabelNTL.Name = "LabelNTL"
        Me.LabelNTL.Size = New System.Drawing.Size(0, 16)
        Me.LabelNTL.TabIndex = 49
        '
        'LabelNRT
        '
        Me.LabelNRT.AutoSize = True
        Me.LabelNRT.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelNRT.ForeColor = System.Drawing.Color.DarkRed
        Me.LabelNRT.Location = New System.Drawing.Point(185, 63)
        Me.LabelNRT.Name = "LabelNRT"
        Me.LabelNRT.Size = New System.Drawing.Size(0, 16)
        Me.LabelNRT.TabIndex = 48
        '
        'LabelNLB
        '
        Me.LabelNLB.AutoSize = True
        Me.LabelNLB.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelNLB.ForeColor = System.Drawing.Color.DarkRed
        Me.LabelNLB.Location = New System.Drawing.Point(22, 134)
        Me.LabelNLB.Name = "LabelNLB"
        Me.LabelNLB.Size = New System.Drawing.Size(17, 16)
        Me.LabelNLB.TabIndex = 47
        Me.LabelNLB.Text = "2"
        '
        'LabelNLT
        '
        Me.LabelNLT.AutoSize = True
        Me.LabelNLT.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelNLT.ForeColor = System.Drawing.Color.DarkRed
        Me.LabelNLT.Location = New System.Drawing.Point(22, 63)
        Me.LabelNLT.Name = "LabelNLT"
        Me.LabelNLT.Size = New System.Drawing.Size(17, 16)
        Me.LabelNLT.TabIndex = 46
        Me.LabelNLT.Text = "1"
        '
        'LabelBR
        '
        Me.LabelBR.AutoSize = True
        Me.LabelBR.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelBR.Location = New System.Drawing.Point(158, 157)
        Me.LabelBR.Name = "LabelBR"
        Me.LabelBR.Size = New System.Drawing.Size(0, 19)
        Me.LabelBR.TabIndex = 45
        '
        'LabelBL
        '
        Me.LabelBL.AutoSize = True
        Me.LabelBL.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelBL.Location = New System.Drawing.Point(41, 157)
        Me.LabelBL.Name = "LabelBL"
        Me.LabelBL.Size = New System.Drawing.Size(22, 19)
        Me.LabelBL.TabIndex = 44
        Me.LabelBL.Text = "A"
        '
        'LabelTR
        '
        Me.LabelTR.AutoSize = True
        Me.LabelTR.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelTR.Location = New System.Drawing.Point(158, 39)
        Me.LabelTR.Name = "LabelTR"
        Me.LabelTR.Size = New System.Drawing.Size(0, 19)
        Me.LabelTR.TabIndex = 43
        '
        'LabelTL
        '
        Me.LabelTL.AutoSize = True
        Me.LabelTL.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelTL.Location = New System.Drawing.Point(41, 39)
        Me.LabelTL.Name = "LabelTL"
        Me.LabelTL.Size = New System.Drawing.Size(22, 19)
        Me.LabelTL.TabIndex = 42
        Me.LabelTL.Text = "A"
        '
        'CheckBoxBR
        '
        Me.CheckBoxBR.AutoSize = True
        Me.CheckBoxBR.Location = New System.Drawing.Point(124, 160)
        Me.CheckBoxBR.Name = "CheckBoxBR"
        Me.CheckBoxBR.Size = New System.Drawing.Size(15, 14)
        Me.CheckBoxBR.TabIndex = 9
        Me.CheckBoxBR.UseVisualStyleBackColor = True
        '
        'CheckBoxBL
        '
        Me.CheckBoxBL.AutoSize = True
        Me.CheckBoxBL.Location = New System.Drawing.Point(85, 160)
        Me.CheckBoxBL.Name = "CheckBoxBL"
        Me.CheckBoxBL.Size = New System.Drawing.Size(15, 14)
        Me.CheckBoxBL.TabIndex = 10
        Me.CheckBoxBL.UseVisualStyleBackColor = True
        '
        'CheckBoxRB
        '
        Me.CheckBoxRB.AutoSize = True
        Me.CheckBoxRB.Location = New System.Drawing.Point(160, 120)
        Me.CheckBoxRB.Name = "CheckBoxRB"
        Me.CheckBoxRB.Size = New System.Drawing.Size(15, 14)
        Me.CheckBoxRB.TabIndex = 8
        Me.CheckBoxRB.UseVisualStyleBackColor = True
        '
        'CheckBoxRT
        '
        Me.CheckBoxRT.AutoSize = True
        Me.CheckBoxRT.Location = New System.Drawing.Point(160, 81)
        Me.CheckBoxRT.Name = "CheckBoxRT"
        Me.CheckBoxRT.Size = New System.Drawing.Size(15, 14)
        Me.CheckBoxRT.TabIndex = 7
        Me.CheckBoxRT.UseVisualStyleBackColor = True
        '
        'CheckBoxTR
        '
        Me.CheckBoxTR.AutoSize = True
        Me.CheckBoxTR.Location = New System.Drawing.Point(124, 40)
        Me.CheckBoxTR.Name = "CheckBoxTR"
        Me.CheckBoxTR.Size = New System.Drawing.Size(15, 14)
        Me.CheckBoxTR.TabIndex = 6
        Me.CheckBoxTR.UseVisualStyleBackColor = True
        '
        'CheckBoxTL
        '
        Me.CheckBoxTL.AutoSize = True
        Me.CheckBoxTL.Location = New System.Drawing.Point(85, 40)
        Me.CheckBoxTL.Name = "CheckBoxTL"
        Me.CheckBoxTL.Size = New System.Drawing.Size(15, 14)
        Me.CheckBoxTL.TabIndex = 5
        Me.CheckBoxTL.UseVisualStyleBackColor = True
        '
        'CheckBoxLB
        '
        Me.CheckBoxLB.AutoSize = True
        Me.CheckBoxLB.Checked = True
        Me.CheckBoxLB.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxLB.Location = New System.Drawing.Point(45, 120)
        Me.CheckBoxLB.Name = "CheckBoxLB"
        Me.CheckBoxLB.Size = New System.Drawing.Size(15, 14)
        Me.CheckBoxLB.TabIndex = 3
        Me.CheckBoxLB.UseVisualStyleBackColor = True
        '
        'CheckBoxLT
        '
        Me.CheckBoxLT.AutoSize = True
        Me.CheckBoxLT.Checked = True
        Me.CheckBoxLT.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxLT.Location = New System.Drawing.Point(45, 81)
        Me.CheckBoxLT.Name = "CheckBoxLT"
        Me.CheckBoxLT.Size = New System.Drawing.Size(15, 14)
        Me.CheckBoxLT.TabIndex = 4
        Me.CheckBoxLT.UseVisualStyleBackColor = True
        '
        'RadioButtonB
        '
        Me.RadioButtonB.AutoSize = True
        Me.RadioButtonB.Location = New System.Drawing.Point(106, 161)
        Me.RadioButtonB.Name = "RadioButtonB"
        Me.RadioButtonB.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonB.TabIndex = 2
        Me.RadioButtonB.UseVisualStyleBackColor = True
        '
        'RadioButtonL
        '
        Me.RadioButtonL.AutoSize = True
        Me.RadioButtonL.Checked = True
        Me.RadioButtonL.Location = New System.Drawing.Point(45, 101)
        Me.RadioButtonL.Name = "RadioButtonL"
        Me.RadioButtonL.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonL.TabIndex = 0
        Me.RadioButtonL.TabStop = True
        Me.RadioButtonL.UseVisualStyleBackColor = True
        '
        'RadioButtonR
        '
        Me.RadioButtonR.AutoSize = True
        Me.RadioButtonR.Location = New System.Drawing.Point(160, 101)
        Me.RadioButtonR.Name = "RadioButtonR"
        Me.RadioButtonR.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonR.TabIndex = 1
        Me.RadioButtonR.UseVisualStyleBackColor = True
        '
        'RadioButtonT
        '
        Me.RadioButtonT.AutoSize = True
        Me.RadioButtonT.Location = New System.Drawing.Point(106, 40)
        Me.RadioButtonT.Name = "RadioButtonT"
        Me.RadioButtonT.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonT.TabIndex = 0
        Me.RadioButtonT.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(31, 28)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(159, 159)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 29
        Me.PictureBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 270)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 12)
        Me.Label2.TabIndex = 33
        Me.Label2.Text = "画層名 :"
        '
        'ComboBoxLyr
        '
        Me.ComboBoxLyr.FormattingEnabled = True
        Me.ComboBoxLyr.Location = New System.Drawing.Point(67, 267)
        Me.ComboBoxLyr.Name = "ComboBoxLyr"
        Me.ComboBoxLyr.Size = New System.Drawing.Size(172, 20)
        Me.ComboBoxLyr.TabIndex = 3
        '
        'CheckBoxClyr
        '
        Me.CheckBoxClyr.AutoSize = True
        Me.CheckBoxClyr.Location = New System.Drawing.Point(134, 293)
        Me.CheckBoxClyr.Name = "CheckBoxClyr"
        Me.CheckBoxClyr.Size = New System.Drawing.Size(105, 16)
        Me.CheckBoxClyr.TabIndex = 4
        Me.CheckBoxClyr.Text = "現在画層に挿入"
        Me.CheckBoxClyr.UseVisualStyleBackColor = True
        '
        'FrmDanmenKigo
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(255, 349)
        Me.Controls.Add(Me.CheckBoxClyr)
        Me.Controls.Add(Me.ComboBoxLyr)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBoxKigo)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmDanmenKigo"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "断面記号"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents TextBoxKigo As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxLyr As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxClyr As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButtonB As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonL As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonR As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonT As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBoxBR As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxBL As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxRB As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxRT As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTR As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTL As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxLB As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxLT As System.Windows.Forms.CheckBox
    Friend WithEvents LabelBR As System.Windows.Forms.Label
    Friend WithEvents LabelBL As System.Windows.Forms.Label
    Friend WithEvents LabelTR As System.Windows.Forms.Label
    Friend WithEvents LabelTL As System.Windows.Forms.Label
    Friend WithEvents LabelNLT As System.Windows.Forms.Label
    Friend WithEvents LabelNBR As System.Windows.Forms.Label
    Friend WithEvents LabelNRB As System.Windows.Forms.Label
    Friend WithEvents LabelNTR As System.Windows.Forms.Label
    Friend WithEvents LabelNBL As System.Windows.Forms.Label
    Friend WithEvents LabelNTL As System.Windows.Forms.Label
    Friend WithEvents LabelNRT As System.Windows.Forms.Label
    Friend WithEvents LabelNLB As System.Windows.Forms.Label
End Class
