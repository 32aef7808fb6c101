' Helpers on the shared Tools class that work on the active AutoCAD drawing. They map
' justification codes to text alignment modes and read or set the annotative flag on text styles,
' dimension styles and existing TEXT/MTEXT entities. They also list and switch table styles, and
' hide or show entities to isolate a selection. Each database method opens its own transaction on
' the active document's database, commits on success, and aborts and returns False when an AutoCAD
' runtime exception is caught. Isolation rests only on Entity.Visible: IsolateObjects hides the
' whole drawing and then reveals the given ids, UnIsolateObjects makes every entity visible, and
' IsNotIsolated reports whether any entity is hidden.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Partial Public Class Tools


#Region "テキスト記入"


    ''' <summary>
    ''' テキストジャスト設定
    ''' </summary>
    ''' <param name="TextJustify">テキストジャスト</param>
    ''' <param name="VerticalMode">(o)垂直</param>
    ''' <param name="HorizontalMode">(o)水平</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetTextJustify(ByVal TextJustify As String, ByRef VerticalMode As TextVerticalMode, ByRef HorizontalMode As TextHorizontalMode) As Boolean
        ' The result starts as False and becomes True once the Select Case has finished. A code
        ' that matches no case still returns True, and because both modes are ByRef they keep
        ' whatever the caller passed in. For example, "XY" returns True with the modes unchanged,
        ' so the caller should set defaults first.
        GetTextJustify = False
        Try
            ' Option Compare Text makes these matches case-insensitive, so "tl" selects the same
            ' row as "TL". Select Case runs only the first Case that matches, so a code listed in
            ' several rows takes the modes of the earliest row.
            Select Case TextJustify
                Case "TL", "左上" : VerticalMode = TextVerticalMode.TextTop : HorizontalMode = TextHorizontalMode.TextLeft
                Case "TC", "上中心" : VerticalMode = TextVerticalMode.TextTop : HorizontalMode = TextHorizontalMode.TextCenter
                Case "TR", "右上" : VerticalMode = TextVerticalMode.TextTop : HorizontalMode = TextHorizontalMode.TextRight
                Case "ML", "左中央" : VerticalMode = TextVerticalMode.TextVerticalMid : HorizontalMode = TextHorizontalMode.TextLeft
                Case "MC", "中央" : VerticalMode = TextVerticalMode.TextVerticalMid : HorizontalMode = TextHorizontalMode.TextCenter
                Case "MR", "右中央" : VerticalMode = TextVerticalMode.TextVerticalMid : HorizontalMode = TextHorizontalMode.TextRight
                Case "BL", "左下" : VerticalMode = TextVerticalMode.TextBottom : HorizontalMode = TextHorizontalMode.TextLeft
                Case "BC", "下中心" : VerticalMode = TextVerticalMode.TextBottom : HorizontalMode = TextHorizontalMode.TextCenter
                Case "BR", "右下" : VerticalMode = TextVerticalMode.TextBottom : HorizontalMode = TextHorizontalMode.TextRight
                ' The single-letter codes use TextBase, the baseline, as the vertical mode. The
                ' two-letter codes use Top, Mid or Bottom, so "L" and "BL" both left-align but sit
                ' on different vertical references.
                Case "L", "左寄せ" : VerticalMode = TextVerticalMode.TextBase : HorizontalMode = TextHorizontalMode.TextLeft
                Case "C", "中心" : VerticalMode = TextVerticalMode.TextBase : HorizontalMode = TextHorizontalMode.TextCenter
                Case "R", "右寄せ" : VerticalMode = TextVerticalMode.TextBase : HorizontalMode = TextHorizontalMode.TextRight
                Case "A", "両端揃え" : VerticalMode = TextVerticalMode.TextBase : HorizontalMode = TextHorizontalMode.TextAlign
                Case "F", "フィット" : VerticalMode = TextVerticalMode.TextBase : HorizontalMode = TextHorizontalMode.TextFit
            End Select
            GetTextJustify = True
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
        End Try
    End Function

    ''' <summary>
    ''' 文字スタイルの注釈設定取得
    ''' </summary>
    ''' <param name="TextStyleName">文字スタイル</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getTextStyleAnno(ByVal TextStyleName As String) As Boolean
        ' Returns True only when the style exists and its Annotative state is exactly
        ' AnnotativeStates.True. A missing style and a non-annotative style both give False, so
        ' the result cannot tell them apart.
        Dim adb As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As TransactionManager = adb.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        getTextStyleAnno = False
        Using tr
            Try
                Dim acTexStyTbl As TextStyleTable = tr.GetObject(adb.TextStyleTableId, OpenMode.ForRead)
                If acTexStyTbl.Has(TextStyleName) = True Then
                    Dim acTextStyTblRec As TextStyleTableRecord = tr.GetObject(acTexStyTbl(TextStyleName), OpenMode.ForRead)
                    If acTextStyTblRec.Annotative = AnnotativeStates.True Then
                        getTextStyleAnno = True
                    End If
                End If
                ' The transaction is only read from here, so committing just closes it normally.
                tr.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                tr.Abort()
                getTextStyleAnno = False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' 文字スタイルの注釈設定
    ''' </summary>
    ''' <param name="TextStyleName">文字スタイル</param>
    ''' <param name="Annotation">注釈設定</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SetTextStyleAnno(ByVal TextStyleName As String, ByVal Annotation As Boolean) As Boolean
        ' Returns True only when the named style was found and its flag written. If the name is
        ' not in the table, the commit changes nothing and False is returned.
        Dim adb As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As TransactionManager = adb.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        SetTextStyleAnno = False
        Using tr
            Try
                Dim acTexStyTbl As TextStyleTable = tr.GetObject(adb.TextStyleTableId, OpenMode.ForWrite)
                If acTexStyTbl.Has(TextStyleName) = True Then
                    Dim acTextStyTblRec As TextStyleTableRecord = tr.GetObject(acTexStyTbl(TextStyleName), OpenMode.ForWrite)
                    ' The Boolean maps directly to AnnotativeStates.True or
                    ' AnnotativeStates.False, so this method never sets NotApplicable.
                    If Annotation = True Then
                        acTextStyTblRec.Annotative = AnnotativeStates.True
                    Else
                        acTextStyTblRec.Annotative = AnnotativeStates.False
                    End If
                    SetTextStyleAnno = True
                End If
                tr.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                tr.Abort()
                SetTextStyleAnno = False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' 寸法スタイルの注釈設定取得
    ''' </summary>
    ''' <param name="DimStyleName">寸法スタイル</param>
    Public Shared Function getDimStyleAnno(ByVal DimStyleName As String) As Boolean
        ' Works the same way as getTextStyleAnno but on the dimension style table. The comparison
        ' result is assigned directly, so any state other than AnnotativeStates.True gives False.
        Dim adb As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        getDimStyleAnno = False
        Using tr As Transaction = adb.TransactionManager.StartTransaction()
            Try
                Dim acDimStyTbl As DimStyleTable = tr.GetObject(adb.DimStyleTableId, OpenMode.ForRead)
                If acDimStyTbl.Has(DimStyleName) = True Then
                    Dim acDimStyTblRec As DimStyleTableRecord = tr.GetObject(acDimStyTbl(DimStyleName), OpenMode.ForRead)
                    getDimStyleAnno = (acDimStyTblRec.Annotative = AnnotativeStates.True)
                End If
                tr.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                tr.Abort()
                getDimStyleAnno = False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' 寸法スタイルの注釈設定
    ''' </summary>
    ''' <param name="DimStyleName">寸法スタイル</param>
    ''' <param name="Annotation">注釈設定</param>
    Public Shared Function SetDimStyleAnno(ByVal DimStyleName As String, ByVal Annotation As Boolean) As Boolean
        Dim adb As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        SetDimStyleAnno = False
        Using tr As Transaction = adb.TransactionManager.StartTransaction()
            Try
                ' The table is opened only for reading because only the record is changed. The
                ' record alone is opened for write.
                Dim acDimStyTbl As DimStyleTable = tr.GetObject(adb.DimStyleTableId, OpenMode.ForRead)
                If acDimStyTbl.Has(DimStyleName) = True Then
                    Dim acDimStyTblRec As DimStyleTableRecord = tr.GetObject(acDimStyTbl(DimStyleName), OpenMode.ForWrite)
                    acDimStyTblRec.Annotative = If(Annotation, AnnotativeStates.True, AnnotativeStates.False)
                    SetDimStyleAnno = True
                End If
                tr.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                tr.Abort()
                SetDimStyleAnno = False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' 現在の文字オプションの設定に従って既存テキスト設定
    ''' </summary>
    ''' <param name="TextStyleName">文字スタイル</param>
    ''' <param name="Annotation">注釈設定</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function setTextAnno(ByVal TextStyleName As String, ByVal Annotation As Boolean) As Boolean
        ' Sets the annotative flag on each TEXT and MTEXT entity whose style name matches, one
        ' entity at a time. The style record itself is left untouched, so it is normally paired
        ' with SetTextStyleAnno to keep styles and existing text consistent.
        Dim adb As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As TransactionManager = adb.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        setTextAnno = False
        Using tr
            Try
                Dim arrObjId As ObjectId()
                ' The four-element filter brackets two entity-type (DXF group 0) tests between
                ' "<or" and "or>", so the selection returns entities that are either TEXT or
                ' MTEXT.
                Dim types As TypedValue() = New TypedValue(3) {New TypedValue(CInt(DxfCode.Operator), "<or"), _
                                                                New TypedValue(CInt(DxfCode.Start), "TEXT"), _
                                                                New TypedValue(CInt(DxfCode.Start), "MTEXT"), _
                                                                New TypedValue(CInt(DxfCode.Operator), "or>")}
                arrObjId = SelectAll(types)   ' 全てのテキストを検索
                ' When the selection yields Nothing, for example in a drawing with no text, the
                ' method returns False even though no error occurred.
                If arrObjId Is Nothing = False Then
                    For Each objId As ObjectId In arrObjId
                        ' The third argument asks GetObject to open erased objects as well.
                        Dim acDBObj As DBObject = tr.GetObject(objId, OpenMode.ForWrite, True)
                        If TypeOf acDBObj Is DBText = True Then      ' テキスト
                            Dim acDBText As DBText = DirectCast(acDBObj, DBText)
                            ' Under Option Compare Text this name comparison ignores case, so
                            ' "standard" matches a style named "Standard".
                            If acDBText.TextStyleName = TextStyleName Then
                                If Annotation = True Then
                                    acDBText.Annotative = AnnotativeStates.True
                                Else
                                    acDBText.Annotative = AnnotativeStates.False
                                End If
                            End If
                        ElseIf TypeOf acDBObj Is MText = True Then  ' マルチテキスト
                            Dim acMText As MText = DirectCast(acDBObj, MText)
                            If acMText.TextStyleName = TextStyleName Then
                                If Annotation = True Then
                                    acMText.Annotative = AnnotativeStates.True
                                Else
                                    acMText.Annotative = AnnotativeStates.False
                                End If
                            End If
                        End If
                    Next
                    ' True is set once the loop ends, even if no entity used the requested style.
                    setTextAnno = True
                End If
                tr.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                tr.Abort()
                setTextAnno = False
            End Try
        End Using
    End Function
#End Region

#Region "表作成"
    ''' <summary>
    ''' 全ての表スタイル取得
    ''' </summary>
    ''' <param name="TableStyleNames">(o)表スタイルリスト</param>
    ''' <returns>True:成功 False:失敗</returns>
    ''' <remarks></remarks>
    Public Shared Function getTableStyleNames(ByRef TableStyleNames As ArrayList) As Boolean
        ' Collects the Name of every TableStyle in the table style dictionary. The output list is
        ' replaced only when at least one name was found; otherwise the caller's list is left as
        ' it was and False is returned.
        Dim adb As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As TransactionManager = adb.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        getTableStyleNames = False
        Using tr
            Try
                Dim arr As New ArrayList

                Dim tsd As DBDictionary = tr.GetObject(adb.TableStyleDictionaryId, OpenMode.ForRead, True)
                '表スタイル辞書の全てのエントリを検索する 
                For Each de As System.Collections.DictionaryEntry In tsd
                    ' Each dictionary entry's Value holds the ObjectId of a TableStyle. It is
                    ' converted implicitly here.
                    Dim tsid As ObjectId = de.Value
                    Dim ts As TableStyle = tr.GetObject(tsid, OpenMode.ForRead)
                    arr.Add(ts.Name)
                Next
                If arr.Count > 0 Then
                    TableStyleNames = arr
                    getTableStyleNames = True
                End If
                tr.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                tr.Abort()
                getTableStyleNames = False
            End Try
        End Using
    End Function
    ''' <summary>
    ''' 現在の表スタイルのobjectIdとスタイル名取得
    ''' </summary>
    ''' <param name="TableStyleOid">(o)表スタイルobjectId</param>
    ''' <param name="TableStyle">(o)表スタイル名</param>
    ''' <returns>True:成功 False:失敗</returns>
    ''' <remarks></remarks>
    Public Shared Function getTableStyle(ByRef TableStyleOid As ObjectId, ByRef TableStyle As String) As Boolean
        Dim adb As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As TransactionManager = adb.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        getTableStyle = False
        Using tr
            Try
                ' 現在の表スタイル
                TableStyleOid = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database.Tablestyle
                Dim ts As TableStyle = tr.GetObject(TableStyleOid, OpenMode.ForRead)
                TableStyle = ts.Name
                getTableStyle = True
                tr.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                tr.Abort()
                ' Unlike the style-annotation helpers, failures here are also reported through
                ' ErrMessage before False is returned.
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
                getTableStyle = False
            End Try
        End Using
    End Function
    ''' <summary>
    ''' 現在の表スタイル設定
    ''' </summary>
    ''' <param name="TableStyle">表スタイル名</param>
    ''' <returns>True:成功 False:失敗</returns>
    ''' <remarks></remarks>
    Public Shared Function setTableStyle(ByVal TableStyle As String) As Boolean
        ' Scans the dictionary and makes the style whose name matches the current table style. The
        ' comparison ignores case under Option Compare Text. An unknown name leaves the current
        ' style unchanged and returns False.
        Dim adb As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As TransactionManager = adb.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        setTableStyle = False
        Using tr
            Try
                Dim tsd As DBDictionary = tr.GetObject(adb.TableStyleDictionaryId, OpenMode.ForRead, True)
                '表スタイル辞書の全てのエントリを検索する 
                For Each de As System.Collections.DictionaryEntry In tsd
                    Dim tsid As ObjectId = de.Value
                    Dim ts As TableStyle = tr.GetObject(tsid, OpenMode.ForRead)
                    ' The loop does not stop at the first match, so it walks every entry. If
                    ' several names compare equal, the last one wins.
                    If TableStyle = ts.Name Then
                        ' 現在の表スタイルを設定
                        Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database.Tablestyle = tsid
                        setTableStyle = True
                    End If
                Next
                tr.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                tr.Abort()
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
                setTableStyle = False
            End Try
        End Using
    End Function

#End Region

#Region "オブジェクト隔離"

    ''' <summary>
    ''' 図面オブジェクトの隔離/解除
    ''' </summary>
    ''' <param name="isIso">True:隔離する</param>
    ''' <param name="oIds">隔離するオブジェクト 
    ''' </param>
    ''' <returns>True 成功 False 失敗</returns>
    ''' <remarks>
    ''' UnIsolateObjectsとセットにして使ってください。UnIsolateObjects関数は隔離を解除します。
    ''' </remarks>
    Public Shared Function IsolateObjects(ByVal isIso As Boolean, ByVal oIds() As ObjectId) As Boolean
        ' The document is locked so the entities can be opened for write even when the call comes
        ' from outside a command context. The inner Using disposes the transaction before the lock
        ' is released.
        Dim dlock As DocumentLock = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.LockDocument()
        Dim adb As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As TransactionManager = adb.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        IsolateObjects = False
        Using dlock
        Using tr
            Try
                Dim objId As ObjectId
                If isIso = True Then     ' 隔離
                    ' Passing Nothing as the filter selects every entity in the drawing.
                    Dim arrOids() As ObjectId = SelectAll(Nothing)  ' 全てのオブジェクトを検索
                    For Each objId In arrOids
                        Try
                            ' The fourth argument, False, refuses to open objects on locked
                            ' layers. The empty Catch skips any entity that cannot be opened, so
                            ' those entities keep their current visibility.
                            Dim acEnt As Entity = tm.GetObject(objId, OpenMode.ForWrite, False, False)
                            acEnt.Visible = False
                        Catch
                        End Try
                    Next
                    ' The requested ids are opened without an inner Try. If one cannot be opened,
                    ' the outer Catch aborts the whole transaction, every visibility change made
                    ' so far is rolled back, and False is returned.
                    For Each objId In oIds
                        Dim acEnt As Entity = tm.GetObject(objId, OpenMode.ForWrite, False, False)
                        acEnt.Visible = True
                    Next
                Else
                    ' With isIso False, only the given ids are hidden and no other entity is
                    ' touched. Making everything visible again is left to UnIsolateObjects.
                    For Each objId In oIds
                        Dim acEnt As Entity = tm.GetObject(objId, OpenMode.ForWrite, False, False)
                        acEnt.Visible = False
                    Next
                End If
                tr.Commit()
                ' The screen is redrawn after the commit so the new visibility shows at once.
                Autodesk.AutoCAD.ApplicationServices.Application.UpdateScreen()
                IsolateObjects = True
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' Aborting rolls back every Visible change made in this transaction.
                tr.Abort()
            End Try
        End Using
        End Using
    End Function
    ''' <summary>
    ''' 図面オブジェクトの隔離解除
    ''' </summary>
    ''' <returns>True 成功 False 失敗</returns>
    ''' <remarks>
    ''' IsolateObjects関数と組みで使ってください
    ''' </remarks>
    Public Shared Function UnIsolateObjects() As Boolean
        ' Sets Visible to True on every entity the selection returns. Entities hidden by any means
        ' are therefore shown again, not only those hidden by IsolateObjects.
        Dim dlock As DocumentLock = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.LockDocument()
        Dim adb As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As TransactionManager = adb.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        UnIsolateObjects = False
        Using dlock
        Using tr
            Try
                Dim objId As ObjectId
                Dim arrOids() As ObjectId = SelectAll(Nothing)  ' 全てのオブジェクトを検索
                For Each objId In arrOids
                    Try
                        ' The per-entity Try skips objects that cannot be opened for write, such
                        ' as entities on locked layers, so one failure does not stop the rest from
                        ' being shown.
                        Dim acEnt As Entity = tm.GetObject(objId, OpenMode.ForWrite, False, False)
                        acEnt.Visible = True
                    Catch
                    End Try
                Next
                tr.Commit()
                Autodesk.AutoCAD.ApplicationServices.Application.UpdateScreen()
                UnIsolateObjects = True
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                tr.Abort()
            End Try
        End Using
        End Using
    End Function

    ''' <summary>
    ''' オブジェクトが隔離されていない
    ''' </summary>
    ''' <returns>True：隔離されていない False:隔離されている</returns>
    ''' <remarks></remarks>
    Public Shared Function IsNotIsolated() As Boolean
        ' Starts from True and becomes False at the first entity found with Visible set to False.
        ' The drawing counts as isolated as soon as any single entity is hidden, whatever the
        ' reason it was hidden.
        Dim adb As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As TransactionManager = adb.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        IsNotIsolated = True
        Using tr
            Try
                Dim objId As ObjectId
                Dim arrOids() As ObjectId = SelectAll(Nothing)  ' 全てのオブジェクトを検索
                ' An empty selection leaves the result True. Entities that fail to open are
                ' skipped by the inner Catch.
                If Not IsNothing(arrOids) Then
                    For Each objId In arrOids
                        Try
                            Dim acEnt As Entity = tm.GetObject(objId, OpenMode.ForRead, False, False)
                            If acEnt.Visible = False Then
                                IsNotIsolated = False
                                ' Exit For stops the scan at the first hidden entity because one
                                ' is enough to decide the result.
                                Exit For
                            End If
                        Catch
                        End Try
                    Next
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' The transaction is never committed here. Leaving the Using block disposes it,
                ' which also ends it without changes.
                tr.Abort()
            End Try
        End Using
    End Function

#End Region

End Class
