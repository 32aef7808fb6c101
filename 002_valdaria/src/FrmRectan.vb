' Dialog for drawing axis-aligned rectangles in AutoCAD from a width, a height, a base-point
' position and a layer, with an option to work out one side from an area. Load restores the last
' inputs from AcadReg keys, and the radio-button and check-box handlers keep intPno and the
' enabled state of the boxes in step through Change_Point and Change_Area. The text-change
' handlers derive width or height from the area box. OK validates the boxes, DrawRectan asks for
' base points and adds one polyline per pick, and SaveInputData then writes the inputs back under
' the same keys. The fields intPno, dblXX and dblYY are shared by all of these handlers.
Option Compare Text

Imports Autodesk
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports adds
Imports IxveNia

Public Class FrmRectan
    ''' <summary>
    ''' String settings store, read in FrmRectan_Load and written in SaveInputData under the
    ''' "Rectan_" keys.
    ''' </summary>
    Dim AcadReg As AcadRegistry = AcadRegistry.GetInstance
    ''' <summary>
    ''' Base-point index from 0 to 8, set from the radio buttons by Change_Point. 0 is centre, 1 to
    ''' 3 are bottom left, right and centre, 4 to 6 are top left, right and centre, and 7 and 8 are
    ''' middle left and right.
    ''' </summary>
    Dim intPno As Integer
    ''' <summary>
    ''' Remembered X and Y offsets. They are stashed when an offset box is cleared and written back
    ''' when it is needed again. DrawRectan declares locals with the same names that hold the width
    ''' and height instead.
    ''' </summary>
    Dim dblXX As Double
    Dim dblYY As Double


#Region "コマンド関数"

    ''' <summary>
    ''' Runs before any other handler. Each stored value replaces a box's designer value only when
    ''' the stored value is non-empty.
    ''' </summary>
    Private Sub FrmRectan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call SetLayers(ComboBoxLyr)

        Dim strWy As String
        Dim strWz As String

        '初期値を設定
        Dim strWx As String = AcadReg.GetEnvA("Rectan_X")
        If strWx <> String.Empty Then TextBoxX.Text = strWx
        Dim strWx2 As String = AcadReg.GetEnvA("Rectan_Y")
        If strWx2 <> String.Empty Then TextBoxY.Text = strWx2
        ' The stored offsets also seed dblXX and dblYY, so Change_Point can put them back into an
        ' offset box after it has been cleared.
        strWy = AcadReg.GetEnvA("Rectan_X2")
        If strWy <> String.Empty Then
            TextBoxX2.Text = strWy
            dblXX = CDbl(strWy)
        Else
            TextBoxX2.Text = "0"
        End If
        strWz = AcadReg.GetEnvA("Rectan_Y2")
        If strWz <> String.Empty Then
            TextBoxY2.Text = strWz
            dblYY = CDbl(strWz)
        Else
            TextBoxY2.Text = "0"
        End If

        ' In square mode the height always mirrors the width, even if a different Y was stored.
        If RadioButtonSq.Checked = True Then
            TextBoxY.Text = TextBoxX.Text
        End If

        '画層
        strWx = AcadReg.GetEnvA("Rectan_Layer1")
        If strWx <> String.Empty Then
            If strWx <> "CLAYER" Then ComboBoxLyr.Text = strWx
        End If

        ' Stored values 1 to 8 select the matching radio button, and 0 or any other number selects
        ' centre. When a Checked state changes, its handler runs Change_Point, which recomputes
        ' intPno from the radios.
        intPno = CInt(AcadReg.GetEnvA("Rectan_Pno"))
        Select Case intPno
            Case 1
                RadioButtonLB.Checked = True
            Case 2
                RadioButtonRB.Checked = True
            Case 3
                RadioButtonCB.Checked = True

            Case 4
                RadioButtonLT.Checked = True
            Case 5
                RadioButtonRT.Checked = True
            Case 6
                RadioButtonCT.Checked = True

            Case 7
                RadioButtonLM.Checked = True
            Case 8
                RadioButtonRM.Checked = True
            Case Else
                RadioButtonCM.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Validation runs X first, then Y. If both fail, the Y message overwrites the X one, so only
    ''' the Y message is shown. Nothing is drawn or saved unless every check passes.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click

        Dim msg As String = String.Empty

        If TextBoxX.Text = String.Empty Then
            msg = "長方形の幅(X)を入力してください"
        ElseIf CDbl(TextBoxX.Text) <= 0 Then
            msg = "長方形の幅(X)には 0 より大きな値を入力してください"
        ElseIf (intPno = 0 Or intPno = 3 Or intPno = 6) AndAlso TextBoxX2.Text = String.Empty And CheckBoxArea.Checked And RadioButtonAW.Checked Then
            msg = "長方形の中心からの距離(X)を入力してください"
        End If

        If TextBoxY.Text = String.Empty Then
            msg = "長方形の幅(Y)を入力してください"
        ElseIf CDbl(TextBoxY.Text) <= 0 Then
            msg = "長方形の幅(Y)には 0 より大きな値を入力してください"
        ElseIf (intPno = 0 Or 7 <= intPno) AndAlso TextBoxY2.Text = String.Empty And CheckBoxArea.Checked And RadioButtonAW.Checked Then
            msg = "長方形の中心からの距離(Y)を入力してください"
        End If

        If msg <> String.Empty Then
            Call SolneviaEditorInput.SolneviaMessage.InformationMessage(msg)
            Exit Sub
        End If

        ' Settings are saved once DrawRectan returns, even if no point was picked.
        Call DrawRectan()
        Call SaveInputData()
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Draws one rectangle per picked base point, in UCS, and repeats while CheckBoxDraw is
    ''' checked.
    ''' </summary>
    Private Sub DrawRectan()
        '    #############################################################################
        '    '関 数 名：DrawRectan
        '    '機    能：長方形を作図する
        '    #############################################################################

        Dim dblXX As Double = CDbl(TextBoxX.Text)
        Dim dblYY As Double = CDbl(TextBoxY.Text)

        Dim dblWx As Double = 0.0
        Dim dblWy As Double = 0.0

        Dim x As Double = 0.0
        Dim y As Double = 0.0

        Dim strLyr As String = ComboBoxLyr.Text

        Dim pt As New Autodesk.AutoCAD.Geometry.Point3d

        ' An empty offset box counts as 0. Points on the rectangle's left, right, top or bottom
        ' edges never read these offsets.
        If TextBoxX2.Text <> String.Empty Then dblWx = CDbl(TextBoxX2.Text)
        If TextBoxY2.Text <> String.Empty Then dblWy = CDbl(TextBoxY2.Text)

        '基点の入力
        While True
            ' A failed pick, for example when the user cancels, reports an error and ends the
            ' loop. Rectangles already drawn stay in place.
            If SolneviaEditorInput.SolneviaPrompt.GetPoint("基準点を指示", pt) = False Then 'pt取得
                SolneviaEditorInput.SolneviaMessage.ErrMessage("基準点の取得に失敗しました。")
                Exit While
            End If

            x = pt.X
            y = pt.Y

            ' Turns the picked point into the lower-left corner. Edge positions subtract the full
            ' width or height. Centre positions subtract the typed offset, not half the size. For
            ' example, width 100, height 40, offsets 50 and 30, point 0 picked at (200,0) gives a
            ' corner at (150,-30) and an opposite corner at (250,10).
            Select Case intPno

                Case 0  '中央
                    x = x - dblWx
                    y = y - dblWy

                Case 1  '左下
                    x = x
                    y = y

                Case 2  '右下
                    x = x - dblXX
                    y = y

                Case 3  '中下
                    x = x - dblWx
                    y = y

                Case 4  '左上
                    x = x
                    y = y - dblYY

                Case 5  '右上
                    x = x - dblXX
                    y = y - dblYY

                Case 6  '中上
                    x = x - dblWx
                    y = y - dblYY

                Case 7  '左中
                    x = x
                    y = y - dblWy

                Case 8  '右中
                    x = x - dblXX
                    y = y - dblWy
            End Select

            ' All four corners are first built in UCS, so the rectangle is square to the current
            ' UCS axes, and only then converted to WCS.
            Dim ptLeftBottom As New Autodesk.AutoCAD.Geometry.Point3d                       '回転後の左下座標
            Dim ptRightBottom As New Autodesk.AutoCAD.Geometry.Point3d                      '回転後の右下座標
            Dim ptRightTop As New Autodesk.AutoCAD.Geometry.Point3d                         '回転後の右上座標
            Dim ptLeftTop As New Autodesk.AutoCAD.Geometry.Point3d                          '回転後の左上座標
            Dim ptId1 As New Autodesk.AutoCAD.DatabaseServices.ObjectId                     '挿入オブジェクトID1
            Dim dblp As New Autodesk.AutoCAD.Geometry.Point2dCollection                     '2次多次元点格納配列

            ptLeftBottom = Tools.UcsToWcs(New Autodesk.AutoCAD.Geometry.Point3d(x, y, 0))
            ptRightBottom = Tools.UcsToWcs(New Autodesk.AutoCAD.Geometry.Point3d(x + dblXX, y, 0))
            ptRightTop = Tools.UcsToWcs(New Autodesk.AutoCAD.Geometry.Point3d(x + dblXX, y + dblYY, 0))
            ptLeftTop = Tools.UcsToWcs(New Autodesk.AutoCAD.Geometry.Point3d(x, y + dblYY, 0))

            ' Only X and Y of the converted corners are passed on, in the order lower-left,
            ' lower-right, upper-right, upper-left.
            dblp.Add(New Autodesk.AutoCAD.Geometry.Point2d(ptLeftBottom.X, ptLeftBottom.Y))
            dblp.Add(New Autodesk.AutoCAD.Geometry.Point2d(ptRightBottom.X, ptRightBottom.Y))
            dblp.Add(New Autodesk.AutoCAD.Geometry.Point2d(ptRightTop.X, ptRightTop.Y))
            dblp.Add(New Autodesk.AutoCAD.Geometry.Point2d(ptLeftTop.X, ptLeftTop.Y))

            ' The polyline is placed on the layer named in the combo box at the time of the call.
            ptId1 = IxveNia.SolneviaLibrary.SolneviaLibrary.SolneviaAddPolyline(dblp, True, strLyr, Nothing)

            '画面の再描画
            Autodesk.AutoCAD.ApplicationServices.Application.UpdateScreen()

            ' Without CheckBoxDraw the loop ends after one rectangle. With it, the same sizes and
            ' offsets are reused for every pick.
            If CheckBoxDraw.Checked = False Then Exit While
        End While
    End Sub

    ''' <summary>
    ''' Follows the current layer by reading the CLAYER system variable into the combo and locking
    ''' it. SaveInputData then stores the "CLAYER" marker instead of the layer name.
    ''' </summary>
    Private Sub CheckBoxLyr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxLyr.CheckedChanged
        If CheckBoxLyr.Checked = True Then
            ComboBoxLyr.Text = SysVar.SysVarString("CLAYER")
            ComboBoxLyr.Enabled = False
        Else
            ComboBoxLyr.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Rectangle mode lets the height and the Y offset be typed.
    ''' </summary>
    Private Sub RadioButtonRc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonRc.CheckedChanged
        If RadioButtonRc.Checked = True Then
            TextBoxY.Enabled = True
            TextBoxY2.Enabled = True
            TextBoxY2.TabStop = True
        End If
    End Sub

    ''' <summary>
    ''' Square mode locks the height. TextBoxX_TextChanged and TextBoxArea_TextChanged keep it equal
    ''' to the width.
    ''' </summary>
    Private Sub RadioButtonSq_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonSq.CheckedChanged
        If RadioButtonSq.Checked = True Then
            TextBoxY.Enabled = False
            TextBoxY2.Enabled = False
            TextBoxY2.TabStop = False
        End If
    End Sub

#End Region

#Region "基準点チェック関数"

    Private Sub RadioButtonCM_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonCM.CheckedChanged
        Call Change_Point()
    End Sub

    Private Sub RadioButtonLB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonLB.CheckedChanged
        Call Change_Point()
    End Sub

    Private Sub RadioButtonRB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonRB.CheckedChanged
        Call Change_Point()
    End Sub

    Private Sub RadioButtonCB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonCB.CheckedChanged
        Call Change_Point()
    End Sub

    Private Sub RadioButtonLT_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonLT.CheckedChanged
        Call Change_Point()
    End Sub

    Private Sub RadioButtonRT_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonRT.CheckedChanged
        Call Change_Point()
    End Sub

    Private Sub RadioButtonCT_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonCT.CheckedChanged
        Call Change_Point()
    End Sub

    Private Sub RadioButtonLM_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonLM.CheckedChanged
        Call Change_Point()
    End Sub

    Private Sub RadioButtonRM_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonRM.CheckedChanged
        Call Change_Point()
    End Sub

    ''' <summary>
    ''' Called from every base-point radio handler and when area mode is switched on, so the offset
    ''' boxes always match the selected point.
    ''' </summary>
    Private Sub Change_Point()

        If RadioButtonCM.Checked = True Then intPno = 0
        If RadioButtonLB.Checked = True Then intPno = 1
        If RadioButtonRB.Checked = True Then intPno = 2
        If RadioButtonCB.Checked = True Then intPno = 3

        If RadioButtonLT.Checked = True Then intPno = 4
        If RadioButtonRT.Checked = True Then intPno = 5
        If RadioButtonCT.Checked = True Then intPno = 6

        If RadioButtonLM.Checked = True Then intPno = 7
        If RadioButtonRM.Checked = True Then intPno = 8

        Dim bln1 As Boolean
        Dim bln2 As Boolean

        ' Moves Label1 to a fixed location for each point. bln1 is True when the point is on the
        ' left or right edge, so no X offset is needed. bln2 is True when the point is on the
        ' bottom or top edge, so no Y offset is needed.
        Select Case intPno
            Case 1
                Label1.Location = New System.Drawing.Point(58, 142)
                bln1 = True
                bln2 = True
            Case 2
                Label1.Location = New System.Drawing.Point(135, 142)
                bln1 = True
                bln2 = True
            Case 3
                Label1.Location = New System.Drawing.Point(92, 142)
                bln1 = False
                bln2 = True
            Case 4
                Label1.Location = New System.Drawing.Point(38, 66)
                bln1 = True
                bln2 = True
            Case 5
                Label1.Location = New System.Drawing.Point(135, 66)
                bln1 = True
                bln2 = True
            Case 6
                Label1.Location = New System.Drawing.Point(92, 66)
                bln1 = False
                bln2 = True
            Case 7
                Label1.Location = New System.Drawing.Point(38, 90)
                bln1 = True
                bln2 = False
            Case 8
                Label1.Location = New System.Drawing.Point(135, 90)
                bln1 = True
                bln2 = False
            Case Else
                Label1.Location = New System.Drawing.Point(92, 90)
                bln1 = False
                bln2 = False
        End Select

        ' The box value is stashed before clearing, and only while the box is still enabled, so
        ' clearing it twice does not overwrite the stash with an empty value. When the offset is
        ' needed again, the stashed value comes back into a box that was cleared; a box that is
        ' still in use keeps what was typed.
        If bln1 = True Then
            If TextBoxX2.Enabled = True Then
                If TextBoxX2.Text <> String.Empty Then dblXX = CDbl(TextBoxX2.Text)
                TextBoxX2.Text = ""
                TextBoxX2.Enabled = False
            End If
        Else
            If TextBoxX2.Enabled = False OrElse TextBoxX2.Text = String.Empty Then TextBoxX2.Text = dblXX.ToString
            TextBoxX2.Enabled = True
        End If

        If bln2 = True Then
            If TextBoxY2.Enabled = True Then
                If TextBoxY2.Text <> String.Empty Then dblYY = CDbl(TextBoxY2.Text)
                TextBoxY2.Text = ""
                TextBoxY2.Enabled = False
            End If
        Else
            If TextBoxY2.Enabled = False OrElse TextBoxY2.Text = String.Empty Then TextBoxY2.Text = dblYY.ToString
            TextBoxY2.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Area mode. Change_Point runs first, so its offset-box settings are applied before
    ''' Change_Area adjusts them.
    ''' </summary>
    Private Sub CheckBoxArea_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxArea.CheckedChanged
        If CheckBoxArea.Checked = True Then
            Call Change_Point()

            TextBoxArea.Enabled = True

            ' A square's width comes from the square root of the area, so the width box is locked
            ' and no entry mode applies.
            If RadioButtonSq.Checked = True Then
                TextBoxX.Enabled = False
            Else
                Call Change_Area()
                RadioButtonAW.Enabled = True
                RadioButtonAH.Enabled = True
            End If
        Else
            ' Leaving area mode unlocks the width. The height is unlocked only in rectangle mode.
            RadioButtonAW.Enabled = False
            RadioButtonAH.Enabled = False

            TextBoxArea.Enabled = False
            TextBoxX.Enabled = True
            If RadioButtonRc.Checked = True Then TextBoxY.Enabled = True
        End If
    End Sub

    Private Sub RadioButtonAW_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonAW.CheckedChanged
        Call Change_Area()
    End Sub

    Private Sub RadioButtonAH_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonAH.CheckedChanged
        Call Change_Area()
    End Sub

    ''' <summary>
    ''' Only acts in area mode. The typed side and its offset box are enabled, and the derived side
    ''' and its offset box are disabled. This also enables an offset box that Change_Point had
    ''' disabled.
    ''' </summary>
    Private Sub Change_Area()
        If CheckBoxArea.Checked = True Then
            If RadioButtonAW.Checked = True Then
                TextBoxX.Enabled = True
                TextBoxX2.Enabled = True
                TextBoxY.Enabled = False
                TextBoxY2.Enabled = False
            Else
                TextBoxX.Enabled = False
                TextBoxX2.Enabled = False
                TextBoxY.Enabled = True
                TextBoxY2.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' An empty box returns at once, which also ends the re-entry caused by clearing the box after
    ''' an invalid area.
    ''' </summary>
    Private Sub TextBoxArea_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxArea.TextChanged

        If TextBoxArea.Text = String.Empty Then Exit Sub

        ' This runs whenever the dialog is in square mode, even with area mode off. For example,
        ' area 400 sets X to 20, and TextBoxX_TextChanged then sets Y to 20.
        If RadioButtonSq.Checked = True Then
            TextBoxX.Text = Math.Sqrt(CDbl(TextBoxArea.Text)).ToString
        End If

        If CheckBoxArea.Checked = True Then
            Dim dblArea As Double = CDbl(TextBoxArea.Text)

            ' Zero or a negative area is rejected and the box is cleared, which runs this handler
            ' again and returns on the empty text.
            If dblArea <= 0 Then
                Call SolneviaEditorInput.SolneviaMessage.CriticalMessage("面積は0以上の値を入力してください。")
                TextBoxArea.Text = ""

            Else
                ' Width entry: Y is the area divided by X. For example, 1200 over 40 gives 30. The
                ' new Y fires TextBoxY_TextChanged, which only acts in height mode, so no loop
                ' forms.
                If RadioButtonAW.Checked = True AndAlso IsNumeric(TextBoxX.Text) AndAlso CDbl(TextBoxX.Text) > 0 Then
                    TextBoxY.Text = Format(dblArea / CDbl(TextBoxX.Text))
                End If

                ' Height entry: X is the area divided by Y. For example, 1200 over 24 gives 50.
                ' TextBoxX_TextChanged only recomputes in width mode, so X is not fed back.
                If RadioButtonAH.Checked = True AndAlso IsNumeric(TextBoxY.Text) AndAlso CDbl(TextBoxY.Text) > 0 Then
                    TextBoxX.Text = (dblArea / CDbl(TextBoxY.Text)).ToString
                End If
            End If
        End If

    End Sub

    Private Sub TextBoxX_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxX.TextChanged
        ' In width mode, editing X recomputes Y from the area. Otherwise a square copies X to Y.
        ' Nothing is worked out while the area or the width is no number (yet).
        If CheckBoxArea.Checked = True And RadioButtonAW.Checked = True Then
            If Not IsNumeric(TextBoxArea.Text) Then Exit Sub
            Dim dblArea As Double = CDbl(TextBoxArea.Text)

            If dblArea <= 0 Then
                Call SolneviaEditorInput.SolneviaMessage.CriticalMessage("面積は0以上の値を入力してください。")
                TextBoxArea.Text = ""
            Else
                ' A zero or non-numeric width leaves the height as it was rather than dividing.
                If IsNumeric(TextBoxX.Text) AndAlso CDbl(TextBoxX.Text) > 0 Then TextBoxY.Text = Format(dblArea / CDbl(TextBoxX.Text))
            End If
        Else
            If RadioButtonSq.Checked = True Then TextBoxY.Text = TextBoxX.Text
        End If
    End Sub

    ''' <summary>
    ''' The mirror of TextBoxX_TextChanged for height entry, with no square handling, because a
    ''' square never allows height entry.
    ''' </summary>
    Private Sub TextBoxY_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxY.TextChanged
        If CheckBoxArea.Checked = True And RadioButtonAH.Checked = True Then
            If Not IsNumeric(TextBoxArea.Text) Then Exit Sub
            Dim dblArea As Double = CDbl(TextBoxArea.Text)

            If dblArea <= 0 Then
                Call SolneviaEditorInput.SolneviaMessage.CriticalMessage("面積は0以上の値を入力してください。")
                TextBoxArea.Text = ""
            Else
                ' For example, area 1200 and Y 24 gives X 50.
                If IsNumeric(TextBoxY.Text) AndAlso CDbl(TextBoxY.Text) > 0 Then TextBoxX.Text = (dblArea / CDbl(TextBoxY.Text)).ToString
            End If
        End If
    End Sub
#End Region

#Region "設定ファイルへの書込み"

    ''' <summary>
    ''' Called only after a drawing pass. FrmRectan_Load reads the same keys back on the next open.
    ''' </summary>
    Private Sub SaveInputData()

        '幅を保存
        AcadReg.SetEnvA("Rectan_X", TextBoxX.Text)
        '高さを保存
        AcadReg.SetEnvA("Rectan_Y", TextBoxY.Text)

        ' A cleared offset box keeps the stashed value, so a disabled box does not wipe the
        ' remembered offset.
        If TextBoxX2.Text <> String.Empty Then dblXX = CDbl(TextBoxX2.Text)
        If TextBoxY2.Text <> String.Empty Then dblYY = CDbl(TextBoxY2.Text)

        '中心からのＸ座標を保存
        AcadReg.SetEnvA("Rectan_X2", dblXX.ToString)
        '中心からのＹ座標を保存
        AcadReg.SetEnvA("Rectan_Y2", dblYY.ToString)

        '画層を保存
        If Me.CheckBoxLyr.Checked = True Then
            ' The marker makes the next open follow whatever layer is current then, rather than a
            ' fixed name.
            AcadReg.SetEnvA("Rectan_Layer1", "CLAYER")
        Else
            AcadReg.SetEnvA("Rectan_Layer1", ComboBoxLyr.Text)
        End If

        ' Saved as a number, which FrmRectan_Load maps back to a radio button.
        AcadReg.SetEnvA("Rectan_Pno", intPno.ToString)

    End Sub
#End Region


End Class
