<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmArrayArc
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
    Me.ButtonCancel = New System.Windows.Forms.Button
    Me.ButtonOK = New System.Windows.Forms.Button
    Me.ButtonBase = New System.Windows.Forms.Button
    Me.ButtonSelect = New System.Windows.Forms.Button
    Me.TextBox1 = New System.Windows.Forms.TextBox
    Me.Label1 = New System.Windows.Forms.Label
    Me.Label2 = New System.Windows.Forms.Label
    Me.Label3 = New System.Windows.Forms.Label
    Me.SuspendLayout()
    '
    'ButtonCancel
    '
    Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.ButtonCancel.Location = New System.Drawing.Point(330, 81)
    Me.ButtonCancel.Name = "ButtonCancel"
    Me.ButtonCancel.Size = New System.Drawing.Size(100, 23)
    Me.ButtonCancel.TabIndex = 7
    Me.ButtonCancel.Text = "キャンセル"
    '
    'ButtonOK
    '
    Me.ButtonOK.Enabled = False
    Me.ButtonOK.Location = New System.Drawing.Point(224, 81)
    Me.ButtonOK.Name = "ButtonOK"
    Me.ButtonOK.Size = New System.Drawing.Size(100, 23)
    Me.ButtonOK.TabIndex = 6
    Me.ButtonOK.Text = "O K"
    '
    'ButtonBase
    '
    Me.ButtonBase.Location = New System.Drawing.Point(12, 81)
    Me.ButtonBase.Name = "ButtonBase"
    Me.ButtonBase.Size = New System.Drawing.Size(100, 23)
    Me.ButtonBase.TabIndex = 8
    Me.ButtonBase.Text = "基準円（円弧）"
    Me.ButtonBase.UseVisualStyleBackColor = True
    '
    'ButtonSelect
    '
    Me.ButtonSelect.Location = New System.Drawing.Point(118, 81)
    Me.ButtonSelect.Name = "ButtonSelect"
    Me.ButtonSelect.Size = New System.Drawing.Size(100, 23)
    Me.ButtonSelect.TabIndex = 9
    Me.ButtonSelect.Text = "複写する図形"
    Me.ButtonSelect.UseVisualStyleBackColor = True
    '
    'TextBox1
    '
    Me.TextBox1.Location = New System.Drawing.Point(14, 34)
    Me.TextBox1.Name = "TextBox1"
    Me.TextBox1.Size = New System.Drawing.Size(416, 19)
    Me.TextBox1.TabIndex = 10
    Me.TextBox1.Text = "1000*5,750"
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(12, 9)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(176, 12)
    Me.Label1.TabIndex = 11
    Me.Label1.Text = "複写ピッチ（反時計周りを正とする） :"
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.ForeColor = System.Drawing.Color.Red
    Me.Label2.Location = New System.Drawing.Point(12, 65)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(87, 12)
    Me.Label2.TabIndex = 12
    Me.Label2.Text = "基準円 : 未選択"
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.ForeColor = System.Drawing.Color.Red
    Me.Label3.Location = New System.Drawing.Point(198, 65)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(85, 12)
    Me.Label3.TabIndex = 13
    Me.Label3.Text = "選択図形 : 0 個"
    '
    'FrmArrayArc
    '
    Me.AcceptButton = Me.ButtonOK
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.ButtonCancel
    Me.ClientSize = New System.Drawing.Size(444, 112)
    Me.Controls.Add(Me.Label3)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.TextBox1)
    Me.Controls.Add(Me.ButtonSelect)
    Me.Controls.Add(Me.ButtonBase)
    Me.Controls.Add(Me.ButtonCancel)
    Me.Controls.Add(Me.ButtonOK)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "FrmArrayArc"
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.Text = "円形状配列複写(円周長を指定)"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents ButtonCancel As System.Windows.Forms.Button
  Friend WithEvents ButtonOK As System.Windows.Forms.Button
  Friend WithEvents ButtonBase As System.Windows.Forms.Button
  Friend WithEvents ButtonSelect As System.Windows.Forms.Button
  Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
