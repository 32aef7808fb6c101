<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmStampML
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBoxStyle = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CheckBoxLyr = New System.Windows.Forms.CheckBox()
        Me.ComboBoxLyr = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TextBoxDfile = New System.Windows.Forms.TextBox()
        Me.TypeUser = New System.Windows.Forms.RadioButton()
        Me.ButtonRef = New System.Windows.Forms.Button()
        Me.TypeKentiku = New System.Windows.Forms.RadioButton()
        Me.TypeDrawing = New System.Windows.Forms.RadioButton()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.ButtonDel = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ComboBoxText = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBoxColor = New System.Windows.Forms.ComboBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.ComboBoxColor)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.ComboBoxStyle)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.CheckBoxLyr)
        Me.GroupBox1.Controls.Add(Me.ComboBoxLyr)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 35)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(362, 95)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "プロパティ"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 19)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "画層"
        '
        'ComboBoxStyle
        '
        Me.ComboBoxStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxStyle.FormattingEnabled = True
        Me.ComboBoxStyle.Location = New System.Drawing.Point(98, 67)
        Me.ComboBoxStyle.Name = "ComboBoxStyle"
        Me.ComboBoxStyle.Size = New System.Drawing.Size(138, 20)
        Me.ComboBoxStyle.Sorted = True
        Me.ComboBoxStyle.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(11, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 19)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "引出線スタイル"
        '
        'CheckBoxLyr
        '
        Me.CheckBoxLyr.AutoSize = True
        Me.CheckBoxLyr.Location = New System.Drawing.Point(245, 18)
        Me.CheckBoxLyr.Name = "CheckBoxLyr"
        Me.CheckBoxLyr.Size = New System.Drawing.Size(106, 16)
        Me.CheckBoxLyr.TabIndex = 1
        Me.CheckBoxLyr.Text = "現在画層で作図"
        Me.CheckBoxLyr.UseVisualStyleBackColor = True
        '
        'ComboBoxLyr
        '
        Me.ComboBoxLyr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLyr.FormattingEnabled = True
        Me.ComboBoxLyr.Location = New System.Drawing.Point(98, 17)
        Me.ComboBoxLyr.Name = "ComboBoxLyr"
        Me.ComboBoxLyr.Size = New System.Drawing.Size(138, 20)
        Me.ComboBoxLyr.Sorted = True
        Me.ComboBoxLyr.TabIndex = 0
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
        Me.GroupBox3.Location = New System.Drawing.Point(10, 136)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(361, 75)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "データファイル"
        '
        'TextBoxDfile
        '
        Me.TextBoxDfile.Location = New System.Drawing.Point(12, 44)
        Me.TextBoxDfile.Name = "TextBoxDfile"
        Me.TextBoxDfile.Size = New System.Drawing.Size(291, 19)
        Me.TextBoxDfile.TabIndex = 5
        '
        'TypeUser
        '
        Me.TypeUser.AutoSize = True
        Me.TypeUser.Location = New System.Drawing.Point(118, 18)
        Me.TypeUser.Name = "TypeUser"
        Me.TypeUser.Size = New System.Drawing.Size(53, 16)
        Me.TypeUser.TabIndex = 2
        Me.TypeUser.Text = "ユーザ"
        Me.TypeUser.UseVisualStyleBackColor = True
        '
        'ButtonRef
        '
        Me.ButtonRef.Location = New System.Drawing.Point(304, 41)
        Me.ButtonRef.Name = "ButtonRef"
        Me.ButtonRef.Size = New System.Drawing.Size(47, 24)
        Me.ButtonRef.TabIndex = 6
        Me.ButtonRef.Text = "参照"
        '
        'TypeKentiku
        '
        Me.TypeKentiku.AutoSize = True
        Me.TypeKentiku.Location = New System.Drawing.Point(61, 18)
        Me.TypeKentiku.Name = "TypeKentiku"
        Me.TypeKentiku.Size = New System.Drawing.Size(47, 16)
        Me.TypeKentiku.TabIndex = 1
        Me.TypeKentiku.Text = "建築"
        Me.TypeKentiku.UseVisualStyleBackColor = True
        '
        'TypeDrawing
        '
        Me.TypeDrawing.AutoSize = True
        Me.TypeDrawing.Location = New System.Drawing.Point(12, 18)
        Me.TypeDrawing.Name = "TypeDrawing"
        Me.TypeDrawing.Size = New System.Drawing.Size(47, 16)
        Me.TypeDrawing.TabIndex = 0
        Me.TypeDrawing.Text = "一般"
        Me.TypeDrawing.UseVisualStyleBackColor = True
        '
        'ButtonSave
        '
        Me.ButtonSave.Location = New System.Drawing.Point(188, 14)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(79, 24)
        Me.ButtonSave.TabIndex = 3
        Me.ButtonSave.Text = "データ登録"
        '
        'ButtonDel
        '
        Me.ButtonDel.Location = New System.Drawing.Point(272, 14)
        Me.ButtonDel.Name = "ButtonDel"
        Me.ButtonDel.Size = New System.Drawing.Size(79, 24)
        Me.ButtonDel.TabIndex = 4
        Me.ButtonDel.Text = "データ削除"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(293, 217)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(79, 24)
        Me.ButtonCancel.TabIndex = 4
        Me.ButtonCancel.Text = "キャンセル"
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(208, 217)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(79, 24)
        Me.ButtonOK.TabIndex = 3
        Me.ButtonOK.Text = "O K"
        '
        'ComboBoxText
        '
        Me.ComboBoxText.FormattingEnabled = True
        Me.ComboBoxText.Location = New System.Drawing.Point(61, 9)
        Me.ComboBoxText.Name = "ComboBoxText"
        Me.ComboBoxText.Size = New System.Drawing.Size(310, 20)
        Me.ComboBoxText.Sorted = True
        Me.ComboBoxText.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(7, 12)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(57, 17)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "文字列"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(10, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(85, 19)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "文字の色"
        '
        'ComboBoxColor
        '
        Me.ComboBoxColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxColor.FormattingEnabled = True
        Me.ComboBoxColor.Items.AddRange(New Object() {"blue", "BYBLOCK", "BYLAYER", "cyan", "green", "magenta", "red", "white", "yellow"})
        Me.ComboBoxColor.Location = New System.Drawing.Point(98, 41)
        Me.ComboBoxColor.Name = "ComboBoxColor"
        Me.ComboBoxColor.Size = New System.Drawing.Size(138, 20)
        Me.ComboBoxColor.Sorted = True
        Me.ComboBoxColor.TabIndex = 2
        '
        'FrmStampML
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(380, 245)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ComboBoxText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmStampML"
        Me.ShowInTaskbar = False
        Me.Text = "スタンプ引出線"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxLyr As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxLyr As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxDfile As System.Windows.Forms.TextBox
    Friend WithEvents TypeUser As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonRef As System.Windows.Forms.Button
    Friend WithEvents TypeKentiku As System.Windows.Forms.RadioButton
    Friend WithEvents TypeDrawing As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents ButtonDel As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ComboBoxText As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxColor As System.Windows.Forms.ComboBox
End Class
