' Wraps AutoCAD editor selection for the active document: it reads the implied (pre-picked)
' selection, clears it, or prompts the user to pick objects with an optional filter. In the
' dynamic block modes, SelectObjects offers every block reference and then keeps only those
' dynamic block references whose name equals a name taken from the filter's type code 2 entries.
' Results come back through a ByRef ObjectId array, a returned count and a ByRef Err code from
' Errcode. Failures are reported through SolneviaMessage, tagged with the class name, the method
' name and an error number.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports IxveNia.SolneviaDatabasServicesGraphical

Namespace SolneviaEditorInput

#Region "SolneviaSelectionSet"

    ''' -----------------------------------------------------------------------------
    ''' Project	 : SolneviaEditorInput
    ''' Class	 : SolneviaSelectionSet
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 機能	: オブジェクトの選択を行う
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Class SolneviaSelectionSet

#Region "メンバ定数"
        Private Const _CLASS_NAME As String = "SolneviaSelectionSet"

        ''' <summary>
        ''' The Type of SelectObjects, as SolneviaDefine.SelectionType.
        ''' </summary>
        Public Enum SelectionMode
            ''' <summary>
            ''' Each member takes its value from SelectionType, so casting it to Integer gives a
            ''' valid Type argument for SelectObjects.
            ''' </summary>
            SelectOneObject = SolneviaRuntime.SolneviaDefine.SelectionType.SingleSelection
            SelectMultipleObject = SolneviaRuntime.SolneviaDefine.SelectionType.MultiSelection
            SelectOneDynamicBlockReference = SolneviaRuntime.SolneviaDefine.SelectionType.DynamicBlockRefSingleSelection
            SelectMultipleDynamicBlockReference = SolneviaRuntime.SolneviaDefine.SelectionType.DynamicBlockRefMultiSelection
        End Enum
#End Region

#Region "Select"
        ''' <summary>
        ''' 機能：	既に選択されているオブジェクトを取得する
        ''' </summary>
        ''' <param name="SelectObjectIDs"></param>
        ''' <param name="Err"></param>
        ''' <returns>既に選択されている場合、選択数を返す</returns>
        ''' <remarks>
        ''' </remarks>
        Public Shared Function GetSelectedObjects(ByRef SelectObjectIDs() As ObjectId,
                                                  Optional ByRef Err As Integer = SolneviaRuntime.SolneviaDefine.Errcode.Failure) As Integer

            ' The method name is joined to the class name without a separator, for example
            ' "SolneviaSelectionSetGetSelectedObjects.err001".
            Const METHOD_NAME As String = "GetSelectedObjects"     'メソッド名

            ' Initialization
            GetSelectedObjects = 0
            ' Stays Nothing unless ids are read. The Finally block hands it to SelectObjectIDs on
            ' every path, so callers get Nothing after a failure or when nothing is pre-selected.
            Dim Ids() As ObjectId = Nothing

            Try

                ' The implied selection is the set the user picked before the command started,
                ' read from the active document's editor.
                Dim editor As Editor = Application.DocumentManager.MdiActiveDocument.Editor
                '既に選択されているオブジェクトを取得
                Dim promptRes As PromptSelectionResult = editor.SelectImplied()

                ' Any status other than OK is reported as TransactionError with tag err003, and
                ' the result stays 0.
                If promptRes.Status = PromptStatus.OK Then

                    Try

                        Dim selSet As SelectionSet = promptRes.Value

                        GetSelectedObjects = selSet.Count

                        ' With a zero count, Err is left as the caller passed it (Failure when
                        ' omitted) and the ids stay Nothing. Only a non-empty set yields Success.
                        If GetSelectedObjects > 0 Then
                            Ids = selSet.GetObjectIds
                            Err = SolneviaRuntime.SolneviaDefine.Errcode.Success
                        End If

                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        ' エラーの捕捉
                        Err = SolneviaRuntime.SolneviaDefine.Errcode.ErrorWithException
                        ' The inner handlers cover reading the set, with err001 for AutoCAD
                        ' runtime exceptions and err002 for any other exception. The outer
                        ' handlers use err004 and err005 for the editor call itself.
                        IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, _CLASS_NAME & METHOD_NAME & ".err001")

                    Catch
                        ' エラーの捕捉
                        Err = SolneviaRuntime.SolneviaDefine.Errcode.ErrorWithoutException
                        IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(_CLASS_NAME & METHOD_NAME & ".err002")

                    End Try

                Else

                    Err = SolneviaRuntime.SolneviaDefine.Errcode.TransactionError
                    IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(_CLASS_NAME & METHOD_NAME & ".err003")

                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' エラーの捕捉
                Err = SolneviaRuntime.SolneviaDefine.Errcode.ErrorWithException
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, _CLASS_NAME & METHOD_NAME & ".err004")

            Catch
                ' エラーの捕捉
                Err = SolneviaRuntime.SolneviaDefine.Errcode.ErrorWithoutException
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(_CLASS_NAME & METHOD_NAME & ".err005")

            Finally
                SelectObjectIDs = Ids

            End Try

        End Function

#End Region

#Region "clear"
        Public Shared Sub ClearSelectionSet(Optional ByRef Err As Integer = SolneviaRuntime.SolneviaDefine.Errcode.Failure)

            Const METHOD_NAME As String = "ClearSelectionSet"     'メソッド名

            Try
                Dim acDocEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor
                ' Passing an empty id array replaces the implied selection with nothing, which
                ' clears it. Err becomes Success only when this call returns.
                acDocEd.SetImpliedSelection(New ObjectId() {})

                Err = SolneviaRuntime.SolneviaDefine.Errcode.Success

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' エラーの捕捉
                Err = SolneviaRuntime.SolneviaDefine.Errcode.ErrorWithException
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, _CLASS_NAME & METHOD_NAME & ".err001")

            Catch
                ' エラーの捕捉
                Err = SolneviaRuntime.SolneviaDefine.Errcode.ErrorWithoutException
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(_CLASS_NAME & METHOD_NAME & ".err002")

            Finally

            End Try
        End Sub
#End Region

#Region "SelectObjects"
        ''' <summary>
        ''' Prompts with Message and returns the number of ids stored in SelectObjectIDs. Type takes
        ''' SelectionType values. In the plain modes Filter is applied as an AutoCAD selection
        ''' filter, but in the dynamic block modes only its type code 2 entries are read, as block
        ''' names to match.
        ''' </summary>
        Public Shared Function SelectObjects(ByVal Type As Integer,
                                             ByVal Message As String,
                                             ByRef SelectObjectIDs() As ObjectId,
                                             Optional ByVal Filter() As TypedValue = Nothing,
                                             Optional ByRef Err As Integer = SolneviaRuntime.SolneviaDefine.Errcode.Failure) As Integer

            Const METHOD_NAME As String = "SelectObjects"     'メソッド名

            ' Initialization
            SelectObjects = 0
            Dim Ids() As ObjectId = Nothing

            Try
                Dim editor As Editor = Application.DocumentManager.MdiActiveDocument.Editor
                Dim selRes As PromptSelectionResult = Nothing

                Dim selOpts As New PromptSelectionOptions()
                selOpts.MessageForAdding = Message
                'オブジェクトタイプが単一ならば単一選択モード(ポリライン対策)
                If Type = SolneviaRuntime.SolneviaDefine.SelectionType.SingleSelection _
                    Or Type = SolneviaRuntime.SolneviaDefine.SelectionType.DynamicBlockRefSingleSelection Then
                    ' SingleOnly ends the prompt after one selection operation. NoSelection or any
                    ' unlisted Type keeps the default options, and the prompt still runs.
                    selOpts.SingleOnly = True
                ElseIf Type = SolneviaRuntime.SolneviaDefine.SelectionType.MultiSelection _
                    Or Type = SolneviaRuntime.SolneviaDefine.SelectionType.DynamicBlockRefMultiSelection Then
                    ' Multi modes keep prompting until the user finishes, and repeated picks of
                    ' the same object are dropped.
                    selOpts.AllowDuplicates = False
                End If

                ' Starts the prompt on a fresh command-line line.
                editor.WriteMessage(vbCrLf)

                Dim FilterList As New ArrayList

                If Type = SolneviaRuntime.SolneviaDefine.SelectionType.DynamicBlockRefSingleSelection _
                Or Type = SolneviaRuntime.SolneviaDefine.SelectionType.DynamicBlockRefMultiSelection Then

                    '################################################################################
                    ' もし、ダイナミックブロックリファレンスの場合、
                    ' フィルターを利用すると、ダイナミックブロックリファレンスは非表示ブロックと共に、選択対象外になる為
                    ' フィルターをかけずに、選択、取得したBlockReferenceをユーティリティでチェックし、
                    ' フィルターと一致するものだけ選択し直す
                    '################################################################################

                    ' 遊星するフィルター名称をセット
                    For Each t As TypedValue In Filter
                        ' Group code 2 holds a block name in AutoCAD filter lists; entries with
                        ' other codes or an empty value are ignored. Filter must not be Nothing
                        ' here, because For Each over Nothing throws and the outer generic handler
                        ' then sets ErrorWithoutException and reports err012.
                        If t.TypeCode = 2 And t.Value.ToString.Length > 0 Then
                            FilterList.Add(t.Value.ToString)
                        End If
                    Next

                    ' すべてのオブジェクトと、ダイナミックブロック参照を選択するフィルター
                    Dim newFilter(2) As TypedValue
                    ' Group code -4 with "<or" and "or>" brackets an OR group. Its single
                    ' condition, group code 0 equal to INSERT, admits every block reference
                    ' whatever its name; the name check happens later against FilterList.
                    newFilter(0) = New TypedValue(-4, "<or")
                    newFilter(1) = New TypedValue(0, "INSERT")
                    newFilter(2) = New TypedValue(-4, "or>")

                    selRes = editor.GetSelection(selOpts, New SelectionFilter(newFilter))
                ElseIf Not IsNothing(Filter) Then
                    ' Plain modes pass Filter to AutoCAD unchanged, so its codes and values follow
                    ' the standard selection-filter rules.
                    selRes = editor.GetSelection(selOpts, New SelectionFilter(Filter))
                Else
                    selRes = editor.GetSelection(selOpts)
                End If

                Try

                    ' Value is read whatever the prompt status. A Nothing set leads to
                    ' UnExistError with tag err002.
                    Dim selSet As SelectionSet = selRes.Value

                    If Not IsNothing(selSet) Then

                        If selSet.Count > 0 Then
                            ' CASE REF Dynamic Block(:Others)
                            If (Type = SolneviaRuntime.SolneviaDefine.SelectionType.DynamicBlockRefSingleSelection _
                            Or Type = SolneviaRuntime.SolneviaDefine.SelectionType.DynamicBlockRefMultiSelection) Then

                                ' 選択されたオブジェクトが、DBR且つ、選別しているフィルター名称が一致した場合、記録

                                Dim n As Integer = 0 ' RefidNumber
                                For Each Id As ObjectId In selSet.GetObjectIds

                                    Dim IsFilterMatched As Boolean = False

                                    ' Block references that are not dynamic never match, even when
                                    ' their name is in FilterList.
                                    If SolneviaBlockReference.IsDynamicBlockReference(Id) Then
                                        Dim Str As String = SolneviaBlockReference.GetBlockReferenceName(Id)
                                        For Each TargetBlockName As String In FilterList
                                            ' Option Compare Text makes this comparison
                                            ' case-insensitive, so "Door" in the filter matches a
                                            ' block named "DOOR".
                                            If TargetBlockName = Str Then
                                                IsFilterMatched = True
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        ' 非動的ブロックの場合は、何もしない
                                    End If

                                    If IsFilterMatched = True Then
                                        ' Grows the array by one per match and keeps the earlier
                                        ' ids. For example, if five INSERTs are picked and two are
                                        ' matching dynamic blocks, Ids ends with length 2 and the
                                        ' result is 2.
                                        ReDim Preserve Ids(n)
                                        Ids(n) = Id
                                        n = n + 1
                                    End If

                                Next

                                ' If nothing matches, n is 0 and Ids stays Nothing, yet Err is
                                ' still set to Success below.
                                SelectObjects = n

                            Else
                                ' CASE other nor dynamic blockref
                                SelectObjects = selSet.Count
                                Ids = selSet.GetObjectIds

                            End If

                            Err = SolneviaRuntime.SolneviaDefine.Errcode.Success

                        Else

                            ' An empty set gives UnExistError. The tagged notice goes through
                            ' AcadDebugMessage, so only builds with the Debug symbol show it.
                            Err = SolneviaRuntime.SolneviaDefine.Errcode.UnExistError

                            ' 選択されているオブジェクトが存在しない旨の警告
                            IxveNia.SolneviaEditorInput.SolneviaMessage.AcadDebugMessage(_CLASS_NAME & METHOD_NAME & ".err001")
                        End If

                    Else
                        Err = SolneviaRuntime.SolneviaDefine.Errcode.UnExistError
                        IxveNia.SolneviaEditorInput.SolneviaMessage.AcadDebugMessage(_CLASS_NAME & METHOD_NAME & ".err002")
                    End If

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' エラーの捕捉
                    Err = SolneviaRuntime.SolneviaDefine.Errcode.ErrorWithException
                    IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, _CLASS_NAME & METHOD_NAME & ".err003")

                Catch
                    ' エラーの捕捉
                    Err = SolneviaRuntime.SolneviaDefine.Errcode.ErrorWithoutException
                    IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(_CLASS_NAME & METHOD_NAME & ".err004")

                End Try

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' エラーの捕捉
                Err = SolneviaRuntime.SolneviaDefine.Errcode.ErrorWithException
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, _CLASS_NAME & METHOD_NAME & ".err011")

            Catch
                ' エラーの捕捉
                Err = SolneviaRuntime.SolneviaDefine.Errcode.ErrorWithoutException
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(_CLASS_NAME & METHOD_NAME & ".err012")

            End Try

            ' Assigned after both Try blocks; every exception is caught, so this line runs on
            ' every path and returns Nothing when no id was stored.
            SelectObjectIDs = Ids

        End Function
#End Region

    End Class
#End Region

End Namespace
