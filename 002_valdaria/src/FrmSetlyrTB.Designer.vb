Option Strict Off
Option Explicit On
Partial Class FrmSetlyrTB
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
	Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents OptionButtonALL As System.Windows.Forms.RadioButton
    Friend WithEvents OptionButtonZero As System.Windows.Forms.RadioButton
    Friend WithEvents OptionButtonUser As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBoxUser As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxGF As System.Windows.Forms.ComboBox
    Friend WithEvents OptionButtonGF As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBoxSave As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxFName As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxReverse As System.Windows.Forms.CheckBox
    Friend WithEvents CommandButtonCancel As System.Windows.Forms.Button
    Friend WithEvents CommandButtonOK As System.Windows.Forms.Button
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ComboBoxGF = New System.Windows.Forms.ComboBox
        Me.OptionButtonGF = New System.Windows.Forms.RadioButton
        Me.ComboBoxUser = New System.Windows.Forms.ComboBox
        Me.OptionButtonUser = New System.Windows.Forms.RadioButton
        Me.OptionButtonZero = New System.Windows.Forms.RadioButton
        Me.OptionButtonALL = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.CheckBoxReverse = New System.Windows.Forms.CheckBox
        Me.TextBoxFName = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.CheckBoxSave = New System.Windows.Forms.CheckBox
        Me.CommandButtonCancel = New System.Windows.Forms.Button
        Me.CommandButtonOK = New System.Windows.Forms.Button
        Me.ListView2 = New System.Windows.Forms.ListView
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.CheckBoxes = True
        Me.ListView1.Location = New System.Drawing.Point(16, 8)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(192, 240)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ComboBoxGF)
        Me.GroupBox1.Controls.Add(Me.OptionButtonGF)
        Me.GroupBox1.Controls.Add(Me.ComboBoxUser)
        Me.GroupBox1.Controls.Add(Me.OptionButtonUser)
        Me.GroupBox1.Controls.Add(Me.OptionButtonZero)
        Me.GroupBox1.Controls.Add(Me.OptionButtonALL)
        Me.GroupBox1.Location = New System.Drawing.Point(216, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 144)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "作成するツールバーのフィルタ"
        '
        'ComboBoxGF
        '
        Me.ComboBoxGF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxGF.Location = New System.Drawing.Point(24, 112)
        Me.ComboBoxGF.Name = "ComboBoxGF"
        Me.ComboBoxGF.Size = New System.Drawing.Size(160, 20)
        Me.ComboBoxGF.Sorted = True
        Me.ComboBoxGF.TabIndex = 5
        '
        'OptionButtonGF
        '
        Me.OptionButtonGF.Location = New System.Drawing.Point(8, 88)
        Me.OptionButtonGF.Name = "OptionButtonGF"
        Me.OptionButtonGF.Size = New System.Drawing.Size(128, 24)
        Me.OptionButtonGF.TabIndex = 4
        Me.OptionButtonGF.Text = "グループ フィルタ"
        '
        'ComboBoxUser
        '
        Me.ComboBoxUser.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxUser.Location = New System.Drawing.Point(24, 64)
        Me.ComboBoxUser.Name = "ComboBoxUser"
        Me.ComboBoxUser.Size = New System.Drawing.Size(160, 20)
        Me.ComboBoxUser.Sorted = True
        Me.ComboBoxUser.TabIndex = 3
        '
        'OptionButtonUser
        '
        Me.OptionButtonUser.Location = New System.Drawing.Point(8, 40)
        Me.OptionButtonUser.Name = "OptionButtonUser"
        Me.OptionButtonUser.Size = New System.Drawing.Size(128, 24)
        Me.OptionButtonUser.TabIndex = 2
        Me.OptionButtonUser.Text = "ユーザ定義のフィルタ"
        '
        'OptionButtonZero
        '
        Me.OptionButtonZero.Location = New System.Drawing.Point(96, 16)
        Me.OptionButtonZero.Name = "OptionButtonZero"
        Me.OptionButtonZero.Size = New System.Drawing.Size(102, 24)
        Me.OptionButtonZero.TabIndex = 1
        Me.OptionButtonZero.Text = "すべて選択解除"
        '
        'OptionButtonALL
        '
        Me.OptionButtonALL.Location = New System.Drawing.Point(8, 16)
        Me.OptionButtonALL.Name = "OptionButtonALL"
        Me.OptionButtonALL.Size = New System.Drawing.Size(96, 24)
        Me.OptionButtonALL.TabIndex = 0
        Me.OptionButtonALL.Text = "すべて選択"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBoxReverse)
        Me.GroupBox2.Controls.Add(Me.TextBoxFName)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.CheckBoxSave)
        Me.GroupBox2.Location = New System.Drawing.Point(216, 160)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 88)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "オプション"
        '
        'CheckBoxReverse
        '
        Me.CheckBoxReverse.Location = New System.Drawing.Point(8, 64)
        Me.CheckBoxReverse.Name = "CheckBoxReverse"
        Me.CheckBoxReverse.Size = New System.Drawing.Size(144, 16)
        Me.CheckBoxReverse.TabIndex = 44
        Me.CheckBoxReverse.Text = "画層名を反転"
        '
        'TextBoxFName
        '
        Me.TextBoxFName.BackColor = System.Drawing.SystemColors.Window
        Me.TextBoxFName.Enabled = False
        Me.TextBoxFName.Location = New System.Drawing.Point(64, 35)
        Me.TextBoxFName.Name = "TextBoxFName"
        Me.TextBoxFName.Size = New System.Drawing.Size(120, 19)
        Me.TextBoxFName.TabIndex = 43
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 16)
        Me.Label1.TabIndex = 42
        Me.Label1.Text = "ファイル名"
        '
        'CheckBoxSave
        '
        Me.CheckBoxSave.Location = New System.Drawing.Point(8, 16)
        Me.CheckBoxSave.Name = "CheckBoxSave"
        Me.CheckBoxSave.Size = New System.Drawing.Size(184, 16)
        Me.CheckBoxSave.TabIndex = 0
        Me.CheckBoxSave.Text = "現在の設定に名前を付けて保存"
        '
        'CommandButtonCancel
        '
        Me.CommandButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CommandButtonCancel.Location = New System.Drawing.Point(320, 254)
        Me.CommandButtonCancel.Name = "CommandButtonCancel"
        Me.CommandButtonCancel.Size = New System.Drawing.Size(96, 24)
        Me.CommandButtonCancel.TabIndex = 4
        Me.CommandButtonCancel.Text = "キャンセル"
        '
        'CommandButtonOK
        '
        Me.CommandButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CommandButtonOK.Location = New System.Drawing.Point(216, 254)
        Me.CommandButtonOK.Name = "CommandButtonOK"
        Me.CommandButtonOK.Size = New System.Drawing.Size(96, 24)
        Me.CommandButtonOK.TabIndex = 3
        Me.CommandButtonOK.Text = "O K"
        '
        'ListView2
        '
        Me.ListView2.CheckBoxes = True
        Me.ListView2.Location = New System.Drawing.Point(432, 8)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(192, 240)
        Me.ListView2.TabIndex = 20
        Me.ListView2.TabStop = False
        Me.ListView2.UseCompatibleStateImageBehavior = False
        '
        'FrmSetlyrTB
        '
        Me.AcceptButton = Me.CommandButtonOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.CommandButtonCancel
        Me.ClientSize = New System.Drawing.Size(430, 288)
        Me.Controls.Add(Me.ListView2)
        Me.Controls.Add(Me.CommandButtonCancel)
        Me.Controls.Add(Me.CommandButtonOK)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ListView1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSetlyrTB"
        Me.ShowInTaskbar = False
        Me.Text = "画層ツールバーを作成"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
