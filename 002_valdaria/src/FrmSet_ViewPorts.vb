' Dialog for laying out the paper-space viewports of the current layout in five rows. It either
' edits the viewports already there or creates a new set of one to five in a fixed pattern, then
' applies each checked row's scale, UCS, display lock and frozen layers. Load fills the combos and
' picks edit or create mode from blnViewPorts: edit mode draws the existing viewports with
' Show_PViewportSize, while in create mode each row checkbox redraws a preview through
' Show_PViewport. OK creates missing viewports with Add_ViewPorts, keeps their ids in ViewPorts in
' row order and calls Set_ViewPorts per checked row, all inside one undo group. Option Compare
' Text makes every string comparison here, such as the Model test and the ワールド and カスタム entries,
' ignore case.
Option Compare Text

Imports System.Windows.Forms

Imports IxveNia.SolneviaEditorInput
Imports IxveNia.AeckEditorOutput

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports adds
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application


''' <summary>
''' Besides its own fields, the form reads and writes ViewPorts (viewport ids in row order),
''' blnViewPorts (True for edit mode, False for create mode), strVFLyrName1 to strVFLyrName5
''' (frozen-layer names per row) and intViewPortNo (the row whose frozen-layer button was pressed).
''' </summary>
Public Class FrmSet_ViewPorts

    '表示するビューポートの幅・高さ・位置
    Private Const intWidth As Integer = 296
    Private Const intHeight As Integer = 206
    Private Const intLeft As Integer = 17
    ''' <summary>
    ''' intTop is the bottom edge of the preview box, not its top: boxes are placed at intTop minus
    ''' their height, so a full-height box starts at 376 − 206 = 170. Show_PViewport repeats 206,
    ''' 103, 376 and 170 as literals, so changing these constants alone would misalign the
    ''' create-mode previews.
    ''' </summary>
    Private Const intTop As Integer = 376

    ''' <summary>
    ''' Annotation scales in the same order as the first entries of every scale combo, so a combo
    ''' index below ScaleList.Count is also a position in this list; Check_PVScale and
    ''' Change_PVScaleText set SelectedIndex straight from list positions.
    ''' </summary>
    Private ScaleList As List(Of AnnotationScale)
    ''' <summary>
    ''' Re-entry guard for the row checkbox handlers: it is set while Show_PViewport checks and
    ''' unchecks other rows, so their handlers only update their row controls and do not redraw the
    ''' preview a second time.
    ''' </summary>
    Private blnCheckBox As Boolean
    ''' <summary>
    ''' Re-entry guard shared by Change_PVScale and Change_PVScaleText, so a combo change made from
    ''' the text box, or the reverse, does not run the other routine and overwrite the value just
    ''' set.
    ''' </summary>
    Private blnChangeScl As Boolean = False

    ''' <summary>
    ''' Runs when the dialog opens: fills every combo, then either loads the existing viewports into
    ''' rows 1 to 5 (edit mode) or frees all row checkboxes for a new set (create mode). Any
    ''' exception is reported and the dialog keeps whatever state it had reached.
    ''' </summary>
    Private Sub Set_ViewPorts_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim Pviewport As ObjectId
        Dim VpProp As ArrayList = Nothing

        Dim intScl As Integer
        Dim dblScl As Double '実数
        Dim blnLok As Boolean = False '固定

        Try
            '用紙空間に
            tools.PaperSpace()

            'タブの状態を判断
            Dim myLayout As LayoutManager
            Dim CrntLayout As String
            myLayout = LayoutManager.Current
            CrntLayout = myLayout.CurrentLayout

            ' Under Option Compare Text the layout name is compared without regard to case.
            If (CrntLayout = "Model") Then
                SolneviaMessage.CriticalMessage("｢ビューポート設定｣はモデルタブでは使えません")
                Me.Close()
            End If

            'レイアウトのビューポートの取得
            ViewPorts = tools.GetViewPorts()
            Dim OAcnt As Integer
            Dim i As Integer = 0
            OAcnt = 0
            blnViewPorts = False

            ' A Nothing result is replaced by an empty list so later code can call Clear, Add and
            ' Count on ViewPorts; blnViewPorts records which case applied and selects edit or
            ' create mode for the whole dialog.
            If IsNothing(ViewPorts) = True Then
                ViewPorts = New ArrayList
                blnViewPorts = False
            Else
                blnViewPorts = True
            End If

            '注釈尺度の取得
            ScaleList = Annotation.ListAnnoScales
            ' Reversed only here, before the combo items are added in this order, because later
            ' code maps combo indices straight to ScaleList positions.
            ScaleList.Reverse()

            'アクティブ尺度の取得
            Dim ActAnnotationScale As AnnotationScale
            ActAnnotationScale = Annotation.CannoScale

            i = 0
            OAcnt = 0
            ' OAcnt ends as the position of the current annotation scale; if no name matches it
            ' stays 0 and the first entry is preselected, and with repeated names the last match
            ' wins.
            For Each Lst As AnnotationScale In ScaleList
                ComboScale1.Items.Add(Lst.Name)
                ComboScale2.Items.Add(Lst.Name)
                ComboScale3.Items.Add(Lst.Name)
                ComboScale4.Items.Add(Lst.Name)
                ComboScale5.Items.Add(Lst.Name)
                If Lst.Name = ActAnnotationScale.Name Then
                    OAcnt = i
                End If
                i = i + 1
            Next

            Dim sstr(1) As String
            sstr(0) = "カスタム"
            sstr(1) = "自動尺度"

            ' Custom and automatic go after all scales, so their indices are ScaleList.Count and
            ' ScaleList.Count + 1 and never coincide with a list position; Change_PVScale
            ' recognises them by their text, not their index.
            For i = 0 To 1
                ComboScale1.Items.Add(sstr(i))
                ComboScale2.Items.Add(sstr(i))
                ComboScale3.Items.Add(sstr(i))
                ComboScale4.Items.Add(sstr(i))
                ComboScale5.Items.Add(sstr(i))

            Next

            ' Setting SelectedIndex raises SelectedIndexChanged, so Change_PVScale already fills
            ' each row's scale text here; a preset whose Scale is 0.01 puts 100 in the box.
            ComboScale1.SelectedIndex = OAcnt
            ComboScale2.SelectedIndex = OAcnt
            ComboScale3.SelectedIndex = OAcnt
            ComboScale4.SelectedIndex = OAcnt
            ComboScale5.SelectedIndex = OAcnt

            '座標系の取得
            Dim Ucsnames As New ArrayList
            Ucsnames = tools.getUcsNames()

            ' World is always entry 0, either as the only item when no named UCS is returned or
            ' ahead of the named ones; Change_UCS and Set_ViewPorts treat that text as the world
            ' case, and a combo holding one item means no named UCS is available.
            If IsNothing(Ucsnames) = True Then
                Ucsnames = New ArrayList
                Ucsnames.Add("ワールド")
            Else
                Ucsnames.Insert(0, "ワールド")
            End If

            For i = 0 To Ucsnames.Count - 1
                ComboBoxUCS1.Items.Add(Ucsnames(i))
                ComboBoxUCS2.Items.Add(Ucsnames(i))
                ComboBoxUCS3.Items.Add(Ucsnames(i))
                ComboBoxUCS4.Items.Add(Ucsnames(i))
                ComboBoxUCS5.Items.Add(Ucsnames(i))
            Next
            ' Selecting index 0 fires Change_UCS for each row, which disables and clears the
            ' rotate-to-UCS checkbox because World is selected.
            ComboBoxUCS1.SelectedIndex = 0
            ComboBoxUCS2.SelectedIndex = 0
            ComboBoxUCS3.SelectedIndex = 0
            ComboBoxUCS4.SelectedIndex = 0
            ComboBoxUCS5.SelectedIndex = 0

            '画層名の取得
            Dim LyrNames As New ArrayList
            Dim lnstr As String
            Dim lnsel As Integer

            tools.getLayerNames(LyrNames)
            lnsel = 0
            i = 0
            '全画層名のコンボボックスへのセット
            For Each lnstr In LyrNames
                ComboBoxLayer.Items.Add(lnstr)
                ' Preselects a layer named ViewPort, matched without regard to case, if the
                ' drawing has one; otherwise the first layer in the list is selected.
                If lnstr = "ViewPort" Then lnsel = i
                i = i + 1
            Next
            ComboBoxLayer.SelectedIndex = lnsel

            ' Edit mode: each existing viewport fills the row at the same position.
            ' Check_PViewport and Check_PVScale only act for positions 0 to 4, so a sixth or later
            ' viewport gets no row.
            If blnViewPorts = True Then

                '各ビューポートの項目への値のセット
                For i = 0 To ViewPorts.Count - 1
                    ' Checking the row box in Check_PViewport fires that row's CheckedChanged
                    ' handler, which enables the row controls; because blnViewPorts is already
                    ' True, the handler does not build a create-mode preview.
                    Pviewport = ViewPorts(i)
                    '各ビューポートのサイズ、適用尺度、固定のセット
                    Call Check_PViewport(i)
                    ' ViewPortのプロパティ取得
                    tools.ViewPortProperties(Pviewport, VpProp)

                    ' VpProp slots read by this form: 0 standard scale, 1 real scale, 3 lock flag,
                    ' 4 and 5 width and height, 6 and 7 centre X and Y.
                    intScl = VpProp(0) '標準尺度
                    dblScl = VpProp(1) '実数の尺度
                    blnLok = VpProp(3) '注釈尺度固定

                    '各尺度のセット
                    Call Check_PVScale(i, intScl, dblScl, blnLok)
                Next

                ' ビューポート位置表示
                Call Show_PViewportSize()

                'DVPボタンの有効化
                CommandButtonDVP.Enabled = True

                'UCSの数が1つの時のUCSラベルの無効化
                If ComboBoxUCS1.Items.Count <= 1 Then
                    ' With only World in the list the UCS labels are greyed out; CheckBoxV_Change
                    ' also keeps the UCS combos disabled in that case.
                    Label4.Enabled = False
                    Label5.Enabled = False
                End If

            Else

                ' Create mode: no row is checked yet; the user chooses how many viewports to
                ' create by checking rows, and the layer for the new viewports can be chosen.
                Me.Text = "レイアウト－ビューポート作成"

                CheckBoxV1.Enabled = True
                CheckBoxV2.Enabled = True
                CheckBoxV3.Enabled = True
                CheckBoxV4.Enabled = True
                CheckBoxV5.Enabled = True

                ComboBoxLayer.Enabled = True
                CheckBoxLayer.Enabled = True
                CommandButtonDVP.Enabled = False
            End If

            ' ReDim without Preserve gives each row a fresh one-element array, so frozen-layer
            ' names from an earlier opening of the dialog are dropped; Set_ViewPorts applies a
            ' list only when its first element is not empty.
            ReDim strVFLyrName1(0)
            ReDim strVFLyrName2(0)
            ReDim strVFLyrName3(0)
            ReDim strVFLyrName4(0)
            ReDim strVFLyrName5(0)

        Catch ex As Exception
            SolneviaMessage.ErrMessage(ex, "「レイアウト－ビューポート設定」ダイアログボックスでエラー")
        End Try
    End Sub

    ''' <summary>
    ''' Validates the checked rows, then, inside one undo group, creates the viewports when the
    ''' layout had none, applies each checked row to the viewport at the same position in ViewPorts,
    ''' regenerates, zooms and closes the dialog.
    ''' </summary>
    Private Sub CommandButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandButtonOK.Click

        Dim tr() As String = Nothing 'テキストボックス内の文字列配列

        '  ビューポートの項目のチェック
        If CheckBoxV1.Checked = True And TextBoxScale1.Text = "" Then
            ' The checks stop at the first checked row whose scale text is empty, before
            ' StartUndoMark, so returning here leaves no undo group open. An automatic scale shows
            ' F in its box, so only an empty custom entry is caught.
            MsgBox("ビューポート1 の尺度を設定してください。", MsgBoxStyle.Critical, My.Settings.AppName)
            Exit Sub
        End If
        If CheckBoxV2.Checked = True And TextBoxScale2.Text = "" Then
            MsgBox("ビューポート2 の尺度を設定してください。", MsgBoxStyle.Critical, My.Settings.AppName)
            Exit Sub
        End If
        If CheckBoxV3.Checked = True And TextBoxScale3.Text = "" Then
            MsgBox("ビューポート3 の尺度を設定してください。", MsgBoxStyle.Critical, My.Settings.AppName)
            Exit Sub
        End If
        If CheckBoxV4.Checked = True And TextBoxScale4.Text = "" Then
            MsgBox("ビューポート4 の尺度を設定してください。", MsgBoxStyle.Critical, My.Settings.AppName)
            Exit Sub
        End If
        If CheckBoxV5.Checked = True And TextBoxScale5.Text = "" Then
            MsgBox("ビューポート5 の尺度を設定してください。", MsgBoxStyle.Critical, My.Settings.AppName)
            Exit Sub
        End If

        'Undo開始マーク
        tools.StartUndoMark()

        'ビューポートが1つも無い場合
        If blnViewPorts = False Then
            ' Create mode: new viewports fill the printable area, which is the paper size minus
            ' the margins on both sides, with width and height swapped for a 90 or 270 degree plot
            ' rotation.
            Dim acCurDb As Database
            acCurDb = AcadApp.DocumentManager.MdiActiveDocument.Database
            Dim acDocMgr As TransactionManager
            acDocMgr = acCurDb.TransactionManager
            Dim Trans As Transaction = acDocMgr.StartTransaction

            Try

                Dim dblWidth As Double
                Dim dblHeight As Double
                Dim Lo As Layout
                Dim OpenNames As LayoutManager
                Dim Lname As String
                Dim Ot As ObjectId
                Dim minp As Point2d
                Dim lp As PlotSettings
                Dim maxp As Point2d
                Dim exp As Extents2d
                Dim Lyrname As String
                Dim ri As Integer
                Dim Cnt As Integer
                Dim blnswap As Boolean
                Dim Otemp As Double
                Dim oid As ObjectId

                OpenNames = LayoutManager.Current

                TextBox1.Visible = False
                TextBox2.Visible = False
                TextBox3.Visible = False
                TextBox4.Visible = False
                TextBox5.Visible = False

                Lname = OpenNames.CurrentLayout

                Ot = OpenNames.GetLayoutId(Lname)
                Lo = Trans.GetObject(Ot, OpenMode.ForRead)

                '印刷可能領域の取得
                lp = Lo
                '用紙サイズ
                minp = lp.PlotPaperSize
                dblWidth = minp.X
                dblHeight = minp.Y

                '適用可能退避指定値（用紙の周囲に設定される印刷中断用の退避）
                exp = lp.PlotPaperMargins
                minp = exp.MinPoint
                maxp = exp.MaxPoint

                ' Worked example: a 420 × 297 sheet with 5 on every margin gives 410 × 287, and
                ' with a 90 degree rotation the swap below turns it into 287 × 410.
                dblWidth = dblWidth - (minp.X + maxp.X)
                dblHeight = dblHeight - (minp.Y + maxp.Y)

                '幅高さを入れ替える 
                If lp.PlotRotation = PlotRotation.Degrees090 Or _
                    lp.PlotRotation = PlotRotation.Degrees270 Then
                    blnswap = True
                End If

                If blnswap Then
                    Otemp = dblWidth
                    dblWidth = dblHeight
                    dblHeight = Otemp
                End If

                ' 現行画層
                Lyrname = Me.ComboBoxLayer.Text

                ' Cnt becomes the index of the highest checked row, because each later true test
                ' overwrites it: checking only row 3 gives Cnt = 2 and three viewports. With no
                ' row checked, Cnt stays 0 and one viewport is created.
                If CheckBoxV1.Checked = True Then Cnt = 0
                If CheckBoxV2.Checked = True Then Cnt = 1
                If CheckBoxV3.Checked = True Then Cnt = 2
                If CheckBoxV4.Checked = True Then Cnt = 3
                If CheckBoxV5.Checked = True Then Cnt = 4

                ' ViewPorts is emptied and refilled in creation order so that row n later finds
                ' its viewport at ViewPorts(n − 1); whatever id Add_ViewPorts returns, even after
                ' an error, is added, which keeps positions aligned with rows.
                ViewPorts.Clear()
                For ri = 0 To Cnt
                    oid = Add_ViewPorts(ri, Cnt, dblWidth, dblHeight, Lyrname)
                    ViewPorts.Add(oid)
                Next

                Trans.Commit()

            Catch ex As Exception
                Trans.Abort()
                SolneviaMessage.ErrMessage(ex, "ビューポート設定 でエラー")
            Finally
                Trans.Dispose()
            End Try

        End If


        ' チェックがついていれば設定
        If CheckBoxV1.Checked = True Then
            ' Rows are applied by number, and Set_ViewPorts for row n uses ViewPorts(n − 1); in
            ' edit mode that is the nth viewport in the order GetViewPorts returned them.
            Set_ViewPorts(1, ComboScale1, TextBoxScale1, CheckBoxVL1, strVFLyrName1, ComboBoxUCS1, CheckBoxVR1)
        End If
        If CheckBoxV2.Checked = True Then
            Set_ViewPorts(2, ComboScale2, TextBoxScale2, CheckBoxVL2, strVFLyrName2, ComboBoxUCS2, CheckBoxVR2)
        End If
        If CheckBoxV3.Checked = True Then
            Set_ViewPorts(3, ComboScale3, TextBoxScale3, CheckBoxVL3, strVFLyrName3, ComboBoxUCS3, CheckBoxVR3)
        End If
        If CheckBoxV4.Checked = True Then
            Set_ViewPorts(4, ComboScale4, TextBoxScale4, CheckBoxVL4, strVFLyrName4, ComboBoxUCS4, CheckBoxVR4)
        End If
        If CheckBoxV5.Checked = True Then
            Set_ViewPorts(5, ComboScale5, TextBoxScale5, CheckBoxVL5, strVFLyrName5, ComboBoxUCS5, CheckBoxVR5)
        End If

        '再作図
        tools.Regen()

        ' Regen and ZoomAll run before EndUndoMark, so they are recorded in the same undo group as
        ' the viewport changes.
        tools.ZoomAll()
        'Undo終了マーク
        tools.EndUndoMark()

        Me.Close()

    End Sub

    ''' <summary>
    ''' Deletes every viewport on the current layout except the first id GetViewports returns, which
    ''' is the paper-space viewport of the layout itself, then returns the dialog to create mode so
    ''' a new set can be laid out.
    ''' </summary>
    Private Sub CommandButtonDVP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandButtonDVP.Click
        'ビューポートの削除

        Dim acCurDb As Database
        acCurDb = AcadApp.DocumentManager.MdiActiveDocument.Database
        Dim acDocMgr As TransactionManager
        acDocMgr = acCurDb.TransactionManager
        Dim Trans As Transaction = acDocMgr.StartTransaction

        'Undo開始マーク
        tools.StartUndoMark()

        Try
            Dim Lo As Layout
            Dim myLayouts As LayoutManager
            Dim CrntLayout As String

            'レイアウトでのみ有効
            myLayouts = LayoutManager.Current
            CrntLayout = myLayouts.CurrentLayout

            'レイアウトの取得
            Dim Otm As ObjectId
            Dim cnt As Integer

            Otm = myLayouts.GetLayoutId(CrntLayout)
            ' The layout is opened for write inside this transaction; the deletion of each id goes
            ' through tools.EntDel.
            Lo = Trans.GetObject(Otm, OpenMode.ForWrite)

            Dim Oids As ObjectIdCollection

            'ビューポートのオブジェクトID配列の取得
            Oids = Lo.GetViewports()
            ' The form is hidden while the viewports are deleted and the drawing regenerated, then
            ' shown and activated again.
            Me.Hide()
            ' cnt counts ids in collection order and the id at cnt = 0 is skipped; a collection of
            ' three ids leads to two deletions.
            cnt = 0
            Dim oid As ObjectId
            For Each oid In Oids
                '用紙空間のビューポートを残す
                If cnt > 0 Then
                    tools.EntDel(oid)
                End If
                cnt = cnt + 1
            Next

            tools.Regen()

            ComboBoxLayer.Enabled = True
            CheckBoxLayer.Enabled = True
            Me.Show()
            Me.Activate()

            '書き込みトランザクションのコミット
            Trans.Commit()
        Catch ex As Exception
            Trans.Abort()
            SolneviaMessage.ErrMessage(ex, "ビューポート削除 でエラー")

        Finally
            Trans.Dispose()

        End Try

        '変数の初期化
        Me.Text = "レイアウト－ビューポート作成"

        ' Unchecking the rows fires their handlers while blnViewPorts is still True, so each
        ' handler only disables its row controls and no preview is rebuilt; the flag is cleared
        ' only after this reset.
        CheckBoxV1.Enabled = True
        CheckBoxV2.Enabled = True
        CheckBoxV3.Enabled = True
        CheckBoxV4.Enabled = True
        CheckBoxV5.Enabled = True

        CheckBoxV1.Checked = False
        CheckBoxV2.Checked = False
        CheckBoxV3.Checked = False
        CheckBoxV4.Checked = False
        CheckBoxV5.Checked = False

        ' In the shown code only Load enables this button again. ViewPorts still holds the deleted
        ' ids at this point; OK clears it in create mode before creating new viewports.
        CommandButtonDVP.Enabled = False

        TextBox1.Visible = False
        TextBox2.Visible = False
        TextBox3.Visible = False
        TextBox4.Visible = False
        TextBox5.Visible = False

        ' Restoring the captions drops any larger-than-paper line Change_TextBoxSize appended
        ' while in edit mode.
        TextBox1.Text = "ビューポート1"
        TextBox2.Text = "ビューポート2"
        TextBox3.Text = "ビューポート3"
        TextBox4.Text = "ビューポート4"
        TextBox5.Text = "ビューポート5"

        'ビューポートの有無
        blnViewPorts = False

        'Undo終了マーク
        tools.EndUndoMark()

    End Sub

    Private Sub Set_ViewPorts_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Me.Close()
    End Sub


    '#Region "チェックボックスのチェックのオンオフ処理"

    Private Sub CheckBoxV1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxV1.CheckedChanged

        ' Row controls follow the checkbox in both modes; only in create mode does the preview
        ' change.
        Call CheckBoxV_Change(CheckBoxV1, ComboScale1, Labelv1, TextBoxScale1, CommandButtonVL1, CheckBoxVL1, ComboBoxUCS1, CheckBoxVR1)

        If blnViewPorts = False Then

            ' When Show_PViewport changes this box from code, the guard stops the handler after
            ' the row update. Unchecking row 1 only hides its box and leaves the other rows and
            ' boxes as they are.
            If blnCheckBox = True Then Exit Sub
            blnCheckBox = True
            If CheckBoxV1.Checked = True Then
                'ビューポートの表示
                Call Show_PViewport(1)
            Else
                TextBox1.Visible = False
            End If
            blnCheckBox = False

        End If
    End Sub

    Private Sub CheckBoxV2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxV2.CheckedChanged

        ' Checking row n lays out n preview boxes and checks rows 1 to n − 1 while unchecking rows
        ' above n; unchecking row n lays out n − 1. With rows 1 to 4 checked, unchecking row 2
        ' redraws the one-box layout and unchecks rows 3 and 4.
        Call CheckBoxV_Change(CheckBoxV2, ComboScale2, Labelv2, TextBoxScale2, CommandButtonVL2, CheckBoxVL2, ComboBoxUCS2, CheckBoxVR2)

        If blnViewPorts = False Then
            If blnCheckBox = True Then Exit Sub
            blnCheckBox = True
            If CheckBoxV2.Checked = True Then
                Call Show_PViewport(2)
            Else
                Call Show_PViewport(1)
            End If
            blnCheckBox = False

        End If
    End Sub

    Private Sub CheckBoxV3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxV3.CheckedChanged

        ' Same pattern one row higher: checked gives three boxes, a full-height left half and two
        ' stacked on the right; unchecked falls back to the two-box layout.
        Call CheckBoxV_Change(CheckBoxV3, ComboScale3, Labelv3, TextBoxScale3, CommandButtonVL3, CheckBoxVL3, ComboBoxUCS3, CheckBoxVR3)

        If blnViewPorts = False Then
            If blnCheckBox = True Then Exit Sub
            blnCheckBox = True
            If CheckBoxV3.Checked = True Then
                Call Show_PViewport(3)
            Else
                Call Show_PViewport(2)
            End If
            blnCheckBox = False

        End If
    End Sub

    Private Sub CheckBoxV4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxV4.CheckedChanged

        ' Checked gives the 2 × 2 layout; unchecked falls back to the three-box layout.
        Call CheckBoxV_Change(CheckBoxV4, ComboScale4, Labelv4, TextBoxScale4, CommandButtonVL4, CheckBoxVL4, ComboBoxUCS4, CheckBoxVR4)

        If blnViewPorts = False Then

            If blnCheckBox = True Then Exit Sub
            blnCheckBox = True
            If CheckBoxV4.Checked = True Then
                Call Show_PViewport(4)
            Else
                Call Show_PViewport(3)
            End If
            blnCheckBox = False

        End If
    End Sub

    Private Sub CheckBoxV5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxV5.CheckedChanged

        ' Row 5 gives the largest layout; unchecking it returns to the 2 × 2 four-box preview.
        Call CheckBoxV_Change(CheckBoxV5, ComboScale5, Labelv5, TextBoxScale5, CommandButtonVL5, CheckBoxVL5, ComboBoxUCS5, CheckBoxVR5)

        If blnViewPorts = False Then

            If blnCheckBox = True Then Exit Sub
            blnCheckBox = True
            If CheckBoxV5.Checked = True Then
                Call Show_PViewport(5)
            Else
                Call Show_PViewport(4)
            End If
            blnCheckBox = False
        End If
    End Sub

    '#End Region

    '#Region "フリーズ画層ボタンのクリック処理"

    Private Sub CommandButtonVL1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandButtonVL1.Click
        ' The row number passed here, 1 to 5, becomes intViewPortNo for the frozen-layer dialog.
        Call CommandButtonVL_Click(1)
    End Sub

    Private Sub CommandButtonVL2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandButtonVL2.Click
        Call CommandButtonVL_Click(2)
    End Sub

    Private Sub CommandButtonVL3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandButtonVL3.Click
        Call CommandButtonVL_Click(3)
    End Sub

    Private Sub CommandButtonVL4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandButtonVL4.Click
        Call CommandButtonVL_Click(4)
    End Sub

    Private Sub CommandButtonVL5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandButtonVL5.Click
        Call CommandButtonVL_Click(5)
    End Sub

    '#End Region

    '#Region "尺度選択コンボの処理"
    Private Sub ComboScale1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboScale1.SelectedIndexChanged
        ' Each row passes its own combo and text box, so choosing a scale rewrites only that row's
        ' scale text.
        Call Change_PVScale(ComboScale1, Labelv1, TextBoxScale1)
    End Sub
    Private Sub ComboScale2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboScale2.SelectedIndexChanged
        Call Change_PVScale(ComboScale2, Labelv2, TextBoxScale2)
    End Sub
    Private Sub ComboScale3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboScale3.SelectedIndexChanged
        Call Change_PVScale(ComboScale3, Labelv3, TextBoxScale3)
    End Sub
    Private Sub ComboScale4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboScale4.SelectedIndexChanged
        Call Change_PVScale(ComboScale4, Labelv4, TextBoxScale4)
    End Sub
    Private Sub ComboScale5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboScale5.SelectedIndexChanged
        Call Change_PVScale(ComboScale5, Labelv5, TextBoxScale5)
    End Sub

    '#End Region

    '#Region "尺度文字列入力後フォーカスが移動したときの判定処理"
    Private Sub TextBoxScale1_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxScale1.LostFocus
        ' Runs when focus leaves the box, so partial input is never matched against the list while
        ' the user is typing.
        Call Change_PVScaleText(ComboScale1, TextBoxScale1)
    End Sub
    Private Sub TextBoxScale2_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxScale2.LostFocus
        Call Change_PVScaleText(ComboScale2, TextBoxScale2)
    End Sub
    Private Sub TextBoxScale3_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxScale3.LostFocus
        Call Change_PVScaleText(ComboScale3, TextBoxScale3)
    End Sub
    Private Sub TextBoxScale4_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxScale4.LostFocus
        Call Change_PVScaleText(ComboScale4, TextBoxScale4)
    End Sub
    Private Sub TextBoxScale5_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxScale5.LostFocus
        Call Change_PVScaleText(ComboScale5, TextBoxScale5)
    End Sub

    '#End Region

    '#Region "UCS選択コンボの処理"
    Private Sub ComboBoxUCS1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxUCS1.SelectedIndexChanged
        ' Keeps each row's rotate-to-UCS checkbox available only while a named UCS is selected in
        ' that row.
        Call Change_UCS(ComboBoxUCS1, CheckBoxVR1)
    End Sub
    Private Sub ComboBoxUCS2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxUCS2.SelectedIndexChanged
        Call Change_UCS(ComboBoxUCS2, CheckBoxVR2)
    End Sub
    Private Sub ComboBoxUCS3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxUCS3.SelectedIndexChanged
        Call Change_UCS(ComboBoxUCS3, CheckBoxVR3)
    End Sub
    Private Sub ComboBoxUCS4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxUCS4.SelectedIndexChanged
        Call Change_UCS(ComboBoxUCS4, CheckBoxVR4)
    End Sub
    Private Sub ComboBoxUCS5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxUCS5.SelectedIndexChanged
        Call Change_UCS(ComboBoxUCS5, CheckBoxVR5)
    End Sub
    '#End Region

#Region "関数"

    '既存ビューポートの項目にチェックを入れる
    '引数：No        :ビューポートの数(0～4)
    '子関数：なし
    Private Sub Check_PViewport(ByVal No As Integer)

        ' No is the zero-based viewport position; positions 0 to 4 map to rows 1 to 5 and any
        ' other value changes nothing. The row is enabled as well as checked, so it can be
        ' unchecked later.
        Select Case No
            Case 0
                CheckBoxV1.Enabled = True
                CheckBoxV1.Checked = True
            Case 1
                CheckBoxV2.Enabled = True
                CheckBoxV2.Checked = True
            Case 2
                CheckBoxV3.Enabled = True
                CheckBoxV3.Checked = True
            Case 3
                CheckBoxV4.Enabled = True
                CheckBoxV4.Checked = True
            Case 4
                CheckBoxV5.Enabled = True
                CheckBoxV5.Checked = True
        End Select

    End Sub

    '注釈尺度をコンボボックスに設定する
    '引数：No     :ビューポートの数(0～4)
    '　　：intScl :ビューポートの標準尺度
    '　　：dblScl :ビューポートの実数尺度
    '　　：blnLook :ビューポートの固定
    '子関数：なし
    Private Sub Check_PVScale(ByVal No As Integer, ByVal intScl As Integer, ByVal dblScl As Double, ByVal blnLook As Boolean)

        '標準に対応する尺度がコンボボックスにあるかを検索して、最初に見つかったインデックスを格納する。
        Dim i As Integer = 0 '注釈尺度コンボボックスのカウンタ
        ' intSi stays −1 when no list entry matches; that value then clears the combo selection
        ' and switches the row to custom text.
        Dim intSi As Integer = -1 '注釈尺度のカウント
        Dim strCustum As String = "" '画面に表示する値

        For Each Ls As AnnotationScale In ScaleList

            ' The test is a signed difference, so the first entry whose Scale is below dblScl +
            ' 0.0001 is taken, whichever side of dblScl it lies on; the order of ScaleList
            ' therefore decides which entry is chosen.
            If (Ls.Scale - dblScl) < 0.0001 Then
                intSi = i
                Exit For
            End If
            i = i + 1
        Next

        'カスタム文字列
        If intSi = -1 Then strCustum = String.Format(CStr(1 / dblScl))

        '各コンボボックス・テキストボックス・チェックボックスへセット
        Select Case No
            ' The index is set before the text because setting it fires Change_PVScale; the custom
            ' text written afterwards, such as 250 for dblScl 0.004, is what remains. The lock box
            ' is only set here, never cleared.
            Case 0
                ComboScale1.SelectedIndex = intSi
                If strCustum <> "" Then TextBoxScale1.Text = strCustum
                If blnLook = True Then CheckBoxVL1.Checked = True
            Case 1
                ComboScale2.SelectedIndex = intSi
                If strCustum <> "" Then TextBoxScale2.Text = strCustum
                If blnLook = True Then CheckBoxVL2.Checked = True
            Case 2
                ComboScale3.SelectedIndex = intSi
                If strCustum <> "" Then TextBoxScale3.Text = strCustum
                If blnLook = True Then CheckBoxVL3.Checked = True
            Case 3
                ComboScale4.SelectedIndex = intSi
                If strCustum <> "" Then TextBoxScale4.Text = strCustum
                If blnLook = True Then CheckBoxVL4.Checked = True
            Case 4
                ComboScale5.SelectedIndex = intSi
                If strCustum <> "" Then TextBoxScale5.Text = strCustum
                If blnLook = True Then CheckBoxVL5.Checked = True
        End Select

    End Sub

    '尺度の設定フォームに表示＆ビューポートの尺度設定
    '引数：ComboScale :コンボボックスフォーム
    '　　：Labelv　　 :ラベルフォーム
    '　　：TextBoxScale :テキストボックスフォーム
    Private Sub Change_PVScale(ByVal ComboScale As System.Windows.Forms.ComboBox, ByVal Labelv As System.Windows.Forms.Label, ByVal TextBoxScale As System.Windows.Forms.TextBox)

        Dim Scal As AnnotationScale
        Dim strVal As String

        ' While Change_PVScaleText is adjusting the combo, the guard makes this routine do
        ' nothing, so the text the user typed is kept.
        If blnChangeScl = True Then Exit Sub
        blnChangeScl = True

        ' The box is disabled first and re-enabled only for Custom, so after a preset or automatic
        ' choice it stays read-only until Custom is picked or the row is checked again.
        TextBoxScale.Enabled = False

        'カスタムを選択したら
        If ComboScale.Text = "カスタム" Then
            TextBoxScale.Text = ""
            TextBoxScale.Enabled = True
            ' Moving focus into the emptied box means its LostFocus later runs Change_PVScaleText
            ' on what the user typed.
            TextBoxScale.Focus()
        ElseIf ComboScale.Text = "自動尺度" Then
            ' F marks the automatic scale: it is not empty, so OK's validation accepts it, and
            ' Set_ViewPorts decides by the combo text, not by this letter.
            TextBoxScale.Text = "F"
        Else
            ' A preset shows its denominator: a scale whose Scale is 0.02 displays 50.
            Scal = Annotation.GetAnnoScale(ComboScale.Text, ScaleList)
            strVal = (1 / Scal.Scale).ToString
            TextBoxScale.Text = strVal

        End If

        blnChangeScl = False

    End Sub

    '尺度の設定フォームに表示＆ビューポートの尺度設定
    '引数：ComboScale :コンボボックスフォーム
    '　　：TextBoxScale :テキストボックスフォーム
    Private Sub Change_PVScaleText(ByVal ComboScale As System.Windows.Forms.ComboBox, ByVal TextBoxScale As System.Windows.Forms.TextBox)

        Dim Scal As AnnotationScale
        Dim selNum As Integer = 0
        Dim Dval As Double
        Dim blnFnd As Boolean

        If blnChangeScl = True Then Exit Sub
        If TextBoxScale.Text = "" Then Exit Sub
        ' The guard is set before SelectedIndex changes so Change_PVScale does not rewrite the
        ' text box with the preset's own text.
        blnChangeScl = True

        '既存のコンボボックスの尺度と同じであればコンボボックスの値を変更
        Dval = 1 / Val(TextBoxScale.Text)
        ' The typed denominator is turned back into a scale (100 gives 0.01) and compared with
        ' exact Double equality; on a match the combo jumps to that preset and the box is locked.
        ' Text that Val reads as 0, such as F, gives 1/0 = Infinity, so nothing matches and the
        ' combo is left unchanged.
        blnFnd = False
        For Each Clst As AnnotationScale In ScaleList
            If Clst.Scale = Dval Then
                ComboScale.SelectedIndex = selNum
                TextBoxScale.Enabled = False
                blnFnd = True
                Exit For
            End If
            selNum = selNum + 1
        Next

        blnChangeScl = False

    End Sub

    Private Sub Change_UCS(ByVal ComboBoxUCS As System.Windows.Forms.ComboBox, ByVal CheckBoxUCS As System.Windows.Forms.CheckBox)

        ' World is matched as text; for it the rotate checkbox is disabled and cleared, so
        ' Set_ViewPorts skips view alignment, while any named UCS re-enables the box without
        ' checking it.
        If ComboBoxUCS.Text = "ワールド" Then
            CheckBoxUCS.Enabled = False
            CheckBoxUCS.Checked = False
        Else
            CheckBoxUCS.Enabled = True
        End If

    End Sub

    'チェックボックス選択時の動作
    '引数：CheckBoxV  :チェックボックス
    '　　：Labelv　   :ラベルフォーム
    Private Sub CheckBoxV_Change(ByVal CheckBoxV As System.Windows.Forms.CheckBox, ByVal ComboScale As System.Windows.Forms.ComboBox, ByVal Labelv As System.Windows.Forms.Label, ByVal TextBoxScale As System.Windows.Forms.TextBox, ByVal CommandButtonVL As System.Windows.Forms.Button, ByVal CheckBoxVL As System.Windows.Forms.CheckBox, ByVal ComboBoxUCS As System.Windows.Forms.ComboBox, ByVal CheckBoxVR As System.Windows.Forms.CheckBox)

        Dim SelNum As Integer = ComboScale.SelectedIndex

        If CheckBoxV.Checked = True Then
            ' Checking enables the row's scale combo, text box, frozen-layer button and lock box,
            ' and the UCS combo only when a named UCS exists besides World. The rotate box is not
            ' enabled here; Change_UCS does that when a named UCS is chosen. Unchecking disables
            ' all of them, the rotate box included.
            ComboScale.Enabled = True
            Labelv.Enabled = True
            TextBoxScale.Enabled = True
            CommandButtonVL.Enabled = True
            CheckBoxVL.Enabled = True
            If ComboBoxUCS.Items.Count > 1 Then
                ComboBoxUCS.Enabled = True
            End If
        Else
            ComboScale.Enabled = False
            Labelv.Enabled = False
            TextBoxScale.Enabled = False
            CommandButtonVL.Enabled = False
            CheckBoxVL.Enabled = False
            ComboBoxUCS.Enabled = False
            CheckBoxVR.Enabled = False
        End If

    End Sub

    '既存ビューポートのレイアウトのモデル図の表示
    '子関数：Change_TextBoxSize
    Private Sub Show_PViewportSize()

        ' Edit-mode preview: draws each existing viewport as one of TextBox1 to TextBox5, scaled
        ' from paper units into the preview box. The layout is only read; the transaction is
        ' committed at the end and aborted on error.
        Dim acCurDb As Database
        acCurDb = AcadApp.DocumentManager.MdiActiveDocument.Database
        Dim acDocMgr As TransactionManager
        acDocMgr = acCurDb.TransactionManager
        Dim Trans As Transaction = acDocMgr.StartTransaction

        Try

            Dim blnswap As Boolean
            Dim Otemp As Double
            Dim dblWidth As Double
            Dim dblHeight As Double
            Dim dblXscl As Double
            Dim dblYscl As Double
            Dim dblX0 As Double
            Dim dblX As Double
            Dim dblY As Double
            Dim dblSclx As Double
            Dim dblScly As Double

            Dim Lo As Layout
            Dim OpenNames As LayoutManager
            Dim Lname As String
            Dim Ot As ObjectId
            Dim minp As Point2d
            Dim lp As PlotSettings
            Dim maxp As Point2d
            Dim exp As Extents2d
            Dim ri As Integer
            Dim VpProp As ArrayList = Nothing
            Dim oLap As Boolean

            OpenNames = LayoutManager.Current

            '既存のTextBox削除
            TextBox1.Visible = False
            TextBox2.Visible = False
            TextBox3.Visible = False
            TextBox4.Visible = False
            TextBox5.Visible = False

            Lname = OpenNames.CurrentLayout
            Ot = OpenNames.GetLayoutId(Lname)
            Lo = Trans.GetObject(Ot, OpenMode.ForRead)

            '印刷可能領域の取得
            lp = Lo
            '用紙サイズ
            minp = lp.PlotPaperSize
            dblWidth = minp.X
            dblHeight = minp.Y

            '適用可能退避指定値（用紙の周囲に設定される印刷中断用の退避）
            exp = lp.PlotPaperMargins
            minp = exp.MinPoint
            maxp = exp.MaxPoint

            dblWidth = dblWidth - (minp.X + maxp.X)
            dblHeight = dblHeight - (minp.Y + maxp.Y)

            '幅高さを入れ替える
            If lp.PlotRotation = PlotRotation.Degrees090 Or _
                lp.PlotRotation = PlotRotation.Degrees270 Then
                blnswap = True
            End If

            If blnswap Then
                Otemp = dblWidth
                dblWidth = dblHeight
                dblHeight = Otemp
            End If

            'BOX幅の拡張比
            If dblWidth > dblHeight Then
                ' Landscape paper scales each axis on its own so the printable area fills the 296
                ' × 206 box: 410 × 287 gives dblXscl ≈ 1.385 and dblYscl ≈ 1.393.
                dblXscl = dblWidth / intWidth
                dblYscl = dblHeight / intHeight

                '基点座標
                dblX0 = intLeft
                Image1.Left = 13
                Image1.Width = 305
            Else
                ' Portrait paper: the X factor is enlarged by height/width so the box is narrower
                ' and shifted right. For 287 × 410, Otemp ≈ 1.429 and dblXscl ≈ 1.385, giving a
                ' box about 207 wide starting at 17 × 1.429 ≈ 24.3, with Image1 framing it from 4
                ' to the left and 9 wider.
                Otemp = dblHeight / dblWidth
                dblXscl = dblWidth / intWidth * Otemp
                dblYscl = dblHeight / intHeight
                dblX0 = intLeft * Otemp
                Image1.Left = dblX0 - 4
                Image1.Width = (dblWidth / dblXscl) + 9
            End If

            For ri = 0 To ViewPorts.Count - 1
                VpProp = Nothing
                tools.ViewPortProperties(ViewPorts(ri), VpProp)

                '各ビューポートのサイズ
                dblSclx = VpProp(4)
                dblScly = VpProp(5)

                ' A viewport's paper size becomes preview size by dividing by the factor for that
                ' axis.
                dblWidth = dblSclx / dblXscl
                dblHeight = dblScly / dblYscl

                '基点座標
                dblX = (CDbl(VpProp(6)) - (dblSclx / 2)) / dblXscl + dblX0

                ' The left edge above is the centre minus half the width, scaled and offset by
                ' dblX0. For the top, paper Y grows upward and screen Y downward, so the
                ' viewport's upper edge (centre Y plus half height) is scaled and subtracted from
                ' 376. On 410 × 287 paper, a full-sheet viewport centred at (205, 143.5) lands at
                ' left 17 and top 376 − 206 = 170.
                dblY = intTop - (CDbl(VpProp(7)) + (dblScly / 2)) / dblYscl

                ' ビューポートサイズのチェック
                oLap = False
                ' If both scaled dimensions fit in the preview, the box is drawn at its computed
                ' place, with its top kept no higher than 170, the preview's top edge. When
                ' either exceeds it, the box is clamped to the full preview and marked as larger than
                ' the paper.
                If dblWidth <= intWidth And dblHeight <= intHeight Then
                    oLap = True
                    If dblY < 170 Then dblY = 170
                Else
                    If dblWidth > intWidth Then dblWidth = intWidth
                    If dblHeight > intHeight Then dblHeight = intHeight

                    dblX = intLeft
                    dblY = intTop - dblHeight
                End If

                '各ビューポートの表示サイズ変更
                Call Change_TextBoxSize(ri, dblWidth, dblHeight, dblX, dblY, oLap)

            Next

            Trans.Commit()

        Catch ex As Exception
            Trans.Abort()
            SolneviaMessage.ErrMessage(ex, "ビューポート表示1 でエラー")

        Finally
            Trans.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Maps a zero-based position 0 to 4 to TextBox1 to TextBox5, shows the box with the given
    ''' bounds, and when FLG is False appends a line saying the viewport is larger than the paper.
    ''' The Double arguments are converted to the Integer properties by rounding to the nearest
    ''' whole number, ties to even.
    ''' </summary>
    Private Sub Change_TextBoxSize(ByVal No As Integer, ByVal dblWidth As Double, ByVal dblHeight As Double, ByVal dblLeft As Double, ByVal dblTop As Double, ByVal FLG As Boolean)

        Dim Txt1 As TextBox = Nothing

        Select Case No
            Case 0
                Txt1 = TextBox1
            Case 1
                Txt1 = TextBox2
            Case 2
                Txt1 = TextBox3
            Case 3
                Txt1 = TextBox4
            Case 4
                Txt1 = TextBox5
        End Select

        Txt1.Visible = True

        Txt1.Width = dblWidth
        Txt1.Height = dblHeight
        Txt1.Left = dblLeft
        Txt1.Top = dblTop
        If FLG = False Then
            ' Checking the last three characters keeps the warning from being appended twice when
            ' the preview is redrawn; the delete button's reset restores the plain captions.
            If Strings.Right(Txt1.Text, 3) <> "です。" Then
                Txt1.Text = Txt1.Text & vbCrLf & "用紙より大きいビューポートです。"
            End If
        End If
        Txt1 = Nothing
    End Sub

    '引数：No       :ビューポートの並び順（番号）
    Private Sub Show_PViewport(ByVal No As Integer)

        ' Create-mode preview for No new viewports, 1 to 5: lays out TextBox1 to TextBox No in the
        ' same pattern Add_ViewPorts uses on paper, then checks rows 1 to No − 1 and unchecks rows
        ' above No. Those checkbox changes fire the row handlers, which the caller's blnCheckBox
        ' flag stops before they call back here.
        Dim acCurDb As Database
        acCurDb = AcadApp.DocumentManager.MdiActiveDocument.Database
        Dim acDocMgr As TransactionManager
        acDocMgr = acCurDb.TransactionManager
        Dim Trans As Transaction = acDocMgr.StartTransaction

        Dim dblXscl As Double
        Dim dblBoxWidth As Double
        Dim oldWidth As Double()
        Dim oldHeight As Double()
        Dim ox As Double
        Dim dblWidth As Double
        Dim dblHeight As Double
        Dim dblLeft As Double()
        Dim dblTop As Double()
        Dim ri As Integer
        Dim Lo As Layout
        Dim OpenNames As LayoutManager
        Dim Lname As String
        Dim Ot As ObjectId
        Dim minp As Point2d
        Dim lp As PlotSettings
        Dim maxp As Point2d
        Dim exp As Extents2d
        Dim blnswap As Boolean
        Dim Otemp As Double

        '印刷可能範囲内にビューポートが存在する場合
        Try

            '既存のTextBox削除
            TextBox1.Visible = False
            TextBox2.Visible = False
            TextBox3.Visible = False
            TextBox4.Visible = False
            TextBox5.Visible = False

            'レイアウトの取得
            OpenNames = LayoutManager.Current
            Lname = OpenNames.CurrentLayout
            Ot = OpenNames.GetLayoutId(Lname)
            Lo = Trans.GetObject(Ot, OpenMode.ForRead)

            '印刷可能領域の取得
            lp = Lo
            '用紙サイズ
            minp = lp.PlotPaperSize
            dblWidth = minp.X
            dblHeight = minp.Y

            '適用可能退避指定値（用紙の周囲に設定される印刷中断用の退避）
            exp = lp.PlotPaperMargins
            minp = exp.MinPoint
            maxp = exp.MaxPoint

            dblWidth = dblWidth - (minp.X + maxp.X)
            dblHeight = dblHeight - (minp.Y + maxp.Y)

            '幅高さを入れ替える
            If lp.PlotRotation = PlotRotation.Degrees090 Or _
                lp.PlotRotation = PlotRotation.Degrees270 Then
                blnswap = True
            End If

            If blnswap Then
                Otemp = dblWidth
                dblWidth = dblHeight
                dblHeight = Otemp
            End If

            'BOX幅の拡張比
            If dblWidth > dblHeight Then
                ' Only the box width depends on orientation; every layout below uses the full
                ' preview height of 206. Landscape always gets the whole 296 starting at 17,
                ' whatever the paper proportions.
                dblBoxWidth = intWidth

                '基点座標
                ox = intLeft
                Image1.Left = 13
                Image1.Width = 305
            Else
                ' Portrait example 287 × 410: ratio ≈ 1.429, box width 296 / 1.429 ≈ 207, left
                ' edge ox ≈ 24.3.
                dblXscl = dblHeight / dblWidth
                dblBoxWidth = intWidth / dblXscl

                '基点座標
                ox = intLeft * dblXscl
                Image1.Left = ox - 4
                Image1.Width = dblBoxWidth + 9
            End If

            ' ビューポートサイズのチェック
            '   TextBox描画
            TextBox1.Visible = False
            TextBox2.Visible = False
            TextBox3.Visible = False
            TextBox4.Visible = False
            TextBox5.Visible = False

            'ビューポート位置(基点からの幅)
            ReDim dblLeft(No - 1)
            ' Arrays hold No entries; callers pass 1 to 5, and each case below fills exactly that
            ' many slots.
            ReDim oldWidth(No - 1)
            ReDim oldHeight(No - 1)
            'ビューポート位置(基点からの高さ)
            ReDim dblTop(No - 1)

            '初期設定値にてTextBox(ビューポート位置表示) の設定
            Select Case No

                ' One box fills the preview: width dblBoxWidth, height 206, top 376 − 206 = 170.
                Case 1
                    oldWidth(0) = dblBoxWidth
                    oldHeight(0) = 206
                    dblLeft(0) = ox
                    dblTop(0) = 376 - oldHeight(0)

                    'No >= 2の状態で1つにする場合は
                    If CheckBoxV2.Checked = True Then
                        CheckBoxV2.Checked = False
                    End If
                    If CheckBoxV3.Checked = True Then
                        CheckBoxV3.Checked = False
                    End If
                    If CheckBoxV4.Checked = True Then
                        CheckBoxV4.Checked = False
                    End If
                    If CheckBoxV5.Checked = True Then
                        CheckBoxV5.Checked = False
                    End If

                ' Two boxes side by side, left two thirds and right one third, matching VPCnt 1 in
                ' Add_ViewPorts; with the full 296 box they are about 197.3 and 98.7 wide.
                Case 2
                    oldWidth(0) = dblBoxWidth / 3 * 2
                    oldWidth(1) = dblBoxWidth - oldWidth(0)
                    oldHeight(0) = 206
                    oldHeight(1) = oldHeight(0)
                    dblLeft(0) = ox
                    dblLeft(1) = ox + oldWidth(0)

                    dblTop(0) = 376 - oldHeight(0)
                    dblTop(1) = dblTop(0)

                    'No = 1の状態で2つにする場合は
                    If CheckBoxV1.Checked = False Then CheckBoxV1.Checked = True
                    'No >= 3の状態で2つにする場合は
                    If CheckBoxV3.Checked = True Then
                        CheckBoxV3.Checked = False
                    End If
                    If CheckBoxV4.Checked = True Then
                        CheckBoxV4.Checked = False
                    End If
                    If CheckBoxV5.Checked = True Then
                        CheckBoxV5.Checked = False
                    End If

                ' Three boxes: a full-height left half, with the right half split into an upper
                ' box for viewport 2 (top 170) and a lower one for viewport 3 (top 273), matching
                ' VPCnt 2.
                Case 3
                    oldWidth(0) = dblBoxWidth / 2
                    oldWidth(1) = oldWidth(0)
                    oldWidth(2) = oldWidth(1)
                    oldHeight(0) = 206
                    oldHeight(1) = 103
                    oldHeight(2) = oldHeight(1)
                    dblLeft(0) = ox
                    dblLeft(1) = ox + oldWidth(0)
                    dblLeft(2) = dblLeft(1)
                    dblTop(0) = 376 - oldHeight(0)
                    dblTop(1) = dblTop(0)
                    dblTop(2) = dblTop(0) + oldHeight(1)

                    '   No = 1の状態で3つにする場合は
                    If CheckBoxV1.Checked = False Then CheckBoxV1.Checked = True
                    '   No = 2の状態で3つにする場合は
                    If CheckBoxV2.Checked = False Then CheckBoxV2.Checked = True
                    '   No >= 4の状態で3つにする場合は
                    If CheckBoxV4.Checked = True Then
                        CheckBoxV4.Checked = False
                    End If
                    If CheckBoxV5.Checked = True Then
                        CheckBoxV5.Checked = False
                    End If

                ' Four boxes 103 high in reading order, top-left, top-right, bottom-left and
                ' bottom-right, with tops 170 and 376 − 103 = 273, matching VPCnt 3.
                Case 4
                    oldWidth(0) = dblBoxWidth / 2
                    oldWidth(1) = oldWidth(0)
                    oldWidth(2) = oldWidth(0)
                    oldWidth(3) = oldWidth(0)

                    oldHeight(0) = 103
                    oldHeight(1) = oldHeight(0)
                    oldHeight(2) = oldHeight(0)
                    oldHeight(3) = oldHeight(0)

                    dblLeft(0) = ox
                    dblLeft(1) = ox + oldWidth(0)
                    dblLeft(2) = ox
                    dblLeft(3) = dblLeft(1)

                    dblTop(0) = 170
                    dblTop(1) = dblTop(0)
                    dblTop(2) = 376 - oldHeight(2)
                    dblTop(3) = dblTop(2)

                    '   No = 1の状態で4つにする場合は
                    If CheckBoxV1.Checked = False Then CheckBoxV1.Checked = True
                    '   No = 2の状態で4つにする場合は
                    If CheckBoxV2.Checked = False Then CheckBoxV2.Checked = True
                    '   No = 3の状態で4つにする場合は
                    If CheckBoxV3.Checked = False Then CheckBoxV3.Checked = True
                    '   No >= 5の状態で4つにする場合は
                    If CheckBoxV5.Checked = True Then
                        CheckBoxV5.Checked = False
                    End If
                ' Five boxes: the left column halved (tops 170 and 273) and the right column in
                ' thirds, each 206 / 3 ≈ 68.67 high with tops 170, 238.67 and 307.33, matching
                ' VPCnt 4. Row 5 is not checked here because the only caller passing 5 is row 5's
                ' own handler after it was checked.
                Case 5
                    oldWidth(0) = dblBoxWidth / 2
                    oldWidth(1) = oldWidth(0)
                    oldWidth(2) = oldWidth(0)
                    oldWidth(3) = oldWidth(0)
                    oldWidth(4) = oldWidth(0)

                    oldHeight(0) = 103
                    oldHeight(1) = oldHeight(0)
                    oldHeight(2) = 68 + (2 / 3)
                    oldHeight(3) = oldHeight(2)
                    oldHeight(4) = oldHeight(2)

                    dblLeft(0) = ox
                    dblLeft(1) = dblLeft(0)
                    dblLeft(2) = ox + oldWidth(0)
                    dblLeft(3) = dblLeft(2)
                    dblLeft(4) = dblLeft(2)

                    dblTop(0) = 170
                    dblTop(1) = 376 - oldHeight(1)
                    dblTop(2) = dblTop(0)
                    dblTop(3) = dblTop(2) + oldHeight(2)
                    dblTop(4) = dblTop(3) + oldHeight(2)

                    '   No >= 5の状態を作成
                    If CheckBoxV1.Checked = False Then
                        CheckBoxV1.Checked = True
                    End If
                    If CheckBoxV2.Checked = False Then
                        CheckBoxV2.Checked = True
                    End If
                    If CheckBoxV3.Checked = False Then
                        CheckBoxV3.Checked = True
                    End If
                    If CheckBoxV4.Checked = False Then
                        CheckBoxV4.Checked = True
                    End If

            End Select

            ' Every box is drawn with FLG True, so a create-mode preview never shows the
            ' larger-than-paper line.
            For ri = 0 To No - 1
                Call Change_TextBoxSize(ri, oldWidth(ri), oldHeight(ri), dblLeft(ri), dblTop(ri), True)
            Next

            ' Nothing is written to the drawing here; the transaction only served to read the
            ' layout's plot settings.
            Trans.Commit()

        Catch ex As Exception
            Trans.Abort()
            SolneviaMessage.ErrMessage(ex, "ビューポート表示2 でエラー")

        Finally
            Trans.Dispose()
        End Try

    End Sub


    'ビューポートの作成
    '引数：No        :新規並び順（番号）
    '　　：VPCnt    :ビューポートの数(0～4)
    '　　：dblWidth :印刷可能領域の幅
    '　　：dblHeight:印刷可能領域の高さ
    Private Function Add_ViewPorts(ByVal No As Integer, ByVal VPCnt As Integer, ByVal dblWidth As Double, ByVal dblHeight As Double, ByVal strLyrName As String) As ObjectId

        ' Creates viewport No (zero-based) of a set of VPCnt + 1 and returns its id. Sizes and
        ' centres are fractions of the printable width and height measured from 0, so each set
        ' tiles the area without gaps. On error a message is shown and the id returned is the one
        ' already assigned, a null ObjectId if creation itself failed.
        Dim dblW As Double
        Dim dblH As Double
        Dim tDbl() As Double
        Dim Pviewport As ObjectId

        Try
            '中心座標
            ReDim tDbl(2)
            Pviewport = Nothing

            '新規ビューポートの数
            Select Case VPCnt
                '  1つ目のビューポートの幅
                Case 0
                    dblW = CDbl(dblWidth)
                    dblH = CDbl(dblHeight)
                    tDbl(0) = dblWidth / 2
                    tDbl(1) = dblHeight / 2
                ' Worked example for VPCnt 1 on 410 × 287: viewport 0 is 273.33 wide centred at x
                ' 136.67, covering 0 to 273.33, and viewport 1 is 136.67 wide centred at 341.67,
                ' covering 273.33 to 410.
                Case 1
                    If No = 0 Then
                        '  1つ目のビューポートの幅
                        dblW = dblWidth / 3 * 2
                        dblH = dblHeight
                        tDbl(0) = (dblWidth / 3)
                        tDbl(1) = (dblHeight / 2)
                    ElseIf No = 1 Then
                        '  2つ目のビューポートの幅
                        dblW = dblWidth / 3
                        dblH = dblHeight
                        tDbl(0) = (dblWidth / 6) * 5
                        tDbl(1) = (dblHeight / 2)
                    End If
                ' Three viewports: the left half at full height, and the right half split into two
                ' quarter-area boxes centred at y = 3h/4 (upper) and y = h/4 (lower).
                Case 2
                    If No = 0 Then
                        '  1つ目のビューポートの幅
                        dblW = dblWidth / 2
                        dblH = dblHeight
                        tDbl(0) = (dblWidth / 4)
                        tDbl(1) = (dblHeight / 2)
                    ElseIf No = 1 Then
                        '  2つ目のビューポートの幅
                        dblW = dblWidth / 2
                        dblH = dblHeight / 2
                        tDbl(0) = (dblWidth / 4) * 3
                        tDbl(1) = (dblHeight / 4) * 3
                    ElseIf No = 2 Then
                        '  3つ目のビューポートの幅
                        dblW = dblWidth / 2
                        dblH = dblHeight / 2
                        tDbl(0) = (dblWidth / 4) * 3
                        tDbl(1) = (dblHeight / 4)
                    End If

                Case 3
                    If No = 0 Then
                        '  1つ目のビューポートの幅
                        dblW = dblWidth / 2
                        dblH = dblHeight / 2
                        tDbl(0) = (dblWidth / 4)
                        tDbl(1) = (dblHeight / 4) * 3
                    ElseIf No = 1 Then
                        '  2つ目のビューポートの幅
                        dblW = dblWidth / 2
                        dblH = dblHeight / 2
                        tDbl(0) = (dblWidth / 4) * 3
                        tDbl(1) = (dblHeight / 4) * 3
                    ElseIf No = 2 Then
                        '  3つ目のビューポートの幅
                        dblW = dblWidth / 2
                        dblH = dblHeight / 2
                        tDbl(0) = (dblWidth / 4)
                        tDbl(1) = (dblHeight / 4)
                    ElseIf No = 3 Then
                        '  4つ目のビューポートの幅
                        dblW = dblWidth / 2
                        dblH = dblHeight / 2
                        tDbl(0) = (dblWidth / 4) * 3
                        tDbl(1) = (dblHeight / 4)

                    End If
                ' Five viewports: left-column halves (No 0 upper, No 1 lower) and right-column
                ' thirds centred at 5h/6, h/2 and h/6; on height 287 these are 239.17, 143.5 and
                ' 47.83.
                Case 4
                    If No = 0 Then
                        '  1つ目のビューポートの幅
                        dblW = dblWidth / 2
                        dblH = dblHeight / 2
                        tDbl(0) = (dblWidth / 4)
                        tDbl(1) = (dblHeight / 4) * 3
                    ElseIf No = 1 Then
                        '  2つ目のビューポートの幅
                        dblW = dblWidth / 2
                        dblH = dblHeight / 2
                        tDbl(0) = (dblWidth / 4)
                        tDbl(1) = (dblHeight / 4)
                    ElseIf No = 2 Then
                        '  3つ目のビューポートの幅
                        dblW = dblWidth / 2
                        dblH = dblHeight / 3
                        tDbl(0) = (dblWidth / 4) * 3
                        tDbl(1) = (dblHeight / 6) * 5

                    ElseIf No = 3 Then
                        '  4つ目のビューポートの幅
                        dblW = dblWidth / 2
                        dblH = dblHeight / 3
                        tDbl(0) = (dblWidth / 4) * 3
                        tDbl(1) = dblHeight / 2
                    ElseIf No = 4 Then
                        '  5つ目のビューポートの幅
                        dblW = dblWidth / 2
                        dblH = dblHeight / 3
                        tDbl(0) = (dblWidth / 4) * 3
                        tDbl(1) = (dblHeight / 6)
                    End If
            End Select

            ' Centre Z is 0, so the viewport lies in the paper-space XY plane.
            tDbl(2) = 0

            'ビューポートの作成
            Dim Pv3d As Point3d
            Pv3d = New Point3d(tDbl(0), tDbl(1), tDbl(2))
            Pviewport = tools.CreateViewPort(1, False, False, dblW, dblH, Pv3d, strLyrName, Nothing, "", 1, LineWeight.ByLayer)

            tools.SetViewPortON(Pviewport, True)

        Catch ex As Exception
            SolneviaMessage.ErrMessage(ex, "ビューポート作成 でエラー")

        End Try

        Return Pviewport

    End Function

    ''' <summary>
    ''' Applies one row's settings to ViewPorts(No − 1): frozen layers, visibility, viewport UCS,
    ''' optional alignment of the view to that UCS, annotation or fit-to-viewport scale, display
    ''' lock, and an XData record of the scale under the AddMenu application name.
    ''' </summary>
    Private Sub Set_ViewPorts(ByVal No As Integer, ByVal ComboScale As System.Windows.Forms.ComboBox, ByVal TextBoxScale As System.Windows.Forms.TextBox, ByVal CheckBoxVL As System.Windows.Forms.CheckBox, ByVal strVFLyrName() As String, ByVal ComboBoxUCS As System.Windows.Forms.ComboBox, ByVal CheckBoxVR As System.Windows.Forms.CheckBox)

        Dim ViewportOid As ObjectId
        Dim STC As AnnotationScale
        Dim CVPS() As Integer = New Integer(1) {}
        Dim CScale As Double
        Dim Point1 As Vector3d
        Dim point2 As Point3d
        Dim dblAngle As Double
        Dim Wp(2) As Double
        Dim Tp(2) As Double
        Dim ViewDirection As Vector3d
        Dim ucsP As ObjectId
        Dim TypeOvg As Object
        Dim objArg(1) As Object
        Dim sstr As String

        'ビューポートの取得
        Dim Pviewport As Object = ViewPorts(No - 1)

        ' An empty first element, as Load's ReDim leaves it, skips Set_PViewPortFLyr, so the
        ' viewport's current frozen layers stay untouched.
        ViewportOid = Pviewport
        '各ビューポートのフリーズ画層のセット
        If strVFLyrName(0) <> "" Then Call Set_PViewPortFLyr(ViewportOid, strVFLyrName)

        tools.SetViewPortVisible(ViewportOid, True)
        ' The display lock is cleared before any view or scale change; the lock checkbox decides
        ' at the end whether it is set again.
        tools.SetViewPortLocked(ViewportOid, False)
        ' Per-viewport UCS is switched on so the UCS assigned below belongs to this viewport.
        tools.SetViewPortUcsPerViewport(ViewportOid, True)
        sstr = ComboBoxUCS.Text

        ' World resets the viewport UCS and uses (1, 0, 0) as the X axis; a named UCS is assigned
        ' to the viewport and its X axis is read, which later sets the twist angle.
        If sstr = "ワールド" Then
            tools.SetViewPortUcsToWorld(ViewportOid)
            Wp(0) = 1
            Wp(1) = 0
            Wp(2) = 0
            Point1 = New Vector3d(1, 0, 0)
        Else
            ucsP = tools.GetUCS(sstr)
            tools.SetViewPortUCS(ViewportOid, ucsP)
            Point1 = tools.getUcsXaxis(ucsP)
        End If
        ' Aligning the view to the UCS: the target is the origin and the view direction the Z
        ' axis, both converted by tools.UcsToWcs, and the twist is minus the angle of the X axis
        ' projected on XY; an X axis of (0, 1, 0) has angle π/2, giving twist −π/2.
        If CheckBoxVR.Checked = True Then
            Dim ptOrigin As Point3d = New Point3d(0, 0, 0)
            point2 = tools.UcsToWcs(ptOrigin)
            Dim vecZ As Vector3d = New Vector3d(0, 0, 1)
            ViewDirection = tools.UcsToWcs(vecZ)
            tools.SetViewPortViewTarget(ViewportOid, point2)
            tools.SetViewPortViewDirection(ViewportOid, ViewDirection)

            Dim p2 As Vector2d = New Vector2d(Point1.X, Point1.Y)
            dblAngle = p2.Angle
            tools.SetViewPortViewTwistAngle(ViewportOid, -dblAngle)

        End If


        ' The lookup runs for every choice; for Custom its result is replaced, and for the
        ' automatic scale it is not used.
        STC = Annotation.GetAnnoScale(ComboScale.Text, ScaleList)

        ' Custom registers the typed denominator as an annotation scale named 1: plus the text
        ' (250 gives 1:250) and keeps 250 in CScale. The automatic scale uses fit-to-viewport and
        ' sets CScale to −1 as a marker. A preset takes CScale from the inverse of its Scale, so
        ' 0.01 gives 100.
        If ComboScale.Text = "カスタム" Then
            CScale = Val(TextBoxScale.Text)
            STC = Annotation.AddAnnoScale("1:" & TextBoxScale.Text, 1, CScale, True)
            If Not STC = Nothing Then
                tools.SetViewPortAnnotationScale(ViewportOid, STC)
            Else
                SolneviaMessage.ErrMessage("注釈尺度 1:" & TextBoxScale.Text & "の登録に失敗しました")
            End If
        ElseIf ComboScale.Text = "自動尺度" Then
            tools.SetViewPortStandardScale(ViewportOid, StandardScaleType.ScaleToFit)
            CScale = -1
        Else
            tools.SetViewPortAnnotationScale(ViewportOid, STC)
            CScale = 1 / STC.Scale
        End If

        If CheckBoxVL.Checked = True Then
            ' Locking comes after the scale change because the viewport was unlocked above for it;
            ' an unchecked box leaves the viewport unlocked.
            tools.SetViewPortLocked(ViewportOid, True)
        End If

        tools.SetViewPortVisible(ViewportOid, True)
        Dim DV(0) As String
        ' The stored text inverts CScale back to a scale factor: 100 stores 0.01, custom 250
        ' stores 0.004, and the automatic marker −1 stores −1.
        DV(0) = CStr(1 / CScale)
        TypeOvg = DV

        ' Each viewport carries this single string as XData under the AddMenu application name.
        Xdata.SetXData(ViewportOid, "AddMenu", TypeOvg)

        ' ビューポートの表示を更新します
        tools.SetViewPortUpdateDisplay(ViewportOid)

    End Sub

    'レイヤの各ビューポートへのフリーズ
    '引数：ViewportOid :ビューポートのオブジェクトID
    '　　：strVFLyrName:フリーズする画層の名前の配列
    Private Sub Set_PViewPortFLyr(ByVal ViewportOid As ObjectId, ByVal strVFLyrName() As String)

        '全画層へいったんフリーズ解除
        tools.SetViewPortThawAllLayersInViewport(ViewportOid)

        'フリーズ画層の設定
        If strVFLyrName.Length > 0 And strVFLyrName(0) <> String.Empty Then
            ' All layers are thawed in the viewport first, so afterwards exactly the listed layers
            ' are frozen, not these added to layers frozen earlier; the caller has already checked
            ' that element 0 is not empty.
            tools.SetViewPortFreezeLayersInViewport(ViewportOid, strVFLyrName)
        End If

    End Sub

    'フリーズ画層ボタンのクリック時の処理
    '引数：No        :ビューポートの番号(1～5)
    Private Sub CommandButtonVL_Click(ByVal No As Integer)

        ' Hides this form, shows FrmSet_VPLayer as a modal dialog owned by it, and disposes that
        ' dialog through Using; Finally shows this form again even when opening the layer dialog
        ' fails.
        Dim Btn As DialogResult

        Try
            ' intViewPortNo is set before the layer dialog is created, so it already holds the row
            ' number, 1 to 5, when that dialog opens.
            intViewPortNo = No
            'フォームを隠す
            Me.Visible = False

            Using Lyrtform As New FrmSet_VPLayer
                Btn = AcadApp.ShowModalDialog(Me, Lyrtform)
            End Using

        Catch ex As Exception
            SolneviaMessage.ErrMessage(ex, "フリーズ画層の指定 に失敗しました")

        Finally
            'フォームを表示
            Me.Visible = True

        End Try

    End Sub

    ''' <summary>
    ''' OK reads ComboBoxLayer.Text as the layer for new viewports. Checking this box fills it from
    ''' the CLAYER system variable, the current layer, and locks the combo; unchecking unlocks it
    ''' and keeps the text it last had.
    ''' </summary>
    Private Sub CheckBoxLayer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxLayer.CheckedChanged
        Dim Sval As String

        '現在画層
        If CheckBoxLayer.Checked = True Then
            Sval = SysVar.SysVarString("Clayer")
            ComboBoxLayer.Text = Sval
            ComboBoxLayer.Enabled = False
        Else
            ComboBoxLayer.Enabled = True
        End If

    End Sub

#End Region

End Class
