<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSteel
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
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.TextBoxDfile1 = New System.Windows.Forms.TextBox
        Me.ButtonDel1 = New System.Windows.Forms.Button
        Me.ButtonRef1 = New System.Windows.Forms.Button
        Me.ButtonSave1 = New System.Windows.Forms.Button
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.TextBoxDfile2 = New System.Windows.Forms.TextBox
        Me.ButtonDel2 = New System.Windows.Forms.Button
        Me.ButtonRef2 = New System.Windows.Forms.Button
        Me.ButtonSave2 = New System.Windows.Forms.Button
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.RadioButtonL2 = New System.Windows.Forms.RadioButton
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.TextBoxDfile3 = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.ButtonRef3 = New System.Windows.Forms.Button
        Me.ButtonSave3 = New System.Windows.Forms.Button
        Me.RadioButtonL1 = New System.Windows.Forms.RadioButton
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.TextBoxDfile4 = New System.Windows.Forms.TextBox
        Me.ButtonDel4 = New System.Windows.Forms.Button
        Me.ButtonRef4 = New System.Windows.Forms.Button
        Me.ButtonSave4 = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TextBoxP6 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.TextBox6 = New System.Windows.Forms.TextBox
        Me.TextBoxP5 = New System.Windows.Forms.TextBox
        Me.TextBoxRotate = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.LabelRotate1 = New System.Windows.Forms.Label
        Me.TextBoxP4 = New System.Windows.Forms.TextBox
        Me.LabelRotate2 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.TextBoxP3 = New System.Windows.Forms.TextBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.TextBoxP2 = New System.Windows.Forms.TextBox
        Me.RadioButtonBR = New System.Windows.Forms.RadioButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.TextBoxP1 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.RadioButtonMR = New System.Windows.Forms.RadioButton
        Me.RadioButtonTL = New System.Windows.Forms.RadioButton
        Me.RadioButtonMC = New System.Windows.Forms.RadioButton
        Me.RadioButtonML = New System.Windows.Forms.RadioButton
        Me.TextBox5 = New System.Windows.Forms.TextBox
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.RadioButtonTR = New System.Windows.Forms.RadioButton
        Me.RadioButtonBL = New System.Windows.Forms.RadioButton
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.RadioButtonBC = New System.Windows.Forms.RadioButton
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.RadioButtonTC = New System.Windows.Forms.RadioButton
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.ComboBoxLyr = New System.Windows.Forms.ComboBox
        Me.CheckBoxLyr = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TypeText = New System.Windows.Forms.RadioButton
        Me.TypeLeader = New System.Windows.Forms.RadioButton
        Me.TypePlan = New System.Windows.Forms.RadioButton
        Me.TypeSide = New System.Windows.Forms.RadioButton
        Me.TypeSec = New System.Windows.Forms.RadioButton
        Me.ComboBoxName = New System.Windows.Forms.ComboBox
        Me.ButtonUndo = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.ComboBoxLdr = New System.Windows.Forms.ComboBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.ComboBoxTxt = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.ComboBoxLyr2 = New System.Windows.Forms.ComboBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(390, 508)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(382, 482)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "H形鋼"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.TextBoxDfile1)
        Me.GroupBox3.Controls.Add(Me.ButtonDel1)
        Me.GroupBox3.Controls.Add(Me.ButtonRef1)
        Me.GroupBox3.Controls.Add(Me.ButtonSave1)
        Me.GroupBox3.Location = New System.Drawing.Point(14, 398)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(358, 75)
        Me.GroupBox3.TabIndex = 12
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "データファイル"
        '
        'TextBoxDfile1
        '
        Me.TextBoxDfile1.Location = New System.Drawing.Point(17, 18)
        Me.TextBoxDfile1.Name = "TextBoxDfile1"
        Me.TextBoxDfile1.Size = New System.Drawing.Size(283, 19)
        Me.TextBoxDfile1.TabIndex = 18
        '
        'ButtonDel1
        '
        Me.ButtonDel1.Location = New System.Drawing.Point(269, 43)
        Me.ButtonDel1.Name = "ButtonDel1"
        Me.ButtonDel1.Size = New System.Drawing.Size(79, 24)
        Me.ButtonDel1.TabIndex = 21
        Me.ButtonDel1.Text = "データ削除"
        '
        'ButtonRef1
        '
        Me.ButtonRef1.Location = New System.Drawing.Point(302, 15)
        Me.ButtonRef1.Name = "ButtonRef1"
        Me.ButtonRef1.Size = New System.Drawing.Size(47, 24)
        Me.ButtonRef1.TabIndex = 19
        Me.ButtonRef1.Text = "参照"
        '
        'ButtonSave1
        '
        Me.ButtonSave1.Location = New System.Drawing.Point(186, 43)
        Me.ButtonSave1.Name = "ButtonSave1"
        Me.ButtonSave1.Size = New System.Drawing.Size(79, 24)
        Me.ButtonSave1.TabIndex = 20
        Me.ButtonSave1.Text = "データ登録"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.GroupBox5)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(382, 482)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "鋼管"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.TextBoxDfile2)
        Me.GroupBox5.Controls.Add(Me.ButtonDel2)
        Me.GroupBox5.Controls.Add(Me.ButtonRef2)
        Me.GroupBox5.Controls.Add(Me.ButtonSave2)
        Me.GroupBox5.Location = New System.Drawing.Point(14, 398)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(358, 75)
        Me.GroupBox5.TabIndex = 18
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "データファイル"
        '
        'TextBoxDfile2
        '
        Me.TextBoxDfile2.Location = New System.Drawing.Point(17, 18)
        Me.TextBoxDfile2.Name = "TextBoxDfile2"
        Me.TextBoxDfile2.Size = New System.Drawing.Size(283, 19)
        Me.TextBoxDfile2.TabIndex = 9
        '
        'ButtonDel2
        '
        Me.ButtonDel2.Location = New System.Drawing.Point(269, 43)
        Me.ButtonDel2.Name = "ButtonDel2"
        Me.ButtonDel2.Size = New System.Drawing.Size(79, 24)
        Me.ButtonDel2.TabIndex = 8
        Me.ButtonDel2.Text = "データ削除"
        '
        'ButtonRef2
        '
        Me.ButtonRef2.Location = New System.Drawing.Point(302, 15)
        Me.ButtonRef2.Name = "ButtonRef2"
        Me.ButtonRef2.Size = New System.Drawing.Size(47, 24)
        Me.ButtonRef2.TabIndex = 8
        Me.ButtonRef2.Text = "参照"
        '
        'ButtonSave2
        '
        Me.ButtonSave2.Location = New System.Drawing.Point(186, 43)
        Me.ButtonSave2.Name = "ButtonSave2"
        Me.ButtonSave2.Size = New System.Drawing.Size(79, 24)
        Me.ButtonSave2.TabIndex = 8
        Me.ButtonSave2.Text = "データ登録"
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.RadioButtonL2)
        Me.TabPage3.Controls.Add(Me.GroupBox7)
        Me.TabPage3.Controls.Add(Me.RadioButtonL1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(382, 482)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "山形鋼"
        '
        'RadioButtonL2
        '
        Me.RadioButtonL2.AutoSize = True
        Me.RadioButtonL2.Location = New System.Drawing.Point(313, 12)
        Me.RadioButtonL2.Name = "RadioButtonL2"
        Me.RadioButtonL2.Size = New System.Drawing.Size(59, 16)
        Me.RadioButtonL2.TabIndex = 21
        Me.RadioButtonL2.Text = "不等辺"
        Me.RadioButtonL2.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.TextBoxDfile3)
        Me.GroupBox7.Controls.Add(Me.Button1)
        Me.GroupBox7.Controls.Add(Me.ButtonRef3)
        Me.GroupBox7.Controls.Add(Me.ButtonSave3)
        Me.GroupBox7.Location = New System.Drawing.Point(14, 398)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(358, 75)
        Me.GroupBox7.TabIndex = 19
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "データファイル"
        '
        'TextBoxDfile3
        '
        Me.TextBoxDfile3.Location = New System.Drawing.Point(17, 18)
        Me.TextBoxDfile3.Name = "TextBoxDfile3"
        Me.TextBoxDfile3.Size = New System.Drawing.Size(283, 19)
        Me.TextBoxDfile3.TabIndex = 9
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(269, 43)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(79, 24)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "データ削除"
        '
        'ButtonRef3
        '
        Me.ButtonRef3.Location = New System.Drawing.Point(302, 15)
        Me.ButtonRef3.Name = "ButtonRef3"
        Me.ButtonRef3.Size = New System.Drawing.Size(47, 24)
        Me.ButtonRef3.TabIndex = 8
        Me.ButtonRef3.Text = "参照"
        '
        'ButtonSave3
        '
        Me.ButtonSave3.Location = New System.Drawing.Point(186, 43)
        Me.ButtonSave3.Name = "ButtonSave3"
        Me.ButtonSave3.Size = New System.Drawing.Size(79, 24)
        Me.ButtonSave3.TabIndex = 8
        Me.ButtonSave3.Text = "データ登録"
        '
        'RadioButtonL1
        '
        Me.RadioButtonL1.AutoSize = True
        Me.RadioButtonL1.Checked = True
        Me.RadioButtonL1.Location = New System.Drawing.Point(264, 12)
        Me.RadioButtonL1.Name = "RadioButtonL1"
        Me.RadioButtonL1.Size = New System.Drawing.Size(47, 16)
        Me.RadioButtonL1.TabIndex = 20
        Me.RadioButtonL1.TabStop = True
        Me.RadioButtonL1.Text = "等辺"
        Me.RadioButtonL1.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage4.Controls.Add(Me.GroupBox8)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(382, 482)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "みぞ形鋼"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.TextBoxDfile4)
        Me.GroupBox8.Controls.Add(Me.ButtonDel4)
        Me.GroupBox8.Controls.Add(Me.ButtonRef4)
        Me.GroupBox8.Controls.Add(Me.ButtonSave4)
        Me.GroupBox8.Location = New System.Drawing.Point(14, 398)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(358, 75)
        Me.GroupBox8.TabIndex = 19
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "データファイル"
        '
        'TextBoxDfile4
        '
        Me.TextBoxDfile4.Location = New System.Drawing.Point(17, 18)
        Me.TextBoxDfile4.Name = "TextBoxDfile4"
        Me.TextBoxDfile4.Size = New System.Drawing.Size(283, 19)
        Me.TextBoxDfile4.TabIndex = 9
        '
        'ButtonDel4
        '
        Me.ButtonDel4.Location = New System.Drawing.Point(269, 43)
        Me.ButtonDel4.Name = "ButtonDel4"
        Me.ButtonDel4.Size = New System.Drawing.Size(79, 24)
        Me.ButtonDel4.TabIndex = 8
        Me.ButtonDel4.Text = "データ削除"
        '
        'ButtonRef4
        '
        Me.ButtonRef4.Location = New System.Drawing.Point(302, 15)
        Me.ButtonRef4.Name = "ButtonRef4"
        Me.ButtonRef4.Size = New System.Drawing.Size(47, 24)
        Me.ButtonRef4.TabIndex = 8
        Me.ButtonRef4.Text = "参照"
        '
        'ButtonSave4
        '
        Me.ButtonSave4.Location = New System.Drawing.Point(186, 43)
        Me.ButtonSave4.Name = "ButtonSave4"
        Me.ButtonSave4.Size = New System.Drawing.Size(79, 24)
        Me.ButtonSave4.TabIndex = 8
        Me.ButtonSave4.Text = "データ登録"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBoxP6)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.TextBox6)
        Me.GroupBox1.Controls.Add(Me.TextBoxP5)
        Me.GroupBox1.Controls.Add(Me.TextBoxRotate)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.LabelRotate1)
        Me.GroupBox1.Controls.Add(Me.TextBoxP4)
        Me.GroupBox1.Controls.Add(Me.LabelRotate2)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.TextBoxP3)
        Me.GroupBox1.Controls.Add(Me.TextBox2)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.TextBoxP2)
        Me.GroupBox1.Controls.Add(Me.RadioButtonBR)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.TextBoxP1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.RadioButtonMR)
        Me.GroupBox1.Controls.Add(Me.RadioButtonTL)
        Me.GroupBox1.Controls.Add(Me.RadioButtonMC)
        Me.GroupBox1.Controls.Add(Me.RadioButtonML)
        Me.GroupBox1.Controls.Add(Me.TextBox5)
        Me.GroupBox1.Controls.Add(Me.TextBox3)
        Me.GroupBox1.Controls.Add(Me.RadioButtonTR)
        Me.GroupBox1.Controls.Add(Me.RadioButtonBL)
        Me.GroupBox1.Controls.Add(Me.TextBox4)
        Me.GroupBox1.Controls.Add(Me.RadioButtonBC)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.RadioButtonTC)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(30, 71)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(356, 214)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "パラメータ"
        '
        'TextBoxP6
        '
        Me.TextBoxP6.Location = New System.Drawing.Point(75, 127)
        Me.TextBoxP6.Name = "TextBoxP6"
        Me.TextBoxP6.Size = New System.Drawing.Size(56, 19)
        Me.TextBoxP6.TabIndex = 9
        Me.TextBoxP6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxP6.Visible = False
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 131)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(61, 15)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "パラメータ6"
        '
        'TextBox6
        '
        Me.TextBox6.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox6.Location = New System.Drawing.Point(313, 44)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.ReadOnly = True
        Me.TextBox6.Size = New System.Drawing.Size(36, 19)
        Me.TextBox6.TabIndex = 22
        Me.TextBox6.TabStop = False
        Me.TextBox6.Text = "6"
        Me.TextBox6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox6.Visible = False
        '
        'TextBoxP5
        '
        Me.TextBoxP5.Location = New System.Drawing.Point(75, 105)
        Me.TextBoxP5.Name = "TextBoxP5"
        Me.TextBoxP5.Size = New System.Drawing.Size(56, 19)
        Me.TextBoxP5.TabIndex = 8
        Me.TextBoxP5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxRotate
        '
        Me.TextBoxRotate.Location = New System.Drawing.Point(75, 174)
        Me.TextBoxRotate.Name = "TextBoxRotate"
        Me.TextBoxRotate.Size = New System.Drawing.Size(39, 19)
        Me.TextBoxRotate.TabIndex = 20
        Me.TextBoxRotate.Text = "0"
        Me.TextBoxRotate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 109)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(61, 15)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "パラメータ5"
        '
        'LabelRotate1
        '
        Me.LabelRotate1.Location = New System.Drawing.Point(11, 177)
        Me.LabelRotate1.Name = "LabelRotate1"
        Me.LabelRotate1.Size = New System.Drawing.Size(41, 15)
        Me.LabelRotate1.TabIndex = 21
        Me.LabelRotate1.Text = "回転"
        '
        'TextBoxP4
        '
        Me.TextBoxP4.Location = New System.Drawing.Point(75, 84)
        Me.TextBoxP4.Name = "TextBoxP4"
        Me.TextBoxP4.Size = New System.Drawing.Size(56, 19)
        Me.TextBoxP4.TabIndex = 7
        Me.TextBoxP4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelRotate2
        '
        Me.LabelRotate2.Location = New System.Drawing.Point(120, 177)
        Me.LabelRotate2.Name = "LabelRotate2"
        Me.LabelRotate2.Size = New System.Drawing.Size(20, 19)
        Me.LabelRotate2.TabIndex = 19
        Me.LabelRotate2.Text = "度"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 88)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(61, 15)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "パラメータ4"
        '
        'TextBoxP3
        '
        Me.TextBoxP3.Location = New System.Drawing.Point(75, 62)
        Me.TextBoxP3.Name = "TextBoxP3"
        Me.TextBoxP3.Size = New System.Drawing.Size(56, 19)
        Me.TextBoxP3.TabIndex = 6
        Me.TextBoxP3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox2
        '
        Me.TextBox2.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox2.Location = New System.Drawing.Point(184, 173)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(56, 19)
        Me.TextBox2.TabIndex = 11
        Me.TextBox2.TabStop = False
        Me.TextBox2.Text = "2"
        Me.TextBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 66)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(61, 15)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "パラメータ3"
        '
        'TextBoxP2
        '
        Me.TextBoxP2.Location = New System.Drawing.Point(75, 40)
        Me.TextBoxP2.Name = "TextBoxP2"
        Me.TextBoxP2.Size = New System.Drawing.Size(56, 19)
        Me.TextBoxP2.TabIndex = 5
        Me.TextBoxP2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RadioButtonBR
        '
        Me.RadioButtonBR.AutoSize = True
        Me.RadioButtonBR.Location = New System.Drawing.Point(258, 127)
        Me.RadioButtonBR.Name = "RadioButtonBR"
        Me.RadioButtonBR.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonBR.TabIndex = 8
        Me.RadioButtonBR.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(61, 15)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "パラメータ2"
        '
        'TextBoxP1
        '
        Me.TextBoxP1.Location = New System.Drawing.Point(75, 18)
        Me.TextBoxP1.Name = "TextBoxP1"
        Me.TextBoxP1.Size = New System.Drawing.Size(56, 19)
        Me.TextBoxP1.TabIndex = 4
        Me.TextBoxP1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 15)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "パラメータ1"
        '
        'RadioButtonMR
        '
        Me.RadioButtonMR.AutoSize = True
        Me.RadioButtonMR.Location = New System.Drawing.Point(258, 70)
        Me.RadioButtonMR.Name = "RadioButtonMR"
        Me.RadioButtonMR.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonMR.TabIndex = 7
        Me.RadioButtonMR.UseVisualStyleBackColor = True
        '
        'RadioButtonTL
        '
        Me.RadioButtonTL.AutoSize = True
        Me.RadioButtonTL.Location = New System.Drawing.Point(146, 15)
        Me.RadioButtonTL.Name = "RadioButtonTL"
        Me.RadioButtonTL.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonTL.TabIndex = 18
        Me.RadioButtonTL.UseVisualStyleBackColor = True
        '
        'RadioButtonMC
        '
        Me.RadioButtonMC.AutoSize = True
        Me.RadioButtonMC.Location = New System.Drawing.Point(202, 70)
        Me.RadioButtonMC.Name = "RadioButtonMC"
        Me.RadioButtonMC.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonMC.TabIndex = 6
        Me.RadioButtonMC.UseVisualStyleBackColor = True
        '
        'RadioButtonML
        '
        Me.RadioButtonML.AutoSize = True
        Me.RadioButtonML.Location = New System.Drawing.Point(146, 70)
        Me.RadioButtonML.Name = "RadioButtonML"
        Me.RadioButtonML.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonML.TabIndex = 5
        Me.RadioButtonML.UseVisualStyleBackColor = True
        '
        'TextBox5
        '
        Me.TextBox5.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox5.Location = New System.Drawing.Point(239, 45)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.ReadOnly = True
        Me.TextBox5.Size = New System.Drawing.Size(36, 19)
        Me.TextBox5.TabIndex = 11
        Me.TextBox5.TabStop = False
        Me.TextBox5.Text = "5"
        Me.TextBox5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox3
        '
        Me.TextBox3.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox3.Location = New System.Drawing.Point(193, 146)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.ReadOnly = True
        Me.TextBox3.Size = New System.Drawing.Size(36, 19)
        Me.TextBox3.TabIndex = 11
        Me.TextBox3.TabStop = False
        Me.TextBox3.Text = "3"
        Me.TextBox3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RadioButtonTR
        '
        Me.RadioButtonTR.AutoSize = True
        Me.RadioButtonTR.Location = New System.Drawing.Point(258, 15)
        Me.RadioButtonTR.Name = "RadioButtonTR"
        Me.RadioButtonTR.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonTR.TabIndex = 9
        Me.RadioButtonTR.UseVisualStyleBackColor = True
        '
        'RadioButtonBL
        '
        Me.RadioButtonBL.AutoSize = True
        Me.RadioButtonBL.Checked = True
        Me.RadioButtonBL.Location = New System.Drawing.Point(146, 127)
        Me.RadioButtonBL.Name = "RadioButtonBL"
        Me.RadioButtonBL.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonBL.TabIndex = 2
        Me.RadioButtonBL.TabStop = True
        Me.RadioButtonBL.UseVisualStyleBackColor = True
        '
        'TextBox4
        '
        Me.TextBox4.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox4.Location = New System.Drawing.Point(275, 36)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.ReadOnly = True
        Me.TextBox4.Size = New System.Drawing.Size(36, 19)
        Me.TextBox4.TabIndex = 11
        Me.TextBox4.TabStop = False
        Me.TextBox4.Text = "4"
        Me.TextBox4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RadioButtonBC
        '
        Me.RadioButtonBC.AutoSize = True
        Me.RadioButtonBC.Location = New System.Drawing.Point(202, 127)
        Me.RadioButtonBC.Name = "RadioButtonBC"
        Me.RadioButtonBC.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonBC.TabIndex = 10
        Me.RadioButtonBC.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox1.Location = New System.Drawing.Point(284, 70)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(56, 19)
        Me.TextBox1.TabIndex = 11
        Me.TextBox1.TabStop = False
        Me.TextBox1.Text = "1"
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RadioButtonTC
        '
        Me.RadioButtonTC.AutoSize = True
        Me.RadioButtonTC.Location = New System.Drawing.Point(202, 15)
        Me.RadioButtonTC.Name = "RadioButtonTC"
        Me.RadioButtonTC.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonTC.TabIndex = 3
        Me.RadioButtonTC.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Control
        Me.PictureBox1.Location = New System.Drawing.Point(146, 18)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(200, 181)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 13
        Me.PictureBox1.TabStop = False
        '
        'ComboBoxLyr
        '
        Me.ComboBoxLyr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLyr.FormattingEnabled = True
        Me.ComboBoxLyr.Location = New System.Drawing.Point(89, 18)
        Me.ComboBoxLyr.Name = "ComboBoxLyr"
        Me.ComboBoxLyr.Size = New System.Drawing.Size(102, 20)
        Me.ComboBoxLyr.Sorted = True
        Me.ComboBoxLyr.TabIndex = 13
        '
        'CheckBoxLyr
        '
        Me.CheckBoxLyr.AutoSize = True
        Me.CheckBoxLyr.Location = New System.Drawing.Point(114, 543)
        Me.CheckBoxLyr.Name = "CheckBoxLyr"
        Me.CheckBoxLyr.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxLyr.TabIndex = 14
        Me.CheckBoxLyr.Text = "現在画層"
        Me.CheckBoxLyr.UseVisualStyleBackColor = True
        Me.CheckBoxLyr.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(34, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "部材名"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TypeText)
        Me.GroupBox2.Controls.Add(Me.TypeLeader)
        Me.GroupBox2.Controls.Add(Me.TypePlan)
        Me.GroupBox2.Controls.Add(Me.TypeSide)
        Me.GroupBox2.Controls.Add(Me.TypeSec)
        Me.GroupBox2.Location = New System.Drawing.Point(28, 291)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(152, 135)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "作図"
        '
        'TypeText
        '
        Me.TypeText.AutoSize = True
        Me.TypeText.Location = New System.Drawing.Point(15, 85)
        Me.TypeText.Name = "TypeText"
        Me.TypeText.Size = New System.Drawing.Size(83, 16)
        Me.TypeText.TabIndex = 11
        Me.TypeText.Text = "部材名記入"
        Me.TypeText.UseVisualStyleBackColor = True
        '
        'TypeLeader
        '
        Me.TypeLeader.AutoSize = True
        Me.TypeLeader.Location = New System.Drawing.Point(15, 107)
        Me.TypeLeader.Name = "TypeLeader"
        Me.TypeLeader.Size = New System.Drawing.Size(83, 16)
        Me.TypeLeader.TabIndex = 12
        Me.TypeLeader.Text = "部材名引出"
        Me.TypeLeader.UseVisualStyleBackColor = True
        '
        'TypePlan
        '
        Me.TypePlan.AutoSize = True
        Me.TypePlan.Location = New System.Drawing.Point(15, 63)
        Me.TypePlan.Name = "TypePlan"
        Me.TypePlan.Size = New System.Drawing.Size(59, 16)
        Me.TypePlan.TabIndex = 10
        Me.TypePlan.Text = "平面図"
        Me.TypePlan.UseVisualStyleBackColor = True
        '
        'TypeSide
        '
        Me.TypeSide.AutoSize = True
        Me.TypeSide.Location = New System.Drawing.Point(15, 42)
        Me.TypeSide.Name = "TypeSide"
        Me.TypeSide.Size = New System.Drawing.Size(59, 16)
        Me.TypeSide.TabIndex = 10
        Me.TypeSide.Text = "側面図"
        Me.TypeSide.UseVisualStyleBackColor = True
        '
        'TypeSec
        '
        Me.TypeSec.AutoSize = True
        Me.TypeSec.Checked = True
        Me.TypeSec.Location = New System.Drawing.Point(15, 20)
        Me.TypeSec.Name = "TypeSec"
        Me.TypeSec.Size = New System.Drawing.Size(59, 16)
        Me.TypeSec.TabIndex = 10
        Me.TypeSec.TabStop = True
        Me.TypeSec.Text = "断面図"
        Me.TypeSec.UseVisualStyleBackColor = True
        '
        'ComboBoxName
        '
        Me.ComboBoxName.FormattingEnabled = True
        Me.ComboBoxName.Location = New System.Drawing.Point(81, 45)
        Me.ComboBoxName.Name = "ComboBoxName"
        Me.ComboBoxName.Size = New System.Drawing.Size(305, 20)
        Me.ComboBoxName.Sorted = True
        Me.ComboBoxName.TabIndex = 0
        '
        'ButtonUndo
        '
        Me.ButtonUndo.Location = New System.Drawing.Point(13, 535)
        Me.ButtonUndo.Name = "ButtonUndo"
        Me.ButtonUndo.Size = New System.Drawing.Size(89, 24)
        Me.ButtonUndo.TabIndex = 2
        Me.ButtonUndo.Text = "やり直し"
        Me.ButtonUndo.Visible = False
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(311, 528)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(89, 24)
        Me.ButtonCancel.TabIndex = 3
        Me.ButtonCancel.Text = "キャンセル"
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.Location = New System.Drawing.Point(219, 528)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(89, 24)
        Me.ButtonOK.TabIndex = 1
        Me.ButtonOK.Text = "O K"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ComboBoxLdr
        '
        Me.ComboBoxLdr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLdr.FormattingEnabled = True
        Me.ComboBoxLdr.Location = New System.Drawing.Point(89, 96)
        Me.ComboBoxLdr.Name = "ComboBoxLdr"
        Me.ComboBoxLdr.Size = New System.Drawing.Size(102, 20)
        Me.ComboBoxLdr.Sorted = True
        Me.ComboBoxLdr.TabIndex = 16
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(9, 99)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(77, 12)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "引出線スタイル"
        '
        'ComboBoxTxt
        '
        Me.ComboBoxTxt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxTxt.FormattingEnabled = True
        Me.ComboBoxTxt.Location = New System.Drawing.Point(89, 70)
        Me.ComboBoxTxt.Name = "ComboBoxTxt"
        Me.ComboBoxTxt.Size = New System.Drawing.Size(102, 20)
        Me.ComboBoxTxt.Sorted = True
        Me.ComboBoxTxt.TabIndex = 15
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(9, 73)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(65, 12)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "文字スタイル"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(9, 21)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(53, 12)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "鋼材画層"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(9, 47)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 12)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "隠れ線画層"
        '
        'ComboBoxLyr2
        '
        Me.ComboBoxLyr2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLyr2.FormattingEnabled = True
        Me.ComboBoxLyr2.Location = New System.Drawing.Point(89, 44)
        Me.ComboBoxLyr2.Name = "ComboBoxLyr2"
        Me.ComboBoxLyr2.Size = New System.Drawing.Size(102, 20)
        Me.ComboBoxLyr2.Sorted = True
        Me.ComboBoxLyr2.TabIndex = 13
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.ComboBoxLyr)
        Me.GroupBox4.Controls.Add(Me.ComboBoxLdr)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.ComboBoxLyr2)
        Me.GroupBox4.Controls.Add(Me.ComboBoxTxt)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Location = New System.Drawing.Point(186, 291)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(200, 135)
        Me.GroupBox4.TabIndex = 23
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "画層/スタイル"
        '
        'FrmSteel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(416, 559)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CheckBoxLyr)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboBoxName)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.ButtonUndo)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSteel"
        Me.ShowInTaskbar = False
        Me.Text = "鋼材断面作図"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxName As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButtonBR As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonMR As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonBC As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonTR As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonMC As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonTC As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonBL As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonML As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonTL As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxP5 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBoxP4 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBoxP3 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBoxP2 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxP1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxDfile1 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonDel1 As System.Windows.Forms.Button
    Friend WithEvents ButtonRef1 As System.Windows.Forms.Button
    Friend WithEvents ButtonSave1 As System.Windows.Forms.Button
    Friend WithEvents TypeLeader As System.Windows.Forms.RadioButton
    Friend WithEvents TypeText As System.Windows.Forms.RadioButton
    Friend WithEvents TypeSec As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonUndo As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TextBoxP6 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxLyr As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxLyr As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxLdr As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxTxt As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxDfile2 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonDel2 As System.Windows.Forms.Button
    Friend WithEvents ButtonRef2 As System.Windows.Forms.Button
    Friend WithEvents ButtonSave2 As System.Windows.Forms.Button
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxDfile3 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ButtonRef3 As System.Windows.Forms.Button
    Friend WithEvents ButtonSave3 As System.Windows.Forms.Button
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxDfile4 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonDel4 As System.Windows.Forms.Button
    Friend WithEvents ButtonRef4 As System.Windows.Forms.Button
    Friend WithEvents ButtonSave4 As System.Windows.Forms.Button
    Friend WithEvents TypePlan As System.Windows.Forms.RadioButton
    Friend WithEvents TypeSide As System.Windows.Forms.RadioButton
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBoxRotate As System.Windows.Forms.TextBox
    Friend WithEvents LabelRotate1 As System.Windows.Forms.Label
    Friend WithEvents LabelRotate2 As System.Windows.Forms.Label
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButtonL2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonL1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxLyr2 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
End Class
