<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBlockExplodable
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
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RadioButtonB1 = New System.Windows.Forms.RadioButton
        Me.RadioButtonL1 = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.RadioButtonB2 = New System.Windows.Forms.RadioButton
        Me.RadioButtonL2 = New System.Windows.Forms.RadioButton
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.RadioButtonB3 = New System.Windows.Forms.RadioButton
        Me.RadioButtonL3 = New System.Windows.Forms.RadioButton
        Me.Button3 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(33, 282)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(59, 16)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.Text = "分解可"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Checked = True
        Me.RadioButton2.Location = New System.Drawing.Point(33, 303)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(71, 16)
        Me.RadioButton2.TabIndex = 0
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "分解不可"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(217, 388)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(55, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "実行"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(266, 275)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(83, 23)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "フォルダ選択"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.CheckOnClick = True
        Me.CheckedListBox1.FormattingEnabled = True
        Me.CheckedListBox1.HorizontalScrollbar = True
        Me.CheckedListBox1.Location = New System.Drawing.Point(12, 6)
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.Size = New System.Drawing.Size(339, 242)
        Me.CheckedListBox1.TabIndex = 2
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(12, 256)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(337, 19)
        Me.TextBox1.TabIndex = 3
        Me.TextBox1.Text = "C:\Program Files\LANLATO\UserDataCache\ToolPalette\DWG"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 393)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(199, 12)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "※ acadiso.dwt を開いて実行してください"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(130, 303)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(142, 16)
        Me.CheckBox1.TabIndex = 5
        Me.CheckBox1.Text = "図面内のすべてのブロック"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButtonB1)
        Me.GroupBox1.Controls.Add(Me.RadioButtonL1)
        Me.GroupBox1.Location = New System.Drawing.Point(14, 326)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(103, 56)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "色"
        '
        'RadioButtonB1
        '
        Me.RadioButtonB1.AutoSize = True
        Me.RadioButtonB1.Checked = True
        Me.RadioButtonB1.Location = New System.Drawing.Point(19, 34)
        Me.RadioButtonB1.Name = "RadioButtonB1"
        Me.RadioButtonB1.Size = New System.Drawing.Size(66, 16)
        Me.RadioButtonB1.TabIndex = 0
        Me.RadioButtonB1.TabStop = True
        Me.RadioButtonB1.Text = "ByBlock"
        Me.RadioButtonB1.UseVisualStyleBackColor = True
        '
        'RadioButtonL1
        '
        Me.RadioButtonL1.AutoSize = True
        Me.RadioButtonL1.Location = New System.Drawing.Point(19, 15)
        Me.RadioButtonL1.Name = "RadioButtonL1"
        Me.RadioButtonL1.Size = New System.Drawing.Size(65, 16)
        Me.RadioButtonL1.TabIndex = 0
        Me.RadioButtonL1.Text = "ByLayer"
        Me.RadioButtonL1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RadioButtonB2)
        Me.GroupBox2.Controls.Add(Me.RadioButtonL2)
        Me.GroupBox2.Location = New System.Drawing.Point(130, 326)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(103, 56)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "線種"
        '
        'RadioButtonB2
        '
        Me.RadioButtonB2.AutoSize = True
        Me.RadioButtonB2.Checked = True
        Me.RadioButtonB2.Location = New System.Drawing.Point(19, 34)
        Me.RadioButtonB2.Name = "RadioButtonB2"
        Me.RadioButtonB2.Size = New System.Drawing.Size(66, 16)
        Me.RadioButtonB2.TabIndex = 0
        Me.RadioButtonB2.TabStop = True
        Me.RadioButtonB2.Text = "ByBlock"
        Me.RadioButtonB2.UseVisualStyleBackColor = True
        '
        'RadioButtonL2
        '
        Me.RadioButtonL2.AutoSize = True
        Me.RadioButtonL2.Location = New System.Drawing.Point(19, 15)
        Me.RadioButtonL2.Name = "RadioButtonL2"
        Me.RadioButtonL2.Size = New System.Drawing.Size(65, 16)
        Me.RadioButtonL2.TabIndex = 0
        Me.RadioButtonL2.Text = "ByLayer"
        Me.RadioButtonL2.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.RadioButtonB3)
        Me.GroupBox3.Controls.Add(Me.RadioButtonL3)
        Me.GroupBox3.Location = New System.Drawing.Point(247, 326)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(103, 56)
        Me.GroupBox3.TabIndex = 6
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "線の太さ"
        '
        'RadioButtonB3
        '
        Me.RadioButtonB3.AutoSize = True
        Me.RadioButtonB3.Checked = True
        Me.RadioButtonB3.Location = New System.Drawing.Point(19, 34)
        Me.RadioButtonB3.Name = "RadioButtonB3"
        Me.RadioButtonB3.Size = New System.Drawing.Size(66, 16)
        Me.RadioButtonB3.TabIndex = 0
        Me.RadioButtonB3.TabStop = True
        Me.RadioButtonB3.Text = "ByBlock"
        Me.RadioButtonB3.UseVisualStyleBackColor = True
        '
        'RadioButtonL3
        '
        Me.RadioButtonL3.AutoSize = True
        Me.RadioButtonL3.Location = New System.Drawing.Point(19, 15)
        Me.RadioButtonL3.Name = "RadioButtonL3"
        Me.RadioButtonL3.Size = New System.Drawing.Size(65, 16)
        Me.RadioButtonL3.TabIndex = 0
        Me.RadioButtonL3.Text = "ByLayer"
        Me.RadioButtonL3.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(278, 388)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(71, 23)
        Me.Button3.TabIndex = 7
        Me.Button3.Text = "WBLOCK"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'FrmBlockExplodable
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(362, 423)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.CheckedListBox1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.RadioButton1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmBlockExplodable"
        Me.Text = "ブロック分解設定"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonB1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonL1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonB2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonL2 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonB3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonL3 As System.Windows.Forms.RadioButton
    Friend WithEvents Button3 As System.Windows.Forms.Button
End Class
