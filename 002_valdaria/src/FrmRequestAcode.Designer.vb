Partial Class FrmRequestAcode
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    Friend WithEvents CommandButtonCancel As System.Windows.Forms.Button
    Friend WithEvents TextBoxRcode As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxAcode As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBoxRet As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CommandButtonCancel = New System.Windows.Forms.Button
        Me.TextBoxRcode = New System.Windows.Forms.TextBox
        Me.TextBoxAcode = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.TextBoxRet = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'CommandButtonCancel
        '
        Me.CommandButtonCancel.Location = New System.Drawing.Point(190, 199)
        Me.CommandButtonCancel.Name = "CommandButtonCancel"
        Me.CommandButtonCancel.Size = New System.Drawing.Size(128, 24)
        Me.CommandButtonCancel.TabIndex = 3
        Me.CommandButtonCancel.Text = "閉じる"
        '
        'TextBoxRcode
        '
        Me.TextBoxRcode.Location = New System.Drawing.Point(104, 40)
        Me.TextBoxRcode.Name = "TextBoxRcode"
        Me.TextBoxRcode.ReadOnly = True
        Me.TextBoxRcode.Size = New System.Drawing.Size(400, 19)
        Me.TextBoxRcode.TabIndex = 0
        Me.TextBoxRcode.TabStop = False
        '
        'TextBoxAcode
        '
        Me.TextBoxAcode.Location = New System.Drawing.Point(104, 167)
        Me.TextBoxAcode.Name = "TextBoxAcode"
        Me.TextBoxAcode.Size = New System.Drawing.Size(398, 19)
        Me.TextBoxAcode.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(472, 23)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "使用期限はあと○○日です。"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 23)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "リクエスト コード ："
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(40, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(304, 16)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "お送りください。A コードを発行いたします。"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(6, 167)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 23)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "A コード ："
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 72)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(496, 16)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "※　製品版を購入された方は、上の リクエストコード を販売元 (support@vendor.example) " & _
            " に電子メールで"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(14, 143)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(480, 16)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "正しい A コードが入力されると、メッセージが表示され、以後このダイアログボックスは出なくなります。"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxRet
        '
        Me.TextBoxRet.Location = New System.Drawing.Point(414, 199)
        Me.TextBoxRet.Name = "TextBoxRet"
        Me.TextBoxRet.Size = New System.Drawing.Size(48, 19)
        Me.TextBoxRet.TabIndex = 15
        Me.TextBoxRet.Text = "TextBox1"
        Me.TextBoxRet.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(104, 107)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(398, 24)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "メールで Aコードを申請する   （製品版ユーザのみ）"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'FrmRequestAcode
        '
        Me.AcceptButton = Me.CommandButtonCancel
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(514, 231)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TextBoxRet)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBoxAcode)
        Me.Controls.Add(Me.TextBoxRcode)
        Me.Controls.Add(Me.CommandButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmRequestAcode"
        Me.ShowInTaskbar = False
        Me.Text = "使用期限"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
