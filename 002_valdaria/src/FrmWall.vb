' Wall drawing dialog for AutoCAD: it collects a wall thickness, optional finish and base
' thicknesses, and how much of the thickness lies above and below a picked line, and restores
' these values from the AutoCAD registry when it loads. On OK it validates the input, runs the
' drawing loop, then saves the values under the same keys it reads. For each pair of picked points
' the loop builds a temporary reference line. It offsets that line to both sides, optionally adds
' a mark text and rotated dimensions, and then deletes the line. The loop ends only when a point
' prompt fails. Option Compare Text makes every string comparison here case-insensitive.
Option Compare Text
Imports adds.CAD
Imports adds.Tools
Imports adds.SysVar
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports IxveNia.SolneviaEditorInput
Imports IxveNia.SolneviaLibrary

Public Class FrmWall
    ''' <summary>
    ''' Shared by the load handler and SaveInputData, so the "Wall_*" key names in both places must
    ''' stay identical.
    ''' </summary>
    Private AcadReg As adds.AcadRegistry = adds.AcadRegistry.GetInstance()

    Private Sub FrmWall_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Module1.SetLayers(ComboBoxLyr)
        Module1.SetLayers(ComboBoxLyr2)

        Dim lay1 As String
        Dim lay2 As String
        Dim Kigo As String
        Dim Str As String

        ' 壁幅入力欄に初期表示
        Str = AcadReg.GetEnvA("Wall_W")
        ' An empty stored value leaves the designer default in the box, which also covers the
        ' first run.
        If Not Str = String.Empty Then
            TextBoxW.Text = Str
        End If

        ' 壁塗装入力欄に初期表示
        Str = AcadReg.GetEnvA("Wall_W1")
        If Not Str = String.Empty Then
            TextBoxW1.Text = Str
        End If

        ' 塗装下地入力欄に初期表示
        Str = AcadReg.GetEnvA("Wall_W2")
        If Not Str = String.Empty Then
            TextBoxW2.Text = Str
        End If

        ' 上に入力欄に初期表示
        Str = AcadReg.GetEnvA("Wall_Wu")
        If Not Str = String.Empty Then
            TextBoxWU.Text = Str
        End If

        ' 下に入力欄に初期表示
        Str = AcadReg.GetEnvA("Wall_Wd")
        If Not Str = String.Empty Then
            TextBoxWD.Text = Str
        End If

        ' 記号入力欄に初期表示
        Kigo = AcadReg.GetEnvA("Wall_kigo")
        If Not Kigo = String.Empty Then
            TextBoxKigo.Text = Kigo
        End If

        ' レイヤー初期値は前回画層
        lay1 = AcadReg.GetEnvA("Wall_Layer1")
        If Not lay1 = String.Empty Then
            ' A stored "CLAYER" (in any case, because of Option Compare Text) leaves the combo on
            ' whatever SetLayers selected.
            If Not lay1 = "CLAYER" Then
                ComboBoxLyr.Text = lay1
            End If
        End If

        ' レイヤー初期値は前回画層
        lay2 = AcadReg.GetEnvA("Wall_Layer2")
        If Not lay2 = String.Empty Then
            If Not lay2 = "CLAYER" Then
                ComboBoxLyr2.Text = lay2
            End If
        End If
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' 入力チェック
        Dim ChkMsg As String = String.Empty

        ' The checks run in order and only the first failure is reported. The width is required
        ' and must be numeric and greater than 0. The other four boxes may be blank. The CDbl on
        ' the width is reached only after IsNumeric has passed.
        If TextBoxW.Text = String.Empty Then
            ChkMsg = "壁幅を入力してください"
        ElseIf Not IsNumeric(TextBoxW.Text) OrElse Not IsNumOrEmpty(TextBoxW1.Text) OrElse Not IsNumOrEmpty(TextBoxW2.Text) _
                OrElse Not IsNumOrEmpty(TextBoxWU.Text) OrElse Not IsNumOrEmpty(TextBoxWD.Text) Then
            ChkMsg = "数値を入力してください"
        ElseIf CDbl(TextBoxW.Text) <= 0 Then
            ChkMsg = "壁幅には 0 より大きな値を入力してください"
        End If

        ' On any message nothing is drawn and nothing is saved.
        If ChkMsg <> String.Empty Then
            SolneviaMessage.InformationMessage(ChkMsg)
            Exit Sub
        End If

        ' 壁作図メイン処理
        Call DrawWall()

        '設定内容の保存
        Call SaveInputData()
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    Private Sub DrawWall()
        Dim Wh As Double
        Dim Wh1 As Double = 0
        Dim Wh2 As Double = 0
        Dim Wd As Double = 0
        Dim WU As Double = 0

        Dim GetPtWall, stPt, endPt, insPt As Point3d

        Dim layn1 As String
        Dim layn2 As String

        Wh = CDbl(TextBoxW.Text)

        layn1 = ComboBoxLyr.Text
        layn2 = ComboBoxLyr2.Text

        ' Blank optional boxes stay 0, and a 0 finish or base thickness skips its extra offset and
        ' its dimension.
        If Not TextBoxW1.Text = String.Empty Then
            Wh1 = CDbl(TextBoxW1.Text)
        End If

        If Not TextBoxW2.Text = String.Empty Then
            Wh2 = CDbl(TextBoxW2.Text)
        End If

        If Not TextBoxWU.Text = String.Empty Then
            WU = CDbl(TextBoxWU.Text)
        End If

        If Not TextBoxWD.Text = String.Empty Then
            Wd = CDbl(TextBoxWD.Text)
        End If

        stPt = Point3d.Origin
        endPt = Point3d.Origin

        ' Each pass draws one wall. Cancelling or failing either point prompt exits the sub, and
        ' that is the only way out of the loop.
        Do
            ' 始点取り
            If Not SolneviaPrompt.GetPoint("壁の始点を指示", stPt) Then
                SolneviaMessage.ErrMessage("壁の始点の取得に失敗しました。")
                Exit Sub
            End If

            ' 終点取り
            If Not SolneviaPrompt.GetPointRubberBandArea("壁の終点を指示", stPt, endPt) Then
                SolneviaMessage.ErrMessage("壁の終点の取得に失敗しました。")
                Exit Sub
            End If

            ' Swapping the points reverses the wall direction, so angleP (angle + 90°) points the
            ' other way and the text and dimensions move to the opposite side.
            If Me.RadioButton2.Checked Then
                GetPtWall = stPt
                stPt = endPt
                endPt = GetPtWall
            End If

            ' A temporary reference line on the first layer is the base for every offset and is
            ' deleted at the end of the pass.
            Dim layer_lin As ObjectId = SolneviaAddLine(stPt, endPt, layn1, Nothing, "", 1, LineWeight.ByLayer, False, 1)
            Dim angle, angleP As Double

            ' Example: WU=100, Wh1=10, Wd=100, Wh2=15 gives face lines at +110 and −115 from the
            ' reference line. The optional lines that follow sit at +100 and −100.
            EntOffset(layer_lin, WU + Wh1) '外側
            EntOffset(layer_lin, (Wd + Wh2) * -1)  '内側

            ' 破線追加
            EntLayer(layer_lin, layn2)

            ' 伸縮寸法追加
            If Wh1 > 0 Then
                EntOffset(layer_lin, WU)
            End If

            If Wh2 > 0 Then
                EntOffset(layer_lin, Wd * -1)
            End If

            ' 壁の中央ポイントを取得
            GetPtWall = New Point3d((stPt.X + endPt.X) / 2, (stPt.Y + endPt.Y) / 2, stPt.Z)

            ' 壁の勾配を算出
            Dim GetVect As New Vector2d(endPt.X - stPt.X, endPt.Y - stPt.Y)
            ' Vector2d.Angle is measured from the X axis. Example: from (0,0) to (0,1000), angle
            ' is π/2, angleP is π, and the midpoint is (0,500).
            angle = GetVect.Angle
            angleP = angle + Math.PI / 2

            Dim insPt1 As Double()

            ' 記号記入
            If Me.CheckBoxTxt.Checked And TextBoxKigo.Text <> String.Empty Then
                ' The text sits 100 units beyond the outer face on the positive side. With WU=100
                ' and Wh1=10 it is 210 from the midpoint.
                Dim Obl = WU + Wh1 + 100
                insPt = PolarPoint(GetPtWall, angleP, Obl)
                insPt1 = New Double() {insPt.X, insPt.Y, insPt.Z}
                SolneviaAddText(insPt, TextBoxKigo.Text, 0, angle, "", "", TextVerticalMode.TextBase, TextHorizontalMode.TextCenter, insPt1, CType(-1, AnnotativeStates), False, LineWeight.ByLayer, Nothing, 1)
            End If

            ' 寸法記入
            If Me.CheckBoxDim.Checked Then
                ' 寸法の種類設定
                Dim sunpo As String = AcadReg.GetEnvA("SUNPO")

                ' 寸法スケール設定
                Dim DimScale As Double = adds.SysVar.SysVarDouble("DimScale")
                ' The state values are passed to SolneviaAddRotateDimension as they stand. With
                ' DIMANNO = 1 the scale becomes the reciprocal of CANNOSCALEVALUE instead of
                ' DimScale.
                Dim Dimassoc As AnnotativeStates = CType(2, AnnotativeStates)

                If adds.SysVar.SysVarInteger("DIMANNO") = 1 Then
                    Dimassoc = CType(0, AnnotativeStates)
                    DimScale = 1 / adds.SysVar.SysVarDouble("CANNOSCALEVALUE")
                End If
                Dim Dx As Double
                ' Dx is the spacing between dimension rows. Example: DIMDLI=10 and scale 1 put the
                ' first row's text 5 along the wall from the midpoint and the second row's text
                ' 15.
                Dx = adds.SysVar.SysVarDouble("DIMDLI") * DimScale

                ' 寸法起入線開始点取得
                Dim offsetpt As Point3d = PolarPoint(GetPtWall, angleP, WU)
                Dim offsetpt2 As Point3d = PolarPoint(GetPtWall, angleP, Wd * -1)
                Dim TextMidPt As Point3d = PolarPoint(GetPtWall, angle, Dx / 2)
                Dim TextMidPt2 As Point3d = PolarPoint(TextMidPt, angle, Dx)

                ' 外面
                SolneviaAddRotateDimension(GetPtWall, offsetpt, TextMidPt, -1, "", "", angleP, sunpo, Nothing, "", 1, LineWeight.ByLayer, Dimassoc, False, False, 1)
                SolneviaAddRotateDimension(GetPtWall, offsetpt2, TextMidPt, -1, "", "", angleP, sunpo, Nothing, "", 1, LineWeight.ByLayer, Dimassoc, False, False, 1)
                SolneviaAddRotateDimension(offsetpt, offsetpt2, TextMidPt2, -1, "", "", angleP, sunpo, Nothing, "", 1, LineWeight.ByLayer, Dimassoc, False, False, 1)

                ' Finish and base dimensions share the second row with the total and measure
                ' outward from offsetpt or offsetpt2.
                If Wh1 > 0 Then
                    Dim offsetpt3 As Point3d = PolarPoint(offsetpt, angleP, Wh1)
                    SolneviaAddRotateDimension(offsetpt, offsetpt3, TextMidPt2, -1, "", "", angleP, sunpo, Nothing, "", 1, LineWeight.ByLayer, Dimassoc, False, False, 1)
                End If

                If Wh2 > 0 Then
                    Dim offsetpt3 As Point3d = PolarPoint(offsetpt2, angleP, Wh2 * -1)
                    SolneviaAddRotateDimension(offsetpt2, offsetpt3, TextMidPt2, -1, "", "", angleP, sunpo, Nothing, "", 1, LineWeight.ByLayer, Dimassoc, False, False, 1)

                End If

            End If
            ' 壁中心の線を削除
            EntDel(layer_lin)
        Loop
    End Sub

    ''' <summary>
    ''' Keeps WU = W − WD. The WU change this causes fires TextBoxWU_TextChanged, which writes back
    ''' W − WU. With W=200 and WD=50 that is "50" again, so the text does not change and the chain
    ''' stops.
    ''' </summary>
    Private Sub TextBoxWD_TextChanged(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles TextBoxWD.TextChanged
        ' 下入力テキストセット時に上に値をセット
        If IsNumeric(TextBoxW.Text) AndAlso IsNumeric(TextBoxWD.Text) Then
            TextBoxWU.Text = (CDbl(TextBoxW.Text) - CDbl(TextBoxWD.Text)).ToString
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the WD handler: WD is recomputed as W − WU.
    ''' </summary>
    Private Sub TextBoxWU_TextChanged(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles TextBoxWU.TextChanged
        ' 上入力テキストセット時に下に値をセット
        If IsNumeric(TextBoxW.Text) AndAlso IsNumeric(TextBoxWU.Text) Then
            TextBoxWD.Text = (CDbl(TextBoxW.Text
                          ) - CDbl(TextBoxWU.Text)).ToString
        End If
    End Sub

    ''' <summary>
    ''' A new width keeps WD and recalculates WU. Example: W goes from 200 to 300 with WD=50, so WU
    ''' becomes 250.
    ''' </summary>
    Private Sub TextBoxW_TextChanged(ByVal sender As System.Object, _
                        ByVal e As System.EventArgs) Handles TextBoxW.TextChanged
        ' 中央入力に値があった場合に発生

        ' 下入力エリア設定時は中央と上下の差分を上へ設定
        If IsNumeric(TextBoxWD.Text) AndAlso IsNumeric(TextBoxW.Text) Then
            TextBoxWU.Text = (CDbl(TextBoxW.Text
                         ) - CDbl(TextBoxWD.Text)).ToString
        End If
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        ' The label moves between two fixed x positions to sit under the selected direction
        ' option.
        Me.Label1.Location = New System.Drawing.Point(12, 63)
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        Me.Label1.Location = New System.Drawing.Point(160, 63)
    End Sub

    Private Sub CheckBoxTxt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTxt.CheckedChanged
        ' The mark box is editable only while the mark option is checked.
        If Me.CheckBoxTxt.Checked Then
            Me.TextBoxKigo.Enabled = True
        Else
            Me.TextBoxKigo.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Runs after the drawing loop has ended. Blank values are saved too, so on the next load those
    ''' boxes keep their designer defaults.
    ''' </summary>
    Private Sub SaveInputData()
        AcadReg.SetEnvA("Wall_W", TextBoxW.Text)
        AcadReg.SetEnvA("Wall_W1", TextBoxW1.Text)
        AcadReg.SetEnvA("Wall_W2", TextBoxW2.Text)
        AcadReg.SetEnvA("Wall_Wu", TextBoxWU.Text)
        AcadReg.SetEnvA("Wall_Wd", TextBoxWD.Text)
        AcadReg.SetEnvA("Wall_kigo", TextBoxKigo.Text)
        AcadReg.SetEnvA("Wall_Layer1", ComboBoxLyr.Text)
        AcadReg.SetEnvA("Wall_Layer2", ComboBoxLyr2.Text)
    End Sub

    ''' <summary>
    ''' Blank counts as valid so that the optional thickness boxes can be left empty.
    ''' </summary>
    Private Function IsNumOrEmpty(ByVal s As String) As Boolean
        Return s = String.Empty OrElse IsNumeric(s)
    End Function
End Class
