' Wraps the AutoCAD editor's keyword prompt and its selection calls (interactive pick, select-all,
' last, window or crossing, fence) so callers get plain values instead of prompt results. Each
' selection method makes one Editor call on the active document, filtered by a SelectionFilter
' when one applies, reads the resulting selection set and returns ObjectIds. An empty or absent
' selection yields the null ObjectId or Nothing, never an empty array, and Autodesk runtime errors
' are reported through ErrMessage. The DB variants filter to INSERT entities and then check block
' names, via IsBlockref and GetBlockName from elsewhere in the class, against name entries taken
' from Values. Option Compare Text makes those name comparisons case-insensitive.
Option Compare Text
Option Explicit On

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class Tools

    '---------------------------------------------------------------------------------------
    ' ﾒｿｯﾄﾞ ｺｰﾄﾞ
    '---------------------------------------------------------------------------------------

#Region " GetKeywords "

    ''' <summary>
    ''' Prompts for a keyword and writes it into Ret. Returns True only for an entered keyword or,
    ''' when a default exists, a bare Enter. On False, Ret is left as the caller passed it. Autodesk
    ''' runtime errors are reported and give False.
    ''' </summary>
    Public Shared Function GetKeywords(ByVal kwOpt As PromptKeywordOptions, ByRef Ret As String, Optional ByVal DefaultKW As String = "") As Boolean
        GetKeywords = False

        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        Try

            'ﾃﾞﾌｫﾙﾄｷｰﾜｰﾄﾞがある場合
            If Len(DefaultKW) > 0 Then
                ' With a default, AllowNone turns a bare Enter into PromptStatus.None, which is
                ' mapped to DefaultKW below. The suffix is appended to the caller's own options
                ' object, so "Mode?" with default "Yes" becomes "Mode? <Yes>", and passing the
                ' same object again appends a second suffix.
                kwOpt.AllowNone = True
                kwOpt.Message += " <" & DefaultKW & ">"
            End If

            Dim kwRes As PromptResult = ed.GetKeywords(kwOpt)
            'kwRes.ValueをNothingでチェックしてはいけない注意!!

            'ｷｰﾜｰﾄﾞ入力ステータス判定
            Select Case kwRes.Status
                Case PromptStatus.Cancel    'ｷｬﾝｾﾙ
                    IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("*キャンセル*")
                    Return False

                Case PromptStatus.Error     'ｸﾞﾘｯﾌﾟ以外での未定義値入力 or なにも入力しないでENTER
                    ' No retry happens here; the hint is printed and the caller gets False.
                    ed.WriteMessage(vbLf & "キーワードを入力してください。")
                    Return False

                Case PromptStatus.OK        'ｷｰﾜｰﾄﾞが入力された
                    Ret = kwRes.StringResult
                    Return True

                Case PromptStatus.None  'キーワードの入力がない場合
                    ' With a default set, this is how a bare Enter ends up in Ret.
                    Ret = DefaultKW
                    Return True

                Case Else
                    Return False

            End Select

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
            Return False

        End Try

    End Function

#End Region

#Region " 単一選択 "

    ''' <summary>
    ''' Asks the user to pick one object, filtered by Values when given, and returns its id. The
    ''' null ObjectId comes back when the selection set is empty or absent, for example after Esc.
    ''' </summary>
    Public Shared Function SelectOnScreenSingle(ByVal Values() As TypedValue, ByVal Prompt As String) As ObjectId
        Dim ObjID As New ObjectId

        Try
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim psr As PromptSelectionResult
            Dim pselopt As New PromptSelectionOptions

            pselopt.MessageForAdding = Prompt '選択プロンプト
            ' SingleOnly ends the prompt after one pick instead of looping until Enter.
            pselopt.SingleOnly = True

            ed.WriteMessage(vbCrLf)
            ' Passing Nothing for Values selects without any filter.
            If Not IsNothing(Values) Then
                Dim SelectionFilter As New SelectionFilter(Values) '選択ﾌｨﾙﾀ
                psr = ed.GetSelection(pselopt, SelectionFilter) '選択オブジェクト情報
            Else
                psr = ed.GetSelection(pselopt) '選択オブジェクト情報
            End If

            Try
                Dim ss As SelectionSet = psr.Value '選択セットを取得
                If Not IsNothing(ss) Then
                    If ss.Count > 0 Then
                        ' Only the first id of the set is kept.
                        ObjID = ss.GetObjectIds()(0)
                    End If
                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' OK ボタンは押されたがオブジェクトが選択されていない

            End Try

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
            Return Nothing

        Finally
            SelectOnScreenSingle = ObjID

        End Try

    End Function

    ''' <summary>
    ''' Single pick limited to INSERT entities, after which the pick is kept only if IsBlockref
    ''' accepts it and its block name matches a name entry in Values. Any other pick yields the null
    ''' ObjectId. Values serves here as a list of accepted names, not as the selection filter.
    ''' </summary>
    Public Shared Function SelectOnScreenSingleDB(ByVal Values() As TypedValue, ByVal Prompt As String) As ObjectId
        Dim ObjID As New ObjectId

        Try
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim pselopt As New PromptSelectionOptions

            pselopt.MessageForAdding = Prompt '選択プロンプト
            pselopt.SingleOnly = True

            ' The <or … or> pair wraps a single INSERT test, so only block insertions can be
            ' picked; the name check happens after selection.
            Dim Arg() As TypedValue = New TypedValue() _
            {
                    New TypedValue(DxfCode.Operator, "<or"),
                    New TypedValue(DxfCode.Start, "INSERT"),
                    New TypedValue(DxfCode.Operator, "or>")
             }
            Dim SelectionFilter As New SelectionFilter(Arg) '選択ﾌｨﾙﾀ

            ed.WriteMessage(vbCrLf)
            Dim psr As PromptSelectionResult
            psr = ed.GetSelection(pselopt, SelectionFilter) '選択オブジェクト情報

            Try
                Dim ss As SelectionSet = psr.Value '選択セットを取得
                If Not IsNothing(ss) Then
                    Dim ObjNames As New ArrayList
                    ' Values is enumerated with no Nothing check, so callers must pass an array.
                    ' Entries with TypeCode 2 (DxfCode.BlockName) and non-empty text become
                    ' accepted names, and other codes are skipped:
                    ' {(0,"INSERT"),(2,"DOOR"),(2,"WIN")} gives DOOR and WIN.
                    For Each Item As Autodesk.AutoCAD.DatabaseServices.TypedValue In Values
                        If Item.TypeCode = 2 And Not Item.Value.ToString = String.Empty Then
                            ObjNames.Add(Item.Value.ToString)
                        End If
                    Next

                    If ss.Count > 0 Then
                        Dim ObjId_Sel As ObjectId = ss.GetObjectIds()(0)
                        If IsBlockref(ObjId_Sel) Then
                            Dim BlockName As String = GetBlockName(ObjId_Sel)
                            For Each Item As String In ObjNames
                                ' Under Option Compare Text a block named "door" matches "DOOR".
                                ' The loop continues after a match, but ObjID only ever receives
                                ' the same id.
                                If Item = BlockName Then
                                    ObjID = ObjId_Sel
                                End If
                            Next
                        End If
                    End If
                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' OK ボタンは押されたがオブジェクトが選択されていない

            End Try

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
            Return Nothing

        Finally
            SelectOnScreenSingleDB = ObjID

        End Try

    End Function

#End Region

#Region " 選択 "

    ''' <summary>
    ''' Multi-object pick filtered by Values when given. Returns every selected id, or Nothing when
    ''' none were selected.
    ''' </summary>
    Public Shared Function SelectOnScreen(ByVal Values() As TypedValue, ByVal Prompt As String) As ObjectId()
        Dim ObjIDArray As ObjectId() = Nothing

        Try
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

            Dim psr As PromptSelectionResult
            Dim pselopt As New PromptSelectionOptions
            pselopt.MessageForAdding = Prompt '選択プロンプト
            ' AllowDuplicates is not set, so an object picked more than once is returned once.
            pselopt.AllowDuplicates = False

            ed.WriteMessage(vbCrLf)
            If Not IsNothing(Values) Then
                Dim SelectionFilter As New SelectionFilter(Values) '選択ﾌｨﾙﾀ
                psr = ed.GetSelection(pselopt, SelectionFilter)
            Else
                psr = ed.GetSelection(pselopt)
            End If

            Try
                Dim ss As SelectionSet = psr.Value '選択セットを取得
                If Not IsNothing(ss) Then
                    If ss.Count > 0 Then
                        ' The whole id array from the set is returned as is.
                        ObjIDArray = ss.GetObjectIds()
                    End If
                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' OK ボタンは押されたがオブジェクトが選択されていない

            End Try

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
            Return Nothing

        Finally
            SelectOnScreen = ObjIDArray

        End Try

    End Function

    ''' <summary>
    ''' Multi-object pick limited to INSERT entities. A picked id is kept if IsBlockref rejects it,
    ''' or if its block name matches a name entry in Values. Returns Nothing when no id is kept.
    ''' </summary>
    Public Shared Function SelectOnScreenDB(ByVal Values() As TypedValue, ByVal Prompt As String) As ObjectId()
        Dim ObjIDArray As ObjectId() = Nothing

        Try
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim pselopt As New PromptSelectionOptions

            pselopt.MessageForAdding = Prompt '選択プロンプト
            pselopt.AllowDuplicates = False

            Dim Arg() As TypedValue = New TypedValue() _
            {
                    New TypedValue(DxfCode.Operator, "<or"),
                    New TypedValue(DxfCode.Start, "INSERT"),
                    New TypedValue(DxfCode.Operator, "or>")
             }
            Dim SelectionFilter As New SelectionFilter(Arg) '選択ﾌｨﾙﾀ

            ed.WriteMessage(vbCrLf)
            Dim psr As PromptSelectionResult
            psr = ed.GetSelection(pselopt, SelectionFilter) '選択オブジェクト情報

            Try
                Dim ss As SelectionSet = psr.Value '選択セットを取得
                If Not IsNothing(ss) Then
                    If ss.Count > 0 Then
                        Dim ObjNames As New ArrayList
                        For Each Item As Autodesk.AutoCAD.DatabaseServices.TypedValue In Values
                            If Item.TypeCode = 2 And Not Item.Value.ToString = String.Empty Then
                                ObjNames.Add(Item.Value.ToString)
                            End If
                        Next

                        ' i counts kept ids and sizes the result array.
                        Dim i As Integer = 0
                        ' Example: names {DOOR}, picks a DOOR insert and a WIN insert; only the
                        ' DOOR id is kept.
                        For Each Item As ObjectId In ss.GetObjectIds
                            Dim IsOK As Boolean = False
                            If IsBlockref(Item) Then
                                Dim BlockName As String = GetBlockName(Item)
                                For Each Itm As String In ObjNames
                                    If Itm = BlockName Then
                                        IsOK = True
                                        ' Stopping at the first match adds an id once even when
                                        ' its name appears twice in Values.
                                        Exit For
                                    End If
                                Next
                            Else
                                ' Ids that IsBlockref does not accept skip the name check and are
                                ' kept.
                                IsOK = True
                            End If

                            If IsOK Then
                                ' The array grows by one for each kept id, so its length equals
                                ' the kept count: three kept ids end with i = 3 and indices 0 to
                                ' 2. If nothing passes, ObjIDArray stays Nothing.
                                ReDim Preserve ObjIDArray(i)
                                ObjIDArray(i) = Item
                                i += 1
                            End If
                        Next
                    End If
                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' OK ボタンは押されたがオブジェクトが選択されていない

            End Try

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
            Return Nothing

        Finally
            SelectOnScreenDB = ObjIDArray

        End Try

    End Function

#End Region

#Region " 全て選択 "

    ''' <summary>
    ''' Selects across the whole drawing without prompting the user, filtered by Values when given.
    ''' Returns Nothing when the drawing has no matching objects.
    ''' </summary>
    Public Shared Function SelectAll(ByVal Values() As TypedValue) As ObjectId()
        Dim ObjIDArray As ObjectId() = Nothing

        Try
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

            Dim psr As PromptSelectionResult
            If Not IsNothing(Values) Then
                Dim SelectionFilter As New SelectionFilter(Values) '選択ﾌｨﾙﾀ
                psr = ed.SelectAll(SelectionFilter)
            Else
                psr = ed.SelectAll()
            End If

            Try
                Dim ss As SelectionSet = psr.Value '選択セットを取得
                If Not IsNothing(ss) Then
                    If ss.Count > 0 Then
                        ObjIDArray = ss.GetObjectIds()
                    End If
                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' OK ボタンは押されたがオブジェクトが選択されていない

            End Try

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
            ObjIDArray = Nothing

        Finally
            SelectAll = ObjIDArray

        End Try

    End Function

    ''' <summary>
    ''' Selects every INSERT in the drawing without prompting and keeps those whose GetBlockName
    ''' result matches a name entry in Values. Unlike SelectOnScreenDB there is no IsBlockref test,
    ''' so every id goes straight to GetBlockName.
    ''' </summary>
    Public Shared Function SelectAllDB(ByVal Values() As TypedValue) As ObjectId()
        Dim ObjIDArray As ObjectId() = Nothing

        Try
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

            Dim Arg() As TypedValue = New TypedValue() _
            {
                    New TypedValue(DxfCode.Operator, "<or"),
                    New TypedValue(DxfCode.Start, "INSERT"),
                    New TypedValue(DxfCode.Operator, "or>")
             }
            Dim SelectionFilter As New SelectionFilter(Arg) '選択ﾌｨﾙﾀ

            Dim psr As PromptSelectionResult = ed.SelectAll(SelectionFilter)
            Try
                Dim ss As SelectionSet = psr.Value '選択セットを取得
                If Not IsNothing(ss) Then
                    If ss.Count > 0 Then
                        Dim ObjNames As New ArrayList
                        ' Values is enumerated without a Nothing check, so a Nothing argument
                        ' fails with an exception that neither Catch handles.
                        For Each Item As Autodesk.AutoCAD.DatabaseServices.TypedValue In Values
                            If Item.TypeCode = 2 And Not Item.Value.ToString = String.Empty Then
                                ObjNames.Add(Item.Value.ToString)
                            End If
                        Next

                        Dim i As Integer = 0
                        For Each Item As ObjectId In ss.GetObjectIds
                            Dim BlockName As String = GetBlockName(Item)
                            For Each Itm As String In ObjNames
                                If Itm = BlockName Then
                                    ' The array is extended only on a match, so ids with no
                                    ' matching name leave no gap and the result stays Nothing if
                                    ' none match.
                                    ReDim Preserve ObjIDArray(i)
                                    ObjIDArray(i) = Item
                                    i += 1
                                    ' Leaving the inner loop on the first match keeps each id from
                                    ' being added more than once.
                                    Exit For
                                End If
                            Next
                        Next
                    End If
                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' OK ボタンは押されたがオブジェクトが選択されていない

            End Try

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
            ObjIDArray = Nothing

        Finally
            SelectAllDB = ObjIDArray

        End Try

    End Function

#End Region

#Region " 前画面選択 "

    ''' <summary>
    ''' Uses the editor's Last selection without prompting and returns the first id in it, or the
    ''' null ObjectId when it is empty.
    ''' </summary>
    Public Shared Function SelectLast() As ObjectId
        Dim ObjID As New ObjectId

        Try
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

            ' No filter is applied, so the returned id can be of any entity type.
            Dim psr As PromptSelectionResult = ed.SelectLast()
            Try
                Dim ss As SelectionSet = psr.Value '選択セットを取得
                If Not IsNothing(ss) Then
                    If ss.Count > 0 Then
                        ObjID = ss.GetObjectIds()(0)
                    End If
                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' OK ボタンは押されたがオブジェクトが選択されていない

            End Try

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
            ObjID = Nothing

        Finally
            SelectLast = ObjID

        End Try

    End Function

#End Region

#Region " 矩形選択 "

    ''' <summary>
    ''' Selects by the rectangle spanned by the two corner points, filtered by Values when given. A
    ''' window selection takes objects fully inside the rectangle, and a crossing selection also
    ''' takes objects it touches. Returns Nothing when nothing is inside.
    ''' </summary>
    Public Shared Function SelectWindowOrCrossing(ByVal Values() As TypedValue, _
                                                  ByVal Point3DMin As Point3d, ByVal Point3DMax As Point3d, _
                                                  Optional ByVal IsCrossing As Boolean = False, _
                                                  Optional ByVal IsOnUCS As Boolean = False) As ObjectId()
        Dim ObjIDArray As ObjectId() = Nothing

        Try
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

            Dim psr As PromptSelectionResult = Nothing
            ' With IsOnUCS, both corners pass through WcsToUcs before the editor call; otherwise
            ' they are used exactly as given.
            If IsOnUCS Then
                Point3DMin = WcsToUcs(Point3DMin)
                Point3DMax = WcsToUcs(Point3DMax)
            End If

            If Not IsNothing(Values) Then
                Dim SelectionFilter As New SelectionFilter(Values) '選択ﾌｨﾙﾀ
                ' IsCrossing picks the editor call; the filter choice and the window kind combine
                ' into four branches.
                If IsCrossing Then
                    psr = ed.SelectCrossingWindow(Point3DMin, Point3DMax, SelectionFilter)
                Else
                    psr = ed.SelectWindow(Point3DMin, Point3DMax, SelectionFilter)
                End If
            Else
                If IsCrossing Then
                    psr = ed.SelectCrossingWindow(Point3DMin, Point3DMax)
                Else
                    psr = ed.SelectWindow(Point3DMin, Point3DMax)
                End If
            End If

            Try
                Dim ss As SelectionSet = psr.Value '選択セットを取得
                If Not IsNothing(ss) Then
                    If ss.Count > 0 Then
                        ObjIDArray = ss.GetObjectIds()
                    End If
                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' OK ボタンは押されたがオブジェクトが選択されていない

            End Try

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
            ObjIDArray = Nothing

        Finally
            SelectWindowOrCrossing = ObjIDArray

        End Try

    End Function

#End Region

#Region " フェンス選択 "

    ''' <summary>
    ''' Selects objects crossed by the fence line through the given points in order, filtered by
    ''' Values when given. Returns Nothing when no object is crossed.
    ''' </summary>
    Public Shared Function SelectFence(ByVal Values() As TypedValue, ByVal Point3dCol As Point3dCollection, _
                                       Optional ByVal IsOnUCS As Boolean = False) As ObjectId()
        Dim ObjIDArray As ObjectId() = Nothing

        Try
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

            Dim psr As PromptSelectionResult = Nothing
            If IsOnUCS Then
                ' A new collection receives the converted points, so the caller's Point3dCol is
                ' never modified; only the local parameter is rebound to the new collection.
                Dim ColNew As New Point3dCollection
                For Each Item As Point3d In Point3dCol
                    ColNew.Add(WcsToUcs(Item))
                Next
                Point3dCol = ColNew
            End If

            ' Passing Nothing for Values runs the fence without a filter.
            If Not IsNothing(Values) Then
                Dim SelectionFilter As New SelectionFilter(Values) '選択ﾌｨﾙﾀ
                psr = ed.SelectFence(Point3dCol, SelectionFilter)
            Else
                psr = ed.SelectFence(Point3dCol)
            End If

            Try
                Dim ss As SelectionSet = psr.Value '選択セットを取得
                If Not IsNothing(ss) Then
                    If ss.Count > 0 Then
                        ObjIDArray = ss.GetObjectIds()
                    End If
                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' OK ボタンは押されたがオブジェクトが選択されていない

            End Try

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
            ObjIDArray = Nothing

        Finally
            SelectFence = ObjIDArray

        End Try

    End Function


#End Region


End Class
