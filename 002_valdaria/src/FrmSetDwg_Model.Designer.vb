<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSetDwg_Model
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

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSetDwg_Model))
        Me.TextBoxW = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboSize = New System.Windows.Forms.ComboBox()
        Me.TextBoxH = New System.Windows.Forms.TextBox()
        Me.TextBoxScale = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboScale = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Image2 = New System.Windows.Forms.PictureBox()
        Me.Image1 = New System.Windows.Forms.PictureBox()
        Me.OptionButtonH = New System.Windows.Forms.RadioButton()
        Me.OptionButtonV = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxTXT2 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDIM2 = New System.Windows.Forms.CheckBox()
        Me.ComboBoxLyrDIM = New System.Windows.Forms.ComboBox()
        Me.TextBoxDIMC = New System.Windows.Forms.TextBox()
        Me.ComboBoxLyrTXT = New System.Windows.Forms.ComboBox()
        Me.CommandButtonLAS = New System.Windows.Forms.Button()
        Me.CommandButtonTXT = New System.Windows.Forms.Button()
        Me.CheckBoxTXT = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.CommandButtonDIM = New System.Windows.Forms.Button()
        Me.CheckBoxDIM = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBoxDIM = New System.Windows.Forms.TextBox()
        Me.TextBoxTXTC = New System.Windows.Forms.TextBox()
        Me.TextBoxTXT = New System.Windows.Forms.TextBox()
        Me.CommandButtonLyrTB = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ComboBoxColor = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.CheckBoxAnno = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDimAS = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.LabelL = New System.Windows.Forms.Label()
        Me.ComboBoxLyr = New System.Windows.Forms.ComboBox()
        Me.CheckBoxLyr = New System.Windows.Forms.CheckBox()
        Me.CommandButtonR = New System.Windows.Forms.Button()
        Me.TextBoxBlock = New System.Windows.Forms.TextBox()
        Me.ComboBase = New System.Windows.Forms.ComboBox()
        Me.OptBtn3 = New System.Windows.Forms.RadioButton()
        Me.OptBtn2 = New System.Windows.Forms.RadioButton()
        Me.OptBtn1 = New System.Windows.Forms.RadioButton()
        Me.CheckBlkScale = New System.Windows.Forms.CheckBox()
        Me.LabelB = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TextBoxLTScale = New System.Windows.Forms.TextBox()
        Me.TextBoxTextsizeVar = New System.Windows.Forms.TextBox()
        Me.TextBoxTextsize = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ComboTbl = New System.Windows.Forms.ComboBox()
        Me.ComboTxt = New System.Windows.Forms.ComboBox()
        Me.ComboDim = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.CommandButtonOK = New System.Windows.Forms.Button()
        Me.CommandButtonCancel = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.ComboBoxMLdr = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.ButtonScaleList = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LabelScale = New System.Windows.Forms.Label()
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextBoxW
        '
        Me.TextBoxW.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxW.Location = New System.Drawing.Point(76, 34)
        Me.TextBoxW.Name = "TextBoxW"
        Me.TextBoxW.Size = New System.Drawing.Size(48, 19)
        Me.TextBoxW.TabIndex = 3
        Me.TextBoxW.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "用紙サイズ"
        '
        'ComboSize
        '
        Me.ComboSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSize.Location = New System.Drawing.Point(76, 10)
        Me.ComboSize.Name = "ComboSize"
        Me.ComboSize.Size = New System.Drawing.Size(181, 20)
        Me.ComboSize.TabIndex = 2
        '
        'TextBoxH
        '
        Me.TextBoxH.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxH.Location = New System.Drawing.Point(143, 34)
        Me.TextBoxH.Name = "TextBoxH"
        Me.TextBoxH.Size = New System.Drawing.Size(48, 19)
        Me.TextBoxH.TabIndex = 4
        Me.TextBoxH.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxScale
        '
        Me.TextBoxScale.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxScale.Location = New System.Drawing.Point(215, 61)
        Me.TextBoxScale.Name = "TextBoxScale"
        Me.TextBoxScale.Size = New System.Drawing.Size(48, 19)
        Me.TextBoxScale.TabIndex = 6
        Me.TextBoxScale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(129, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(8, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "x"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(196, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 16)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "mm"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(10, 65)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 14)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "尺度"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(196, 65)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 12)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "1："
        '
        'ComboScale
        '
        Me.ComboScale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboScale.Location = New System.Drawing.Point(76, 59)
        Me.ComboScale.Name = "ComboScale"
        Me.ComboScale.Size = New System.Drawing.Size(72, 20)
        Me.ComboScale.TabIndex = 5
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(127, 368)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(93, 67)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "用紙の方向"
        Me.GroupBox1.Visible = False
        '
        'Image2
        '
        Me.Image2.Image = CType(resources.GetObject("Image2.Image"), System.Drawing.Image)
        Me.Image2.Location = New System.Drawing.Point(310, 13)
        Me.Image2.Name = "Image2"
        Me.Image2.Size = New System.Drawing.Size(25, 32)
        Me.Image2.TabIndex = 3
        Me.Image2.TabStop = False
        '
        'Image1
        '
        Me.Image1.Image = CType(resources.GetObject("Image1.Image"), System.Drawing.Image)
        Me.Image1.Location = New System.Drawing.Point(306, 17)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(32, 25)
        Me.Image1.TabIndex = 2
        Me.Image1.TabStop = False
        '
        'OptionButtonH
        '
        Me.OptionButtonH.Location = New System.Drawing.Point(272, 12)
        Me.OptionButtonH.Name = "OptionButtonH"
        Me.OptionButtonH.Size = New System.Drawing.Size(32, 15)
        Me.OptionButtonH.TabIndex = 0
        Me.OptionButtonH.Text = "横"
        '
        'OptionButtonV
        '
        Me.OptionButtonV.Location = New System.Drawing.Point(272, 29)
        Me.OptionButtonV.Name = "OptionButtonV"
        Me.OptionButtonV.Size = New System.Drawing.Size(32, 15)
        Me.OptionButtonV.TabIndex = 1
        Me.OptionButtonV.Text = "縦"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBoxTXT2)
        Me.GroupBox2.Controls.Add(Me.CheckBoxDIM2)
        Me.GroupBox2.Controls.Add(Me.ComboBoxLyrDIM)
        Me.GroupBox2.Controls.Add(Me.TextBoxDIMC)
        Me.GroupBox2.Controls.Add(Me.ComboBoxLyrTXT)
        Me.GroupBox2.Controls.Add(Me.CommandButtonLAS)
        Me.GroupBox2.Controls.Add(Me.CommandButtonTXT)
        Me.GroupBox2.Controls.Add(Me.CheckBoxTXT)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.CommandButtonDIM)
        Me.GroupBox2.Controls.Add(Me.CheckBoxDIM)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.TextBoxDIM)
        Me.GroupBox2.Controls.Add(Me.TextBoxTXTC)
        Me.GroupBox2.Controls.Add(Me.TextBoxTXT)
        Me.GroupBox2.Location = New System.Drawing.Point(356, 13)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(160, 193)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "画層設定"
        '
        'CheckBoxTXT2
        '
        Me.CheckBoxTXT2.AutoSize = True
        Me.CheckBoxTXT2.Location = New System.Drawing.Point(82, 90)
        Me.CheckBoxTXT2.Name = "CheckBoxTXT2"
        Me.CheckBoxTXT2.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxTXT2.TabIndex = 15
        Me.CheckBoxTXT2.Text = "現在画層"
        Me.CheckBoxTXT2.UseVisualStyleBackColor = True
        '
        'CheckBoxDIM2
        '
        Me.CheckBoxDIM2.AutoSize = True
        Me.CheckBoxDIM2.Location = New System.Drawing.Point(82, 18)
        Me.CheckBoxDIM2.Name = "CheckBoxDIM2"
        Me.CheckBoxDIM2.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxDIM2.TabIndex = 15
        Me.CheckBoxDIM2.Text = "現在画層"
        Me.CheckBoxDIM2.UseVisualStyleBackColor = True
        '
        'ComboBoxLyrDIM
        '
        Me.ComboBoxLyrDIM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLyrDIM.Location = New System.Drawing.Point(13, 37)
        Me.ComboBoxLyrDIM.Name = "ComboBoxLyrDIM"
        Me.ComboBoxLyrDIM.Size = New System.Drawing.Size(136, 20)
        Me.ComboBoxLyrDIM.Sorted = True
        Me.ComboBoxLyrDIM.TabIndex = 0
        '
        'TextBoxDIMC
        '
        Me.TextBoxDIMC.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.TextBoxDIMC.Location = New System.Drawing.Point(110, 38)
        Me.TextBoxDIMC.Name = "TextBoxDIMC"
        Me.TextBoxDIMC.ReadOnly = True
        Me.TextBoxDIMC.Size = New System.Drawing.Size(37, 19)
        Me.TextBoxDIMC.TabIndex = 11
        Me.TextBoxDIMC.TabStop = False
        Me.TextBoxDIMC.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ComboBoxLyrTXT
        '
        Me.ComboBoxLyrTXT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLyrTXT.Location = New System.Drawing.Point(13, 109)
        Me.ComboBoxLyrTXT.Name = "ComboBoxLyrTXT"
        Me.ComboBoxLyrTXT.Size = New System.Drawing.Size(136, 20)
        Me.ComboBoxLyrTXT.Sorted = True
        Me.ComboBoxLyrTXT.TabIndex = 3
        '
        'CommandButtonLAS
        '
        Me.CommandButtonLAS.Location = New System.Drawing.Point(13, 163)
        Me.CommandButtonLAS.Name = "CommandButtonLAS"
        Me.CommandButtonLAS.Size = New System.Drawing.Size(136, 24)
        Me.CommandButtonLAS.TabIndex = 6
        Me.CommandButtonLAS.Text = "LASファイルの読み込み"
        '
        'CommandButtonTXT
        '
        Me.CommandButtonTXT.Enabled = False
        Me.CommandButtonTXT.Location = New System.Drawing.Point(93, 133)
        Me.CommandButtonTXT.Name = "CommandButtonTXT"
        Me.CommandButtonTXT.Size = New System.Drawing.Size(56, 22)
        Me.CommandButtonTXT.TabIndex = 5
        Me.CommandButtonTXT.Text = "色設定"
        '
        'CheckBoxTXT
        '
        Me.CheckBoxTXT.Location = New System.Drawing.Point(13, 133)
        Me.CheckBoxTXT.Name = "CheckBoxTXT"
        Me.CheckBoxTXT.Size = New System.Drawing.Size(88, 24)
        Me.CheckBoxTXT.TabIndex = 4
        Me.CheckBoxTXT.Text = "画層を作成"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(13, 91)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 16)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "文字用画層"
        '
        'CommandButtonDIM
        '
        Me.CommandButtonDIM.Enabled = False
        Me.CommandButtonDIM.Location = New System.Drawing.Point(93, 61)
        Me.CommandButtonDIM.Name = "CommandButtonDIM"
        Me.CommandButtonDIM.Size = New System.Drawing.Size(56, 22)
        Me.CommandButtonDIM.TabIndex = 2
        Me.CommandButtonDIM.Text = "色設定"
        '
        'CheckBoxDIM
        '
        Me.CheckBoxDIM.Location = New System.Drawing.Point(13, 61)
        Me.CheckBoxDIM.Name = "CheckBoxDIM"
        Me.CheckBoxDIM.Size = New System.Drawing.Size(88, 24)
        Me.CheckBoxDIM.TabIndex = 1
        Me.CheckBoxDIM.Text = "画層を作成"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(13, 19)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 16)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "寸法用画層"
        '
        'TextBoxDIM
        '
        Me.TextBoxDIM.Location = New System.Drawing.Point(14, 38)
        Me.TextBoxDIM.Name = "TextBoxDIM"
        Me.TextBoxDIM.Size = New System.Drawing.Size(95, 19)
        Me.TextBoxDIM.TabIndex = 10
        Me.TextBoxDIM.TabStop = False
        '
        'TextBoxTXTC
        '
        Me.TextBoxTXTC.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.TextBoxTXTC.Location = New System.Drawing.Point(110, 110)
        Me.TextBoxTXTC.Name = "TextBoxTXTC"
        Me.TextBoxTXTC.ReadOnly = True
        Me.TextBoxTXTC.Size = New System.Drawing.Size(37, 19)
        Me.TextBoxTXTC.TabIndex = 13
        Me.TextBoxTXTC.TabStop = False
        Me.TextBoxTXTC.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TextBoxTXT
        '
        Me.TextBoxTXT.Location = New System.Drawing.Point(14, 110)
        Me.TextBoxTXT.Name = "TextBoxTXT"
        Me.TextBoxTXT.Size = New System.Drawing.Size(95, 19)
        Me.TextBoxTXT.TabIndex = 12
        Me.TextBoxTXT.TabStop = False
        '
        'CommandButtonLyrTB
        '
        Me.CommandButtonLyrTB.Location = New System.Drawing.Point(16, 331)
        Me.CommandButtonLyrTB.Name = "CommandButtonLyrTB"
        Me.CommandButtonLyrTB.Size = New System.Drawing.Size(136, 24)
        Me.CommandButtonLyrTB.TabIndex = 7
        Me.CommandButtonLyrTB.Text = "画層ツールバーの作成"
        Me.CommandButtonLyrTB.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ComboBoxColor)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.CheckBoxAnno)
        Me.GroupBox3.Controls.Add(Me.CheckBoxDimAS)
        Me.GroupBox3.Location = New System.Drawing.Point(356, 212)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(160, 107)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "オプション"
        '
        'ComboBoxColor
        '
        Me.ComboBoxColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxColor.Location = New System.Drawing.Point(15, 79)
        Me.ComboBoxColor.Name = "ComboBoxColor"
        Me.ComboBoxColor.Size = New System.Drawing.Size(132, 20)
        Me.ComboBoxColor.TabIndex = 0
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(11, 63)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(114, 19)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "モデルタブの背景色"
        '
        'CheckBoxAnno
        '
        Me.CheckBoxAnno.Location = New System.Drawing.Point(13, 16)
        Me.CheckBoxAnno.Name = "CheckBoxAnno"
        Me.CheckBoxAnno.Size = New System.Drawing.Size(136, 24)
        Me.CheckBoxAnno.TabIndex = 11
        Me.CheckBoxAnno.Text = "異尺度対応を使う"
        '
        'CheckBoxDimAS
        '
        Me.CheckBoxDimAS.Location = New System.Drawing.Point(13, 37)
        Me.CheckBoxDimAS.Name = "CheckBoxDimAS"
        Me.CheckBoxDimAS.Size = New System.Drawing.Size(136, 24)
        Me.CheckBoxDimAS.TabIndex = 11
        Me.CheckBoxDimAS.Text = "自動調整寸法を作成"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.LabelL)
        Me.GroupBox4.Controls.Add(Me.ComboBoxLyr)
        Me.GroupBox4.Controls.Add(Me.CheckBoxLyr)
        Me.GroupBox4.Controls.Add(Me.CommandButtonR)
        Me.GroupBox4.Controls.Add(Me.TextBoxBlock)
        Me.GroupBox4.Controls.Add(Me.ComboBase)
        Me.GroupBox4.Controls.Add(Me.OptBtn3)
        Me.GroupBox4.Controls.Add(Me.OptBtn2)
        Me.GroupBox4.Controls.Add(Me.OptBtn1)
        Me.GroupBox4.Controls.Add(Me.CheckBlkScale)
        Me.GroupBox4.Controls.Add(Me.LabelB)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 85)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(338, 99)
        Me.GroupBox4.TabIndex = 8
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "図面枠"
        '
        'LabelL
        '
        Me.LabelL.Enabled = False
        Me.LabelL.Location = New System.Drawing.Point(108, 73)
        Me.LabelL.Name = "LabelL"
        Me.LabelL.Size = New System.Drawing.Size(32, 16)
        Me.LabelL.TabIndex = 18
        Me.LabelL.Text = "画層"
        '
        'ComboBoxLyr
        '
        Me.ComboBoxLyr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLyr.Location = New System.Drawing.Point(146, 70)
        Me.ComboBoxLyr.Name = "ComboBoxLyr"
        Me.ComboBoxLyr.Size = New System.Drawing.Size(99, 20)
        Me.ComboBoxLyr.Sorted = True
        Me.ComboBoxLyr.TabIndex = 16
        '
        'CheckBoxLyr
        '
        Me.CheckBoxLyr.AutoSize = True
        Me.CheckBoxLyr.Location = New System.Drawing.Point(260, 73)
        Me.CheckBoxLyr.Name = "CheckBoxLyr"
        Me.CheckBoxLyr.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxLyr.TabIndex = 17
        Me.CheckBoxLyr.Text = "現在画層"
        Me.CheckBoxLyr.UseVisualStyleBackColor = True
        '
        'CommandButtonR
        '
        Me.CommandButtonR.Enabled = False
        Me.CommandButtonR.Location = New System.Drawing.Point(270, 42)
        Me.CommandButtonR.Name = "CommandButtonR"
        Me.CommandButtonR.Size = New System.Drawing.Size(56, 22)
        Me.CommandButtonR.TabIndex = 3
        Me.CommandButtonR.Text = "参照"
        '
        'TextBoxBlock
        '
        Me.TextBoxBlock.Enabled = False
        Me.TextBoxBlock.Location = New System.Drawing.Point(16, 43)
        Me.TextBoxBlock.Name = "TextBoxBlock"
        Me.TextBoxBlock.Size = New System.Drawing.Size(248, 19)
        Me.TextBoxBlock.TabIndex = 5
        '
        'ComboBase
        '
        Me.ComboBase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBase.Enabled = False
        Me.ComboBase.Location = New System.Drawing.Point(270, 19)
        Me.ComboBase.Name = "ComboBase"
        Me.ComboBase.Size = New System.Drawing.Size(56, 20)
        Me.ComboBase.TabIndex = 4
        '
        'OptBtn3
        '
        Me.OptBtn3.Location = New System.Drawing.Point(131, 19)
        Me.OptBtn3.Name = "OptBtn3"
        Me.OptBtn3.Size = New System.Drawing.Size(56, 16)
        Me.OptBtn3.TabIndex = 2
        Me.OptBtn3.Text = "ブロック"
        '
        'OptBtn2
        '
        Me.OptBtn2.Location = New System.Drawing.Point(64, 19)
        Me.OptBtn2.Name = "OptBtn2"
        Me.OptBtn2.Size = New System.Drawing.Size(72, 16)
        Me.OptBtn2.TabIndex = 1
        Me.OptBtn2.Text = "ポリライン"
        '
        'OptBtn1
        '
        Me.OptBtn1.Checked = True
        Me.OptBtn1.Location = New System.Drawing.Point(16, 19)
        Me.OptBtn1.Name = "OptBtn1"
        Me.OptBtn1.Size = New System.Drawing.Size(56, 16)
        Me.OptBtn1.TabIndex = 0
        Me.OptBtn1.TabStop = True
        Me.OptBtn1.Text = "なし"
        '
        'CheckBlkScale
        '
        Me.CheckBlkScale.AutoSize = True
        Me.CheckBlkScale.Enabled = False
        Me.CheckBlkScale.Location = New System.Drawing.Point(16, 72)
        Me.CheckBlkScale.Name = "CheckBlkScale"
        Me.CheckBlkScale.Size = New System.Drawing.Size(81, 16)
        Me.CheckBlkScale.TabIndex = 14
        Me.CheckBlkScale.Text = "尺度を適用"
        Me.CheckBlkScale.UseVisualStyleBackColor = True
        '
        'LabelB
        '
        Me.LabelB.Enabled = False
        Me.LabelB.Location = New System.Drawing.Point(223, 21)
        Me.LabelB.Name = "LabelB"
        Me.LabelB.Size = New System.Drawing.Size(32, 16)
        Me.LabelB.TabIndex = 3
        Me.LabelB.Text = "基点"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(139, 21)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(24, 16)
        Me.Label16.TabIndex = 7
        Me.Label16.Text = "mm"
        '
        'TextBoxLTScale
        '
        Me.TextBoxLTScale.Location = New System.Drawing.Point(100, 17)
        Me.TextBoxLTScale.Name = "TextBoxLTScale"
        Me.TextBoxLTScale.Size = New System.Drawing.Size(40, 19)
        Me.TextBoxLTScale.TabIndex = 1
        '
        'TextBoxTextsizeVar
        '
        Me.TextBoxTextsizeVar.BackColor = System.Drawing.SystemColors.Window
        Me.TextBoxTextsizeVar.Enabled = False
        Me.TextBoxTextsizeVar.Location = New System.Drawing.Point(100, 45)
        Me.TextBoxTextsizeVar.Name = "TextBoxTextsizeVar"
        Me.TextBoxTextsizeVar.Size = New System.Drawing.Size(40, 19)
        Me.TextBoxTextsizeVar.TabIndex = 4
        Me.TextBoxTextsizeVar.TabStop = False
        '
        'TextBoxTextsize
        '
        Me.TextBoxTextsize.Location = New System.Drawing.Point(100, 17)
        Me.TextBoxTextsize.Name = "TextBoxTextsize"
        Me.TextBoxTextsize.Size = New System.Drawing.Size(40, 19)
        Me.TextBoxTextsize.TabIndex = 0
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(14, 20)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(58, 17)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "線種尺度"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(14, 48)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(88, 16)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "⇒図面上の高さ"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(14, 21)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 16)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "紙上の文字高さ"
        '
        'ComboTbl
        '
        Me.ComboTbl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboTbl.Location = New System.Drawing.Point(57, 97)
        Me.ComboTbl.Name = "ComboTbl"
        Me.ComboTbl.Size = New System.Drawing.Size(98, 20)
        Me.ComboTbl.Sorted = True
        Me.ComboTbl.TabIndex = 2
        '
        'ComboTxt
        '
        Me.ComboTxt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboTxt.Location = New System.Drawing.Point(57, 45)
        Me.ComboTxt.Name = "ComboTxt"
        Me.ComboTxt.Size = New System.Drawing.Size(98, 20)
        Me.ComboTxt.Sorted = True
        Me.ComboTxt.TabIndex = 1
        '
        'ComboDim
        '
        Me.ComboDim.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboDim.Location = New System.Drawing.Point(57, 18)
        Me.ComboDim.Name = "ComboDim"
        Me.ComboDim.Size = New System.Drawing.Size(98, 20)
        Me.ComboDim.Sorted = True
        Me.ComboDim.TabIndex = 0
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(8, 100)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(32, 16)
        Me.Label15.TabIndex = 2
        Me.Label15.Text = "表"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(8, 48)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(32, 16)
        Me.Label14.TabIndex = 1
        Me.Label14.Text = "文字"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(8, 21)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(32, 16)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "寸法"
        '
        'CommandButtonOK
        '
        Me.CommandButtonOK.Location = New System.Drawing.Point(310, 331)
        Me.CommandButtonOK.Name = "CommandButtonOK"
        Me.CommandButtonOK.Size = New System.Drawing.Size(96, 24)
        Me.CommandButtonOK.TabIndex = 0
        Me.CommandButtonOK.Text = "O K"
        '
        'CommandButtonCancel
        '
        Me.CommandButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CommandButtonCancel.Location = New System.Drawing.Point(420, 331)
        Me.CommandButtonCancel.Name = "CommandButtonCancel"
        Me.CommandButtonCancel.Size = New System.Drawing.Size(96, 24)
        Me.CommandButtonCancel.TabIndex = 1
        Me.CommandButtonCancel.Text = "キャンセル"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.TextBoxTextsize)
        Me.GroupBox5.Controls.Add(Me.Label16)
        Me.GroupBox5.Controls.Add(Me.TextBoxTextsizeVar)
        Me.GroupBox5.Controls.Add(Me.Label11)
        Me.GroupBox5.Controls.Add(Me.Label10)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 190)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(165, 78)
        Me.GroupBox5.TabIndex = 12
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "文字高さ/線種尺度"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.ComboBoxMLdr)
        Me.GroupBox6.Controls.Add(Me.Label9)
        Me.GroupBox6.Controls.Add(Me.ComboTbl)
        Me.GroupBox6.Controls.Add(Me.ComboDim)
        Me.GroupBox6.Controls.Add(Me.ComboTxt)
        Me.GroupBox6.Controls.Add(Me.Label13)
        Me.GroupBox6.Controls.Add(Me.Label14)
        Me.GroupBox6.Controls.Add(Me.Label15)
        Me.GroupBox6.Location = New System.Drawing.Point(183, 190)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(167, 130)
        Me.GroupBox6.TabIndex = 13
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "スタイル設定"
        '
        'ComboBoxMLdr
        '
        Me.ComboBoxMLdr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxMLdr.FormattingEnabled = True
        Me.ComboBoxMLdr.Location = New System.Drawing.Point(57, 71)
        Me.ComboBoxMLdr.Name = "ComboBoxMLdr"
        Me.ComboBoxMLdr.Size = New System.Drawing.Size(98, 20)
        Me.ComboBoxMLdr.Sorted = True
        Me.ComboBoxMLdr.TabIndex = 14
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 74)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(85, 19)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "引出線"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.TextBoxLTScale)
        Me.GroupBox7.Controls.Add(Me.Label12)
        Me.GroupBox7.Location = New System.Drawing.Point(12, 274)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(165, 46)
        Me.GroupBox7.TabIndex = 14
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "線種尺度"
        '
        'ButtonScaleList
        '
        Me.ButtonScaleList.Location = New System.Drawing.Point(153, 59)
        Me.ButtonScaleList.Name = "ButtonScaleList"
        Me.ButtonScaleList.Size = New System.Drawing.Size(31, 19)
        Me.ButtonScaleList.TabIndex = 15
        Me.ButtonScaleList.Tag = ""
        Me.ButtonScaleList.Text = "..."
        Me.ToolTip1.SetToolTip(Me.ButtonScaleList, "ユーザ縮尺リストを編集")
        Me.ButtonScaleList.UseVisualStyleBackColor = True
        '
        'LabelScale
        '
        Me.LabelScale.Location = New System.Drawing.Point(272, 57)
        Me.LabelScale.Name = "LabelScale"
        Me.LabelScale.Size = New System.Drawing.Size(78, 27)
        Me.LabelScale.TabIndex = 16
        Me.LabelScale.Text = "全体の尺度" & vbCrLf & "(寸法)"
        Me.LabelScale.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FrmSetDwg_Model
        '
        Me.AcceptButton = Me.CommandButtonOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.CommandButtonCancel
        Me.ClientSize = New System.Drawing.Size(527, 359)
        Me.Controls.Add(Me.LabelScale)
        Me.Controls.Add(Me.Image2)
        Me.Controls.Add(Me.ButtonScaleList)
        Me.Controls.Add(Me.Image1)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.OptionButtonH)
        Me.Controls.Add(Me.OptionButtonV)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.CommandButtonLyrTB)
        Me.Controls.Add(Me.CommandButtonCancel)
        Me.Controls.Add(Me.CommandButtonOK)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.ComboScale)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBoxScale)
        Me.Controls.Add(Me.TextBoxH)
        Me.Controls.Add(Me.TextBoxW)
        Me.Controls.Add(Me.ComboSize)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label5)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSetDwg_Model"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "モデル－図面設定"
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TextBoxW As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxH As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents ComboSize As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxScale As System.Windows.Forms.TextBox
    Friend WithEvents OptBtn3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptBtn2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptBtn1 As System.Windows.Forms.RadioButton
    Friend WithEvents ComboScale As System.Windows.Forms.ComboBox
    Friend WithEvents Image2 As System.Windows.Forms.PictureBox
    Friend WithEvents Image1 As System.Windows.Forms.PictureBox
    Friend WithEvents OptionButtonV As System.Windows.Forms.RadioButton
    Friend WithEvents OptionButtonH As System.Windows.Forms.RadioButton
    Friend WithEvents CommandButtonLyrTB As System.Windows.Forms.Button
    Friend WithEvents CommandButtonLAS As System.Windows.Forms.Button
    Friend WithEvents CommandButtonTXT As System.Windows.Forms.Button
    Friend WithEvents CheckBoxTXT As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxLyrTXT As System.Windows.Forms.ComboBox
    Friend WithEvents CommandButtonDIM As System.Windows.Forms.Button
    Friend WithEvents CheckBoxDIM As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxLyrDIM As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxColor As System.Windows.Forms.ComboBox
    Friend WithEvents CommandButtonR As System.Windows.Forms.Button
    Friend WithEvents TextBoxBlock As System.Windows.Forms.TextBox
    Friend WithEvents ComboBase As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxLTScale As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxTextsizeVar As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxTextsize As System.Windows.Forms.TextBox
    Friend WithEvents ComboTbl As System.Windows.Forms.ComboBox
    Friend WithEvents ComboTxt As System.Windows.Forms.ComboBox
    Friend WithEvents ComboDim As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxDimAS As System.Windows.Forms.CheckBox
    Friend WithEvents CommandButtonOK As System.Windows.Forms.Button
    Friend WithEvents CommandButtonCancel As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TextBoxDIM As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxDIMC As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxTXTC As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBlkScale As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTXT2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDIM2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxLyr As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxLyr As System.Windows.Forms.ComboBox
    Friend WithEvents LabelB As System.Windows.Forms.Label
    Friend WithEvents LabelL As System.Windows.Forms.Label
    Friend WithEvents ComboBoxMLdr As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxAnno As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonScaleList As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents LabelScale As System.Windows.Forms.Label
    Friend WithEvents TextBoxTXT As System.Windows.Forms.TextBox
End Class
