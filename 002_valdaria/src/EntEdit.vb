' Three editing commands for the AutoCAD working drawing, each run inside one transaction that is
' committed at the end or aborted with an error message when an exception escapes.
' SOLNEVIA_CopyDev takes two circles, arcs or lines of the same kind plus a division count, and
' draws the evenly spaced shapes between them. SOLNEVIA_AlignToCurve moves a reference point of
' each chosen object onto the nearest point of one base curve. SOLNEVIA_TextCopyPaste reads a text
' value from one annotation object and writes it into others. Objects are told apart by comparing
' their ToString text with full type names, and Option Compare Text makes every such comparison
' case-insensitive.
Option Compare Text
Option Infer On

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports IxveNia.SolneviaEditorInput
Imports IxveNia.SolneviaLibrary.SolneviaLibrary

Module EntEdit
    ''' <summary>
    ''' Draws count minus one intermediate shapes between two picked shapes of the same kind,
    ''' stepping size, position and, for arcs, the angles linearly; the kind of the first pick
    ''' decides which branch runs, and any early Exit Sub leaves the Using block without reaching
    ''' Commit.
    ''' </summary>
    Friend Sub SOLNEVIA_CopyDev()
        Dim dwg As Database = HostApplicationServices.WorkingDatabase
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = dwg.TransactionManager
        Dim intFilter() As TypedValue
        Dim fisEnt As Entity
        Dim fisObid As ObjectId
        Dim secIntFilter() As TypedValue
        Dim secEnt As Entity
        Dim secObid As ObjectId
        Dim label As String
        Dim num As Long
        Dim sp As Point3d
        Dim ep As Point3d
        Dim fisCir As Circle
        Dim secCir As Circle
        Dim fisDia As Double
        Dim secDia As Double
        Dim newDia As Double
        Dim direct As Vector3d
        Dim i As Long
        Dim newdist As Double
        Dim fisArc As Arc
        Dim secArc As Arc
        Dim arcfilter() As TypedValue
        Dim arcent As Entity
        Dim arcObid As ObjectId
        Dim arclabel As String
        Dim arcNum As Long
        Dim arcSp As Point3d
        Dim arcEp As Point3d
        Dim fisArcRad As Double
        Dim secArcRad As Double
        Dim newRad As Double
        Dim newdist2 As Double
        Dim newAngST As Double
        Dim newAngED As Double
        Dim arcDirect As Vector3d
        Dim n As Long
        Dim secAng As Double
        Dim fisAng As Double
        Dim secAngDir As Double
        Dim fisAngDir As Double
        Dim fisLine As Line
        Dim linefilter() As TypedValue
        Dim lineent As Entity
        Dim lineObid As ObjectId
        Dim linelabel As String
        Dim linenum As Long
        Dim linesp As Point3d
        Dim lineep As Point3d
        Dim secLinesp As Point3d
        Dim secLineep As Point3d
        Dim linedirect As Vector3d
        Dim m As Long
        Dim newdist5 As Double
        Dim newdist6 As Double
        Dim linedirect2 As Vector3d
        Dim secLineHani As Line
        Using tr As Transaction = tm.StartTransaction
            Try
                ' The or-group lets the first pick be any circle, arc or line; each branch reuses
                ' this same filter for its second pick, so it is the branch's own TypeOf test that
                ' rejects a shape of a different kind.
                intFilter = New TypedValue() {New TypedValue(DxfCode.Operator, "<or"), New TypedValue(DxfCode.Start, "CIRCLE"), _
                                                  New TypedValue(DxfCode.Start, "ARC"), New TypedValue(DxfCode.Start, "LINE"), _
                                                  New TypedValue(DxfCode.Operator, "or>")}

                fisObid = adds.Tools.SelectOnScreenSingle(intFilter, "最初の円、円弧または線分を選択")

                ' A cancelled or empty pick comes back as a null ObjectId; nothing has been opened
                ' or drawn yet, so the command just reports and ends.
                If fisObid.IsNull Then

                    SolneviaMessage.AcadMessage("円、円弧または線分を選択してください")
                    Exit Sub

                End If

                fisEnt = tr.GetObject(fisObid, OpenMode.ForRead)

                ' Matching is on the exact type-name text, so only these three strings select a
                ' branch; anything else falls to Case Else and ends the command without drawing.
                Select Case fisEnt.ToString
                    Case "Autodesk.AutoCAD.DatabaseServices.Circle"

                        fisCir = fisEnt

                        'ユーザー指定の円
                        'ユーザー指定円のオブジェクトIDを取得する
                        'ユーザー指定円のオブジェクトIDが空白であるか
                        'オブジェクトの取得
                        'オブジェクトが円であるか 下位クラスも含む


                        '次の円指定
                        secIntFilter = New TypedValue() {New TypedValue(DxfCode.Operator, "<or"), New TypedValue(DxfCode.Start, "CIRCLE"), _
                                                          New TypedValue(DxfCode.Operator, "or>")}

                        '分割数を指定する
                        '分割数を取得し，変換できるか調べる
                        '分割数が２以上か調べる
                        '最初の円の直径，中心座標を取得する
                        '次の円の直径，中心座標を取得する

                        'ピッチを計算するための平均直径を求める
                        '方向を設定する。

                        'ピッチを設定する
                        'ループする
                        'ピッチを計算する
                        'ベースポイントの座標を移動する
                        'ピッチの座標を計算する

                        '円を描く

                        'ループする



                        secObid = adds.Tools.SelectOnScreenSingle(intFilter, "次の円を選択")
                        ' Only a non-null id is opened; on a cancelled pick secEnt stays Nothing.
                        If Not secObid.IsNull Then secEnt = tr.GetObject(secObid, OpenMode.ForRead)


                        ' IsNothing on an ObjectId structure is always False, so the TypeOf test
                        ' does the work: a cancelled pick (secEnt Nothing) and a picked arc or
                        ' line both fail it and end the command.
                        If IsNothing(secObid) Or Not (TypeOf secEnt Is Circle) Then

                            SolneviaMessage.AcadMessage("円を選択してください")
                            Exit Sub

                        End If

                        label = Nothing
                        ' A False result from the prompt, such as a cancel, ends the command
                        ' through the Else branch below with the selection message.
                        If SolneviaPrompt.GetString("分割数を入力", label, "") Then
                            If IsNumeric(label) Then
                                ' IsNumeric accepts decimals and CInt rounds halves to even, so
                                ' "2.5" gives 2 and "3.5" gives 4; text beyond the Integer range
                                ' throws OverflowException, which the Catch below aborts and
                                ' reports.
                                num = CInt(label)
                                ' Counts of 1 or less are refused, since splitting into num parts
                                ' needs at least one circle in between.
                                If num > 1 Then

                                    fisDia = fisCir.Diameter
                                    sp = fisCir.Center
                                    secCir = secEnt
                                    secDia = secCir.Diameter
                                    ep = secCir.Center
                                    ' Per-step diameter change. Example: diameters 10 and 30 with
                                    ' num = 4 give newDia = 5, so the drawn diameters are 15, 20
                                    ' and 25.
                                    newDia = (secDia - fisDia) / num
                                    ' Unit vector from the first center to the second, found by
                                    ' dividing the offset by its own length.
                                    direct = sp.GetVectorTo(ep) / sp.DistanceTo(ep)
                                    ' Per-step center offset; with centers (0,0,0) and (100,0,0)
                                    ' and num = 4 it is 25, so the circles land at x = 25, 50 and
                                    ' 75.
                                    newdist = sp.DistanceTo(ep) / num
                                    ' Runs num - 1 times, so the two picked circles are never
                                    ' redrawn; sp and fisDia are updated in place and carry each
                                    ' step into the next pass.
                                    For i = 0 To num - 2
                                        fisDia += newDia
                                        ' The center moves only when the step exceeds 0.0001, so
                                        ' nearly concentric picks give circles that all keep the
                                        ' first center.
                                        If Math.Abs(newdist) > 0.0001 Then sp += newdist * direct

                                        ' Radius is half the running diameter, e.g. 15 / 2 = 7.5
                                        ' on the first pass of the example above.
                                        SolneviaAddCircle(sp, fisDia / 2, "", Nothing, "", 1, LineWeight.ByLayer, adds.Tools.IsPaperSpace(), 1)
                                    Next
                                    ' Refreshes the display after the loop so the new circles
                                    ' appear before the command ends.
                                    Application.UpdateScreen()

                                Else
                                    SolneviaMessage.AcadMessage("2 以上の数値を入力してください")
                                    Exit Sub
                                End If
                            Else
                                SolneviaMessage.AcadMessage("数値を入力してください")
                                Exit Sub
                            End If
                        Else
                            SolneviaMessage.AcadMessage("円を選択してください")
                            Exit Sub
                        End If

                    ' Arc branch: radius, center, start angle and end angle are each interpolated
                    ' between the two arcs with the same count.
                    Case "Autodesk.AutoCAD.DatabaseServices.Arc"

                        fisArc = fisEnt

                        '次の円弧指定
                        arcfilter = New TypedValue() {New TypedValue(DxfCode.Operator, "<or"), New TypedValue(DxfCode.Start, "ARC"), _
                                                          New TypedValue(DxfCode.Operator, "or>")}

                        arcObid = adds.Tools.SelectOnScreenSingle(intFilter, "次の円弧を選択")
                        If Not arcObid.IsNull Then arcent = tr.GetObject(arcObid, OpenMode.ForRead)


                        ' As in the circle branch, the TypeOf test catches both a cancelled pick,
                        ' which leaves arcent Nothing, and a non-arc pick.
                        If IsNothing(arcObid) Or Not (TypeOf arcent Is Arc) Then

                            SolneviaMessage.AcadMessage("円弧を選択してください")
                            Exit Sub

                        End If

                        arclabel = Nothing
                        If SolneviaPrompt.GetString("分割数を入力", arclabel, "") Then
                            If IsNumeric(arclabel) Then
                                ' Same conversion rules as the circle branch: decimals are rounded
                                ' half to even and oversized values throw into the Catch.
                                arcNum = CInt(arclabel)
                                If arcNum > 1 Then

                                    ' From here secAng and fisAng hold the first arc's start and
                                    ' end angles, and fisAngDir and secAngDir hold the second
                                    ' arc's start and end angles.
                                    fisArcRad = fisArc.Radius
                                    arcSp = fisArc.Center
                                    secAng = fisArc.StartAngle
                                    fisAng = fisArc.EndAngle
                                    secArc = arcent
                                    secArcRad = secArc.Radius
                                    arcEp = secArc.Center
                                    fisAngDir = secArc.StartAngle
                                    secAngDir = secArc.EndAngle
                                    ' Per-step radius change, e.g. radii 10 and 20 with arcNum = 2
                                    ' give 5.
                                    newRad = (secArcRad - fisArcRad) / arcNum
                                    ' Unit vector between the two arc centers, built the same way
                                    ' as in the circle branch.
                                    arcDirect = arcSp.GetVectorTo(arcEp) / arcSp.DistanceTo(arcEp)
                                    newdist2 = arcSp.DistanceTo(arcEp) / arcNum

                                    ' Angles in radians are stepped as plain numbers; with the
                                    ' first arc from 0 to π/2, the second from π/2 to π and arcNum
                                    ' = 2, the single new arc has radius 15 and runs from π/4 to
                                    ' 3π/4.
                                    newAngST = (fisAngDir - secAng) / arcNum
                                    newAngED = (secAngDir - fisAng) / arcNum

                                    ' Draws arcNum - 1 arcs, each from the running radius, center
                                    ' and angles updated in the lines below.
                                    For n = 0 To arcNum - 2

                                        fisArcRad += newRad
                                        ' The center moves only when the step exceeds 0.0001, so
                                        ' concentric arcs keep the first center while radius and
                                        ' angles still change.
                                        If Math.Abs(newdist2) > 0.0001 Then arcSp += newdist2 * arcDirect
                                        secAng += newAngST
                                        fisAng += newAngED

                                        SolneviaAddArc(arcSp, fisArcRad, secAng, fisAng, "", Nothing, "", 1, LineWeight.ByLayer, adds.Tools.IsPaperSpace(), 1)

                                    Next
                                    Application.UpdateScreen()
                                Else
                                    SolneviaMessage.AcadMessage("2 以上の数値を入力してください")
                                    Exit Sub
                                End If
                            Else
                                SolneviaMessage.AcadMessage("数値を入力してください")
                                Exit Sub
                            End If
                        Else
                            SolneviaMessage.AcadMessage("円弧を選択してください")
                            Exit Sub
                        End If

                    ' Line branch: start is paired with start and end with end, and each endpoint
                    ' travels along its own direction.
                    Case "Autodesk.AutoCAD.DatabaseServices.Line"

                        fisLine = fisEnt

                        '次の線指定
                        linefilter = New TypedValue() {New TypedValue(DxfCode.Operator, "<or"), New TypedValue(DxfCode.Start, "LINE"), _
                                                          New TypedValue(DxfCode.Operator, "or>")}

                        lineObid = adds.Tools.SelectOnScreenSingle(intFilter, "次の線を選択")
                        If Not lineObid.IsNull Then lineent = tr.GetObject(lineObid, OpenMode.ForRead)


                        ' The TypeOf test rejects both a cancelled pick, which leaves lineent
                        ' Nothing, and a picked circle or arc.
                        If IsNothing(lineObid) Or Not (TypeOf lineent Is Line) Then

                            SolneviaMessage.AcadMessage("線を選択してください")
                            Exit Sub

                        End If

                        linelabel = Nothing
                        If SolneviaPrompt.GetString("分割数を入力", linelabel, "") Then
                            If IsNumeric(linelabel) Then
                                linenum = CInt(linelabel)
                                If linenum > 1 Then

                                    ' secLinesp and secLineep begin as the first line's endpoints
                                    ' and are advanced in the loop; linesp and lineep are the
                                    ' second line's endpoints and stay fixed.
                                    secLinesp = fisLine.StartPoint
                                    secLineep = fisLine.EndPoint
                                    secLineHani = lineent
                                    linesp = secLineHani.StartPoint
                                    lineep = secLineHani.EndPoint

                                    ' Two separate unit vectors are needed because the starts and
                                    ' the ends can lie different distances and directions apart.
                                    linedirect = secLinesp.GetVectorTo(linesp) / secLinesp.DistanceTo(linesp)
                                    linedirect2 = secLineep.GetVectorTo(lineep) / secLineep.DistanceTo(lineep)


                                    ' Example: first line (0,0)-(10,0), second (0,10)-(10,20),
                                    ' linenum = 2: newdist5 = 5 and newdist6 = 10, giving one line
                                    ' (0,5)-(10,10).
                                    newdist5 = secLinesp.DistanceTo(linesp) / linenum
                                    newdist6 = secLineep.DistanceTo(lineep) / linenum
                                    ' Because pairing follows start and end, a second line drawn
                                    ' in the opposite direction makes the intermediate lines cross
                                    ' each other.
                                    For m = 0 To linenum - 2

                                        ' Each endpoint moves only when its own step exceeds
                                        ' 0.0001, so two lines sharing a start point give a fan of
                                        ' lines from that point.
                                        If Math.Abs(newdist5) > 0.0001 Then secLinesp += newdist5 * linedirect
                                        If Math.Abs(newdist6) > 0.0001 Then secLineep += newdist6 * linedirect2

                                        ' Each pass draws a line between the two running endpoints
                                        ' before the next step moves them.
                                        SolneviaAddLine(secLinesp, secLineep, "", Nothing, "", 1, LineWeight.ByLayer, adds.Tools.IsPaperSpace(), 1)
                                    Next
                                    Application.UpdateScreen()

                                Else
                                    SolneviaMessage.AcadMessage("2 以上の数値を入力してください")
                                    Exit Sub
                                End If
                            Else
                                SolneviaMessage.AcadMessage("数値を入力してください")
                                Exit Sub
                            End If
                        Else
                            SolneviaMessage.AcadMessage("線を選択してください")
                            Exit Sub
                        End If

                    ' Reached only by a type outside the three handled names; the command ends
                    ' without Commit.
                    Case Else

                        Exit Sub
                End Select

                ' Commit is reached only after a branch has finished its drawing loop.
                tr.Commit()
                Application.UpdateScreen()
            Catch ex As System.Exception
                ' Any exception from selection, conversion or drawing aborts the transaction
                ' before the message is shown.
                tr.Abort()
                SolneviaMessage.ErrMessage(ex, "")
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Moves each selected object so that one reference point lands on the nearest point of a
    ''' single base curve; the base curve is only read, and the moves go through adds.Tools.EntMove.
    ''' </summary>
    Friend Sub SOLNEVIA_AlignToCurve()
        Dim dwg As Database = HostApplicationServices.WorkingDatabase
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = dwg.TransactionManager
        Dim baseCurve As Curve
        Dim curveFilter() As TypedValue
        Dim objFilter() As TypedValue
        Dim curveId As ObjectId
        Dim selObjs() As ObjectId
        Dim selObsjid As ObjectId
        Dim selEnt As Entity
        Dim selCrv As Curve
        Dim st As Point3d
        Dim ed As Point3d
        Dim mv As Point3d
        Dim selCir As Circle
        Dim selCrPt As Point3d
        Dim mvCrPt As Point3d
        Dim mvpoint As Point3d
        Dim selEllp As Ellipse
        Dim selEllpPt As Point3d
        Dim mvEllpPt As Point3d
        Dim selBlock As BlockReference
        Dim selBlockPos As Point3d
        Dim mvBlockPos As Point3d
        Dim selText As DBText
        Dim selTextPos As Point3d
        Dim mvTextPos As Point3d
        Dim selMText As MText
        Dim selMTextPos As Point3d
        Dim mvMTextPos As Point3d
        Dim selPoint As DBPoint
        Dim selfPointPos As Point3d
        Dim mvPointPos As Point3d
        Dim selRImage As RasterImage
        Dim selRImagePos As Point3d
        Dim mvRImagePos As Point3d
        Dim selPdfUline As PdfReference
        Dim selPdfUlinePos As Point3d
        Dim mvPdfUlinePos As Point3d

        Using tr As Transaction = tm.StartTransaction
            Try
                ' The base curve may also be an XLINE, which objFilter leaves out, so construction
                ' lines can serve as the base but are not offered for moving.
                curveFilter = New TypedValue() {New TypedValue(DxfCode.Operator, "<or"), New TypedValue(DxfCode.Start, "CIRCLE"), _
                                                  New TypedValue(DxfCode.Start, "ARC"), New TypedValue(DxfCode.Start, "LINE"), _
                                                  New TypedValue(DxfCode.Start, "ELLIPSE"), New TypedValue(DxfCode.Start, "POLYLINE"), _
                                                  New TypedValue(DxfCode.Start, "LWPOLYLINE"), New TypedValue(DxfCode.Start, "RAY"), _
                                                  New TypedValue(DxfCode.Start, "XLINE"), New TypedValue(DxfCode.Start, "SPLINE"), New TypedValue(DxfCode.Operator, "or>")}

                objFilter = New TypedValue() {New TypedValue(DxfCode.Operator, "<or"), New TypedValue(DxfCode.Start, "CIRCLE"), _
                                                                  New TypedValue(DxfCode.Start, "ARC"), New TypedValue(DxfCode.Start, "LINE"), _
                                                                  New TypedValue(DxfCode.Start, "ELLIPSE"), New TypedValue(DxfCode.Start, "POLYLINE"), _
                                                                  New TypedValue(DxfCode.Start, "LWPOLYLINE"), New TypedValue(DxfCode.Start, "RAY"), _
                                                                  New TypedValue(DxfCode.Start, "SPLINE"), New TypedValue(DxfCode.Start, "INSERT"), New TypedValue(DxfCode.Start, "TEXT"), _
                                                                  New TypedValue(DxfCode.Start, "MTEXT"), New TypedValue(DxfCode.Start, "POINT"), New TypedValue(DxfCode.Start, "PDFUNDERLAY"), New TypedValue(DxfCode.Start, "IMAGE"), New TypedValue(DxfCode.Operator, "or>")}

                '基準図形を指定してください:
                curveId = adds.Tools.SelectOnScreenSingle(curveFilter, "基準となる円、円弧、線分、ポリラインなどを選択")
                ' Without a base curve nothing can be measured, so the command ends before the
                ' second selection.
                If curveId.IsNull Then
                    SolneviaMessage.AcadMessage("円、円弧、線分、ポリラインなどを選択してください")
                    Exit Sub
                End If

                baseCurve = tr.GetObject(curveId, OpenMode.ForRead)

                '動かす図形を選択してください:
                selObjs = adds.Tools.SelectOnScreen(objFilter, "動かす図形を選択")

                ' A Nothing result is treated as a cancelled selection; an empty array goes to the
                ' Else branch below, which reports and still commits.
                If IsNothing(selObjs) Then
                    SolneviaMessage.AcadMessage("コマンドを中止しました")
                    Exit Sub
                End If

                If selObjs.Count > 0 Then

                    For Each selObsjid In selObjs

                        ' Objects are opened ForRead only to read their reference point; the move
                        ' itself is passed to adds.Tools.EntMove with a source and a target point.
                        selEnt = tr.GetObject(selObsjid, OpenMode.ForRead)

                        Select Case selEnt.ToString

                            ' Open curves use their start point; Circle and Ellipse are not listed
                            ' here and are handled below by their center.
                            Case "Autodesk.AutoCAD.DatabaseServices.Arc", "Autodesk.AutoCAD.DatabaseServices.Line", "Autodesk.AutoCAD.DatabaseServices.Polyline", "Autodesk.AutoCAD.DatabaseServices.Polyline2d", "Autodesk.AutoCAD.DatabaseServices.Polyline3d", "Autodesk.AutoCAD.DatabaseServices.Ray", "Autodesk.AutoCAD.DatabaseServices.Spline"

                                selCrv = selEnt
                                ed = selCrv.StartPoint
                                st = selCrv.StartPoint
                                ' The reference point mv is the curve's start point.
                                mv = st

                                If selCrv.GetDistAtPoint(ed) < selCrv.GetDistAtPoint(st) Then

                                    mv = ed

                                End If

                                ' With extend False the target lies on the base curve itself, not
                                ' on its extension; e.g. a start point at (5,3,0) above a base
                                ' line from (0,0,0) to (10,0,0) goes to (5,0,0).
                                mvpoint = baseCurve.GetClosestPointTo(mv, False)
                                Call adds.Tools.EntMove(selObsjid, mv, mvpoint)

                            ' Closed curves and annotation objects use their center, insertion
                            ' point or location as the reference point; a type matching none of
                            ' the tests below is left in place.
                            Case Else

                                '円
                                If selEnt.ToString = "Autodesk.AutoCAD.DatabaseServices.Circle" Then
                                    selCir = selEnt
                                    selCrPt = selCir.Center
                                    ' The circle's center is the point snapped onto the base
                                    ' curve.
                                    mvCrPt = baseCurve.GetClosestPointTo(selCrPt, False)
                                    Call adds.Tools.EntMove(selObsjid, selCrPt, mvCrPt)
                                    '楕円
                                ElseIf selEnt.ToString = "Autodesk.AutoCAD.DatabaseServices.Ellipse" Then
                                    selEllp = selEnt
                                    selEllpPt = selEllp.Center
                                    ' The ellipse's center is the point snapped onto the base
                                    ' curve.
                                    mvEllpPt = baseCurve.GetClosestPointTo(selEllpPt, False)
                                    Call adds.Tools.EntMove(selObsjid, selEllpPt, mvEllpPt)
                                    'ファイル挿入
                                ElseIf selEnt.ToString = "Autodesk.AutoCAD.DatabaseServices.BlockReference" Then
                                    selBlock = selEnt
                                    ' Position is the block's insertion point, so the insertion
                                    ' point is what ends up on the base curve.
                                    selBlockPos = selBlock.Position
                                    mvBlockPos = baseCurve.GetClosestPointTo(selBlockPos, False)
                                    Call adds.Tools.EntMove(selObsjid, selBlockPos, mvBlockPos)
                                    'テキスト
                                ElseIf selEnt.ToString = "Autodesk.AutoCAD.DatabaseServices.DBText" Then
                                    selText = selEnt
                                    selTextPos = selText.Position
                                    mvTextPos = baseCurve.GetClosestPointTo(selTextPos, False)
                                    Call adds.Tools.EntMove(selObsjid, selTextPos, mvTextPos)
                                    'マルチテキスト
                                ElseIf selEnt.ToString = "Autodesk.AutoCAD.DatabaseServices.MText" Then
                                    selMText = selEnt
                                    ' MText exposes its anchor as Location rather than Position.
                                    selMTextPos = selMText.Location
                                    mvMTextPos = baseCurve.GetClosestPointTo(selMTextPos, False)
                                    Call adds.Tools.EntMove(selObsjid, selMTextPos, mvMTextPos)
                                    '点
                                ElseIf selEnt.ToString = "Autodesk.AutoCAD.DatabaseServices.DBPoint" Then
                                    selPoint = selEnt
                                    selfPointPos = selPoint.Position
                                    mvPointPos = baseCurve.GetClosestPointTo(selfPointPos, False)
                                    Call adds.Tools.EntMove(selObsjid, selfPointPos, mvPointPos)
                                    '画像
                                ElseIf selEnt.ToString = "Autodesk.AutoCAD.DatabaseServices.RasterImage" Then
                                    selRImage = selEnt
                                    selRImagePos = selRImage.Position
                                    mvRImagePos = baseCurve.GetClosestPointTo(selRImagePos, False)
                                    Call adds.Tools.EntMove(selObsjid, selRImagePos, mvRImagePos)
                                    'PDFアンダーレイ
                                ElseIf selEnt.ToString = "Autodesk.AutoCAD.DatabaseServices.PdfReference" Then
                                    selPdfUline = selEnt
                                    selPdfUlinePos = selPdfUline.Position
                                    mvPdfUlinePos = baseCurve.GetClosestPointTo(selPdfUlinePos, False)
                                    Call adds.Tools.EntMove(selObsjid, selPdfUlinePos, mvPdfUlinePos)
                                End If

                        End Select
                    Next

                Else
                    SolneviaMessage.AcadMessage("コマンドを中止しました")
                End If
                ' Commit runs on every path that reaches here, including the empty-selection
                ' branch.
                tr.Commit()
                Application.UpdateScreen()
            Catch ex As System.Exception
                tr.Abort()
                SolneviaMessage.ErrMessage(ex, "")
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Copies one text value from a source object into every selected target of the supported
    ''' kinds, writing it through the property each kind exposes; targets of other kinds are
    ''' skipped.
    ''' </summary>
    Friend Sub SOLNEVIA_TextCopyPaste()
        Dim dwg As Database = HostApplicationServices.WorkingDatabase
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = dwg.TransactionManager
        Dim selObjFilter() As TypedValue
        Dim selObsj As Entity
        Dim selObsjId As ObjectId
        Dim selObsjIds() As ObjectId
        Dim str As String
        Dim dim_series As RotatedDimension
        Dim srcMleader As MLeader
        Dim block_att_ref As AttributeReference
        Dim block_att_id As ObjectId
        Dim targetBlock As BlockReference
        Dim targetText As DBText
        Dim targetMtext As MText
        Dim selObj_for_act As Entity
        Dim selObj_for_act_Id As ObjectId
        Dim entDimsn As RotatedDimension
        Dim mlead As String
        Dim entMleader As MLeader
        Dim entText As DBText
        Dim entMtext As MText

        Using tr As Transaction = tm.StartTransaction
            Try
                ' The same filter serves both the source pick and the target selection, so any
                ' supported kind can be a source or a target.
                selObjFilter = New TypedValue() {New TypedValue(DxfCode.Operator, "<or"), _
                                            New TypedValue(DxfCode.Start, "INSERT"), _
                                            New TypedValue(DxfCode.Start, "TEXT"), _
                                            New TypedValue(DxfCode.Start, "MTEXT"), _
                                            New TypedValue(DxfCode.Start, "MULTILEADER"), _
                                            New TypedValue(DxfCode.Start, "DIMENSION"), _
                                            New TypedValue(DxfCode.Operator, "or>")}

                selObsjId = adds.Tools.SelectOnScreenSingle(selObjFilter, "文字列を含む図形を選択")

                If selObsjId.IsNull Then
                    SolneviaMessage.AcadMessage("文字列を含むブロック、テキスト、マルチテキスト、引出線、寸法を選択してください")
                    Exit Sub
                End If

                selObsj = tr.GetObject(selObsjId, OpenMode.ForRead)

                str = Nothing

                ' Only RotatedDimension matches among dimensions; other dimension classes such as
                ' AlignedDimension leave str as Nothing and the command stops at the Len check.
                Select Case selObsj.ToString

                    Case "Autodesk.AutoCAD.DatabaseServices.RotatedDimension"

                        '寸法の場合
                        dim_series = selObsj
                        ' DimensionText is the override text, so a dimension showing only its
                        ' measured value gives an empty string and the command stops.
                        str = dim_series.DimensionText

                    Case "Autodesk.AutoCAD.DatabaseServices.MLeader"

                        '引き出し線

                        srcMleader = selObsj
                        ' Text returns the leader's MText content without formatting codes.
                        str = srcMleader.MText.Text

                    Case "Autodesk.AutoCAD.DatabaseServices.BlockReference" 'BlockReference

                        '属性付ブロックの場合
                        If adds.Tools.IsBlkWithAtt(selObsjId) Then

                            targetBlock = selObsj
                            ' Only the first attribute in the collection is read, opened through
                            ' the transaction manager, whose top transaction here is tr.
                            block_att_id = targetBlock.AttributeCollection.Item(0)
                            block_att_ref = tm.GetObject(block_att_id, OpenMode.ForRead)
                            str = block_att_ref.TextString

                        End If

                    Case "Autodesk.AutoCAD.DatabaseServices.DBText" '文字列

                        targetText = selObsj
                        str = targetText.TextString

                    Case "Autodesk.AutoCAD.DatabaseServices.MText"

                        targetMtext = selObsj
                        ' Text returns the plain content without formatting codes, so any source
                        ' formatting is dropped.
                        str = targetMtext.Text

                End Select

                '選択した図形が文字列を含まない図形であれば無視して終了する。
                If Len(str) = 0 Then
                    SolneviaMessage.AcadMessage("文字列を含むブロック、テキスト、マルチテキスト、引出線、寸法を選択してください")
                    Exit Sub
                End If

                '文字列を変更する図形を選択してください。
                selObsjIds = adds.Tools.SelectOnScreen(selObjFilter, "文字列を変更する図形を選択")

                ' A Nothing result is treated as a cancelled selection; an empty array goes to the
                ' Else branch below.
                If IsNothing(selObsjIds) Then

                    SolneviaMessage.AcadMessage("コマンドを中止しました")
                    Exit Sub

                End If


                If selObsjIds.Count > 0 Then

                    For Each selObj_for_act_Id In selObsjIds

                        ' Targets are opened ForWrite so their text can be set inside tr; the
                        ' source object may also be in this selection.
                        selObj_for_act = tr.GetObject(selObj_for_act_Id, OpenMode.ForWrite)

                        ' 文字列を付け替える
                        Select Case selObj_for_act.ToString

                            Case "Autodesk.AutoCAD.DatabaseServices.RotatedDimension" '寸法の場合

                                entDimsn = selObj_for_act
                                entDimsn.DimensionText = str

                            Case "Autodesk.AutoCAD.DatabaseServices.MLeader" '引出線の場合

                                entMleader = selObj_for_act
                                ' The leader's MText is read, edited and assigned back so that the
                                ' leader receives the new contents.
                                Dim mlText As MText = entMleader.MText
                                ' Writing the plain source text into Contents replaces the whole
                                ' content, including any formatting codes the target carried.
                                mlText.Contents = str
                                entMleader.MText = mlText
                                mlead = entMleader.MText.Contents

                            Case "Autodesk.AutoCAD.DatabaseServices.BlockReference" '属性付ブロックの場合

                                If adds.Tools.IsBlkWithAtt(selObj_for_act_Id) Then
                                    ' Attribute values are changed through adds.Tools.ChangeAttVal
                                    ' with the target id and the text; blocks without attributes
                                    ' are skipped.
                                    Call adds.Tools.ChangeAttVal(selObj_for_act_Id, str)
                                End If


                            Case "Autodesk.AutoCAD.DatabaseServices.DBText" ' 文字の場合

                                entText = selObj_for_act
                                entText.TextString = str

                            Case "Autodesk.AutoCAD.DatabaseServices.MText"

                                entMtext = selObj_for_act
                                ' Contents is replaced whole, so the target's own formatting codes
                                ' are lost.
                                entMtext.Contents = str

                        End Select

                    Next

                Else
                    SolneviaMessage.AcadMessage("コマンドを中止しました")
                End If
                ' Commit saves every write made to the targets opened above.
                tr.Commit()
                Application.UpdateScreen()

            Catch ex As System.Exception
                ' An exception on any target aborts the transaction, so none of the targets keep
                ' the new text.
                tr.Abort()
                SolneviaMessage.ErrMessage(ex, "")
            End Try
        End Using

    End Sub

End Module
