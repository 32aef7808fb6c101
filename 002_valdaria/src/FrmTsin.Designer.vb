<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmTsin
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmTsin))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.CheckBoxSB = New System.Windows.Forms.CheckBox
        Me.CheckBoxST = New System.Windows.Forms.CheckBox
        Me.PictureBoxSB = New System.Windows.Forms.PictureBox
        Me.CheckBoxKT = New System.Windows.Forms.CheckBox
        Me.CheckBoxKR = New System.Windows.Forms.CheckBox
        Me.CheckBoxSR = New System.Windows.Forms.CheckBox
        Me.CheckBoxKB = New System.Windows.Forms.CheckBox
        Me.PictureBoxSR = New System.Windows.Forms.PictureBox
        Me.PictureBoxSL = New System.Windows.Forms.PictureBox
        Me.PictureBoxST = New System.Windows.Forms.PictureBox
        Me.PictureBoxKT = New System.Windows.Forms.PictureBox
        Me.PictureBoxKR = New System.Windows.Forms.PictureBox
        Me.PictureBoxKL = New System.Windows.Forms.PictureBox
        Me.PictureBoxKB = New System.Windows.Forms.PictureBox
        Me.PictureBoxTsin = New System.Windows.Forms.PictureBox
        Me.CheckBoxSL = New System.Windows.Forms.CheckBox
        Me.CheckBoxKL = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TextBoxL4 = New System.Windows.Forms.TextBox
        Me.TextBoxL2 = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.TextBoxL3 = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.TextBoxL1 = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.PictureBox10 = New System.Windows.Forms.PictureBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.TextBoxY = New System.Windows.Forms.TextBox
        Me.ComboBoxY = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.CheckBoxTsin2 = New System.Windows.Forms.CheckBox
        Me.TextBoxDIM = New System.Windows.Forms.TextBox
        Me.ComboBoxLyrTsin = New System.Windows.Forms.ComboBox
        Me.TextBoxTsinC = New System.Windows.Forms.TextBox
        Me.ButtonTsin = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.CheckBoxTsin = New System.Windows.Forms.CheckBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.TextBoxTsin = New System.Windows.Forms.TextBox
        Me.ButtonUndo = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.TextBoxX = New System.Windows.Forms.TextBox
        Me.ComboBoxX = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBoxSB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxSR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxSL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxST, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxKT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxKR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxKL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxKB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxTsin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBoxSB)
        Me.GroupBox1.Controls.Add(Me.CheckBoxST)
        Me.GroupBox1.Controls.Add(Me.PictureBoxSB)
        Me.GroupBox1.Controls.Add(Me.CheckBoxKT)
        Me.GroupBox1.Controls.Add(Me.CheckBoxKR)
        Me.GroupBox1.Controls.Add(Me.CheckBoxSR)
        Me.GroupBox1.Controls.Add(Me.CheckBoxKB)
        Me.GroupBox1.Controls.Add(Me.PictureBoxSR)
        Me.GroupBox1.Controls.Add(Me.PictureBoxSL)
        Me.GroupBox1.Controls.Add(Me.PictureBoxST)
        Me.GroupBox1.Controls.Add(Me.PictureBoxKT)
        Me.GroupBox1.Controls.Add(Me.PictureBoxKR)
        Me.GroupBox1.Controls.Add(Me.PictureBoxKL)
        Me.GroupBox1.Controls.Add(Me.PictureBoxKB)
        Me.GroupBox1.Controls.Add(Me.PictureBoxTsin)
        Me.GroupBox1.Controls.Add(Me.CheckBoxSL)
        Me.GroupBox1.Controls.Add(Me.CheckBoxKL)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(256, 193)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "記号と寸法の位置"
        '
        'CheckBoxSB
        '
        Me.CheckBoxSB.AutoSize = True
        Me.CheckBoxSB.Location = New System.Drawing.Point(132, 167)
        Me.CheckBoxSB.Name = "CheckBoxSB"
        Me.CheckBoxSB.Size = New System.Drawing.Size(48, 16)
        Me.CheckBoxSB.TabIndex = 1
        Me.CheckBoxSB.Text = "寸法"
        Me.CheckBoxSB.UseVisualStyleBackColor = True
        '
        'CheckBoxST
        '
        Me.CheckBoxST.AutoSize = True
        Me.CheckBoxST.Location = New System.Drawing.Point(132, 18)
        Me.CheckBoxST.Name = "CheckBoxST"
        Me.CheckBoxST.Size = New System.Drawing.Size(48, 16)
        Me.CheckBoxST.TabIndex = 5
        Me.CheckBoxST.Text = "寸法"
        Me.CheckBoxST.UseVisualStyleBackColor = True
        '
        'PictureBoxSB
        '
        Me.PictureBoxSB.Image = CType(resources.GetObject("PictureBoxSB.Image"), System.Drawing.Image)
        Me.PictureBoxSB.Location = New System.Drawing.Point(81, 119)
        Me.PictureBoxSB.Name = "PictureBoxSB"
        Me.PictureBoxSB.Size = New System.Drawing.Size(93, 6)
        Me.PictureBoxSB.TabIndex = 13
        Me.PictureBoxSB.TabStop = False
        Me.PictureBoxSB.Visible = False
        '
        'CheckBoxKT
        '
        Me.CheckBoxKT.AutoSize = True
        Me.CheckBoxKT.Location = New System.Drawing.Point(89, 18)
        Me.CheckBoxKT.Name = "CheckBoxKT"
        Me.CheckBoxKT.Size = New System.Drawing.Size(48, 16)
        Me.CheckBoxKT.TabIndex = 4
        Me.CheckBoxKT.Text = "記号"
        Me.CheckBoxKT.UseVisualStyleBackColor = True
        '
        'CheckBoxKR
        '
        Me.CheckBoxKR.AutoSize = True
        Me.CheckBoxKR.Location = New System.Drawing.Point(206, 83)
        Me.CheckBoxKR.Name = "CheckBoxKR"
        Me.CheckBoxKR.Size = New System.Drawing.Size(48, 16)
        Me.CheckBoxKR.TabIndex = 2
        Me.CheckBoxKR.Text = "記号"
        Me.CheckBoxKR.UseVisualStyleBackColor = True
        '
        'CheckBoxSR
        '
        Me.CheckBoxSR.AutoSize = True
        Me.CheckBoxSR.Location = New System.Drawing.Point(206, 101)
        Me.CheckBoxSR.Name = "CheckBoxSR"
        Me.CheckBoxSR.Size = New System.Drawing.Size(48, 16)
        Me.CheckBoxSR.TabIndex = 3
        Me.CheckBoxSR.Text = "寸法"
        Me.CheckBoxSR.UseVisualStyleBackColor = True
        '
        'CheckBoxKB
        '
        Me.CheckBoxKB.AutoSize = True
        Me.CheckBoxKB.Location = New System.Drawing.Point(89, 167)
        Me.CheckBoxKB.Name = "CheckBoxKB"
        Me.CheckBoxKB.Size = New System.Drawing.Size(48, 16)
        Me.CheckBoxKB.TabIndex = 0
        Me.CheckBoxKB.Text = "記号"
        Me.CheckBoxKB.UseVisualStyleBackColor = True
        '
        'PictureBoxSR
        '
        Me.PictureBoxSR.Image = CType(resources.GetObject("PictureBoxSR.Image"), System.Drawing.Image)
        Me.PictureBoxSR.Location = New System.Drawing.Point(171, 71)
        Me.PictureBoxSR.Name = "PictureBoxSR"
        Me.PictureBoxSR.Size = New System.Drawing.Size(6, 51)
        Me.PictureBoxSR.TabIndex = 13
        Me.PictureBoxSR.TabStop = False
        Me.PictureBoxSR.Visible = False
        '
        'PictureBoxSL
        '
        Me.PictureBoxSL.Image = CType(resources.GetObject("PictureBoxSL.Image"), System.Drawing.Image)
        Me.PictureBoxSL.Location = New System.Drawing.Point(75, 71)
        Me.PictureBoxSL.Name = "PictureBoxSL"
        Me.PictureBoxSL.Size = New System.Drawing.Size(6, 51)
        Me.PictureBoxSL.TabIndex = 13
        Me.PictureBoxSL.TabStop = False
        Me.PictureBoxSL.Visible = False
        '
        'PictureBoxST
        '
        Me.PictureBoxST.Image = CType(resources.GetObject("PictureBoxST.Image"), System.Drawing.Image)
        Me.PictureBoxST.Location = New System.Drawing.Point(81, 66)
        Me.PictureBoxST.Name = "PictureBoxST"
        Me.PictureBoxST.Size = New System.Drawing.Size(93, 6)
        Me.PictureBoxST.TabIndex = 13
        Me.PictureBoxST.TabStop = False
        Me.PictureBoxST.Visible = False
        '
        'PictureBoxKT
        '
        Me.PictureBoxKT.Image = CType(resources.GetObject("PictureBoxKT.Image"), System.Drawing.Image)
        Me.PictureBoxKT.Location = New System.Drawing.Point(73, 40)
        Me.PictureBoxKT.Name = "PictureBoxKT"
        Me.PictureBoxKT.Size = New System.Drawing.Size(106, 30)
        Me.PictureBoxKT.TabIndex = 13
        Me.PictureBoxKT.TabStop = False
        Me.PictureBoxKT.Visible = False
        '
        'PictureBoxKR
        '
        Me.PictureBoxKR.Image = CType(resources.GetObject("PictureBoxKR.Image"), System.Drawing.Image)
        Me.PictureBoxKR.Location = New System.Drawing.Point(174, 64)
        Me.PictureBoxKR.Name = "PictureBoxKR"
        Me.PictureBoxKR.Size = New System.Drawing.Size(28, 64)
        Me.PictureBoxKR.TabIndex = 13
        Me.PictureBoxKR.TabStop = False
        Me.PictureBoxKR.Visible = False
        '
        'PictureBoxKL
        '
        Me.PictureBoxKL.Image = CType(resources.GetObject("PictureBoxKL.Image"), System.Drawing.Image)
        Me.PictureBoxKL.Location = New System.Drawing.Point(48, 64)
        Me.PictureBoxKL.Name = "PictureBoxKL"
        Me.PictureBoxKL.Size = New System.Drawing.Size(28, 64)
        Me.PictureBoxKL.TabIndex = 13
        Me.PictureBoxKL.TabStop = False
        Me.PictureBoxKL.Visible = False
        '
        'PictureBoxKB
        '
        Me.PictureBoxKB.Image = CType(resources.GetObject("PictureBoxKB.Image"), System.Drawing.Image)
        Me.PictureBoxKB.Location = New System.Drawing.Point(74, 122)
        Me.PictureBoxKB.Name = "PictureBoxKB"
        Me.PictureBoxKB.Size = New System.Drawing.Size(106, 30)
        Me.PictureBoxKB.TabIndex = 13
        Me.PictureBoxKB.TabStop = False
        Me.PictureBoxKB.Visible = False
        '
        'PictureBoxTsin
        '
        Me.PictureBoxTsin.Image = CType(resources.GetObject("PictureBoxTsin.Image"), System.Drawing.Image)
        Me.PictureBoxTsin.Location = New System.Drawing.Point(52, 41)
        Me.PictureBoxTsin.Name = "PictureBoxTsin"
        Me.PictureBoxTsin.Size = New System.Drawing.Size(143, 120)
        Me.PictureBoxTsin.TabIndex = 13
        Me.PictureBoxTsin.TabStop = False
        '
        'CheckBoxSL
        '
        Me.CheckBoxSL.AutoSize = True
        Me.CheckBoxSL.Location = New System.Drawing.Point(3, 101)
        Me.CheckBoxSL.Name = "CheckBoxSL"
        Me.CheckBoxSL.Size = New System.Drawing.Size(48, 16)
        Me.CheckBoxSL.TabIndex = 7
        Me.CheckBoxSL.Text = "寸法"
        Me.CheckBoxSL.UseVisualStyleBackColor = True
        '
        'CheckBoxKL
        '
        Me.CheckBoxKL.AutoSize = True
        Me.CheckBoxKL.Location = New System.Drawing.Point(3, 83)
        Me.CheckBoxKL.Name = "CheckBoxKL"
        Me.CheckBoxKL.Size = New System.Drawing.Size(48, 16)
        Me.CheckBoxKL.TabIndex = 6
        Me.CheckBoxKL.Text = "記号"
        Me.CheckBoxKL.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TextBoxL4)
        Me.GroupBox2.Controls.Add(Me.TextBoxL2)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.TextBoxL3)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.TextBoxL1)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.PictureBox10)
        Me.GroupBox2.Location = New System.Drawing.Point(274, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(260, 193)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "記号と寸法の詳細"
        '
        'TextBoxL4
        '
        Me.TextBoxL4.Location = New System.Drawing.Point(195, 81)
        Me.TextBoxL4.Name = "TextBoxL4"
        Me.TextBoxL4.Size = New System.Drawing.Size(33, 19)
        Me.TextBoxL4.TabIndex = 15
        Me.TextBoxL4.Text = "3"
        Me.TextBoxL4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxL2
        '
        Me.TextBoxL2.Location = New System.Drawing.Point(8, 113)
        Me.TextBoxL2.Name = "TextBoxL2"
        Me.TextBoxL2.Size = New System.Drawing.Size(33, 19)
        Me.TextBoxL2.TabIndex = 13
        Me.TextBoxL2.Text = "10"
        Me.TextBoxL2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(233, 83)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(24, 16)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "mm"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(46, 115)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(24, 16)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "mm"
        '
        'TextBoxL3
        '
        Me.TextBoxL3.Location = New System.Drawing.Point(195, 60)
        Me.TextBoxL3.Name = "TextBoxL3"
        Me.TextBoxL3.Size = New System.Drawing.Size(33, 19)
        Me.TextBoxL3.TabIndex = 14
        Me.TextBoxL3.Text = "7"
        Me.TextBoxL3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(233, 62)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(24, 16)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "mm"
        '
        'TextBoxL1
        '
        Me.TextBoxL1.Location = New System.Drawing.Point(8, 61)
        Me.TextBoxL1.Name = "TextBoxL1"
        Me.TextBoxL1.Size = New System.Drawing.Size(33, 19)
        Me.TextBoxL1.TabIndex = 12
        Me.TextBoxL1.Text = "50"
        Me.TextBoxL1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(46, 63)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(24, 16)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "mm"
        '
        'PictureBox10
        '
        Me.PictureBox10.Image = CType(resources.GetObject("PictureBox10.Image"), System.Drawing.Image)
        Me.PictureBox10.Location = New System.Drawing.Point(62, 28)
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.Size = New System.Drawing.Size(146, 124)
        Me.PictureBox10.TabIndex = 13
        Me.PictureBox10.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.TextBoxY)
        Me.GroupBox3.Controls.Add(Me.ComboBoxY)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Location = New System.Drawing.Point(15, 211)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(351, 74)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "＝水平通芯"
        '
        'TextBoxY
        '
        Me.TextBoxY.Location = New System.Drawing.Point(72, 44)
        Me.TextBoxY.Name = "TextBoxY"
        Me.TextBoxY.Size = New System.Drawing.Size(268, 19)
        Me.TextBoxY.TabIndex = 9
        Me.TextBoxY.Text = "3000,5000,2000"
        '
        'ComboBoxY
        '
        Me.ComboBoxY.FormattingEnabled = True
        Me.ComboBoxY.Location = New System.Drawing.Point(72, 18)
        Me.ComboBoxY.Name = "ComboBoxY"
        Me.ComboBoxY.Size = New System.Drawing.Size(73, 20)
        Me.ComboBoxY.TabIndex = 8
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 47)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 16)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "通芯間隔"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 16)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "開始番号"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.CheckBoxTsin2)
        Me.GroupBox4.Controls.Add(Me.TextBoxDIM)
        Me.GroupBox4.Controls.Add(Me.ComboBoxLyrTsin)
        Me.GroupBox4.Controls.Add(Me.TextBoxTsinC)
        Me.GroupBox4.Controls.Add(Me.ButtonTsin)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.CheckBoxTsin)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.TextBoxTsin)
        Me.GroupBox4.Location = New System.Drawing.Point(372, 211)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(161, 154)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "画層"
        '
        'CheckBoxTsin2
        '
        Me.CheckBoxTsin2.AutoSize = True
        Me.CheckBoxTsin2.Location = New System.Drawing.Point(83, 16)
        Me.CheckBoxTsin2.Name = "CheckBoxTsin2"
        Me.CheckBoxTsin2.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxTsin2.TabIndex = 19
        Me.CheckBoxTsin2.Text = "現在画層"
        Me.CheckBoxTsin2.UseVisualStyleBackColor = True
        '
        'TextBoxDIM
        '
        Me.TextBoxDIM.BackColor = System.Drawing.SystemColors.Control
        Me.TextBoxDIM.Location = New System.Drawing.Point(13, 118)
        Me.TextBoxDIM.Name = "TextBoxDIM"
        Me.TextBoxDIM.ReadOnly = True
        Me.TextBoxDIM.Size = New System.Drawing.Size(134, 19)
        Me.TextBoxDIM.TabIndex = 13
        Me.TextBoxDIM.TabStop = False
        '
        'ComboBoxLyrTsin
        '
        Me.ComboBoxLyrTsin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLyrTsin.Location = New System.Drawing.Point(13, 38)
        Me.ComboBoxLyrTsin.Name = "ComboBoxLyrTsin"
        Me.ComboBoxLyrTsin.Size = New System.Drawing.Size(136, 20)
        Me.ComboBoxLyrTsin.Sorted = True
        Me.ComboBoxLyrTsin.TabIndex = 16
        '
        'TextBoxTsinC
        '
        Me.TextBoxTsinC.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.TextBoxTsinC.Location = New System.Drawing.Point(110, 39)
        Me.TextBoxTsinC.Name = "TextBoxTsinC"
        Me.TextBoxTsinC.ReadOnly = True
        Me.TextBoxTsinC.Size = New System.Drawing.Size(37, 19)
        Me.TextBoxTsinC.TabIndex = 17
        Me.TextBoxTsinC.TabStop = False
        Me.TextBoxTsinC.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ButtonTsin
        '
        Me.ButtonTsin.Enabled = False
        Me.ButtonTsin.Location = New System.Drawing.Point(93, 62)
        Me.ButtonTsin.Name = "ButtonTsin"
        Me.ButtonTsin.Size = New System.Drawing.Size(56, 22)
        Me.ButtonTsin.TabIndex = 18
        Me.ButtonTsin.Text = "色設定"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(11, 99)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(99, 16)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "記号と寸法の画層"
        '
        'CheckBoxTsin
        '
        Me.CheckBoxTsin.Location = New System.Drawing.Point(13, 62)
        Me.CheckBoxTsin.Name = "CheckBoxTsin"
        Me.CheckBoxTsin.Size = New System.Drawing.Size(88, 24)
        Me.CheckBoxTsin.TabIndex = 17
        Me.CheckBoxTsin.Text = "画層を作成"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(13, 18)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 16)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "通芯用画層"
        '
        'TextBoxTsin
        '
        Me.TextBoxTsin.Location = New System.Drawing.Point(14, 39)
        Me.TextBoxTsin.Name = "TextBoxTsin"
        Me.TextBoxTsin.Size = New System.Drawing.Size(95, 19)
        Me.TextBoxTsin.TabIndex = 16
        Me.TextBoxTsin.TabStop = False
        '
        'ButtonUndo
        '
        Me.ButtonUndo.Enabled = False
        Me.ButtonUndo.Location = New System.Drawing.Point(-1, 381)
        Me.ButtonUndo.Name = "ButtonUndo"
        Me.ButtonUndo.Size = New System.Drawing.Size(89, 24)
        Me.ButtonUndo.TabIndex = 10
        Me.ButtonUndo.Text = "やり直し"
        Me.ButtonUndo.Visible = False
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(444, 371)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(89, 24)
        Me.ButtonCancel.TabIndex = 11
        Me.ButtonCancel.Text = "キャンセル"
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(349, 371)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(89, 24)
        Me.ButtonOK.TabIndex = 9
        Me.ButtonOK.Text = "O K"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.TextBoxX)
        Me.GroupBox5.Controls.Add(Me.ComboBoxX)
        Me.GroupBox5.Controls.Add(Me.Label3)
        Me.GroupBox5.Controls.Add(Me.Label4)
        Me.GroupBox5.Location = New System.Drawing.Point(15, 291)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(351, 74)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "||  垂直通芯"
        '
        'TextBoxX
        '
        Me.TextBoxX.Location = New System.Drawing.Point(69, 44)
        Me.TextBoxX.Name = "TextBoxX"
        Me.TextBoxX.Size = New System.Drawing.Size(271, 19)
        Me.TextBoxX.TabIndex = 11
        Me.TextBoxX.Text = "2000*2,3000,4000"
        '
        'ComboBoxX
        '
        Me.ComboBoxX.FormattingEnabled = True
        Me.ComboBoxX.Location = New System.Drawing.Point(69, 18)
        Me.ComboBoxX.Name = "ComboBoxX"
        Me.ComboBoxX.Size = New System.Drawing.Size(70, 20)
        Me.ComboBoxX.TabIndex = 10
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(10, 47)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(71, 16)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "通芯間隔"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(10, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(71, 16)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "開始番号"
        '
        'FrmTsin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(545, 403)
        Me.Controls.Add(Me.ButtonUndo)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmTsin"
        Me.ShowInTaskbar = False
        Me.Text = "通芯・記号・寸法の作成"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBoxSB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxSR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxSL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxST, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxKT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxKR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxKL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxKB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxTsin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonUndo As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ComboBoxLyrTsin As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxTsinC As System.Windows.Forms.TextBox
    Friend WithEvents ButtonTsin As System.Windows.Forms.Button
    Friend WithEvents CheckBoxTsin As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBoxTsin As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxY As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxY As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxDIM As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxX As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxX As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxKL As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxSL As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxKT As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxST As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxKR As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxSR As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxKB As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxSB As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxL4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxL2 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBoxL3 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBoxL1 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents PictureBoxTsin As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxST As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxSB As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxSR As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxSL As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxKB As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxKT As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxKR As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxKL As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox10 As System.Windows.Forms.PictureBox
    Friend WithEvents CheckBoxTsin2 As System.Windows.Forms.CheckBox
End Class
