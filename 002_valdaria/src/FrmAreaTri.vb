' Draws a triangle on an existing line used as its base, with the other two side lengths typed in
' by the user. On load the user picks the line and a point showing which side the apex goes on,
' and a temporary red circle marks the line's start. OK checks the lengths, gets the two candidate
' apexes from GetTriangleC and keeps the one nearer the picked point, then draws the two sides. It
' can also label the base length and the height. The fields carry the picks from load to OK, and
' the circle's id to the close handler, which erases it.
Option Compare Text
Option Explicit On

Imports IxveNia.SolneviaEditorInput.SolneviaMessage
Imports adds.SysVar
Imports adds.Tools
Imports IxveNia.SolneviaLibrary.SolneviaLibrary
Imports Microsoft.VisualBasic
Imports adds.UserMessage
Imports System.Math

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Public Class FrmAreaTri
    '選択した直線の情報及び円の情報を一時保存するための変数
    Dim sPnt As Point3d                             '選択線分の始点座標
    Dim ePnt As Point3d                             '選択線分の終点座標
    Dim tPnt As Point3d                             '三角形の頂点座標
    ''' <summary>
    ''' Kept so OK can reopen the line, because the labels read the entity again rather than the
    ''' cached points.
    ''' </summary>
    Dim LineOid As ObjectId                         '選択線分情報
    ''' <summary>
    ''' Stays null if load exits before the circle is drawn, so the close handler then deletes
    ''' nothing.
    ''' </summary>
    Dim CircleOid As ObjectId                       '選択線分始点の円の情報

    Dim AcadReg As adds.AcadRegistry = adds.AcadRegistry.GetInstance()             'レジストリ操作に使用するインスタンス


#Region " フォーム読込処理 "

    '**********************************************************************************
    '*  Title   : フォーム読込処理
    '*  Remarks : 
    '*              ＜フォーム読込＞
    '**********************************************************************************
    Private Sub FrmAreaTri_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim msg As String = "情報の読み込みに失敗しました"
        Dim PromptMessage As String

        Try
            '線分の選択
            Dim flt(0) As TypedValue
            ' The DXF start-code filter limits the pick to LINE entities.
            flt(0) = New TypedValue(DxfCode.Start, "Line")
            LineOid = SelectOnScreenSingle(flt, "三角形の底辺となる線分を選択：")

            'Object選択でESCが押された時にオブジェクトIDにヌルが入る
            If IsNothing(LineOid.Database) Then
                Me.Close()
                Exit Sub
            End If

            '選択線分をLineEntity型に格納
            Dim LineEntity As Line = GetEntity(LineOid)

            '選択線分の始点情報を取得
            sPnt = LineEntity.StartPoint
            '選択線分の終点情報を取得
            ePnt = LineEntity.EndPoint

            '選択線分の長さを格納
            Dim Length As Double = LineEntity.EndParam
            'テキストボックスに選択線分の長さを記入
            TextBoxL3.Text = Length

            '三角形の高さ方向をポイント入力で指定
            Dim tPnTRes As PromptPointResult = ed.GetPoint("三角形の頂点の方向を指定：")
            ' Only Cancel closes the form here, and closing runs the FormClosed handler while
            ' CircleOid is still null.
            If tPnTRes.Status = PromptStatus.Cancel Then
                MsgBox("頂点の方向指定に失敗しました", MsgBoxStyle.Critical)
                Me.Close()
                Exit Sub
            End If
            ' Only the side this point falls on matters, since it is used just to choose between
            ' the two intersection points.
            tPnt = tPnTRes.Value

            '赤色の円の作成(寸法の0.05倍)
            Dim CircleR As Double = Length * 0.05
            ' ACI 1 is red, and the radius scales with the base, so a base of 200 gives a circle
            ' of radius 10.
            Dim CircleColor As Color = Color.FromColorIndex(ColorMethod.ByAci, 1)
            CircleOid = SolneviaAddCircle(sPnt, CircleR, "", CircleColor)

            'レジストリより読込(無ければ設定)
            Dim DrawScale As String     '作図スケール
            ' Reuses the paper height saved by the last OK; otherwise it derives TEXTSIZE /
            ' DIMSCALE, so a TEXTSIZE of 250 at DIMSCALE 100 gives 2.5.
            PromptMessage = AcadReg.GetEnvA("AreaTriTextH")
            If PromptMessage = "" Then
                '紙上の文字高さを設定
                Dim DimCscale As Double = SysVarDouble("DimScale")
                Dim SoS As Double = SysVarDouble("Textsize")
                DrawScale = CStr(SoS / DimCscale)
            Else
                DrawScale = PromptMessage
            End If
            TextBox1.Text = DrawScale

        Catch ex As Exception
            ' Catching here leaves the form open with whatever fields were already set.
            ErrMessage(ex, msg)
            Exit Sub
        End Try
    End Sub

#End Region

#Region " OKボタンクリック "

    '**********************************************************************************
    '*  Title   : [ OK ]クリック
    '*  Remarks : 
    '*              ＜要素線描画＞
    '**********************************************************************************
    Private Sub CommandButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' This text gets a side prefix when a field is empty, and it is also the message shown if
        ' a conversion below throws.
        Dim msg As String = "辺の長さを入力してください"

        Try
            Dim Flag As Boolean = True                      '入力チェック用フラグ
            Dim L1 As Double                                            '始点側辺長さ
            Dim L2 As Double                                            '終点側辺長さ
            Dim L3 As Double                                            '底辺長さ
            '全項目未入力チェック
            If TextBoxL1.Text = "" Then
                msg = "始点側の" & msg
                Flag = False
            ElseIf TextBoxL2.Text = "" Then
                msg = "終点側の" & msg
                Flag = False

            Else
                '三角形の成り立ち条件チェック
                L3 = CType(TextBoxL3.Text, Double)
                ' CType throws on non-numeric text, which the Catch reports using msg.
                L1 = CType(TextBoxL1.Text, Double)
                L2 = CType(TextBoxL2.Text, Double)
                ' This is the strict triangle inequality: with L1=3 and L2=4 the base must lie
                ' strictly between 1 and 7, so a flat triangle with a base of 7 is rejected.
                If L3 <= Abs(L1 - L2) Or L3 >= L1 + L2 Then
                    msg = "入力された長さでは三角形は作図できません"
                    TextBoxL1.Text = ""
                    TextBoxL2.Text = ""
                    Flag = False
                End If
            End If

            If Flag = False Then
                '入力エラーが発見されたとき
                MsgBox(msg, MsgBoxStyle.Critical)
                Exit Sub
            End If

            Dim interPnt1 As Point2d                                    '始点側半径を用いた交点
            Dim interPnt2 As Point2d                                    '終点側半径を用いた交点
            Dim newPnt As Point3d                                       '新点
            Dim sPnt2d As New Point2d(sPnt.X, sPnt.Y)                   '始点側2d点
            Dim ePnt2d As New Point2d(ePnt.X, ePnt.Y)                   '終点側2d点
            Dim Space As Double                                         '高さ

            '2円の交点を算出
            GetTriangleC(sPnt2d, ePnt2d, L1, L2, interPnt1, interPnt2)

            '頂点を指定した側の交点を頂点とする
            If tPnt.DistanceTo(New Point3d(interPnt1.X, interPnt1.Y, 0)) < _
                tPnt.DistanceTo(New Point3d(interPnt2.X, interPnt2.Y, 0)) Then
                ' The intersection nearer the picked point becomes the apex, putting the triangle
                ' on the side the user pointed to.
                newPnt = New Point3d(interPnt1.X, interPnt1.Y, 0)
            Else
                newPnt = New Point3d(interPnt2.X, interPnt2.Y, 0)
            End If

            Dim TextH As Double                                     '紙上テキスト高さ
            If CheckBox1.Checked Then
                ' The paper height is scaled by DIMSCALE, so 2.5 at DIMSCALE 100 gives 250 drawing
                ' units. Non-numeric text throws here, before either side is drawn.
                TextH = CDbl(TextBox1.Text) * SysVarDouble("DimScale")
            End If

            '線を描く
            SolneviaAddLine(sPnt, newPnt)
            ' Both sides are drawn at Z = 0 because the apex is built from 2D points.
            SolneviaAddLine(ePnt, newPnt)


            '底辺と高さを記入するとき、選択された線上にテキスト要素を描画
            If CheckBox1.Checked Then

                Dim SelLineEntitiy As Line = GetEntity(LineOid)         '選択された線の線要素を取得
                ' The base direction from start to end sets the rotation of both labels.
                Dim txtVec As Vector2d = New Vector2d(ePnt.X - sPnt.X, ePnt.Y - sPnt.Y)
                Dim angle As Double = txtVec.Angle               'テキスト描画角度取得
                ' LUPREC is the number of decimal places used for linear units.
                Dim LUPrec As Double = SysVarInteger("LUPREC")           '現在の単位精度取得
                ' A Line's parameter runs with distance from its start, so EndParam is its length.
                Dim lgth As Double = SelLineEntitiy.EndParam
                Dim MidPtXyz As Point3d = SelLineEntitiy.GetPointAtParameter(lgth / 2)
                Dim MidPt As Double() = {MidPtXyz.X, MidPtXyz.Y, MidPtXyz.Z}

                'Space値の算出
                Space = Acos((-Pow(L2, 2) + Pow(L1, 2) + Pow(L3, 2)) / (2 * L1 * L3))

                ' The Acos above gives the angle at the start vertex by the law of cosines, so
                ' L1·cos is how far along the base the foot of the height lies. For 3-4-5 the
                ' cosine is (−16+9+25)/30 = 0.6, which puts the foot 1.8 along the base.
                Dim Ppt1 As New Point3d(sPnt.X + L1 * Cos(Space) * Cos(angle), sPnt.Y + L1 * Cos(Space) * Sin(angle), 0)
                ' Space now switches from an angle to the height, the distance from the foot to
                ' the apex; for 3-4-5 this is 2.4.
                Space = Ppt1.DistanceTo(newPnt)
                ' The height label sits at the midpoint of the perpendicular.
                Dim MidPtXyz2 As New Point3d((Ppt1.X + newPnt.X) / 2, (Ppt1.Y + newPnt.Y) / 2, 0)
                Dim MidPt2 As Double() = {MidPtXyz2.X, MidPtXyz2.Y, MidPtXyz2.Z}

                '単位精度計算
                If LUPrec > 0 Then
                    ' LUPREC 2 gives a factor of 100, so 2.4567 rounds to 2.46.
                    LUPrec = (10 ^ LUPrec)
                    lgth = (Round(lgth * LUPrec)) / LUPrec
                    Space = (Round(Space * LUPrec)) / LUPrec
                Else
                    ' With no decimals both values round to whole numbers using Math.Round's
                    ' default to-even rule, so 2.5 becomes 2.
                    lgth = Round(lgth)
                    Space = Round(Space)
                End If

                '底辺のテキスト作成
                SolneviaAddText(MidPtXyz, CStr(lgth), TextH, angle, "", "", TextVerticalMode.TextBottom, TextHorizontalMode.TextCenter, MidPt)

                '高さのテキスト作成
                SolneviaAddText(MidPtXyz2, CStr(Space), TextH, angle + (PI / 2), "", "", TextVerticalMode.TextBottom, TextHorizontalMode.TextCenter, MidPt2)

            End If

            '作成したテキスト高さをレジストリに記録
            AcadReg.SetEnvA("AreaTriTextH", TextBox1.Text)

            ' Closing fires FormClosed, which removes the red marker circle.
            Me.Close()

        Catch ex As Exception
            ErrMessage(ex, msg)
            Exit Sub
        End Try
    End Sub

#End Region

#Region " 高さを文字記入チェック "

    '**********************************************************************************
    '*  Title   : [ 高さを文字記入 ]チェック
    '*  Remarks : 
    '*              ＜テキスト入力欄入力可／不可＞
    '**********************************************************************************
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' The height box can be edited only while labels are requested.
        If CheckBox1.Checked = True Then
            TextBox1.Enabled = True
        Else
            TextBox1.Enabled = False
        End If
    End Sub

#End Region

#Region " フォームクロース "

    '**********************************************************************************
    '*  Title   : フォームクロース処理
    '*  Remarks : 
    '*              ＜フォームクロース＞
    '**********************************************************************************
    Private Sub FrmAreaTri_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        '線分始点に描画した円を削除
        If Not CircleOid.IsNull Then
            Try
                ' This runs on every close, whether the form closes through OK, a cancelled pick
                ' or the window itself, so the marker never outlives the form unless deletion
                ' fails.
                EntDel(CircleOid)
            Catch ex As Exception
                ' The failure is reported, but the form still closes.
                ErrMessage(ex, "線分始点の赤丸の削除に失敗しました")
                Exit Sub
            End Try
        End If

    End Sub

#End Region

End Class
