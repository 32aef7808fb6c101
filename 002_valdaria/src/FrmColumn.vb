' Collects the size of a rectangular column (tab 0) or round column (tab 1), where the picked
' point sits relative to its edges, optional dashed-line insets, layers and which sides to
' dimension, then draws columns at picked points. Load restores the last inputs from stored
' settings, and OK validates them, runs DrawColumn and only then runs SaveInputData. DrawColumn
' draws each column through DrawingColumnR or DrawingColumnC and adds the Solnevia dimensions. The
' LostFocus handlers keep X1 + X2 = X and Y1 + Y2 = Y. Option Compare Text makes string equality
' case-insensitive, which affects the "CLAYER" and "Column_Type2" checks.
Option Compare Text

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports IxveNia.SolneviaEditorInput.SolneviaPrompt
Imports IxveNia.SolneviaEditorInput.SolneviaMessage
Imports IxveNia.SolneviaLibrary.SolneviaLibrary
Imports adds.AcadRegistry
Imports adds.SysVar
Imports adds.Tools

Public Class FrmColumn
    ''' <summary>
    ''' One instance shared by Load, SaveInputData and DrawColumn: the Column_* keys are read and
    ''' written through GetEnvA/SetEnvA, and DrawColumn reads the dimension layer through
    ''' GetEnv("SUNPO").
    ''' </summary>
    Dim AcadReg As adds.AcadRegistry = adds.AcadRegistry.GetInstance

    ''' <summary>
    ''' Fills both layer lists, then overwrites designer defaults with stored values only where a
    ''' key returns non-empty text.
    ''' </summary>
    Private Sub FrmColumn_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The lists are filled before the stored layer names are applied below, so a restored name
        ' is set into an already populated combo.
        SetLayers(ComboBoxLyr)
        SetLayers(ComboBoxLyr2)

        '初期値の読み込み

        Dim str1 As String
        Dim str2 As String
        Dim str3 As String
        Dim Col_X As String
        Dim Col_Y As String
        Dim Col_XL As String
        Dim Col_XR As String
        Dim Col_YU As String
        Dim Col_YD As String

        ' レジストリから幅を取得
        Col_X = AcadReg.GetEnvA("Column_X")
        ' With no stored width, X and Y keep their designer text; the halving further down needs
        ' that text to be numeric for CDbl to succeed.
        If Col_X <> String.Empty Then TextBoxX.Text = Col_X

        ' レジストリから厚みを取得
        Col_Y = AcadReg.GetEnvA("Column_Y")
        If Col_Y <> String.Empty Then TextBoxY.Text = Col_Y

        Col_XL = AcadReg.GetEnvA("Column_XL")
        ' The four inset distances fall back to "0" instead of staying blank, so the non-empty
        ' checks in OK pass for them on first use.
        If Col_XL <> String.Empty Then
            TextBoxXL.Text = Col_XL
        Else
            TextBoxXL.Text = "0"
        End If

        ' レジストリから間隔を取得
        Col_XR = AcadReg.GetEnvA("Column_XR")
        If Col_XR <> String.Empty Then
            TextBoxXR.Text = Col_XR
        Else
            TextBoxXR.Text = "0"
        End If


        Col_YU = AcadReg.GetEnvA("Column_YU")
        If Col_YU <> String.Empty Then
            TextBoxYU.Text = Col_YU
        Else
            TextBoxYU.Text = "0"
        End If


        ' レジストリから間隔を取得
        Col_YD = AcadReg.GetEnvA("Column_YD")
        If Col_YD <> String.Empty Then
            TextBoxYD.Text = Col_YD
        Else
            TextBoxYD.Text = "0"
        End If

        ' Starts with the picked point at the centre of the column. For example, X = 600 gives X1
        ' = X2 = 300.
        TextBoxX1.Text = CDbl(TextBoxX.Text) / 2
        TextBoxX2.Text = TextBoxX1.Text
        TextBoxY1.Text = CDbl(TextBoxY.Text) / 2
        TextBoxY2.Text = TextBoxY1.Text

        ' Type 1 is set first as the default; a stored "Column_Type2" then switches to type 2.
        ' Each change raises CheckedChanged, which runs DrawTypeChanged.
        RadioButton1.Checked = True

        ' レジストリから作図タイプを取得
        str1 = AcadReg.GetEnvA("Column_Type")
        If str1 = "Column_Type2" Then
            RadioButton2.Checked = True
        End If

        ' レジストリから柱画層を取得
        str2 = AcadReg.GetEnvA("Column_Layer1")
        ' "CLAYER" is what SaveInputData stores when the current layer was used, so it is skipped
        ' here and the combo keeps the text SetLayers gave it.
        If str2 <> String.Empty AndAlso str2 <> "CLAYER" Then
            ComboBoxLyr.Text = str2
        End If

        ' レジストリから補助柱画層を取得
        str3 = AcadReg.GetEnvA("Column_Layer2")
        If str3 <> String.Empty AndAlso str3 <> "CLAYER" Then
            ComboBoxLyr2.Text = str3
        End If

    End Sub

    ''' <summary>
    ''' Validates in two passes, draws, then saves. The form stays open after OK; only Cancel closes
    ''' it.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click

        ' エラーチェック
        Dim errorMessage As String = String.Empty

        ' IsNumeric is tested before "<= 0" through OrElse, so the string-to-number comparison
        ' never runs on text such as "abc".
        If TextBoxX.Text = String.Empty Then
            errorMessage = "柱の幅(X)を入力してください"
        ElseIf Not IsNumeric(TextBoxX.Text) OrElse TextBoxX.Text <= 0 Then
            errorMessage = "柱の幅(X)には 0 より大きな値を入力してください"
        Else
            ' These checks run one after another without ElseIf, so when both pairs are blank the
            ' Y message replaces the X message.
            If TextBoxX1.Text = String.Empty Or TextBoxX2.Text = String.Empty Then
                errorMessage = "柱の中心からの距離(X)を入力してください"
            End If

            If TextBoxY1.Text = String.Empty Or TextBoxY2.Text = String.Empty Then
                errorMessage = "柱の中心からの距離(Y)を入力してください"
            End If
        End If

        ' The first pass stops here so that the tab-specific checks below never run on a missing
        ' or invalid X.
        If errorMessage <> String.Empty Then
            InformationMessage(errorMessage)
            Exit Sub
        End If

        ' A rectangular column needs Y, and in type 2 it also needs all four insets. A round
        ' column needs only XL, and only in type 2, where XL must be greater than 0.
        If TabControl1.SelectedIndex = 0 Then
            If TextBoxY.Text = String.Empty Then
                errorMessage = "柱の幅(Y)を入力してください"
            ElseIf Not IsNumeric(TextBoxY.Text) OrElse TextBoxY.Text <= 0 Then
                errorMessage = "柱の幅(Y)には 0 より大きな値を入力してください"
            ElseIf RadioButton2.Checked Then
                If TextBoxXL.Text = String.Empty Or TextBoxXR.Text = String.Empty Then
                    errorMessage = "外側から破線までの距離(X)を入力してください"
                End If

                If TextBoxYU.Text = String.Empty Or TextBoxYD.Text = String.Empty Then
                    errorMessage = "外側から破線までの距離(Y)を入力してください"
                End If
            End If
        Else
            If RadioButton2.Checked Then
                If TextBoxXL.Text = String.Empty Then
                    errorMessage = "外側から破線までの距離を入力してください"
                ElseIf Not IsNumeric(TextBoxXL.Text) OrElse TextBoxXL.Text <= 0 Then
                    errorMessage = "外側から破線までの距離には 0 より大きな値を入力してください"
                End If
            End If
        End If

        If errorMessage <> String.Empty Then
            InformationMessage(errorMessage)
            Exit Sub
        End If

        ' Settings are saved only after DrawColumn returns, which is after the user ends the
        ' point-picking loop.
        DrawColumn()

        SaveInputData()
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Reads every input once, works out the dimension spacing, then loops. Each pass picks a
    ''' point, draws one column and adds the chosen dimensions. Every CDbl here assumes the box
    ''' holds numeric text.
    ''' </summary>
    Private Sub DrawColumn()

        ' --------------------
        '         内部変数
        ' --------------------

        Dim int_col_x As Double                 '柱の幅（X)
        Dim int_col_y As Double                 '柱の幅（Y)
        Dim int_col_mk_x As Double              '柱中心位置（X)
        Dim int_col_mk_y As Double              '柱中心位置（Y)
        Dim int_col_xl As Double                '外側から破線までの距離(左側）
        Dim int_col_xr As Double                '外側から破線までの距離(右側）
        Dim int_col_yu As Double                '外側から破線までの距離(上側）
        Dim int_col_yd As Double                '外側から破線までの距離(下側）
        Dim dim_offset As Double                '柱端からの寸法距離
        Dim col_layer As String                 '柱の画層
        Dim col_layer2 As String                '補助柱の画層
        Dim current_layer As String             '寸法の画層
        Dim flgDimStyle As Boolean = False      '寸法作図フラグ
        Dim flgDrawType As Boolean = False      '作図タイプフラグ
        Dim chkCtn As Boolean = False           '連続実行フラグ
        Dim DimAnnoType As AnnotativeStates     '寸法スケール注釈フラグ

        '値の代入

        int_col_x = CDbl(TextBoxX.Text)         '柱の幅（X)
        int_col_y = CDbl(TextBoxY.Text)         '柱の幅（Y)
        ' A round column uses its diameter as the width in both directions.
        If TabControl1.SelectedIndex = 1 Then int_col_y = int_col_x   '丸柱は直径が両方向の幅
        int_col_mk_x = CDbl(TextBoxX1.Text)     '柱中心位置（X)
        int_col_mk_y = CDbl(TextBoxY1.Text)     '柱中心位置（Y)

        int_col_xl = CDbl(TextBoxXL.Text)       '外側から破線までの距離(左側）
        int_col_xr = CDbl(TextBoxXR.Text)       '外側から破線までの距離(右側）
        int_col_yu = CDbl(TextBoxYU.Text)       '外側から破線までの距離(上側）
        int_col_yd = CDbl(TextBoxYD.Text)       '外側から破線までの距離(下側）

        dim_offset = 300                        '柱端からの寸法距離


        col_layer = ComboBoxLyr.Text   '柱の画層
        col_layer2 = ComboBoxLyr2.Text    ' 補助柱の画層
        current_layer = String.Empty
        ' Read once, so toggling the checkbox while picking points has no effect until the next
        ' OK.
        chkCtn = CheckBoxDraw.Checked     '連続作図チェック

        ' Dimensions stay non-annotative unless the current dimension style is annotative.
        DimAnnoType = AnnotativeStates.NotApplicable

        If RadioButton2.Checked Then
            flgDrawType = True
        End If

        ' Dimension settings are read only when at least one side is checked. Dimensions go on the
        ' layer stored under "SUNPO".
        If CheckDimL.Checked Or CheckDimR.Checked Or (CheckDimU.Checked Or CheckDimD.Checked) Then
            flgDimStyle = True
            current_layer = AcadReg.GetEnv("SUNPO")

            If adds.SysVar.SysVarInteger("Dimanno") = 1 Then
                DimAnnoType = AnnotativeStates.True
                ' Gives the same paper spacing in model units. For example, DIMDLI 3.75 at an
                ' annotation scale value of 0.01 gives 375. The non-annotative branch with
                ' DIMSCALE 100 gives the same 375.
                dim_offset = (1 / adds.SysVar.SysVarDouble("CANNOSCALEVALUE")) * adds.SysVar.SysVarDouble("DIMDLI")
            Else
                dim_offset = adds.SysVar.SysVarDouble("DIMSCALE") * adds.SysVar.SysVarDouble("DIMDLI")  '寸法項目の間隔
            End If
        End If

        ' -------------------------------
        '          柱の基準点を指定
        ' -------------------------------

        Dim retPT As Point3d

        ' 無限ループ
        Do

            ' Cancelling the point prompt ends the loop; otherwise the loop ends after one column
            ' unless continuous drawing is checked.
            If GetPoint("柱の基準点を指定", retPT) = False Then Exit Do

            ' 基点設定
            Dim pt As New Point3d

            ' The left edge lies X1 left of the pick, and pt is half a width right of that edge.
            ' For example, a pick at X 1000 with X1 = 200 and X = 600 puts the edge at 800 and pt
            ' at 1100. Y works the same way from the bottom edge.
            pt = New Point3d(retPT.X - int_col_mk_x + int_col_x / 2, retPT.Y - int_col_mk_y + int_col_y / 2, retPT.Z)

            ' -------------------------------
            '            柱作図
            ' -------------------------------

            '角柱作図
            If TabControl1.SelectedIndex = 0 Then

                'オブジェクト名取得
                Dim objid As ObjectIdCollection

                ' Dimensions are added only when this returns a collection, and they are measured
                ' from the first object's vertices.
                objid = DrawingColumnR(pt, int_col_x, int_col_y, int_col_xl, int_col_xr, int_col_yu, int_col_yd, col_layer, col_layer2, flgDrawType)


                ' The code below relies on vertex order: 0 and 1 on the lower side, 3 and 2 on the
                ' upper side, 0 and 3 on the left, 1 and 2 on the right.
                If flgDimStyle And Not (objid Is Nothing) Then
                    Dim ptl As New Point3dCollection
                    GetPLinePnt3ds(objid(0), ptl)

                    'X寸法記入
                    Dim pt1 As Point3d
                    Dim pt2 As Point3d
                    Dim dpt1 As Point3d
                    Dim dpt2 As Point3d


                    Dim xk As Point3d

                    ' Upper side: splits the width at xk, X1 from vertex 3, with two partial
                    ' dimensions one offset above and the overall width two offsets above.
                    If CheckDimU.Checked Then
                        pt1 = WcsToUcs(ptl(2))
                        pt2 = WcsToUcs(ptl(3))

                        'X寸法作図
                        xk = New Point3d(pt2.X + int_col_mk_x, pt2.Y, pt2.Z)
                        ' With an offset of 375, the partial row sits 375 above the edge and the
                        ' overall dimension sits 750 above it, so the two rows do not overlap.
                        dpt1 = New Point3d(pt1.X, pt1.Y + dim_offset, pt1.Z)

                        dpt2 = New Point3d(pt1.X, pt1.Y + (dim_offset * 2), pt1.Z)

                        SolneviaAddRotateDimension(pt1, xk, dpt1, -1, "", "", 0, current_layer, Nothing, "", 1, LineWeight.ByLayer, DimAnnoType, True, False, 1)
                        SolneviaAddRotateDimension(xk, pt2, dpt1, -1, "", "", 0, current_layer, Nothing, "", 1, LineWeight.ByLayer, DimAnnoType, True, False, 1)
                        SolneviaAddRotateDimension(pt1, pt2, dpt2, -1, "", "", 0, current_layer, Nothing, "", 1, LineWeight.ByLayer, DimAnnoType, True, False, 1)

                    End If

                    '---------------------------
                    '　　　  下側柱寸法作図
                    '---------------------------

                    Dim xs As Point3d
                    Dim xd As Point3d
                    Dim dxs As Point3d
                    Dim dxd As Point3d


                    ' Lower side mirrors the upper side. The split point xk is X1 right of vertex
                    ' 0, and the rows go one and two offsets below.
                    If CheckDimD.Checked Then

                        xs = ptl(0)
                        xd = ptl(1)


                        'X寸法作図
                        xk = New Point3d(xs.X + int_col_mk_x, xs.Y, xs.Z)

                        dxs = New Point3d(xs.X, xs.Y - dim_offset, xs.Z)

                        dxd = New Point3d(xs.X, xs.Y - (dim_offset * 2), xs.Z)

                        SolneviaAddRotateDimension(xs, xk, dxs, -1, "", "", 0, current_layer, Nothing, "", 1, LineWeight.ByLayer, DimAnnoType, False, False, 1)

                        SolneviaAddRotateDimension(xk, xd, dxs, -1, "", "", 0, current_layer, Nothing, "", 1, LineWeight.ByLayer, DimAnnoType, False, False, 1)

                        SolneviaAddRotateDimension(xs, xd, dxd, -1, "", "", 0, current_layer, Nothing, "", 1, LineWeight.ByLayer, DimAnnoType, False, False, 1)

                    End If

                    '----------------------------
                    '　　  左側寸法作図
                    '----------------------------
                    Dim sp As Point3d
                    Dim ep As Point3d
                    Dim ep1 As Point3d
                    Dim spd As Point3d
                    Dim epd As Point3d

                    ' Left side measures vertically, with the dimension rotated 3π/2. It splits at
                    ' Y1 above vertex 0 and places the rows one and two offsets to the left.
                    If CheckDimL.Checked Then

                        sp = ptl(0)
                        ep = ptl(3)

                        'Y寸法作図
                        ep1 = New Point3d(sp.X, sp.Y + int_col_mk_y, sp.Z)

                        spd = New Point3d(sp.X - dim_offset, sp.Y, sp.Z)

                        epd = New Point3d(sp.X - (dim_offset * 2), sp.Y, sp.Z)

                        SolneviaAddRotateDimension(sp, ep1, spd, -1, "", "", Math.PI * 3 / 2, current_layer, Nothing, "", 1, LineWeight.ByLayer, DimAnnoType, False, False, 1)
                        SolneviaAddRotateDimension(ep1, ep, spd, -1, "", "", Math.PI * 3 / 2, current_layer, Nothing, "", 1, LineWeight.ByLayer, DimAnnoType, False, False, 1)
                        SolneviaAddRotateDimension(sp, ep, epd, -1, "", "", Math.PI * 3 / 2, current_layer, Nothing, "", 1, LineWeight.ByLayer, DimAnnoType, False, False, 1)

                    End If

                    '----------------------------
                    '　　  右側柱寸法作図
                    '----------------------------
                    Dim sp2 As Point3d
                    Dim ep2 As Point3d
                    Dim ep3 As Point3d
                    Dim sp2d As Point3d
                    Dim ep2d As Point3d

                    ' Right side uses vertices 1 and 2 with rotation π/2. Its rows sit one and two
                    ' offsets to the right, and the split is again Y1 above the lower corner.
                    If CheckDimR.Checked Then

                        sp2 = ptl(1)
                        ep2 = ptl(2)


                        'Y寸法作図
                        ep3 = New Point3d(sp2.X, sp2.Y + int_col_mk_y, sp2.Z)

                        sp2d = New Point3d(sp2.X + dim_offset, sp2.Y, sp2.Z)

                        ep2d = New Point3d(sp2.X + (dim_offset * 2), sp2.Y, sp2.Z)

                        SolneviaAddRotateDimension(sp2, ep3, sp2d, -1, "", "", Math.PI / 2, current_layer, Nothing, "", 1, LineWeight.ByLayer, DimAnnoType, False, False, 1)
                        SolneviaAddRotateDimension(ep3, ep2, sp2d, -1, "", "", Math.PI / 2, current_layer, Nothing, "", 1, LineWeight.ByLayer, DimAnnoType, False, False, 1)
                        SolneviaAddRotateDimension(sp2, ep2, ep2d, -1, "", "", Math.PI / 2, current_layer, Nothing, "", 1, LineWeight.ByLayer, DimAnnoType, False, False, 1)

                    End If

                End If

            Else

                '円柱作図
                Dim objidC As ObjectIdCollection

                ' Only the diameter and XL are passed; type 2 takes its inset from XL alone, which
                ' is why XR is read-only on this tab.
                objidC = DrawingColumnC(pt, int_col_x, int_col_xl, col_layer, col_layer2, flgDrawType)

                Dim x1 As ObjectId

                Dim sp As Point3d

                ' Each side dimension measures from the centre pt to the picked point. It is drawn
                ' only when the pick is off centre along that axis, meaning X1 differs from X2 (or
                ' Y1 from Y2). For example, X = 600 with X1 = 200 and X2 = 400 dimensions the 100
                ' offset.
                If flgDimStyle Then
                    '--------------------------
                    '   　上側寸法作図
                    '--------------------------

                    If CheckDimU.Checked And int_col_mk_x <> CDbl(TextBoxX2.Text) Then

                        ' The dimension line is placed one offset beyond the column's upper edge,
                        ' which lies Y2 above pt.
                        sp = New Point3d(pt.X, pt.Y + dim_offset + CDbl(TextBoxY2.Text), pt.Z)

                        ' 寸法の記入
                        SolneviaAddRotateDimension(UcsToWcs(pt), UcsToWcs(retPT), UcsToWcs(sp), -1, "", "", 0, current_layer, Nothing, "", 1, LineWeight.ByLayer, DimAnnoType, False, False, 1)

                    End If

                    '--------------------------
                    '   　下側寸法作図
                    '--------------------------

                    If CheckDimD.Checked And int_col_mk_x <> CDbl(TextBoxX2.Text) Then

                        ' Placed one offset beyond the lower edge, Y1 below pt.
                        sp = New Point3d(pt.X, pt.Y - dim_offset - CDbl(TextBoxY1.Text), pt.Z)

                        ' 寸法の記入
                        SolneviaAddRotateDimension(UcsToWcs(pt), UcsToWcs(retPT), UcsToWcs(sp), -1, "", "", 0, current_layer, Nothing, "", 1, LineWeight.ByLayer, DimAnnoType, False, False, 1)

                    End If

                    '--------------------------
                    '   　左側寸法作図
                    '--------------------------

                    If CheckDimL.Checked And int_col_mk_y <> CDbl(TextBoxY2.Text) Then

                        ' Placed one offset beyond the left edge, X1 left of pt.
                        sp = New Point3d(pt.X - dim_offset - CDbl(TextBoxX1.Text), pt.Y, pt.Z)

                        ' 寸法の記入
                        SolneviaAddRotateDimension(UcsToWcs(pt), UcsToWcs(retPT), UcsToWcs(sp), -1, "", "", Math.PI * 3 / 2, current_layer, Nothing, "", 1, LineWeight.ByLayer, DimAnnoType, False, False, 1)

                    End If

                    '--------------------------
                    '   　右側寸法作図
                    '--------------------------

                    If CheckDimR.Checked And int_col_mk_y <> CDbl(TextBoxY2.Text) Then

                        ' Placed one offset beyond the right edge, X2 right of pt.
                        sp = New Point3d(pt.X + dim_offset + CDbl(TextBoxX2.Text), pt.Y, pt.Z)

                        ' 寸法の記入
                        SolneviaAddRotateDimension(UcsToWcs(pt), UcsToWcs(retPT), UcsToWcs(sp), -1, "", "", Math.PI * 3 / 2, current_layer, Nothing, "", 1, LineWeight.ByLayer, DimAnnoType, False, False, 1)
                    End If


                    '--------------------------
                    '   　X寸法作図
                    '--------------------------

                    Dim p1 As Point3d
                    Dim p2 As Point3d
                    Dim p3 As Point3d
                    ' The diameter runs across the horizontal line through the centre, from one
                    ' edge to the other. The points are built in UCS and converted to WCS for the
                    ' dimension call.
                    p1 = UcsToWcs(New Point3d(pt.X - int_col_x / 2, pt.Y, pt.Z))
                    p2 = UcsToWcs(New Point3d(pt.X + int_col_x / 2, pt.Y, pt.Z))
                    p3 = UcsToWcs(New Point3d(pt.X - dim_offset - CDbl(TextBoxX1.Text), pt.Y, pt.Z))
                    ' The diameter dimension is added whenever any side box is checked, whatever
                    ' the position of the pick. It is then passed to EntRotate with the centre and
                    ' π/4 (45°).
                    x1 = SolneviaAddDiametricDimension(p1, p2, -1, "", "", 0, current_layer, Nothing, "", 1, LineWeight.ByLayer, DimAnnoType, False, False, 1)

                    '文字回転・水平
                    EntRotate(x1, UcsToWcs(pt), Math.PI / 4)

                End If

            End If

            ' Redraws after each column so that it shows before the next point prompt in
            ' continuous mode.
            Autodesk.AutoCAD.ApplicationServices.Application.UpdateScreen()

            If chkCtn = False Then Exit Do

        Loop

    End Sub

    ''' <summary>
    ''' Copies the current layer name (the CLAYER system variable) into both combos and locks them.
    ''' When unchecked, the second combo is re-enabled only in type 2, since DrawTypeChanged keeps
    ''' it disabled for type 1.
    ''' </summary>
    Private Sub CheckBoxLyr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxLyr.CheckedChanged
        If CheckBoxLyr.Checked Then
            ComboBoxLyr.Text = adds.SysVar.SysVarString("CLAYER")
            ComboBoxLyr2.Text = ComboBoxLyr.Text
            ComboBoxLyr.Enabled = False
            ComboBoxLyr2.Enabled = False
        Else
            ComboBoxLyr.Enabled = True
            If RadioButton2.Checked Then
                ComboBoxLyr2.Enabled = True
            End If
        End If


    End Sub

    ''' <summary>
    ''' Hides all four inset boxes, then shows again only those the tab and draw type use. This
    ''' keeps visibility in line with DrawTypeChanged.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

        TextBoxXL.Visible = False
        TextBoxXR.Visible = False
        TextBoxYU.Visible = False
        TextBoxYD.Visible = False

        If RadioButton2.Checked Then
            TextBoxXL.Visible = True
            TextBoxXR.Visible = True
        End If

        ' Tab 0 shows Y and all insets. Tab 1 hides Y and makes XR read-only, because a round
        ' column takes one diameter and one inset.
        Select Case (TabControl1.SelectedIndex)
            Case 0
                PictureBoxSunpo.Image = My.Resources.ColumnRS
                TextBoxXR.ReadOnly = False
                TextBoxY.Visible = True

                If RadioButton2.Checked Then
                    TextBoxYU.Visible = True
                    TextBoxYD.Visible = True
                End If

            Case 1
                PictureBoxSunpo.Image = My.Resources.ColumnCS
                TextBoxXR.ReadOnly = True
                TextBoxY.Visible = False

        End Select

    End Sub

    ''' <summary>
    ''' Both radio buttons share DrawTypeChanged, which works only from the buttons' current state,
    ''' so running it for both buttons in one switch ends in the same layout.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        DrawTypeChanged()
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        DrawTypeChanged()
    End Sub

    ''' <summary>
    ''' Type 1 hides the insets and disables the second layer. Type 2 shows them and enables the
    ''' second layer; the labels change with the type.
    ''' </summary>
    Private Sub DrawTypeChanged()
        If RadioButton1.Checked Then
            PictureBox1.Image = My.Resources.ColumnR0
            PictureBox2.Image = My.Resources.ColumnC0
            TextBoxXL.Visible = False
            TextBoxXR.Visible = False
            TextBoxYU.Visible = False
            TextBoxYD.Visible = False
            ComboBoxLyr2.Enabled = False
            LabelL1.Text = "柱"
            LabelL2.Text = "---"
            LabelL2.Enabled = False

            ' Keeps Y hidden on the round tab in type 1.
            If TabControl1.SelectedIndex = 1 Then TextBoxY.Visible = False

        ElseIf RadioButton2.Checked Then
            PictureBox1.Image = My.Resources.ColumnR1
            PictureBox2.Image = My.Resources.ColumnC1
            TextBoxXL.Visible = True
            TextBoxXR.Visible = True
            TextBoxYU.Visible = True
            TextBoxYD.Visible = True

            ComboBoxLyr2.Enabled = True
            LabelL2.Enabled = True
            LabelL1.Text = "外側"
            LabelL2.Text = "破線"
            ' On the round tab only XL and XR stay visible, matching what DrawColumn passes to
            ' DrawingColumnC.
            If TabControl1.SelectedIndex = 1 Then
                TextBoxY.Visible = False
                TextBoxYU.Visible = False
                TextBoxYD.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on LostFocus, not TextChanged, so leaving the width box resets X1 and X2 to halves and
    ''' discards custom values. A width that is no number leaves them, for OK's check to refuse.
    ''' </summary>
    Private Sub TextBoxX_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxX.LostFocus
        If Not IsNumeric(TextBoxX.Text) Then Exit Sub
        TextBoxX1.Text = CDbl(TextBoxX.Text) / 2
        TextBoxX2.Text = TextBoxX1.Text
    End Sub

    ''' <summary>
    ''' Same halving for the Y direction. For example, Y = 500 gives Y1 = Y2 = 250; a non-numeric Y
    ''' leaves Y1 and Y2 as they are.
    ''' </summary>
    Private Sub TextBoxY_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxY.LostFocus
        If Not IsNumeric(TextBoxY.Text) Then Exit Sub
        TextBoxY1.Text = CDbl(TextBoxY.Text) / 2
        TextBoxY2.Text = TextBoxY1.Text
    End Sub

    ''' <summary>
    ''' Keeps X1 + X2 = X by recalculating X2 from the edited X1. For example, X = 600 and X1 = 200
    ''' give X2 = 400.
    ''' </summary>
    Private Sub TextBoxX1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxX1.LostFocus
        If IsNumeric(TextBoxX.Text) AndAlso IsNumeric(TextBoxX1.Text) Then
            TextBoxX2.Text = (CDbl(TextBoxX.Text) - CDbl(TextBoxX1.Text))

        End If
    End Sub

    ''' <summary>
    ''' The reverse of the X1 handler. For example, X = 600 and X2 = 450 give X1 = 150.
    ''' </summary>
    Private Sub TextBoxX2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxX2.LostFocus
        If IsNumeric(TextBoxX.Text) AndAlso IsNumeric(TextBoxX2.Text) Then
            TextBoxX1.Text = CDbl(TextBoxX.Text) - CDbl(TextBoxX2.Text)
        End If
    End Sub

    ''' <summary>
    ''' Keeps Y1 + Y2 = Y from the edited Y1, and only when both boxes are numeric.
    ''' </summary>
    Private Sub TextBoxY1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxY1.LostFocus
        If IsNumeric(TextBoxY.Text) AndAlso IsNumeric(TextBoxY1.Text) Then
            TextBoxY2.Text = CDbl(TextBoxY.Text) - CDbl(TextBoxY1.Text)
        End If
    End Sub

    ''' <summary>
    ''' Recalculates Y1 from the edited Y2, so Y1 + Y2 = Y.
    ''' </summary>
    Private Sub TextBoxY2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxY2.LostFocus
        If IsNumeric(TextBoxY.Text) AndAlso IsNumeric(TextBoxY2.Text) Then
            TextBoxY1.Text = CDbl(TextBoxY.Text) - CDbl(TextBoxY2.Text)
        End If
    End Sub


    '初期値の保存
    Private Sub SaveInputData()
        ' Writes every box as typed, including boxes hidden for the current tab or type, so Load
        ' gets them back on the next use.
        Dim column_type As String

        ' Keys match those read in Load; the draw type is stored as "Column_Type1" or
        ' "Column_Type2".
        AcadReg.SetEnvA("Column_X", TextBoxX.Text)
        AcadReg.SetEnvA("Column_Y", TextBoxY.Text)

        AcadReg.SetEnvA("Column_XL", TextBoxXL.Text)
        AcadReg.SetEnvA("Column_XR", TextBoxXR.Text)
        AcadReg.SetEnvA("Column_YU", TextBoxYU.Text)
        AcadReg.SetEnvA("Column_YD", TextBoxYD.Text)
        column_type = "Column_Type1"
        If RadioButton2.Checked Then
            column_type = "Column_Type2"
        End If
        AcadReg.SetEnvA("Column_Type", column_type)

        ' "CLAYER" is stored instead of a layer name when the current layer is used, so Load
        ' leaves the combos alone instead of restoring an outdated name.
        If CheckBoxLyr.Checked Then
            AcadReg.SetEnvA("Column_Layer1", "CLAYER")
            AcadReg.SetEnvA("Column_Layer2", "CLAYER")
        Else
            AcadReg.SetEnvA("Column_Layer1", ComboBoxLyr.Text)
            AcadReg.SetEnvA("Column_Layer2", ComboBoxLyr2.Text)
        End If

    End Sub

    ''' <summary>
    ''' Shared by all four side boxes. It maps the UCS X axis into WCS and measures the angle to the
    ''' WCS X axis.
    ''' </summary>
    Private Sub CheckDimU_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckDimD.CheckedChanged, CheckDimL.CheckedChanged, CheckDimR.CheckedChanged, CheckDimU.CheckedChanged

        Dim v1 As New Vector3d(1, 0, 0)
        Dim v2 As Vector3d
        Dim v3 As Vector3d

        v2 = UcsToWcs(v1)
        v3 = New Vector3d(1, 0, 0)
        Dim ang As Double = v2.GetAngleTo(v3)

        ' A rotation over 0.00001 radians clears every side box. Only the direction of the X axis
        ' is compared, so a UCS that is only moved still allows dimensions.
        If ang > 0.00001 Then
            AcadMessage("傾いた UCS では寸法は記入できません")
            CheckDimU.Checked = False
            CheckDimD.Checked = False
            CheckDimL.Checked = False
            CheckDimR.Checked = False
        End If
    End Sub

End Class
