<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSet_ViewPorts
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

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CheckBoxV1 = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.ComboScale1 = New System.Windows.Forms.ComboBox
        Me.TextBoxScale1 = New System.Windows.Forms.TextBox
        Me.Labelv1 = New System.Windows.Forms.Label
        Me.CommandButtonVL1 = New System.Windows.Forms.Button
        Me.CheckBoxVL1 = New System.Windows.Forms.CheckBox
        Me.ComboBoxUCS1 = New System.Windows.Forms.ComboBox
        Me.CheckBoxVR1 = New System.Windows.Forms.CheckBox
        Me.CheckBoxVR2 = New System.Windows.Forms.CheckBox
        Me.ComboBoxUCS2 = New System.Windows.Forms.ComboBox
        Me.CheckBoxVL2 = New System.Windows.Forms.CheckBox
        Me.CommandButtonVL2 = New System.Windows.Forms.Button
        Me.ComboScale2 = New System.Windows.Forms.ComboBox
        Me.TextBoxScale2 = New System.Windows.Forms.TextBox
        Me.Labelv2 = New System.Windows.Forms.Label
        Me.CheckBoxV2 = New System.Windows.Forms.CheckBox
        Me.CheckBoxVR3 = New System.Windows.Forms.CheckBox
        Me.ComboBoxUCS3 = New System.Windows.Forms.ComboBox
        Me.CheckBoxVL3 = New System.Windows.Forms.CheckBox
        Me.CommandButtonVL3 = New System.Windows.Forms.Button
        Me.ComboScale3 = New System.Windows.Forms.ComboBox
        Me.TextBoxScale3 = New System.Windows.Forms.TextBox
        Me.Labelv3 = New System.Windows.Forms.Label
        Me.CheckBoxV3 = New System.Windows.Forms.CheckBox
        Me.CheckBoxVR4 = New System.Windows.Forms.CheckBox
        Me.ComboBoxUCS4 = New System.Windows.Forms.ComboBox
        Me.CheckBoxVL4 = New System.Windows.Forms.CheckBox
        Me.CommandButtonVL4 = New System.Windows.Forms.Button
        Me.ComboScale4 = New System.Windows.Forms.ComboBox
        Me.TextBoxScale4 = New System.Windows.Forms.TextBox
        Me.Labelv4 = New System.Windows.Forms.Label
        Me.CheckBoxV4 = New System.Windows.Forms.CheckBox
        Me.CheckBoxVR5 = New System.Windows.Forms.CheckBox
        Me.ComboBoxUCS5 = New System.Windows.Forms.ComboBox
        Me.CheckBoxVL5 = New System.Windows.Forms.CheckBox
        Me.CommandButtonVL5 = New System.Windows.Forms.Button
        Me.ComboScale5 = New System.Windows.Forms.ComboBox
        Me.TextBoxScale5 = New System.Windows.Forms.TextBox
        Me.Labelv5 = New System.Windows.Forms.Label
        Me.CheckBoxV5 = New System.Windows.Forms.CheckBox
        Me.LabelDVP = New System.Windows.Forms.Label
        Me.CommandButtonDVP = New System.Windows.Forms.Button
        Me.CommandButtonCancel = New System.Windows.Forms.Button
        Me.CommandButtonOK = New System.Windows.Forms.Button
        Me.Image1 = New System.Windows.Forms.PictureBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.TextBox5 = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.CheckBoxLayer = New System.Windows.Forms.CheckBox
        Me.ComboBoxLayer = New System.Windows.Forms.ComboBox
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckBoxV1
        '
        Me.CheckBoxV1.Enabled = False
        Me.CheckBoxV1.Location = New System.Drawing.Point(14, 42)
        Me.CheckBoxV1.Name = "CheckBoxV1"
        Me.CheckBoxV1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBoxV1.Size = New System.Drawing.Size(96, 16)
        Me.CheckBoxV1.TabIndex = 2
        Me.CheckBoxV1.Text = "ビューポート 1"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(111, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "ビューポート尺度"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(247, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 24)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "ビューポートフリーズ画層"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(315, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 24)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "ビューをロック"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(359, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "UCSを変更"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(421, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 24)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "プランビュ-    (UCS)"
        '
        'ComboScale1
        '
        Me.ComboScale1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboScale1.Enabled = False
        Me.ComboScale1.Location = New System.Drawing.Point(111, 40)
        Me.ComboScale1.Name = "ComboScale1"
        Me.ComboScale1.Size = New System.Drawing.Size(72, 20)
        Me.ComboScale1.TabIndex = 3
        '
        'TextBoxScale1
        '
        Me.TextBoxScale1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxScale1.Enabled = False
        Me.TextBoxScale1.Location = New System.Drawing.Point(207, 41)
        Me.TextBoxScale1.Name = "TextBoxScale1"
        Me.TextBoxScale1.Size = New System.Drawing.Size(40, 19)
        Me.TextBoxScale1.TabIndex = 4
        Me.TextBoxScale1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Labelv1
        '
        Me.Labelv1.Enabled = False
        Me.Labelv1.Location = New System.Drawing.Point(188, 46)
        Me.Labelv1.Name = "Labelv1"
        Me.Labelv1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Labelv1.Size = New System.Drawing.Size(24, 10)
        Me.Labelv1.TabIndex = 11
        Me.Labelv1.Text = "1/"
        '
        'CommandButtonVL1
        '
        Me.CommandButtonVL1.Enabled = False
        Me.CommandButtonVL1.Location = New System.Drawing.Point(255, 38)
        Me.CommandButtonVL1.Name = "CommandButtonVL1"
        Me.CommandButtonVL1.Size = New System.Drawing.Size(56, 22)
        Me.CommandButtonVL1.TabIndex = 5
        Me.CommandButtonVL1.Text = "画層..."
        '
        'CheckBoxVL1
        '
        Me.CheckBoxVL1.Enabled = False
        Me.CheckBoxVL1.Location = New System.Drawing.Point(327, 42)
        Me.CheckBoxVL1.Name = "CheckBoxVL1"
        Me.CheckBoxVL1.Size = New System.Drawing.Size(16, 16)
        Me.CheckBoxVL1.TabIndex = 6
        '
        'ComboBoxUCS1
        '
        Me.ComboBoxUCS1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxUCS1.Enabled = False
        Me.ComboBoxUCS1.Location = New System.Drawing.Point(359, 40)
        Me.ComboBoxUCS1.Name = "ComboBoxUCS1"
        Me.ComboBoxUCS1.Size = New System.Drawing.Size(72, 20)
        Me.ComboBoxUCS1.Sorted = True
        Me.ComboBoxUCS1.TabIndex = 7
        '
        'CheckBoxVR1
        '
        Me.CheckBoxVR1.Enabled = False
        Me.CheckBoxVR1.Location = New System.Drawing.Point(444, 42)
        Me.CheckBoxVR1.Name = "CheckBoxVR1"
        Me.CheckBoxVR1.Size = New System.Drawing.Size(16, 16)
        Me.CheckBoxVR1.TabIndex = 8
        '
        'CheckBoxVR2
        '
        Me.CheckBoxVR2.Enabled = False
        Me.CheckBoxVR2.Location = New System.Drawing.Point(444, 66)
        Me.CheckBoxVR2.Name = "CheckBoxVR2"
        Me.CheckBoxVR2.Size = New System.Drawing.Size(16, 16)
        Me.CheckBoxVR2.TabIndex = 15
        '
        'ComboBoxUCS2
        '
        Me.ComboBoxUCS2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxUCS2.Enabled = False
        Me.ComboBoxUCS2.Location = New System.Drawing.Point(359, 64)
        Me.ComboBoxUCS2.Name = "ComboBoxUCS2"
        Me.ComboBoxUCS2.Size = New System.Drawing.Size(72, 20)
        Me.ComboBoxUCS2.Sorted = True
        Me.ComboBoxUCS2.TabIndex = 14
        '
        'CheckBoxVL2
        '
        Me.CheckBoxVL2.Enabled = False
        Me.CheckBoxVL2.Location = New System.Drawing.Point(327, 66)
        Me.CheckBoxVL2.Name = "CheckBoxVL2"
        Me.CheckBoxVL2.Size = New System.Drawing.Size(16, 16)
        Me.CheckBoxVL2.TabIndex = 13
        '
        'CommandButtonVL2
        '
        Me.CommandButtonVL2.Enabled = False
        Me.CommandButtonVL2.Location = New System.Drawing.Point(255, 62)
        Me.CommandButtonVL2.Name = "CommandButtonVL2"
        Me.CommandButtonVL2.Size = New System.Drawing.Size(56, 22)
        Me.CommandButtonVL2.TabIndex = 12
        Me.CommandButtonVL2.Text = "画層..."
        '
        'ComboScale2
        '
        Me.ComboScale2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboScale2.Enabled = False
        Me.ComboScale2.Location = New System.Drawing.Point(111, 64)
        Me.ComboScale2.Name = "ComboScale2"
        Me.ComboScale2.Size = New System.Drawing.Size(72, 20)
        Me.ComboScale2.TabIndex = 10
        '
        'TextBoxScale2
        '
        Me.TextBoxScale2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxScale2.Enabled = False
        Me.TextBoxScale2.Location = New System.Drawing.Point(207, 65)
        Me.TextBoxScale2.Name = "TextBoxScale2"
        Me.TextBoxScale2.Size = New System.Drawing.Size(40, 19)
        Me.TextBoxScale2.TabIndex = 11
        Me.TextBoxScale2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Labelv2
        '
        Me.Labelv2.Enabled = False
        Me.Labelv2.Location = New System.Drawing.Point(188, 70)
        Me.Labelv2.Name = "Labelv2"
        Me.Labelv2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Labelv2.Size = New System.Drawing.Size(24, 10)
        Me.Labelv2.TabIndex = 19
        Me.Labelv2.Text = "1/"
        '
        'CheckBoxV2
        '
        Me.CheckBoxV2.Enabled = False
        Me.CheckBoxV2.Location = New System.Drawing.Point(14, 66)
        Me.CheckBoxV2.Name = "CheckBoxV2"
        Me.CheckBoxV2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBoxV2.Size = New System.Drawing.Size(96, 16)
        Me.CheckBoxV2.TabIndex = 9
        Me.CheckBoxV2.Text = "ビューポート 2"
        '
        'CheckBoxVR3
        '
        Me.CheckBoxVR3.Enabled = False
        Me.CheckBoxVR3.Location = New System.Drawing.Point(444, 90)
        Me.CheckBoxVR3.Name = "CheckBoxVR3"
        Me.CheckBoxVR3.Size = New System.Drawing.Size(16, 16)
        Me.CheckBoxVR3.TabIndex = 22
        '
        'ComboBoxUCS3
        '
        Me.ComboBoxUCS3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxUCS3.Enabled = False
        Me.ComboBoxUCS3.Location = New System.Drawing.Point(359, 88)
        Me.ComboBoxUCS3.Name = "ComboBoxUCS3"
        Me.ComboBoxUCS3.Size = New System.Drawing.Size(72, 20)
        Me.ComboBoxUCS3.Sorted = True
        Me.ComboBoxUCS3.TabIndex = 21
        '
        'CheckBoxVL3
        '
        Me.CheckBoxVL3.Enabled = False
        Me.CheckBoxVL3.Location = New System.Drawing.Point(327, 90)
        Me.CheckBoxVL3.Name = "CheckBoxVL3"
        Me.CheckBoxVL3.Size = New System.Drawing.Size(16, 16)
        Me.CheckBoxVL3.TabIndex = 20
        '
        'CommandButtonVL3
        '
        Me.CommandButtonVL3.Enabled = False
        Me.CommandButtonVL3.Location = New System.Drawing.Point(255, 86)
        Me.CommandButtonVL3.Name = "CommandButtonVL3"
        Me.CommandButtonVL3.Size = New System.Drawing.Size(56, 22)
        Me.CommandButtonVL3.TabIndex = 19
        Me.CommandButtonVL3.Text = "画層..."
        '
        'ComboScale3
        '
        Me.ComboScale3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboScale3.Enabled = False
        Me.ComboScale3.Location = New System.Drawing.Point(111, 88)
        Me.ComboScale3.Name = "ComboScale3"
        Me.ComboScale3.Size = New System.Drawing.Size(72, 20)
        Me.ComboScale3.TabIndex = 17
        '
        'TextBoxScale3
        '
        Me.TextBoxScale3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxScale3.Enabled = False
        Me.TextBoxScale3.Location = New System.Drawing.Point(207, 89)
        Me.TextBoxScale3.Name = "TextBoxScale3"
        Me.TextBoxScale3.Size = New System.Drawing.Size(40, 19)
        Me.TextBoxScale3.TabIndex = 18
        Me.TextBoxScale3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Labelv3
        '
        Me.Labelv3.Enabled = False
        Me.Labelv3.Location = New System.Drawing.Point(188, 94)
        Me.Labelv3.Name = "Labelv3"
        Me.Labelv3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Labelv3.Size = New System.Drawing.Size(24, 10)
        Me.Labelv3.TabIndex = 27
        Me.Labelv3.Text = "1/"
        '
        'CheckBoxV3
        '
        Me.CheckBoxV3.Enabled = False
        Me.CheckBoxV3.Location = New System.Drawing.Point(14, 90)
        Me.CheckBoxV3.Name = "CheckBoxV3"
        Me.CheckBoxV3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBoxV3.Size = New System.Drawing.Size(96, 16)
        Me.CheckBoxV3.TabIndex = 16
        Me.CheckBoxV3.Text = "ビューポート 3"
        '
        'CheckBoxVR4
        '
        Me.CheckBoxVR4.Enabled = False
        Me.CheckBoxVR4.Location = New System.Drawing.Point(444, 114)
        Me.CheckBoxVR4.Name = "CheckBoxVR4"
        Me.CheckBoxVR4.Size = New System.Drawing.Size(16, 16)
        Me.CheckBoxVR4.TabIndex = 29
        '
        'ComboBoxUCS4
        '
        Me.ComboBoxUCS4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxUCS4.Enabled = False
        Me.ComboBoxUCS4.Location = New System.Drawing.Point(359, 112)
        Me.ComboBoxUCS4.Name = "ComboBoxUCS4"
        Me.ComboBoxUCS4.Size = New System.Drawing.Size(72, 20)
        Me.ComboBoxUCS4.Sorted = True
        Me.ComboBoxUCS4.TabIndex = 28
        '
        'CheckBoxVL4
        '
        Me.CheckBoxVL4.Enabled = False
        Me.CheckBoxVL4.Location = New System.Drawing.Point(327, 114)
        Me.CheckBoxVL4.Name = "CheckBoxVL4"
        Me.CheckBoxVL4.Size = New System.Drawing.Size(16, 16)
        Me.CheckBoxVL4.TabIndex = 27
        '
        'CommandButtonVL4
        '
        Me.CommandButtonVL4.Enabled = False
        Me.CommandButtonVL4.Location = New System.Drawing.Point(255, 110)
        Me.CommandButtonVL4.Name = "CommandButtonVL4"
        Me.CommandButtonVL4.Size = New System.Drawing.Size(56, 22)
        Me.CommandButtonVL4.TabIndex = 26
        Me.CommandButtonVL4.Text = "画層..."
        '
        'ComboScale4
        '
        Me.ComboScale4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboScale4.Enabled = False
        Me.ComboScale4.Location = New System.Drawing.Point(111, 112)
        Me.ComboScale4.Name = "ComboScale4"
        Me.ComboScale4.Size = New System.Drawing.Size(72, 20)
        Me.ComboScale4.TabIndex = 24
        '
        'TextBoxScale4
        '
        Me.TextBoxScale4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxScale4.Enabled = False
        Me.TextBoxScale4.Location = New System.Drawing.Point(207, 113)
        Me.TextBoxScale4.Name = "TextBoxScale4"
        Me.TextBoxScale4.Size = New System.Drawing.Size(40, 19)
        Me.TextBoxScale4.TabIndex = 25
        Me.TextBoxScale4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Labelv4
        '
        Me.Labelv4.Enabled = False
        Me.Labelv4.Location = New System.Drawing.Point(188, 118)
        Me.Labelv4.Name = "Labelv4"
        Me.Labelv4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Labelv4.Size = New System.Drawing.Size(24, 10)
        Me.Labelv4.TabIndex = 35
        Me.Labelv4.Text = "1/"
        '
        'CheckBoxV4
        '
        Me.CheckBoxV4.Enabled = False
        Me.CheckBoxV4.Location = New System.Drawing.Point(14, 114)
        Me.CheckBoxV4.Name = "CheckBoxV4"
        Me.CheckBoxV4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBoxV4.Size = New System.Drawing.Size(96, 16)
        Me.CheckBoxV4.TabIndex = 23
        Me.CheckBoxV4.Text = "ビューポート 4"
        '
        'CheckBoxVR5
        '
        Me.CheckBoxVR5.Enabled = False
        Me.CheckBoxVR5.Location = New System.Drawing.Point(444, 138)
        Me.CheckBoxVR5.Name = "CheckBoxVR5"
        Me.CheckBoxVR5.Size = New System.Drawing.Size(16, 16)
        Me.CheckBoxVR5.TabIndex = 36
        '
        'ComboBoxUCS5
        '
        Me.ComboBoxUCS5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxUCS5.Enabled = False
        Me.ComboBoxUCS5.Location = New System.Drawing.Point(359, 136)
        Me.ComboBoxUCS5.Name = "ComboBoxUCS5"
        Me.ComboBoxUCS5.Size = New System.Drawing.Size(72, 20)
        Me.ComboBoxUCS5.Sorted = True
        Me.ComboBoxUCS5.TabIndex = 35
        '
        'CheckBoxVL5
        '
        Me.CheckBoxVL5.Enabled = False
        Me.CheckBoxVL5.Location = New System.Drawing.Point(327, 138)
        Me.CheckBoxVL5.Name = "CheckBoxVL5"
        Me.CheckBoxVL5.Size = New System.Drawing.Size(16, 16)
        Me.CheckBoxVL5.TabIndex = 34
        '
        'CommandButtonVL5
        '
        Me.CommandButtonVL5.Enabled = False
        Me.CommandButtonVL5.Location = New System.Drawing.Point(255, 134)
        Me.CommandButtonVL5.Name = "CommandButtonVL5"
        Me.CommandButtonVL5.Size = New System.Drawing.Size(56, 22)
        Me.CommandButtonVL5.TabIndex = 33
        Me.CommandButtonVL5.Text = "画層..."
        '
        'ComboScale5
        '
        Me.ComboScale5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboScale5.Enabled = False
        Me.ComboScale5.Location = New System.Drawing.Point(111, 136)
        Me.ComboScale5.Name = "ComboScale5"
        Me.ComboScale5.Size = New System.Drawing.Size(72, 20)
        Me.ComboScale5.TabIndex = 31
        '
        'TextBoxScale5
        '
        Me.TextBoxScale5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxScale5.Enabled = False
        Me.TextBoxScale5.Location = New System.Drawing.Point(207, 137)
        Me.TextBoxScale5.Name = "TextBoxScale5"
        Me.TextBoxScale5.Size = New System.Drawing.Size(40, 19)
        Me.TextBoxScale5.TabIndex = 32
        Me.TextBoxScale5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Labelv5
        '
        Me.Labelv5.Enabled = False
        Me.Labelv5.Location = New System.Drawing.Point(188, 142)
        Me.Labelv5.Name = "Labelv5"
        Me.Labelv5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Labelv5.Size = New System.Drawing.Size(24, 10)
        Me.Labelv5.TabIndex = 43
        Me.Labelv5.Text = "1/"
        '
        'CheckBoxV5
        '
        Me.CheckBoxV5.Enabled = False
        Me.CheckBoxV5.Location = New System.Drawing.Point(14, 138)
        Me.CheckBoxV5.Name = "CheckBoxV5"
        Me.CheckBoxV5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBoxV5.Size = New System.Drawing.Size(96, 16)
        Me.CheckBoxV5.TabIndex = 30
        Me.CheckBoxV5.Text = "ビューポート 5"
        '
        'LabelDVP
        '
        Me.LabelDVP.ForeColor = System.Drawing.SystemColors.MenuText
        Me.LabelDVP.Location = New System.Drawing.Point(8, 26)
        Me.LabelDVP.Name = "LabelDVP"
        Me.LabelDVP.Size = New System.Drawing.Size(130, 43)
        Me.LabelDVP.TabIndex = 49
        Me.LabelDVP.Text = "新たにビューポートを作成" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "する場合は既存のビュー" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ポートを削除してください。"
        '
        'CommandButtonDVP
        '
        Me.CommandButtonDVP.Location = New System.Drawing.Point(10, 72)
        Me.CommandButtonDVP.Name = "CommandButtonDVP"
        Me.CommandButtonDVP.Size = New System.Drawing.Size(119, 24)
        Me.CommandButtonDVP.TabIndex = 37
        Me.CommandButtonDVP.Text = "ビューポート削除"
        '
        'CommandButtonCancel
        '
        Me.CommandButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CommandButtonCancel.Location = New System.Drawing.Point(249, 402)
        Me.CommandButtonCancel.Name = "CommandButtonCancel"
        Me.CommandButtonCancel.Size = New System.Drawing.Size(96, 24)
        Me.CommandButtonCancel.TabIndex = 1
        Me.CommandButtonCancel.Text = "キャンセル"
        '
        'CommandButtonOK
        '
        Me.CommandButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CommandButtonOK.Location = New System.Drawing.Point(132, 402)
        Me.CommandButtonOK.Name = "CommandButtonOK"
        Me.CommandButtonOK.Size = New System.Drawing.Size(96, 24)
        Me.CommandButtonOK.TabIndex = 0
        Me.CommandButtonOK.Text = "O K"
        '
        'Image1
        '
        Me.Image1.BackColor = System.Drawing.Color.White
        Me.Image1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Image1.Location = New System.Drawing.Point(17, 163)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(296, 224)
        Me.Image1.TabIndex = 53
        Me.Image1.TabStop = False
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(14, 167)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(290, 220)
        Me.TextBox1.TabIndex = 54
        Me.TextBox1.Text = "ビューポート1"
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(14, 165)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(290, 220)
        Me.TextBox2.TabIndex = 55
        Me.TextBox2.Text = "ビューポート2"
        Me.TextBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(14, 165)
        Me.TextBox3.Multiline = True
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(290, 220)
        Me.TextBox3.TabIndex = 56
        Me.TextBox3.Text = "ビューポート3"
        Me.TextBox3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(14, 165)
        Me.TextBox4.Multiline = True
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(290, 220)
        Me.TextBox4.TabIndex = 57
        Me.TextBox4.Text = "ビューポート4"
        Me.TextBox4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(14, 165)
        Me.TextBox5.Multiline = True
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(290, 220)
        Me.TextBox5.TabIndex = 58
        Me.TextBox5.Text = "ビューポート5"
        Me.TextBox5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LabelDVP)
        Me.GroupBox1.Controls.Add(Me.CommandButtonDVP)
        Me.GroupBox1.Location = New System.Drawing.Point(327, 163)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(139, 114)
        Me.GroupBox1.TabIndex = 59
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "新規作成"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBoxLayer)
        Me.GroupBox2.Controls.Add(Me.ComboBoxLayer)
        Me.GroupBox2.Location = New System.Drawing.Point(327, 293)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(138, 91)
        Me.GroupBox2.TabIndex = 60
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "画層"
        '
        'CheckBoxLayer
        '
        Me.CheckBoxLayer.AutoSize = True
        Me.CheckBoxLayer.Enabled = False
        Me.CheckBoxLayer.Location = New System.Drawing.Point(8, 54)
        Me.CheckBoxLayer.Name = "CheckBoxLayer"
        Me.CheckBoxLayer.Size = New System.Drawing.Size(106, 16)
        Me.CheckBoxLayer.TabIndex = 1
        Me.CheckBoxLayer.Text = "現在画層で作成"
        Me.CheckBoxLayer.UseVisualStyleBackColor = True
        '
        'ComboBoxLayer
        '
        Me.ComboBoxLayer.Enabled = False
        Me.ComboBoxLayer.FormattingEnabled = True
        Me.ComboBoxLayer.Location = New System.Drawing.Point(8, 28)
        Me.ComboBoxLayer.Name = "ComboBoxLayer"
        Me.ComboBoxLayer.Size = New System.Drawing.Size(119, 20)
        Me.ComboBoxLayer.Sorted = True
        Me.ComboBoxLayer.TabIndex = 0
        '
        'FrmSet_ViewPorts
        '
        Me.AcceptButton = Me.CommandButtonOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.CommandButtonCancel
        Me.ClientSize = New System.Drawing.Size(477, 438)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TextBox5)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Image1)
        Me.Controls.Add(Me.CommandButtonCancel)
        Me.Controls.Add(Me.CommandButtonOK)
        Me.Controls.Add(Me.CheckBoxVR5)
        Me.Controls.Add(Me.ComboBoxUCS5)
        Me.Controls.Add(Me.CheckBoxVL5)
        Me.Controls.Add(Me.CommandButtonVL5)
        Me.Controls.Add(Me.ComboScale5)
        Me.Controls.Add(Me.TextBoxScale5)
        Me.Controls.Add(Me.TextBoxScale4)
        Me.Controls.Add(Me.TextBoxScale3)
        Me.Controls.Add(Me.TextBoxScale2)
        Me.Controls.Add(Me.TextBoxScale1)
        Me.Controls.Add(Me.Labelv5)
        Me.Controls.Add(Me.CheckBoxV5)
        Me.Controls.Add(Me.CheckBoxVR4)
        Me.Controls.Add(Me.ComboBoxUCS4)
        Me.Controls.Add(Me.CheckBoxVL4)
        Me.Controls.Add(Me.CommandButtonVL4)
        Me.Controls.Add(Me.ComboScale4)
        Me.Controls.Add(Me.Labelv4)
        Me.Controls.Add(Me.CheckBoxV4)
        Me.Controls.Add(Me.CheckBoxVR3)
        Me.Controls.Add(Me.ComboBoxUCS3)
        Me.Controls.Add(Me.CheckBoxVL3)
        Me.Controls.Add(Me.CommandButtonVL3)
        Me.Controls.Add(Me.ComboScale3)
        Me.Controls.Add(Me.Labelv3)
        Me.Controls.Add(Me.CheckBoxV3)
        Me.Controls.Add(Me.CheckBoxVR2)
        Me.Controls.Add(Me.ComboBoxUCS2)
        Me.Controls.Add(Me.CheckBoxVL2)
        Me.Controls.Add(Me.CommandButtonVL2)
        Me.Controls.Add(Me.ComboScale2)
        Me.Controls.Add(Me.Labelv2)
        Me.Controls.Add(Me.CheckBoxV2)
        Me.Controls.Add(Me.CheckBoxVR1)
        Me.Controls.Add(Me.ComboBoxUCS1)
        Me.Controls.Add(Me.CheckBoxVL1)
        Me.Controls.Add(Me.CommandButtonVL1)
        Me.Controls.Add(Me.ComboScale1)
        Me.Controls.Add(Me.Labelv1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CheckBoxV1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSet_ViewPorts"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "レイアウト－ビューポート設定"
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CommandButtonCancel As System.Windows.Forms.Button
    Friend WithEvents CommandButtonOK As System.Windows.Forms.Button
    Friend WithEvents CheckBoxV1 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboScale1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxScale1 As System.Windows.Forms.TextBox
    Friend WithEvents Labelv1 As System.Windows.Forms.Label
    Friend WithEvents CommandButtonVL1 As System.Windows.Forms.Button
    Friend WithEvents CommandButtonVL2 As System.Windows.Forms.Button
    Friend WithEvents ComboScale2 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxScale2 As System.Windows.Forms.TextBox
    Friend WithEvents Labelv2 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxV2 As System.Windows.Forms.CheckBox
    Friend WithEvents CommandButtonVL3 As System.Windows.Forms.Button
    Friend WithEvents ComboScale3 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxScale3 As System.Windows.Forms.TextBox
    Friend WithEvents Labelv3 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxV3 As System.Windows.Forms.CheckBox
    Friend WithEvents CommandButtonVL4 As System.Windows.Forms.Button
    Friend WithEvents ComboScale4 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxScale4 As System.Windows.Forms.TextBox
    Friend WithEvents Labelv4 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxV4 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboScale5 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxScale5 As System.Windows.Forms.TextBox
    Friend WithEvents Labelv5 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxV5 As System.Windows.Forms.CheckBox
    Friend WithEvents LabelDVP As System.Windows.Forms.Label
    Friend WithEvents CommandButtonVL5 As System.Windows.Forms.Button
    Friend WithEvents CheckBoxVL1 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxUCS1 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxVR1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxVR2 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxUCS2 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxVL2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxVR3 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxUCS3 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxVL3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxVR4 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxUCS4 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxVL4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxVR5 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxUCS5 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxVL5 As System.Windows.Forms.CheckBox
    Friend WithEvents Image1 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBoxLayer As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxLayer As System.Windows.Forms.CheckBox
    Friend WithEvents CommandButtonDVP As System.Windows.Forms.Button
End Class
