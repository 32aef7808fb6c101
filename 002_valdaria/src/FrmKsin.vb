' Draws a structural grid into AutoCAD model space from this dialog: vertical grid lines from the
' X span list, horizontal level lines from the Y span list, optional span dimensions on the
' bottom, left and right, and optional label blocks at the line ends. Load restores earlier input
' from AcadReg and fills the layer lists through Get_LayerName. OK runs Set_TsinLayer, then
' DrawingTsin inside an undo mark, then SaveInputData. DrawingTsin parses each span box through
' strList, which writes the shared fields dblSpan and intT, so each result must be copied out
' before the next parse. InsKigo reads and advances the shared strKigo label, and Option Compare
' Text makes every plain string comparison here case-insensitive.
Option Compare Text
Imports System.Math
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports IxveNia.SolneviaEditorInput
Imports IxveNia.SolneviaLibrary.SolneviaLibrary
Imports adds
Imports adds.Tools
Public Class FrmKsin
    ''' <summary>
    ''' Index of the last entry in dblSpan after the latest strList call, which equals the number of
    ''' parsed spans.
    ''' </summary>
    Private intT As Integer
    Private dblDimScale As Double
    ''' <summary>
    ''' Filled by strList: element 0 is always 0 and each later element is one span, so a running
    ''' sum gives line positions.
    ''' </summary>
    Private dblSpan() As Double
    ''' <summary>
    ''' Layer for the grid lines. Within the form an empty string stands for the current-layer
    ''' choice, while the registry stores "CLAYER" for it.
    ''' </summary>
    Private strTsin As String
    ''' <summary>
    ''' Layer handed to InsertBlk for label blocks. DrawingTsin copies strSunpo into it before any
    ''' block is placed.
    ''' </summary>
    Private strTKigo As String
    Private strSunpo As String
    ''' <summary>
    ''' Label for the next block to insert. InsKigo advances it through KigoIncrement after each
    ''' numbered insertion.
    ''' </summary>
    Private strKigo As String
    ''' <summary>
    ''' True when Get_LayerName found the saved dimension layer in the drawing. Set_TsinLayer
    ''' creates that layer only when this is False.
    ''' </summary>
    Private blnDim As Boolean
    Private AcadReg As AcadRegistry = AcadRegistry.GetInstance()

    Private Sub FrmKsin_Load(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) _
                        Handles MyBase.Load

        ' A TILEMODE other than 1 means paper space is active, so the dialog refuses to run there.
        If SysVar.SysVarInteger("TILEMODE") <> 1 Then
            SolneviaMessage.ErrMessage("ペーパー空間では使えません")
            Me.Close()
        End If

        ' Runs first because it sets strTsin and strSunpo and fills the layer combo that later
        ' settings rely on.
        Call Get_LayerName()

        '階高記号と開始番号のコンボボックス設定
        ComboBoxY.Items.Add("0")
        ComboBoxY.Items.Add("1")
        ComboBoxY.Items.Add("2")
        ComboBoxY.Items.Add("3")
        ComboBoxY.Items.Add("4")
        ComboBoxY.Items.Add("5")
        ComboBoxY.Items.Add("6")
        ComboBoxY.Items.Add("7")
        ComboBoxY.Items.Add("8")
        ComboBoxY.Items.Add("9")
        ' Index 1 selects "1" as the default starting level number.
        ComboBoxY.SelectedIndex = 1

        ' The suffix chosen here is appended to numbered level labels in InsKigo, for example "1"
        ' becomes "1FL".
        ComboBoxY2.Items.Add("FL")
        ComboBoxY2.Items.Add("SL")
        ComboBoxY2.SelectedIndex = 0

        '通芯記号と開始番号のコンボボックス設定
        ComboBoxX.Items.Add("X1")
        ComboBoxX.Items.Add("X0")
        ComboBoxX.Items.Add("Y1")
        ComboBoxX.Items.Add("Y0")
        ComboBoxX.Items.Add("A")
        ComboBoxX.Items.Add("1")
        ComboBoxX.Items.Add("0")
        ComboBoxX.SelectedIndex = 0

        '前回設定値でコンボボックスの初期設定
        Dim strTsinXkigo As String = AcadReg.GetEnvA("TsinXKigo")
        Dim strKsinYKigo As String
        Dim strKsinYSun As String
        Dim strTsinXSpan As String
        Dim strKsinYSpan As String
        Dim strTsinL1 As String
        Dim strTsinL2 As String
        Dim strTsinL3 As String
        Dim strTsinL4 As String
        Dim strTsinL5 As String
        Dim strTsinL6 As String
        Dim aSlice() As String
        Dim strSlice As String
        Dim aSliceK() As String
        Dim strSliceK As String

        If strTsinXkigo <> String.Empty Then
            ComboBoxX.Text = strTsinXkigo
        End If

        strKsinYKigo = AcadReg.GetEnvA("KsinYKigo")
        If strKsinYKigo <> String.Empty Then
            ComboBoxY.Text = strKsinYKigo
        End If

        strTsinXSpan = AcadReg.GetEnvA("TsinXSpan")
        If strTsinXSpan <> String.Empty Then
            TextBoxX.Text = strTsinXSpan
        End If

        strKsinYSpan = AcadReg.GetEnvA("KsinYSpan")
        If strKsinYSpan <> String.Empty Then
            TextBoxY.Text = strKsinYSpan
        End If

        strTsinL1 = AcadReg.GetEnvA("TsinL1")
        If strTsinL1 <> String.Empty Then
            TextBoxL1.Text = strTsinL1
        End If

        strTsinL2 = AcadReg.GetEnvA("TsinL2")
        If strTsinL2 <> String.Empty Then
            TextBoxL2.Text = strTsinL2
        End If

        strTsinL3 = AcadReg.GetEnvA("TsinL3")
        If strTsinL3 <> String.Empty Then
            TextBoxL3.Text = strTsinL3
        End If

        strTsinL4 = AcadReg.GetEnvA("TsinL4")
        If strTsinL4 <> String.Empty Then
            TextBoxL4.Text = strTsinL4
        End If

        strTsinL5 = AcadReg.GetEnvA("TsinL5")
        If strTsinL5 <> String.Empty Then
            TextBoxL5.Text = strTsinL5
        End If

        strTsinL6 = AcadReg.GetEnvA("TsinL6")
        If strTsinL6 <> String.Empty Then
            TextBoxL6.Text = strTsinL6
        End If

        strKsinYSun = AcadReg.GetEnvA("KsinSunpo")
        If strKsinYSun <> String.Empty Then
            ' The saved list starts with a comma, so ",L,B,T" splits into "", "L", "B" and "T".
            ' The empty first piece matches no case. Setting Checked fires CheckedSK, which keeps
            ' the preview pictures in step.
            aSlice = strKsinYSun.Split(",")
            For Each strSlice In aSlice
                Select Case strSlice
                    Case "L"
                        CheckBoxSL.Checked = True
                    Case "R"
                        CheckBoxSR.Checked = True
                    Case "B"
                        CheckBoxSB.Checked = True
                    Case "T"
                        CheckBoxKT.Checked = True
                    Case "P"
                        CheckBoxKP.Checked = True
                    Case "G"
                        CheckBoxKG.Checked = True
                End Select
            Next
        End If

        ' The same variable is reused here for the label-side list stored under a different key.
        strKsinYKigo = AcadReg.GetEnvA("KsinKigo")
        If strKsinYKigo <> String.Empty Then
            aSliceK = strKsinYKigo.Split(",")
            For Each strSliceK In aSliceK
                Select Case strSliceK
                    Case "L"
                        CheckBoxKL.Checked = True
                    Case "R"
                        CheckBoxKR.Checked = True
                    Case "B"
                        CheckBoxKB.Checked = True
                End Select
            Next
        End If

    End Sub

    ''' <summary>
    ''' Closes without drawing and without saving any input.
    ''' </summary>
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) _
                               Handles ButtonCancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Nothing is drawn unless Set_TsinLayer accepts the layer settings. The form is hidden so the
    ''' user can place the grid in the drawing, and the undo mark lets the whole grid be undone as
    ''' one step. SaveInputData runs after DrawingTsin returns, including when DrawingTsin stopped
    ''' early.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) _
                           Handles ButtonOK.Click
        '処理開始
        If Set_TsinLayer() Then

            Me.Hide()
            '一連の操作をUndoMARKに登録
            Call StartUndoMark()

            'ダイアログ上の選択が作図に反映
            If strTsin = "CLAYER" Then strTsin = ""
            If strSunpo = "CLAYER" Then strSunpo = ""
            Call DrawingTsin()

            '入力内容を保存
            Call SaveInputData()

        End If

    End Sub

    ''' <summary>
    ''' Builds every line in a local frame with the lower-left corner at the origin, then moves each
    ''' entity to the spot the user picks. Dimensions and blocks are then derived from the moved
    ''' lines. Any number box that fails to parse ends the undo mark and stops before anything is
    ''' drawn.
    ''' </summary>
    Private Sub DrawingTsin()

        Dim ptStartPointUcs As Point3d = New Point3d(0, 0, 0)
        Dim ptCenter As Point3d

        ' strList overwrites intT and dblSpan, so the X result is copied into dblL before the Y
        ' box is parsed. For example, "6000*2,4000" gives spans 6000, 6000 and 4000, so intT is 3
        ' and dblTotalL is 16000. When the box is empty, the values left by any earlier parse are
        ' used, and on a first run only one line at X=0 results.
        If TextBoxX.Text <> "" Then Call strList(TextBoxX.Text)

        Dim dblL() As Double
        ReDim dblL(intT)
        dblL(0) = 0
        Dim dblTotalL As Double = dblL(0)
        Dim intTt As Integer
        Dim i As Integer
        For i = 1 To intT
            dblL(i) = dblSpan(i)
            dblTotalL += dblL(i)
        Next
        ' Keeps the X line count, because parsing the Y box resets intT.
        intTt = intT

        ' When the Y box is empty, intT and dblSpan still hold the X result, and that result is
        ' used for the levels.
        If TextBoxY.Text <> "" Then Call strList(TextBoxY.Text)
        Dim dblH() As Double
        ReDim dblH(intT)
        dblH(0) = 0
        Dim dblTotalH As Double = dblH(0)
        Dim intCnt As Integer
        For i = 1 To intT
            dblH(i) = dblSpan(i)
            dblTotalH += dblH(i)
        Next
        intCnt = intT

        ' DIMSCALE converts the L1–L6 offsets, which are entered in plotted units, into drawing
        ' units.
        dblDimScale = SysVar.SysVarDouble("DimScale")
        Dim dblLL1 As Double
        Dim dblLL2 As Double
        Dim dblLL3 As Double
        Dim dblLL4 As Double
        Dim dblLL5 As Double
        Dim dblLL6 As Double
        ' Any non-numeric offset box cancels the whole command. Only the undo mark has been opened
        ' at this point.
        Try
            dblLL1 = CDbl(TextBoxL1.Text) * dblDimScale
            dblLL2 = CDbl(TextBoxL2.Text) * dblDimScale
            dblLL3 = CDbl(TextBoxL3.Text) * dblDimScale
            dblLL4 = CDbl(TextBoxL4.Text) * dblDimScale
            dblLL5 = CDbl(TextBoxL5.Text) * dblDimScale
            dblLL6 = CDbl(TextBoxL6.Text) * dblDimScale
        Catch ex As System.Exception
            SolneviaMessage.InformationMessage("記号と寸法の詳細には半角数値を入力してください")
            EndUndoMark()
            Exit Sub
        End Try

        ' The text height doubles as the block insertion scale. For example, with DIMSCALE 100 and
        ' L3 = 5, it is 100*5/10 = 50.
        Dim dblTextH As Double = dblDimScale * CDbl(TextBoxL3.Text) / 10

        '新規の座標設定(修正R4.3(検図R4.4))
        Dim ptPnt(intTt, 2) As Double
        Dim ptPt(intTt, 2) As Double
        Dim dblX As Double = 0
        For intA As Integer = 0 To intTt

            dblX += dblL(intA)

            Dim dblY As Double = dblTotalH

            ptPnt(intA, 0) = dblX
            ptPnt(intA, 1) = 0
            ptPnt(intA, 2) = ptStartPointUcs.Z
            ptPt(intA, 0) = dblX
            ptPt(intA, 1) = dblY
            ptPt(intA, 2) = ptStartPointUcs.Z
        Next

        '新規の座標設定(修正R4.3(検図R4.4))
        Dim ptLine(intCnt, 2) As Double
        Dim ptLineto(intCnt, 2) As Double
        Dim dblY2 As Double = 0
        For intB As Integer = 0 To intCnt

            dblY2 += dblH(intB)

            Dim dblX2 As Double = dblTotalL

            ptLine(intB, 0) = 0
            ptLine(intB, 1) = dblY2
            ptLine(intB, 2) = ptStartPointUcs.Z
            ptLineto(intB, 0) = dblX2
            ptLineto(intB, 1) = dblY2
            ptLineto(intB, 2) = ptStartPointUcs.Z
        Next

        ptCenter = New Point3d
        Dim ptCenterto As Point3d = New Point3d

        ' The jig previews a rectangle of the grid's total size and returns its centre; False
        ' means the user cancelled. Subtracting half the size gives the lower-left corner, so a
        ' centre of (10000,5000) with a 16000×9000 grid puts the corner at (2000,500).
        If GetPointRectJig(dblTotalL, dblTotalH, ptCenter) = False Then
            EndUndoMark()
            Exit Sub
        Else
            ptCenterto = New Point3d(ptCenter.X - dblTotalL / 2, ptCenter.Y - dblTotalH / 2, ptCenter.Z)
        End If

        'トリム用生成図形(通芯)
        Dim oid(intTt) As ObjectId
        Dim p, pto As Point3d

        For intC As Integer = 0 To intTt

            p = New Point3d(ptPnt(intC, 0), ptPnt(intC, 1), ptPnt(intC, 2))
            pto = New Point3d(ptPt(intC, 0), ptPt(intC, 1), ptPt(intC, 2))
            p = Tools.UcsToWcs(p)
            pto = Tools.UcsToWcs(pto)

            oid(intC) = SolneviaAddLine(p, pto, strTsin)
            Call EntMove(oid(intC), ptStartPointUcs, ptCenterto)
        Next

        'トリム用生成図形(階高)
        Dim oid2(intCnt) As ObjectId
        Dim p2, pto2 As Point3d

        For intD As Integer = 0 To intCnt

            p2 = New Point3d(ptLine(intD, 0), ptLine(intD, 1), ptLine(intD, 2))
            pto2 = New Point3d(ptLineto(intD, 0), ptLineto(intD, 1), ptLineto(intD, 2))
            p2 = Tools.UcsToWcs(p2)
            pto2 = Tools.UcsToWcs(pto2)

            ' The level lines also go on the grid layer.
            oid2(intD) = SolneviaAddLine(p2, pto2, strTsin)
            Call EntMove(oid2(intD), ptStartPointUcs, ptCenterto)
        Next

        Dim dblAngle As Double
        Dim dblToX As Double
        Dim dblToY As Double

        '下端スパン寸法
        If ptPnt(0, 1) < ptPnt(intTt, 1) Then
            dblToY = ptPnt(intTt, 1)
        Else
            dblToY = ptPnt(0, 1)
        End If
        ' Offsets are measured along the vertical line from its start point, so negative values
        ' lie below the grid. With L1=20, L3=5, L4=3 and DIMSCALE 100, the overall dimension sits
        ' at -1700 and each span dimension at -1200. That puts the span row L3 nearer to the grid
        ' than the overall row.
        If CheckBoxSB.Checked = True Then
            '全寸
            AddDim(oid(0), oid(intTt), -(dblLL1 - dblLL4), "DW")

            For j As Integer = 0 To intTt - 1
                '通芯間寸
                AddDim(oid(j), oid(j + 1), -(dblLL1 - (dblLL3 + dblLL4)), "DW")
            Next
        End If

        '右側スパン寸法
        dblAngle = PI / 2

        If ptLineto(0, 0) < ptLineto(intCnt, 0) Then
            dblToX = ptLineto(intCnt, 0)
        Else
            dblToX = ptLineto(0, 0)
        End If
        ' Lmin and Lmax bound the run of ordinary floor levels. The GL span, the top span and the
        ' parapet span are dimensioned separately and cut from that run. For example, with 6 level
        ' lines (intCnt 5) and GL, top and parapet all checked, Lmin is 1 and Lmax is 3. The
        ' dimensions are then 0–1, 4–5, 1–4, 3–4, 1–3, 1–2 and 2–3.
        If CheckBoxSR.Checked = True Then

            Dim Lmin As Integer = 0
            Dim Lmax As Integer = intCnt

            '★設定に応じて条件分岐
            If CheckBoxKG.Checked = True Then
                Lmin = 1
                'GL～FL
                AddDim(oid2(0), oid2(Lmin), dblLL5, "RG")
            End If
            If CheckBoxKT.Checked = True Then
                Lmax = Lmax - 1
                '最高高さ
                AddDim(oid2(intCnt - 1), oid2(intCnt), dblLL5 + dblLL3, "RG")
                '最高高さ～FL
                AddDim(oid2(Lmin), oid2(intCnt - 1), dblLL5 + dblLL3, "RG")
            End If
            If CheckBoxKP.Checked = True Then
                Lmax = Lmax - 1
                'パラペット
                AddDim(oid2(Lmax), oid2(Lmax + 1), dblLL5, "RG")
            End If
            'FL通寸
            AddDim(oid2(Lmin), oid2(Lmax), dblLL5, "RG")
            ' Per-floor dimensions sit at L5−L3, the overall and GL/parapet dimensions at L5, and
            ' the top-related ones at L5+L3. This gives three stacked rows right of the line ends.
            For j As Integer = Lmin To Lmax - 1
                'SL～FL
                AddDim(oid2(j), oid2(j + 1), dblLL5 - dblLL3, "RG")
            Next
        End If

        '左側スパン寸法
        If ptLine(0, 0) < ptLine(intCnt, 0) Then
            dblToX = ptLine(intCnt, 0)
        Else
            dblToX = ptLine(0, 0)
        End If
        ' Same layout as the right side, but measured from the line start points with negated
        ' offsets, so the rows fall left of the grid.
        If CheckBoxSL.Checked = True Then

            Dim Lmin As Integer = 0
            Dim Lmax As Integer = intCnt

            If CheckBoxKG.Checked = True Then
                Lmin = 1
                'GL～FL
                AddDim(oid2(0), oid2(Lmin), -(dblLL5), "LF")
            End If
            If CheckBoxKT.Checked = True Then
                Lmax = Lmax - 1
                '最高高さ
                AddDim(oid2(intCnt - 1), oid2(intCnt), -(dblLL5 + dblLL3), "LF")
                '最高高さ～FL
                AddDim(oid2(Lmin), oid2(intCnt - 1), -(dblLL5 + dblLL3), "LF")
            End If
            If CheckBoxKP.Checked = True Then
                Lmax = Lmax - 1
                'パラペット
                AddDim(oid2(Lmax), oid2(Lmax + 1), -(dblLL5), "LF")
            End If
            'FL通寸
            AddDim(oid2(Lmin), oid2(Lmax), -(dblLL5), "LF")
            For j As Integer = Lmin To Lmax - 1
                'SL～FL
                AddDim(oid2(j), oid2(j + 1), -(dblLL5 - dblLL3), "LF")
            Next
        End If

        ' Label blocks go on the same layer as the dimensions.
        strTKigo = strSunpo

        '寸法整合
        Dim dblCita As Double
        ' With annotative dimensions, offsets are multiplied by the inverse of the current
        ' annotation scale. For example, CANNOSCALEVALUE 0.01 gives a factor of 100.
        dblCita = 1
        If SysVar.SysVarInteger("DIMANNO") = 1 Then
            dblCita = 1 / SysVar.SysVarDouble("CANNOSCALEVALUE")
        End If

        '下端ブロック

        If CheckBoxKB.Checked = True Then
            strKigo = ComboBoxX.Text

            '記号基線作成
            Dim ptLine1Pnt As Point3d
            ' A temporary horizontal base line L1 long is placed below the grid. InsKigo uses it
            ' only to find an intersection with each extended vertical line, and it is deleted
            ' afterwards.
            ptLine1Pnt = New Point3d(ptStartPointUcs.X, (dblToY - dblLL1) * dblCita, ptStartPointUcs.Z)
            Dim ptLine1Pnt2 As Point3d
            ptLine1Pnt2 = New Point3d(ptStartPointUcs.X + dblLL1, (dblToY - dblLL1) * dblCita, ptStartPointUcs.Z)

            ptLine1Pnt = Tools.UcsToWcs(ptLine1Pnt)
            ptLine1Pnt2 = Tools.UcsToWcs(ptLine1Pnt2)

            Dim Line1oid As ObjectId
            Line1oid = SolneviaAddLine(ptLine1Pnt, ptLine1Pnt2, "")
            Call EntMove(Line1oid, ptStartPointUcs, ptCenterto)

            For j As Integer = 0 To intTt
                ' The negative offset moves each label a further half of L2 down the vertical line
                ' from the base line intersection.
                Call InsKigo(oid(j), Line1oid, -(dblLL2 / 2), dblTextH, strKigo, "DW")
            Next
            Call EntDel(Line1oid)
        End If

        '右端ブロック

        If CheckBoxKR.Checked = True Then
            strKigo = ComboBoxY.Text

            '記号基線作成
            Dim pt2Pnt As Point3d
            ' The temporary base line is vertical and sits (L5+L6) to the right of the grid. Its
            ' length does not matter because InsKigo intersects with both lines extended.
            pt2Pnt = New Point3d(ptStartPointUcs.X + dblTotalL + (dblLL5 + dblLL6) * dblCita, ptStartPointUcs.Y, ptStartPointUcs.Z)
            Dim pt2Pnto As Point3d
            pt2Pnto = New Point3d(ptStartPointUcs.X + dblTotalL + (dblLL5 + dblLL6) * dblCita, ptStartPointUcs.Y + (dblLL5 + dblLL6), ptStartPointUcs.Z)

            pt2Pnt = Tools.UcsToWcs(pt2Pnt)
            pt2Pnto = Tools.UcsToWcs(pt2Pnto)

            Dim Line2oid As ObjectId
            Line2oid = SolneviaAddLine(pt2Pnt, pt2Pnto, "")
            Call EntMove(Line2oid, ptStartPointUcs, ptCenterto)

            ' Negative offset along the level line, which points right, so each label is pulled
            ' back toward the grid from the base line.
            Dim dblAngle2 As Double = -(6.5 * dblDimScale)
            Dim strAtt As String
            For g As Integer = 0 To intCnt
                strAtt = String.Empty
                ' CheckFL returns a fixed name for GL, top, parapet or roof levels, and an empty
                ' string for ordinary floors, which then get numbered labels.
                strAtt = CheckFL(g, intCnt)

                Call InsKigo(oid2(g), Line2oid, dblAngle2, dblTextH, strKigo, "RG", strAtt)
            Next
            Call EntDel(Line2oid)
        End If

        '左端ブロック

        If CheckBoxKL.Checked = True Then
            strKigo = ComboBoxY.Text

            '記号基線作成
            Dim pt3Pnt As Point3d
            Dim pt3Pnto As Point3d
            ' Uses dblToX, which is 0, so the base line sits (L5+L6) left of the grid.
            pt3Pnto = New Point3d(dblToX - (dblLL5 + dblLL6) * dblCita, ptStartPointUcs.Y, ptStartPointUcs.Z)
            pt3Pnt = New Point3d(dblToX - (dblLL5 + dblLL6) * dblCita, ptStartPointUcs.Y + (dblLL5 + dblLL6), ptStartPointUcs.Z)

            pt3Pnto = Tools.UcsToWcs(pt3Pnto)
            pt3Pnt = Tools.UcsToWcs(pt3Pnt)

            Dim Line3oid As ObjectId
            Line3oid = SolneviaAddLine(pt3Pnto, pt3Pnt, "")
            Call EntMove(Line3oid, ptStartPointUcs, ptCenterto)

            Dim dblAngle3 As Double = 1.5 * dblDimScale
            Dim strAtt As String
            For g As Integer = 0 To intCnt
                strAtt = String.Empty
                strAtt = CheckFL(g, intCnt)

                Call InsKigo(oid2(g), Line3oid, dblAngle3, dblTextH, strKigo, "LF", strAtt)
            Next
            Call EntDel(Line3oid)
        End If

        'ラインの長さを整合
        Dim pt4, pt5, pt6, pt7, pt8, pt9 As Point3d
        ' Lengthens the level lines so they reach the outer dimension and label area. The start is
        ' pulled left when anything is drawn on the left, and the end is pushed right when
        ' anything is drawn on the right. The shift is applied in UCS X and then converted back to
        ' WCS.
        For i = 0 To oid2.Length - 1
            Dim obj As Line = CType(GetEntity(oid2(i)), Line)

            If CheckBoxKL.Checked Or CheckBoxSL.Checked Then
                pt4 = obj.StartPoint
                pt5 = Tools.WcsToUcs(pt4)
                '75指示pt6変更
                pt6 = New Point3d(pt5.X - (dblLL5 + dblLL6) * dblCita, pt5.Y, pt5.Z)
                pt6 = Tools.UcsToWcs(pt6)
                ChangeLineSE(oid2(i), pt4, pt6)
            End If

            If CheckBoxKR.Checked Or CheckBoxSR.Checked Then
                pt7 = obj.EndPoint
                pt8 = Tools.WcsToUcs(pt7)
                '75指示pt9変更
                pt9 = New Point3d(pt8.X + (dblLL5 + dblLL6) * dblCita, pt8.Y, pt8.Z)
                pt9 = Tools.UcsToWcs(pt9)
                ChangeLineSE(oid2(i), pt7, pt9)
            End If
        Next

        ZoomAll()

        ' Stores "CLAYER" instead of an empty string, so Get_LayerName can tick the current-layer
        ' option next time.
        If strTsin = "" Then
            strTsin = "CLAYER"
        End If
        AcadReg.SetEnvA("KIJUN", strTsin)

        '一連の操作をUndoMARKに登録
        EndUndoMark()

        Me.Close()

    End Sub

    ''' <summary>
    ''' Turns a span list such as "3000*3,4500" into dblSpan = {0, 3000, 3000, 3000, 4500} and sets
    ''' intT to 4. Each "value*count" piece repeats the value count times, and a count below 1 adds
    ''' nothing. The leading 0.0 is converted to text by the For Each and back to 0 by CDbl.
    ''' </summary>
    Sub strList(ByVal strTemp As String)

        Dim d As Integer

        '入力データの分割
        Dim aData As New ArrayList
        aData.Add(0.0)
        Dim aSlice() As String
        Dim strSlice As String
        aSlice = strTemp.Split(",")
        For Each strSlice In aSlice
            Dim aSlice2() As String
            aSlice2 = strSlice.Split("*")
            If aSlice2.Length = 1 Then
                aData.Add(aSlice2(0))
            ElseIf CInt(aSlice2(1)) >= 1 Then
                For b As Integer = 0 To CInt(aSlice2(1)) - 1
                    aData.Add(aSlice2(0))
                Next
            End If
        Next

        '配列化
        ReDim dblSpan(aData.Count - 1)
        d = 0
        For Each MyDataSTR As String In aData
            dblSpan(d) = CDbl(MyDataSTR)
            d += 1
        Next

        intT = d - 1

    End Sub

    ''' <summary>
    ''' Places one rotated dimension between the matching ends of two grid lines: end points for
    ''' "RG", start points for "DW" and "LF". Any other code leaves both points at the origin. The
    ''' dimension line sits dblLL1 along the first line's direction, scaled by the inverse
    ''' annotation scale when DIMANNO is 1. The rotation is the line angle minus 90°, so vertical
    ''' lines (angle π/2) get a horizontal dimension and level lines (angle 0) a vertical one. It
    ''' goes on the strSunpo layer.
    ''' </summary>
    Private Sub AddDim(ByVal Line1oid As ObjectId, _
                       ByVal Line2oid As ObjectId, _
                       ByVal dblLL1 As Double, _
                       ByVal strIp As String)

        Dim Line1 As Line = CType(GetEntity(Line1oid), Line)
        Dim Line2 As Line = CType(GetEntity(Line2oid), Line)

        Dim ptApp1 As Point3d
        Dim ptApp2 As Point3d
        Dim ptCen As Point3d
        Dim ptCen2 As Point2d
        Dim Scl As Double
        Dim Annoat As Autodesk.AutoCAD.DatabaseServices.AnnotativeStates

        ptApp1 = New Point3d
        ptApp2 = New Point3d
        ptCen = New Point3d

        If strIp = "RG" Then
            ptApp1 = Line1.EndPoint
            ptApp2 = Line2.EndPoint
        End If
        If strIp = "DW" Or strIp = "LF" Then
            ptApp1 = Line1.StartPoint
            ptApp2 = Line2.StartPoint
        End If

        Scl = 1
        Annoat = AnnotativeStates.NotApplicable
        If SysVar.SysVarInteger("DIMANNO") = 1 Then
            Annoat = AnnotativeStates.True
            Scl = 1 / SysVar.SysVarDouble("CANNOSCALEVALUE")
        End If

        ptCen2 = PolarPoint(New Point2d(ptApp1.X, ptApp1.Y), Line1.Angle, dblLL1 * Scl)
        ptCen = New Point3d(ptCen2.X, ptCen2.Y, 0)

        SolneviaAddRotateDimension(ptApp1, ptApp2, ptCen, -1, "", "", Line1.Angle - PI / 2, strSunpo, Nothing, , , , Annoat)

    End Sub

    ''' <summary>
    ''' Chooses the fixed name for level line i out of intCnt, or returns an empty string for an
    ''' ordinary floor. For example, with intCnt 5 and GL, top and parapet all checked, 0 is GL, 5
    ''' is the top height, 4 is the parapet top and 3 is RFL. With neither top nor parapet checked,
    ''' the topmost line is RFL.
    ''' </summary>
    Private Function CheckFL(ByVal i As Integer, ByVal intCnt As Integer) As String

        CheckFL = String.Empty
        If i = 0 And CheckBoxKG.Checked Then
            Return "GL"
        End If
        If CheckBoxKT.Checked Then
            If i = intCnt Then
                CheckFL = "最高高さ"
            End If

            If CheckBoxKP.Checked Then
                If i = intCnt - 1 Then
                    CheckFL = "パラペット天端"
                End If

                If i = intCnt - 2 Then
                    CheckFL = "RFL"
                End If
            Else
                If i = intCnt - 1 Then
                    CheckFL = "RFL"
                End If
            End If
        Else
            If CheckBoxKP.Checked Then
                If i = intCnt Then
                    CheckFL = "パラペット天端"
                End If

                If i = intCnt - 1 Then
                    CheckFL = "RFL"
                End If
            Else
                If i = intCnt Then
                    CheckFL = "RFL"
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Inserts one label block where a grid line meets the temporary base line, both extended,
    ''' shifted dblLL1 along the grid line. Bottom labels use the TORISIN block, and level labels
    ''' use the Level block. Both get an "_A" suffix and are made annotative when DIMANNO is 1.
    ''' Numbered labels advance strKigo, so with GL checked and a start of "1" the labels run GL,
    ''' 1FL, 2FL.
    ''' </summary>
    Private Sub InsKigo(ByVal LineOid As ObjectId, _
                             ByVal LineToid As ObjectId, _
                             ByVal dblLL1 As Double, _
                             ByVal dblscl As Double, _
                             ByVal strBN As String, _
                             ByVal strIp As String, _
                             Optional ByVal strAtt As String = "")

        Dim strBNK As String
        strBNK = "TORISIN"
        Dim dblAngle As Double, dblInsScale As Double
        Dim oid As ObjectId
        Dim blnSY As Boolean

        Dim objArray As Autodesk.AutoCAD.Geometry.Point3dCollection
        objArray = New Point3dCollection()

        Dim blnAttM As Boolean
        blnAttM = True


        If strIp = "RG" Or strIp = "LF" Then
            strBNK = "Level"
            If strAtt = String.Empty Then
                strAtt = strKigo & ComboBoxY2.Text
            Else
                ' A fixed name from CheckFL does not consume a number, so numbering continues from
                ' the same value on the next floor.
                blnAttM = False
            End If
        End If
        If strAtt = "" Then strAtt = strKigo

        Dim objLine As Line
        objLine = CType(GetEntity(LineOid), Line)

        dblAngle = objLine.Angle

        Dim ptLine As Point3d
        If strIp = "RG" Then
            ptLine = objLine.EndPoint
        ElseIf strIp = "DW" Or strIp = "LF" Then
            ptLine = objLine.StartPoint
        End If

        dblInsScale = 1
        blnSY = False
        If SysVar.SysVarInteger("DIMANNO") = 1 Then
            blnSY = True
            strBNK = strBNK & "_A"
            dblInsScale = 1 / SysVar.SysVarDouble("CANNOSCALEVALUE")
        End If

        Dim objLineTo As Line
        objLineTo = CType(GetEntity(LineToid), Line)

        objLine.IntersectWith(objLineTo, Intersect.ExtendBoth, objArray, 0, 0)

        Dim ptInsert As Point3d
        ptInsert = objArray(0)

        Dim ptInsert2D As Point2d
        Dim ptInsertXY As Point3d

        ptInsert2D = New Point2d(ptInsert.X, ptInsert.Y)
        ' The shift uses the inverse annotation scale here, before dblInsScale is reused as the
        ' block scale taken from the text height.
        ptInsert2D = PolarPoint(ptInsert2D, dblAngle, dblLL1 * dblInsScale)
        ptInsertXY = New Point3d(ptInsert2D.X, ptInsert2D.Y, 0)

        Dim strNewPath As String

        ' A vertical grid line has angle π/2, so subtracting π/2 leaves bottom labels unrotated.
        If strIp = "DW" Then
            dblAngle = dblAngle - PI / 2
        End If

        strNewPath = FindFile(strBNK & ".dwg")
        dblInsScale = dblscl

        oid = InsertBlk(strNewPath, ptInsertXY, False, strTKigo, dblInsScale, dblAngle)

        '記号整合 character
        ChangeAttVal(oid, strAtt)

        If blnAttM = True Then
            strKigo = KigoIncrement(strKigo)
        End If

        '寸法整合
        If blnSY = True Then SetBlockAnno(oid, True)

    End Sub

    ''' <summary>
    ''' Produces the next label from the current one in three ways. When the last character does not
    ''' convert with CInt, only that character advanced by one code is returned, so "A" becomes "B".
    ''' When the first character is a letter, the numeric tail is incremented: "X1" becomes "X2",
    ''' and a tail that starts with 0 keeps two digits, so "X09" becomes "X10". Otherwise the whole
    ''' label is a number and gets +1. intPls is always 1 at that test, so "9" becomes "10".
    ''' </summary>
    Private Function KigoIncrement(ByVal strKigo As String) As String
        Dim strKigoA As String

        Dim strKigoR As String
        Dim strKigoL As String
        Dim blnNum As Boolean
        Dim intPls As Integer

        '一番右側が数値かチェック
        strKigoR = strKigo.Substring(strKigo.Length - 1, 1)
        strKigoL = strKigo.Substring(0, 1)

        intPls = 1
        blnNum = True
        Try
            ' blnNum stays True only when CInt throws. A digit, including "0", makes the condition
            ' False, so blnNum becomes False.
            If Not (CInt(strKigoR) = 0 And strKigoR <> "0") Then blnNum = False
        Catch ex As Exception
        End Try

        If blnNum = True Then
            'アルファベットの場合
            strKigoA = Chr(Asc(strKigoR) + 1)
        Else
            '一番左側が数値かチェック
            Dim blnAlpha As Boolean = True
            Try
                If Not (CInt(strKigoL) = 0 And strKigoL <> "0") Then blnAlpha = False
            Catch ex As Exception
            End Try
            If blnAlpha Then
                If Mid(strKigo, 2, 1) = "0" Then
                    strKigoA = strKigo.Substring(0, 1) & Format(CDbl(Mid(strKigo, 2)) + intPls, "00")
                Else
                    strKigoA = strKigo.Substring(0, 1) & Format(CDbl(Mid(strKigo, 2)) + intPls, "")
                End If
            Else
                '数値の場合
                If CDbl(strKigo) Mod 10 = 0 And CDbl(strKigo) <> 0 And intPls <> 1 Then
                    intPls = 10
                Else
                    intPls = 1
                End If
                strKigoA = Format(CDbl(strKigo) + intPls, "")
            End If
        End If


        Return strKigoA

    End Function

    ''' <summary>
    ''' Checks the grid layer input when a new layer is requested and returns False with focus on
    ''' the bad box. Lyr_Error = False here signals a failed check. A name that already exists is
    ''' only reported and does not stop the command. On success it sets strTsin to the new layer
    ''' name, to an empty string for the current layer, or to the combo choice. It also sets
    ''' strSunpo and creates the dimension layer with colour 7 when Get_LayerName did not find it.
    ''' </summary>
    Private Function Set_TsinLayer() As Boolean
        'ダイアログ上の選択が作図に反映
        Set_TsinLayer = False
        Dim Lyr_Error As Boolean = True

        '通芯画層操作
        If CheckBoxTsin.Checked = True Then
            '★画層名入力チェック　重複した場合条件分岐
            If TextBoxTsin.Text = "" Then
                SolneviaMessage.InformationMessage("新規作成する寸法用画層の画層名を入力してください。")
                TextBoxTsin.Focus()
                Lyr_Error = False

            ElseIf TextBoxTsinC.Text = "" Then
                SolneviaMessage.InformationMessage("新規作成する寸法用画層の色番号を指定してください。")
                TextBoxTsinC.Focus()
                Lyr_Error = False

            ElseIf Check_LayerName(TextBoxTsin.Text) = True Then
                SolneviaMessage.InformationMessage("画層名 " & TextBoxTsin.Text & " が重複しています。" & vbCrLf & TextBoxTsin.Text & " 画層の設定は変更されません。")

            ElseIf TextBoxTsinC.Text <> "---" AndAlso CInt(TextBoxTsinC.Text) = 0 Then
                SolneviaMessage.InformationMessage("1～255までの色番号を指定してください。")
                TextBoxTsinC.Text = ""
                TextBoxTsinC.Focus()
                Lyr_Error = False
            End If

        End If

        If Lyr_Error = False Then
            Exit Function

        Else
            '通芯画層操作
            If CheckBoxTsin.Checked = True Then
                strTsin = TextBoxTsin.Text
                ' "---" in the colour box marks a true colour taken from its BackColor.
                If TextBoxTsinC.Text = "---" Then CreateLayer(strTsin, Autodesk.AutoCAD.Colors.Color.FromRgb(TextBoxTsinC.BackColor.R, TextBoxTsinC.BackColor.G, TextBoxTsinC.BackColor.B), "Continuous") Else GetLayer(strTsin, CShort(TextBoxTsinC.Text))

            ElseIf CheckBoxTsin2.Checked = True Then
                strTsin = ""

            Else
                strTsin = ComboBoxLyrTsin.Text
            End If

            '寸法画層操作
            strSunpo = TextBoxDIM.Text
            ' The fixed caption shown by Get_LayerName for the current-layer choice maps to an
            ' empty string.
            If strSunpo = "現在画層を使用" Then
                strSunpo = ""
            Else
                If blnDim = False Then
                    Call Tools.GetLayer(strSunpo, 7)
                End If
            End If

            Set_TsinLayer = True

        End If

    End Function

    ''' <summary>
    ''' Returns True when any drawing layer has the same name regardless of case. It returns False
    ''' when the layer list cannot be read.
    ''' </summary>
    Private Function Check_LayerName(ByVal LyrName As String) As Boolean

        Dim strLayer As String
        Check_LayerName = False
        Dim listLayer As System.Collections.ArrayList = Nothing

        If Tools.getLayerNames(listLayer) Then
            For Each strLayer In listLayer
                If UCase(strLayer) = UCase(LyrName) Then

                    Return True
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' Opens the colour picker for the new grid layer and writes the result into TextBoxTsinC.
    ''' </summary>
    Private Sub ButtonTsin_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) _
                             Handles ButtonTsin.Click
        '★新規通芯用寸法色設定
        Call Select_LyrColor(TextBoxTsinC)

    End Sub

    ''' <summary>
    ''' Creating a new layer replaces the existing-layer combo and enables the colour button.
    ''' </summary>
    Private Sub CheckBoxTsin_CheckedChanged(ByVal sender As System.Object, _
                                            ByVal e As System.EventArgs) _
                                        Handles CheckBoxTsin.CheckedChanged
        '新規通芯用画層を作成する場合
        If CheckBoxTsin.Checked = True Then
            ComboBoxLyrTsin.Visible = False
            ButtonTsin.Enabled = True
        Else
            ComboBoxLyrTsin.Visible = True
            ButtonTsin.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Choosing the current layer disables both the combo and the new-layer option.
    ''' </summary>
    Private Sub CheckBoxTsin2_CheckedChanged(ByVal sender As System.Object, _
                                             ByVal e As System.EventArgs) _
                                         Handles CheckBoxTsin2.CheckedChanged
        '現在画層を使用する場合
        ComboBoxLyrTsin.Enabled = Not (CheckBoxTsin2.Checked)
        CheckBoxTsin.Enabled = Not (CheckBoxTsin2.Checked)

    End Sub

    Private Sub CheckBoxSR_CheckedChanged(ByVal sender As System.Object, _
                                          ByVal e As System.EventArgs) _
                                      Handles CheckBoxSR.CheckedChanged
        CheckedSK(CheckBoxSR)

    End Sub

    Private Sub CheckBoxSL_CheckedChanged(ByVal sender As System.Object, _
                                          ByVal e As System.EventArgs) _
                                      Handles CheckBoxSL.CheckedChanged
        CheckedSK(CheckBoxSL)

    End Sub

    Private Sub CheckBoxSB_CheckedChanged(ByVal sender As System.Object, _
                                          ByVal e As System.EventArgs) _
                                      Handles CheckBoxSB.CheckedChanged
        CheckedSK(CheckBoxSB)

    End Sub

    Private Sub CheckBoxKR_CheckedChanged(ByVal sender As System.Object, _
                                          ByVal e As System.EventArgs) _
                                      Handles CheckBoxKR.CheckedChanged
        CheckedSK(CheckBoxKR)

    End Sub

    Private Sub CheckBoxKL_CheckedChanged(ByVal sender As System.Object, _
                                          ByVal e As System.EventArgs) _
                                      Handles CheckBoxKL.CheckedChanged
        CheckedSK(CheckBoxKL)

    End Sub

    Private Sub CheckBoxKB_CheckedChanged(ByVal sender As System.Object, _
                                          ByVal e As System.EventArgs) _
                                      Handles CheckBoxKB.CheckedChanged
        CheckedSK(CheckBoxKB)

    End Sub

    Private Sub CheckBoxKT_CheckedChanged(ByVal sender As System.Object, _
                                                 ByVal e As System.EventArgs) _
                                             Handles CheckBoxKT.CheckedChanged
        CheckedSK(CheckBoxKT)

    End Sub

    Private Sub CheckBoxKP_CheckedChanged(ByVal sender As System.Object, _
                                                  ByVal e As System.EventArgs) _
                                             Handles CheckBoxKP.CheckedChanged
        CheckedSK(CheckBoxKP)

    End Sub

    Private Sub CheckBoxKG_CheckedChanged(ByVal sender As System.Object, _
                                                  ByVal e As System.EventArgs) _
                                             Handles CheckBoxKG.CheckedChanged
        CheckedSK(CheckBoxKG)

    End Sub

    ''' <summary>
    ''' Shows the preview picture that matches the changed box. The GL, top and parapet options only
    ''' affect side dimensions and level labels, so they are enabled only while one of SR, SL, KR or
    ''' KL is checked. These handlers also fire when Load restores saved ticks.
    ''' </summary>
    Private Sub CheckedSK(ByVal CheckBox As System.Windows.Forms.CheckBox)

        Dim PictureBox As PictureBox = Nothing

        Select Case CheckBox.Name
            Case "CheckBoxSR"
                PictureBox = PictureBoxSR
            Case "CheckBoxSL"
                PictureBox = PictureBoxSL
            Case "CheckBoxSB"
                PictureBox = PictureBoxSB
            Case "CheckBoxKR"
                PictureBox = PictureBoxKR
            Case "CheckBoxKL"
                PictureBox = PictureBoxKL
            Case "CheckBoxKB"
                PictureBox = PictureBoxKB
            Case "CheckBoxKT"
                PictureBox = PictureBoxKT
            Case "CheckBoxKP"
                PictureBox = PictureBoxKP
            Case "CheckBoxKG"
                PictureBox = PictureBoxKG
        End Select

        If CheckBox.Checked = True Then
            PictureBox.Visible = True
        Else
            PictureBox.Visible = False
        End If

        'KT,KP,KG設定判定
        If CheckBoxSR.Checked Or CheckBoxSL.Checked Or (CheckBoxKR.Checked Or CheckBoxKL.Checked) Then
            CheckBoxKT.Enabled = True
            CheckBoxKP.Enabled = True
            CheckBoxKG.Enabled = True
        Else
            CheckBoxKT.Enabled = False
            CheckBoxKP.Enabled = False
            CheckBoxKG.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Loads drawing layers into the combo and reads the saved grid and dimension layer names. Each
    ''' name is tried with GetEnvA first and then GetEnv. A grid layer that no longer exists is
    ''' offered as a new layer name, with its saved colour restored. "CLAYER" for either layer
    ''' selects the current-layer option. The search stops early once both names are found.
    ''' </summary>
    Private Sub Get_LayerName()

        Dim blnTSG As Boolean
        blnTSG = False
        Dim strTSG_cR As String = "255"
        Dim strTSG_cG As String = "255"
        Dim strTSG_cB As String = "255"

        '選択される寸法記入画層リスト
        Dim listLayer As System.Collections.ArrayList = Nothing

        '通芯画層及び寸法画層をコンボボックスに設定
        ComboBoxLyrTsin.Items.Clear()

        Try
            Call Tools.getLayerNames(listLayer)

            strSunpo = AcadReg.GetEnvA("SUNPO")
            If strSunpo = String.Empty Then
                strSunpo = AcadReg.GetEnv("SUNPO")
            End If

            strTsin = AcadReg.GetEnvA("KIJUN")
            If strTsin = String.Empty Then
                strTsin = AcadReg.GetEnv("KIJUN")
            End If

            For Each strLayer As String In listLayer
                ComboBoxLyrTsin.Items.Add(strLayer)
                If strLayer = strTsin Then
                    blnTSG = True
                ElseIf strLayer = strSunpo Then
                    blnDim = True
                End If
                If blnTSG = True And blnDim = True Then Exit For
            Next

            If blnTSG = True Then
                ComboBoxLyrTsin.Text = strTsin
            Else
                If strTsin <> "" Then
                    TextBoxTsin.Text = strTsin
                    Try
                        strTSG_cR = AcadReg.GetEnvA("KIJUN_ColorR")
                        strTSG_cG = AcadReg.GetEnvA("KIJUN_ColorG")
                        strTSG_cB = AcadReg.GetEnvA("KIJUN_ColorB")
                        If strTSG_cR = String.Empty Then
                            strTSG_cR = AcadReg.GetEnv("KIJUN_ColorR")
                        End If
                        If strTSG_cG = String.Empty Then
                            strTSG_cG = AcadReg.GetEnv("KIJUN_ColorG")
                        End If
                        If strTSG_cB = String.Empty Then
                            strTSG_cB = AcadReg.GetEnv("KIJUN_ColorB")
                        End If
                    Catch ex As Exception
                    End Try
                    ' Only a red value saved means an ACI index, shown as its approximate RGB. All
                    ' three values saved means a true colour, shown as "---" with the colour
                    ' itself as the box background.
                    If strTSG_cR <> "" And (strTSG_cG = "" And strTSG_cB = "") Then
                        Dim sColor As System.Drawing.Color
                        sColor = Tools.Aci2Rgb(CShort(strTSG_cR))
                        TextBoxTsinC.BackColor = sColor
                        TextBoxTsinC.Text = strTSG_cR
                    ElseIf strTSG_cR <> "" And (strTSG_cG <> "" And strTSG_cB <> "") Then
                        Dim sColor As System.Drawing.Color
                        sColor = System.Drawing.Color.FromArgb(CInt(strTSG_cR), CInt(strTSG_cG), CInt(strTSG_cB))
                        TextBoxTsinC.BackColor = sColor
                        TextBoxTsinC.Text = "---"
                    End If
                End If
            End If

            If strTsin = "CLAYER" Then
                CheckBoxTsin2.Checked = True
            End If
            If strSunpo = "CLAYER" Then
                TextBoxDIM.Text = "現在画層を使用"
            Else
                TextBoxDIM.Text = strSunpo
                ' A missing dimension layer is created later by Set_TsinLayer. A blank setting
                ' falls back to layer "0".
                If blnDim = False Then
                    If TextBoxDIM.Text <> "" Then
                        SolneviaMessage.ErrMessage("指定された寸法用の画層 " & strSunpo & " がありません。" & vbCrLf & "寸法用の画層 " & strSunpo & " (色=White)を作成します。")
                    ElseIf strSunpo = "" Then
                        SolneviaMessage.ErrMessage("寸法用の画層が設定されていません。" & vbCrLf & "寸法は 0 画層で作成されます" & vbCrLf & vbCrLf & "寸法用画層の設定は、｢モデル－図面設定｣でおこなってください。")
                        TextBoxDIM.Text = "0"
                    End If
                End If
            End If
        Catch exp As Exception
            SolneviaMessage.ErrMessage(exp, "画層名の取得 に失敗しました")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Seeds the colour dialog from the box's current state: a white background means ACI 7, "---"
    ''' means the background RGB, and a number from 1 to 255 means that ACI. It writes back either
    ''' the index or "---" plus the colour. A cancelled dialog, ByLayer or ByBlock leaves the box
    ''' unchanged.
    ''' </summary>
    Private Sub Select_LyrColor(ByVal TextBoxC As System.Windows.Forms.TextBox)

        Dim acadColor As New Autodesk.AutoCAD.Colors.Color
        Dim EndAnswer As Boolean

        '初期色
        Dim LyrColor As Autodesk.AutoCAD.Colors.Color
        LyrColor = New Autodesk.AutoCAD.Colors.Color

        Dim sDialogColor As System.Drawing.Color

        'TextBoxC.BackColorからcolorを取得
        sDialogColor = TextBoxC.BackColor
        If TextBoxC.BackColor = System.Drawing.Color.White Then
            LyrColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, 7)
        Else
            If TextBoxC.Text = "---" Then
                LyrColor = Autodesk.AutoCAD.Colors.Color.FromRgb(sDialogColor.R, sDialogColor.G, sDialogColor.B)

            ElseIf TextBoxC.Text <> "" AndAlso (0 < CInt(TextBoxC.Text) And CInt(TextBoxC.Text) < 256) Then
                LyrColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, CShort(TextBoxC.Text))
            End If
        End If

        'ChooseColorに送る引数(アクティブカラー情報),受け取る変数(acadColor)
        EndAnswer = ChooseColor(LyrColor, acadColor)

        If EndAnswer = False Or acadColor.IsByLayer Or acadColor.IsByBlock Then
            SolneviaMessage.CriticalMessage("作成する画層の色を設定してください。" & vbCrLf & "ByLayer/ByBlock は設定できません。")
            Exit Sub
        End If

        '戻り値として返ってきたcolorValueをもとに変換処理
        Dim RetColor As System.Drawing.Color = acadColor.ColorValue
        If acadColor.IsByAci Then
            TextBoxC.Text = acadColor.ColorIndex
            ' ACI 7 is shown as white rather than its converted RGB, which also lets the next call
            ' recognise the box as index 7.
            If acadColor.ColorIndex = 7 Then
                '表示ボックスに近似色を表示
                RetColor = System.Drawing.Color.White
            Else
                RetColor = Tools.Aci2Rgb(acadColor.ColorIndex)
            End If
        Else
            TextBoxC.Text = "---"
        End If


        '表示ボックスに近似色を表示
        TextBoxC.BackColor = RetColor

    End Sub

    ''' <summary>
    ''' Hides this form while the modal colour dialog is open, and Finally shows it again even when
    ''' the dialog throws. It returns True only on OK, with the chosen colour in acadColor.
    ''' </summary>
    Private Function ChooseColor(ByVal NowColor As Autodesk.AutoCAD.Colors.Color, ByRef acadColor As Autodesk.AutoCAD.Colors.Color) As Boolean

        ChooseColor = False
        Me.Hide()
        Try
            Dim colorDialog As New Autodesk.AutoCAD.Windows.ColorDialog
            colorDialog.Color = NowColor

            If colorDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                '標準カラーパレット選択
                acadColor = colorDialog.Color
                ChooseColor = True
            End If
        Catch exp As Exception
            SolneviaMessage.ErrMessage(exp, "色番号の取得 に失敗しました")
            Exit Function
        Finally
            Me.Show()
        End Try

    End Function

    ''' <summary>
    ''' Writes every input under the keys FrmKsin_Load reads. The check boxes are saved as comma-led
    ''' letter lists, for example ",L,B,T".
    ''' </summary>
    Private Sub SaveInputData()
        AcadReg.SetEnvA("TsinXKigo", ComboBoxX.Text)
        AcadReg.SetEnvA("KsinYKigo", ComboBoxY.Text)

        AcadReg.SetEnvA("TsinXSpan", TextBoxX.Text)
        AcadReg.SetEnvA("KsinYSpan", TextBoxY.Text)

        AcadReg.SetEnvA("TsinL1", TextBoxL1.Text)
        AcadReg.SetEnvA("TsinL2", TextBoxL2.Text)
        AcadReg.SetEnvA("TsinL3", TextBoxL3.Text)
        AcadReg.SetEnvA("TsinL4", TextBoxL4.Text)
        AcadReg.SetEnvA("TsinL5", TextBoxL5.Text)
        AcadReg.SetEnvA("TsinL6", TextBoxL6.Text)

        Dim strKsinYSun As String
        strKsinYSun = String.Empty
        If CheckBoxSL.Checked Then
            strKsinYSun = strKsinYSun & ",L"
        End If
        If CheckBoxSR.Checked Then
            strKsinYSun = strKsinYSun & ",R"
        End If
        If CheckBoxSB.Checked Then
            strKsinYSun = strKsinYSun & ",B"
        End If
        If CheckBoxKT.Checked Then
            strKsinYSun = strKsinYSun & ",T"
        End If
        If CheckBoxKP.Checked Then
            strKsinYSun = strKsinYSun & ",P"
        End If
        If CheckBoxKG.Checked Then
            strKsinYSun = strKsinYSun & ",G"
        End If
        AcadReg.SetEnvA("KsinSunpo", strKsinYSun)

        Dim strKsinYKigo As String
        strKsinYKigo = String.Empty
        If CheckBoxKL.Checked Then
            strKsinYKigo = strKsinYKigo & ",L"
        End If
        If CheckBoxKR.Checked Then
            strKsinYKigo = strKsinYKigo & ",R"
        End If
        If CheckBoxKB.Checked Then
            strKsinYKigo = strKsinYKigo & ",B"
        End If
        AcadReg.SetEnvA("KsinKigo", strKsinYKigo)

    End Sub

End Class
