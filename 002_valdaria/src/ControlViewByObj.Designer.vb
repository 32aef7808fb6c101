<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ControlViewByObj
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckBoxTable = New System.Windows.Forms.CheckBox()
        Me.CheckBoxRegion = New System.Windows.Forms.CheckBox()
        Me.CheckBoxHatch = New System.Windows.Forms.CheckBox()
        Me.CheckBoxLeader = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDim = New System.Windows.Forms.CheckBox()
        Me.CheckBoxText = New System.Windows.Forms.CheckBox()
        Me.CheckBoxMText = New System.Windows.Forms.CheckBox()
        Me.CheckBoxMline = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPoint = New System.Windows.Forms.CheckBox()
        Me.CheckBoxEllipse = New System.Windows.Forms.CheckBox()
        Me.CheckBoxBlock = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCircle = New System.Windows.Forms.CheckBox()
        Me.CheckBoxArc = New System.Windows.Forms.CheckBox()
        Me.CheckBoxLine = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSPLine = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPline = New System.Windows.Forms.CheckBox()
        Me.CheckBoxEnts = New System.Windows.Forms.CheckBox()
        Me.CheckBoxOthers = New System.Windows.Forms.CheckBox()
        Me.CheckBoxLines = New System.Windows.Forms.CheckBox()
        Me.CheckBoxArcs = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAno = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAll = New System.Windows.Forms.CheckBox()
        Me.ButtonForInit = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(15, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "表示するオブジェクト"
        '
        'CheckBoxTable
        '
        Me.CheckBoxTable.Checked = True
        Me.CheckBoxTable.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxTable.Location = New System.Drawing.Point(80, 405)
        Me.CheckBoxTable.Name = "CheckBoxTable"
        Me.CheckBoxTable.Size = New System.Drawing.Size(104, 20)
        Me.CheckBoxTable.TabIndex = 20
        Me.CheckBoxTable.Text = "表"
        '
        'CheckBoxRegion
        '
        Me.CheckBoxRegion.Checked = True
        Me.CheckBoxRegion.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxRegion.Location = New System.Drawing.Point(80, 385)
        Me.CheckBoxRegion.Name = "CheckBoxRegion"
        Me.CheckBoxRegion.Size = New System.Drawing.Size(104, 20)
        Me.CheckBoxRegion.TabIndex = 19
        Me.CheckBoxRegion.Text = "リージョン"
        '
        'CheckBoxHatch
        '
        Me.CheckBoxHatch.Checked = True
        Me.CheckBoxHatch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxHatch.Location = New System.Drawing.Point(80, 365)
        Me.CheckBoxHatch.Name = "CheckBoxHatch"
        Me.CheckBoxHatch.Size = New System.Drawing.Size(104, 20)
        Me.CheckBoxHatch.TabIndex = 18
        Me.CheckBoxHatch.Text = "ハッチング"
        '
        'CheckBoxLeader
        '
        Me.CheckBoxLeader.Checked = True
        Me.CheckBoxLeader.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxLeader.Location = New System.Drawing.Point(110, 345)
        Me.CheckBoxLeader.Name = "CheckBoxLeader"
        Me.CheckBoxLeader.Size = New System.Drawing.Size(120, 20)
        Me.CheckBoxLeader.TabIndex = 17
        Me.CheckBoxLeader.Text = "引出線"
        '
        'CheckBoxDim
        '
        Me.CheckBoxDim.Checked = True
        Me.CheckBoxDim.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxDim.Location = New System.Drawing.Point(110, 325)
        Me.CheckBoxDim.Name = "CheckBoxDim"
        Me.CheckBoxDim.Size = New System.Drawing.Size(120, 20)
        Me.CheckBoxDim.TabIndex = 16
        Me.CheckBoxDim.Text = "寸法"
        '
        'CheckBoxText
        '
        Me.CheckBoxText.Checked = True
        Me.CheckBoxText.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxText.Location = New System.Drawing.Point(110, 305)
        Me.CheckBoxText.Name = "CheckBoxText"
        Me.CheckBoxText.Size = New System.Drawing.Size(120, 20)
        Me.CheckBoxText.TabIndex = 15
        Me.CheckBoxText.Text = "テキスト"
        '
        'CheckBoxMText
        '
        Me.CheckBoxMText.Checked = True
        Me.CheckBoxMText.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxMText.Location = New System.Drawing.Point(110, 285)
        Me.CheckBoxMText.Name = "CheckBoxMText"
        Me.CheckBoxMText.Size = New System.Drawing.Size(120, 20)
        Me.CheckBoxMText.TabIndex = 14
        Me.CheckBoxMText.Text = "マルチテキスト"
        '
        'CheckBoxMline
        '
        Me.CheckBoxMline.Checked = True
        Me.CheckBoxMline.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxMline.Location = New System.Drawing.Point(110, 125)
        Me.CheckBoxMline.Name = "CheckBoxMline"
        Me.CheckBoxMline.Size = New System.Drawing.Size(120, 20)
        Me.CheckBoxMline.TabIndex = 6
        Me.CheckBoxMline.Text = "マルチライン"
        '
        'CheckBoxPoint
        '
        Me.CheckBoxPoint.Checked = True
        Me.CheckBoxPoint.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxPoint.Location = New System.Drawing.Point(80, 245)
        Me.CheckBoxPoint.Name = "CheckBoxPoint"
        Me.CheckBoxPoint.Size = New System.Drawing.Size(104, 20)
        Me.CheckBoxPoint.TabIndex = 12
        Me.CheckBoxPoint.Text = "点"
        '
        'CheckBoxEllipse
        '
        Me.CheckBoxEllipse.Checked = True
        Me.CheckBoxEllipse.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxEllipse.Location = New System.Drawing.Point(110, 225)
        Me.CheckBoxEllipse.Name = "CheckBoxEllipse"
        Me.CheckBoxEllipse.Size = New System.Drawing.Size(120, 20)
        Me.CheckBoxEllipse.TabIndex = 11
        Me.CheckBoxEllipse.Text = "楕円"
        '
        'CheckBoxBlock
        '
        Me.CheckBoxBlock.Checked = True
        Me.CheckBoxBlock.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxBlock.Location = New System.Drawing.Point(80, 425)
        Me.CheckBoxBlock.Name = "CheckBoxBlock"
        Me.CheckBoxBlock.Size = New System.Drawing.Size(104, 20)
        Me.CheckBoxBlock.TabIndex = 21
        Me.CheckBoxBlock.Text = "ブロック"
        '
        'CheckBoxCircle
        '
        Me.CheckBoxCircle.Checked = True
        Me.CheckBoxCircle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxCircle.Location = New System.Drawing.Point(110, 205)
        Me.CheckBoxCircle.Name = "CheckBoxCircle"
        Me.CheckBoxCircle.Size = New System.Drawing.Size(120, 20)
        Me.CheckBoxCircle.TabIndex = 10
        Me.CheckBoxCircle.Text = "円"
        '
        'CheckBoxArc
        '
        Me.CheckBoxArc.Checked = True
        Me.CheckBoxArc.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxArc.Location = New System.Drawing.Point(110, 185)
        Me.CheckBoxArc.Name = "CheckBoxArc"
        Me.CheckBoxArc.Size = New System.Drawing.Size(120, 20)
        Me.CheckBoxArc.TabIndex = 9
        Me.CheckBoxArc.Text = "円弧"
        '
        'CheckBoxLine
        '
        Me.CheckBoxLine.Checked = True
        Me.CheckBoxLine.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxLine.Location = New System.Drawing.Point(110, 145)
        Me.CheckBoxLine.Name = "CheckBoxLine"
        Me.CheckBoxLine.Size = New System.Drawing.Size(120, 20)
        Me.CheckBoxLine.TabIndex = 7
        Me.CheckBoxLine.Text = "線分"
        '
        'CheckBoxSPLine
        '
        Me.CheckBoxSPLine.Checked = True
        Me.CheckBoxSPLine.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxSPLine.Location = New System.Drawing.Point(110, 105)
        Me.CheckBoxSPLine.Name = "CheckBoxSPLine"
        Me.CheckBoxSPLine.Size = New System.Drawing.Size(120, 20)
        Me.CheckBoxSPLine.TabIndex = 5
        Me.CheckBoxSPLine.Text = "スプライン"
        '
        'CheckBoxPline
        '
        Me.CheckBoxPline.Checked = True
        Me.CheckBoxPline.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxPline.Location = New System.Drawing.Point(110, 85)
        Me.CheckBoxPline.Name = "CheckBoxPline"
        Me.CheckBoxPline.Size = New System.Drawing.Size(120, 20)
        Me.CheckBoxPline.TabIndex = 4
        Me.CheckBoxPline.Text = "ポリライン"
        '
        'CheckBoxEnts
        '
        Me.CheckBoxEnts.Checked = True
        Me.CheckBoxEnts.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxEnts.Location = New System.Drawing.Point(45, 45)
        Me.CheckBoxEnts.Name = "CheckBoxEnts"
        Me.CheckBoxEnts.Size = New System.Drawing.Size(104, 20)
        Me.CheckBoxEnts.TabIndex = 2
        Me.CheckBoxEnts.Text = "一般の図形"
        '
        'CheckBoxOthers
        '
        Me.CheckBoxOthers.Checked = True
        Me.CheckBoxOthers.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxOthers.Location = New System.Drawing.Point(45, 445)
        Me.CheckBoxOthers.Name = "CheckBoxOthers"
        Me.CheckBoxOthers.Size = New System.Drawing.Size(187, 20)
        Me.CheckBoxOthers.TabIndex = 22
        Me.CheckBoxOthers.Text = "その他のオブジェクト"
        '
        'CheckBoxLines
        '
        Me.CheckBoxLines.Checked = True
        Me.CheckBoxLines.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxLines.Location = New System.Drawing.Point(80, 65)
        Me.CheckBoxLines.Name = "CheckBoxLines"
        Me.CheckBoxLines.Size = New System.Drawing.Size(104, 20)
        Me.CheckBoxLines.TabIndex = 3
        Me.CheckBoxLines.Text = "線"
        '
        'CheckBoxArcs
        '
        Me.CheckBoxArcs.Checked = True
        Me.CheckBoxArcs.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxArcs.Location = New System.Drawing.Point(80, 165)
        Me.CheckBoxArcs.Name = "CheckBoxArcs"
        Me.CheckBoxArcs.Size = New System.Drawing.Size(104, 20)
        Me.CheckBoxArcs.TabIndex = 8
        Me.CheckBoxArcs.Text = "円・曲線"
        '
        'CheckBoxAno
        '
        Me.CheckBoxAno.Checked = True
        Me.CheckBoxAno.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxAno.Location = New System.Drawing.Point(80, 265)
        Me.CheckBoxAno.Name = "CheckBoxAno"
        Me.CheckBoxAno.Size = New System.Drawing.Size(104, 20)
        Me.CheckBoxAno.TabIndex = 13
        Me.CheckBoxAno.Text = "文字・寸法"
        '
        'CheckBoxAll
        '
        Me.CheckBoxAll.Checked = True
        Me.CheckBoxAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxAll.Location = New System.Drawing.Point(15, 25)
        Me.CheckBoxAll.Name = "CheckBoxAll"
        Me.CheckBoxAll.Size = New System.Drawing.Size(165, 20)
        Me.CheckBoxAll.TabIndex = 1
        Me.CheckBoxAll.Text = "すべての図形・オブジェクト"
        '
        'ButtonForInit
        '
        Me.ButtonForInit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonForInit.Location = New System.Drawing.Point(32, 467)
        Me.ButtonForInit.Name = "ButtonForInit"
        Me.ButtonForInit.Size = New System.Drawing.Size(170, 25)
        Me.ButtonForInit.TabIndex = 23
        Me.ButtonForInit.Text = "図面情報を更新"
        Me.ButtonForInit.UseVisualStyleBackColor = True
        '
        'ControlViewByObj
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ButtonForInit)
        Me.Controls.Add(Me.CheckBoxAll)
        Me.Controls.Add(Me.CheckBoxAno)
        Me.Controls.Add(Me.CheckBoxArcs)
        Me.Controls.Add(Me.CheckBoxLines)
        Me.Controls.Add(Me.CheckBoxOthers)
        Me.Controls.Add(Me.CheckBoxEnts)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CheckBoxTable)
        Me.Controls.Add(Me.CheckBoxRegion)
        Me.Controls.Add(Me.CheckBoxHatch)
        Me.Controls.Add(Me.CheckBoxLeader)
        Me.Controls.Add(Me.CheckBoxDim)
        Me.Controls.Add(Me.CheckBoxText)
        Me.Controls.Add(Me.CheckBoxMText)
        Me.Controls.Add(Me.CheckBoxMline)
        Me.Controls.Add(Me.CheckBoxPoint)
        Me.Controls.Add(Me.CheckBoxEllipse)
        Me.Controls.Add(Me.CheckBoxBlock)
        Me.Controls.Add(Me.CheckBoxCircle)
        Me.Controls.Add(Me.CheckBoxArc)
        Me.Controls.Add(Me.CheckBoxLine)
        Me.Controls.Add(Me.CheckBoxSPLine)
        Me.Controls.Add(Me.CheckBoxPline)
        Me.Name = "ControlViewByObj"
        Me.Size = New System.Drawing.Size(240, 495)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxTable As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxRegion As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxHatch As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxLeader As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDim As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxText As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMText As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMline As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxPoint As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxEllipse As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxBlock As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxCircle As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxArc As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxLine As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxSPLine As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxPline As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxEnts As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxOthers As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxLines As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxArcs As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAno As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAll As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonForInit As System.Windows.Forms.Button

End Class
