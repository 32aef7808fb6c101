<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSetDwg_Layout
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSetDwg_Layout))
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.LabelL = New System.Windows.Forms.Label
        Me.ComboBoxLyr = New System.Windows.Forms.ComboBox
        Me.CheckBoxLyr = New System.Windows.Forms.CheckBox
        Me.CommandButtonR = New System.Windows.Forms.Button
        Me.TextBoxBlock = New System.Windows.Forms.TextBox
        Me.ComboBase = New System.Windows.Forms.ComboBox
        Me.LabelB = New System.Windows.Forms.Label
        Me.OptBtn3 = New System.Windows.Forms.RadioButton
        Me.OptBtn2 = New System.Windows.Forms.RadioButton
        Me.OptBtn1 = New System.Windows.Forms.RadioButton
        Me.CheckBoxVP = New System.Windows.Forms.CheckBox
        Me.CommandButtonCancel = New System.Windows.Forms.Button
        Me.CommandButtonOK = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.CheckBoxPD = New System.Windows.Forms.CheckBox
        Me.ComboBoxColor = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.ComboBoxPType = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.TextBoxH = New System.Windows.Forms.TextBox
        Me.TextBoxW = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.ComboPlot = New System.Windows.Forms.ComboBox
        Me.ComboBoxPS = New System.Windows.Forms.ComboBox
        Me.CommandButtonPSR = New System.Windows.Forms.Button
        Me.TextBoxLayout = New System.Windows.Forms.TextBox
        Me.CheckBoxLayout = New System.Windows.Forms.CheckBox
        Me.CheckBoxPSsave = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TextBoxPoY = New System.Windows.Forms.TextBox
        Me.TextBoxPoX = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.CheckBoxPc = New System.Windows.Forms.CheckBox
        Me.LabelPoffset = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.CheckBoxShow = New System.Windows.Forms.CheckBox
        Me.CheckBoxPStyle = New System.Windows.Forms.CheckBox
        Me.ComboPStyle = New System.Windows.Forms.ComboBox
        Me.LabelPS = New System.Windows.Forms.Label
        Me.Image4 = New System.Windows.Forms.PictureBox
        Me.Image1 = New System.Windows.Forms.PictureBox
        Me.OptionButtonH = New System.Windows.Forms.RadioButton
        Me.OptionButtonV = New System.Windows.Forms.RadioButton
        Me.Image3 = New System.Windows.Forms.PictureBox
        Me.Image2 = New System.Windows.Forms.PictureBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.ComboSize = New System.Windows.Forms.ComboBox
        Me.TextBoxPSsave = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.Image4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.LabelL)
        Me.GroupBox4.Controls.Add(Me.ComboBoxLyr)
        Me.GroupBox4.Controls.Add(Me.CheckBoxLyr)
        Me.GroupBox4.Controls.Add(Me.CommandButtonR)
        Me.GroupBox4.Controls.Add(Me.TextBoxBlock)
        Me.GroupBox4.Controls.Add(Me.ComboBase)
        Me.GroupBox4.Controls.Add(Me.LabelB)
        Me.GroupBox4.Controls.Add(Me.OptBtn3)
        Me.GroupBox4.Controls.Add(Me.OptBtn2)
        Me.GroupBox4.Controls.Add(Me.OptBtn1)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 233)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(312, 95)
        Me.GroupBox4.TabIndex = 13
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "図面枠"
        '
        'LabelL
        '
        Me.LabelL.Enabled = False
        Me.LabelL.Location = New System.Drawing.Point(15, 70)
        Me.LabelL.Name = "LabelL"
        Me.LabelL.Size = New System.Drawing.Size(32, 16)
        Me.LabelL.TabIndex = 21
        Me.LabelL.Text = "画層"
        '
        'ComboBoxLyr
        '
        Me.ComboBoxLyr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLyr.Location = New System.Drawing.Point(53, 67)
        Me.ComboBoxLyr.Name = "ComboBoxLyr"
        Me.ComboBoxLyr.Size = New System.Drawing.Size(99, 20)
        Me.ComboBoxLyr.Sorted = True
        Me.ComboBoxLyr.TabIndex = 19
        '
        'CheckBoxLyr
        '
        Me.CheckBoxLyr.AutoSize = True
        Me.CheckBoxLyr.Location = New System.Drawing.Point(167, 70)
        Me.CheckBoxLyr.Name = "CheckBoxLyr"
        Me.CheckBoxLyr.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxLyr.TabIndex = 20
        Me.CheckBoxLyr.Text = "現在画層"
        Me.CheckBoxLyr.UseVisualStyleBackColor = True
        '
        'CommandButtonR
        '
        Me.CommandButtonR.Enabled = False
        Me.CommandButtonR.Location = New System.Drawing.Point(250, 42)
        Me.CommandButtonR.Name = "CommandButtonR"
        Me.CommandButtonR.Size = New System.Drawing.Size(56, 22)
        Me.CommandButtonR.TabIndex = 6
        Me.CommandButtonR.Text = "参照"
        '
        'TextBoxBlock
        '
        Me.TextBoxBlock.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxBlock.Enabled = False
        Me.TextBoxBlock.Location = New System.Drawing.Point(16, 43)
        Me.TextBoxBlock.Name = "TextBoxBlock"
        Me.TextBoxBlock.Size = New System.Drawing.Size(232, 19)
        Me.TextBoxBlock.TabIndex = 5
        '
        'ComboBase
        '
        Me.ComboBase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBase.Enabled = False
        Me.ComboBase.Location = New System.Drawing.Point(248, 16)
        Me.ComboBase.Name = "ComboBase"
        Me.ComboBase.Size = New System.Drawing.Size(56, 20)
        Me.ComboBase.TabIndex = 4
        '
        'LabelB
        '
        Me.LabelB.Enabled = False
        Me.LabelB.Location = New System.Drawing.Point(217, 21)
        Me.LabelB.Name = "LabelB"
        Me.LabelB.Size = New System.Drawing.Size(32, 16)
        Me.LabelB.TabIndex = 3
        Me.LabelB.Text = "基点"
        '
        'OptBtn3
        '
        Me.OptBtn3.Location = New System.Drawing.Point(152, 19)
        Me.OptBtn3.Name = "OptBtn3"
        Me.OptBtn3.Size = New System.Drawing.Size(56, 16)
        Me.OptBtn3.TabIndex = 2
        Me.OptBtn3.Text = "ブロック"
        '
        'OptBtn2
        '
        Me.OptBtn2.Location = New System.Drawing.Point(80, 19)
        Me.OptBtn2.Name = "OptBtn2"
        Me.OptBtn2.Size = New System.Drawing.Size(72, 16)
        Me.OptBtn2.TabIndex = 1
        Me.OptBtn2.Text = "ポリライン"
        '
        'OptBtn1
        '
        Me.OptBtn1.Checked = True
        Me.OptBtn1.Location = New System.Drawing.Point(24, 19)
        Me.OptBtn1.Name = "OptBtn1"
        Me.OptBtn1.Size = New System.Drawing.Size(56, 16)
        Me.OptBtn1.TabIndex = 0
        Me.OptBtn1.TabStop = True
        Me.OptBtn1.Text = "なし"
        '
        'CheckBoxVP
        '
        Me.CheckBoxVP.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBoxVP.Location = New System.Drawing.Point(8, 59)
        Me.CheckBoxVP.Name = "CheckBoxVP"
        Me.CheckBoxVP.Size = New System.Drawing.Size(134, 36)
        Me.CheckBoxVP.TabIndex = 19
        Me.CheckBoxVP.Text = "続けて" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ビューポート設定"
        '
        'CommandButtonCancel
        '
        Me.CommandButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CommandButtonCancel.Location = New System.Drawing.Point(376, 343)
        Me.CommandButtonCancel.Name = "CommandButtonCancel"
        Me.CommandButtonCancel.Size = New System.Drawing.Size(96, 24)
        Me.CommandButtonCancel.TabIndex = 1
        Me.CommandButtonCancel.Text = "キャンセル"
        '
        'CommandButtonOK
        '
        Me.CommandButtonOK.Location = New System.Drawing.Point(256, 343)
        Me.CommandButtonOK.Name = "CommandButtonOK"
        Me.CommandButtonOK.Size = New System.Drawing.Size(104, 24)
        Me.CommandButtonOK.TabIndex = 0
        Me.CommandButtonOK.Text = "O K"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CheckBoxPD)
        Me.GroupBox3.Controls.Add(Me.ComboBoxColor)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.CheckBoxVP)
        Me.GroupBox3.Location = New System.Drawing.Point(328, 180)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(144, 148)
        Me.GroupBox3.TabIndex = 18
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "オプション"
        '
        'CheckBoxPD
        '
        Me.CheckBoxPD.Location = New System.Drawing.Point(8, 18)
        Me.CheckBoxPD.Name = "CheckBoxPD"
        Me.CheckBoxPD.Size = New System.Drawing.Size(124, 41)
        Me.CheckBoxPD.TabIndex = 1
        Me.CheckBoxPD.Text = "レイアウトでモデル/ペーパー空間の寸法を合わせる"
        Me.ToolTip1.SetToolTip(Me.CheckBoxPD, "寸法スタイルにはレイアウト尺度（ペーパー空間尺度）が適用され、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ビューポートとペーパー空間の間の尺度設定に応じた寸法が記入されます。")
        '
        'ComboBoxColor
        '
        Me.ComboBoxColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxColor.Location = New System.Drawing.Point(26, 118)
        Me.ComboBoxColor.Name = "ComboBoxColor"
        Me.ComboBoxColor.Size = New System.Drawing.Size(96, 20)
        Me.ComboBoxColor.TabIndex = 1
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 98)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(130, 21)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "レイアウトタブの背景色"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 16)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "レイアウト名"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 16)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "ページ設定"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(6, 59)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(66, 17)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "プリンタ名"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(6, 83)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(66, 16)
        Me.Label4.TabIndex = 26
        Me.Label4.Text = "用紙サイズ"
        '
        'ComboBoxPType
        '
        Me.ComboBoxPType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxPType.Location = New System.Drawing.Point(72, 133)
        Me.ComboBoxPType.Name = "ComboBoxPType"
        Me.ComboBoxPType.Size = New System.Drawing.Size(112, 20)
        Me.ComboBoxPType.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(6, 136)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 14)
        Me.Label5.TabIndex = 34
        Me.Label5.Text = "印刷領域"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(190, 107)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(24, 15)
        Me.Label6.TabIndex = 33
        Me.Label6.Text = "mm"
        '
        'TextBoxH
        '
        Me.TextBoxH.BackColor = System.Drawing.SystemColors.Control
        Me.TextBoxH.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxH.Location = New System.Drawing.Point(136, 104)
        Me.TextBoxH.Name = "TextBoxH"
        Me.TextBoxH.ReadOnly = True
        Me.TextBoxH.Size = New System.Drawing.Size(48, 19)
        Me.TextBoxH.TabIndex = 8
        Me.TextBoxH.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxW
        '
        Me.TextBoxW.BackColor = System.Drawing.SystemColors.Control
        Me.TextBoxW.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxW.Location = New System.Drawing.Point(72, 104)
        Me.TextBoxW.Name = "TextBoxW"
        Me.TextBoxW.ReadOnly = True
        Me.TextBoxW.Size = New System.Drawing.Size(48, 19)
        Me.TextBoxW.TabIndex = 7
        Me.TextBoxW.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(125, 106)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(8, 15)
        Me.Label9.TabIndex = 32
        Me.Label9.Text = "x"
        '
        'ComboPlot
        '
        Me.ComboPlot.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPlot.Location = New System.Drawing.Point(72, 56)
        Me.ComboPlot.Name = "ComboPlot"
        Me.ComboPlot.Size = New System.Drawing.Size(248, 20)
        Me.ComboPlot.Sorted = True
        Me.ComboPlot.TabIndex = 5
        '
        'ComboBoxPS
        '
        Me.ComboBoxPS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxPS.Location = New System.Drawing.Point(72, 32)
        Me.ComboBoxPS.Name = "ComboBoxPS"
        Me.ComboBoxPS.Size = New System.Drawing.Size(192, 20)
        Me.ComboBoxPS.Sorted = False
        Me.ComboBoxPS.TabIndex = 3
        '
        'CommandButtonPSR
        '
        Me.CommandButtonPSR.Location = New System.Drawing.Point(264, 31)
        Me.CommandButtonPSR.Name = "CommandButtonPSR"
        Me.CommandButtonPSR.Size = New System.Drawing.Size(56, 22)
        Me.CommandButtonPSR.TabIndex = 4
        Me.CommandButtonPSR.Text = "参照"
        '
        'TextBoxLayout
        '
        Me.TextBoxLayout.Location = New System.Drawing.Point(72, 8)
        Me.TextBoxLayout.Name = "TextBoxLayout"
        Me.TextBoxLayout.Size = New System.Drawing.Size(248, 19)
        Me.TextBoxLayout.TabIndex = 2
        '
        'CheckBoxLayout
        '
        Me.CheckBoxLayout.Location = New System.Drawing.Point(336, 10)
        Me.CheckBoxLayout.Name = "CheckBoxLayout"
        Me.CheckBoxLayout.Size = New System.Drawing.Size(128, 16)
        Me.CheckBoxLayout.TabIndex = 14
        Me.CheckBoxLayout.Text = "レイアウト新規作成"
        '
        'CheckBoxPSsave
        '
        Me.CheckBoxPSsave.Location = New System.Drawing.Point(336, 30)
        Me.CheckBoxPSsave.Name = "CheckBoxPSsave"
        Me.CheckBoxPSsave.Size = New System.Drawing.Size(136, 24)
        Me.CheckBoxPSsave.TabIndex = 15
        Me.CheckBoxPSsave.Text = "ページ設定を保存"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TextBoxPoY)
        Me.GroupBox2.Controls.Add(Me.TextBoxPoX)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.CheckBoxPc)
        Me.GroupBox2.Controls.Add(Me.LabelPoffset)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Location = New System.Drawing.Point(328, 56)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(144, 118)
        Me.GroupBox2.TabIndex = 16
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "印刷オフセット"
        '
        'TextBoxPoY
        '
        Me.TextBoxPoY.Location = New System.Drawing.Point(49, 85)
        Me.TextBoxPoY.Name = "TextBoxPoY"
        Me.TextBoxPoY.Size = New System.Drawing.Size(44, 19)
        Me.TextBoxPoY.TabIndex = 3
        Me.TextBoxPoY.Text = "0.0"
        Me.TextBoxPoY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxPoX
        '
        Me.TextBoxPoX.Location = New System.Drawing.Point(49, 62)
        Me.TextBoxPoX.Name = "TextBoxPoX"
        Me.TextBoxPoX.Size = New System.Drawing.Size(44, 19)
        Me.TextBoxPoX.TabIndex = 2
        Me.TextBoxPoX.Text = "0.0"
        Me.TextBoxPoX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(99, 64)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(24, 16)
        Me.Label16.TabIndex = 6
        Me.Label16.Text = "mm"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(99, 88)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(24, 16)
        Me.Label17.TabIndex = 7
        Me.Label17.Text = "mm"
        '
        'CheckBoxPc
        '
        Me.CheckBoxPc.Location = New System.Drawing.Point(27, 40)
        Me.CheckBoxPc.Name = "CheckBoxPc"
        Me.CheckBoxPc.Size = New System.Drawing.Size(88, 16)
        Me.CheckBoxPc.TabIndex = 1
        Me.CheckBoxPc.Text = "印刷の中心"
        '
        'LabelPoffset
        '
        Me.LabelPoffset.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelPoffset.Location = New System.Drawing.Point(6, 19)
        Me.LabelPoffset.Name = "LabelPoffset"
        Me.LabelPoffset.Size = New System.Drawing.Size(128, 16)
        Me.LabelPoffset.TabIndex = 0
        Me.LabelPoffset.Text = "LabelPoffset"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(25, 64)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(24, 16)
        Me.Label14.TabIndex = 4
        Me.Label14.Text = "X ："
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(25, 88)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(24, 16)
        Me.Label15.TabIndex = 5
        Me.Label15.Text = "Y ："
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.CheckBoxShow)
        Me.GroupBox6.Controls.Add(Me.CheckBoxPStyle)
        Me.GroupBox6.Controls.Add(Me.ComboPStyle)
        Me.GroupBox6.Controls.Add(Me.LabelPS)
        Me.GroupBox6.Location = New System.Drawing.Point(8, 164)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(312, 64)
        Me.GroupBox6.TabIndex = 12
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "印刷スタイル"
        '
        'CheckBoxShow
        '
        Me.CheckBoxShow.Enabled = False
        Me.CheckBoxShow.Location = New System.Drawing.Point(184, 16)
        Me.CheckBoxShow.Name = "CheckBoxShow"
        Me.CheckBoxShow.Size = New System.Drawing.Size(120, 16)
        Me.CheckBoxShow.TabIndex = 40
        Me.CheckBoxShow.Text = "印刷スタイルを表示"
        '
        'CheckBoxPStyle
        '
        Me.CheckBoxPStyle.Location = New System.Drawing.Point(16, 16)
        Me.CheckBoxPStyle.Name = "CheckBoxPStyle"
        Me.CheckBoxPStyle.Size = New System.Drawing.Size(152, 16)
        Me.CheckBoxPStyle.TabIndex = 39
        Me.CheckBoxPStyle.Text = "印刷スタイルを使って印刷"
        '
        'ComboPStyle
        '
        Me.ComboPStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPStyle.Enabled = False
        Me.ComboPStyle.Location = New System.Drawing.Point(104, 36)
        Me.ComboPStyle.Name = "ComboPStyle"
        Me.ComboPStyle.Size = New System.Drawing.Size(200, 20)
        Me.ComboPStyle.Sorted = True
        Me.ComboPStyle.TabIndex = 38
        '
        'LabelPS
        '
        Me.LabelPS.Enabled = False
        Me.LabelPS.Location = New System.Drawing.Point(14, 37)
        Me.LabelPS.Name = "LabelPS"
        Me.LabelPS.Size = New System.Drawing.Size(80, 16)
        Me.LabelPS.TabIndex = 37
        Me.LabelPS.Text = "印刷スタイル名"
        '
        'Image4
        '
        Me.Image4.Image = CType(resources.GetObject("Image4.Image"), System.Drawing.Image)
        Me.Image4.Location = New System.Drawing.Point(275, 115)
        Me.Image4.Name = "Image4"
        Me.Image4.Size = New System.Drawing.Size(25, 32)
        Me.Image4.TabIndex = 50
        Me.Image4.TabStop = False
        '
        'Image1
        '
        Me.Image1.Image = CType(resources.GetObject("Image1.Image"), System.Drawing.Image)
        Me.Image1.Location = New System.Drawing.Point(272, 120)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(32, 25)
        Me.Image1.TabIndex = 49
        Me.Image1.TabStop = False
        '
        'OptionButtonH
        '
        Me.OptionButtonH.Checked = True
        Me.OptionButtonH.Location = New System.Drawing.Point(227, 130)
        Me.OptionButtonH.Name = "OptionButtonH"
        Me.OptionButtonH.Size = New System.Drawing.Size(32, 24)
        Me.OptionButtonH.TabIndex = 11
        Me.OptionButtonH.TabStop = True
        Me.OptionButtonH.Text = "横"
        '
        'OptionButtonV
        '
        Me.OptionButtonV.Location = New System.Drawing.Point(227, 112)
        Me.OptionButtonV.Name = "OptionButtonV"
        Me.OptionButtonV.Size = New System.Drawing.Size(32, 20)
        Me.OptionButtonV.TabIndex = 10
        Me.OptionButtonV.Text = "縦"
        '
        'Image3
        '
        Me.Image3.Image = CType(resources.GetObject("Image3.Image"), System.Drawing.Image)
        Me.Image3.Location = New System.Drawing.Point(275, 115)
        Me.Image3.Name = "Image3"
        Me.Image3.Size = New System.Drawing.Size(25, 32)
        Me.Image3.TabIndex = 52
        Me.Image3.TabStop = False
        '
        'Image2
        '
        Me.Image2.Image = CType(resources.GetObject("Image2.Image"), System.Drawing.Image)
        Me.Image2.Location = New System.Drawing.Point(272, 120)
        Me.Image2.Name = "Image2"
        Me.Image2.Size = New System.Drawing.Size(32, 25)
        Me.Image2.TabIndex = 51
        Me.Image2.TabStop = False
        '
        'ComboSize
        '
        Me.ComboSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSize.ItemHeight = 12
        Me.ComboSize.Location = New System.Drawing.Point(72, 80)
        Me.ComboSize.Name = "ComboSize"
        Me.ComboSize.Size = New System.Drawing.Size(248, 20)
        Me.ComboSize.TabIndex = 6
        '
        'TextBoxPSsave
        '
        Me.TextBoxPSsave.Location = New System.Drawing.Point(72, 32)
        Me.TextBoxPSsave.Name = "TextBoxPSsave"
        Me.TextBoxPSsave.Size = New System.Drawing.Size(248, 19)
        Me.TextBoxPSsave.TabIndex = 53
        '
        'FrmSetDwg_Layout
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.CommandButtonCancel
        Me.ClientSize = New System.Drawing.Size(480, 379)
        Me.Controls.Add(Me.Image3)
        Me.Controls.Add(Me.Image2)
        Me.Controls.Add(Me.Image4)
        Me.Controls.Add(Me.Image1)
        Me.Controls.Add(Me.OptionButtonH)
        Me.Controls.Add(Me.TextBoxLayout)
        Me.Controls.Add(Me.TextBoxH)
        Me.Controls.Add(Me.TextBoxW)
        Me.Controls.Add(Me.OptionButtonV)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.CheckBoxPSsave)
        Me.Controls.Add(Me.CheckBoxLayout)
        Me.Controls.Add(Me.CommandButtonPSR)
        Me.Controls.Add(Me.ComboBoxPS)
        Me.Controls.Add(Me.ComboPlot)
        Me.Controls.Add(Me.ComboBoxPType)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.ComboSize)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.CommandButtonCancel)
        Me.Controls.Add(Me.CommandButtonOK)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBoxPSsave)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSetDwg_Layout"
        Me.ShowInTaskbar = False
        Me.Text = "レイアウト－図面設定"
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.Image4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents CommandButtonR As System.Windows.Forms.Button
    Friend WithEvents TextBoxBlock As System.Windows.Forms.TextBox
    Friend WithEvents ComboBase As System.Windows.Forms.ComboBox
    Friend WithEvents LabelB As System.Windows.Forms.Label
    Friend WithEvents OptBtn3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptBtn2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptBtn1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBoxColor As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBoxH As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxW As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxLayout As System.Windows.Forms.TextBox
    Friend WithEvents CommandButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ComboPlot As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxPS As System.Windows.Forms.ComboBox
    Friend WithEvents CommandButtonPSR As System.Windows.Forms.Button
    Friend WithEvents ComboPStyle As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxPStyle As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxShow As System.Windows.Forms.CheckBox
    Friend WithEvents CommandButtonOK As System.Windows.Forms.Button
    Friend WithEvents CheckBoxLayout As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxPSsave As System.Windows.Forms.CheckBox
    Friend WithEvents LabelPoffset As System.Windows.Forms.Label
    Friend WithEvents CheckBoxPc As System.Windows.Forms.CheckBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxVP As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxPD As System.Windows.Forms.CheckBox
    Friend WithEvents Image4 As System.Windows.Forms.PictureBox
    Friend WithEvents Image1 As System.Windows.Forms.PictureBox
    Friend WithEvents OptionButtonH As System.Windows.Forms.RadioButton
    Friend WithEvents OptionButtonV As System.Windows.Forms.RadioButton
    Friend WithEvents Image3 As System.Windows.Forms.PictureBox
    Friend WithEvents Image2 As System.Windows.Forms.PictureBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ComboBoxPType As System.Windows.Forms.ComboBox
    Friend WithEvents ComboSize As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxPSsave As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxPoX As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxPoY As System.Windows.Forms.TextBox

    Friend WithEvents LabelL As System.Windows.Forms.Label
    Friend WithEvents ComboBoxLyr As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxLyr As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents LabelPS As System.Windows.Forms.Label
End Class
