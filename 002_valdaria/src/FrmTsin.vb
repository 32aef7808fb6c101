' Draws a rectangular grid of reference lines in model space, with optional dimension chains and
' label symbols on any of the four sides. On load it restores the previous inputs and layer
' choices from AcadRegistry. On OK, Set_TsinLayer resolves or creates the grid and dimension
' layers. DrawingTsin then parses the spacing text through strList, builds the lines around the
' UCS origin, lets the user place the grid with a rectangle jig, moves the lines there, and adds
' dimensions through AddDim and symbols through InsKigo. Shared fields (strTsin, strSunpo, intT,
' dblSpan, strKigo) carry state between these methods, and SaveInputData writes the inputs back
' afterwards; Option Compare Text makes every string comparison and Select Case here
' case-insensitive.
Option Compare Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry : Imports adds : Imports adds.Tools
Imports IxveNia.SolneviaEditorInput
Imports IxveNia.SolneviaLibrary.SolneviaLibrary
Imports Oid = Autodesk.AutoCAD.DatabaseServices.ObjectId
Public Class FrmTsin
    ''' <summary>
    ''' Last index of dblSpan, set by strList. Each parse overwrites it, so it describes only the
    ''' most recently parsed spacing text.
    ''' </summary>
    Dim intT As Integer
    ''' <summary>
    ''' DIMSCALE read at draw time; every L1 to L4 offset is multiplied by it.
    ''' </summary>
    Dim dblDimScale As Double
    ''' <summary>
    ''' Spans from the last strList call, with 0 at index 0 so that a running sum gives each line's
    ''' position.
    ''' </summary>
    Dim dblSpan() As Double
    ''' <summary>
    ''' Grid layer name, where an empty name stands for the current layer and the registry stores
    ''' that choice as CLAYER. strTKigo is copied from strSunpo before symbols are inserted, so
    ''' symbol blocks go on the dimension layer.
    ''' </summary>
    Dim strTsin, strTKigo As String
    ''' <summary>
    ''' strSunpo is the dimension layer. strKigo is the next symbol label, which InsKigo advances
    ''' after each insert.
    ''' </summary>
    Dim strSunpo, strKigo As String
    ''' <summary>
    ''' True when Get_LayerName found the saved dimension layer in the drawing; when False,
    ''' Set_TsinLayer creates that layer with colour 7.
    ''' </summary>
    Dim blnDim As Boolean
    Dim AcadReg As AcadRegistry = AcadRegistry.GetInstance
#Region "基本ボタン関連イベント　Form_Load, Cancel, OK, ChCol_Click "
    ''' <summary>
    ''' Runs only when TILEMODE is 1 (model space). It loads the layer settings first so that
    ''' strTsin and strSunpo are known, fills the label combos, and restores every saved input. A
    ''' saved value replaces a default only when its registry key is non-empty.
    ''' </summary>
    Private Sub FrmTsin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If SysVar.SysVarInteger("TILEMODE") <> 1 Then
            SolneviaMessage.ErrMessage("ペーパー空間では使えません")
            Me.Close() : Exit Sub
        End If

        Call Get_LayerName()

        'コンボボックスの設定
        ComboBoxY.Items.Add("Y1") : ComboBoxY.Items.Add("Y0")
        ComboBoxY.Items.Add("A") : ComboBoxY.Items.Add("1")
        ' Index 0 gives the first label, Y1 or X1, until a saved label overwrites Text below.
        ComboBoxY.Items.Add("0") : ComboBoxY.SelectedIndex = 0
        ComboBoxX.Items.Add("X1") : ComboBoxX.Items.Add("X0") : ComboBoxX.Items.Add("A")
        ComboBoxX.Items.Add("1") : ComboBoxX.Items.Add("0") : ComboBoxX.SelectedIndex = 0

        Dim strXk, strYk As String
        Dim strL1, strL2, strL3, strL4 As String
        Dim strSpanX, strSpanY As String

        '前回の入力値を読込
        strXk = AcadReg.GetEnvA("TsinXKigo")
        If strXk <> String.Empty Then ComboBoxX.Text = strXk
        strYk = AcadReg.GetEnvA("TsinYKigo")
        If strYk <> String.Empty Then ComboBoxY.Text = strYk

        strSpanX = AcadReg.GetEnvA("TsinXSpan") : If strSpanX <> String.Empty Then TextBoxX.Text = strSpanX
        strSpanY = AcadReg.GetEnvA("TsinYSpan") : If strSpanY <> String.Empty Then TextBoxY.Text = strSpanY
        strL1 = AcadReg.GetEnvA("TsinL1") : If strL1 <> String.Empty Then TextBoxL1.Text = strL1
        strL2 = AcadReg.GetEnvA("TsinL2") : If strL2 <> String.Empty Then TextBoxL2.Text = strL2
        strL3 = AcadReg.GetEnvA("TsinL3") : If strL3 <> String.Empty Then TextBoxL3.Text = strL3
        strL4 = AcadReg.GetEnvA("TsinL4") : If strL4 <> String.Empty Then TextBoxL4.Text = strL4
        '
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'チェックボックス 'TsinSunpo'値（寸法位置）読込
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim strSH As String = AcadReg.GetEnvA("TsinSunpo")
        ' The saved value looks like ",L,T" (see SaveInputData). The leading comma yields an empty
        ' first piece that matches no Case, and unknown letters are ignored, so a box is ticked
        ' only when its letter is present.
        If strSH <> String.Empty Then
            Dim strShSplit(), strSpH As String
            strShSplit = strSH.Split(",") : For Each strSpH In strShSplit
                Select Case strSpH
                    Case "L" : CheckBoxSL.Checked = True
                    Case "R" : CheckBoxSR.Checked = True
                    Case "T" : CheckBoxST.Checked = True
                    Case "B" : CheckBoxSB.Checked = True
                End Select
            Next
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'チェックボックス　'TsinKigo'値（記号位置）読込
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim strKi As String = AcadReg.GetEnvA("TsinKigo")
        ' Same format as TsinSunpo, applied to the symbol check boxes.
        If strKi <> String.Empty Then
            Dim strKiSplit(), strKiH As String
            strKiSplit = strKi.Split(",") : For Each strKiH In strKiSplit
                Select Case strKiH
                    Case "L" : CheckBoxKL.Checked = True
                    Case "R" : CheckBoxKR.Checked = True
                    Case "T" : CheckBoxKT.Checked = True
                    Case "B" : CheckBoxKB.Checked = True
                End Select
            Next
        End If

    End Sub

    ''' <summary>
    ''' Closes without drawing or saving anything.
    ''' </summary>
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    '©[OK]ボタン押下。
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' A validation failure leaves the form open for correction; on success the layers are
        ' resolved into strTsin and strSunpo.
        If Set_TsinLayer() = False Then Exit Sub

        ' The form is hidden before DrawingTsin asks the user to pick the placement point in the
        ' drawing.
        Me.Hide()
        StartUndoMark()
        ' CLAYER loaded from the registry becomes an empty name, which the drawing calls below
        ' treat as the current layer.
        If strTsin = "CLAYER" Then strTsin = ""
        If strSunpo = "CLAYER" Then strSunpo = ""

        Call DrawingTsin()
        ' Runs even when the pick was cancelled or the offsets were rejected, so the typed values
        ' are kept for next time.
        Call SaveInputData()
    End Sub

    '''''''''''''''''''''''''''''
    '通芯作成、チェックボックスにより作成を決定
    Private Sub DrawingTsin()
        ' Builds the grid with its lower-left corner at the UCS origin, asks for a placement
        ' point, then moves each new entity from the UCS origin to the computed corner. Example: X
        ' text "3000,2*4500" gives spans 0, 3000, 4500, 4500, vertical lines at x = 0, 3000, 7500
        ' and 12000, and dblSumX = 12000. Horizontal lines come from the Y text the same way and
        ' run from x = 0 to dblSumX.
        Dim OriginP As Point3d
        Dim objOid, objOid1, objOid4, objOidA As Oid

        '原点
        Dim OP0 As New Point3d(0.0, 0.0, 0.0)

        Dim dblDimL1, dblDimL2, dblDimL3, dblDimL4, dblDimKH, dblAng90 As Double
        Dim inti, intj, intn As Integer

        '通芯間隔の作成
        If TextBoxX.Text <> "" Then strList(TextBoxX.Text)

        ' dblSpan and intT are shared fields, so the X values must be copied here before the Y
        ' text is parsed into the same fields.
        Dim dblX(intT) As Double : dblX(0) = 0 : Dim dblSumX As Double = dblX(0)
        ' After the loop inti is intT + 1, so intj becomes intT, the index of the last vertical
        ' line.
        For inti = 1 To intT : dblX(inti) = dblSpan(inti)
            dblSumX += dblX(inti)
        Next : intj = inti - 1

        ' Reparses into dblSpan and intT, replacing the X spans. intn ends as the index of the
        ' last horizontal line.
        If TextBoxY.Text <> "" Then strList(TextBoxY.Text)
        Dim dblY(intT) As Double : dblY(0) = 0 : Dim dblSumY As Double = dblY(0)
        For inti = 1 To intT : dblY(inti) = dblSpan(inti)
            dblSumY += dblY(inti)
        Next : intn = inti - 1

        '記号の大きさ
        dblDimScale = SysVar.SysVarDouble("DimScale")
        '寸法、記号の位置
        Try
            ' Each offset is typed in paper units and scaled by DIMSCALE; for example, L1 = 20
            ' with DIMSCALE 100 gives 2000 drawing units.
            dblDimL1 = CDbl(TextBoxL1.Text) * dblDimScale
            dblDimL2 = CDbl(TextBoxL2.Text) * dblDimScale
            dblDimL3 = CDbl(TextBoxL3.Text) * dblDimScale
            dblDimL4 = CDbl(TextBoxL4.Text) * dblDimScale
        Catch ex As Exception
            SolneviaMessage.InformationMessage("記号と寸法の詳細には半角数値を入力してください")
            ' A non-numeric entry aborts before anything is drawn, closing the undo mark opened in
            ' ButtonOK_Click.
            EndUndoMark()
            Exit Sub
        End Try
        ' Block scale for the symbols: one eighth of the scaled L2. L2 has already converted
        ' successfully above, so this CDbl cannot fail; L2 = 10 with DIMSCALE 100 gives 125.
        dblDimKH = dblDimScale * CDbl(TextBoxL2.Text) / 8

        'X,Yの座標配列
        Dim dblXX(intj, 2) As Double : Dim RateX(intj, 2) As Double
        Dim dblTemp2, dblXT As Double : dblTemp2 = 0.0

        '座標格納・・dblXX（始点）、RateX（終点）intjの回数分ある
        For i As Integer = 0 To intj : dblTemp2 = dblTemp2 + dblX(i)
            ' Every vertical line runs from y = 0 to the total Y length, at x equal to the running
            ' sum of spans.
            dblXT = dblSumY
            dblXX(i, 0) = dblTemp2
            dblXX(i, 1) = 0
            dblXX(i, 2) = OP0.Z
            RateX(i, 0) = dblTemp2
            RateX(i, 1) = dblXT
            RateX(i, 2) = OP0.Z
        Next
        'Y,Xの座標配列
        Dim dblyY(intn, 2) As Double : Dim Yrate(intn, 2) As Double
        Dim dblTemp3, dblYT As Double : dblTemp3 = 0.0
        '座標格納・・dblyY（始点）、Yrate（終点）intnの回数分ある
        For i As Integer = 0 To intn : dblTemp3 = dblTemp3 + dblY(i)
            ' Every horizontal line runs from x = 0 to the total X length, at y equal to the
            ' running sum of spans.
            dblYT = dblSumX
            dblyY(i, 0) = 0
            dblyY(i, 1) = dblTemp3
            dblyY(i, 2) = OP0.Z
            Yrate(i, 0) = dblYT
            Yrate(i, 1) = dblTemp3
            Yrate(i, 2) = OP0.Z
        Next

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '通芯の作成
        '    進行方向の座標を決定
        '    通芯方向の座標を決定
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim dlgPnt As Point3d : dlgPnt = Nothing
        Dim pntBP As Point3d : pntBP = Nothing
        ' The jig shows a rectangle the size of the grid. A False return skips all drawing but
        ' still ends the undo mark.
        If GetPointRectJig(dblSumX, dblSumY, dlgPnt) Then
            '作図基点座標取得（UCS)
            dlgPnt = WcsToUcs(dlgPnt)
            ' The picked point becomes the grid centre: a 12000 by 9000 grid picked at (50000,
            ' 20000) in UCS has its lower-left corner at (44000, 15500).
            pntBP = New Point3d(dlgPnt.X - dblSumX / 2, dlgPnt.Y - dblSumY / 2, dlgPnt.Z)
            ' Entities are built relative to the UCS origin, so moving them from OriginP to
            ' pntBasic in WCS carries the origin onto the computed corner.
            Dim pntBasic As Point3d = UcsToWcs(pntBP) : OriginP = UcsToWcs(OP0)

            '''''''''''''''''''''''''''''''''''''''''''''''''''
            '座標 dblXX()とRateX()、dblyY()とYrate()から通芯の線分を作成
            '''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim objIdL(intj) As Oid
            For i As Integer = 0 To intj
                Dim pntS1 As New Point3d(dblXX(i, 0), dblXX(i, 1), dblXX(i, 2))
                Dim pntE1 As New Point3d(RateX(i, 0), RateX(i, 1), RateX(i, 2))
                pntS1 = UcsToWcs(pntS1) : pntE1 = UcsToWcs(pntE1)

                ' objIdL keeps the vertical lines in left-to-right order; AddDim and InsKigo later
                ' read their end points and angles.
                objIdL(i) = SolneviaAddLine(pntS1, pntE1, strTsin)
                EntMove(objIdL(i), OriginP, pntBasic)
            Next

            Dim objIdT(intn) As Oid
            For j As Integer = 0 To intn
                Dim pntS2 As New Point3d(dblyY(j, 0), dblyY(j, 1), dblyY(j, 2))
                Dim pntE2 As New Point3d(Yrate(j, 0), Yrate(j, 1), Yrate(j, 2))
                pntS2 = UcsToWcs(pntS2) : pntE2 = UcsToWcs(pntE2)

                ' objIdT keeps the horizontal lines in bottom-to-top order.
                objIdT(j) = SolneviaAddLine(pntS2, pntE2, strTsin)
                EntMove(objIdT(j), OriginP, pntBasic)
            Next

            '記号の挿入
            Dim dblLL1, dblLL2 As Double
            If RateX(0, 1) < RateX(intj, 1) Then
                dblLL1 = RateX(intj, 1)
            Else : dblLL1 = RateX(0, 1)
            End If

            '上側寸法
            If CheckBoxST.Checked Then
                ' The overall dimension spans the first to last line and sits L1 − L4 beyond the
                ' line ends; the span chain sits L3 closer to the grid. With L1 = 2000, L3 = 700
                ' and L4 = 500, these are 1500 and 800 past the ends.
                AddDim(objIdL(0), objIdL(intj), dblDimL1 - dblDimL4, "UP")
                '通芯間隔
                For inti = 0 To intj - 1
                    AddDim(objIdL(inti), objIdL(inti + 1), dblDimL1 - (dblDimL3 + dblDimL4), "UP")
                Next
            End If

            ' Start Y of the outer vertical lines, which is 0 here. The bottom symbol helper line
            ' is placed from this value.
            If dblXX(0, 1) < dblXX(intj, 1) Then
                dblLL1 = dblXX(intj, 1)
            Else
                dblLL1 = dblXX(0, 1)
            End If
            '下側寸法
            If CheckBoxSB.Checked Then
                ' Negative offsets make AddDim step back along each line from its start point,
                ' which puts the dimension below the grid.
                AddDim(objIdL(0), objIdL(intj), -(dblDimL1 - dblDimL4), "DW")
                For inti = 0 To intj - 1
                    AddDim(objIdL(inti), objIdL(inti + 1), -(dblDimL1 - (dblDimL3 + dblDimL4)), "DW")
                Next
            End If

            '''''''''''''''''
            '右側寸法
            '''''''''''''''''
            dblAng90 = Math.PI / 2
            If Yrate(0, 0) < Yrate(intn, 0) Then
                dblLL2 = Yrate(intn, 0)
            Else : dblLL2 = Yrate(0, 0)
            End If
            ' The right side uses the end points of the horizontal lines, at x = dblSumX.
            If CheckBoxSR.Checked Then
                AddDim(objIdT(0), objIdT(intn), dblDimL1 - dblDimL4, "RG")
                For inti = 0 To intn - 1
                    AddDim(objIdT(inti), objIdT(inti + 1), dblDimL1 - (dblDimL3 + dblDimL4), "RG")
                Next
            End If

            '左側寸法
            If dblyY(0, 0) < dblyY(intn, 0) Then
                dblLL2 = dblyY(intn, 0)
            Else
                dblLL2 = dblyY(0, 0)
            End If
            If CheckBoxSL.Checked Then
                AddDim(objIdT(0), objIdT(intn), -(dblDimL1 - dblDimL4), "LF")
                For inti = 0 To intn - 1
                    AddDim(objIdT(inti), objIdT(inti + 1), -(dblDimL1 - (dblDimL3 + dblDimL4)), "LF")
                Next
            End If

            '''''''''''''''''''''''''''''''''
            '記号の挿入設定
            '''''''''''''''''''''''''''''''''
            Dim dblSconle As Double = 1.0
            ' Symbols go on the dimension layer.
            strTKigo = strSunpo
            ' With annotative dimensions, the symbol distance L1 is divided by the current
            ' annotation scale. A throwaway symbol labelled XXX is inserted and deleted at once.
            If SysVar.SysVarInteger("DIMANNO") = 1 Then
                dblSconle = 1 / SysVar.SysVarDouble("CANNOSCALEVALUE")
                objOidA = InsKigo(objIdL(0), objIdT(0), -dblDimL2 / 2, dblDimKH, "XXX", "DW")
                EntDel(objOidA)
            End If

            '1:上段記号
            If CheckBoxKT.Checked Then
                ' Reset from the combo so that each side starts at the chosen label; InsKigo
                ' advances strKigo after every symbol, giving X1, X2, X3 along the row.
                strKigo = ComboBoxX.Text
                ' Temporary horizontal helper line placed L1 × dblSconle above the top of the
                ' grid. It serves only as a target for IntersectWith in InsKigo and is deleted
                ' after the loop.
                Dim pntS1 As New Point3d(OP0.X, OP0.X + dblSumY + dblDimL1 * dblSconle, OP0.Z)
                Dim pntE1 As New Point3d(OP0.X + dblDimL1, OP0.X + dblSumY + dblDimL1 * dblSconle, OP0.Z)
                pntS1 = UcsToWcs(pntS1) : pntE1 = UcsToWcs(pntE1)
                objOid1 = SolneviaAddLine(pntS1, pntE1)
                EntMove(objOid1, OriginP, pntBasic)

                For intC As Integer = 0 To intj
                    InsKigo(objIdL(intC), objOid1, dblDimL2 / 2, dblDimKH, strKigo, "UP")
                Next
                EntDel(objOid1)
            End If

            '2:下段記号
            If CheckBoxKB.Checked Then
                strKigo = ComboBoxX.Text
                ' Helper line placed L1 × dblSconle below y = dblLL1, the bottom edge of the grid.
                Dim pntS2 As New Point3d(OP0.X, (dblLL1 - dblDimL1) * dblSconle, OP0.Z)
                Dim pntE2 As New Point3d(OP0.X + dblDimL1, (dblLL1 - dblDimL1) * dblSconle, OP0.Z)
                pntS2 = UcsToWcs(pntS2) : pntE2 = UcsToWcs(pntE2)
                objOid = SolneviaAddLine(pntS2, pntE2)
                EntMove(objOid, OriginP, pntBasic)

                For intC As Integer = 0 To intj  '通芯間隔
                    InsKigo(objIdL(intC), objOid, -dblDimL2 / 2, dblDimKH, strKigo, "DW")
                Next
                EntDel(objOid)
            End If

            '3:右端記号
            If CheckBoxKR.Checked Then
                strKigo = ComboBoxY.Text
                ' Vertical helper line placed L1 × dblSconle to the right of the grid. Its short
                ' length does not matter, because InsKigo extends both lines when intersecting.
                Dim pntS4 As New Point3d(OP0.X + dblSumX + dblDimL1 * dblSconle, OP0.Y, OP0.Z)
                Dim pntE4 As New Point3d(OP0.X + dblSumX + dblDimL1 * dblSconle, OP0.Y + dblDimL1, OP0.Z)
                pntS4 = UcsToWcs(pntS4) : pntE4 = UcsToWcs(pntE4)
                objOid4 = SolneviaAddLine(pntS4, pntE4)
                EntMove(objOid4, OriginP, pntBasic)
                For intC As Integer = 0 To intn
                    InsKigo(objIdT(intC), objOid4, dblDimL2 / 2, dblDimKH, strKigo, "RG")
                Next
                EntDel(objOid4)
            End If

            '4:左端記号
            If CheckBoxKL.Checked Then
                strKigo = ComboBoxY.Text
                ' Vertical helper line placed L1 × dblSconle to the left of x = dblLL2, the grid's
                ' left edge.
                Dim pntS3 As New Point3d((dblLL2 - dblDimL1) * dblSconle, OP0.Y, OP0.Z)
                Dim pntE3 As New Point3d((dblLL2 - dblDimL1) * dblSconle, OP0.Y + dblDimL1, OP0.Z)
                pntS3 = UcsToWcs(pntS3)
                pntE3 = UcsToWcs(pntE3)
                objOid1 = SolneviaAddLine(pntS3, pntE3)
                EntMove(objOid1, OriginP, pntBasic)
                For intC As Integer = 0 To intn
                    InsKigo(objIdT(intC), objOid1, -dblDimL2 / 2, dblDimKH, strKigo, "LF")
                Next
                EntDel(objOid1)
            End If
            ZoomAll()

            ' Stored back as CLAYER so that Get_LayerName ticks the current-layer box next time.
            If strTsin = "" Then strTsin = "CLAYER"
            AcadReg.SetEnvA("KIJUN", strTsin)
            EndUndoMark()
            Me.Close()
        Else
            ' Cancelled pick: the undo mark is closed with nothing drawn.
            EndUndoMark()
        End If
    End Sub
#End Region

#Region "抽出リストstr(srting)Listをconvert2double(doubleList)変換"
    ''' <summary>
    ''' Parses a comma list in which each item is a span or span*count. For example, "3000,2*4500"
    ''' gives dblSpan = {0, 3000, 4500, 4500} and intT = 3. A count below 1 drops the item. Entries
    ''' stay strings until the final CDbl, so a non-numeric span raises there.
    ''' </summary>
    Public Sub strList(ByVal strTemp As String)
        Dim strArr(), strSp() As String
        Dim tmpStr As String
        Dim strLst As New ArrayList()
        ' Index 0 is always 0, so the first grid line sits at the origin.
        strLst.Add(0.0)
        Dim ix As Integer

        strArr = strTemp.Split(",")
        For Each tmp As String In strArr
            strSp = tmp.Split("*")
            If strSp.Length = 1 Then
                strLst.Add(strSp(0))
            ElseIf 1 <= CInt(strSp(1)) Then
                For i As Integer = 0 To CInt(strSp(1)) - 1
                    strLst.Add(strSp(0))
                Next
            End If
        Next
        ReDim dblSpan(strLst.Count - 1)

        ix = 0
        For Each tmpStr In strLst
            dblSpan(ix) = CDbl(tmpStr)
            ix += 1
        Next
        ' intT is the last index, which equals the number of spans parsed.
        intT = ix - 1
    End Sub
#End Region

#Region "寸法を作成＝AddDim(Line1,Line2,dblLL1,strIp)"
    ''' <summary>
    ''' Adds a rotated dimension between the matching ends of two parallel grid lines: end points
    ''' for strIp UP or RG, start points for DW or LF. The dimension line is offset dblLL1 along the
    ''' first line's direction from that end, so positive values fall past the end and negative
    ''' values past the start.
    ''' </summary>
    Private Sub AddDim(ByVal Line1oid As Oid, _
                       ByVal Line2oid As Oid, _
                       ByVal dblLL1 As Double, _
                       ByVal strIp As String)

        Dim objDimPoint2, objDimPoint4 As Point3d
        Dim objLine, objLine2 As Line
        Dim objLineTo As Oid
        objLine = GetEntity(Line1oid)
        objLine2 = GetEntity(Line2oid)
        objDimPoint2 = Nothing
        objDimPoint4 = Nothing

        ' In a single-line If, both colon-separated assignments belong to the condition. Any other
        ' strIp leaves the points at Nothing.
        If strIp = "UP" Or strIp = "RG" Then objDimPoint2 = objLine.EndPoint : objDimPoint4 = objLine2.EndPoint
        If strIp = "DW" Or strIp = "LF" Then objDimPoint2 = objLine.StartPoint : objDimPoint4 = objLine2.StartPoint

        Dim dblAConst As Double : dblAConst = 1
        Dim annoState As AnnotativeStates = AnnotativeStates.False
        ' For annotative dimensions the offset is multiplied by 1 / CANNOSCALEVALUE; with a value
        ' of 0.5, an offset of 1500 becomes 3000.
        If SysVar.SysVarInteger("DIMANNO") = 1 Then
            annoState = AnnotativeStates.NotApplicable
            dblAConst = 1 / SysVar.SysVarDouble("CANNOSCALEVALUE")
        End If

        '*** 寸法線の位置 *** '
        Dim pnt22 As New Point2d(objDimPoint2.X, objDimPoint2.Y)
        Dim pointS As Point2d = PolarPoint(pnt22, objLine.Angle, dblLL1 * dblAConst)
        Dim objDimPoint22 As New Point3d(pointS.X, pointS.Y, 0) '寸法離れdblLL1

        ' The rotation is perpendicular to the lines, so the dimension measures the spacing
        ' between them; for vertical lines (angle π/2) it is 0, a horizontal dimension.
        Dim dblR As Double = objLine.Angle - Math.PI / 2
        Dim dMeas As Double = -1

        ' The dimension is placed on the dimension layer strSunpo.
        objLineTo = SolneviaAddRotateDimension(objDimPoint2, objDimPoint4, _
                                           objDimPoint22, _
                                           dMeas, "", "", dblR, _
                                           strSunpo, , "", , , annoState, _
                                           False, False)
    End Sub
#End Region

#Region "記号の配置＝InsKigo(LineOid,LineToid,dblLL1)"
    ''' <summary>
    ''' Inserts one symbol block where grid line LineOid, extended, meets helper line LineToid, then
    ''' shifts it dblLL1 along the grid line. It labels the block with strBN and advances the field
    ''' strKigo, so a loop that passes strKigo labels consecutive lines. Any failure, including
    ''' lines that do not meet, is swallowed and Nothing is returned.
    ''' </summary>
    Private Function InsKigo(ByVal LineOid As Oid, _
                             ByVal LineToid As Oid, _
                             ByVal dblLL1 As Double, _
                             ByVal dblscl As Double, _
                             ByVal strBN As String, _
                             ByVal strIp As String) As Oid


        Dim objLine, objLine2 As Line
        Dim pntLine As Point3dCollection
        Dim pntFrom, pntP As Point3d
        Dim pnt22 As Point2d
        Dim blnA As Boolean
        Dim strBL As String
        Dim blkOid As ObjectId
        Dim Scale, dblAng As Double
        InsKigo = Nothing

        Try
            pntLine = New Point3dCollection : objLine = GetEntity(LineOid)
            dblAng = objLine.Angle
            If strIp = "UP" Or strIp = "RG" Then
                pntFrom = objLine.EndPoint
            ElseIf strIp = "DW" Or strIp = "LF" Then
                pntFrom = objLine.StartPoint
            End If
            ' The plain block is the default; the annotative variant and its scale are chosen when
            ' DIMANNO is 1.
            Scale = 1 : strBL = "TORISIN.dwg" : blnA = False

            If SysVar.SysVarInteger("DIMANNO") = 1 Then
                blnA = True : strBL = "TORISIN_A.dwg"
                Scale = 1 / SysVar.SysVarDouble("CANNOSCALEVALUE")
            End If

            objLine2 = GetEntity(LineToid)
            ' ExtendBoth is needed because the helper line is only L1 long and usually does not
            ' reach the grid line itself.
            objLine.IntersectWith(objLine2, Intersect.ExtendBoth, pntLine, 0, 0)
            pntP = pntLine(0)
            pnt22 = New Point2d(pntP.X, pntP.Y)
            ' The callers pass half of L2, signed by side, so the symbol centre moves outward
            ' beyond the helper line.
            pnt22 = PolarPoint(pnt22, dblAng, dblLL1 * Scale)
            pntP = New Point3d(pnt22.X, pnt22.Y, 0)

            ' In an unrotated UCS, vertical grid lines have angle π/2, so subtracting π/2 keeps
            ' top and bottom symbols upright; horizontal lines already have angle 0.
            If strIp = "UP" Or strIp = "DW" Then dblAng = dblAng - Math.PI / 2
            Dim path As String = FindFile(strBL)

            Dim dblYN As Double = dblscl
            blkOid = InsertBlk(path, pntP, False, strTKigo, dblYN, dblAng)

            If strBN <> String.Empty Then
                ChangeAttVal(blkOid, strBN)
                ' Advancing the label here, rather than in the caller, is what gives successive
                ' calls successive labels.
                strKigo = KigoIncrement(strBN) : End If
            If blnA = True Then SetBlockAnno(blkOid, True)
            InsKigo = blkOid

        Catch exx As Exception
        End Try
    End Function
#End Region

#Region "記号の自動インクリメント（実装）"
    ''' <summary>
    ''' Returns the label that follows strKigo. If the last character is not a digit, the result is
    ''' the next character code after it: "A" gives "B". Otherwise, a first character that is a
    ''' letter or 0 is kept, and the remainder is incremented, padded to two digits when it starts
    ''' with 0: "X1" gives "X2", "Y0" gives "Y01", "Y01" gives "Y02". A label starting with a
    ''' nonzero digit is treated as a number: "1" gives "2".
    ''' </summary>
    Private Function KigoIncrement(ByVal strKigo As String) As String
        Dim strA, strK2, strK3 As String, intK As Integer
        Dim blnKN, blnKT As Boolean

        strK3 = strKigo.Substring(strKigo.Length - 1, 1)
        strK2 = strKigo.Substring(0, 1) : intK = 1 : blnKN = True
        ' CInt throws on a non-digit, which leaves blnKN True; any digit, 0 included, clears it.
        Try : If Not (CInt(strK3) = 0 And strK3 <> "0") Then blnKN = False
        Catch ex As Exception : End Try
        If blnKN = True Then
            strA = Chr(Asc(strK3) + 1)
        Else
            blnKT = True
            ' Not applies to the first comparison only, so blnKT is cleared only by a nonzero
            ' digit. A letter makes CInt throw and keeps it True, and so does 0.
            Try : If Not (CInt(strK2) = 0) And strK2 <> "0" Then blnKT = False
            Catch ex As Exception : End Try
            If blnKT = True Then
                If Mid(strKigo, 2, 1) = "0" Then
                    strA = strKigo.Substring(0, 1) & Format(CDbl(Mid(strKigo, 2)) + intK, "00")
                Else
                    strA = strKigo.Substring(0, 1) & Format(CDbl(Mid(strKigo, 2)) + intK, "")
                End If
            Else
                If CDbl(strKigo) Mod 10 = 0 And CDbl(strKigo) <> 0 And intK <> 1 Then intK = 10 Else intK = 1
                strA = Format(CDbl(strKigo) + intK, "")
            End If
        End If : Return strA
    End Function
#End Region

#Region "通芯・leyer関連設定処理}"
    '画層の存在チェック
    Private Function Set_TsinLayer() As Boolean
        '通芯用画層と画層存在チェック(Check_LayerName)
        '画層名の設定と色の設定
        Dim mRet As Boolean = True

        ' Returns False, with focus on the offending box, when a new layer is requested without a
        ' name or colour, or with colour 0. A name that already exists only triggers a notice, and
        ' processing continues with that layer.
        If CheckBoxTsin.Checked Then
            If TextBoxTsin.Text = "" Then
                SolneviaMessage.InformationMessage("新規作成する寸法用画層の画層名を入力してください。")
                TextBoxTsin.Focus() : mRet = False
            ElseIf TextBoxTsinC.Text = "" Then
                SolneviaMessage.InformationMessage("新規作成する寸法用画層の色番号を指定してください。")
                TextBoxTsinC.Focus() : mRet = False

            ElseIf Check_LayerName(TextBoxTsin.Text) = True Then
                SolneviaMessage.InformationMessage("画層名 " & TextBoxTsin.Text & " が重複しています。" & vbCrLf & _
                        TextBoxTsin.Text & " 画層の設定は変更されません。")

            ElseIf TextBoxTsinC.Text <> "---" AndAlso CInt(TextBoxTsinC.Text) = 0 Then
                ' Colour 0 is refused; valid numbers are 1 to 255. "---" is a true colour.
                SolneviaMessage.InformationMessage("1～255までの色番号を指定してください。")
                TextBoxTsinC.Text = "" : TextBoxTsinC.Focus() : mRet = False
            End If
        End If

        ' Exit Function here returns the default False.
        If mRet = False Then Exit Function

        '通芯用画層/寸法用画層TextBoxDIMの値はCLAYERとなる場合がある。
        If CheckBoxTsin.Checked Then
            strTsin = TextBoxTsin.Text
            ' "---" in the colour box marks a true colour taken from its BackColor.
            If TextBoxTsinC.Text = "---" Then CreateLayer(strTsin, Autodesk.AutoCAD.Colors.Color.FromRgb(TextBoxTsinC.BackColor.R, TextBoxTsinC.BackColor.G, TextBoxTsinC.BackColor.B), "Continuous") Else GetLayer(strTsin, CShort(TextBoxTsinC.Text))
        ElseIf CheckBoxTsin2.Checked Then : strTsin = ""
        Else : strTsin = ComboBoxLyrTsin.Text
        End If

        '寸法用画層の設定(strSunpo)
        strSunpo = TextBoxDIM.Text
        ' The label text means the current layer and maps to an empty name. A dimension layer not
        ' found at load time is created with colour 7, as Get_LayerName's message announces.
        If strSunpo = "現在画層を使用" Then
            strSunpo = ""
        ElseIf blnDim = False Then
            GetLayer(strSunpo, 7)
        End If

        Set_TsinLayer = True
    End Function

    '[強]既存の画層と重複していたらTrue,しなかったらFalse
    '
    Private Function Check_LayerName(ByVal LyrName As String) As Boolean
        ' The comparison ignores case. If the layer list cannot be read, the name counts as not
        ' duplicated.
        Check_LayerName = False
        Dim layerNames As ArrayList = Nothing
        If getLayerNames(layerNames) = True Then
            For Each myLayer As String In layerNames
                If UCase(myLayer) = UCase(LyrName) Then
                    Check_LayerName = True
                    Exit Function
                End If
            Next
        End If
    End Function

    '©画層の色設定ボタン　(色番号設定Form_SET_Click)
    Private Sub ButtonTsin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTsin.Click
        ' Lets the user pick the new layer's colour into TextBoxTsinC.
        Call Select_LyrColor(TextBoxTsinC)
    End Sub

    '©通芯用画層を作成する／しない
    Private Sub CheckBoxTsin_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTsin.CheckedChanged
        ' Creating a new layer hides the existing-layer list and enables the colour button;
        ' unticking reverses both.
        If CheckBoxTsin.Checked Then
            ComboBoxLyrTsin.Visible = False : ButtonTsin.Enabled = True
        Else : ComboBoxLyrTsin.Visible = True : ButtonTsin.Enabled = False
        End If
    End Sub

    '©現在画層を指定
    Private Sub CheckBoxTsin2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTsin2.CheckedChanged
        ' Choosing the current layer disables both of the other layer choices.
        ComboBoxLyrTsin.Enabled = Not (CheckBoxTsin2.Checked)
        CheckBoxTsin.Enabled = Not (CheckBoxTsin2.Checked)
    End Sub

    '©右側に寸法を作成
    Private Sub CheckBoxSR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSR.CheckedChanged
        Call CheckedSK(CheckBoxSR)
    End Sub

    '©左側に寸法を作成
    Private Sub CheckBoxSL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSL.CheckedChanged
        Call CheckedSK(CheckBoxSL)
    End Sub

    '©上段に寸法を作成
    Private Sub CheckBoxST_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxST.CheckedChanged
        Call CheckedSK(CheckBoxST)
    End Sub

    '©下段に寸法を作成
    Private Sub CheckBoxSB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSB.CheckedChanged
        Call CheckedSK(CheckBoxSB)
    End Sub

    '©右側に記号を作成
    Private Sub CheckBoxKR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxKR.CheckedChanged
        Call CheckedSK(CheckBoxKR)
    End Sub

    '©左側に記号を作成
    Private Sub CheckBoxKL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxKL.CheckedChanged
        Call CheckedSK(CheckBoxKL)
    End Sub

    '©上段に記号を作成
    Private Sub CheckBoxKT_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxKT.CheckedChanged
        Call CheckedSK(CheckBoxKT)
    End Sub

    '©下段に記号を作成
    Private Sub CheckBoxKB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxKB.CheckedChanged
        Call CheckedSK(CheckBoxKB)
    End Sub
    '
    '記号・寸法のチェックにより図示サンプルの可視をセット（CHECKBOX_CLICK)
    Private Sub CheckedSK(ByVal CheckBox As CheckBox)
        ' Maps each check box, by its Name, to its preview picture, whose visibility then follows
        ' the box.
        Dim pic As PictureBox = Nothing
        Select Case CheckBox.Name
            Case "CheckBoxSR" : pic = PictureBoxSR
            Case "CheckBoxSL" : pic = PictureBoxSL
            Case "CheckBoxST" : pic = PictureBoxST
            Case "CheckBoxSB" : pic = PictureBoxSB
            Case "CheckBoxKR" : pic = PictureBoxKR
            Case "CheckBoxKL" : pic = PictureBoxKL
            Case "CheckBoxKT" : pic = PictureBoxKT
            Case "CheckBoxKB" : pic = PictureBoxKB
        End Select

        If CheckBox.Checked Then
            pic.Visible = True
        Else
            pic.Visible = False
        End If
    End Sub

#Region "レイヤー名の取得と寸法・通芯の画層名設定>Get_LayerName()"
    '図面内の画層の取得
    '初期状態での通芯画層、寸法画層の画層名設定
    Private Sub Get_LayerName()
        ' Reads the saved grid and dimension layer names, trying GetEnvA first with GetEnv as
        ' fallback. It fills the layer list and decides how each setting is shown: an existing
        ' grid layer is selected in the list, and a missing one is offered as a new layer with its
        ' saved colour.
        Dim blnT As Boolean : blnT = False
        Dim dblR, dblG, dblB As String : dblR = "255"
        dblG = "255" : dblB = "255" : Dim map As ArrayList = Nothing
        ComboBoxLyrTsin.Items.Clear()

        Try
            getLayerNames(map)
            strSunpo = AcadReg.GetEnvA("SUNPO")
            If strSunpo = String.Empty Then strSunpo = AcadReg.GetEnv("SUNPO")
            strTsin = AcadReg.GetEnvA("KIJUN")
            If strTsin = String.Empty Then strTsin = AcadReg.GetEnv("KIJUN")

            Dim arral As String
            For Each arral In map
                ComboBoxLyrTsin.Items.Add(arral)
                ' blnT and blnDim record whether the saved names exist in the drawing; the scan
                ' stops once both are found.
                If arral = strTsin Then
                    blnT = True
                ElseIf arral = strSunpo Then
                    blnDim = True
                End If
                If blnT = True And blnDim = True Then Exit For
            Next

            If blnT = True Then
                ComboBoxLyrTsin.Text = strTsin
            ElseIf strTsin <> "" Then
                TextBoxTsin.Text = strTsin
                Try : dblR = AcadReg.GetEnvA("KIJUN_ColorR")
                    dblG = AcadReg.GetEnvA("KIJUN_ColorG")
                    dblB = AcadReg.GetEnvA("KIJUN_ColorB")
                    If dblR = String.Empty Then dblR = AcadReg.GetEnv("KIJUN_ColorR")
                    If dblG = String.Empty Then dblG = AcadReg.GetEnv("KIJUN_ColorG")
                    If dblB = String.Empty Then dblB = AcadReg.GetEnv("KIJUN_ColorB")
                Catch ex As Exception
                End Try

                ' Only R saved means an ACI index. All three saved means a true colour, shown as
                ' "---" with that BackColor so that Set_TsinLayer can rebuild it.
                If dblR <> "" And _
                        dblG = "" And _
                        dblB = "" Then
                    Dim dblCo As System.Drawing.Color : dblCo = Aci2Rgb(CShort(dblR))
                    TextBoxTsinC.BackColor = dblCo : TextBoxTsinC.Text = dblR

                ElseIf dblR <> "" And _
                        dblG <> "" And _
                        dblB <> "" Then
                    Dim dblCo As System.Drawing.Color : dblCo = Color.FromArgb(dblR, dblG, dblB)
                    TextBoxTsinC.BackColor = dblCo : TextBoxTsinC.Text = "---"
                End If
            End If
            ' CLAYER is the saved marker for the current layer.
            If strTsin = "CLAYER" Then CheckBoxTsin2.Checked = True

            If strSunpo = "CLAYER" Then
                ' Exit skips the missing-layer check, because no named layer has to be found.
                TextBoxDIM.Text = "現在画層を使用" : Exit Sub
            Else : TextBoxDIM.Text = strSunpo
            End If
            ' A missing named layer is reported and later created white by Set_TsinLayer; with no
            ' saved name, the box falls back to layer 0.
            If blnDim = False Then
                If TextBoxDIM.Text <> "" Then
                    SolneviaMessage.ErrMessage("指定された寸法用の画層 " & strSunpo & " がありません。" & vbNewLine & _
                                           "寸法用の画層 " & strSunpo & " (色=White)を作成します。")
                ElseIf strSunpo = "" Then
                    SolneviaMessage.ErrMessage("寸法用の画層が設定されていません。" & vbNewLine & _
                                           "寸法は 0 画層で作成されます" & vbNewLine & vbNewLine & _
                                           "寸法用画層の設定は、｢モデル－図面設定｣でおこなってください。")
                    TextBoxDIM.Text = "0"
                End If
            End If

        Catch ex As Exception
            Call SolneviaMessage.ErrMessage(ex, "画層名の取得 に失敗しました")
        End Try
    End Sub
#End Region

#Region "色番号を取得します"
    ''' <summary>
    ''' Opens the colour dialog at the colour the box shows: a white BackColor means ACI 7, "---"
    ''' means the RGB of BackColor, and 1 to 255 means that index. Cancel, ByLayer and ByBlock are
    ''' refused with a message and leave the box unchanged. An ACI pick writes its index with a
    ''' matching BackColor (ACI 7 shown as white); any other pick writes "---" with the chosen
    ''' colour.
    ''' </summary>
    Private Sub Select_LyrColor(ByVal TextBoxC As TextBox)
        Dim acadColor As New Autodesk.AutoCAD.Colors.Color
        Dim NowColor As New Autodesk.AutoCAD.Colors.Color

        Dim StartcColor As System.Drawing.Color = TextBoxC.BackColor
        If TextBoxC.BackColor = Color.White Then
            NowColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 7)
        ElseIf TextBoxC.Text = "---" Then
            NowColor = Autodesk.AutoCAD.Colors.Color.FromRgb(StartcColor.R, StartcColor.G, StartcColor.B)
        ElseIf TextBoxC.Text <> "" AndAlso _
                (0 < CInt(TextBoxC.Text) And CInt(TextBoxC.Text) < 256) Then
            NowColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, CShort(TextBoxC.Text))
        End If

        Dim Result As Boolean = ChooseColor(NowColor, acadColor)
        If Result = False Or _
                acadColor.IsByLayer = True Or _
                acadColor.IsByBlock = True Then
            SolneviaMessage.CriticalMessage("作成する画層の色を設定してください。" & vbNewLine & _
                                        "ByLayer/ByBlock は設定できません。")
        Else
            Dim endcColor As System.Drawing.Color = acadColor.ColorValue
            If acadColor.IsByAci = True Then '色数値で設定されている場合
                TextBoxC.Text = CStr(CInt(acadColor.ColorIndex))
                If acadColor.ColorIndex = 7 Then
                    endcColor = Color.White
                Else
                    endcColor = Aci2Rgb(acadColor.ColorIndex)
                End If
            Else '数値色でない場合
                TextBoxC.Text = "---"   '(Num)色情報非表示
            End If
            TextBoxC.BackColor = endcColor
        End If
    End Sub

    ''' <summary>
    ''' Hides the form while the modal dialog is open and shows it again in Finally, even on error.
    ''' Returns True only when the user pressed OK.
    ''' </summary>
    Private Function ChooseColor(ByVal NowColor As Autodesk.AutoCAD.Colors.Color, ByRef acadColor As Autodesk.AutoCAD.Colors.Color) As Boolean
        ChooseColor = False
        Me.Hide()
        Try
            Dim dlg As New Autodesk.AutoCAD.Windows.ColorDialog
            dlg.Color = NowColor
            If dlg.ShowDialog() = DialogResult.OK Then
                acadColor = dlg.Color : ChooseColor = True
            End If
        Catch ex As Exception
            Call SolneviaMessage.ErrMessage(ex, "色番号の取得 に失敗しました")
        Finally
            Me.Show()
        End Try
    End Function
#End Region

#End Region

#Region "入力データ（レジストリ)保存処理　SaveInputData()"
    '入力データ（レジストリ)保存処理
    Private Sub SaveInputData()
        '通芯間隔・開始番号の保存
        AcadReg.SetEnvA("TsinXKigo", ComboBoxX.Text)    '開始記号名
        ' Writes back every input that FrmTsin_Load reads, under the same keys.
        AcadReg.SetEnvA("TsinYKigo", ComboBoxY.Text)    '開始記号名
        AcadReg.SetEnvA("TsinXSpan", TextBoxX.Text)     '通芯間隔
        AcadReg.SetEnvA("TsinYSpan", TextBoxY.Text)     '通芯間隔
        AcadReg.SetEnvA("TsinL1", TextBoxL1.Text)       '記号サイズ(mm)
        AcadReg.SetEnvA("TsinL2", TextBoxL2.Text)       '記号サイズ(mm)
        AcadReg.SetEnvA("TsinL3", TextBoxL3.Text)       '記号サイズ(mm)
        AcadReg.SetEnvA("TsinL4", TextBoxL4.Text)       '記号サイズ(mm)

        '寸法を作成
        Dim strSH As String : strSH = String.Empty
        ' Each ticked side appends a comma and its letter, so the string starts with a comma, or
        ' is empty when no box is ticked. FrmTsin_Load splits on commas and ignores the empty
        ' piece.
        If CheckBoxSL.Checked Then strSH = strSH & ",L"
        If CheckBoxSR.Checked Then strSH = strSH & ",R"
        If CheckBoxST.Checked Then strSH = strSH & ",T"
        If CheckBoxSB.Checked Then strSH = strSH & ",B"

        AcadReg.SetEnvA("TsinSunpo", strSH)

        Dim strKi As String : strKi = String.Empty
        ' Same encoding for the symbol sides, stored under TsinKigo.
        If CheckBoxKL.Checked Then strKi = strKi & ",L"
        If CheckBoxKR.Checked Then strKi = strKi & ",R"
        If CheckBoxKT.Checked Then strKi = strKi & ",T"

        If CheckBoxKB.Checked Then strKi = strKi & ",B"
        AcadReg.SetEnvA("TsinKigo", strKi)
    End Sub
#End Region

End Class
