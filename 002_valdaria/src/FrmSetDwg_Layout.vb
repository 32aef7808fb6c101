' Reads the plot settings of the current AutoCAD layout and lets the user edit the printer, paper,
' orientation, plot offset, plot style, plot type, layer and layout background colour, then writes
' them back on OK. The Load handler fills every list inside one transaction. The OK handler
' validates the input, sets DIMSCALE when asked, applies the background colour, calls Set_Layout
' to pick, create or rename the layout and push the settings, and can call Save_PageSetup to store
' a named page setup. Two arrays tie lists to data: strMediaNameS runs parallel to the ComboSize
' items, and PageSetup runs parallel to the ComboBoxPS items shifted by one for the leading "なし"
' entry. Selection events chain the work: a printer choice rebuilds the paper list, a paper choice
' refills width, height and orientation, and a page-setup choice restores its printer, paper and
' style values.
Option Compare Text
Option Explicit On 

Imports System.Windows.Forms.Control
Imports System.Collections.Specialized
Imports IxveNia.SolneviaEditorInput.SolneviaMessage
Imports IxveNia.SolneviaLibrary.SolneviaLibrary
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.IO

Public Class FrmSetDwg_Layout

#Region " プロパティ "
    ''' <summary>
    ''' Printable-area margins taken from PlotPaperMargins.MinPoint in Set_Layout before the border
    ''' rectangle is drawn; X and Y are exchanged when the layout is rotated 90 degrees.
    ''' </summary>
    Private dblMrgX As Double
    Private dblMrgY As Double
    ''' <summary>
    ''' Paper width and height read from the layout at load; Change_ConfigName accepts an ISO paper
    ''' whose device size lies within 20 units of both values.
    ''' </summary>
    Private dblPWidth As Double
    Private dblPHeight As Double
    ''' <summary>
    ''' Canonical media name of the layout's paper, set before the printer list fires
    ''' Change_ConfigName so that the matching paper can be preselected; after that it holds the
    ''' shown text of the selected paper.
    ''' </summary>
    Private strCnMediaName As String
    ''' <summary>
    ''' Canonical media names, one per ComboSize item and in the same order, so
    ''' ComboSize.SelectedIndex indexes straight into this array for size lookups, Set_Layout and
    ''' Save_PageSetup.
    ''' </summary>
    Private strMediaNameS() As String
    ''' <summary>
    ''' Page-setup records, each an ArrayList read by fixed position: 0 name, 1 printer, 2 canonical
    ''' media, 3 centred, 4 and 5 offsets, 6 rotation, 7 plot type, 8 and 9 style flags, 10 style
    ''' sheet, 11 to 19 units, flags and scale. Record k belongs to ComboBoxPS item k+1.
    ''' </summary>
    Private PageSetup() As ArrayList
    Private blnChange As Boolean
#End Region

    Private AcadReg As adds.AcadRegistry = adds.AcadRegistry.GetInstance()


    ''' <summary>
    ''' Runs once when the form opens and seeds every control from the active document: the current
    ''' layout's PlotSettings, system variables, and the device, style, page-setup and layer lists.
    ''' Setting ComboPlot.SelectedIndex here runs Change_ConfigName, which builds the paper list, so
    ''' the stored paper name and size must be set before that.
    ''' </summary>
    Private Sub SetDwg_Layout_Load(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) _
                                   Handles MyBase.Load
        Dim intPos As Integer
        Dim ptC2d As Point2d

        'ページ設定を取得
        Dim Db As Database = DocumentManager.MdiActiveDocument.Database
        ' On the normal path the transaction is committed. An AutoCAD exception aborts it. The
        ' Finally block disposes it on every path, including when another exception type is only
        ' reported.
        Dim acTransManager As TransactionManager = Db.TransactionManager
        Dim acTrans As Transaction
        acTrans = acTransManager.StartTransaction()
        Try
            Dim blnCurLayout As Boolean
            Dim strWindowsCD As String
            Dim Dwg_Layout As Layout
            Dim Layout_Manager As LayoutManager
            Dim LayoutName As String
            Dim ObjectID_Layout As ObjectId
            Dim pPlySet As PlotSettings
            Dim blnOrientH As Boolean
            Dim blnVP As Boolean
            Dim blnShowPS As Boolean
            Dim blnSame As Boolean
            Dim strSystemPSName As String = String.Empty
            Dim blnSaveChange As Boolean
            Dim strName As String
            Dim strPPURs As String
            Dim strColor As String = String.Empty
            Dim strSze() As String = New String() {"", "", "", ""}
            Dim strBuf As String = String.Empty
            Dim dblX As Double
            Dim dblY As Double
            Dim PaperSize As Point2d
            Dim ScStyleCollection As StringCollection
            Dim DevList As StringCollection
            Dim strPStyleList As String = Nothing
            Dim Lp As Integer
            Dim PStyleSize As Integer
            Dim tmpRange As Extents2d
            Dim strConfig As String
            Dim strStyle As String = Nothing
            Dim ConfigName As String = ""
            Dim strX As String
            Dim strY As String
            Dim blnLayer As Boolean
            Dim intString As Integer
            Dim TmpArray(1) As Double
            Dim strLayer As String
            Dim dblDim As Double
            Dim dblLtS As Double
            Dim CurrentLayer As String

            Try
                ' The layout that is current when the dialog opens is read, and its name is
                ' prefilled as the name the OK handler will apply.
                Layout_Manager = LayoutManager.Current
                LayoutName = Layout_Manager.CurrentLayout

                Me.TextBoxLayout.Text = LayoutName

                ObjectID_Layout = Layout_Manager.GetLayoutId(LayoutName)
                Dwg_Layout = DirectCast(acTrans.GetObject(ObjectID_Layout, OpenMode.ForRead), Layout)
                ' Layout derives from PlotSettings, so this one read-only object serves for every
                ' plot property read below.
                pPlySet = Dwg_Layout

                ' Pオフセットが印刷可能領域を基準としているか、
                ' 用紙のエッジを基準としているかを調べる処理　2009/04/17
                Dim plotOffset As Integer = adds.SysVar.SysVarInteger("PLOTOFFSET")
                ' PLOTOFFSET decides which reference the offset boxes use. The same value later
                ' decides whether the margin is added here and subtracted again in Set_Layout.
                If plotOffset = 0 Then ' PLOTOFFSETが0の場合、印刷可能領域を基準としていることを明示する
                    Me.LabelPoffset.Text = "(基準は印刷可能領域)"
                Else
                    Me.LabelPoffset.Text = "(基準は用紙のエッジ)"
                End If

                'Format combo boxes for Base and X,Y fields on Printer tab.
                strSze(0) = "左下"
                strSze(1) = "右下"
                strSze(2) = "左上"
                strSze(3) = "右上"
                ' The base-point entries are added in this order. Set_Layout compares
                ' ComboBase.Text with these exact strings to pick the paper corner for the frame
                ' block, so renaming one here needs the same change there.
                For Lp = 0 To 3
                    ComboBase.Items.Add(strSze(Lp))
                Next
                ComboBase.SelectedIndex = 0

                'Set ptions for Plot Settings combo box.
                ComboBoxPType.Items.Add("表示画面")
                ComboBoxPType.Items.Add("オブジェクト範囲")
                ComboBoxPType.Items.Add("レイアウト")

                ' These are stored in fields before the printer combo is set, because the index
                ' change below runs Change_ConfigName, which uses them to choose the initial
                ' paper.
                strCnMediaName = pPlySet.CanonicalMediaName
                PaperSize = pPlySet.PlotPaperSize
                dblPWidth = PaperSize.X
                dblPHeight = PaperSize.Y

                'Get system printer.
                strConfig = pPlySet.PlotConfigurationName
                Lp = 0
                blnSame = True

                ' With Option Compare Text, Like ignores case and each device name acts as the
                ' pattern, so a name containing *, ? or # matches more widely. blnSame starts True
                ' and turns False on any match, and the last matching device wins. Example:
                ' devices A, B, C with only C matching gives intPos 2.
                DevList = adds.PlotTools.GetPlotDeviceList
                For Each strBuf In DevList
                    ComboPlot.Items.Add(strBuf)
                    If strConfig Like strBuf Then
                        intPos = Lp
                        blnSame = False
                    End If
                    Lp += 1
                Next

                ' With no match, ComboPlot stays unselected, so Change_ConfigName does not run and
                ' the paper list stays empty until the user picks a printer.
                If blnSame Then
                    MsgBox("使えないプリンタ名「" & strConfig & _
                           "」が設定されています。" & vbCrLf & _
                           "このプリンタ名を無視します。",
                           MsgBoxStyle.Exclamation)
                Else
                    ' Setting the index raises ComboPlot_SelectedIndexChanged, which fills
                    ' ComboSize and strMediaNameS for this device.
                    ComboPlot.SelectedIndex = intPos
                End If

                'Get plot style list appropriate for the plot style mode.
                blnLayer = adds.SysVar.SysVarInteger("PSTYLEMODE")
                If blnLayer Then
                    strStyle = "ctb"
                Else
                    strStyle = "stb"
                End If

                ComboPStyle.Items.Add("なし")
                intString = 0
                Lp = 0

                ' Only files whose last three characters equal the extension for the current mode
                ' are listed, compared in upper case. A name shorter than three characters makes
                ' Substring throw, which ends loading through the generic Catch below.
                ScStyleCollection = adds.PlotTools.GetStyleSheetList
                For Each strConfig In ScStyleCollection

                    PStyleSize = Len(strConfig)
                    If UCase(strConfig.Substring(PStyleSize - 3, 3)) = UCase(strStyle) Then
                        ComboPStyle.Items.Add(strConfig)
                        If strConfig = ConfigName Then
                            intString = Lp
                        End If
                        Lp += 1
                    End If
                Next
                If intString > 0 Then
                    ComboPStyle.SelectedIndex = intString
                Else
                    ComboPStyle.SelectedIndex = 0
                End If

                ' Rotation is compared by enum name. 90 and 270 degrees mark the layout as
                ' rotated, which later flips the orientation buttons and swaps the offset values.
                strColor = pPlySet.PlotRotation.ToString
                If strColor = PlotRotation.Degrees090.ToString Or strColor = PlotRotation.Degrees270.ToString Then
                    blnVP = True
                Else
                    blnVP = False
                End If

                If pPlySet.ShowPlotStyles = True Then
                    blnShowPS = True
                Else
                    blnShowPS = False
                End If

                strSystemPSName = pPlySet.PlotType.ToString
                ' PlotCentered is a Boolean stored in an Integer, so it becomes -1 or 0. The later
                ' comparisons with True and False still work because VB converts True to -1.
                intString = pPlySet.PlotCentered

                If intString = True Then
                    Me.CheckBoxPc.Checked = True
                Else
                    ' The origin and the margin minimum are captured only when the plot is not
                    ' centred; they feed the offset boxes further down.
                    Dim ptBuf As Point2d
                    ptBuf = pPlySet.PlotOrigin
                    TmpArray(0) = ptBuf.X : TmpArray(1) = ptBuf.Y

                    'Set margin values.
                    tmpRange = pPlySet.PlotPaperMargins
                    ptC2d = tmpRange.MinPoint
                    Dim ptBufMax As Point2d
                    ptBufMax = tmpRange.MaxPoint
                End If

                ' When the layout plots with styles, its style sheet name is put into ComboPStyle.
                ' A failure here is reported and loading carries on.
                If pPlySet.PlotPlotStyles = True Then
                    Me.CheckBoxPStyle.Checked = True
                    strPPURs = pPlySet.CurrentStyleSheet
                    Dim BlnUFlg As Boolean
                    BlnUFlg = False
                    Try
                        If Not strPPURs = "" Then
                            Me.ComboPStyle.Text = strPPURs
                        Else
                            Me.ComboPStyle.SelectedIndex = 0
                        End If
                    Catch
                        Call ErrMessage("使えない印刷スタイル名「" & strPPURs & _
                                        "」が設定されています。" & vbCrLf & _
                                        "この印刷スタイル名を無視します。")
                        BlnUFlg = True
                    End Try
                End If
                'Set plot orientation. Defaults to portrait if no setting
                'or if in landscape in dialog box.
                If blnVP = True Then
                    If Me.OptionButtonH.Checked Then Me.OptionButtonV.Checked = True _
                        Else Me.OptionButtonH.Checked = True
                End If

                'Use print style.
                If blnShowPS Then Me.CheckBoxShow.Checked = True

                'Set print style.
                If strPPURs <> "" Then Me.ComboPStyle.Text = strPPURs

                'Set plot type.
                Select Case strSystemPSName
                    Case "Extents"
                        Me.ComboBoxPType.Text = "オブジェクト範囲"
                    Case "Layout"
                        Me.ComboBoxPType.Text = "レイアウト"
                    Case Else
                        Me.ComboBoxPType.Text = "表示画面"
                End Select


                'Sets the offset values.
                If intString = False Then
                    Me.TextBoxPoX.Text = TmpArray(0).ToString
                    Me.TextBoxPoY.Text = TmpArray(1).ToString
                End If

                ' When PLOTOFFSET is not 0, the margin minimum is added to the stored origin so
                ' the value is shown from the paper edge. For a rotated layout X and Y are
                ' swapped. Example: origin (5, 5) and margin minimum (3.2, 4) give X 8.2 and Y
                ' 9.0, or X 9.0 and Y 8.2 when rotated. Set_Layout reverses both steps.
                If intString = False Then
                    Dim POX As Double
                    Dim POY As Double

                    If plotOffset = 0 Then   '印刷オフセットenter基準変数
                        POX = TmpArray(0)
                        POY = TmpArray(1)
                    Else
                        POX = TmpArray(0) + ptC2d.X
                        POY = TmpArray(1) + ptC2d.Y
                    End If

                    If blnVP = True Then
                        'Reverse offset settings for dialog box if landscape.
                        If blnVP Then
                            dblDim = POX : POX = POY : POY = dblDim
                        End If
                    End If

                    Me.TextBoxPoX.Text = Format(POX, "0.0")
                    Me.TextBoxPoY.Text = Format(POY, "0.0")

                End If

                ' Loads the page setups of the current drawing. An empty drawing returns a first
                ' slot of Nothing, so only "なし" is added. Selecting index 0 fires
                ' ComboBoxPS_SelectedIndexChanged, which ignores "なし".
                PageSetup = adds.PlotTools.GetPageSetup


                'Set page set.
                Me.ComboBoxPS.Items.Add("なし")
                If IsNothing(PageSetup(0)) = False Then
                    For intString = 0 To UBound(PageSetup)
                        Me.ComboBoxPS.Items.Add(PageSetup(intString)(0))
                    Next
                End If
                Me.ComboBoxPS.SelectedIndex = 0


                blnLayer = adds.SysVar.SysVarInteger("PSLTSCALE")

                dblLtS = adds.SysVar.SysVarDouble("LTSCALE")
                ' With DIMANNO 1 the check box is disabled. Otherwise it is preticked when
                ' DIMSCALE is already 0, and the OK handler writes DIMSCALE 0 whenever it is
                ' ticked.
                If adds.SysVar.SysVarInteger("DIMANNO") = 1 Then
                    Me.CheckBoxPD.Enabled = False
                Else
                    dblDim = adds.SysVar.SysVarDouble("DIMSCALE")
                    If dblDim = 0.0 Then Me.CheckBoxPD.Checked = True
                End If

                'レイアウトタブの背景色設定
                Me.ComboBoxColor.Items.Add("黒")
                Me.ComboBoxColor.Items.Add("グレー")
                Me.ComboBoxColor.Items.Add("白")
                Get_LayoutBackgrndColor()

                ' The current layer is preselected. Names compare without regard to case under
                ' Option Compare Text, and j stays 0 when no name matches, which selects the first
                ' layer.
                CurrentLayer = adds.SysVar.SysVarString("CLAYER")

                Dim i, j As Integer
                i = 0 : j = 0
                Dim layerlst As ArrayList = Nothing
                adds.Tools.getLayerNames(layerlst)
                For Each s As String In layerlst
                    ComboBoxLyr.Items.Add(s)
                    If CurrentLayer = s Then
                        j = i
                    End If
                    i += 1
                Next
                ComboBoxLyr.SelectedIndex = j

                ' Commit is reached only when every step above succeeded.
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
                Call ErrMessage(ex, "「レイアウト－図面設定」ダイアログボックス でエラー")
            Catch
                Call ErrMessage("「レイアウト－図面設定」ダイアログボックス でエラー")
            End Try
        Finally
            acTrans.Dispose()
        End Try

    End Sub


    ''' <summary>
    ''' Checks run in this order: layout name, duplicate name, invalid characters, frame file,
    ''' page-setup name, empty plot style. The first refusal leaves through Exit Sub before anything
    ''' is written. Only after every check passes does the handler change DIMSCALE, the background
    ''' colour, the layout and the page setup, and then close the form, which fires
    ''' SetDwg_Layout_Closed.
    ''' </summary>
    Private Sub CommandButtonOK_Click(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) _
                                      Handles CommandButtonOK.Click

        Dim strLayoutName As String
        Dim intButton As Integer
        Dim Cnt As Integer
        Dim blnYes As Boolean
        Dim strLayout As String
        Dim LayoutNames As StringCollection = Nothing
        'レイアウト名のチェック
        strLayoutName = Me.TextBoxLayout.Text
        If strLayoutName = "" Then
            MsgBox("レイアウト名を入力してください。 ", _
                   MsgBoxStyle.Exclamation, My.Settings.AppName)
            Exit Sub
        End If

        '同じ名前のレイアウトがある場合
        If Me.CheckBoxLayout.Checked Then
            blnYes = False
            LayoutNames = adds.Tools.GetLayoutNames
            For Each strLayout In LayoutNames
                If strLayout = strLayoutName Then
                    blnYes = True
                    Exit For
                End If
            Next
            If blnYes Then
                intButton = MsgBox("｢" & strLayoutName & "｣ タブは既に存在しています。" & _
                                   vbCrLf & "設定を続けますか？ ", _
                       vbYesNo + MsgBoxStyle.Critical + vbQuestion, My.Settings.AppName)

                If intButton = MsgBoxResult.No Then
                    Me.TextBoxLayout.Focus()
                    Exit Sub
                End If
            End If
        End If

        ' Check_LayoutName returns True when the name contains a forbidden character, so True
        ' means the name is rejected.
        If Check_LayoutName(strLayoutName) Then
            MsgBox("レイアウト名に無効な文字があります。 " & strLayoutName & vbCrLf & _
                   "レイアウト名には次の文字は使用できません。" & vbCrLf & _
                   "<>/\"":?*|,=`", vbExclamation + vbApplicationModal, My.Settings.AppName)
            Exit Sub
        End If


        '図面枠のチェック　存在するか？
        If Me.OptBtn3.Checked Then
            If Me.TextBoxBlock.Text = "" Then
                MsgBox("図面枠名を入力してください。 ", _
                       MsgBoxStyle.Exclamation, My.Settings.AppName)
                Exit Sub
            End If

            'ファイルがあるか？
            If Not File.Exists(Me.TextBoxBlock.Text) Then
                MsgBox("図面枠 " & vbCr & Me.TextBoxBlock.Text & " ファイルがありません。", _
                        MsgBoxStyle.Exclamation, My.Settings.AppName)
                Exit Sub
            End If
        End If


        ' The entered name is compared with every record in PageSetup. That array holds the setups
        ' of whichever drawing was loaded last: the current one, or one chosen with
        ' CommandButtonPSR. Answering Yes lets Save_PageSetup write under the existing name.
        If Me.CheckBoxPSsave.Checked Then

            'ページ設定の保存・管理　変更　2010.04
            '同じ名前のページ設定をチェック
            Dim strConfig As String
            strConfig = Me.TextBoxPSsave.Text
            If strConfig = "" Then
                MsgBox("ページ設定名を入力してください。 ", _
                       MsgBoxStyle.Exclamation, My.Settings.AppName)
                Exit Sub
            End If
            '設定済みのページ設定名を検索　変更
            For Cnt = 0 To UBound(PageSetup)
                ' An empty first slot means the drawing has no page setups (as at load).
                If IsNothing(PageSetup(Cnt)) = False AndAlso strConfig = PageSetup(Cnt)(0).ToString Then
                    intButton = MsgBox("ページ設定 " & strConfig & " は既に定義されています。" & vbCrLf & _
                                       "再定義しますか？" & vbCrLf, _
                                       vbYesNo + MsgBoxStyle.Critical + vbQuestion, My.Settings.AppName)
                    If intButton = MsgBoxResult.No Then
                        Me.TextBoxPSsave.Focus()
                        Exit Sub
                    End If
                End If
            Next

        End If

        '印刷スタイル名チェック
        If Me.CheckBoxPStyle.Checked Or Me.CheckBoxShow.Checked Then
            If Me.ComboPStyle.Text = "なし" Then
                intButton = MsgBox("印刷スタイル名が「なし」に設定されています。" & vbCrLf & _
                                    "設定を続けますか？ ", _
                        vbYesNo + MsgBoxStyle.Critical + vbQuestion, My.Settings.AppName)
                If intButton = MsgBoxResult.No Then
                    Me.ComboPStyle.Focus()
                    Exit Sub
                End If
            End If

        End If

        ' DIMSCALE is written before the layout work, so it is set even if Set_Layout later
        ' reports an error.
        If Me.CheckBoxPD.Checked = True Then
            adds.SysVar.SysVarDouble("DIMSCALE") = 0
        End If

        'レイアウトタブの背景色を設定
        Call Set_LayoutBackgrndColor()
        'レイアウト設定
        Call Set_Layout()

        ' Save_PageSetup runs after Set_Layout and reads the same control values that were just
        ' applied to the layout.
        If Me.CheckBoxPSsave.Checked Then
            '新規ページを保存
            Call Save_PageSetup()
        End If

        ' Closing raises the Closed event, where the viewport dialog may open after this form is
        ' hidden.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Lets the user pick another drawing and replaces PageSetup with that drawing's page setups,
    ''' then rebuilds ComboBoxPS with "なし" first. Cancelling leaves strBuf as Nothing, which also
    ''' equals an empty string in VB, so PageSetup keeps its previous contents and the list is
    ''' rebuilt from them.
    ''' </summary>
    Private Sub CommandButtonPSR_Click(ByVal sender As System.Object, _
                                       ByVal e As System.EventArgs) _
                                       Handles CommandButtonPSR.Click

        Dim intString As Integer
        Dim strBuf As String = Nothing

        With Me.OpenFileDialog1
            .Filter = "図面 (*.dwg)|*.dwg"
            .Title = "ページ設定図面"
            .CheckFileExists = True
            'ファイルが選択されたら、[ファイル名]ボックスに選択したファイルのパス名を表示する()
            If Me.OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                If Len(.FileName) = 0 Then
                    MsgBox("ページ設定図面名の取得に失敗しました。", _
                           MsgBoxStyle.Critical, My.Settings.AppName)
                    Exit Sub
                Else
                    strBuf = .FileName
                End If
            End If
        End With

        '図面の設定を読み込む
        Me.ComboBoxPS.Items.Clear()

        If strBuf <> Nothing Then
            PageSetup = adds.PlotTools.GetPageSetupDBX(strBuf)
        End If

        Me.ComboBoxPS.Items.Add("なし")
        For intString = 0 To UBound(PageSetup)
            Me.ComboBoxPS.Items.Add(PageSetup(intString)(0))
        Next

        Me.ComboBoxPS.SelectedIndex = 0

    End Sub


    ''' <summary>
    ''' The block path is cleared before the dialog opens, so cancelling leaves it empty. The OK
    ''' handler then asks for a frame name when OptBtn3 is checked.
    ''' </summary>
    Private Sub CommandButtonR_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) _
                                     Handles CommandButtonR.Click

        Me.TextBoxBlock.Text = ""

        With Me.OpenFileDialog1
            .Filter = "図面 (*.dwg)|*.dwg"
            .Title = "図面枠を選択"
            .CheckFileExists = True
            If Me.OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                If Len(.FileName) = 0 Then
                    MsgBox("図面枠ファイル名の取得に失敗しました。", _
                           MsgBoxStyle.Critical, My.Settings.AppName)
                    Exit Sub
                Else
                    Me.TextBoxBlock.Text = .FileName
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' The form is hidden first so the viewport dialog appears alone. Its result is not used, and
    ''' the Using block disposes it once it returns.
    ''' </summary>
    Private Sub SetDwg_Layout_Closed(ByVal sender As Object, ByVal e As System.EventArgs) _
                                            Handles MyBase.Closed

        Me.Hide()

        If Me.CheckBoxVP.Checked Then

            Using VPDG As New FrmSet_ViewPorts
                Dim doRet As System.Windows.Forms.DialogResult
                doRet = ShowModalDialog(VPDG)
            End Using

        End If
    End Sub

    ''' <summary>
    ''' Centred plotting ignores the offset, so the offset boxes and their labels are disabled.
    ''' Set_Layout also skips setting the origin when this box is ticked.
    ''' </summary>
    Private Sub CheckBoxPc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxPc.CheckedChanged
        If Me.CheckBoxPc.Checked Then
            Me.TextBoxPoX.Enabled = False
            Me.TextBoxPoY.Enabled = False
            Me.Label14.Enabled = False
            Me.Label15.Enabled = False
            Me.Label16.Enabled = False
            Me.Label17.Enabled = False
        Else
            Me.TextBoxPoX.Enabled = True
            Me.TextBoxPoY.Enabled = True
            Me.Label14.Enabled = True
            Me.Label15.Enabled = True
            Me.Label16.Enabled = True
            Me.Label17.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' The style combo stays enabled while either CheckBoxPStyle or CheckBoxShow is ticked. This
    ''' handler and the next one each disable it only when the other box is also clear.
    ''' </summary>
    Private Sub CheckBoxPStyle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxPStyle.CheckedChanged
        If Me.CheckBoxPStyle.Checked Then
            Me.ComboPStyle.Enabled = True
            Me.LabelPS.Enabled = True
            Me.CheckBoxShow.Enabled = True
        Else
            If Me.CheckBoxShow.Checked = False Then
                Me.ComboPStyle.Enabled = False
                Me.LabelPS.Enabled = False
            End If
        End If
    End Sub

    Private Sub CheckBoxShow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxShow.CheckedChanged
        If Me.CheckBoxShow.Checked Then
            Me.ComboPStyle.Enabled = True
            Me.LabelPS.Enabled = True
        Else
            If Me.CheckBoxPStyle.Checked = False Then
                Me.ComboPStyle.Enabled = False
                Me.LabelPS.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' In save mode the page-setup combo and its browse button are hidden. The selection they held
    ''' before is still read by Save_PageSetup to copy units, flags and scale.
    ''' </summary>
    Private Sub CheckBoxPSsave_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxPSsave.CheckedChanged
        If Me.CheckBoxPSsave.Checked Then
            Me.ComboBoxPS.Visible = False
            Me.CommandButtonPSR.Visible = False
            Me.TextBoxPSsave.Focus()
        Else
            Me.ComboBoxPS.Visible = True
            Me.CommandButtonPSR.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The frame-block controls are usable only with OptBtn3, the option the OK handler checks
    ''' before requiring a block file.
    ''' </summary>
    Private Sub OptBtn3_CheckedChanged(ByVal sender As System.Object, _
                                       ByVal e As System.EventArgs) Handles OptBtn3.CheckedChanged
        If Me.OptBtn3.Checked Then
            Me.Label2.Enabled = True
            Me.ComboBase.Enabled = True
            Me.CommandButtonR.Enabled = True
            Me.TextBoxBlock.Enabled = True
        Else
            Me.Label2.Enabled = False
            Me.ComboBase.Enabled = False
            Me.CommandButtonR.Enabled = False
            Me.TextBoxBlock.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Passing False keeps the user's orientation choice and only redraws the preview image.
    ''' </summary>
    Private Sub OptionButtonH_CheckedChanged(ByVal sender As System.Object, _
                                             ByVal e As System.EventArgs) _
                                             Handles OptionButtonH.CheckedChanged

        Call Check_PaperVH(False)
    End Sub

    ''' <summary>
    ''' Hides all four preview images, then shows one chosen by paper shape and the H button: wide
    ''' with H gives Image1, wide with V gives Image2, tall or square with H gives Image3, and tall
    ''' or square with V gives Image4. With FLG True the buttons are first forced to match the
    ''' shape. Example: W 297, H 210 and FLG True check H and show Image1.
    ''' </summary>
    Private Sub Check_PaperVH(ByVal FLG As Boolean)

        'Changes image showing orientation.

        Dim dblW As Double
        Dim dblH As Double

        'Display appropriate image.

        Me.Image1.Visible = False
        Me.Image2.Visible = False
        Me.Image3.Visible = False
        Me.Image4.Visible = False

        ' If either box is empty, all four images stay hidden.
        If Me.TextBoxW.Text = "" Or Me.TextBoxH.Text = "" Then
            Exit Sub
        End If

        ' The text boxes are converted implicitly to Double, so text that is not a number throws
        ' here.
        dblW = Me.TextBoxW.Text
        dblH = Me.TextBoxH.Text

        If dblW > dblH Then
            If FLG Then Me.OptionButtonH.Checked = True
            If Me.OptionButtonH.Checked Then
                Me.Image1.Visible = True
            Else
                Me.Image2.Visible = True
            End If
        Else
            If FLG Then Me.OptionButtonV.Checked = True
            If Me.OptionButtonH.Checked Then
                Me.Image3.Visible = True
            Else
                Me.Image4.Visible = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds ComboSize for the device named in ComboPlot and keeps strMediaNameS parallel to it.
    ''' It then preselects the paper that best matches strCnMediaName or the stored size.
    ''' </summary>
    Private Sub Change_ConfigName()

        'Changes the available paper sourcees for the specified printer.

        Dim strConfig As String
        Dim strKind As String
        Dim intString As Integer
        Dim Lp As Integer
        Dim strSource As String

        strConfig = Me.ComboPlot.Text
        Me.ComboSize.Items.Clear()

        'Get preferred paper source.

        Dim MedialNames As StringCollection = Nothing
        Dim LocalizedNames As StringCollection = Nothing
        If adds.PlotTools.GetMediaNames(strConfig, MedialNames, LocalizedNames) Then
            Lp = 0
            intString = 0
            ReDim strMediaNameS(0)
            For Each strSource In MedialNames
                strKind = LocalizedNames.Item(Lp)
                ' Localized names containing the user-defined markers (checked after conversion to
                ' narrow characters) or "指定" are left out, and so are empty names. Each kept entry
                ' goes to ComboSize, and its canonical name goes to the same index in
                ' strMediaNameS.
                If (Not StrConv(strKind, VbStrConv.Narrow) Like "*ﾕｰｻﾞ*" And _
                    Not StrConv(strKind, VbStrConv.Narrow) Like "*ユーザ*" And _
                    Not strKind Like "*指定*" And _
                    Not strKind = String.Empty) Then
                    Me.ComboSize.Items.Add(strKind)
                    ReDim Preserve strMediaNameS(intString)
                    strMediaNameS(intString) = MedialNames.Item(Lp)
                    intString += 1
                End If
                Lp += 1
            Next
            ' 用紙サイズ選択変更処理の修正
            Dim ptCnMediaSize As Point2d
            ' Each entry is tested in this order: a Like pattern, then a substring match either
            ' way (both ignore case under Option Compare Text), then, for names starting with
            ' "ISO", a device size within 20 units in both directions. Example: a stored size of
            ' 297 × 210 and an ISO entry of 297.0 × 210.0 match.
            For Lp = 0 To UBound(strMediaNameS)
                If strCnMediaName Like strMediaNameS(Lp) Then
                    Exit For
                    ' 2010/1/21に追記
                ElseIf InStr(strMediaNameS(Lp), strCnMediaName) <> 0 Or _
                            InStr(strCnMediaName, strMediaNameS(Lp)) <> 0 Then
                    Exit For
                ElseIf Mid(strMediaNameS(Lp), 1, 3) = "ISO" Then

                    ptCnMediaSize = adds.PlotTools.GetMediaSize(strConfig, strMediaNameS(Lp))

                    'データを数値変換　2010/2/2に追記
                    If Math.Abs(ptCnMediaSize.X - dblPWidth) < 20 And _
                               Math.Abs(ptCnMediaSize.Y - dblPHeight) < 20 Then
                        Exit For
                    End If
                End If
            Next

            'Select first value in list.
            If Me.ComboSize.Items.Count - 1 >= Lp Then
                Me.ComboSize.SelectedIndex = Lp
            Else
                Me.ComboSize.SelectedIndex = 0
            End If

            'データの再変換は必要ないか？　2010/2/2
            strCnMediaName = Me.ComboSize.Text
            dblPWidth = ptCnMediaSize.X
            dblPHeight = ptCnMediaSize.Y
        End If

    End Sub

    ''' <summary>
    ''' Index −1 occurs when the list is cleared and is skipped. Otherwise the device size of the
    ''' chosen paper fills the width and height boxes, Check_PaperSize rounds them and sets the
    ''' buttons by shape, and Check_PaperVH redraws the image.
    ''' </summary>
    Private Sub ComboSize_SelectedIndexChanged(ByVal sender As System.Object, _
                                               ByVal e As System.EventArgs) _
                                               Handles ComboSize.SelectedIndexChanged
        'Changes media size when a new paper source is chosen.

        Dim strConfig As String
        Dim ptPSSz As Point2d
        Dim index As Integer


        strConfig = Me.ComboPlot.Text
        index = Me.ComboSize.SelectedIndex

        If index >= 0 Then

            ptPSSz = adds.PlotTools.GetMediaSize(strConfig, strMediaNameS(index))
            Me.TextBoxW.Text = ptPSSz.X.ToString
            Me.TextBoxH.Text = ptPSSz.Y.ToString

            Call Check_PaperSize()

            Call Check_PaperVH(Me.OptionButtonV.Checked)

        End If

    End Sub

    ''' <summary>
    ''' Change_PageSetup is called only for a real page setup; "なし" leaves the current controls as
    ''' they are.
    ''' </summary>
    Private Sub ComboBoxPS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxPS.SelectedIndexChanged
        If Not Me.ComboBoxPS.Text = "なし" Then
            Call Change_PageSetup()
        End If
    End Sub

#Region " 図面枠(レイアウト)設定 "

    ''' <summary>
    ''' Centring is switched off and locked for the Layout plot type. The other types re-enable the
    ''' box without ticking it.
    ''' </summary>
    Private Sub ComboBoxPType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxPType.SelectedIndexChanged
        If Me.ComboBoxPType.Text = "レイアウト" Then
            Me.CheckBoxPc.Checked = False
            Me.CheckBoxPc.Enabled = False
        Else
            Me.CheckBoxPc.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Applies the dialog to a layout. It chooses or creates the layout, sets device and paper,
    ''' then rotation, an optional border rectangle or frame block, plot-style options, plot type,
    ''' and centring or origin. Finally it switches to paper space, regenerates and zooms.
    ''' </summary>
    Private Sub Set_Layout()

        'レイアウト設定

        Dim blnOrientH As Boolean
        Dim dblSaveVal As Double
        Dim Offset(2) As Double
        Dim lngPSnum As Integer
        Dim pPlySet As Layout
        Dim ObjectID_Layout As ObjectId
        Dim strConfig As String
        Dim strBase As String
        Dim strLName As String
        Dim strShade As String
        Dim strPltType As String
        Dim blnCrt As Boolean
        Dim dblW As Double
        Dim dblH As Double
        Dim VPos As Integer
        Dim LayoutManager_ALT As LayoutManager
        Dim LayoutNames As StringCollection = Nothing
        Dim strLayout As String
        Dim tmpRange As Extents2d
        Dim strLayoutName As String
        Dim AddPline As Point2dCollection
        Dim intRet As Integer
        Dim ptBase As Point2d
        Dim ptB As Point3d

        Try
            '新規レイアウトが作成した場合
            LayoutManager_ALT = LayoutManager.Current
            strLName = Me.TextBoxLayout.Text

            VPos = CInt(adds.SysVar.SysVarInteger("PLOTOFFSET"))

            '新規にレイアウトを作成が指定されていない場合の処理
            'レイアウト名が既に存在しているか調べてから処理
            blnCrt = False
            LayoutNames = adds.Tools.GetLayoutNames
            For Each strLayout In LayoutNames
                If strLayout = strLName Then
                    blnCrt = True
                    Exit For
                End If
            Next


            '同じ名前のレイアウトが存在する
            If blnCrt Then

                'レイアウトIDを取得する
                ObjectID_Layout = LayoutManager_ALT.GetLayoutId(strLName)

                '指定されたレイアウトをカレントにする
                LayoutManager_ALT.CurrentLayout = strLName

            Else 'その他
                If Me.CheckBoxLayout.Checked Then

                    '新規にレイアウトを作成する
                    ObjectID_Layout = LayoutManager_ALT.CreateLayout(strLName) '//作成されたレイアウトIDを取得する

                    LayoutManager_ALT.CurrentLayout = strLName


                Else

                    '現在のレイアウトIDを取得する
                    ObjectID_Layout = LayoutManager_ALT.GetLayoutId(LayoutManager_ALT.CurrentLayout)

                    ' Renaming targets the layout that is current at this moment. The typed name
                    ' does not exist yet, since an existing name took the other branch.
                    LayoutManager_ALT.RenameLayout(LayoutManager_ALT.CurrentLayout, strLName)

                End If

            End If

            'カレントのレイアウトをポインタした値を取得させる
            pPlySet = adds.Tools.GetDbObject(ObjectID_Layout)

            '図面のプリンタ名を取得する
            strConfig = Me.ComboPlot.Text

            '図面サイズを取得する
            lngPSnum = Me.ComboSize.SelectedIndex

            ' The paper comes from strMediaNameS at the ComboSize index. With no paper selected
            ' the index is −1 and the array access throws, ending in the generic Catch.
            adds.PlotTools.SetLayoutPlotConfigurationName(ObjectID_Layout, strConfig, strMediaNameS(lngPSnum))

            Dim dblPaperSizeY As Double
            Dim dblPaperSizeX As Double
            Dim ptPSz As Point2d

            ptPSz = adds.PlotTools.GetMediaSize(strConfig, strMediaNameS(lngPSnum))
            dblPaperSizeX = ptPSz.X
            dblPaperSizeY = ptPSz.Y


            ' blnOrientH means rotate by 90 degrees. If the rounded width and height boxes equal
            ' the device paper size, rotation is needed only when the chosen button disagrees with
            ' the paper's shape; if they differ, the test is inverted. Example: device 297 × 210
            ' with boxes 297 and 210 and V checked rotates; boxes 210 and 297 with V checked do
            ' not rotate.
            If CInt(Me.TextBoxW.Text) = CInt(dblPaperSizeX) And _
            CInt(Me.TextBoxH.Text) = CInt(dblPaperSizeY) Then
                'modified 2007.04.15
                If dblPaperSizeX > dblPaperSizeY Then
                    If Me.OptionButtonH.Checked Then
                        blnOrientH = False
                    Else
                        blnOrientH = True
                    End If
                Else
                    If Me.OptionButtonH.Checked Then
                        blnOrientH = True
                    Else
                        blnOrientH = False
                    End If
                End If
                'End modified
            Else
                If dblPaperSizeX > dblPaperSizeY Then
                    If Me.OptionButtonH.Checked Then
                        blnOrientH = True
                    Else
                        blnOrientH = False
                    End If
                Else
                    If Me.OptionButtonH.Checked Then
                        blnOrientH = False
                    Else
                        blnOrientH = True
                    End If
                End If
            End If
            If blnOrientH = False Then
                adds.PlotTools.SetLayoutPlotRotation(ObjectID_Layout, PlotRotation.Degrees000)
            Else
                adds.PlotTools.SetLayoutPlotRotation(ObjectID_Layout, PlotRotation.Degrees090)
            End If


            'Set offset.
            'Set paper size accounting for landscape orientation.
            If Me.OptBtn1.Checked = False Then
                If blnOrientH = True Then
                    dblSaveVal = dblPaperSizeX
                    dblPaperSizeX = dblPaperSizeY
                    dblPaperSizeY = dblSaveVal
                End If
            End If

            'Set margin values.
            '印刷可能領域を印刷スタイルから取得
            tmpRange = pPlySet.PlotPaperMargins
            strLayoutName = ""
            ' A ticked CheckBoxLyr passes an empty layer name to the drawing helpers; otherwise
            ' the layer chosen in ComboBoxLyr is used.
            If Me.CheckBoxLyr.Checked = False Then
                strLayoutName = Me.ComboBoxLyr.Text
            End If
            ' The border rectangle starts at (0, 0). Each side loses twice the offset, and with
            ' PLOTOFFSET 0 also twice the margin. Example: X 297, margin 5.5 and offset 10 give a
            ' width of 297 − 11 − 20 = 266; with PLOTOFFSET not 0 the width is 277.
            If Me.OptBtn2.Checked = True Then      '線の場合、
                dblMrgX = tmpRange.MinPoint.X
                dblMrgY = tmpRange.MinPoint.Y

                'Reverse margins if landscape.
                If blnOrientH Then
                    dblSaveVal = dblMrgX : dblMrgX = dblMrgY : dblMrgY = dblSaveVal
                End If
                'end modified
                If VPos = 0 Then
                    '設定値が印刷可能領域を基準とする場合
                    AddPline = New Point2dCollection
                    AddPline.Add(New Point2d(0.0, 0.0))
                    AddPline.Add(New Point2d(dblPaperSizeX - (2 * dblMrgX) - 2 * Val(Me.TextBoxPoX.Text), 0.0))
                    AddPline.Add(New Point2d(dblPaperSizeX - (2 * dblMrgX) - 2 * Val(Me.TextBoxPoX.Text), dblPaperSizeY - (2 * dblMrgY) - 2 * Val(Me.TextBoxPoY.Text)))
                    AddPline.Add(New Point2d(0.0, dblPaperSizeY - (2 * dblMrgY) - 2 * Val(Me.TextBoxPoY.Text)))
                    intRet = 1
                    SolneviaAddPolyline(AddPline, True, strLayoutName, Nothing, "", 1.0, LineWeight.ByLayer, True, 0.0, intRet)
                Else
                    '設定値が用紙のエッジを基準とする場合
                    AddPline = New Point2dCollection
                    AddPline.Add(New Point2d(0.0, 0.0))
                    AddPline.Add(New Point2d(dblPaperSizeX - 2 * Val(Me.TextBoxPoX.Text), 0.0))
                    AddPline.Add(New Point2d(dblPaperSizeX - 2 * Val(Me.TextBoxPoX.Text), dblPaperSizeY - 2 * Val(Me.TextBoxPoY.Text)))
                    AddPline.Add(New Point2d(0.0, dblPaperSizeY - 2 * Val(Me.TextBoxPoY.Text)))
                    intRet = 1
                    SolneviaAddPolyline(AddPline, True, strLayoutName, Nothing, "", 1.0, LineWeight.ByLayer, True, 0.0, intRet)
                End If
            End If

            '図面枠の処理
            If Me.OptBtn3.Checked Then
                'Get block name.
                strBase = Me.TextBoxBlock.Text
                'Set base point.
                strShade = Me.ComboBase.Text
                ' The corner follows the possibly swapped paper size. A base text that matches
                ' none of the four leaves ptB at its default (0, 0, 0).
                If strShade = "左下" Then
                    ptB = New Point3d(0, 0, 0)
                ElseIf strShade = "右下" Then
                    ptB = New Point3d(dblPaperSizeX, 0, 0)
                ElseIf strShade = "左上" Then
                    ptB = New Point3d(0, dblPaperSizeY, 0)
                ElseIf strShade = "右上" Then
                    ptB = New Point3d(dblPaperSizeX, dblPaperSizeY, 0)
                End If
                '図面枠を置く範囲を指定
                '図面枠を置く画層は同じく基点を選択　2009/11/04
                If IO.File.Exists(strBase) Then
                    'Insert block
                    If IsNothing(adds.Tools.InsertBlk(strBase, ptB, True, strLayoutName, 1, 0)) Then
                        Call AcadMessage(strBase & " を挿入できません")
                    End If
                Else
                    Call AcadMessage("目的のブロック " & strBase & " が見つかりません")

                End If
            End If


            '印刷スタイル設定
            If Me.CheckBoxPStyle.Checked Then
                ' The plot-style flag, style sheet and show-styles flag are written from the three
                ' style controls whichever border option is chosen.
                adds.PlotTools.SetLayoutPlotPlotStyles(ObjectID_Layout, True)
            Else
                adds.PlotTools.SetLayoutPlotPlotStyles(ObjectID_Layout, False)
            End If
            strShade = Me.ComboPStyle.Text
            ' Both "None" and "なし" mean no style sheet and are sent as an empty name.
            If strShade = "None" Or strShade = "なし" Then strShade = ""
            adds.PlotTools.SetLayoutCurrentStyleSheet(ObjectID_Layout, strShade)

            If Me.CheckBoxShow.Checked Then
                adds.PlotTools.SetLayoutShowPlotStyles(ObjectID_Layout, True)
            Else
                adds.PlotTools.SetLayoutShowPlotStyles(ObjectID_Layout, False)
            End If

            '印刷範囲設定
            'Set plot type.
            strPltType = Me.ComboBoxPType.Text
            ' A text other than the three entries leaves the plot type unchanged.
            Select Case strPltType
                Case "表示画面"
                    adds.PlotTools.SetLayoutPlotType(ObjectID_Layout, PlotType.Display)
                Case "オブジェクト範囲"
                    adds.PlotTools.SetLayoutPlotType(ObjectID_Layout, PlotType.Extents)
                Case "レイアウト"
                    adds.PlotTools.SetLayoutPlotType(ObjectID_Layout, PlotType.Layout)
            End Select

            'Set plot center.
            '印刷原点を設定して印刷オフセットを求める
            If Me.CheckBoxPc.Checked Then
                adds.PlotTools.SetLayoutPlotCentered(ObjectID_Layout, True)
            Else
                '印刷原点を図面の左下に設定し、印刷オフセットの設定値を使用する

                If blnOrientH = True Then '横
                    If VPos = 0 Then
                        Dim PoV As New Point2d(Val(Me.TextBoxPoY.Text), Val(Me.TextBoxPoX.Text)) '補正は不要
                        adds.PlotTools.SetLayoutPlotOrigin(ObjectID_Layout, PoV)
                    Else
                        Dim PoV As New Point2d((Val(Me.TextBoxPoY.Text) - tmpRange.MinPoint.X), (Val(Me.TextBoxPoX.Text) - tmpRange.MinPoint.Y)) '補正は不要

                        adds.PlotTools.SetLayoutPlotOrigin(ObjectID_Layout, PoV)
                    End If
                Else '縦
                    If VPos = 0 Then

                        Dim PoV As New Point2d(Val(Me.TextBoxPoX.Text), Val(Me.TextBoxPoY.Text)) '補正は不要
                        adds.PlotTools.SetLayoutPlotOrigin(ObjectID_Layout, PoV)
                    Else
                        Dim PoV As New Point2d((Val(Me.TextBoxPoX.Text) - tmpRange.MinPoint.X), (Val(Me.TextBoxPoY.Text) - tmpRange.MinPoint.Y)) '補正は不要

                        adds.PlotTools.SetLayoutPlotOrigin(ObjectID_Layout, PoV)
                    End If
                End If
            End If

            ' Paper space, regeneration and zoom run after all settings, so the view shows the
            ' updated layout.
            Call adds.Tools.PaperSpace()
            Call adds.Tools.Regen()
            Call adds.Tools.ZoomAll()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Call ErrMessage(ex, "図面設定に失敗しました")
        Catch
            Call ErrMessage("図面設定に失敗しました")
        End Try
    End Sub


    ''' <summary>
    ''' CInt rounds to the nearest integer with halves going to even, so 210.5 becomes 210 and 211.5
    ''' becomes 212. The rounded values are written back and set the buttons by shape, with a square
    ''' counting as V. Empty boxes skip everything, and non-numeric text throws.
    ''' </summary>
    Private Sub Check_PaperSize()

        'Validates and truncates entries in the Width and Height text boxes.
        'Sets orientation.

        Dim dblW As Double
        Dim dblH As Double

        'Enforce disallowing zero or negative values and fractions.

        If Me.TextBoxW.Text = "" Or Me.TextBoxH.Text = "" Then
            Exit Sub
        End If

        dblW = CInt(Me.TextBoxW.Text)
        dblH = CInt(Me.TextBoxH.Text)

        Me.TextBoxW.Text = dblW.ToString
        Me.TextBoxH.Text = dblH.ToString

        'Set orientation.

        If dblW > dblH Then
            Me.OptionButtonH.Checked = True
        Else
            Me.OptionButtonV.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Restores the controls from record ComboBoxPS.SelectedIndex − 1, then lists in a message the
    ''' record's settings that this dialog cannot edit.
    ''' </summary>
    Private Sub Change_PageSetup()

        'Sets page settings based on the stored page setup name

        Dim Index As Integer
        Dim intString As Integer
        Dim intItem As Integer
        Dim blnOrienth As Boolean
        Dim strPageCMI As String
        Dim strBuf As String
        Dim strType As String

        '現在選択中のページを識別する
        Index = Me.ComboBoxPS.SelectedIndex - 1
        ' Combo index 0 is "なし", so the record index is one less and a negative value means there
        ' is nothing to restore.
        If Index < 0 Then Exit Sub

        'プリンタ名を復帰
        Me.ComboPlot.Text = PageSetup(Index)(1).ToString

        '用紙サイズ
        strPageCMI = PageSetup(Index)(2).ToString
        ' Setting ComboPlot.Text above selects a matching device and rebuilds strMediaNameS
        ' through Change_ConfigName, so this search runs against the new device's list. If nothing
        ' matches, the paper chosen there stays.
        For intString = 0 To UBound(strMediaNameS)
            If strPageCMI = strMediaNameS(intString).ToString Then
                Me.ComboSize.SelectedIndex = intString
                Exit For
            End If
        Next

        '印刷原点に対する設定値
        Me.CheckBoxPc.Checked = PageSetup(Index)(3)
        If Me.CheckBoxPc.Checked = False Then
            Me.TextBoxPoX.Text = PageSetup(Index)(4).ToString
            Me.TextBoxPoY.Text = PageSetup(Index)(5).ToString
        End If

        ' Item 6 holds the rotation as text. "90" or "270" sets the button opposite to the paper
        ' shape given by the width and height boxes, which the paper change above has already
        ' refreshed. Example: W 297, H 210 and "90" check V.
        If PageSetup(Index)(6).ToString = "90" Or PageSetup(Index)(6).ToString = "270" Then
            blnOrienth = True
        Else
            blnOrienth = False
        End If
        If Val(Me.TextBoxW.Text) > Val(Me.TextBoxH.Text) Then
            If blnOrienth Then
                Me.OptionButtonV.Checked = True
            Else
                Me.OptionButtonH.Checked = True
            End If
        Else
            If blnOrienth = True Then
                Me.OptionButtonH.Checked = True
            Else
                Me.OptionButtonV.Checked = True
            End If
        End If

        '印刷スタイルを使って印刷
        Me.CheckBoxPStyle.Checked = PageSetup(Index)(8)
        Me.CheckBoxShow.Checked = PageSetup(Index)(9)

        '印刷スタイル表
        If PageSetup(Index)(10).ToString <> "" Then
            Me.ComboPStyle.Text = PageSetup(Index)(10).ToString
        Else
            Me.ComboPStyle.Text = "なし"
        End If

        '印刷範囲
        strType = PageSetup(Index)(7).ToString
        Me.ComboBoxPType.Text = strType
        ' Item 7 stores plot type names with an "ac" prefix. Anything other than "acExtents" or
        ' "acLayout" shows as "表示画面".
        Select Case strType
            Case "acExtents"
                Me.ComboBoxPType.Text = "オブジェクト範囲"
            Case "acLayout"
                Me.ComboBoxPType.Text = "レイアウト"
            Case Else
                Me.ComboBoxPType.Text = "表示画面"
        End Select

        strBuf = "次の設定は" & vbCrLf & _
                 "この｢レイアウト－図面設定｣ダイアログボックスでは変更できません。" & vbCrLf & vbCrLf & _
                 "設定を変更する場合はダイアログボックスを終了して、" & vbCrLf & _
                 "ページ設定(PAGESETUP)コマンドを使用してください。" & vbCrLf & vbCrLf

        ' Flag items use −1 for true. Item 11 of 0 shows inches and any other value shows
        ' millimetres. Item 17 of 0 shows fit to paper; otherwise items 18 and 19 form the scale,
        ' so 1 and 100 give "1/100".
        intItem = PageSetup(Index)(11)
        If intItem = 0 Then
            strPageCMI = "インチ"
        Else
            strPageCMI = "ミリメートル"
        End If
        strBuf = strBuf & "○ 用紙の単位：--------------------" & strPageCMI & vbCrLf

        intItem = PageSetup(Index)(17)
        If intItem = 0 Then
            strPageCMI = "用紙にフィット"
        Else
            strPageCMI = PageSetup(Index)(18).ToString & "/" _
                & PageSetup(Index)(19).ToString
        End If
        strBuf = strBuf & "○ 印刷の尺度：--------------------" & strPageCMI & vbCrLf

        intItem = PageSetup(Index)(12)
        If intItem = -1 Then
            strPageCMI = "はい"
        Else
            strPageCMI = "いいえ"
        End If
        strBuf = strBuf & "○ ペーパー空間を陰線処理：----------" & strPageCMI & vbCrLf

        ' Item 14 is the value Save_PageSetup copies to the viewports-first setting. Here −1 is
        ' shown as "いいえ", the reverse of the mapping used for the other flags.
        intItem = PageSetup(Index)(14)
        If intItem = -1 Then
            strPageCMI = "いいえ"
        Else
            strPageCMI = "はい"
        End If
        strBuf = strBuf & "○ ペーパー空間を最後に印刷：--------" & strPageCMI & vbCrLf

        intItem = PageSetup(Index)(15)
        If intItem = -1 Then
            strPageCMI = "はい"
        Else
            strPageCMI = "いいえ"
        End If
        strBuf = strBuf & "○ 線の太さを印刷に反映：------------" & strPageCMI & vbCrLf

        intItem = PageSetup(Index)(16)
        If intItem = -1 Then
            strPageCMI = "はい"
        Else
            strPageCMI = "いいえ"
        End If
        strBuf = strBuf & "○ 線の太さの尺度を有効：------------" & strPageCMI & vbCrLf

        intItem = PageSetup(Index)(13)
        If intItem = -1 Then
            strPageCMI = "はい"
        Else
            strPageCMI = "いいえ"
        End If
        strBuf = strBuf & "○ ビューポート境界を印刷：-------" & strPageCMI & vbCrLf

        MsgBox(strBuf, vbInformation, My.Settings.AppName)
    End Sub

#End Region

    ''' <summary>
    ''' Writes the named plot configuration through the PltConfg_ properties, each indexed by the
    ''' page-setup name typed in TextBoxPSsave.
    ''' </summary>
    Private Sub Save_PageSetup()

        ' 再定義されたページ設定を保存 (上書き可)

        Dim strConfigName As String
        Dim dblX As Double
        Dim dblY As Double
        Dim blnOrientH As Boolean
        Dim Offset(1) As Double
        Dim intItem As Integer

        ' ページ設定の名称を読み込む
        strConfigName = Me.TextBoxPSsave.Text

        ' プリンタ名
        adds.Tools.PltConfg_ConfigName(strConfigName) = Me.ComboPlot.Text

        '図面サイズを取得する
        intItem = Me.ComboSize.SelectedIndex
        ' The paper is taken from strMediaNameS at the ComboSize index, so the stored name is the
        ' canonical name rather than the shown text.
        adds.Tools.PltConfg_CanonicalMediaName(strConfigName) = strMediaNameS(intItem).ToString

        'Set offset.
        Offset(0) = Val(Me.TextBoxPoX.Text)
        Offset(1) = Val(Me.TextBoxPoY.Text)

        ' 用紙の向き
        If Val(Me.TextBoxW.Text) > Val(Me.TextBoxH.Text) Then
            If Me.OptionButtonH.Checked Then
                blnOrientH = False
            Else
                blnOrientH = True
            End If
        Else
            If Me.OptionButtonH.Checked Then
                blnOrientH = True
            Else
                blnOrientH = False
            End If
        End If
        If blnOrientH = False Then
            adds.Tools.PltConfg_PlotRotation(strConfigName) = PlotRotation.Degrees000
        Else
            adds.Tools.PltConfg_PlotRotation(strConfigName) = PlotRotation.Degrees090
        End If

        '印刷範囲

        If Me.ComboBoxPType.Text = "レイアウト" Then
            adds.Tools.PltConfg_PlotType(strConfigName) = PlotType.Layout
        Else
            Select Case Me.ComboBoxPType.Text
                Case "表示画面"
                    adds.Tools.PltConfg_PlotType(strConfigName) = PlotType.Display
                Case "オブジェクト範囲"
                    adds.Tools.PltConfg_PlotType(strConfigName) = PlotType.Extents
            End Select
            If Me.CheckBoxPc.Checked Then
                adds.Tools.PltConfg_CenterPlot(strConfigName) = True
            Else
                adds.Tools.PltConfg_CenterPlot(strConfigName) = False
            End If
        End If

        '印刷スタイルを使用
        adds.Tools.PltConfg_PlotWithPlotStyles(strConfigName) = Me.CheckBoxPStyle.Checked
        '印刷スタイルの設定
        adds.Tools.PltConfg_ShowPlotStyles(strConfigName) = Me.CheckBoxShow.Checked

        'スタイルシート
        adds.Tools.PltConfg_StyleSheet(strConfigName) = Me.ComboPStyle.Text

        ' ページ設定が有る場合
        If Not Me.ComboBoxPS.Text = "なし" Then
            ' With a page setup selected, its record items 11 to 19 are copied. Otherwise fixed
            ' values are written: millimetres, no hidden-line plot, no viewport borders, viewports
            ' first, lineweights on, no lineweight scaling, standard scale 1 and custom scale 1 :
            ' 1.
            intItem = Me.ComboBoxPS.SelectedIndex() - 1
            '用紙単位
            adds.Tools.PltConfg_PaperUnits(strConfigName) = PageSetup(intItem)(11)
            ' ペーパー空間を陰線処理
            adds.Tools.PltConfg_PlotHidden(strConfigName) = PageSetup(intItem)(12)
            ' ビューポート境界を印刷
            adds.Tools.PltConfg_PlotViewportBorders(strConfigName) = PageSetup(intItem)(13)
            ' ペーパー空間を最後に印刷
            adds.Tools.PltConfg_PlotViewportsFirst(strConfigName) = PageSetup(intItem)(14)
            ' 線の太みを印刷に反映
            adds.Tools.PltConfg_PlotWithLineweights(strConfigName) = PageSetup(intItem)(15)
            '線の太さの尺度を反映
            adds.Tools.PltConfg_ScaleLineweights(strConfigName) = PageSetup(intItem)(16)
            ' 図面の尺度に合わせる
            adds.Tools.PltConfg_StandardScale(strConfigName) = PageSetup(intItem)(17)
            dblX = PageSetup(intItem)(18)
            dblY = PageSetup(intItem)(19)
            ' ユーザー定義の尺度
            adds.Tools.PltConfg_SetCustomScale(strConfigName, dblX, dblY)
        Else
            '用紙単位
            adds.Tools.PltConfg_PaperUnits(strConfigName) = PlotPaperUnit.Millimeters
            ' ペーパー空間を陰線処理
            adds.Tools.PltConfg_PlotHidden(strConfigName) = False
            ' ビューポート境界を印刷
            adds.Tools.PltConfg_PlotViewportBorders(strConfigName) = False
            ' ペーパー空間を最後に印刷
            adds.Tools.PltConfg_PlotViewportsFirst(strConfigName) = True
            ' 線の太みを印刷に反映
            adds.Tools.PltConfg_PlotWithLineweights(strConfigName) = True
            '線の太さの尺度を反映
            adds.Tools.PltConfg_ScaleLineweights(strConfigName) = False
            ' 図面の尺度に合わせる
            adds.Tools.PltConfg_StandardScale(strConfigName) = 1.0
            dblX = 1.0
            dblY = 1.0
            ' ユーザー定義の尺度
            adds.Tools.PltConfg_SetCustomScale(strConfigName, dblX, dblY)
        End If

    End Sub


    ''' <summary>
    ''' Scans the name one character at a time with 1-based Mid and stops at the first forbidden
    ''' character. An empty name returns False, though the OK handler rejects it earlier.
    ''' </summary>
    Private Function Check_LayoutName(ByVal strLName As String) As Boolean

        Dim Lng As Integer
        Dim Cnt As Integer
        Dim strBuf As String
        Dim blnYES As Boolean

        Check_LayoutName = False

        Lng = Len(strLName)
        blnYES = False

        For Cnt = 1 To Lng
            strBuf = Mid(strLName, Cnt, 1)
            If strBuf = "<" Or _
                strBuf = ">" Or _
                strBuf = "/" Or _
                strBuf = "\" Or _
                strBuf = Chr(34) Or _
                strBuf = ":" Or _
                strBuf = "?" Or _
                strBuf = "*" Or _
                strBuf = "|" Or _
                strBuf = "," Or _
                strBuf = "=" Or _
                strBuf = "`" Then

                blnYES = True
                Exit For

            End If
        Next
        If blnYES = True Then Check_LayoutName = True

    End Function

    'レイアウトタブの背景色を要素に格納　2010.02
    Private Sub Get_LayoutBackgrndColor()

        Try
            Dim intColor As UInteger
            intColor = adds.Tools.LayoutBackgrndColor

            ' Only the three values that Set_LayoutBackgrndColor writes map to list entries; any
            ' other value shows "その他".
            Select Case intColor
                Case 0
                    Me.ComboBoxColor.Text = "黒"
                Case 13158600
                    Me.ComboBoxColor.Text = "グレー"
                Case 16777215
                    Me.ComboBoxColor.Text = "白"
                Case Else
                    Me.ComboBoxColor.Text = "その他"
            End Select

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Call ErrMessage(ex, "レイアウトの背景色が取得できません")
        Catch
            Call ErrMessage("レイアウトの背景色が取得できません")
        End Try
    End Sub

    'レイアウトの背景色を設定　2010.01
    Private Sub Set_LayoutBackgrndColor()

        Dim intColLayout As UInteger, intCurCursor As UInteger, intColCursor As UInteger, intCol As UInteger
        Try
            intColLayout = adds.Tools.LayoutBackgrndColor
            intCurCursor = adds.Tools.LayoutCrosshairColor

            ' For "黒" and "グレー" the crosshair takes the value that "白" uses as its background, and
            ' for "白" it takes the "黒" value.
            If Me.ComboBoxColor.Text = "黒" Then
                intCol = 0
                intColCursor = 16777215
            ElseIf Me.ComboBoxColor.Text = "グレー" Then
                intCol = 13158600
                intColCursor = 16777215
            ElseIf Me.ComboBoxColor.Text = "白" Then
                intCol = 16777215
                intColCursor = 0
            End If
            ' Each colour is written only when it differs from the value read above and a colour
            ' text is present.
            If intColLayout <> intCol And Me.ComboBoxColor.Text <> "" Then
                adds.Tools.LayoutBackgrndColor = intCol
            End If
            If intCurCursor <> intColCursor And Me.ComboBoxColor.Text <> "" Then
                adds.Tools.LayoutCrosshairColor = intColCursor
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Call ErrMessage(ex, "レイアウトの背景色が設定できません")
        Catch
            Call ErrMessage("レイアウトの背景色が設定できません")
        End Try
    End Sub
   
    

    ''' <summary>
    ''' Runs whenever the selected device changes, whether from Load, from Change_PageSetup or from
    ''' the user, and rebuilds the paper list for that device each time.
    ''' </summary>
    Private Sub ComboPlot_SelectedIndexChanged(ByVal sender As System.Object, _
                                               ByVal e As System.EventArgs) _
                                               Handles ComboPlot.SelectedIndexChanged

        Call Change_ConfigName()

    End Sub


End Class
