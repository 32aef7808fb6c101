Option Explicit
Option Strict
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPurgeA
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
    Friend WithEvents CommandButtonOK As System.Windows.Forms.Button
    Friend WithEvents CommandButtonCancel As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CommandButtonOK = New System.Windows.Forms.Button
        Me.CommandButtonCancel = New System.Windows.Forms.Button
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'CommandButtonOK
        '
        Me.CommandButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CommandButtonOK.Location = New System.Drawing.Point(56, 112)
        Me.CommandButtonOK.Name = "CommandButtonOK"
        Me.CommandButtonOK.Size = New System.Drawing.Size(104, 24)
        Me.CommandButtonOK.TabIndex = 0
        Me.CommandButtonOK.Text = "O K"
        '
        'CommandButtonCancel
        '
        Me.CommandButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CommandButtonCancel.Location = New System.Drawing.Point(176, 112)
        Me.CommandButtonCancel.Name = "CommandButtonCancel"
        Me.CommandButtonCancel.Size = New System.Drawing.Size(96, 24)
        Me.CommandButtonCancel.TabIndex = 1
        Me.CommandButtonCancel.Text = "キャンセル"
        '
        'CheckBox1
        '
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Location = New System.Drawing.Point(16, 8)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(304, 40)
        Me.CheckBox1.TabIndex = 2
        Me.CheckBox1.Text = "シェイプ・ブロック・マルチライン スタイル・印刷スタイル・画層　　　　　　　寸法スタイル・線種・表スタイル・文字スタイル"
        '
        'CheckBox2
        '
        Me.CheckBox2.Checked = True
        Me.CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox2.Location = New System.Drawing.Point(16, 48)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(304, 24)
        Me.CheckBox2.TabIndex = 3
        Me.CheckBox2.Text = "空のグループ"
        '
        'CheckBox3
        '
        Me.CheckBox3.Checked = True
        Me.CheckBox3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox3.Location = New System.Drawing.Point(16, 80)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(144, 24)
        Me.CheckBox3.TabIndex = 4
        Me.CheckBox3.Text = "画層フィルタ （すべて）"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(144, 80)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(176, 23)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "画層フィルタを選択して削除．．．"
        '
        'FrmPurgeA
        '
        Me.AcceptButton = Me.CommandButtonOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.CommandButtonCancel
        Me.ClientSize = New System.Drawing.Size(330, 144)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.CommandButtonCancel)
        Me.Controls.Add(Me.CommandButtonOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmPurgeA"
        Me.ShowInTaskbar = False
        Me.Text = "すべてパージ"
        Me.ResumeLayout(False)

    End Sub

End Class
