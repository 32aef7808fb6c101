' A stamp dialog for AutoCAD that places one chosen template text at each point the user picks.
' The template list comes from a text data file: a built-in DRAWING.DAT or KENTIKU.DAT, or a user
' file. The user can append the current text to that file or remove it. FrmStamp_Load fills the
' layer and style lists and restores the last inputs from AcadReg. ButtonOK_Click checks the
' inputs, then calls DrawingText and finally SaveInputData, which writes back the keys that the
' load step and TypeChanged read. Option Compare Text makes every = and <> string test here
' case-insensitive, so a stored "true" still matches "True".
Option Compare Text

Imports System
Imports System.Collections
Imports System.Runtime.InteropServices
Imports System.Text
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.Interop
Imports System.IO

Imports IxveNia.SolneviaEditorInput
Imports IxveNia

Public Class FrmStamp
#Region "定数"
    Private Const DRAWING_DAT_FILE As String = "DRAWING.DAT" '図面表題欄データファイル
    Private Const KENTIKU_DAT_FILE As String = "KENTIKU.DAT" '建築表題欄データファイル
    Private Const USER_DAT_FILE As String = "USER.DAT"       'ユーザー表題欄データファイル
#End Region
    ''' <summary>
    ''' Shared store for the StampHight, StampLayer, StampLine, StampPonit and StampType keys,
    ''' written by SaveInputData and read back in FrmStamp_Load and TypeChanged.
    ''' </summary>
    Private AcadReg As adds.AcadRegistry = adds.AcadRegistry.GetInstance() 'レジストリ

    'フォームロード時の処理
    Private Sub FrmStamp_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            Dim layers As ArrayList = Nothing
            ' When getLayerNames fails, the list falls back to the current layer alone, so the
            ' combo is never left empty.
            If adds.Tools.getLayerNames(layers) = True Then
                For Each tItem As String In layers
                    ComboBoxLyr.Items.Add(tItem)
                Next
            Else
                ComboBoxLyr.Items.Add(adds.SysVar.SysVarString("CLAYER"))
            End If
            ' The current layer is shown first and is then overridden below by the saved
            ' StampLayer when one exists. The style combo has no saved value and stays on
            ' TEXTSTYLE.
            ComboBoxLyr.Text = adds.SysVar.SysVarString("CLAYER")

            Dim styleNames As ArrayList = Nothing
            If adds.Tools.getTextStyleNames(styleNames) = True Then
                For Each tItem As String In styleNames
                    ComboBoxStyle.Items.Add(tItem)
                Next
            Else
                ComboBoxStyle.Items.Add(adds.SysVar.SysVarString("TEXTSTYLE"))
            End If
            ComboBoxStyle.Text = adds.SysVar.SysVarString("TEXTSTYLE")

            ' An empty value means no earlier run saved a height, so the designer's default text
            ' stays in place.
            Dim strHight As String = AcadReg.GetEnvA("StampHight")
            If strHight <> String.Empty Then
                TextBoxH.Text = strHight
            End If

            Dim strLayer As String = AcadReg.GetEnvA("StampLayer")
            If strLayer <> String.Empty Then
                ComboBoxLyr.Text = strLayer
            End If

            Dim strLine As String = AcadReg.GetEnvA("StampLine")
            If strLine <> String.Empty Then
                ' Only "True" checks the box. "False", or any other saved text, leaves the box as
                ' the designer set it.
                If strLine = "True" Then
                    CheckBoxLine.Checked = True
                End If
            End If

            Dim ponitName As String = AcadReg.GetEnvA("StampPonit")
            If ponitName <> String.Empty Then
                ' These case strings must match the names that SaveInputData writes for
                ' StampPonit. An unknown name leaves the default justification button checked.
                Select Case ponitName
                    Case "RadioButtonTL"
                        RadioButtonTL.Checked = True
                    Case "RadioButtonTC"
                        RadioButtonTC.Checked = True
                    Case "RadioButtonTR"
                        RadioButtonTR.Checked = True
                    Case "RadioButtonML"
                        RadioButtonML.Checked = True
                    Case "RadioButtonMC"
                        RadioButtonMC.Checked = True
                    Case "RadioButtonMR"
                        RadioButtonMR.Checked = True
                    Case "RadioButtonBL"
                        RadioButtonBL.Checked = True
                    Case "RadioButtonBC"
                        RadioButtonBC.Checked = True
                    Case "RadioButtonBR"
                        RadioButtonBR.Checked = True
                    Case Else
                End Select
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    'OK ボタンのクリック処理
    Private Sub ButtonOK_Click(sender As System.Object, e As System.EventArgs) Handles ButtonOK.Click
        ' The height must be a number greater than zero.
        If Not IsNumeric(TextBoxH.Text) OrElse CDbl(TextBoxH.Text) <= 0.0 Then
            SolneviaMessage.CriticalMessage("文字高さは 0 より大きい数字を入れてください")
            Return
        End If

        If ComboBoxText.Text = String.Empty Then
            SolneviaMessage.CriticalMessage("記入文字を選択してください")
            Return
        End If

        ' The form is hidden before drawing so that the point prompts can be answered in the
        ' drawing window. SaveInputData runs only after the pick loop in DrawingText ends.
        Me.Hide()
        DrawingText()   '文字列作図
        SaveInputData() 'レジストリ保存
    End Sub

    'キャンセルボタンのクリック処理
    Private Sub ButtonCancel_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    'データファイル[参照]ボタンのクリック処理
    Private Sub ButtonRef_Click(sender As Object, e As System.EventArgs) Handles ButtonRef.Click
        Dim OLDfilename As String = TextBoxDfile.Text

        With OpenFileDialog1
            .Filter = "データ (*.dat)|*.dat"
            .Title = "データファイルを選択"
            .CheckFileExists = True

            ' On Cancel the text box keeps its old value, so the comparison below finds no change
            ' and the template list is not reloaded.
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                If Len(.FileName) = 0 Then
                    Call SolneviaMessage.CriticalMessage("データファイル名の取得に失敗しました。")
                    Exit Sub
                Else
                    TextBoxDfile.Text = .FileName
                End If
            End If
        End With

        ' The list is reloaded only when a new, non-empty file name was chosen.
        If (TextBoxDfile.Text = OLDfilename) Or (TextBoxDfile.Text = String.Empty) Then
        Else
            Call DataFileChanged(TextBoxDfile.Text)
        End If
    End Sub

    'データ登録[登録]ボタンのクリック処理
    Private Sub ButtonSave_Click(sender As Object, e As System.EventArgs) Handles ButtonSave.Click
        Dim strCombo As String = ComboBoxText.Text
        Dim strFname As String = TextBoxDfile.Text
        Dim strPath As String = adds.Tools.FindFile(strFname)    'データファイルパス

        'コンボボックスに追加（とりあえず）
        ComboBoxText.Items.Add(strCombo)
        If strPath <> String.Empty Then
            Dim fileSt As Boolean

            ' The text is appended only when CheckTextData returns False for this file, which
            ' keeps repeat clicks from appending the same line again.
            fileSt = adds.Tools.CheckTextData(strPath, strCombo)
            If fileSt = False Then
                Dim sw As StreamWriter = Nothing
                Try
                    If strPath <> String.Empty Then
                        ' Append mode with the system default ANSI encoding adds one line at the
                        ' end of the file. The Finally block closes the writer even when the write
                        ' throws.
                        sw = New StreamWriter(strPath, True, System.Text.Encoding.Default)
                        sw.WriteLine(strCombo)
                        sw.Flush()
                    Else
                    End If
                Catch ex As System.Exception
                    IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "データファイルへの保存に失敗しました")
                Finally
                    If sw IsNot Nothing Then
                        sw.Close()
                    End If
                End Try
            End If
        End If
    End Sub

    'データ削除[削除]ボタンのクリック処理
    Private Sub ButtonDel_Click(sender As System.Object, e As System.EventArgs) Handles ButtonDel.Click
        Dim strFname As String = TextBoxDfile.Text
        Dim strPath As String = adds.Tools.FindFile(strFname)    'データファイルパス
        Dim strCombo As String = ComboBoxText.Text

        'コンボボックスで削除
        ComboBoxText.Items.Remove(strCombo)
        If ComboBoxText.Items.Count > 0 Then
            ComboBoxText.SelectedIndex = 0
        End If

        If strPath <> String.Empty Then
            Dim fileSt As Boolean
            fileSt = adds.Tools.CheckTextData(strPath, strCombo)
            ' The whole file is rewritten, not appended, from the items left in the combo. It is
            ' written only when CheckTextData returns True, so the file afterwards matches the
            ' list as it now stands.
            If fileSt Then
                Dim sw As StreamWriter = Nothing
                Try
                    sw = New StreamWriter(strPath, False, System.Text.Encoding.Default)
                    For Each tItem As String In ComboBoxText.Items
                        sw.WriteLine(tItem)
                    Next
                    sw.Flush()
                Catch ex As System.Exception
                    IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "データファイルの書込みに失敗しました")
                Finally
                    If sw IsNot Nothing Then sw.Close()
                End Try
            Else
            End If
        End If
    End Sub

    'CheckBox 値が変わった場合に発生
    Private Sub CheckBoxLyr_CheckedChanged(sender As Object, e As System.EventArgs) Handles CheckBoxLyr.CheckedChanged
        ' While checked, the layer is pinned to the current CLAYER and the user cannot edit it.
        ' Unchecking re-enables the combo but keeps that value.
        If CheckBoxLyr.Checked = True Then
            Dim layName As String = adds.SysVar.SysVarString("CLAYER")
            ComboBoxLyr.Text = layName
            ComboBoxLyr.Enabled = False
        Else
            ComboBoxLyr.Enabled = True
        End If
    End Sub

    ' *****************************************************************************
    ' * Summary      : 文字列作図
    ' * Remarks      : 文字列作図
    ' * Parameters   : なし
    ' * Returns      : なし
    ' *****************************************************************************
    Private Sub DrawingText()
        Dim strText As String = ComboBoxText.Text
        Dim tHight As Double = CDbl(TextBoxH.Text)
        Dim strStyle As String = ComboBoxStyle.Text
        ' Nothing gives both enums their zero value. If no justification button is checked,
        ' GetTextJustify is never called and these zero modes are used.
        Dim vertMode As TextVerticalMode = Nothing
        Dim horzMode As TextHorizontalMode = Nothing
        Dim strLayer As String = ComboBoxLyr.Text

        If RadioButtonTL.Checked = True Then
            adds.Tools.GetTextJustify("TL", vertMode, horzMode)
        ElseIf RadioButtonTC.Checked = True Then
            adds.Tools.GetTextJustify("TC", vertMode, horzMode)
        ElseIf RadioButtonTR.Checked = True Then
            adds.Tools.GetTextJustify("TR", vertMode, horzMode)
        ElseIf RadioButtonML.Checked = True Then
            adds.Tools.GetTextJustify("ML", vertMode, horzMode)
        ElseIf RadioButtonMC.Checked = True Then
            adds.Tools.GetTextJustify("MC", vertMode, horzMode)
        ElseIf RadioButtonMR.Checked = True Then
            adds.Tools.GetTextJustify("MR", vertMode, horzMode)
        ElseIf RadioButtonBL.Checked = True Then
            adds.Tools.GetTextJustify("BL", vertMode, horzMode)
        ElseIf RadioButtonBC.Checked = True Then
            adds.Tools.GetTextJustify("BC", vertMode, horzMode)
        ElseIf RadioButtonBR.Checked = True Then
            adds.Tools.GetTextJustify("BR", vertMode, horzMode)
        End If

        'アンダーライン 
        If CheckBoxLine.Checked = True Then
            ' %%U is the AutoCAD text control code that turns on underlining for the text after
            ' it.
            strText = "%%U" & strText
        End If

        Dim pt As Point3d = Nothing
        ' The loop keeps placing a copy of the same text at each point picked. It ends only when
        ' GetPoint returns False, such as when the prompt is cancelled.
        Do Until False
            ' 文字列の挿入位置
            If SolneviaPrompt.GetPoint("文字挿入位置を指示", pt) = True Then
                'UCSをWCSに変換
                pt = adds.Tools.UcsToWcs(pt)

                'テキスト回転角度の計算
                Dim ang As Double
                ' ptArray holds the same WCS insertion point as separate X, Y and Z values, passed
                ' next to pt.
                Dim ptArray(2) As Double
                ptArray(0) = pt.X
                ptArray(1) = pt.Y
                ptArray(2) = pt.Z
                ' Mapping the UCS origin and the UCS unit X point into WCS gives the UCS X
                ' direction in world terms. For example, a UCS rotated 90 degrees about Z maps
                ' them to points whose difference is (0,1), so vec.Angle is π/2 and the text
                ' follows the UCS.
                Dim stp1 As Point3d = New Point3d(0, 0, 0)
                Dim lastPt01 As Point3d = adds.Tools.UcsToWcs(stp1)
                Dim stp2 As Point3d = New Point3d(1, 0, 0)
                Dim lastPt02 As Point3d = adds.Tools.UcsToWcs(stp2)

                Dim vec As New Vector2d(lastPt02.X - lastPt01.X, lastPt02.Y - lastPt01.Y)
                ang = vec.Angle


                Dim ano As AnnotativeStates
                ano = AnnotativeStates.False
                ' When the Dimanno system variable is 1, the text gets NotApplicable instead of
                ' False for its annotative state.
                If adds.SysVar.SysVarInteger("Dimanno") = 1 Then ano = AnnotativeStates.NotApplicable

                ' The height from the text box is multiplied by Dimscale_Set(). For example, a
                ' height of 2.5 with a factor of 100 gives text 250 units tall.
                SolneviaLibrary.SolneviaLibrary.SolneviaAddText(pt, strText, tHight * Dimscale_Set(), ang, strLayer, strStyle, vertMode, horzMode, ptArray, ano, adds.Tools.IsPaperSpace, LineWeight.ByLayer, Nothing, 1)
            Else
                SolneviaMessage.AcadMessage("スタンプを終了")
                Exit Do
            End If
        Loop

    End Sub

    ''' <summary>
    ''' CheckedChanged also fires on the button being cleared, so the Checked guard makes
    ''' TypeChanged run once per switch, for the newly chosen type.
    ''' </summary>
    Private Sub TypeDrawing_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles TypeDrawing.CheckedChanged
        If TypeDrawing.Checked = True Then
            Call TypeChanged()
        End If
    End Sub

    Private Sub TypeKentiku_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles TypeKentiku.CheckedChanged
        If TypeKentiku.Checked = True Then
            Call TypeChanged()
        End If
    End Sub

    Private Sub TypeUser_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles TypeUser.CheckedChanged
        If TypeUser.Checked = True Then
            Call TypeChanged()
        End If
    End Sub

    ''' <summary>
    ''' Sets whether the file field can be edited, picks the data file for the selected type, shows
    ''' its located path and reloads the template list from it.
    ''' </summary>
    Private Sub TypeChanged()
        Dim strFname As String = String.Empty
        If TypeUser.Checked = True Then
            '[ユーザー]を選択
            TextBoxDfile.Enabled = True 'データファイル名[TextBox入力]有効化
            ButtonRef.Enabled = True    'データファイル[参照]ボタン有効化
            strFname = adds.Tools.FindFile(USER_DAT_FILE)  'ファイル名をセット

            ' A StampType saved by SaveInputData is the user file path, unless the last run used a
            ' built-in type. The built-in names are skipped here so that choosing User does not
            ' reopen DRAWING.DAT or KENTIKU.DAT.
            Dim strType As String = AcadReg.GetEnvA("StampType") 'レジストリ

            If strType <> String.Empty Then
                If strType <> DRAWING_DAT_FILE And strType <> KENTIKU_DAT_FILE Then
                    strFname = adds.Tools.FindFile(strType)
                End If
            End If
        Else
            '[一般][建築]のどちらか
            TextBoxDfile.Enabled = False
            ButtonRef.Enabled = False   'データファイル[参照]ボタン無効化
            If TypeDrawing.Checked = True Then
                strFname = DRAWING_DAT_FILE
            ElseIf TypeKentiku.Checked = True Then
                strFname = KENTIKU_DAT_FILE
            Else
            End If
        End If

        ' The text box shows the path that FindFile resolved, while DataFileChanged is given
        ' strFname itself.
        TextBoxDfile.Text = adds.Tools.FindFile(strFname)    'ファイル名をセット
        Call DataFileChanged(strFname)   'データをコンボボックスにセット
    End Sub
    '***************************************************************************************************
    ' *   機能：データファイル名称を変更 (ユーザー選択時の TextBox の処理)
    ' * 引数1：ファイル名称
    ' *   説明：データファイル名称を変更。変更に際しテンプレート文字列の更新を行う
    '****************************************************************************************************
    Private Sub DataFileChanged(strFname As String)
        ' The list is cleared first, so after a failed read it stays empty rather than keeping the
        ' previous file's entries.
        ComboBoxText.Items.Clear()
        Try
            '//--------------------------------------------------------------------------------
            '// コンボボックスにテンプレートt文字列をセット
            '// 説明：データファイルのデータをコンボボックスにセット
            '//--------------------------------------------------------------------------------
            Dim gData As ArrayList = Nothing
            If adds.Tools.readTxtFile(strFname, gData) = True Then
                For Each gItem As String In gData
                    ComboBoxText.Items.Add(gItem)
                Next
                ' If the file is read but has no lines, selecting index 0 throws. That exception
                ' is caught below and reported as a read failure.
                ComboBoxText.SelectedIndex = 0  '先頭のものを選択状態に
            Else
                SolneviaMessage.ErrMessage("データファイルの読込みに失敗しました")
            End If
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage(ex, "データファイルの読込みに失敗しました")
        End Try
    End Sub

    ''' <summary>
    ''' Stores the current inputs under the keys read back by FrmStamp_Load and TypeChanged. It is
    ''' called only after drawing ends from ButtonOK_Click, so a cancelled dialog saves nothing.
    ''' </summary>
    Private Sub SaveInputData()
        '種類
        Dim strType As String = String.Empty
        If TypeDrawing.Checked = True Then
            strType = DRAWING_DAT_FILE
        ElseIf TypeKentiku.Checked = True Then
            strType = KENTIKU_DAT_FILE
        ElseIf TypeUser.Checked = True Then
            ' For a user file, the full text of the path field is stored, so TypeChanged can
            ' reopen that file next time.
            strType = TextBoxDfile.Text
        Else
        End If
        AcadReg.SetEnvA("StampType", strType)

        '文字高さ
        AcadReg.SetEnvA("StampHight", TextBoxH.Text)

        '画層
        AcadReg.SetEnvA("StampLayer", ComboBoxLyr.Text)

        'アンダーライン 
        Dim strLine As String = String.Empty
        ' The flag is written as the literal "True" or "False", matching the check in
        ' FrmStamp_Load.
        If CheckBoxLine.Checked = True Then
            strLine = "True"
        Else
            strLine = "False"
        End If
        AcadReg.SetEnvA("StampLine", strLine)

        'ポイントラジオボタン
        Dim ponitName As String = String.Empty
        If RadioButtonTL.Checked = True Then
            ponitName = "RadioButtonTL"
        ElseIf RadioButtonTC.Checked = True Then
            ponitName = "RadioButtonTC"
        ElseIf RadioButtonTR.Checked = True Then
            ponitName = "RadioButtonTR"
        ElseIf RadioButtonML.Checked = True Then
            ponitName = "RadioButtonML"
        ElseIf RadioButtonMC.Checked = True Then
            ponitName = "RadioButtonMC"
        ElseIf RadioButtonMR.Checked = True Then
            ponitName = "RadioButtonMR"
        ElseIf RadioButtonBL.Checked = True Then
            ponitName = "RadioButtonBL"
        ElseIf RadioButtonBC.Checked = True Then
            ponitName = "RadioButtonBC"
        ElseIf RadioButtonBR.Checked = True Then
            ponitName = "RadioButtonBR"
        End If
        ' If no justification button is checked, an empty string is stored, and FrmStamp_Load
        ' skips empty values.
        AcadReg.SetEnvA("StampPonit", ponitName)
    End Sub

End Class
