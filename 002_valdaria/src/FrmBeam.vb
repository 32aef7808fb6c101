' Collects beam and slab dimensions, restores them from the AcadRegistry store on load, and
' validates them when OK is pressed. It then draws beams at picked points through
' Module1.DrawingBeam, optionally adds rotated dimensions, and writes the inputs back under the
' same "Beam_*" keys. Option Compare Text makes every string comparison here case-insensitive, so
' a stored "clayer" or "beam_type2" still matches. SaveInputData runs only after DrawBeam returns,
' so inputs that fail validation are never stored.
Option Compare Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports IxveNia
Imports IxveNia.SolneviaLibrary
Imports IxveNia.SolneviaEditorInput
Imports adds.SysVar

''' <summary>
''' The AcadReg field holds the single instance from GetInstance; load and SaveInputData share it,
''' so values saved by one use of the form come back on the next.
''' </summary>
Public Class FrmBeam
    '記憶領域
    Private AcadReg As adds.AcadRegistry = adds.AcadRegistry.GetInstance
#Region "初期化"
    'フォームロード
    Private Sub FrmColumn_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '画層コンボボックスへ画層をセット
        Module1.SetLayers(ComboBoxLyr)
        Module1.SetLayers(ComboBoxLyr2)
        '------値を初期化------
        '記憶領域から各テキストボックスへ値をセット
        '幅
        Dim textW_Set As String = AcadReg.GetEnvA("Beam_W")
        ' An empty stored value leaves the designer default in the box; the same pattern repeats
        ' for each key below.
        If textW_Set <> String.Empty Then
            TextBoxW.Text = textW_Set
        End If
        '高さ
        Dim textH_Set As String = AcadReg.GetEnvA("Beam_H")
        If textH_Set <> String.Empty Then
            TextBoxH.Text = textH_Set
        End If
        Dim textXL_Set As String = AcadReg.GetEnvA("Beam_XL")
        If textXL_Set <> String.Empty Then
            TextBoxXL.Text = textXL_Set
        End If
        Dim textXR_Set As String = AcadReg.GetEnvA("Beam_XR")
        If textXR_Set <> String.Empty Then
            TextBoxXR.Text = textXR_Set
        End If
        Dim textSL_Set As String = AcadReg.GetEnvA("Beam_SL")
        If textSL_Set <> String.Empty Then
            TextBoxSL.Text = textSL_Set
        End If
        Dim textSR_Set As String = AcadReg.GetEnvA("Beam_SR")
        If textSR_Set <> String.Empty Then
            TextBoxSR.Text = textSR_Set
        End If
        Dim textSL1_Set As String = AcadReg.GetEnvA("Beam_SL1")
        If textSL1_Set <> String.Empty Then
            TextBoxSL1.Text = textSL1_Set
        End If
        Dim textSR1_Set As String = AcadReg.GetEnvA("Beam_SR1")
        If textSR1_Set <> String.Empty Then
            TextBoxSR1.Text = textSR1_Set
        End If
        ' RadioButton1 is checked first so that a missing or unknown type falls back to type 1;
        ' this also fires its CheckedChanged handler, which sets the picture and hides the type-2
        ' boxes.
        RadioButton1.Checked = True
        Dim radioType As String = AcadReg.GetEnvA("Beam_Type")
        If radioType = "Beam_Type2" Then
            RadioButton2.Checked = True
        End If
        Dim layer1 As String = AcadReg.GetEnvA("Beam_Layer1")
        ' "CLAYER" is the marker SaveInputData writes when the current-layer checkbox was on; it
        ' is skipped so the combo keeps its default, and the checkbox itself is not restored.
        If layer1 <> String.Empty AndAlso layer1 <> "CLAYER" Then
            ComboBoxLyr.Text = layer1
        End If
        Dim layer2 As String = AcadReg.GetEnvA("Beam_Layer2")
        If layer2 <> String.Empty AndAlso layer2 <> "CLAYER" Then
            ComboBoxLyr2.Text = layer2
        End If

    End Sub
#End Region
#Region "ボタン処理"
    'OKボタン押下
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        '入力値チェック
        Dim inputMessage As String = String.Empty
        ' Comparisons such as TextBoxW.Text <= 0 rely on VB implicitly converting the text to a
        ' number.
        Const msgInputW As String = "梁幅を入力してください"
        If TextBoxW.Text = String.Empty Then
            inputMessage = msgInputW
        ElseIf TextBoxW.Text <= 0 Then
            inputMessage = "梁幅には 0 より大きな値を入力してください"
        ElseIf TextBoxXL.Text = String.Empty Or TextBoxXR.Text = String.Empty Then
            inputMessage = "梁の中心からの距離を入力してください"
        End If
        ' Width and offsets are checked and reported before depth and slab, so the user sees one
        ' message at a time.
        If inputMessage <> String.Empty Then
            IxveNia.SolneviaEditorInput.SolneviaMessage.InformationMessage(inputMessage)
            Exit Sub
        End If

        If TextBoxH.Text = String.Empty Then
            inputMessage = "梁せいを入力してください"
        ElseIf TextBoxH.Text <= 0 Then
            inputMessage = "梁せいには 0 より大きな値を入力してください"
        ElseIf RadioButton2.Checked = True Then
            If TextBoxSL.Text = String.Empty Or TextBoxSR.Text = String.Empty Then
                inputMessage = "スラブ厚を入力してください"
            ElseIf TextBoxSL.Text <= 0 Or TextBoxSR.Text <= 0 Then
                inputMessage = "スラブ厚には 0 より大きな値を入力してください"
            End If
            If TextBoxSL1.Text = String.Empty Or TextBoxSR1.Text = String.Empty Then
                inputMessage = "作図するスラブの水平長さを入力してください"
            ElseIf TextBoxSL1.Text <= 0 Or TextBoxSR1.Text <= 0 Then
                inputMessage = "スラブの水平長さには 0 より大きな値を入力してください"
            End If
        ElseIf TextBoxSL.Text = String.Empty Then
            inputMessage = "スラブ厚を入力してください"
        End If
        If inputMessage <> String.Empty Then
            IxveNia.SolneviaEditorInput.SolneviaMessage.InformationMessage(inputMessage)
            Exit Sub
        End If
        '作図処理
        DrawBeam()
        ' Inputs are stored only after drawing returns, so the form reopens with the last values
        ' that were actually drawn.
        SaveInputData()

    End Sub
    'キャンセルボタン押下
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        'フォームを閉じる
        Close()
    End Sub
#End Region
#Region "作図処理"
    Private Sub DrawBeam()
        '------テキストボックスから値を取得------
        '幅
        Dim Beam_W As Double = CDbl(TextBoxW.Text)
        '高さ
        Dim Beam_H As Double = CDbl(TextBoxH.Text)
        ' XL is the distance from the picked point to the beam's left face; see the offset
        ' calculation in the drawing loop.
        Dim Slab_M As Double = CDbl(TextBoxXL.Text)
        Dim Slab_F As Double = CDbl(TextBoxXR.Text)
        Dim Slab_Thic As Double = CDbl(TextBoxSL.Text)
        Dim Slab_Thic2 As Double = CDbl(TextBoxSR.Text)
        Dim Slab_SL1 As Double = 0
        Dim Slab_SR1 As Double = 0
        Dim sunpo As Double = 300

        Dim sw As Boolean = False
        Dim sw2 As Boolean = False
        Dim layerBeam As String = ComboBoxLyr.Text
        Dim layerBeam2 As String = ComboBoxLyr2.Text
        Dim stSunpo As String = String.Empty
        Dim conti As Boolean = False
        Dim annoScale As AnnotativeStates = AnnotativeStates.NotApplicable
        If CheckBox1.Checked Then
            conti = True
        End If
        If RadioButton2.Checked Then
            sw = True
            Slab_SL1 = CDbl(TextBoxSL1.Text)
            Slab_SR1 = CDbl(TextBoxSR1.Text)
        Else
            ' The plain type uses one thickness for both sides, and both slab lengths stay 0.
            Slab_Thic2 = Slab_Thic
            If Slab_Thic2 = 0 Then
                IxveNia.SolneviaEditorInput.SolneviaMessage.InformationMessage("スラブ厚=0 の閉じたポリラインを作図します")
            End If
        End If
        '------寸法設定の有無チェック------
        '寸法設定がある場合
        If CheckDimL.Checked = True Or CheckDimR.Checked = True Or CheckDimD.Checked = True Then
            sw2 = True
            '寸法設定文字列を取得
            stSunpo = AcadReg.GetEnv("SUNPO")
            ' Dimension-line spacing is DIMDLI divided by the annotation scale when annotative,
            ' else DIMDLI times DIMSCALE; e.g. DIMDLI 3.75 with CANNOSCALEVALUE 0.01 gives 375.
            If SysVarInteger("Dimanno") = 1 Then
                annoScale = AnnotativeStates.True
                sunpo = (1 / SysVarDouble("CANNOSCALEVALUE")) * SysVarDouble("DIMDLI")
            Else
                sunpo = (SysVarDouble("DIMSCALE")) * SysVarDouble("DIMDLI")
            End If
        End If
        '作図
        Dim stPt As Point3d
        ' Repeats until GetPoint returns False, for example when the user cancels the point
        ' prompt.
        Do While IxveNia.SolneviaEditorInput.SolneviaPrompt.GetPoint("梁の基準点を指定", stPt) = True
            'オフセットを適用した基準点を作成
            Dim offsetPt As Point3d = New Point3d(stPt.X - Slab_M + (Beam_W / 2), stPt.Y, stPt.Z)
            '開始点、終了点を取得
            Dim edgePt As ObjectIdCollection = Module1.DrawingBeam(offsetPt, Beam_W, Beam_H, Slab_Thic, Slab_Thic2, Slab_SL1, Slab_SR1, layerBeam, layerBeam2, sw)
            '寸法線の作成
            If sw2 = True Then
                If CheckDimD.Checked = True Then
                    'ポイントを定義
                    Dim dimPtHL As New Point3d(offsetPt.X - (Beam_W / 2), offsetPt.Y - Beam_H, offsetPt.Z)
                    Dim dimPtHR As New Point3d(offsetPt.X + (Beam_W / 2), offsetPt.Y - Beam_H, offsetPt.Z)
                    Dim dimPtHLO As New Point3d(dimPtHL.X + Slab_M, dimPtHL.Y, dimPtHL.Z)
                    Dim dimPtHP As New Point3d(dimPtHL.X, dimPtHL.Y - sunpo, dimPtHL.Z)
                    Dim dimPtHP2 As New Point3d(dimPtHL.X, dimPtHL.Y - (sunpo * 2), dimPtHL.Z)
                    'Ｆ寸 幅（左）
                    SolneviaAddRotateDimension(dimPtHL, dimPtHLO, dimPtHP, -1, "", "", 0, stSunpo, Nothing, "", 1, LineWeight.ByLayer, annoScale, False, False, 1)
                    'Ｆ寸 幅（右）
                    SolneviaAddRotateDimension(dimPtHLO, dimPtHR, dimPtHP, -1, "", "", 0, stSunpo, Nothing, "", 1, LineWeight.ByLayer, annoScale, False, False, 1)
                    '外幅
                    SolneviaAddRotateDimension(dimPtHL, dimPtHR, dimPtHP2, -1, "", "", 0, stSunpo, Nothing, "", 1, LineWeight.ByLayer, annoScale, False, False, 1)
                End If
                If CheckDimL.Checked = True Then
                    'ポイントを定義
                    Dim dimPtVTL As New Point3d(offsetPt.X - (Beam_W / 2), offsetPt.Y, offsetPt.Z)
                    Dim dimPtVTL2 As New Point3d(offsetPt.X - (Beam_W / 2), offsetPt.Y - Beam_H, offsetPt.Z)
                    ' The left height dimension sits one spacing left of the left face; a rotation
                    ' of 3π/2 makes it vertical.
                    Dim dimPtVTLP As New Point3d(dimPtVTL.X - sunpo, dimPtVTL.Y, dimPtVTL.Z)
                    '左側高さ
                    SolneviaAddRotateDimension(dimPtVTL, dimPtVTL2, dimPtVTLP, -1, "", "", (Math.PI * 3 / 2), stSunpo, Nothing, "", 1, LineWeight.ByLayer, annoScale, False, False, 1)
                End If
                If CheckDimR.Checked = True Then
                    'ポイントを定義
                    Dim dimPtVTR As New Point3d(offsetPt.X + (Beam_W / 2), offsetPt.Y, offsetPt.Z)
                    Dim dimPtVTR2 As New Point3d(offsetPt.X + (Beam_W / 2), offsetPt.Y - Beam_H, offsetPt.Z)
                    ' Mirrors the left height dimension one spacing to the right, using a π/2
                    ' rotation.
                    Dim dimPtVTRP As New Point3d(dimPtVTR.X + sunpo, dimPtVTR.Y, dimPtVTR.Z)
                    '右側高さ
                    SolneviaAddRotateDimension(dimPtVTR, dimPtVTR2, dimPtVTRP, -1, "", "", (Math.PI / 2), stSunpo, Nothing, "", 1, LineWeight.ByLayer, annoScale, False, False, 1)
                End If
            End If
            'グラフィック再描画
            Autodesk.AutoCAD.ApplicationServices.Application.UpdateScreen()
            '単発での作図なら終了
            If conti = False Then
                ' Without the continuous checkbox, only one beam is drawn per OK.
                Exit Do
            End If
        Loop
    End Sub
#End Region
#Region "画層"
    Private Sub CheckBoxLyr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxLyr.CheckedChanged
        ' Locks both combos to the current layer; unchecking re-enables them but leaves the
        ' current layer name in them.
        If CheckBoxLyr.Checked = True Then
            ComboBoxLyr.Text = adds.SysVar.SysVarString("CLAYER")
            ComboBoxLyr.Enabled = False
            ComboBoxLyr2.Text = adds.SysVar.SysVarString("CLAYER")
            ComboBoxLyr2.Enabled = False
        Else
            ComboBoxLyr.Enabled = True
            ComboBoxLyr2.Enabled = True
        End If
    End Sub
#End Region
#Region "RadioButton"
    Private Sub RadioButton1_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        ' Visibility is reset first so the type-2 boxes reappear when this button becomes
        ' unchecked; RadioButton2's handler only swaps the picture. TextBoxSL stays visible in
        ' both modes because it also holds the plain type's thickness.
        TextBoxSL1.Visible = True
        TextBoxSR1.Visible = True
        TextBoxSR.Visible = True
        If RadioButton1.Checked = True Then
            PictureBox1.Image = My.Resources.Beam0

            TextBoxSL1.Visible = False
            TextBoxSR1.Visible = False
            TextBoxSR.Visible = False
        End If
    End Sub
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked = True Then
            PictureBox1.Image = My.Resources.Beam1
        End If
    End Sub
#End Region
    Private Sub SaveInputData()
        AcadReg.SetEnvA("Beam_W", TextBoxW.Text)
        AcadReg.SetEnvA("Beam_H", TextBoxH.Text)
        AcadReg.SetEnvA("Beam_XL", TextBoxXL.Text)
        AcadReg.SetEnvA("Beam_XR", TextBoxXR.Text)
        AcadReg.SetEnvA("Beam_SL", TextBoxSL.Text)
        AcadReg.SetEnvA("Beam_SR", TextBoxSR.Text)
        AcadReg.SetEnvA("Beam_SL1", TextBoxSL1.Text)
        AcadReg.SetEnvA("Beam_SR1", TextBoxSR1.Text)
        ' These strings must match the "Beam_Type2" test in the load handler; anything other than
        ' type 2 is saved as type 1.
        Dim radioType As String = "Beam_Type1"
        If RadioButton2.Checked Then
            radioType = "Beam_Type2"
        End If
        AcadReg.SetEnvA("Beam_Type", radioType)
        ' Saves the "CLAYER" marker instead of the layer name, so the load handler leaves the
        ' combos at their defaults.
        If CheckBoxLyr.Checked = True Then
            AcadReg.SetEnvA("Beam_Layer1", "CLAYER")
            AcadReg.SetEnvA("Beam_Layer2", "CLAYER")
        Else
            AcadReg.SetEnvA("Beam_Layer1", ComboBoxLyr.Text)
            AcadReg.SetEnvA("Beam_Layer2", ComboBoxLyr2.Text)
        End If

    End Sub
End Class
