<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAnnotationScale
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
        Me.components = New System.ComponentModel.Container
        Me.ButtonDelete1 = New System.Windows.Forms.Button
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ButtonADel1 = New System.Windows.Forms.Button
        Me.TextBoxPU1 = New System.Windows.Forms.TextBox
        Me.TextBoxDU1 = New System.Windows.Forms.TextBox
        Me.TextBoxSName1 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ButtonAdd1 = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ButtonADel2 = New System.Windows.Forms.Button
        Me.ButtonAdd2 = New System.Windows.Forms.Button
        Me.ButtonDelete2 = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.ListView2 = New System.Windows.Forms.ListView
        Me.TextBoxDU2 = New System.Windows.Forms.TextBox
        Me.TextBoxSName2 = New System.Windows.Forms.TextBox
        Me.TextBoxPU2 = New System.Windows.Forms.TextBox
        Me.ButtonClose = New System.Windows.Forms.Button
        Me.ButtonImport = New System.Windows.Forms.Button
        Me.ButtonExport = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonDelete1
        '
        Me.ButtonDelete1.Location = New System.Drawing.Point(6, 392)
        Me.ButtonDelete1.Name = "ButtonDelete1"
        Me.ButtonDelete1.Size = New System.Drawing.Size(191, 23)
        Me.ButtonDelete1.TabIndex = 5
        Me.ButtonDelete1.Text = "削 除"
        Me.ButtonDelete1.UseVisualStyleBackColor = True
        '
        'ListView1
        '
        Me.ListView1.Location = New System.Drawing.Point(6, 21)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(191, 311)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'ButtonADel1
        '
        Me.ButtonADel1.Location = New System.Drawing.Point(6, 338)
        Me.ButtonADel1.Name = "ButtonADel1"
        Me.ButtonADel1.Size = New System.Drawing.Size(191, 23)
        Me.ButtonADel1.TabIndex = 1
        Me.ButtonADel1.Text = "全削除"
        Me.ButtonADel1.UseVisualStyleBackColor = True
        '
        'TextBoxPU1
        '
        Me.TextBoxPU1.Location = New System.Drawing.Point(112, 367)
        Me.TextBoxPU1.Name = "TextBoxPU1"
        Me.TextBoxPU1.Size = New System.Drawing.Size(21, 19)
        Me.TextBoxPU1.TabIndex = 3
        Me.TextBoxPU1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.TextBoxPU1, "尺度プロパティ(用紙単位)")
        '
        'TextBoxDU1
        '
        Me.TextBoxDU1.Location = New System.Drawing.Point(152, 367)
        Me.TextBoxDU1.Name = "TextBoxDU1"
        Me.TextBoxDU1.Size = New System.Drawing.Size(45, 19)
        Me.TextBoxDU1.TabIndex = 4
        Me.TextBoxDU1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.TextBoxDU1, "尺度プロパティ(作図単位)")
        '
        'TextBoxSName1
        '
        Me.TextBoxSName1.Location = New System.Drawing.Point(6, 367)
        Me.TextBoxSName1.Name = "TextBoxSName1"
        Me.TextBoxSName1.Size = New System.Drawing.Size(100, 19)
        Me.TextBoxSName1.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.TextBoxSName1, "尺度名")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(139, 370)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(7, 12)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = ":"
        '
        'ButtonAdd1
        '
        Me.ButtonAdd1.Location = New System.Drawing.Point(6, 421)
        Me.ButtonAdd1.Name = "ButtonAdd1"
        Me.ButtonAdd1.Size = New System.Drawing.Size(191, 23)
        Me.ButtonAdd1.TabIndex = 6
        Me.ButtonAdd1.Text = "追 加"
        Me.ButtonAdd1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ButtonADel1)
        Me.GroupBox1.Controls.Add(Me.ButtonAdd1)
        Me.GroupBox1.Controls.Add(Me.ButtonDelete1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.ListView1)
        Me.GroupBox1.Controls.Add(Me.TextBoxDU1)
        Me.GroupBox1.Controls.Add(Me.TextBoxSName1)
        Me.GroupBox1.Controls.Add(Me.TextBoxPU1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(204, 452)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "ユーザ縮尺リスト"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ButtonADel2)
        Me.GroupBox2.Controls.Add(Me.ButtonAdd2)
        Me.GroupBox2.Controls.Add(Me.ButtonDelete2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.ListView2)
        Me.GroupBox2.Controls.Add(Me.TextBoxDU2)
        Me.GroupBox2.Controls.Add(Me.TextBoxSName2)
        Me.GroupBox2.Controls.Add(Me.TextBoxPU2)
        Me.GroupBox2.Location = New System.Drawing.Point(311, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(204, 452)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "この図面の縮尺リスト"
        '
        'ButtonADel2
        '
        Me.ButtonADel2.Location = New System.Drawing.Point(6, 338)
        Me.ButtonADel2.Name = "ButtonADel2"
        Me.ButtonADel2.Size = New System.Drawing.Size(191, 23)
        Me.ButtonADel2.TabIndex = 1
        Me.ButtonADel2.Text = "全削除"
        Me.ButtonADel2.UseVisualStyleBackColor = True
        '
        'ButtonAdd2
        '
        Me.ButtonAdd2.Location = New System.Drawing.Point(6, 421)
        Me.ButtonAdd2.Name = "ButtonAdd2"
        Me.ButtonAdd2.Size = New System.Drawing.Size(191, 23)
        Me.ButtonAdd2.TabIndex = 6
        Me.ButtonAdd2.Text = "追 加"
        Me.ButtonAdd2.UseVisualStyleBackColor = True
        '
        'ButtonDelete2
        '
        Me.ButtonDelete2.Location = New System.Drawing.Point(6, 392)
        Me.ButtonDelete2.Name = "ButtonDelete2"
        Me.ButtonDelete2.Size = New System.Drawing.Size(191, 23)
        Me.ButtonDelete2.TabIndex = 5
        Me.ButtonDelete2.Text = "削 除"
        Me.ButtonDelete2.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(139, 370)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(7, 12)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = ":"
        '
        'ListView2
        '
        Me.ListView2.Location = New System.Drawing.Point(6, 21)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(191, 311)
        Me.ListView2.TabIndex = 0
        Me.ListView2.UseCompatibleStateImageBehavior = False
        '
        'TextBoxDU2
        '
        Me.TextBoxDU2.Location = New System.Drawing.Point(152, 367)
        Me.TextBoxDU2.Name = "TextBoxDU2"
        Me.TextBoxDU2.Size = New System.Drawing.Size(45, 19)
        Me.TextBoxDU2.TabIndex = 4
        Me.TextBoxDU2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.TextBoxDU2, "尺度プロパティ(作図単位)")
        '
        'TextBoxSName2
        '
        Me.TextBoxSName2.Location = New System.Drawing.Point(6, 367)
        Me.TextBoxSName2.Name = "TextBoxSName2"
        Me.TextBoxSName2.Size = New System.Drawing.Size(100, 19)
        Me.TextBoxSName2.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.TextBoxSName2, "尺度名")
        '
        'TextBoxPU2
        '
        Me.TextBoxPU2.Location = New System.Drawing.Point(112, 367)
        Me.TextBoxPU2.Name = "TextBoxPU2"
        Me.TextBoxPU2.Size = New System.Drawing.Size(21, 19)
        Me.TextBoxPU2.TabIndex = 3
        Me.TextBoxPU2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.TextBoxPU2, "尺度プロパティ(用紙単位)")
        '
        'ButtonClose
        '
        Me.ButtonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonClose.Location = New System.Drawing.Point(433, 470)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(75, 23)
        Me.ButtonClose.TabIndex = 4
        Me.ButtonClose.Text = "閉じる"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'ButtonImport
        '
        Me.ButtonImport.Location = New System.Drawing.Point(222, 143)
        Me.ButtonImport.Name = "ButtonImport"
        Me.ButtonImport.Size = New System.Drawing.Size(83, 23)
        Me.ButtonImport.TabIndex = 2
        Me.ButtonImport.Text = "→ 読み込み"
        Me.ButtonImport.UseVisualStyleBackColor = True
        '
        'ButtonExport
        '
        Me.ButtonExport.Location = New System.Drawing.Point(222, 205)
        Me.ButtonExport.Name = "ButtonExport"
        Me.ButtonExport.Size = New System.Drawing.Size(83, 23)
        Me.ButtonExport.TabIndex = 3
        Me.ButtonExport.Text = "書き出し ←"
        Me.ButtonExport.UseVisualStyleBackColor = True
        '
        'FrmAnnotationScale
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonClose
        Me.ClientSize = New System.Drawing.Size(529, 503)
        Me.Controls.Add(Me.ButtonExport)
        Me.Controls.Add(Me.ButtonImport)
        Me.Controls.Add(Me.ButtonClose)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmAnnotationScale"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "縮尺リスト"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonDelete1 As System.Windows.Forms.Button
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ButtonADel1 As System.Windows.Forms.Button
    Friend WithEvents TextBoxPU1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxDU1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSName1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ButtonAdd1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonADel2 As System.Windows.Forms.Button
    Friend WithEvents ButtonAdd2 As System.Windows.Forms.Button
    Friend WithEvents ButtonDelete2 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents TextBoxDU2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSName2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxPU2 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents ButtonImport As System.Windows.Forms.Button
    Friend WithEvents ButtonExport As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
