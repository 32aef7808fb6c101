' Builds a floating "Add_Layers" toolbar with one flyout per layer the user checks, and keeps the
' layer selections as named user filters. On load, ListView1 is filled from getLayerNameIds.
' Check_FilterSet then fills ListView2 and the two combo boxes from AddLayers.xml and from the
' drawing's layer groups, with one row per filter type, filter name and layer. The option buttons
' and combo boxes feed FilterName_Change, which rewrites the checks in ListView1.
' CommandButtonOK_Click removes the old toolbars, rebuilds AddLayers.cuix with a hidden
' four-button toolbar per checked layer, loads it, and then calls Save_Data to write the selection
' back to AddLayers.xml. Option Compare Text makes every `=`, `Like` and `Select Case` string test
' in this class case-insensitive.
Option Compare Text
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Xml
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports IxveNia.SolneviaEditorInput.SolneviaMessage
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop.Common.AcColor
Imports Autodesk.AutoCAD.Customization

Public Class FrmSetlyrTB

    '''メニューファイル名
    Const StrUFname As String = "AddLayers.xml"
    '''ツールバー名
    Const strToolBarName As String = "Add_Layers"
    Const READYSTATE_COMPLETE As Integer = 4

    '''画層名転
    Dim blnReverse As Boolean

    ''' <summary>
    ''' Helper whose getLayerNameIds call supplies the layer names and IDs shown in ListView1.
    ''' </summary>
    Dim AddsTools As adds.Tools = New adds.Tools
    ''' <summary>
    ''' Registry accessor whose AddsAppData folder holds both AddLayers.xml and AddLayers.cuix.
    ''' </summary>
    Dim AcadReg As adds.AcadRegistry = adds.AcadRegistry.GetInstance()

    ''' <summary>
    ''' Requires the ADDS menu group to be loaded. It then sets up both list views, lists every
    ''' registered layer as checked, and loads the filter sources.
    ''' </summary>
    Private Sub SetlyrTB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim AcadApp As Autodesk.AutoCAD.Interop.AcadApplication = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, Autodesk.AutoCAD.Interop.AcadApplication)
        Dim AcadDoc As Autodesk.AutoCAD.Interop.AcadDocument = AcadApp.ActiveDocument
        Dim Acm As Autodesk.AutoCAD.Interop.AcadMenuGroups = AcadApp.MenuGroups
        Dim maGroup As Autodesk.AutoCAD.Interop.AcadMenuGroup = Nothing

        Dim i As Integer
        Dim LAyNames As ArrayList = Nothing
        Dim LyrIDs As ArrayList = Nothing
        Dim strLName As String
        Dim strLID As String
        Dim blnMenuD As Boolean = False
        '''メニューグループをチェック
        For Each maGroup In Acm
            ' With no wildcard characters, Like matches only a group named exactly ADDS, in any
            ' letter case because of Option Compare Text.
            If (maGroup.Name Like "ADDS") Then
                blnMenuD = True
                Exit For
            End If
        Next
        If blnMenuD = False Then
            MsgBox("ADDS メニュー(アドメニュー21)がロードされていません。" & vbCrLf & _
                    "プログラムを終了します。", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, My.Settings.AppName)
            Me.Close()
        End If

        '** リストビュー１セットアップ(1頁目)
        With Me.ListView1
            '** 列ヘッダ設定
            .Columns.Clear()
            ' The widths are fractions of the control width. For a 400-pixel list the columns are
            ' 80, 272 and 4 pixels, so the ID column is barely visible.
            .Columns.Add("作成", CInt(.Width * 0.2), HorizontalAlignment.Left)
            .Columns.Add("画層名", CInt(.Width * 0.68), HorizontalAlignment.Left)
            .Columns.Add("ID", CInt(.Width * 0.01), HorizontalAlignment.Left)
            .BorderStyle = BorderStyle.FixedSingle
            '** 見かた設定
            .View = View.Details
        End With
        '** リストビュー2セットアップ(2頁目)
        With Me.ListView2
            '** 列ヘッダ設定
            .Columns.Add("フィルタタイプ", CInt(.Width * 0.3), HorizontalAlignment.Left)
            ' FilterName_Change reads these columns back by position: Text holds the filter type,
            ' SubItems(1) the filter name and SubItems(2) the layer name.
            .Columns.Add("フィルタ名", CInt(.Width * 0.3), HorizontalAlignment.Left)
            .Columns.Add("画層名", CInt(.Width * 0.3), HorizontalAlignment.Left)
            '** 見かた設定
            .View = View.Details
            ' Rows are kept sorted by their first column, the filter type text.
            .Sorting = SortOrder.Ascending
        End With

        '** 登録情報を取得
        AddsTools.getLayerNameIds(LAyNames, LyrIDs)

        ' i indexes LyrIDs in step with the names loop, so each row takes the ID at the same
        ' position as its name.
        i = 0
        '** 画層名でソート
        LAyNames.Sort()
        '** 登録情報をセット
        For Each strLName In LAyNames
            ' The first column is left blank and only shows the check box, so the layer name is
            ' always read from SubItems(1) elsewhere.
            Dim lvi As ListViewItem = Me.ListView1.Items.Add("")
            lvi.SubItems.Add(strLName)
            strLID = LyrIDs.Item(i).ToString
            lvi.SubItems.Add(strLID)
            ' Every layer starts checked until a filter or option button changes it.
            lvi.Checked = True
            i = i + 1
        Next

        '** フィルタ定義あり？
        blnMenuD = Check_FilterSet()

        '''リバース可
        blnReverse = True

        ' blnMenuD now holds the result of Check_FilterSet. When user filters loaded, checking
        ' OptionButtonUser raises its CheckedChanged handler, which applies the first user filter.
        ' blnReverse was set just before, so that handler's guard passes.
        If blnMenuD Then
            '***** リストの選択設定。
            Me.OptionButtonUser.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' ツールバーの作成
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベントデータ</param>
    ''' <remarks></remarks>
    Private Sub CommandButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandButtonOK.Click
        ' Runs in three stages. It deletes the toolbars and unloads the menu group left by the
        ' previous run, rewrites the CUIX file from the checked layers, and then loads the file
        ' and saves the selection.
        Dim AcadApp As Autodesk.AutoCAD.Interop.AcadApplication = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, Autodesk.AutoCAD.Interop.AcadApplication)
        Dim AcadDoc As Autodesk.AutoCAD.Interop.AcadDocument = AcadApp.ActiveDocument
        Dim Acm As Autodesk.AutoCAD.Interop.AcadMenuGroups = AcadApp.MenuGroups
        Dim maGroup As Autodesk.AutoCAD.Interop.AcadMenuGroup = Nothing
        Dim mtoolbar As Autodesk.AutoCAD.Interop.AcadToolbar
        Dim i As Integer
        Dim cnt As Integer
        Dim LYChecked As ArrayList
        Dim Lcnt As Integer
        Dim strLName As String

        '''コマンド画層メニュー用マクロ文字定義、default macro
        Dim Cmds(3) As String
        ' The four slots of Cmds, Lhs, fcHS and fcHS_flyout line up by index: 0 make current, 1
        ' on/off, 2 freeze/thaw, 3 lock/unlock. For layer WALL, slot 1 gives the macro name
        ' "WALL_表示/非表示" and the element ID "ID_WALL_ON".
        Dim Lhs(3) As String
        '''第3ファンクションメニューの文字定義(画層)
        Dim fcHS(3) As String
        ' Slot 0 is left empty here and filled for each layer from GetLayerBMP. Slots 1 to 3 name
        ' fixed images shared by every layer.
        Dim fcHS_flyout(3) As String
        LYChecked = New ArrayList

        ' The form is hidden while the menu is rebuilt, and the Finally block closes it.
        Me.Hide()

        ' cnt is the upper bound of the per-layer button loop, so each layer gets buttons 0 to 3.
        cnt = 3
        Lhs(0) = "_現在画層" : Lhs(1) = "_表示/非表示" : Lhs(2) = "_フリーズ/解除" : Lhs(3) = "_ロック/解除"

        fcHS(0) = "_M" : fcHS(1) = "_ON" : fcHS(2) = "_F" : fcHS(3) = "_L"

        fcHS_flyout(1) = "Add_LyrON" : fcHS_flyout(2) = "Add_LyrF" : fcHS_flyout(3) = "Add_LyrR"

        Dim strAppData As String

        Try
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''
            For i = 0 To ListView1.Items.Count - 1
                ' The layer name comes from SubItems(1). Only checked rows become flyouts.
                If ListView1.Items(i).Checked Then
                    LYChecked.Add(ListView1.Items(i).SubItems(1).Text)
                End If
            Next

            '' すでにツールバーが作成されている場合は、削除
            strAppData = AcadReg.AddsAppData
            Try
                ' Item throws when no ADDLAYERS group is loaded, as on a first run. The inner
                ' Catch passes the error to ErrMessage and the rebuild still goes on.
                maGroup = Acm.Item("ADDLAYERS")
                For Each mtoolbar In maGroup.Toolbars
                    ' The first test removes the main toolbar. The Like pattern removes every
                    ' per-layer toolbar, whose names end in "_ADDLAYERS" as created below.
                    If mtoolbar.Name = strToolBarName Then
                        mtoolbar.Delete()
                    ElseIf mtoolbar.Name Like "*ADDLAYERS" Then
                        mtoolbar.Delete()
                    End If
                Next
                ' The group is unloaded so that the CUIX file can be rewritten and then loaded
                ' again by Acm.Load.
                maGroup.Unload()
            Catch ex As Exception
                ErrMessage(ex, "ツールバー削除 でエラー")
            End Try

            ' The same folder and base name are used to find the MNR file and to load the menu
            ' later.
            Dim fileNm As String = System.IO.Path.Combine(strAppData, "AddLayers.cuix")

            '* 既存ファイルの読込 (既存ファイルがない場合は新規作成)
            Dim cs As CustomizationSection = New CustomizationSection(fileNm)

            '* FileMac　セクション作成
            ' 既存ﾒﾆｭｰﾌｧｲﾙの設定を全て削除
            cs.MenuGroup.Toolbars.Clear()
            ' 既存ﾒﾆｭｰﾌｧｲﾙのマクロセクションをクリア
            cs.MenuGroup.MacroGroups.Clear()
            '** マクロ先程を、上記処理で全て削除されるので再作成
            Dim mg As MacroGroup = New MacroGroup("AddLayersMacros", cs.MenuGroup)

            '* MNRファイルが開かれている場合、メニューのリロード時にエラーとなるため、
            '* メニューロード前にMNRファイルを削除
            Dim strMNR As String = System.IO.Path.Combine( _
              System.IO.Path.GetDirectoryName(fileNm), _
                  System.IO.Path.GetFileNameWithoutExtension(fileNm) & ".MNR")
            ' The MNR file sits beside the CUIX and has the same base name.
            If System.IO.File.Exists(strMNR) Then
                System.IO.File.Delete(strMNR)
            End If

            '*************  Toolbars作成。
            '******** 統合バーを作成(フライアウトを置く)
            Dim tb As Toolbar = New Toolbar(strToolBarName, cs.MenuGroup)
            ' The main toolbar floats and is shown, while the per-layer toolbars below are hidden
            ' and reached only through their flyouts.
            tb.ToolbarOrient = ToolbarOrient.Floating
            '''''統合バーを可視化
            tb.ToolbarVisible = ToolbarVisible.Show

            '***** 各々の画層フライアウトを作成 ''''''''
            For i = 0 To LYChecked.Count - 1
                ' strLName is reused inside every macro string, so it must match the layer name
                ' exactly as it appears in the drawing.
                strLName = CStr(LYChecked.Item(i))
                ' The toolbar name does two jobs: it is the target of the flyout's
                ' ToolbarReference, and it matches the "*ADDLAYERS" pattern used for deletion on
                ' the next run.
                Dim ToBar As Toolbar = New Toolbar(strLName & "_ADDLAYERS", cs.MenuGroup)
                ToBar.ToolbarOrient = ToolbarOrient.Right
                ToBar.ToolbarVisible = ToolbarVisible.Hide
                ' Each flyout is placed on the main toolbar, so the main bar gets one button per
                ' checked layer, in checked-row order.
                Dim flyB As ToolbarFlyout = New ToolbarFlyout(tb, -1)

                '' ツールバーと関連付け
                flyB.ToolbarReference = strLName & "_ADDLAYERS"
                '' 拡張ＢＭＰを設定
                fcHS_flyout(0) = GetLayerBMP(strLName)
                '***** 呼出ボタンに拡張ビットマップを追加
                flyB.LargeImage = fcHS_flyout(0)
                ' Both image sizes use the same name built from the layer's color and linetype,
                ' for example "Add_C_Green".
                flyB.SmallImage = fcHS_flyout(0)
                ' The flyout is named after the layer, and UseOwnIcon keeps the layer image on the
                ' flyout instead of the image of the last button used.
                flyB.FlyoutName = strLName
                flyB.Description = strLName & "画層のフライアウト"
                flyB.UseOwnIcon = True

                ' マクロの設定   ''''''''''(レイヤーのスイッチング+(必要に応じて、表示/非表示、オン/オフ)
                Cmds(0) = "'-LAYER;T;" & """" & strLName & """" & _
                                ";M;" & """" & strLName & """" & ";;"
                ' This AutoLISP macro saves EXPERT and sets it to 1 so that the layer command does
                ' not stop for confirmation. It reads group 62 through dxf, where a negative color
                ' means the layer is off, then turns the layer on if it is off and off otherwise,
                ' and finally restores EXPERT from SV.
                Cmds(1) = "(setq SV (getvar " & """" & "EXPERT" & """" & ")) " & _
                                "(command " & """" & "EXPERT" & """" & " " & """" & "1" & """" & ") " & _
                          "(if (< (dxf 62 (tblsearch " & """" & "LAYER" & """" & " " & """" & strLName & """" & "))  0)" & _
                          " (command " & """" & "-LAYER" & """" & " " & """" & "ON" & """" & " " & """" & strLName & """" & " " & """" & """" & ")" & _
                          " (command " & """" & "-LAYER" & """" & " " & """" & "OFF" & """" & " " & """" & strLName & """" & " " & """" & """" & ")" & _
                          ") (command " & """" & "EXPERT" & """" & " SV )" & _
                          " "
                ' Group 70 is read as a flag value, where 1 is frozen and 5 is frozen and locked.
                ' A frozen layer is thawed and made current. Otherwise the layer is frozen, and
                ' when it is the current layer (CLyr), layer 0 is made current first because the
                ' current layer cannot be frozen.
                Cmds(2) = "(setq CLyr (GETVAR " & """" & "CLAYER" & """" & "))" & _
                "(setq Fz(dxf 70 (tblsearch " & """" & "LAYER" & """" & " " & """" & strLName & """" & "))) (if (or (= Fz 1)(= Fz  5))" & _
                " (command " & """" & "-LAYER" & """" & " " & """" & "T" & """" & " " & """" & strLName & """" & " " & """" & "S" & """" & " " & """" & strLName & """" & " " & """" & """" & ")" & _
                " (if (= CLyr " & """" & strLName & """" & ") " & _
                "(command " & """" & "-LAYER" & """" & " " & """" & "S" & """" & " " & """" & "0" & """" & " " & """" & "F" & """" & " " & """" & strLName & """" & " " & """" & """" & ")" & _
                "(command " & """" & "-LAYER" & """" & " " & """" & "F" & """" & " " & """" & strLName & """" & " " & """" & """" & ")" & _
                ")" & _
                ")"
                ' A flag value of 4 or 5 means the layer is locked, so it is unlocked. Any other
                ' value locks the layer.
                Cmds(3) = "(setq Fz(dxf 70 (tblsearch " & """" & "LAYER" & """" & " " & """" & strLName & """" & "))) (if (or (= Fz 4)(= Fz  5))" & _
                " (command " & """" & "-LAYER" & """" & " " & """" & "U" & """" & " " & """" & strLName & """" & " " & """" & """" & ")" & _
                " (command " & """" & "-LAYER" & """" & " " & """" & "LO" & """" & " " & """" & strLName & """" & " " & """" & """" & ")" & _
                ") "
                ' マクロの追加
                Dim LcString As String
                Dim Elm As MenuMacro
                Dim flyTB As ToolbarButton
                ' Each pass creates one macro and one button on the hidden layer toolbar at
                ' position Lcnt. With layer WALL, pass 2 gives the macro "WALL_フリーズ/解除" with ID
                ' "ID_WALL_F".
                For Lcnt = 0 To cnt
                    LcString = "ID_" & strLName & fcHS(Lcnt)
                    ' The MenuMacro is added to mg, the group created above, and takes its display
                    ' name, command string and element ID from the same slot.
                    Elm = New MenuMacro(mg, strLName & Lhs(Lcnt), Cmds(Lcnt), LcString)
                    '* オプション設定
                    Elm.macro.HelpString = strLName & "画層に切り替え、非表示、フリーズ"
                    '' 拡張ビットマップ
                    Elm.macro.LargeImage = fcHS_flyout(Lcnt)
                    ' For slot 0 the image is the layer-specific one. Slots 1 to 3 use the fixed
                    ' on/off, freeze and lock images.
                    Elm.macro.SmallImage = fcHS_flyout(Lcnt)
                    '* マクロの種類
                    Elm.macro.Type = MacroType.Any
                    ' マクロのID取得
                    LcString = Elm.ElementID.ToString()
                    '* フライアウトのボタン作成
                    flyTB = New ToolbarButton(ToBar, Lcnt)
                    '* ボタン名設定
                    flyTB.Name = strLName & Lhs(Lcnt)
                    '* マクロIDを設定
                    flyTB.MacroID = LcString
                Next

            Next
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            cs.Save()

            'メニューのロード
            Try
                ' The saved CUIX is loaded as a menu group, which shows the new floating toolbar.
                ' A load failure is reported, but the selection is still saved.
                Acm.Load(fileNm, System.Reflection.Missing.Value)
                AcadDoc.Application.Update()
            Catch ex As Exception
                ErrMessage(ex, "メニューロード でエラー")
            End Try

            'ユーザー定義保存
            Save_Data()

        Catch ex As System.Exception
            ' Catches failures in reading, building or saving the CUIX. Save_Data is then skipped.
            ErrMessage(ex, "ツールバー作成 でエラー")
            ' Return still runs the Finally block, so the COM references are released and the form
            ' closes even after an error.
            Return
        Finally
            ' After ReleaseComObject these COM references cannot be used again, which is why
            ' Me.Close comes last.
            ' ReleaseComObject throws on an object that is not a COM wrapper, so only COM wrappers
            ' are released.
            If maGroup IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(maGroup) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(maGroup)
            End If
            If System.Runtime.InteropServices.Marshal.IsComObject(AcadApp) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(Acm)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(AcadDoc)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(AcadApp)
            End If
            Me.Close()
        End Try
    End Sub
    '******************************************************************************************
    '*   キャンセル →終了。
    '*   呼       出 : 
    '*   機能説明 :
    '*            :
    '*   返       値 :
    '*   備       考 :
    '******************************************************************************************
    Private Sub CommandButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandButtonCancel.Click
        ' Closes the form without building a toolbar or saving anything.
        Me.Close()
    End Sub
    '******************************************************************************************
    '*   すべて選択 →リストボックス全て選択。
    '*   呼       出 : 
    '*   機能説明 :
    '*            :
    '*   返       値 :
    '*   備       考 :
    '******************************************************************************************
    Private Sub OptionButtonALL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionButtonALL.CheckedChanged
        ' CheckedChanged fires on both check and uncheck, so it acts only on the button that
        ' became checked.
        If OptionButtonALL.Checked Then
            Call Change_LyrSelectType(True)
        End If
    End Sub
    '******************************************************************************************
    '*   すべて選択解除 →リストボックス全て未選択。
    '*   呼       出 : 
    '*   機能説明 :
    '*            :
    '*   返       値 :
    '*   備       考 :
    '******************************************************************************************
    Private Sub OptionButtonZero_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionButtonZero.CheckedChanged
        ' This acts only when this button becomes checked, in which case every layer row is
        ' unchecked.
        If OptionButtonZero.Checked Then
            Call Change_LyrSelectType(False)
        End If
    End Sub
    '******************************************************************************************
    '*   すべて選択 →リストボックス全て選択。
    '*   呼       出 : 
    '*   機能説明 :
    '*            :
    '*   返       値 :
    '*   備       考 :
    '******************************************************************************************
    Private Sub Change_LyrSelectType(ByVal FLG As Boolean)
        ' Disables both filter combos, sets every row of ListView1 to FLG, and then inverts the
        ' rows if reverse is on. With reverse on, choosing ALL therefore leaves every row
        ' unchecked.
        Dim Li As Integer
        Dim LV As ListViewItem

        '***** すべて選択  →  リストビュー全て選択。
        Me.ComboBoxUser.Enabled = False : Me.ComboBoxGF.Enabled = False
        With Me.ListView1
            For Li = 0 To .Items.Count - 1
                LV = .Items(Li)
                LV.Checked = FLG
            Next
        End With
        If CheckBoxReverse.Checked = True Then
            LayerReverse_Change()
        End If

    End Sub
    '******************************************************************************************
    '*   ユーザー定義フィルタオプションボタン →ユーザーフィールドフィルタコンボ選択可。
    '*   呼       出 : 
    '*   機能説明 :
    '*            :
    '*   返       値 :
    '*   備       考 :
    '******************************************************************************************
    Private Sub OptionButtonUser_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionButtonUser.CheckedChanged

        ' A SelectedIndex below 0 means the combo has no entries, so the selection falls back to
        ' ALL. Index 0 is applied directly, because setting SelectedIndex to the value it already
        ' has does not raise SelectedIndexChanged. Any other index is reset to 0, which raises
        ' SelectedIndexChanged and applies the filter that way.
        If OptionButtonUser.Checked = True And blnReverse = True Then
            '***** コンボボックスの使用を可能にする。
            Me.ComboBoxUser.Enabled = True : Me.ComboBoxGF.Enabled = False

            '***** コンボボックスの値チェック。
            If Me.ComboBoxUser.SelectedIndex < 0 Then
                MsgBox("ユーザ定義フィルタがありません。", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, My.Settings.AppName)
                Me.OptionButtonALL.Checked = True
            ElseIf Me.ComboBoxUser.SelectedIndex = 0 Then
                Call FilterName_Change(Me.ComboBoxUser.Text)
            Else
                Me.ComboBoxUser.SelectedIndex = 0
            End If

            '***** リバース中？
            If CheckBoxReverse.Checked = True Then
                ' Applying a filter rechecks the rows from scratch, so reverse has to be applied
                ' again afterwards.
                LayerReverse_Change()
            End If
        End If

    End Sub
    '******************************************************************************************
    '*   グループフィルター オプションボタン　→ グループフィルタコンボ選択可。
    '*   呼       出 : 
    '*   機能説明 :
    '*            :
    '*   返       値 :
    '*   備       考 :
    '******************************************************************************************
    Private Sub OptionButtonGF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionButtonGF.CheckedChanged

        ' Works like OptionButtonUser_CheckedChanged, but with the group filter combo box and the
        ' "GroupF" rows.
        If OptionButtonGF.Checked = True And blnReverse = True Then
            '***** コンボボックスの使用を可能にする。
            Me.ComboBoxGF.Enabled = True : Me.ComboBoxUser.Enabled = False
            '***** コンボボックス値チェック。
            If Me.ComboBoxGF.SelectedIndex < 0 Then
                MsgBox("グループフィルタがありません。", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, My.Settings.AppName)
                Me.OptionButtonALL.Checked = True
            ElseIf Me.ComboBoxGF.SelectedIndex = 0 Then
                Call FilterName_Change(Me.ComboBoxGF.Text)
            Else
                Me.ComboBoxGF.SelectedIndex = 0
            End If

            '***** リバース中？
            If CheckBoxReverse.Checked = True Then
                LayerReverse_Change()
            End If
        End If
    End Sub
    '******************************************************************************************
    '*   画層フィルタ定義があるか？  →なければ、ＯＰＴＩＯＮ　ＢＵＴＴＯＮ　ＡＬＬの使用を強制。
    '*            → メッセージ　
    '*   呼       出 : 
    '*   機能説明 :
    '*            :
    '*   返       値 :
    '*   備       考 :
    '******************************************************************************************
    Private Function Check_FilterSet() As Boolean
        ' Returns True only when GetUserFSet returns 0. Problems from both sources are collected
        ' into one message: a missing file plus no groups shows the missing-file line and then the
        ' group line.
        Dim BMSG As String = String.Empty

        Check_FilterSet = False
        ' The user option stays disabled unless the user filters load, which happens only in case
        ' 0.
        OptionButtonUser.Enabled = False
        Select Case GetUserFSet()
            '*  0 ユーザフィルタ設定取得成功。
            Case 0
                OptionButtonUser.Enabled = True
                Check_FilterSet = True

            '*  1 ユーザフィルタ定義ファイルはあるが、フィルタ定義なし
            Case 1
                BMSG = "ユーザ定義フィルタがありません。"

            ' 2 ユーザフィルタ定義ファイルの読み込みに失敗...XMLファイルの書式を確認！
            Case 2
                BMSG = "ユーザ定義ファイルの読み込みに失敗しました。"

            ' 3 ユーザフィルタ定義ファイルが無い。
            Case 3
                BMSG = "ユーザ定義ファイルがありません。"

        End Select

        ' GetGroupFSet must run after GetUserFSet. GetUserFSet clears ListView2, while
        ' GetGroupFSet only adds its rows.
        If GetGroupFSet() = False Then
            BMSG = BMSG & (vbCrLf & "グループフィルタがありません。")
            OptionButtonGF.Enabled = False
        End If

        ' Any problem selects ALL, which checks every layer row. Load can still switch to the user
        ' option afterwards when Check_FilterSet returned True.
        If Len(BMSG) > 0 Then
            MsgBox(BMSG, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, My.Settings.AppName)
            OptionButtonALL.Checked = True
        End If
    End Function
    '******************************************************************************************
    '*   画層反転設定チェックボックス → 
    '*   呼       出 : 
    '*   機能説明 :
    '*            :
    '*   返       値 :
    '*   備       考 :
    '******************************************************************************************
    Private Sub CheckBoxReverse_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxReverse.CheckedChanged
        '***** 反転中
        Call LayerReverse_Change()
    End Sub
    '******************************************************************************************
    '*   画層を反転 処理 →手動で対象データをチェングして反転 
    '*                   ( OPTIONボタン ユーザー定義 、  グループフィルタ使用時）
    '*   呼       出 : 
    '*   機能説明 :
    '*            :
    '*   返       値 :
    '*   備       考 : リバース中のチェンジイベント処理 blnReverse=True  で終了
    '******************************************************************************************
    Private Sub LayerReverse_Change()
        ' Flips the check of every row. Rows checked, unchecked and checked become unchecked,
        ' checked and unchecked, so unticking the reverse box flips them back.
        Dim fi As Integer

        '***** 全リバース
        If blnReverse = True Then
            With Me.ListView1
                For fi = 0 To .Items.Count - 1
                    If .Items(fi).Checked = True Then
                        .Items(fi).Checked = False
                    Else
                        .Items(fi).Checked = True
                    End If
                Next
            End With
        End If
        '
    End Sub
    '******************************************************************************************
    '*   リストビュー１（画層リスト)  選択変更   →ユーザー指定の場合 TRUEのみ使用。
    '*   呼       出 : 
    '*   機能説明 :
    '*            :
    '*   返       値 :
    '*   備       考 :
    '******************************************************************************************
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        '***** ユーザー指定の場合、使用せず。
        If CheckBoxReverse.Checked = True Then
        Else
        End If
    End Sub
    '******************************************************************************************
    '*  ユーザー定義フィルタコンボ   →人力でリストビューをチェック 。(選択項目のﾃﾞｰﾀ対象）
    '*   呼       出 : 
    '*   機能説明 :
    '*            :
    '*   返       値 :
    '*   備       考 :
    '******************************************************************************************
    Private Sub ComboBoxUser_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxUser.SelectedIndexChanged
        ' Reapplies the chosen user filter to the ListView1 checks.
        Call FilterName_Change(Me.ComboBoxUser.Text)
    End Sub
    '******************************************************************************************
    '*   グループフィルタコンボ選択処理。人力でリストビューをチェック。(選択項目のﾃﾞｰﾀ対象）
    '*   呼       出 : 
    '*   機能説明 :
    '*            :
    '*   返       値 :
    '*   備       考 :
    '******************************************************************************************
    Private Sub ComboBoxGF_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxGF.SelectedIndexChanged
        ' Reapplies the chosen layer group to the ListView1 checks.
        Call FilterName_Change(Me.ComboBoxGF.Text)
    End Sub
    '******************************************************************************************
    '*   フィルタ名転 処理  → リストビュー(画層名）をチェックする。
    '*   呼       出 : 
    '*   機能説明 :
    '*            :
    '*   返       値 :
    '*   備       考 :
    '******************************************************************************************
    Private Sub FilterName_Change(ByVal strFName As String)
        ' The filter type comes from the option button that is checked. When neither filter option
        ' is checked, strFType stays empty, no ListView2 row matches, and every layer ends up
        ' unchecked.
        Dim Li As Integer, Lj As Integer
        Dim strLName As String
        Dim strFType As String = String.Empty
        Dim LyrNames As ArrayList = New ArrayList

        '***** リストビュー２（画層名リスト)で対象を検索。
        If OptionButtonUser.Checked = True Then
            strFType = "UserF"
        ElseIf OptionButtonGF.Checked = True Then
            strFType = "GroupF"
        End If

        '***** フィルタ定義名に対応する画層リストを作成。
        With Me.ListView2
            ' Gathers the layer names of every ListView2 row whose type and filter name both
            ' match. For example, the rows ("UserF","A","WALL") and ("UserF","A","DOOR") give WALL
            ' and DOOR for user filter A.
            For Li = 0 To .Items.Count - 1
                If .Items(Li).Text = strFType Then
                    If .Items(Li).SubItems(1).Text = strFName Then
                        LyrNames.Add(.Items(Li).SubItems(2).Text)
                    End If
                End If
            Next

            '***** チェックマークセット。
            With Me.ListView1
                ' Each row is unchecked first and rechecked only if its name is in the list, so
                ' layers outside the filter always end up unchecked.
                For Li = 0 To .Items.Count - 1
                    strLName = .Items(Li).SubItems(1).Text
                    .Items(Li).Checked = False
                    For Lj = 0 To LyrNames.Count - 1
                        If CStr(LyrNames.Item(Lj)) = strLName Then
                            .Items(Li).Checked = True : Exit For
                        End If
                    Next
                Next
            End With
        End With

    End Sub

    ''' <summary>
    ''' 選択爆1の処理。  
    '''   チェックボックス →定義名入力ボックス。ACTIVE・非Active。
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベントデータ</param>
    ''' <remarks></remarks>
    Private Sub CheckBoxSave_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSave.CheckedChanged
        ' The name box is enabled only when the selection is to be saved under a name. Save_Data
        ' reads it only in that case.
        If CheckBoxSave.Checked = True Then
            Me.TextBoxFName.Enabled = True : Me.TextBoxFName.Focus()
        Else
            Me.TextBoxFName.Enabled = False
        End If
    End Sub
    '******************************************************************************************
    '*   テキストの置換え。    strFName  のテキストの"OLdStr"を　”NewStr”に置換える。
    '*   呼       出 : strFName,OldStr,NewStr
    '*   機能説明 :
    '*            :
    '*   返       値 :
    '*   備       考 :
    '******************************************************************************************
    Private Sub Change_Text(ByVal strFName As String, ByVal OldStr As String, ByVal NewStr As String)
        '*** これでは、オプションの置換えにはならない...
        '***** 既存の"定義を書き換え、テキストファイルを作成する。
        Dim buf As String
        Dim rr As StreamReader, ww As StreamWriter
        ' Nothing is done when either string is empty.
        If OldStr = "" Or NewStr = "" Then Exit Sub


        rr = File.OpenText(strFName)
        buf = rr.ReadToEnd()
        rr.Close()

        ' Start 1 and count -1 replace every occurrence, and vbTextCompare matches without regard
        ' to letter case.
        buf = Replace(buf, OldStr, NewStr, 1, -1, vbTextCompare)

        ' AppendText writes buf after whatever the file already holds.
        ww = File.AppendText(strFName)
        ww.Write(buf)
        ww.Close()

    End Sub

    ''' <summary>
    ''' データの保存
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Save_Data()
        ' Writes the checked layers to AddLayers.xml as a filter entry. The root's first child
        ' holds the last name saved, and its second child holds the entries, each an element whose
        ' NAME child comes before its LAYER children.
        Dim i As Integer
        Dim LayerNames As ArrayList = New ArrayList

        Dim FnameChk As Boolean
        Dim ReplaceItem As Integer
        Dim sReplcaeNum As Integer

        Dim strFName As String
        Dim strBuf As String
        Dim ChildC As Integer
        Dim flyNodes As XmlNodeList
        Dim newElem As XmlElement = Nothing
        Dim childElem As XmlElement
        Dim KeepElem As XmlElement = Nothing
        Dim fnElem As XmlNode
        Dim nelm As XmlElement

        '*******************************************************************
        '***** 保存する定義名を取得。
        If CheckBoxSave.Checked = True Then
            ' When saving is requested with an empty name, the method returns and nothing is
            ' written.
            If TextBoxFName.Text = "" Then
                MsgBox("定義名を入力してください。", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, My.Settings.AppName)
                Exit Sub
            Else
                '***** フィルタ定義名称。
                strBuf = TextBoxFName.Text() : FnameChk = True
            End If
        Else
            ' Without a name, the selection is saved under this fixed name, and that entry is
            ' replaced without asking each time.
            strBuf = "名前のない設定" : FnameChk = False
        End If

        ' This hides the form for the save, though the OK handler has already hidden it and closes
        ' it after Save_Data returns.
        Me.Hide()

        '*******************************************************************
        '***** ユーザー定義を書き換え、ファイルを作成する。

        '*** チェックボックスがチェックされている場合（ユーザー定義）
        '***** ユーザー定義リストに同じ物があったらどうするか？
        '*** ベージがユーザー定義側だったら、削除で良い...。番号とれば良いから。
        '*** ....ボタン無しがユーザー定義を書き換えるとき原定義を削除する。
        Dim sAppData As String = AcadReg.AddsAppData
        Dim fileNm As String = System.IO.Path.Combine(sAppData, StrUFname)
        ' The XML file is never created here. When it is missing, the selection is not saved.
        If File.Exists(fileNm) = False Then
            MsgBox("ユーザ定義ファイルがありません。。", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, My.Settings.AppName)
            Exit Sub
        End If
        ChildC = 0
        For i = 0 To ListView1.Items.Count - 1
            If ListView1.Items(i).Checked = True Then
                strFName = Me.ListView1.Items(i).SubItems(1).Text
                LayerNames.Add(strFName)
            End If
        Next

        Try
            Dim xmld As XmlDocument = New XmlDocument()
            Dim xmlnode As XmlNode
            Dim chk_flg As Boolean

            xmld.Load(fileNm)
            xmlnode = xmld.DocumentElement
            chk_flg = True
            ' 7 and 6 are the MsgBoxResult values for No and Yes. ReplaceItem starts at No, so an
            ' existing entry is removed only after an explicit Yes or when the unnamed entry is
            ' being overwritten.
            ReplaceItem = 7

            ' Item(1), the second child of the root, is taken as the list of saved entries.
            ' Item(0) of each entry is its NAME element.
            flyNodes = xmlnode.ChildNodes.Item(1).ChildNodes
            ChildC = flyNodes.Count
            '***** 定義リストから同定義名を検索。
            For i = 0 To ChildC - 1
                KeepElem = CType(flyNodes.Item(i), XmlElement)
                '***** 存在するか？
                If UCase(strBuf) = UCase(KeepElem.ChildNodes.Item(0).InnerText) Then
                    '*** 存在する場合（上書き保存）
                    If FnameChk = True Then
                        ' Asked only for a named save. Answering No stops the append, but the
                        ' root's first child is still set to the name.
                        ReplaceItem = MsgBox("ユーザ定義 " & strBuf & " はすでに定義されています。" & vbCrLf & _
                          "書き換えますか？", MsgBoxStyle.Information Or MsgBoxStyle.YesNo, My.Settings.AppName)
                        If ReplaceItem = MsgBoxResult.No Then
                            chk_flg = False
                            Exit For
                        Else
                            sReplcaeNum = i
                        End If
                        Exit For

                    Else
                        ' Unnamed saves overwrite without asking.
                        ReplaceItem = 6
                        sReplcaeNum = i
                    End If
                    Exit For
                End If
            Next

            ' KeepElem is still the matching entry, because every branch leaves the loop as soon
            ' as a name matches.
            If ReplaceItem = 6 Then
                nelm = KeepElem
                xmlnode.ChildNodes.Item(1).RemoveChild(nelm)
            End If

            ' The new entry goes at the end of the list. For name A with layers X and Y it writes
            ' <FNAME><NAME>A</NAME><LAYER>X</LAYER><LAYER>Y</LAYER></FNAME>.
            If chk_flg = True Then
                fnElem = xmld.CreateElement("FNAME")
                xmlnode.ChildNodes.Item(1).AppendChild(fnElem)

                childElem = xmld.CreateElement("NAME")
                fnElem.AppendChild(childElem)
                childElem.InnerText = strBuf

                For i = 0 To LayerNames.Count - 1
                    newElem = xmld.CreateElement("LAYER")
                    fnElem.AppendChild(newElem)
                    newElem.InnerText = CType(LayerNames.Item(i), String)
                Next
            End If
            ' GetUserFSet reads this first child as NowF and preselects the matching filter next
            ' time.
            KeepElem = CType(xmlnode.FirstChild, XmlElement)
            KeepElem.InnerText = strBuf
            xmld.Save(fileNm)
        Catch ex As Exception
            ErrMessage(ex, "ユーザ定義保存 でエラー")
        End Try
        '*******************************************************************

    End Sub
    '******************************************************************************************
    '*   ユーザー定義リストGET。  GetUserFSet
    '*   呼       出 : 
    '*   機能説明 :  count=3   定義ファイル無し
    '*            :  0  定義取得OK。
    '*            :  1  定義ファイルは有るが全て空。
    '*            :  2  定義ファイルがあり、内容もあるが読込み失敗...XMLファイルの書式を確認！
    '*   返       値 :
    '*   備       考 :
    '******************************************************************************************
    Private Function GetUserFSet() As Integer
        ' The return code moves forward as each step succeeds. It is 3 until the file exists, 2
        ' until it parses, 1 once parsed, and 0 as soon as any entry supplies at least one layer
        ' row. An exception after parsing leaves 1.
        GetUserFSet = 3

        ' Both the combo and ListView2 are cleared, so the user rows are rebuilt and any group
        ' rows must be added afterwards.
        Me.ComboBoxUser.Items.Clear()
        Me.ListView2.Items.Clear()

        Dim strAppData As String = AcadReg.AddsAppData
        Dim fileNm As String = System.IO.Path.Combine(strAppData, StrUFname)
        If File.Exists(fileNm) = False Then
            Exit Function
        End If


        Dim newElem As XmlElement
        Dim flyNode As XmlNode
        Dim flyNodes As XmlNodeList
        Dim LnmCs As Integer
        Dim i As Integer
        Dim J As Integer
        Dim LV As ListViewItem
        Dim StrLName As String
        Dim NowF As String
        Dim NowI As Integer


        GetUserFSet = 2
        Try
            '*** ユーザー定義をLIST BOXへセット。
            Dim xmld As XmlDocument = New XmlDocument()
            xmld.Load(fileNm)
            flyNode = xmld.DocumentElement
            GetUserFSet = 1
            ' The first child holds the name last saved by Save_Data.
            NowF = flyNode.FirstChild.InnerText
            flyNodes = flyNode.ChildNodes.Item(1).ChildNodes
            LnmCs = flyNodes.Count
            For i = 0 To LnmCs - 1
                newElem = CType(flyNodes.Item(i), XmlElement)
                StrLName = newElem.ChildNodes.Item(0).InnerText

                '*** LIST BOXに登録。
                If StrLName <> "" Then
                    ' NowI records the position of the last-saved entry so it can be selected at
                    ' the end.
                    If StrLName = NowF Then
                        NowI = i
                    End If
                    Me.ComboBoxUser.Items.Add(StrLName)

                    '***** LIST VIEW の内容セット。
                    '**** LIST VIEW へ登録。
                    For J = 1 To newElem.ChildNodes.Count - 1
                        LV = Me.ListView2.Items.Add("UserF")
                        LV.SubItems.Add(StrLName)
                        LV.SubItems.Add(newElem.ChildNodes.Item(J).InnerText)
                        ' Any single layer row is enough to report success.
                        GetUserFSet = 0
                    Next J

                End If
            Next

            ' Setting SelectedIndex raises ComboBoxUser_SelectedIndexChanged, which runs
            ' FilterName_Change for the selected name.
            If GetUserFSet = 0 Then Me.ComboBoxUser.SelectedIndex = NowI
        Catch ex As Exception
            ErrMessage(ex, "ユーザ定義読み込み でエラー")
        End Try

    End Function

    ''' <summary>
    ''' Lists the drawing's layer groups in ComboBoxGF and adds a "GroupF" row (group, layer) to ListView2 for each
    ''' layer of each group, as GetUserFSet does for the user filters. True when a group exists.
    ''' </summary>
    Private Function GetGroupFSet() As Boolean
        GetGroupFSet = False
        Me.ComboBoxGF.Items.Clear()

        Dim GroupNames As List(Of String) = Nothing
        Dim GroupLayers As List(Of Autodesk.AutoCAD.LayerManager.LayerCollection) = Nothing
        ' When getLayerGroups returns False, the group option is disabled by Check_FilterSet.
        If adds.Tools.getLayerGroups(GroupNames, GroupLayers) = False Then Exit Function

        ' A transaction on the working database opens each layer record read-only, only to read
        ' its name. GroupLayers(i) supplies the layer IDs of GroupNames(i).
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            For i As Integer = 0 To GroupNames.Count - 1
                Me.ComboBoxGF.Items.Add(GroupNames(i))
                For Each LayerId As ObjectId In GroupLayers(i)
                    Dim Ltr As LayerTableRecord = CType(tr.GetObject(LayerId, OpenMode.ForRead), LayerTableRecord)
                    Dim LV As ListViewItem = Me.ListView2.Items.Add("GroupF")
                    LV.SubItems.Add(GroupNames(i))
                    LV.SubItems.Add(Ltr.Name)
                Next
            Next
            tr.Commit()
        End Using

        ' Selecting the first group raises ComboBoxGF_SelectedIndexChanged, which applies that
        ' group through FilterName_Change.
        Me.ComboBoxGF.SelectedIndex = 0
        GetGroupFSet = True
    End Function

    ''' <summary>
    ''' Returns an image name of the form "Add_&lt;linetype code&gt;_&lt;color&gt;" from the layer's
    ''' color index and linetype, for example color 3 with CENTER giving "Add_C_Green". It returns
    ''' an empty string when CheckLayerProp returns False.
    ''' </summary>
    Private Function GetLayerBMP(ByVal strLayerName As String) As String
        Dim lineColor As Short
        Dim pId As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim wkStr As String
        Dim wkColor As String
        Dim wkSenId As String
        Dim strLtype As String = String.Empty
        GetLayerBMP = ""
        wkStr = ""

        If adds.Tools.CheckLayerProp(strLayerName, lineColor, strLtype, pId) = True Then
            ' Color indexes are grouped into seven named colors by list. Any index not listed,
            ' such as 7 or 15, gives "White".
            Select Case lineColor
                Case 1, 10, 11, 12, 13, 14, 20, 21, 22, 23, 24, 30, 31, 32, 33, 34, _
                     230, 231, 232, 233, 234, 240, 241, 242, 243, 244
                    wkColor = "Red"
                Case 2, 40, 41, 42, 43, 44, 50, 51, 52, 53, 54, 55, _
                     60, 61, 62, 63, 64
                    wkColor = "Yellow"
                Case 3, 70, 71, 72, 73, 74, 80, 81, 82, 83, 84, _
                     90, 91, 92, 93, 94, 100, 101, 102, 103, 104
                    wkColor = "Green"
                Case 4, 110, 111, 112, 113, 114, 120, 121, 122, 123, 124, _
                     130, 131, 132, 133, 134, 140, 141, 142, 143, 144
                    wkColor = "Cyan"
                Case 5, 150, 151, 152, 153, 154, 160, 161, 162, 163, 164, _
               170, 171, 172, 173, 174, 180, 181, 182, 183, 184
                    wkColor = "Blue"
                Case 6, 190, 191, 192, 193, 194, 200, 201, 202, 203, 204, _
                210, 211, 212, 213, 214, 220, 221, 222, 223, 224
                    wkColor = "Magenta"
                Case 8, 9, 251, 252, 253, 254
                    wkColor = "Gray"
                Case Else
                    wkColor = "White"
            End Select

            ' Linetype names are matched without regard to letter case, so "hidden" matches
            ' HIDDEN. A name in none of the lists gives "N".
            Select Case strLtype
                Case "HIDDEN", "HIDDEN2", "HIDDENX2", _
                     "DASHED", "DASHED2", "DASHEDX2", _
                     "DOT", "DOT2", "DOTX2", _
                    "ACAD_ISO02W100", "ACAD_ISO03W100", "ACAD_ISO07W100", _
                    "JIS_02_0.7", "JIS_02_1.0", "JIS_02_1.2", "JIS_02_2.0", "JIS_02_4.0", _
                    "SXF_点線", "SXF_一点短鎖線", "SXF_破線", "SXF_跳び破線"

                    wkSenId = "H"
                Case "CENTER", "CENTER2", "CENTERX2", _
                     "BORDER", "BORDER2", "BORDERX2", _
                     "DASHDOT", "DASHDOT2", "DASHDOTX2", _
                     "ACAD_ISO04W100", "ACAD_ISO08W100", "ACAD_ISO10W100", "ACAD_ISO11W100", _
                    "JIS_08_11", "JIS_08_15", "JIS_08_25", "JIS_08_37", "JIS_08_50", _
                    "SXF_一点鎖線", "SXF_一点長鎖線"
                    wkSenId = "C"
                Case "PHANTOM", "PHANTOM2", "PHANTOMX2", _
                     "DIVIDE", "DIVIDE2", "DIVIDEX2", _
                     "ACAD_ISO05W100", "ACAD_ISO06W100", "ACAD_ISO09W100", _
                     "ACAD_ISO12W100", "ACAD_ISO13W100", "ACAD_ISO14W100", "ACAD_ISO15W100", _
                       "JIS_09_08", "JIS_09_15", "JIS_09_29", "JIS_09_50", _
                       "SXF_二点鎖線", "SXF_二点長鎖線", "SXF_三点長鎖線", _
                       "SXF_一点二短鎖線", "SXF_二点短鎖線", "SXF_二点二短鎖線", "SXF_三点短鎖線", "SXF_三点二短鎖線"
                    wkSenId = "P"

                Case Else
                    wkSenId = "N"
            End Select
            ' For a red layer with a DASHED linetype this gives "Add_H_Red".
            wkStr = "Add_" & wkSenId & "_" & wkColor
        End If
        GetLayerBMP = wkStr
    End Function

End Class
