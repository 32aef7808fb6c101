<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ControlOptions
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ControlOptions))
        Me.CheckBoxUseAddmenu = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.PictureBoxToolbar = New System.Windows.Forms.PictureBox
        Me.PictureBoxMenubar = New System.Windows.Forms.PictureBox
        Me.PictureBoxRibbon = New System.Windows.Forms.PictureBox
        Me.CheckBoxToolbar = New System.Windows.Forms.CheckBox
        Me.CheckBoxMenubar = New System.Windows.Forms.CheckBox
        Me.CheckBoxRibbon = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.CheckBoxAnno = New System.Windows.Forms.CheckBox
        Me.RadioButtonLayout = New System.Windows.Forms.RadioButton
        Me.RadioButtonModel = New System.Windows.Forms.RadioButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label3d = New System.Windows.Forms.Label
        Me.Label2d = New System.Windows.Forms.Label
        Me.TextBoxTemplateFile = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.CheckBoxOK = New System.Windows.Forms.CheckBox
        Me.Panel1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.PictureBoxToolbar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxMenubar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxRibbon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckBoxUseAddmenu
        '
        Me.CheckBoxUseAddmenu.AutoSize = True
        Me.CheckBoxUseAddmenu.Location = New System.Drawing.Point(441, 14)
        Me.CheckBoxUseAddmenu.Name = "CheckBoxUseAddmenu"
        Me.CheckBoxUseAddmenu.Size = New System.Drawing.Size(155, 16)
        Me.CheckBoxUseAddmenu.TabIndex = 1
        Me.CheckBoxUseAddmenu.Text = "アドメニュー21 ver.10 を使う"
        Me.CheckBoxUseAddmenu.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(25, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(101, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "現在のプロファイルで"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GroupBox3)
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Enabled = False
        Me.Panel1.Location = New System.Drawing.Point(14, 36)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(576, 358)
        Me.Panel1.TabIndex = 2
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CheckBoxOK)
        Me.GroupBox3.Controls.Add(Me.PictureBoxToolbar)
        Me.GroupBox3.Controls.Add(Me.PictureBoxMenubar)
        Me.GroupBox3.Controls.Add(Me.PictureBoxRibbon)
        Me.GroupBox3.Controls.Add(Me.CheckBoxToolbar)
        Me.GroupBox3.Controls.Add(Me.CheckBoxMenubar)
        Me.GroupBox3.Controls.Add(Me.CheckBoxRibbon)
        Me.GroupBox3.Location = New System.Drawing.Point(19, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(548, 191)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "ユーザ インタフェース"
        '
        'PictureBoxToolbar
        '
        Me.PictureBoxToolbar.Image = CType(resources.GetObject("PictureBoxToolbar.Image"), System.Drawing.Image)
        Me.PictureBoxToolbar.InitialImage = CType(resources.GetObject("PictureBoxToolbar.InitialImage"), System.Drawing.Image)
        Me.PictureBoxToolbar.Location = New System.Drawing.Point(128, 154)
        Me.PictureBoxToolbar.Name = "PictureBoxToolbar"
        Me.PictureBoxToolbar.Size = New System.Drawing.Size(187, 30)
        Me.PictureBoxToolbar.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBoxToolbar.TabIndex = 3
        Me.PictureBoxToolbar.TabStop = False
        Me.PictureBoxToolbar.Visible = False
        '
        'PictureBoxMenubar
        '
        Me.PictureBoxMenubar.Image = CType(resources.GetObject("PictureBoxMenubar.Image"), System.Drawing.Image)
        Me.PictureBoxMenubar.InitialImage = CType(resources.GetObject("PictureBoxMenubar.InitialImage"), System.Drawing.Image)
        Me.PictureBoxMenubar.Location = New System.Drawing.Point(128, 9)
        Me.PictureBoxMenubar.Name = "PictureBoxMenubar"
        Me.PictureBoxMenubar.Size = New System.Drawing.Size(161, 29)
        Me.PictureBoxMenubar.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBoxMenubar.TabIndex = 3
        Me.PictureBoxMenubar.TabStop = False
        Me.PictureBoxMenubar.Visible = False
        '
        'PictureBoxRibbon
        '
        Me.PictureBoxRibbon.Image = CType(resources.GetObject("PictureBoxRibbon.Image"), System.Drawing.Image)
        Me.PictureBoxRibbon.InitialImage = CType(resources.GetObject("PictureBoxRibbon.InitialImage"), System.Drawing.Image)
        Me.PictureBoxRibbon.Location = New System.Drawing.Point(128, 38)
        Me.PictureBoxRibbon.Name = "PictureBoxRibbon"
        Me.PictureBoxRibbon.Size = New System.Drawing.Size(190, 116)
        Me.PictureBoxRibbon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxRibbon.TabIndex = 3
        Me.PictureBoxRibbon.TabStop = False
        Me.PictureBoxRibbon.Visible = False
        '
        'CheckBoxToolbar
        '
        Me.CheckBoxToolbar.AutoSize = True
        Me.CheckBoxToolbar.Location = New System.Drawing.Point(39, 154)
        Me.CheckBoxToolbar.Name = "CheckBoxToolbar"
        Me.CheckBoxToolbar.Size = New System.Drawing.Size(73, 16)
        Me.CheckBoxToolbar.TabIndex = 2
        Me.CheckBoxToolbar.Text = "ツールバー"
        Me.CheckBoxToolbar.UseVisualStyleBackColor = True
        '
        'CheckBoxMenubar
        '
        Me.CheckBoxMenubar.AutoSize = True
        Me.CheckBoxMenubar.Location = New System.Drawing.Point(39, 20)
        Me.CheckBoxMenubar.Name = "CheckBoxMenubar"
        Me.CheckBoxMenubar.Size = New System.Drawing.Size(83, 16)
        Me.CheckBoxMenubar.TabIndex = 0
        Me.CheckBoxMenubar.Text = "メニュー バー"
        Me.CheckBoxMenubar.UseVisualStyleBackColor = True
        '
        'CheckBoxRibbon
        '
        Me.CheckBoxRibbon.AutoSize = True
        Me.CheckBoxRibbon.Location = New System.Drawing.Point(39, 85)
        Me.CheckBoxRibbon.Name = "CheckBoxRibbon"
        Me.CheckBoxRibbon.Size = New System.Drawing.Size(50, 16)
        Me.CheckBoxRibbon.TabIndex = 1
        Me.CheckBoxRibbon.Text = "リボン"
        Me.CheckBoxRibbon.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBoxAnno)
        Me.GroupBox2.Controls.Add(Me.RadioButtonLayout)
        Me.GroupBox2.Controls.Add(Me.RadioButtonModel)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Location = New System.Drawing.Point(19, 200)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(548, 77)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　"
        '
        'CheckBoxAnno
        '
        Me.CheckBoxAnno.AutoSize = True
        Me.CheckBoxAnno.Checked = True
        Me.CheckBoxAnno.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxAnno.Location = New System.Drawing.Point(6, 0)
        Me.CheckBoxAnno.Name = "CheckBoxAnno"
        Me.CheckBoxAnno.Size = New System.Drawing.Size(368, 16)
        Me.CheckBoxAnno.TabIndex = 0
        Me.CheckBoxAnno.Text = "注釈の異尺度対応機能を使う    (最初に開くテンプレート図面 が変わる)"
        Me.CheckBoxAnno.UseVisualStyleBackColor = True
        '
        'RadioButtonLayout
        '
        Me.RadioButtonLayout.AutoSize = True
        Me.RadioButtonLayout.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButtonLayout.Location = New System.Drawing.Point(39, 56)
        Me.RadioButtonLayout.Name = "RadioButtonLayout"
        Me.RadioButtonLayout.Size = New System.Drawing.Size(320, 16)
        Me.RadioButtonLayout.TabIndex = 3
        Me.RadioButtonLayout.Text = "レイアウトを使って図面を作成          (SAVEFIDELITY = 1)"
        Me.RadioButtonLayout.UseVisualStyleBackColor = True
        '
        'RadioButtonModel
        '
        Me.RadioButtonModel.AutoSize = True
        Me.RadioButtonModel.Checked = True
        Me.RadioButtonModel.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButtonModel.Location = New System.Drawing.Point(39, 34)
        Me.RadioButtonModel.Name = "RadioButtonModel"
        Me.RadioButtonModel.Size = New System.Drawing.Size(320, 16)
        Me.RadioButtonModel.TabIndex = 2
        Me.RadioButtonModel.TabStop = True
        Me.RadioButtonModel.Text = "「モデル」タブでのみで図面を作成     (SAVEFIDELITY = 0)"
        Me.RadioButtonModel.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(22, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(225, 12)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "下位バージョンに図面を渡す時、相手は・・・"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label3d)
        Me.GroupBox1.Controls.Add(Me.Label2d)
        Me.GroupBox1.Controls.Add(Me.TextBoxTemplateFile)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.RadioButton3)
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Location = New System.Drawing.Point(19, 283)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(548, 69)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "最初に開くテンプレート図面"
        '
        'Label3d
        '
        Me.Label3d.AutoSize = True
        Me.Label3d.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3d.Location = New System.Drawing.Point(393, 20)
        Me.Label3d.Name = "Label3d"
        Me.Label3d.Size = New System.Drawing.Size(75, 12)
        Me.Label3d.TabIndex = 7
        Me.Label3d.Text = "adds3D_A.dwt"
        '
        'Label2d
        '
        Me.Label2d.AutoSize = True
        Me.Label2d.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2d.Location = New System.Drawing.Point(172, 20)
        Me.Label2d.Name = "Label2d"
        Me.Label2d.Size = New System.Drawing.Size(61, 12)
        Me.Label2d.TabIndex = 7
        Me.Label2d.Text = "adds_A.dwt"
        '
        'TextBoxTemplateFile
        '
        Me.TextBoxTemplateFile.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.TextBoxTemplateFile.Location = New System.Drawing.Point(128, 40)
        Me.TextBoxTemplateFile.Name = "TextBoxTemplateFile"
        Me.TextBoxTemplateFile.Size = New System.Drawing.Size(377, 19)
        Me.TextBoxTemplateFile.TabIndex = 4
        Me.TextBoxTemplateFile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(505, 40)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(37, 19)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "..."
        Me.Button1.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(39, 40)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(90, 16)
        Me.RadioButton3.TabIndex = 3
        Me.RadioButton3.Text = "ファイルを指定"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton2.Location = New System.Drawing.Point(265, 18)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(136, 16)
        Me.RadioButton2.TabIndex = 2
        Me.RadioButton2.Text = "アドメニュー 3次元・・・"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton1.Location = New System.Drawing.Point(39, 18)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(136, 16)
        Me.RadioButton1.TabIndex = 1
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "アドメニュー 2次元・・・"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'CheckBoxOK
        '
        Me.CheckBoxOK.AutoSize = True
        Me.CheckBoxOK.Location = New System.Drawing.Point(387, 154)
        Me.CheckBoxOK.Name = "CheckBoxOK"
        Me.CheckBoxOK.Size = New System.Drawing.Size(145, 16)
        Me.CheckBoxOK.TabIndex = 3
        Me.CheckBoxOK.Text = "［OK］ボタンで現在に反映"
        Me.CheckBoxOK.UseVisualStyleBackColor = True
        '
        'ControlOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.CheckBoxUseAddmenu)
        Me.Name = "ControlOptions"
        Me.Size = New System.Drawing.Size(611, 402)
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.PictureBoxToolbar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxMenubar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxRibbon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBoxUseAddmenu As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxTemplateFile As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents CheckBoxAnno As System.Windows.Forms.CheckBox
    Friend WithEvents Label3d As System.Windows.Forms.Label
    Friend WithEvents Label2d As System.Windows.Forms.Label
    Friend WithEvents RadioButtonLayout As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonModel As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxToolbar As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxRibbon As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMenubar As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBoxMenubar As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxToolbar As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxRibbon As System.Windows.Forms.PictureBox
    Friend WithEvents CheckBoxOK As System.Windows.Forms.CheckBox
End Class
