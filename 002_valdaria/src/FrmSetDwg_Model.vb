' Drives a model-space drawing setup dialog for AutoCAD. On load it reads the current limits,
' scale, text height, line type scale, styles, layers and background color into the controls; on
' OK it validates them and writes them back as system variables, registry values, layers and an
' optional sheet frame. The unit scale in TextBoxScale is the hub: it multiplies paper size,
' margins, text height and line type scale, and it becomes the limits and either DIMSCALE or an
' annotation scale. Change handlers keep the paper size, orientation, scale and text height boxes
' in step, and blnTxtBoxChange suspends automatic orientation switching while code rewrites the
' size boxes. OK applies the background color, then the layer registry settings, then SetDrawing,
' between StartUndoMark and EndUndoMark.
Option Compare Text
Option Strict Off
Option Explicit On

Imports IxveNia.SolneviaEditorInput.SolneviaMessage
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Interop.Common
Imports System.Math
Imports System.IO
Imports IxveNia.SolneviaLibrary.SolneviaLibrary
Imports adds
Imports adds.SysVar
Imports adds.Tools
Imports adds.Xdata
Imports adds.Annotation

Public Class FrmSetDwg_Model
    '
    ' モデル－図面設定
    '
    Private Const dblMrgX As Double = 17, dblMrgY As Double = 12
    ''' <summary>
    ''' dblLTScl holds the line type scale per unit of drawing scale. Load replaces the 0.5 default
    ''' with LTSCALE divided by the scale, and the scale handlers multiply it back, so 0.5 at scale
    ''' 50 gives 25. dblTextSize is the paper text height that TextBoxScale_Validated restores
    ''' whenever a scale is typed.
    ''' </summary>
    Private dblLTScl As Double = 0.5, dblTextSize As Double = 2.5
    ''' <summary>
    ''' Labels for ComboSize. Indices 0 to 4 match the Case values in
    ''' ComboSize_SelectedIndexChanged, and index 5 is the user size label used for any other width
    ''' and height.
    ''' </summary>
    Private PaperSize(5) As String
    ''' <summary>
    ''' Annotation scales of the drawing, in reversed order. Item i of ComboScale is ScaleList(i),
    ''' and the custom entry sits at index ScaleList.Count.
    ''' </summary>
    Private ScaleList As List(Of AnnotationScale)
    ''' <summary>
    ''' True only after CheckSize has lined up the width and height boxes with the orientation.
    ''' While it is False, the TextChanged handlers of those boxes leave the orientation buttons
    ''' alone, so code can rewrite the boxes without flipping the orientation.
    ''' </summary>
    Private blnTxtBoxChange As Boolean
    ''' <summary>
    ''' Reads and writes the SUNPO, MOJI and Waku layer settings that Get_LayerName and
    ''' Set_LayerName share.
    ''' </summary>
    Private AcadReg As adds.AcadRegistry = adds.AcadRegistry.GetInstance

    '
    ' フォームイベントプロシージャ
    '
    Private Sub SetDwg_Model_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim dblLmMax As Double, dblLmMin As Double, dblLTScale As Double, dblCurTextsize As Double, lngDimmax As Integer
        Dim bMchPt As Point2d, sMchPt As Point2d, dblMchW As Double, dblMchH As Double, dblScale As Double
        Dim dblScaleBk As Double, lngPaperMaxH As Integer, lngPaperMaxW As Integer, paperCurrentH As String
        Dim PStyleNames(3) As String
        Dim i As Integer

        ' The steps fill controls that later steps and the change handlers read, so their order
        ' matters: styles first, then the scale, then paper size and heights, and CheckSize last,
        ' once the width and height boxes hold their values. Any exception not caught by an inner
        ' block stops the rest of the load and is reported once.
        Try
            ' 寸法スタイルの取得
            Get_DimStyle()

            ' 文字スタイルの取得
            Get_TextStyle()

            ' 表スタイルの取得
            Get_TableStyle()

            'マルチ引出線スタイルの取得
            Dim MLeaderStyleNames As ArrayList = Nothing
            ' When the names cannot be read, the multileader list falls back to the current
            ' CMLEADERSTYLE alone, so the combo still holds the style it is set to just below.
            If adds.Tools.getMLeaderStyleNames(MLeaderStyleNames) Then
                For Each strName As String In MLeaderStyleNames
                    ComboBoxMLdr.Items.Add(strName)
                Next strName
            Else
                ComboBoxMLdr.Items.Add(SysVar.SysVarString("CMLEADERSTYLE"))
            End If
            ComboBoxMLdr.Text = SysVar.SysVarString("CMLEADERSTYLE")

            ' 現在の図面情報の取得
            bMchPt = SysVar.SysVarPoint2d("LimMin")
            ' LIMMIN and LIMMAX give the drawing extent in drawing units; dividing that extent by
            ' the scale later recovers the paper size.
            sMchPt = SysVar.SysVarPoint2d("LimMax")
            dblLTScale = SysVar.SysVarDouble("LtScale")
            dblCurTextsize = SysVar.SysVarDouble("Textsize")
            ' A DIMASSOC value of 2 ticks CheckBoxDimAS further down, and SetDrawing writes 2 or 1
            ' back from that box.
            lngDimmax = SysVar.SysVarInteger("Dimassoc")

            Dim AnnoFlg As Boolean = False
            ' With annotative dimensions, the unit scale is the inverse of the current annotation
            ' scale value, so 0.02 gives 50. Otherwise DIMSCALE is taken as the scale. AnnoFlg
            ' decides below whether the scale list is matched by name or by drawing units.
            If SysVar.SysVarInteger("Dimanno") = 1 Then
                dblScale = 1 / adds.Annotation.CannoScaleValue
                CheckBoxAnno.Checked = True
                LabelScale.Text = "注釈尺度"
                AnnoFlg = True
            Else
                dblScale = SysVar.SysVarDouble("DimScale")
                CheckBoxAnno.Checked = False
            End If
            dblScaleBk = dblScale

            ' A zero scale is treated as 1, so the divisions below never divide by zero.
            ' dblScaleBk keeps the value from before this substitution.
            If dblScale = 0 Then
                dblScale = 1
            End If
            ' Line type scale per unit of scale: LTSCALE 25 at scale 50 gives 0.5. The scale
            ' handlers multiply it back to refill TextBoxLTScale.
            dblLTScl = dblLTScale / dblScale

            ' 用紙サイズの取得
            PaperSize(0) = "A0  1191×841 mm"
            PaperSize(1) = "A1  841×594 mm"
            PaperSize(2) = "A2  594×420 mm"
            PaperSize(3) = "A3  420×297 mm"
            PaperSize(4) = "A4  297×210 mm"
            PaperSize(5) = "ユーザサイズ"
            For i = 0 To 5
                ComboSize.Items.Add(PaperSize(i))
            Next i


            ' 図面範囲の取得
            Try
                ' Limits from (0,0) to (59550,42050) at scale 50 give 1191 by 841, which the
                ' comparison below recognises as A0 with OptionButtonH.
                dblMchW = (sMchPt.X - bMchPt.X) / dblScale
                dblMchH = (sMchPt.Y - bMchPt.Y) / dblScale
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMessage(ex, "図面範囲 を得ることができません")
            Catch ex As System.Exception
                ErrMessage("図面範囲 を得ることができません")
            End Try

            ' 尺度の追加
            ScaleList = adds.Annotation.ListAnnoScales

            ' Reversing the list fixes the order shown in ComboScale. CnvScaleIndex records the
            ' entry that matches the drawing, by name when annotative and by drawing units
            ' otherwise; when several entries match, the last one wins.
            ScaleList.Reverse()
            ' CannoScale is read even for a drawing that is not annotative, but its name is
            ' compared only when AnnoFlg is set.
            Dim AnnoScale As AnnotationScale = adds.Annotation.CannoScale
            Dim CnvScaleIndex As Integer = -1
            i = 0
            For Each oScale As AnnotationScale In ScaleList
                ComboScale.Items.Add(oScale.Name)
                If AnnoFlg Then
                    If oScale.Name = AnnoScale.Name Then
                        CnvScaleIndex = i
                    End If
                Else
                    If oScale.DrawingUnits = dblScale Then
                        CnvScaleIndex = i
                    End If
                End If
                i = i + 1
            Next

            ' The custom entry goes last, at index ScaleList.Count. It is selected first, so a
            ' drawing whose scale matches no list entry shows カスタム. Setting SelectedIndex raises
            ' ComboScale_SelectedIndexChanged, which may rewrite TextBoxScale and the text height
            ' boxes.
            ComboScale.Items.Add("カスタム")
            ComboScale.SelectedIndex = ScaleList.Count
            If CnvScaleIndex > -1 Then
                ComboScale.SelectedIndex = CnvScaleIndex
            End If

            ' Writing the drawing's own scale after the selection overrides whatever the selection
            ' handler put in TextBoxScale. dblScale is then read back from the box.
            TextBoxScale.Text = dblScale.ToString
            dblScale = CDbl(TextBoxScale.Text)

            Try

                ' A paper size is recognised only when width and height match a standard size
                ' exactly. Swapped values pick the same size with OptionButtonV, and anything else
                ' becomes the user size with the raw numbers in the boxes. Checking an orientation
                ' button raises its CheckedChanged handler.
                If dblMchW = 1191 And dblMchH = 841 Then
                    ComboSize.Text = PaperSize(0)
                    OptionButtonH.Checked = True

                ElseIf dblMchW = 841 And dblMchH = 594 Then
                    ComboSize.Text = PaperSize(1)
                    OptionButtonH.Checked = True

                ElseIf dblMchW = 594 And dblMchH = 420 Then
                    ComboSize.Text = PaperSize(2)
                    OptionButtonH.Checked = True

                ElseIf dblMchW = 420 And dblMchH = 297 Then
                    ComboSize.Text = PaperSize(3)
                    OptionButtonH.Checked = True

                ElseIf dblMchW = 297 And dblMchH = 210 Then
                    ComboSize.Text = PaperSize(4)
                    OptionButtonH.Checked = True

                ElseIf dblMchW = 841 And dblMchH = 1191 Then
                    ComboSize.Text = PaperSize(0)
                    OptionButtonV.Checked = True

                ElseIf dblMchW = 594 And dblMchH = 841 Then
                    ComboSize.Text = PaperSize(1)
                    OptionButtonV.Checked = True

                ElseIf dblMchW = 420 And dblMchH = 594 Then
                    ComboSize.Text = PaperSize(2)
                    OptionButtonV.Checked = True

                ElseIf dblMchW = 297 And dblMchH = 420 Then
                    ComboSize.Text = PaperSize(3)
                    OptionButtonV.Checked = True

                ElseIf dblMchW = 210 And dblMchH = 297 Then
                    ComboSize.Text = PaperSize(4)
                    OptionButtonV.Checked = True

                Else
                    Try
                        ComboSize.Text = PaperSize(5)
                        TextBoxW.Text = dblMchW.ToString
                        TextBoxH.Text = dblMchH.ToString
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        ErrMessage(ex, "現在の用紙設定を得ることができません")
                    Catch ex As System.Exception
                        ErrMessage("現在の用紙設定を得ることができません")
                    End Try
                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMessage(ex, "現在の用紙サイズを得ることができません")
            Catch ex As System.Exception
                ErrMessage("現在の用紙サイズを得ることができません")
            End Try

            ' 全体の尺度値にあわせる
            Try
                ' USERR5 stores the line type scale per unit of scale, the same ratio as dblLTScl,
                ' while the box shows the raw LTSCALE.
                SysVar.SysVarDouble("UserR5") = dblLTScale / dblScale
                TextBoxLTScale.Text = dblLTScale.ToString
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMessage(ex, "LTSCALE を得ることができません")
            Catch ex As System.Exception
                ErrMessage("LTSCALE を得ることができません")
            End Try
            Try
                ' USERR4 keeps the paper text height. Annotative text stores TEXTSIZE as it is;
                ' otherwise TEXTSIZE is divided by the scale, so 125 at 50 gives 2.5.
                ' TextBoxTextsizeVar shows the raw TEXTSIZE.
                If SysVar.SysVarInteger("Dimanno") = 1 Then
                    SysVar.SysVarDouble("UserR4") = dblCurTextsize
                Else
                    SysVar.SysVarDouble("UserR4") = dblCurTextsize / dblScale
                End If

                TextBoxTextsize.Text = SysVar.SysVarDouble("UserR4").ToString
                TextBoxTextsizeVar.Text = dblCurTextsize.ToString
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMessage(ex, "TEXTSIZE を得ることができません")
            Catch ex As System.Exception
                ErrMessage("TEXTSIZE を得ることができません")
            End Try

            If lngDimmax = 2 Then
                CheckBoxDimAS.Checked = True
            End If

            ' 基点
            PStyleNames(0) = "左下"
            ' SetDrawing compares ComboBase.Text with these four labels to decide which limit
            ' corner receives the frame block; 左下 is the default selection.
            PStyleNames(1) = "右下"
            PStyleNames(2) = "左上"
            PStyleNames(3) = "右上"
            For i = 0 To 3
                ComboBase.Items.Add(PStyleNames(i))
            Next i
            ComboBase.SelectedIndex = 0

            ' 背景色の取得
            ComboBoxColor.Items.Add("黒")
            ' These labels must match those in Get_ModelBackgrndColor and Set_ModelBackgrndColor,
            ' which map each one to a fixed color value.
            ComboBoxColor.Items.Add("グレー")
            ComboBoxColor.Items.Add("白")
            ComboBoxColor.Items.Add("254,252,240")
            ' Selects the label that matches the current model background, or sets its text to
            ' その他.
            Get_ModelBackgrndColor()

            ' 画層名を得る
            Get_LayerName()

            ' 座標の設定
            CheckSize()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ErrMessage(ex, "現在の図面情報の読み込みに失敗しました")
        Catch ex As System.Exception
            ErrMessage("現在の図面情報の読み込みに失敗しました")
        End Try
    End Sub

    '
    ' OK ボタンプロシージャ関数
    '
    Private Sub CommandButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandButtonOK.Click
        ' The checks run in a fixed order. The first failure shows a message and returns with the
        ' form still open. CDbl on text that is not a number raises, and the Catch below reports
        ' that as a failed setup.
        Try
            If ComboScale.Text = "カスタム" And CDbl(TextBoxScale.Text) <= 0 Then
                CriticalMessage("カスタム尺度の値を 0 より大きい値に設定してください")
                Exit Sub
            End If

            ' The paper text height and the line type scale must be positive, because they are
            ' multiplied into the drawing height and written to LTSCALE and HPSCALE.
            If CDbl(TextBoxTextsize.Text) <= 0 Then
                CriticalMessage("文字高さの値を 0 より大きい値に設定してください")
                Exit Sub
            End If

            If CDbl(TextBoxLTScale.Text) <= 0 Then
                CriticalMessage("線種尺度の値を 0 より大きい値に設定してください")
                Exit Sub
            End If

            ' A new dimension layer needs a name, a color, a name not already in the drawing
            ' (compared without case), and a color other than 0. A color text of --- marks a true
            ' color that is held only in the box's back color. A duplicate name unticks the create
            ' box and stops, so the next OK uses the layer list instead.
            If CheckBoxDIM.Checked Then
                If TextBoxDIM.Text = "" Then
                    CriticalMessage("新規作成する寸法用画層の画層名を入力してください。")
                    TextBoxDIM.Focus()
                    Exit Sub
                ElseIf TextBoxDIMC.Text = "" Then
                    CriticalMessage("新規作成する寸法用画層の色を指定してください。")
                    TextBoxDIMC.Focus()
                    Exit Sub
                ElseIf Check_LayerName(TextBoxDIM.Text) Then
                    InformationMessage("画層名 " & TextBoxDIM.Text & " が重複しています。" & vbCrLf & TextBoxDIM.Text & " 画層の設定は変更されません。")
                    CheckBoxDIM.Checked = False
                    Exit Sub
                ElseIf Not TextBoxDIMC.Text = "---" Then
                    If CDbl(TextBoxDIMC.Text) = 0 Then
                        CriticalMessage("1～255までの色番号かTrueColorを指定してください。")
                        TextBoxDIMC.Text = ""
                        TextBoxDIMC.Focus()
                        Exit Sub
                    End If
                End If

            ElseIf Not CheckBoxDIM2.Checked And ComboBoxLyrDIM.Text = "" Then
                ' None of the three choices (new layer, current layer, listed layer) is set. If a
                ' name was typed, the create box is ticked for the user rather than dropping that
                ' name.
                If TextBoxDIM.Text = "" Then
                    CriticalMessage("寸法用画層をリストから選択するか、画層を作成してください。")
                    ComboBoxLyrDIM.Focus()
                    Exit Sub
                Else
                    CriticalMessage("寸法用画層 " & TextBoxDIM.Text & " を作成するか、リストから画層を選択してください。")
                    CheckBoxDIM.Checked = True
                    TextBoxDIM.Focus()
                    Exit Sub
                End If

            End If

            ' The text layer follows the same rules as the dimension layer, using its own boxes
            ' and checkboxes.
            If CheckBoxTXT.Checked Then
                If TextBoxTXT.Text = "" Then
                    CriticalMessage("新規作成する文字用画層の画層名を入力してください。")
                    TextBoxTXT.Focus()
                    Exit Sub
                ElseIf TextBoxTXTC.Text = "" Then
                    CriticalMessage("新規作成する文字用画層の色を指定してください。")
                    TextBoxTXTC.Focus()
                    Exit Sub
                ElseIf Check_LayerName(TextBoxTXT.Text) Then
                    InformationMessage("画層名 " & TextBoxTXT.Text & " が重複しています。" & vbCrLf & TextBoxTXT.Text & " 画層の設定は変更されません。")
                    CheckBoxTXT.Checked = False
                    Exit Sub
                ElseIf Not TextBoxTXTC.Text = "---" Then
                    If CDbl(TextBoxTXTC.Text) = 0 Then
                        CriticalMessage("1～255までの色番号かTrueColorを指定してください。")
                        TextBoxTXTC.Text = ""
                        TextBoxTXTC.Focus()
                        Exit Sub
                    End If
                End If

            ElseIf Not CheckBoxTXT2.Checked And ComboBoxLyrTXT.Text = "" Then
                If TextBoxTXT.Text = "" Then
                    CriticalMessage("文字用画層をリストから選択するか、画層を作成してください。")
                    ComboBoxLyrTXT.Focus()
                    Exit Sub
                Else
                    CriticalMessage("文字用画層 " & TextBoxTXT.Text & " を作成するか、リストから画層を選択してください。")
                    CheckBoxTXT.Checked = True
                    TextBoxTXT.Focus()
                    Exit Sub
                End If
            End If

            ' OptBtn1 needs no frame layer. The polyline and block options need a listed layer or
            ' the current layer, and the block option also needs a file path.
            If Not OptBtn1.Checked Then
                If Not CheckBoxLyr.Checked And ComboBoxLyr.Text = "" Then
                    CriticalMessage("図面枠用の画層をリストから選択するか、現在画層を使用に設定してください。")
                    ComboBoxLyr.Focus()
                    Exit Sub

                ElseIf OptBtn3.Checked And TextBoxBlock.Text = "" Then
                    CriticalMessage("図面枠用のブロック名を指定してください。")
                    TextBoxBlock.Focus()
                    Exit Sub
                End If
            End If

            ' The annotative check box and the chosen styles must agree before anything is
            ' applied. Each of the dimension, text and multileader styles that differs is offered
            ' for conversion. Answering No stops the whole OK, and conversions already accepted
            ' stay in the drawing.
            Dim rslt As MsgBoxResult = MsgBoxResult.Yes
            If CheckBoxAnno.Checked Then
                If Not getDimStyleAnno(ComboDim.Text) Then
                    rslt = MsgBox("寸法スタイル " & ComboDim.Text & " は異尺度対応ではありません。" & vbCrLf & "異尺度対応に変更しますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, Text)
                    If rslt = MsgBoxResult.Yes Then
                        SetDimStyleAnno(ComboDim.Text, True)
                    Else
                        Exit Sub
                    End If
                End If
                If Not getTextStyleAnno(ComboTxt.Text) Then
                    rslt = MsgBox("文字スタイル " & ComboTxt.Text & " は異尺度対応ではありません。" & vbCrLf & "異尺度対応に変更しますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, Text)
                    If rslt = MsgBoxResult.Yes Then
                        SetTextStyleAnno(ComboTxt.Text, True)
                    Else
                        Exit Sub
                    End If
                End If
                If Not getMLeaderStyleAnno(ComboBoxMLdr.Text) Then
                    rslt = MsgBox("マルチ引出線スタイル " & ComboBoxMLdr.Text & " は異尺度対応ではありません。" & vbCrLf & "異尺度対応に変更しますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, Text)
                    If rslt = MsgBoxResult.Yes Then
                        SetMLeaderStyleAnno(ComboBoxMLdr.Text, True)
                    Else
                        Exit Sub
                    End If
                End If
            Else
                ' With the check box cleared, the same three styles are offered for conversion to
                ' non-annotative instead.
                If getDimStyleAnno(ComboDim.Text) Then
                    rslt = MsgBox("寸法スタイル " & ComboDim.Text & " は異尺度対応です。" & vbCrLf & "非異尺度対応に変更しますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, Text)
                    If rslt = MsgBoxResult.Yes Then
                        SetDimStyleAnno(ComboDim.Text, False)
                    Else
                        Exit Sub
                    End If
                End If
                If getTextStyleAnno(ComboTxt.Text) Then
                    rslt = MsgBox("文字スタイル " & ComboTxt.Text & " は異尺度対応です。" & vbCrLf & "非異尺度対応に変更しますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, Text)
                    If rslt = MsgBoxResult.Yes Then
                        SetTextStyleAnno(ComboTxt.Text, False)
                    Else
                        Exit Sub
                    End If
                End If
                If getMLeaderStyleAnno(ComboBoxMLdr.Text) Then
                    rslt = MsgBox("マルチ引出線スタイル " & ComboBoxMLdr.Text & " は異尺度対応です。" & vbCrLf & "非異尺度対応に変更しますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, Text)
                    If rslt = MsgBoxResult.Yes Then
                        SetMLeaderStyleAnno(ComboBoxMLdr.Text, False)
                    Else
                        Exit Sub
                    End If
                End If
            End If

            ' 図面設定をする
            Me.Hide()

            ' The form is hidden rather than closed. SetDrawing still reads the scale, style and
            ' frame controls of the hidden form, so the dialog must stay alive until these calls
            ' return.
            StartUndoMark()
            Set_ModelBackgrndColor()
            Set_LayerName()
            SetDrawing()
            EndUndoMark()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ErrMessage(ex, "図面設定に失敗しました")
        Catch ex As System.Exception
            ErrMessage("図面設定に失敗しました")
        End Try
    End Sub

    '
    ' 図面枠 参照ボタンプロシージャ
    '
    Private Sub CommandButtonR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandButtonR.Click
        ' The path is cleared first, so cancelling the dialog leaves the block option without a
        ' file, and OK then asks for one.
        TextBoxBlock.Text = ""
        With OpenFileDialog1
            .Filter = "図面 (*.dwg)|*.dwg"
            .Title = "図面枠を選択"
            .CheckFileExists = True

            If (.ShowDialog() = DialogResult.OK) Then
                If (Len(.FileName) = 0) Then
                    CriticalMessage("図面枠ファイル名の取得に失敗しました。")
                    Return
                Else
                    TextBoxBlock.Text = .FileName
                End If
            End If
        End With
    End Sub

    '
    ' 整理画層 読み込みボタンプロシージャ
    '
    Private Sub CommandButtonLAS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandButtonLAS.Click
        Dim RtnCode As Integer = 0
        Dim strLyrSFile As String = String.Empty
        Dim strLyrSName As String = String.Empty
        Dim strLayerType As String = String.Empty

        Dim blnFlg As Boolean = False
        Dim blnRtnFlg As Boolean = False

        Try
            ' The form is hidden while the file dialog and the layer state work run. Finally shows
            ' it again on every exit, including the early returns.
            Me.Hide()

            ' 読み込みファイルを得る
            With OpenFileDialog1
                .Filter = "画層状態 (*.las)|*.LAS"
                .Title = "画層状態を読み込む"
                .CheckFileExists = True

                If (.ShowDialog() = DialogResult.OK) Then
                    If (Len(.FileName) = 0) Then
                        CriticalMessage("画層状態ファイル名の取得に失敗しました。")
                        Return
                    Else
                        strLyrSFile = .FileName
                    End If
                End If
            End With

            ' A cancelled dialog leaves the path empty and ends the procedure here.
            If strLyrSFile = "" Then
                CriticalMessage("画層状態名が空白です。")
                Exit Sub
            End If

            If Not IO.File.Exists(strLyrSFile) Then
                CriticalMessage("指定された画層状態名が見つかりません。")
                Exit Sub
            End If

            ' The layer state is named after the file without its extension. Check_LyrSName
            ' returns True when no layer state of that name exists yet, and only then is the file
            ' imported. The restore runs either way, and its result alone decides whether the
            ' message appears.
            strLyrSName = Path.GetFileNameWithoutExtension(strLyrSFile)
            blnFlg = Check_LyrSName(strLyrSName)

            ' Check_LayerType loads missing line types before the restore and returns one less
            ' than the number of file layers missing from the drawing, hence the plus one in the
            ' message. For example, 5 layers in the file with 2 already present return 2, and the
            ' message shows 3.
            RtnCode = Check_LayerType(strLyrSFile)

            If blnFlg Then
                blnRtnFlg = LoadLayerStateManager(strLyrSFile)
            End If
            blnRtnFlg = RestoreLayerStateManager(strLyrSName)

            If blnRtnFlg And RtnCode > 0 Then
                ' Format with an empty format string gives the plain number. The layer lists are
                ' refilled only when layers were added.
                MsgBox(Format(RtnCode + 1, "") & "個の画層を追加しました。", , My.Settings.AppName)
                Get_LayerName()
            End If

            Exit Sub
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ErrMessage(ex, "画層状態読み込みに失敗しました")
        Catch ex As System.Exception
            ErrMessage("画層状態読み込みに失敗しました")
        Finally
            Me.Show()
        End Try
    End Sub

    '
    ' キャンセルボタンプロシージャ
    '
    Private Sub CommandButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandButtonCancel.Click

        Me.Close()

    End Sub

    '
    ' 寸法色設定ボタンプロシージャ
    '
    Private Sub CommandButtonDIM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandButtonDIM.Click

        ' Both color buttons share Select_LyrColor, which writes the chosen color into the text
        ' box passed to it.
        Select_LyrColor(TextBoxDIMC)

    End Sub

    '
    ' 文字色設定ボタンプロシージャ
    '
    Private Sub CommandButtonTXT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandButtonTXT.Click

        Select_LyrColor(TextBoxTXTC)

    End Sub

    '===========================================================================
    ' サブプログラム
    '                                                                      Start

    '
    ' SetDrawing
    ' ・図面設定を行います。
    '
    ' Arguments:
    '
    ' Returns:
    '
    Private Sub SetDrawing()
        Dim PaperDirect As String
        Dim InsPt As Point3d, blnFlg As Boolean, strBlkName As String
        Dim NewPoint(1) As Point2d
        Dim p1, bMchPt As Point2d, sMchPt As Point2d
        Dim dblMchW, dblMchH, dblScale As Double
        Dim InsPtM, NewPointM, InsPtBk As Point3d
        Dim NewOb, NewObA(2) As ObjectId
        Dim lngDimaso As Integer

        ' 入力値の取得
        dblMchW = CDbl(TextBoxW.Text)
        ' Width and height are paper units in the current orientation, as CheckSize left them;
        ' CDbl raises if either box is empty or holds no number.
        dblMchH = CDbl(TextBoxH.Text)
        dblScale = CDbl(TextBoxScale.Text)

        ' Limits run from the origin to the paper size times the scale: A3 at 420 by 297 and scale
        ' 50 gives 21000 by 14850. sMchPt also serves as the far corner for the frame, the block
        ' base point and the zoom.
        bMchPt = New Point2d(0, 0)
        sMchPt = New Point2d(dblMchW * dblScale, dblMchH * dblScale)

        InsPt = New Point3d(0, 0, 0)
        InsPtM = New Point3d(sMchPt.X, sMchPt.Y, 0)

        ' A failure stops the remaining settings, and the settings already written stay in the
        ' drawing.
        Try

            ' スタイルの設定
            SysVar.SysVarString("Dimstyle") = ComboDim.Text
            ' Style names come straight from the combos, which Load filled from the drawing's own
            ' style lists.
            SysVar.SysVarString("TextStyle") = ComboTxt.Text
            setTableStyle(ComboTbl.Text)

            ' 引出線スタイルの設定
            SysVar.SysVarString("CMLEADERSTYLE") = Me.ComboBoxMLdr.Text

            ' 寸法自動更新スタイル
            If CheckBoxDimAS.Checked Then
                ' DIMASSOC becomes 2 when CheckBoxDimAS is ticked and 1 otherwise.
                lngDimaso = 2
            Else
                lngDimaso = 1
            End If

            ' 文字高さの設定
            SysVar.SysVarDouble("Textsize") = CDbl(TextBoxTextsizeVar.Text)

            ' 寸法自動更新の設定
            SysVar.SysVarInteger("Dimassoc") = lngDimaso

            ' 線種尺度設定
            SysVar.SysVarDouble("HpScale") = CDbl(TextBoxLTScale.Text)

            ' リミットの設定
            SysVar.SysVarPoint2d("LimMin") = bMchPt
            SysVar.SysVarPoint2d("LimMax") = sMchPt

            ' 全体の尺度値の設定
            Dim CnvScaleName As String = ComboScale.Text
            ' N1 and D1 form the ratio handed to AddAnnoScale together with CnvScaleName. For
            ' annotative styles, a scale below 1 goes into N1 as its rounded inverse, so 0.5 gives
            ' 2 and 1, while a scale of 1 or more goes into D1, so 50 gives 1 and 50. A custom
            ' scale is named 1: followed by the typed text.
            Dim N1 As Double = 1
            Dim D1 As Double = 1
            ' The branch follows the dimension style, which the OK handler has already brought in
            ' line with CheckBoxAnno. Annotative drawings keep LTSCALE at the per-unit value
            ' dblLTScl, with PSLTSCALE and MSLTSCALE set to 1. Otherwise the scale goes into
            ' DIMSCALE and the multileader style, LTSCALE takes the box value, and the annotation
            ' scale added is 1:1.
            If getDimStyleAnno(ComboDim.Text) Then
                SysVar.SysVarDouble("LtScale") = dblLTScl
                SysVar.SysVarInteger("PSLtScale") = 1
                SysVar.SysVarInteger("MSLtScale") = 1
                If ComboScale.Text <> "カスタム" Then
                    If dblScale < 1 Then
                        N1 = CInt(1 / dblScale)
                    Else
                        D1 = dblScale
                    End If
                Else
                    CnvScaleName = "1:" & TextBoxScale.Text
                    D1 = dblScale
                End If
            Else
                SysVar.SysVarDouble("DimScale") = dblScale
                SysVar.SysVarDouble("LtScale") = CDbl(TextBoxLTScale.Text)
                SysVar.SysVarInteger("PSLtScale") = 0
                SysVar.SysVarInteger("MSLtScale") = 0
                SetMLeaderStyleScale(Me.ComboBoxMLdr.Text, dblScale)
                CnvScaleName = "1:1"
            End If
            AddAnnoScale(CnvScaleName, N1, D1, True)

            ' USERR1, USERR4 and USERR5 store the scale, the paper text height and the line type
            ' scale per unit of scale. USERR4 and USERR5 are the same variables Load fills from
            ' the drawing. A box value of 25 at scale 50 stores 0.5 in USERR5.
            SysVar.SysVarDouble("UserR1") = dblScale
            SysVar.SysVarDouble("UserR4") = CDbl(TextBoxTextsize.Text)
            SysVar.SysVarDouble("UserR5") = CDbl(TextBoxLTScale.Text) / dblScale


            ' 10.0012 モデルスペース用拡張データの設定
            Dim o As Object = dblScale
            ' The scale is also kept as extended data under AddMenu on the model space object.
            NewOb = GetoIdModelSpace()
            SetXData(NewOb, "AddMenu", o)

            ' 図枠の作成

            Dim LyrNoName As String = String.Empty
            ' An empty layer name is passed on to the frame when the current layer is to be used.
            If CheckBoxLyr.Checked = False Then
                LyrNoName = ComboBoxLyr.Text
            End If

            ' ポリライン
            If OptBtn2.Checked = True Then
                ' 用紙範囲
                Dim ColPoint As New Point2dCollection
                ' The outer rectangle traces the sheet edge, from the origin to the limits.
                ColPoint.Add(New Point2d(0, 0))
                ColPoint.Add(New Point2d(sMchPt.Coordinate(0), 0))
                ColPoint.Add(New Point2d(sMchPt.Coordinate(0), sMchPt.Coordinate(1)))
                ColPoint.Add(New Point2d(0, sMchPt.Coordinate(1)))
                SolneviaAddPolyline(ColPoint, True, LyrNoName, Nothing, "", 1, LineWeight.ByLayer, False, 0, 1)

                ' 出力範囲
                ColPoint = New Point2dCollection
                ' The inner rectangle is inset by the paper margins dblMrgX and dblMrgY times the
                ' scale. A3 at 420 by 297 and scale 50 gives corners (850,600) and (20150,14250).
                ColPoint.Add(New Point2d(dblMrgX * dblScale, dblMrgY * dblScale))
                ColPoint.Add(New Point2d(sMchPt.Coordinate(0) - (dblMrgX * dblScale), dblMrgY * dblScale))
                ColPoint.Add(New Point2d(sMchPt.Coordinate(0) - (dblMrgX * dblScale), sMchPt.Coordinate(1) - (dblMrgY * dblScale)))
                ColPoint.Add(New Point2d(dblMrgX * dblScale, sMchPt.Coordinate(1) - (dblMrgY * dblScale)))
                SolneviaAddPolyline(ColPoint, True, LyrNoName, Nothing, "", 1, LineWeight.ByLayer, False, 0, 1)
            End If

            ' 図枠(用紙枠)の取得
            If OptBtn3.Checked = True Then
                strBlkName = TextBoxBlock.Text
                PaperDirect = ComboBase.Text
                ' The chosen base corner decides which limit corner receives the block's insertion
                ' point. The block is inserted at the drawing scale, so a frame drawn at paper
                ' size fills the limits.
                If PaperDirect = "左下" Then
                    InsPtBk = New Point3d(0, 0, 0)
                ElseIf PaperDirect = "右下" Then
                    InsPtBk = New Point3d(sMchPt.Coordinate(0), 0, 0)
                ElseIf PaperDirect = "左上" Then
                    InsPtBk = New Point3d(0, sMchPt.Coordinate(1), 0)
                ElseIf PaperDirect = "右上" Then
                    InsPtBk = New Point3d(sMchPt.Coordinate(0), sMchPt.Coordinate(1), 0)
                End If

                ' A missing file or a failed insert is reported on the command line, and the setup
                ' carries on to the zoom.
                If IO.File.Exists(strBlkName) Then
                    NewOb = InsertBlk(strBlkName, InsPtBk, False, LyrNoName, dblScale, 0)
                    If IsNothing(NewOb) Then
                        AcadMessage(strBlkName & " を挿入できません")
                    End If

                Else
                    AcadMessage("目的のブロック " & strBlkName & " が見つかりません")
                End If
            End If

            ' Zooms to the new limits and regenerates, so the changed scales and limits show at
            ' once.
            ZoomWindow(bMchPt, sMchPt)

            Regen()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ErrMessage(ex, "図面設定に失敗しました")
        Catch ex As System.Exception
            ErrMessage("図面設定に失敗しました")
        Finally
        End Try
    End Sub

    '
    ' Select_LyrColor
    ' ・色設定ボタンプロシージャ
    '
    Private Sub Select_LyrColor(ByVal TextBoxC As System.Windows.Forms.TextBox)

        Dim acCl As New Autodesk.AutoCAD.Colors.Color()
        Dim blnFlg As Boolean
        Dim NowCl As New Autodesk.AutoCAD.Colors.Color()

        ' 文字色 Default は白にする
        Dim CRefBk As Drawing.Color = TextBoxC.BackColor
        ' The color dialog starts from the box's current state. A white back color means ACI 7,
        ' --- means a true color read back from the back color, and a number from 1 to 255 means
        ' an ACI index. Any other text leaves the default color.
        If TextBoxC.BackColor = Drawing.Color.White Then
            NowCl = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, 7)

        ElseIf TextBoxC.Text = "---" Then
            NowCl = Autodesk.AutoCAD.Colors.Color.FromRgb(CRefBk.R, CRefBk.G, CRefBk.B)

        ElseIf Not TextBoxC.Text = "" Then
            If CInt(TextBoxC.Text) > 0 And CInt(TextBoxC.Text) < 256 Then
                NowCl = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, CShort(TextBoxC.Text))
            End If
        End If


        ' 色設定
        blnFlg = ChooseColor(NowCl, acCl)
        ' Cancelling or picking ByLayer or ByBlock leaves the box unchanged, because a new layer
        ' needs a concrete color.
        If Not blnFlg Or (acCl.IsByLayer Or acCl.IsByBlock) Then
            CriticalMessage("作成する画層の色を設定してください。" & vbCrLf & "ByLayer/ByBlock は設定できません。")
            Exit Sub
        End If

        Dim cref As Drawing.Color
        cref = acCl.ColorValue
        ' The box text shows the ACI number, or --- for a true color, and the back color shows the
        ' color itself, with ACI 7 shown as white. Set_LayerName later reads the number from the
        ' text and a true color from the back color.
        If acCl.IsByAci Then
            TextBoxC.Text = CInt(acCl.ColorIndex)
            If acCl.ColorIndex = 7 Then
                cref = Drawing.Color.White
            Else
                cref = Aci2Rgb(acCl.ColorIndex)
            End If
        Else
            TextBoxC.Text = "---"
        End If

        TextBoxC.BackColor = cref

    End Sub

    '
    ' ChooseColor
    ' ・色選択関数
    ' 
    Private Function ChooseColor(ByVal NowColor As Autodesk.AutoCAD.Colors.Color _
                                , ByRef acadColor As Autodesk.AutoCAD.Colors.Color) As Boolean
        ' Hides the form while AutoCAD's color dialog is open and shows it again in Finally.
        ' acadColor is assigned and True returned only when the user presses OK.
        Dim Rtn As Boolean = False

        Me.Hide()

        Try
            Dim ACADColorDia As New Autodesk.AutoCAD.Windows.ColorDialog
            ACADColorDia.Color = NowColor
            If ACADColorDia.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                acadColor = ACADColorDia.Color
                Rtn = True
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ErrMessage(ex, "色番号の取得 に失敗しました")
        Catch ex As System.Exception
            ErrMessage("色番号の取得 に失敗しました")
        Finally
            Me.Show()
        End Try

        Return Rtn
    End Function

    '
    ' サイズコンボ変更プロシージャ
    '
    Private Sub ComboSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSize.SelectedIndexChanged
        ' The flag is cleared so that writing the boxes does not switch the orientation. Standard
        ' sizes are written with the longer side as width, and the user size label empties both
        ' boxes for typing. The flag stays False until CheckSize runs again.
        blnTxtBoxChange = False

        Select Case ComboSize.SelectedIndex
            Case 0
                ' The numbers are converted to text implicitly, which Option Strict Off allows.
                TextBoxW.Text = 1191
                TextBoxH.Text = 841

            Case 1
                TextBoxW.Text = 841
                TextBoxH.Text = 594

            Case 2
                TextBoxW.Text = 594
                TextBoxH.Text = 420

            Case 3
                TextBoxW.Text = 420
                TextBoxH.Text = 297

            Case 4
                TextBoxW.Text = 297
                TextBoxH.Text = 210

            Case Else
                TextBoxW.Text = ""
                TextBoxH.Text = ""

        End Select

    End Sub

    '
    ' 文字高さ変更プロシージャ
    '
    Private Sub TextBoxTextsize_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxTextsize.TextChanged
        ' The branch follows the dimension style chosen in ComboDim, not CheckBoxAnno. With an
        ' annotative style, the drawing height simply mirrors the paper height.
        If Not getDimStyleAnno(ComboDim.Text) Then
            ' The drawing height is the paper height times the scale, for example 2.5 x 50 = 125.
            ' Annotative styles keep the paper height. While either box holds no number (as while
            ' it is retyped), the drawing height is left as it is.
            If IsNumeric(TextBoxTextsize.Text) AndAlso IsNumeric(TextBoxScale.Text) Then TextBoxTextsizeVar.Text = CDbl(TextBoxTextsize.Text) * CDbl(TextBoxScale.Text)
        Else
            TextBoxTextsizeVar.Text = TextBoxTextsize.Text
        End If
    End Sub

    '
    ' 自動入れ替えプロシージャ
    '
    Private Sub TextBoxW_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxW.TextChanged
        ' Once CheckSize has set blnTxtBoxChange, a width larger than the height selects
        ' OptionButtonH, and an equal or smaller width selects OptionButtonV, so 300 by 200
        ' selects OptionButtonH.
        If Not TextBoxW.Text = "" And Not TextBoxH.Text = "" Then
            If blnTxtBoxChange Then
                If CDbl(TextBoxW.Text) > CDbl(TextBoxH.Text) Then
                    OptionButtonH.Checked = True
                Else
                    OptionButtonV.Checked = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the same rule as TextBoxW_TextChanged when the height box changes.
    ''' </summary>
    Private Sub TextBoxH_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxH.TextChanged
        If Not TextBoxW.Text = "" And Not TextBoxH.Text = "" Then
            If blnTxtBoxChange Then
                If CDbl(TextBoxW.Text) > CDbl(TextBoxH.Text) Then
                    OptionButtonH.Checked = True
                Else
                    OptionButtonV.Checked = True
                End If
            End If
        End If
    End Sub

    '
    ' 用紙コンボ変更プロシージャ
    '
    Private Sub TextBoxW_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxW.Validated
        ' Leaving the box compares the exact text of both boxes with the standard sizes, longer
        ' side first. 297 by 420, or 1191.0 by 841, therefore falls to the user size label.
        If TextBoxW.Text = "1191" And TextBoxH.Text = "841" Then
            ComboSize.Text = PaperSize(0)
        ElseIf TextBoxW.Text = "841" And TextBoxH.Text = "594" Then
            ComboSize.Text = PaperSize(1)
        ElseIf TextBoxW.Text = "594" And TextBoxH.Text = "420" Then
            ComboSize.Text = PaperSize(2)
        ElseIf TextBoxW.Text = "420" And TextBoxH.Text = "297" Then
            ComboSize.Text = PaperSize(3)
        ElseIf TextBoxW.Text = "297" And TextBoxH.Text = "210" Then
            ComboSize.Text = PaperSize(4)
        Else
            ComboSize.Text = PaperSize(5)
        End If
    End Sub

    '
    ' 用紙コンボ変更プロシージャ
    '
    Private Sub TextBoxH_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxH.Validated
        ' Matches the same way as TextBoxW_Validated when the height box is left.
        If TextBoxW.Text = "1191" And TextBoxH.Text = "841" Then
            ComboSize.Text = PaperSize(0)
        ElseIf TextBoxW.Text = "841" And TextBoxH.Text = "594" Then
            ComboSize.Text = PaperSize(1)
        ElseIf TextBoxW.Text = "594" And TextBoxH.Text = "420" Then
            ComboSize.Text = PaperSize(2)
        ElseIf TextBoxW.Text = "420" And TextBoxH.Text = "297" Then
            ComboSize.Text = PaperSize(3)
        ElseIf TextBoxW.Text = "297" And TextBoxH.Text = "210" Then
            ComboSize.Text = PaperSize(4)
        Else
            ComboSize.Text = PaperSize(5)
        End If
    End Sub

    '
    ' 用紙方向プロシージャ
    '
    Private Sub OptionButtonV_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionButtonV.CheckedChanged
        ' CheckSize runs when OptionButtonV becomes checked. The OptionButtonH handler runs it
        ' while OptionButtonV is not checked.
        Change_Image()
        If OptionButtonV.Checked Then
            CheckSize()
        End If
    End Sub

    Private Sub OptionButtonH_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionButtonH.CheckedChanged
        Change_Image()
        If Not OptionButtonV.Checked Then
            CheckSize()
        End If
    End Sub

    '
    ' 用紙方向画像変更プロシージャ
    '
    Private Sub Change_Image()
        If OptionButtonV.Checked Then
            Image1.Visible = False
            Image2.Visible = True
        Else
            Image1.Visible = True
            Image2.Visible = False
        End If
    End Sub

    '
    ' 座標を設定する
    '
    Private Sub CheckSize()
        ' Lines up the width and height boxes with the orientation. If the larger side disagrees
        ' with the chosen button, the two values swap, so 420 by 297 with OptionButtonV checked
        ' becomes 297 by 420. Otherwise the button matching the values is checked, which re-enters
        ' this method through its handler. The flag stays off during the swap so the TextChanged
        ' handlers cannot flip the button back, and it is set only when both boxes hold values.
        blnTxtBoxChange = False

        If Not TextBoxW.Text = "" And Not TextBoxH.Text = "" Then
            Dim dblW As Double, dblH As Double
            dblW = CDbl(TextBoxW.Text)
            dblH = CDbl(TextBoxH.Text)

            If dblW > dblH Then
                If OptionButtonV.Checked Then
                    TextBoxW.Text = dblH.ToString
                    TextBoxH.Text = dblW.ToString
                Else
                    OptionButtonH.Checked = True
                End If
            Else
                If OptionButtonH.Checked Then
                    TextBoxW.Text = dblH.ToString
                    TextBoxH.Text = dblW.ToString
                Else
                    OptionButtonV.Checked = True
                End If
            End If

            blnTxtBoxChange = True
        End If
    End Sub


    '
    ' 尺度コンボ変更プロシージャ
    '
    Private Sub ComboScale_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboScale.SelectedIndexChanged

        Dim dblScale As Double = 0
        Dim strCrtScale As String = String.Empty
        Dim TextObjectID As ObjectId, TextStyleName As String = String.Empty, intScale As Integer, i As Integer

        ' The custom entry only unlocks TextBoxScale; TextBoxScale_Validated then handles the
        ' typed value.
        If ComboScale.Text = "カスタム" Then
            TextBoxScale.Enabled = True
            Label5.Enabled = True
        Else
            TextBoxScale.Enabled = False
            Label5.Enabled = False
            ' AnnotationScale.Scale is paper units over drawing units, so its inverse is the unit
            ' scale: 1:50 gives 50.
            Dim tgtScale As AnnotationScale = GetAnnoScale(ComboScale.Text, ScaleList)
            TextBoxScale.Text = (1 / tgtScale.Scale).ToString

            ' An empty paper height falls back to USERR4. Otherwise non-annotative dimension
            ' styles get paper height times scale, and annotative ones the paper height, as in
            ' TextBoxTextsize_TextChanged.
            If TextBoxTextsize.Text <> String.Empty Then
                If Not getDimStyleAnno(ComboDim.Text) Then
                    TextBoxTextsizeVar.Text = CDbl(TextBoxScale.Text) * CDbl(TextBoxTextsize.Text)
                Else
                    TextBoxTextsizeVar.Text = CDbl(TextBoxTextsize.Text)
                End If
            Else
                TextBoxTextsizeVar.Text = SysVar.SysVarDouble("UserR4").ToString
            End If

            ' When annotative dimensions are active in the drawing or ticked in the form, the line
            ' type box is left alone. Otherwise it becomes scale times dblLTScl, so 50 × 0.5 gives
            ' 25.
            If SysVar.SysVarInteger("Dimanno") = 1 Or CheckBoxAnno.Checked Then
            Else
                TextBoxLTScale.Text = CDbl(TextBoxScale.Text) * dblLTScl
            End If

            ' Whole-number inverse scales of 10, 20, 30, 50 and 100 select the table style named
            ' Add_ plus that number, when the list has one. Any other value, such as 25 for 1:25,
            ' selects the drawing's current table style.
            intScale = CInt(1 / tgtScale.Scale)
            If intScale = 10 Then
                Check_ComboTbl(("Add_10"))
            ElseIf intScale = 20 Then
                Check_ComboTbl(("Add_20"))
            ElseIf intScale = 30 Then
                Check_ComboTbl(("Add_30"))
            ElseIf intScale = 50 Then
                Check_ComboTbl(("Add_50"))
            ElseIf intScale = 100 Then
                Check_ComboTbl(("Add_100"))
            Else
                getTableStyle(TextObjectID, TextStyleName)
                For i = 0 To ComboTbl.Items.Count - 1
                    If ComboTbl.Items(i).ToString = TextStyleName Then
                        ComboTbl.SelectedIndex = i
                    End If
                Next
            End If
        End If

    End Sub

    '
    ' Check_ComboTbl
    ' ・表コンボリストボックスから尺度の表スタイルを選択する
    '   :=> Add_10~Add_100
    Private Sub Check_ComboTbl(ByVal strScale As String)
        Dim strStyleName, strScaleMin, strScaleMax As String
        Dim lngScaleMax As Integer, lngScaleMin As Integer, i As Integer
        ' Selects the first entry equal to strScale, ignoring case, and leaves the selection
        ' unchanged when none matches.
        For i = 0 To ComboTbl.Items.Count - 1
            If UCase(ComboTbl.Items.Item(i).ToString) = UCase(strScale) Then
                ComboTbl.SelectedIndex = i
                Exit For
            End If
        Next i

    End Sub

    '
    ' スケールボックス変更プロシージャ
    '
    Private Sub TextBoxScale_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxScale.Validated
        ' Val reads the leading number of the text, so 50abc gives 50, and text with no number
        ' gives 0. A listed scale whose inverse equals that value is selected, which raises
        ' ComboScale_SelectedIndexChanged and rewrites the boxes from the list. With no match, the
        ' custom label is shown.
        If Not TextBoxScale.Text = "" Then
            Dim changeScal As Double = Val(TextBoxScale.Text)
            Dim bln As Boolean = False
            For i As Integer = 0 To ScaleList.Count - 2
                Dim AnnoScale As AnnotationScale = GetAnnoScale(ComboScale.Items(i).ToString, ScaleList)
                If Not AnnoScale Is Nothing Then
                    Dim dblScale As Double = 1 / AnnoScale.Scale
                    If dblScale = changeScal Then
                        ComboScale.SelectedIndex = i
                        bln = True
                        Exit For
                    End If
                End If
            Next

            If Not bln Then
                ComboScale.Text = "カスタム"
            End If

            If SysVar.SysVarInteger("Dimanno") = 1 Or CheckBoxAnno.Checked Then
            Else
                TextBoxLTScale.Text = Format(changeScal * dblLTScl, "")
            End If
            ' The paper text height is reset to dblTextSize and the drawing height to scale times
            ' that, giving 2.5 and 125 at 50. This happens whatever height was typed before and
            ' whether or not the styles are annotative.
            TextBoxTextsize.Text = Format(dblTextSize, "")
            TextBoxTextsizeVar.Text = Format(changeScal * dblTextSize, "")
        End If

    End Sub

    '
    ' オプション１選択チェンジプロシージャ
    '
    Private Sub OptBtn1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptBtn1.CheckedChanged
        ' With no frame, the frame layer choices are disabled; OptBtn2 and OptBtn3 re-enable them
        ' when they become checked.
        ComboBoxLyr.Enabled = Not OptBtn1.Checked
        CheckBoxLyr.Enabled = Not OptBtn1.Checked
    End Sub

    '
    ' オプション２選択チェンジプロシージャ
    '
    Private Sub OptBtn2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptBtn2.CheckedChanged
        ' This handler only enables the controls; disabling is left to OptBtn1_CheckedChanged when
        ' the no-frame option is checked.
        If OptBtn3.Checked Or OptBtn2.Checked Then
            ComboBoxLyr.Enabled = True
            CheckBoxLyr.Enabled = True
        End If


    End Sub

    '
    ' オプション３選択チェンジプロシージャ
    '
    Private Sub OptBtn3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptBtn3.CheckedChanged
        ' The block controls are usable only while the block option is checked. The frame layer
        ' controls are enabled for both the polyline and block options.
        LabelB.Enabled = OptBtn3.Checked
        ComboBase.Enabled = OptBtn3.Checked
        CommandButtonR.Enabled = OptBtn3.Checked
        TextBoxBlock.Enabled = OptBtn3.Checked
        CheckBlkScale.Enabled = OptBtn3.Checked

        If OptBtn3.Checked Or OptBtn2.Checked Then
            ComboBoxLyr.Enabled = True
            CheckBoxLyr.Enabled = True
        End If

    End Sub

    '
    ' 図枠現在画層チェンジプロシージャ
    '
    Private Sub CheckBoxLyr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxLyr.CheckedChanged
        ' Using the current layer for the frame disables the layer list. Set_LayerName then stores
        ' CLAYER for the frame.
        ComboBoxLyr.Enabled = Not CheckBoxLyr.Checked
    End Sub

    '
    ' 寸法画層作成チェンジプロシージャ
    '
    Private Sub CheckBoxDIM_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxDIM.CheckedChanged
        ' Creating a new layer hides the existing-layer list and enables the color button. The OK
        ' handler then validates the name and color boxes instead of the list.
        If CheckBoxDIM.Checked Then
            ComboBoxLyrDIM.Visible = False
            CommandButtonDIM.Enabled = True
        Else
            ComboBoxLyrDIM.Visible = True
            CommandButtonDIM.Enabled = False
        End If
    End Sub

    '
    ' 文字画層作成チェンジプロシージャ
    '
    Private Sub CheckBoxTXT_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTXT.CheckedChanged
        If CheckBoxTXT.Checked Then
            ComboBoxLyrTXT.Visible = False
            CommandButtonTXT.Enabled = True
        Else
            ComboBoxLyrTXT.Visible = True
            CommandButtonTXT.Enabled = False
        End If

    End Sub

    '
    ' 寸法現在画層チェンジプロシージャ
    '
    Private Sub CheckBoxDIM2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxDIM2.CheckedChanged
        ' Using the current layer disables both the list and the create option, and Set_LayerName
        ' then stores CLAYER.
        ComboBoxLyrDIM.Enabled = Not CheckBoxDIM2.Checked
        CheckBoxDIM.Enabled = Not CheckBoxDIM2.Checked
    End Sub

    '
    ' 文字現在画層チェンジプロシージャ
    '
    Private Sub CheckBoxTXT2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTXT2.CheckedChanged
        ComboBoxLyrTXT.Enabled = Not CheckBoxTXT2.Checked
        CheckBoxTXT.Enabled = Not CheckBoxTXT2.Checked

    End Sub

    '
    ' Get_DimStyle
    ' ・寸法スタイル名の取得
    '
    Private Sub Get_DimStyle()
        Dim NameStatus As Boolean, StyleName As String, StyleNames As ArrayList = Nothing
        NameStatus = getDimStyleNames(StyleNames)

        If NameStatus Then
            For Each StyleName In StyleNames
                ' Names containing $ and blank names are left out of the list. The current
                ' DIMSTYLE is put in the combo text even when it was left out.
                If Not (StyleName Like "*$*") And Trim(StyleName) <> "" Then
                    ComboDim.Items.Add(StyleName)
                End If
            Next
        End If

        StyleName = SysVar.SysVarString("Dimstyle")
        If Len(StyleName) > 0 Then
            ComboDim.Text = StyleName
        End If

    End Sub

    '
    ' Get_TextStyle
    ' ・文字スタイル名の取得
    '
    Private Sub Get_TextStyle()
        Dim StyleExist As Boolean, TextStyleName As String, StyleNames As ArrayList = Nothing

        StyleExist = getTextStyleNames(StyleNames)

        If StyleExist Then
            For Each TextStyleName In StyleNames
                If Not TextStyleName = "" Then ComboTxt.Items.Add(TextStyleName)
            Next
        End If

        ' An empty TEXTSTYLE leaves the combo text as it was.
        TextStyleName = SysVar.SysVarString("TextStyle")
        If Len(TextStyleName) > 0 Then
            ComboTxt.Text = TextStyleName
        End If
    End Sub

    '
    ' Get_TableStyle
    ' ・表スタイル名を得る
    '
    Private Sub Get_TableStyle()

        Dim StyleExist As Boolean, StyleNames As ArrayList = Nothing
        Dim strStyleName As String, NowStyleId As ObjectId, NowStyleName As String = String.Empty

        StyleExist = getTableStyleNames(StyleNames)
        If StyleExist Then
            For Each strStyleName In StyleNames
                If Not strStyleName = "" Then ComboTbl.Items.Add(strStyleName)
            Next
        End If

        ' The current table style is shown only when getTableStyle succeeds.
        StyleExist = getTableStyle(NowStyleId, NowStyleName)
        If StyleExist Then
            ComboTbl.Text = NowStyleName
        End If

    End Sub


    '
    ' Get_LayerName
    ' ・画面情報読み込み時に画層名を得る
    '
    Private Sub Get_LayerName()
        Dim dimexist As Boolean, txtexist As Boolean
        Dim StrG As String, strB As String, Clv As String
        Dim strR As Drawing.Color
        Dim LayerNames As ArrayList = Nothing
        dimexist = False
        txtexist = False

        'レジストリから読み込み
        Dim lyrDIM As String
        Dim lyrTXT As String
        Dim lyrWAK As String
        ' Clearing first lets this run again after a layer state load without duplicating entries.
        ComboBoxLyrDIM.Items.Clear()
        ComboBoxLyrTXT.Items.Clear()
        ComboBoxLyr.Items.Clear()

        Try
            getLayerNames(LayerNames)
            ' The registry holds the last dimension, text and frame layer names. CLAYER in any of
            ' them means the current layer.
            lyrDIM = AcadReg.GetEnvA("SUNPO")
            lyrTXT = AcadReg.GetEnvA("MOJI")
            lyrWAK = AcadReg.GetEnvA("Waku")

            ' Every drawing layer goes into all three lists. The match flags decide below whether
            ' a stored name is selected or offered for creation; the frame layer is not matched.
            For Each lyr As String In LayerNames
                ComboBoxLyrDIM.Items.Add(lyr)
                ComboBoxLyrTXT.Items.Add(lyr)
                ComboBoxLyr.Items.Add(lyr)
                If lyr = lyrDIM Then dimexist = True
                If lyr = lyrTXT Then txtexist = True
            Next

            ' A stored layer found in the drawing is selected. A missing one is put in the
            ' create-layer box together with its stored color. An R value alone is an ACI index,
            ' and R, G and B together form a true color shown as ---, matching the two formats
            ' Set_LayerName writes. Here strB holds the G value and StrG the B value.
            If dimexist Then
                ComboBoxLyrDIM.Text = lyrDIM
            ElseIf Not lyrDIM = "" Then
                TextBoxDIM.Text = lyrDIM
                Clv = AcadReg.GetEnvA("SUNPO_ColorR")
                strB = AcadReg.GetEnvA("SUNPO_ColorG")
                StrG = AcadReg.GetEnvA("SUNPO_ColorB")
                If Not Clv = "" And strB = "" And StrG = "" Then
                    strR = Aci2Rgb(CShort(Clv))
                    TextBoxDIMC.BackColor = strR
                    TextBoxDIMC.Text = Clv
                ElseIf Not Clv = "" And Not strB = "" And Not StrG = "" Then
                    strR = Drawing.Color.FromArgb(CInt(Clv), CInt(strB), CInt(StrG))
                    TextBoxDIMC.BackColor = strR
                    TextBoxDIMC.Text = "---"
                End If
            End If
            If txtexist Then
                ComboBoxLyrTXT.Text = lyrTXT
            ElseIf Not lyrTXT = "" Then
                TextBoxTXT.Text = lyrTXT
                Clv = AcadReg.GetEnvA("MOJI_ColorR")
                strB = AcadReg.GetEnvA("MOJI_ColorG")
                StrG = AcadReg.GetEnvA("MOJI_ColorB")
                If Not Clv = "" And strB = "" And StrG = "" Then
                    strR = Aci2Rgb(CShort(Clv))
                    TextBoxTXTC.BackColor = strR
                    TextBoxTXTC.Text = Clv
                ElseIf Not Clv = "" And Not strB = "" And Not StrG = "" Then
                    strR = Drawing.Color.FromArgb(CInt(Clv), CInt(strB), CInt(StrG))
                    TextBoxTXTC.BackColor = strR
                    TextBoxTXTC.Text = "---"
                End If
            End If

            ' CLAYER ticks the use-current-layer boxes, and their handlers then disable the list
            ' controls.
            If lyrDIM = "CLAYER" Then
                CheckBoxDIM2.Checked = True
            End If

            If lyrTXT = "CLAYER" Then
                Me.CheckBoxTXT2.Checked = True
            End If

            ' The frame layer name goes into the combo text even when it is not in the list.
            If lyrWAK = "CLAYER" Then
                CheckBoxLyr.Checked = True
            Else
                Me.ComboBoxLyr.Text = lyrWAK
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ErrMessage(ex, "画層名の取得 に失敗しました")
        Catch ex As System.Exception
            ErrMessage("画層名の取得 に失敗しました")
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when any drawing layer has the given name, comparing in upper case.
    ''' </summary>
    Private Function Check_LayerName(ByVal LyrName As String) As Boolean
        Dim LayerNames As ArrayList = Nothing
        Dim Rtn As Boolean = False
        Dim strLayerName As String

        getLayerNames(LayerNames)

        For Each strLayerName In LayerNames
            If UCase(strLayerName) = UCase(LyrName) Then
                Rtn = True
                Exit For
            End If
        Next

        Return Rtn
    End Function

    '
    ' Set_LayerName
    '
    Private Sub Set_LayerName()
        ' strRGB holds the color written to the registry: an ACI index in the first slot with the
        ' other two empty, or red, green and blue. It is not reset between the dimension and text
        ' parts, so a text layer set to CLAYER writes the color slots left by the dimension part.
        Dim strRGB() As String = {"", "", ""}
        Dim LayerName As String, acCl As New Autodesk.AutoCAD.Colors.Color(), FtblOid As ObjectId = Nothing
        Dim ColorIndex As String = String.Empty, Clt As String = String.Empty, LNames As ArrayList = Nothing
        Dim CRef As Drawing.Color


        '寸法画層
        If CheckBoxDIM.Checked Then
            LayerName = TextBoxDIM.Text
            ColorIndex = TextBoxDIMC.Text
            CRef = TextBoxDIMC.BackColor

            ' --- marks a true color, taken from the box's back color; any other text is an ACI
            ' index.
            If Not ColorIndex = "---" Then
                CreateLayer(LayerName, CShort(ColorIndex), "Continuous")
                strRGB(0) = ColorIndex
                strRGB(1) = ""
                strRGB(2) = ""
            Else
                acCl = Autodesk.AutoCAD.Colors.Color.FromRgb(CRef.R, CRef.G, CRef.B)
                CreateLayer(LayerName, acCl, "Continuous")
                strRGB(0) = CRef.R
                strRGB(1) = CRef.G
                strRGB(2) = CRef.B
            End If

        ElseIf CheckBoxDIM2.Checked Then
            LayerName = "CLAYER"

        Else
            LayerName = ComboBoxLyrDIM.Text
            ' An existing layer's color is read from the drawing so the registry matches it.
            CheckLayerProp(LayerName, acCl, Clt, FtblOid)
            If acCl.IsByAci Then
                strRGB(0) = CInt(acCl.ColorIndex)
                strRGB(1) = ""
                strRGB(2) = ""
            Else
                strRGB(0) = acCl.Red
                strRGB(1) = acCl.Green
                strRGB(2) = acCl.Blue
            End If
        End If

        If Len(LayerName) > 0 Then
            AcadReg.SetEnvA("SUNPO", LayerName)
            ' The layer name is written through both SetEnvA and SetEnv, while the color values go
            ' through SetEnvA only.
            AcadReg.SetEnv("SUNPO", LayerName)
            AcadReg.SetEnvA("SUNPO_ColorR", strRGB(0))
            AcadReg.SetEnvA("SUNPO_ColorG", strRGB(1))
            AcadReg.SetEnvA("SUNPO_ColorB", strRGB(2))
        End If

        '文字画層
        If CheckBoxTXT.Checked Then
            LayerName = TextBoxTXT.Text
            ColorIndex = TextBoxTXTC.Text
            CRef = TextBoxTXTC.BackColor
            If Not ColorIndex = "---" Then
                CreateLayer(LayerName, CShort(ColorIndex), "Continuous")
                strRGB(0) = ColorIndex
                strRGB(1) = ""
                strRGB(2) = ""
            Else
                acCl = Autodesk.AutoCAD.Colors.Color.FromRgb(CRef.R, CRef.G, CRef.B)
                CreateLayer(LayerName, acCl, "Continuous")
                strRGB(0) = CRef.R
                strRGB(1) = CRef.G
                strRGB(2) = CRef.B
            End If
        ElseIf CheckBoxTXT2.Checked Then
            LayerName = "CLAYER"
        Else
            LayerName = ComboBoxLyrTXT.Text
            CheckLayerProp(LayerName, acCl, Clt, FtblOid)
            If acCl.IsByAci Then
                strRGB(0) = CInt(acCl.ColorIndex)
                strRGB(1) = ""
                strRGB(2) = ""
            Else
                strRGB(0) = acCl.Red
                strRGB(1) = acCl.Green
                strRGB(2) = acCl.Blue
            End If
        End If

        If Len(LayerName) > 0 Then
            AcadReg.SetEnvA("MOJI", LayerName)
            AcadReg.SetEnv("MOJI", LayerName)
            AcadReg.SetEnvA("MOJI_ColorR", strRGB(0))
            AcadReg.SetEnvA("MOJI_ColorG", strRGB(1))
            AcadReg.SetEnvA("MOJI_ColorB", strRGB(2))
        End If

        '図枠画層
        LayerName = "CLAYER"
        ' The frame layer stores CLAYER when the current-layer box is ticked and the combo text
        ' otherwise; no color is stored for it.
        If Not CheckBoxLyr.Checked Then
            LayerName = ComboBoxLyr.Text
        End If
        AcadReg.SetEnvA("Waku", LayerName)

    End Sub


    '********************************************************************************
    'Function name  : Check_LayerType
    '
    'Description    : 画層状態ファイルを読み込み、図面にない線種をロードする
    '
    'Return         : 図面にない画層の数
    '
    'Argument       : 画層状態ファイル
    '********************************************************************************
    Private Function Check_LayerType(ByVal LyrSName As String) As Integer
        Dim TmpExist As Boolean
        Dim IntFile As Integer, lngColrCunt As Integer, IntY As Integer, IntD As Integer
        Dim IntP As Integer, IntLinCt As Integer, IntY2 As Integer
        Dim StrType As String = String.Empty, StrKey As String = String.Empty, 
            StrFlg As String = String.Empty, Lins() As String = Nothing, 
            StrY As String = String.Empty, UnNames() As String = Nothing, Linfls() As String = Nothing
        Dim strUnName As String = String.Empty, strLinF1 As String = String.Empty, strLinF As String = String.Empty
        Dim LayerNames As ArrayList = Nothing, LinTyes As ArrayList = Nothing

        ' Reads the layer state file with VB's Input, one comma- or line-delimited field at a
        ' time. A field 6 is followed by a line type name and a flag, and a field 8 by a layer
        ' name.
        IntFile = FreeFile()
        lngColrCunt = 0
        IntP = 0

        FileOpen(IntFile, LyrSName, Microsoft.VisualBasic.OpenMode.Input)
        While Not EOF(IntFile)
            Input(IntFile, StrKey)
            If StrKey = "6" Then
                Input(IntFile, StrType)
                Input(IntFile, StrFlg)
                ' Only line types other than Continuous whose flag field is 2 are collected, each
                ' name once, into Linfls, with IntP as the count.
                If Not StrType = "Continuous" And StrFlg = "2" Then
                    TmpExist = True
                    If IntP > 0 Then
                        For x As Integer = 0 To IntP - 1
                            If StrType = Linfls(x) Then
                                TmpExist = False
                                Exit For
                            End If
                        Next
                    End If
                    If TmpExist Then
                        ReDim Preserve Linfls(IntP)
                        Linfls(IntP) = StrType
                        IntP = IntP + 1
                    End If
                End If
            ElseIf StrKey = "8" Then
                Input(IntFile, StrType)
                ' Layer names are collected in file order, skipping empty values and 62; duplicate
                ' names are kept and counted.
                If Not StrType = "" And Not StrType = "62" Then
                    ReDim Preserve Lins(lngColrCunt)
                    Lins(lngColrCunt) = StrType
                    lngColrCunt = lngColrCunt + 1
                End If
            End If
        End While
        FileClose(IntFile)

        ' IntD starts at the index of the last collected layer, one less than their count. It
        ' drops by one for each drawing layer found among them, giving the missing count minus
        ' one. A file with no layer entries leaves Lins as Nothing, and UBound then raises, which
        ' the caller reports.
        IntD = UBound(Lins)

        getLayerNames(LayerNames)
        For Each StrY In LayerNames
            For IntLinCt = 0 To lngColrCunt - 1
                If StrY = Lins(IntLinCt) Then
                    IntD = IntD - 1
                    Exit For
                End If
            Next
        Next

        ' MEASUREMENT 0 loads line types from acad.lin, and any other value loads from
        ' acadiso.lin.
        Dim DwgFileName As Integer = SysVar.SysVarInteger("Measurement")
        If DwgFileName = 0 Then
            strLinF1 = "acad.lin"
        Else
            strLinF1 = "acadiso.lin"
        End If

        ' Line types already in the drawing are blanked, so only the missing ones are loaded.
        getLineTypeNames(LinTyes)
        For Each strLinF In LinTyes
            For IntY2 = 0 To IntP - 1
                If strLinF = Linfls(IntY2) Then
                    Linfls(IntY2) = ""
                End If
            Next
        Next

        For IntY2 = 0 To IntP - 1
            If Not Linfls(IntY2) = "" Then
                StrType = Linfls(IntY2)
                strLinF = strLinF1
                ' Names whose second to fourth characters read SXF load from sxf.lin instead. A
                ' failed load is reported for that line type, and the rest continue.
                If StrType.Substring(1, 3) = "SXF" Then
                    strLinF = "sxf.lin"
                End If
                Try
                    LoadLinetype(strLinF, StrType)
                Catch
                    CriticalMessage("線種 " & Linfls(IntY2) & " の読み込みに失敗しました。")
                End Try
            End If
        Next

        Check_LayerType = IntD
    End Function

    '
    ' Check_LyrSName
    ' ・登録されているか
    '
    Private Function Check_LyrSName(ByVal LyrSName As String) As Boolean
        ' True means no layer state of that name exists yet, compared in upper case. It stays True
        ' when the names cannot be read or an error is reported.
        Dim Rtn As Boolean = True

        Try

            Dim List As ArrayList = Nothing
            getLayerStateManagerNames(List)

            If Not IsNothing(List) Then
                For Each strName As String In List
                    If UCase(strName) = UCase(LyrSName) Then
                        Rtn = False
                        Exit For
                    End If
                Next strName
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ErrMessage(ex, "画層状態名の重複チェック でエラー")
        Catch ex As System.Exception
            ErrMessage("画層状態名の重複チェック でエラー")
        End Try

        Return Rtn
    End Function

    '
    ' Get_ModelBackgrndColor
    ' ・モデル背景色を得る
    '
    Private Sub Get_ModelBackgrndColor()

        Try
            Dim BkColor As UInt32 = ModelBackgrndColor

            ' Each of the four known background values maps to its combo label. Any other value
            ' shows その他, which is not one of the list entries.
            If BkColor = 0 Then
                ComboBoxColor.Text = "黒"
            ElseIf BkColor = 13158600 Then
                ComboBoxColor.Text = "グレー"
            ElseIf BkColor = 16777215 Then
                ComboBoxColor.Text = "白"
            ElseIf BkColor = 15793406 Then
                ComboBoxColor.Text = "254,252,240"
            Else
                ComboBoxColor.Text = "その他"
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ErrMessage(ex, "モデルタブ背景色の取得 でエラー")
        Catch ex As System.Exception
            ErrMessage("モデルタブ背景色の取得 でエラー")
        End Try
    End Sub

    '
    ' Set_ModelBackgrndColor
    ' ・モデル背景色を設定する
    '
    Private Sub Set_ModelBackgrndColor()
        ' 黒 and グレー pair their background with CrossHairWhite, while 白 and 254,252,240 pair theirs
        ' with CrossHairBlack. For text matching none of the four labels, cbk and ckros keep their
        ' default of 0.
        Dim cbk, bkg, ckros, ckrosBk As UInt32
        Dim CrossHairBlack As UInt32 = 0
        Dim CrossHairWhite As UInt32 = 16777215
        Dim ModelBackBlack As UInt32 = 0
        Dim ModelBackGray As UInt32 = 13158600
        Dim ModelBackWhite As UInt32 = 16777215
        Dim ModelBack As UInt32 = 15793406

        Try
            bkg = ModelBackgrndColor
            ckrosBk = ModelCrosshairColor

            If ComboBoxColor.Text = "黒" Then
                cbk = ModelBackBlack
                ckros = CrossHairWhite
            ElseIf ComboBoxColor.Text = "グレー" Then
                cbk = ModelBackGray
                ckros = CrossHairWhite
            ElseIf ComboBoxColor.Text = "白" Then
                cbk = ModelBackWhite
                ckros = CrossHairBlack
            ElseIf ComboBoxColor.Text = "254,252,240" Then
                cbk = ModelBack
                ckros = CrossHairBlack
            End If

            ' A value is written only when it differs from the current one and a label is present,
            ' so an empty combo changes nothing.
            If Not cbk = bkg And Not ComboBoxColor.Text = "" Then
                ModelBackgrndColor = cbk
            End If

            If Not ckros = ckrosBk And Not ComboBoxColor.Text = "" Then
                ModelCrosshairColor = ckros
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ErrMessage(ex, "モデルタブ背景色の設定 でエラー")
        Catch ex As System.Exception
            ErrMessage("モデルタブ背景色の設定 でエラー")
        End Try
    End Sub

    '
    ' ButtonScaleList_Click
    ' ・ユーザ縮尺リストの編集ボタン
    '
    Private Sub ButtonScaleList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonScaleList.Click
        ' Shows the scale list editor as an AutoCAD modal dialog and disposes it afterwards; its
        ' result is not read here.
        Using f As New FrmAnnotationScale
            Dim acRes As DialogResult = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(f)
        End Using
    End Sub

End Class
