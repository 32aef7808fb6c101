' Finds and replaces text inside entities of the active drawing: single-line text, multiline text,
' dimension text overrides, block attribute values and table cells. The four ReplaceText overloads
' form a chain. The parameterless one asks for an entity kind by keyword, the EType one prompts
' for the search and replacement strings, and the three-argument one selects every candidate
' entity in the drawing. The array overload does all the edits. EntityTypes is a bit mask that
' only the array overload applies; selection itself is never narrowed by it. Results are the
' number of changed items, 0 when nothing was done, or -1 on cancellation or an AutoCAD error;
' Option Compare Text makes the file's string comparisons case-insensitive.
Option Compare Text

Imports System.Runtime.InteropServices
Imports acAppApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports aesl = Autodesk.AutoCAD.EditorInput
Imports Ae = IxveNia.SolneviaEditorInput.SolneviaMessage
Imports adsx = Autodesk.AutoCAD.DatabaseServices

Public Class FandR

    ''' <summary>
    ''' Bit flags for the entity kinds to edit; each value is a distinct power of two so kinds
    ''' combine with Or. AllEntities = 31 is 1+2+4+8+16, every kind at once, and a mask of 3 selects
    ''' TEXT and MTEXT only.
    ''' </summary>
    Enum EntityTypes As Byte
        [TEXT] = 1
        [MTEXT] = 2
        [DIMENSION] = 4
        [INSERT] = 8
        [ACAD_TABLE] = 16
        AllEntities = 31
    End Enum


    ''' <summary>
    ''' 指定の図形ID 配列に含まれている文字列エンティティーを置換する
    ''' </summary>
    ''' <param name="Find">検索する文字列</param>
    ''' <param name="Replacement">置換する文字列</param>
    ''' <param name="EType">エンティティーの種類</param>
    ''' <param name="objIds">図形ID 配列</param>
    ''' <returns>置換数</returns>
    ' ********************************************************************************
    Public Overloads Shared Function [ReplaceText]( _
                    ByVal [Find] As String _
                  , ByVal [Replacement] As String _
                  , ByVal [EType] As EntityTypes _
                  , ByVal [objIds]() As adsx.ObjectId _
                  ) As Long
        ' ********************************************************************************

        Dim database As adsx.Database = acAppApp.DocumentManager.MdiActiveDocument.Database
        Dim transactionManager As adsx.TransactionManager = database.TransactionManager
        ' Set once any object's transaction fails; the loop still goes on to later objects, and
        ' this flag forces the final result back to -1.
        Dim blnFailed As Boolean = False
        Dim ed As aesl.Editor = acAppApp.DocumentManager.MdiActiveDocument.Editor
        ' Counts changed entities, attributes or cells, not occurrences: text "ABxAB" with Find
        ' "AB" and an empty Replacement becomes "x" and adds 1.
        Dim lngReplaceCount As Long = 0

        Try
            ' A Nothing array skips all work and the method returns 0.
            If Not (IsNothing(objIds)) Then
                For Each objID As adsx.ObjectId In objIds
                    ' Each object gets its own transaction, so a failure rolls back only that
                    ' object's edits while objects committed earlier stay changed.
                    ' StartTransaction sits outside the inner Try, so an error here reaches the
                    ' outer handler.
                    Dim ta As adsx.Transaction = transactionManager.StartTransaction
                    Try
                        ' Opened for write up front because any branch below may modify it; an
                        ' object that matches no selected kind is still opened and committed
                        ' without edits.
                        Dim obj As Object = ta.GetObject(objID, adsx.OpenMode.ForWrite)
                        '
                        '   TEXT 文字列
                        '
                        If (([EType] And EntityTypes.TEXT) <> 0) And TypeOf obj Is adsx.DBText Then
                            ' Only this TEXT branch triples each percent sign in the search string
                            ' before matching; the other branches search with Find as given, and
                            ' the replacement string is never altered.
                            Dim FindWork As String = Replace([Find], "%", "%%%")
                            Dim DBTextItem As adsx.DBText = DirectCast(obj, adsx.DBText)
                            Dim DBTextString As String = DBTextItem.TextString
                            ' Replace with CompareMethod.Text matches case-insensitively and
                            ' replaces every occurrence in the string.
                            Dim DBTextNewString As String = Replace(DBTextString, FindWork, [Replacement], , , CompareMethod.Text)
                            ' Under Option Compare Text this comparison ignores case, so a
                            ' replacement that only changes letter case counts as no change:
                            ' nothing is written and nothing is counted.
                            If DBTextString <> DBTextNewString Then
                                ' A TEXT entity whose whole content was removed is erased instead
                                ' of being left empty, and the erase still adds one to the count.
                                If Len(DBTextNewString) = 0 Then
                                    DBTextItem.Erase()
                                Else
                                    DBTextItem.TextString = DBTextNewString
                                End If
                                lngReplaceCount += 1
                            End If
                        End If
                        '
                        '   MTEXT 文字列
                        '
                        If (([EType] And EntityTypes.MTEXT) <> 0) And TypeOf obj Is adsx.MText Then
                            Dim MTextItem As adsx.MText = DirectCast(obj, adsx.MText)
                            Dim MTextString As String = MTextItem.Contents
                            ' Matching runs on Contents, the raw MText string, with the original
                            ' Find rather than the percent-adjusted one.
                            Dim MTextNewString As String = Replace(MTextString, [Find], [Replacement], , , CompareMethod.Text)
                            If MTextString <> MTextNewString Then
                                ' As with TEXT, an MText emptied by the replacement is erased and
                                ' still counted.
                                If Len(MTextNewString) = 0 Then
                                    MTextItem.Erase()
                                Else
                                    MTextItem.Contents = MTextNewString
                                End If
                                lngReplaceCount += 1
                            End If
                        End If
                        '
                        '   DIMENSION 文字列
                        '
                        If (([EType] And EntityTypes.DIMENSION) <> 0) And TypeOf obj Is adsx.Dimension Then
                            Dim DimStyleItem As adsx.Dimension = DirectCast(obj, adsx.Dimension)
                            ' DimensionText holds the text override of the dimension; when it is
                            ' empty there is nothing to match, and the dimension is not counted.
                            Dim DimStyleString As String = DimStyleItem.DimensionText
                            Dim DimStyleNewString As String = Replace(DimStyleString, [Find], [Replacement], , , CompareMethod.Text)
                            If DimStyleString <> DimStyleNewString Then
                                ' Unlike TEXT and MTEXT, a dimension is never erased. An emptied
                                ' result only clears the override, and both arms store the new
                                ' value.
                                If Len(DimStyleNewString) > 0 Then
                                    DimStyleItem.DimensionText = DimStyleNewString
                                Else
                                    DimStyleItem.DimensionText = ""
                                End If
                                lngReplaceCount += 1
                            End If
                        End If
                        '
                        '   INSERT 属性文字列
                        '
                        If (([EType] And EntityTypes.INSERT) <> 0) And TypeOf obj Is adsx.BlockReference Then
                            Dim BlockReferenceItem As adsx.BlockReference = DirectCast(obj, adsx.BlockReference)
                            ' Only block references that carry attributes are visited. Each
                            ' attribute is checked and counted separately, so one insert can add
                            ' several to the count.
                            If (BlockReferenceItem.AttributeCollection.Count > 0) Then
                                For Each arId As adsx.ObjectId In BlockReferenceItem.AttributeCollection
                                    ' Opened through the transaction manager, which works in the
                                    ' top open transaction, here ta. The attribute edits therefore
                                    ' commit or roll back together with their block reference.
                                    Dim ar As adsx.AttributeReference = _
                                        DirectCast(transactionManager.GetObject(arId, adsx.OpenMode.ForWrite), adsx.AttributeReference)
                                    ' AttributeReference derives from DBText, so this cast only
                                    ' exposes TextString. An emptied attribute is kept with an
                                    ' empty value rather than erased.
                                    Dim DBTextItem As adsx.DBText = DirectCast(ar, adsx.DBText)
                                    Dim DBTextString As String = DBTextItem.TextString
                                    Dim DBTextNewString As String = Replace(DBTextString, [Find], [Replacement], , , CompareMethod.Text)
                                    If DBTextString <> DBTextNewString Then
                                        If Len(DBTextNewString) > 0 Then
                                            DBTextItem.TextString = DBTextNewString
                                        Else
                                            DBTextItem.TextString = ""
                                        End If
                                        lngReplaceCount += 1
                                    End If
                                Next arId                               ' 属性参照1件の読み
                            End If
                        End If
                        '
                        '   ACAD_TABLE 表
                        '
                        If (([EType] And EntityTypes.ACAD_TABLE) <> 0) And TypeOf obj Is adsx.Table Then
                            Dim TableItem As adsx.Table = DirectCast(obj, adsx.Table)
                            ' X walks row indexes and Y column indexes, zero-based. Every cell is
                            ' tested and each changed cell adds one, so a 3 by 4 table can add up
                            ' to 12.
                            For X As Integer = 0 To TableItem.Rows.Count - 1
                                For Y As Integer = 0 To TableItem.Columns.Count - 1
                                    Dim DBTextString As String = TableItem.Cells(X, Y).TextString
                                    Dim DBTextNewString As String = Replace(DBTextString, [Find], [Replacement], , , CompareMethod.Text)
                                    If DBTextString <> DBTextNewString Then
                                        If Len(DBTextNewString) > 0 Then
                                            TableItem.Cells(X, Y).TextString = DBTextNewString
                                        Else
                                            TableItem.Cells(X, Y).TextString = ""
                                        End If
                                        lngReplaceCount += 1
                                    End If
                                Next Y
                            Next X
                        End If
                        ' Commits this object's edits, including any erase, before the next
                        ' object's transaction starts.
                        ta.Commit()
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        ' The count becomes -1 here, but later objects can still increment it, so
                        ' the flag is checked again after the loop.
                        lngReplaceCount = -1
                        blnFailed = True
                        ta.Abort()
                        Ae.ErrMessage(ex, "")
                    Finally
                        ' Runs after either Commit or Abort, releasing the transaction before the
                        ' next object.
                        ta.Dispose()
                    End Try
                Next objID
                ' Example: a failure on the second of three objects sets -1, then the third object
                ' changes one entity and raises it to 0; this line restores -1.
                If blnFailed Then lngReplaceCount = -1
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Catches AutoCAD errors raised outside the per-object handler, such as from starting
            ' a transaction.
            lngReplaceCount = -1
        End Try
        Return lngReplaceCount
    End Function

    ''' <summary>
    ''' 全ての文字列エンティティーを置換する
    ''' </summary>
    ''' <param name="Find">検索する文字列</param>
    ''' <param name="Replacement">置換する文字列</param>
    ''' <param name="EType">エンティティーの種類</param>
    ''' <returns>置換数</returns>
    ' ********************************************************************************
    Public Overloads Shared Function [ReplaceText]( _
                    ByVal [Find] As String _
                  , ByVal [Replacement] As String _
                  , ByVal [EType] As EntityTypes _
                  ) As Long
        ' ********************************************************************************

        Dim ed As aesl.Editor = acAppApp.DocumentManager.MdiActiveDocument.Editor
        Dim lngReplaceCount As Long = 0

        Try
            Dim selres As aesl.PromptSelectionResult
            Dim sfilter As aesl.SelectionFilter
            ' DXF group 0 OR-ed over the five entity type names, so the selection holds every
            ' candidate kind no matter what EType says; the array overload then skips kinds that
            ' EType leaves out.
            Dim filterlist() As adsx.TypedValue = { _
            New adsx.TypedValue(CInt(adsx.DxfCode.Operator), "<or") _
            , New adsx.TypedValue(CInt(adsx.DxfCode.Start), "TEXT") _
            , New adsx.TypedValue(CInt(adsx.DxfCode.Start), "MTEXT") _
            , New adsx.TypedValue(CInt(adsx.DxfCode.Start), "DIMENSION") _
            , New adsx.TypedValue(CInt(adsx.DxfCode.Start), "INSERT") _
            , New adsx.TypedValue(CInt(adsx.DxfCode.Start), "ACAD_TABLE") _
            , New adsx.TypedValue(CInt(adsx.DxfCode.Operator), "or>") _
            }

            sfilter = New aesl.SelectionFilter(filterlist)
            ' SelectAll gathers matching entities without asking the user to pick.
            selres = ed.SelectAll(sfilter)

            ' When nothing matches the filter the status is not OK and the result stays 0.
            If selres.Status = aesl.PromptStatus.OK Then
                Dim objIds() As adsx.ObjectId = selres.Value.GetObjectIds()
                ' The array overload's count or -1 is returned unchanged.
                lngReplaceCount = [ReplaceText]([Find], [Replacement], [EType], objIds)
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            lngReplaceCount = -1
        End Try
        Return lngReplaceCount
    End Function

    ''' <summary>
    ''' タイプを指定して、その種類の文字列エンティティーを置換する
    ''' </summary>
    ''' <param name="EType">エンティティーの種類</param>
    ''' <returns>置換数</returns>
    ' ********************************************************************************
    Public Overloads Shared Function [ReplaceText]( _
                    ByVal [EType] As EntityTypes _
                  ) As Long
        ' ********************************************************************************

        Dim ed As aesl.Editor = acAppApp.DocumentManager.MdiActiveDocument.Editor
        Dim lngReplaceCount As Long = 0

        Dim Find As String
        Dim Replacement As String

        Try
            Dim pStr1 As New aesl.PromptStringOptions("検索する文字列")
            ' AllowSpaces lets the typed text contain spaces instead of a space ending the input.
            pStr1.AllowSpaces = True
            Dim pStrResult1 As aesl.PromptResult = ed.GetString(pStr1)
            ' Cancel or any other non-OK status returns -1 before anything is selected or changed.
            If pStrResult1.Status <> aesl.PromptStatus.OK Then
                lngReplaceCount = -1
                Return lngReplaceCount
            End If
            Find = pStrResult1.StringResult
            ' An empty search string returns 0 without asking for a replacement.
            If Len(Find) = 0 Then
                lngReplaceCount = 0
                Return lngReplaceCount
            End If

            Dim pStr2 As New aesl.PromptStringOptions("置換後の文字列")
            pStr2.AllowSpaces = True
            Dim pStrResult2 As aesl.PromptResult = ed.GetString(pStr2)
            If pStrResult2.Status <> aesl.PromptStatus.OK Then
                lngReplaceCount = -1
                Return lngReplaceCount
            End If
            ' An empty replacement is accepted and deletes the found text; TEXT and MTEXT entities
            ' emptied this way are then erased.
            Replacement = pStrResult2.StringResult

            Dim selres As aesl.PromptSelectionResult
            Dim sfilter As aesl.SelectionFilter
            ' Same filter as the three-argument overload, so both overloads select the same
            ' candidates.
            Dim filterlist() As adsx.TypedValue = { _
            New adsx.TypedValue(CInt(adsx.DxfCode.Operator), "<or") _
            , New adsx.TypedValue(CInt(adsx.DxfCode.Start), "TEXT") _
            , New adsx.TypedValue(CInt(adsx.DxfCode.Start), "MTEXT") _
            , New adsx.TypedValue(CInt(adsx.DxfCode.Start), "DIMENSION") _
            , New adsx.TypedValue(CInt(adsx.DxfCode.Start), "INSERT") _
            , New adsx.TypedValue(CInt(adsx.DxfCode.Start), "ACAD_TABLE") _
            , New adsx.TypedValue(CInt(adsx.DxfCode.Operator), "or>") _
            }

            sfilter = New aesl.SelectionFilter(filterlist)
            selres = ed.SelectAll(sfilter)

            If selres.Status = aesl.PromptStatus.OK Then
                Dim objIds() As adsx.ObjectId = selres.Value.GetObjectIds()
                lngReplaceCount = [ReplaceText]([Find], [Replacement], [EType], objIds)
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            lngReplaceCount = -1
        End Try
        Return lngReplaceCount
    End Function

    ''' <summary>
    ''' エンティティーの種類を指定しないで置換する
    ''' </summary>
    ''' <returns>置換数</returns>
    ' ********************************************************************************
    Public Overloads Shared Function [ReplaceText]() As Long
        ' ********************************************************************************

        Dim ed As aesl.Editor = acAppApp.DocumentManager.MdiActiveDocument.Editor
        Dim lngReplaceCount As Long = 0

        Try
            ' The second argument lists the keywords TE, M, D, I, TA and All that the prompt
            ' accepts; the bracketed part is only the prompt text shown to the user.
            Dim pKeyOpts As New aesl.PromptKeywordOptions("図形の種類 [文字(TE)/マルチテキスト(M)/寸法値(D)/ブロックの属性(I)/表(TA)/全部(A)]", "TE M D I TA All")
            Dim pKeyRes As aesl.PromptResult = ed.GetKeywords(pKeyOpts)
            ' The prompt status is not checked; a result that matches no case below leaves the
            ' count at 0.
            Dim NoWord As String = pKeyRes.StringResult
            ' Option Compare Text makes this Select Case case-insensitive, which is what lets
            ' "ALL" match the keyword All.
            Select Case NoWord
                Case "TE"
                    '
                    '   文字の置換
                    '
                    lngReplaceCount = [ReplaceText](EntityTypes.TEXT)
                Case "M"
                    '
                    '   マルチテキストの置換
                    '
                    lngReplaceCount = [ReplaceText](EntityTypes.MTEXT)
                Case "D"
                    '
                    '   寸法値の置換
                    '
                    lngReplaceCount = [ReplaceText](EntityTypes.DIMENSION)
                Case "I"
                    '
                    '   ブロックの属性の置換
                    '
                    lngReplaceCount = [ReplaceText](EntityTypes.INSERT)
                Case "TA"
                    '
                    '   表の置換
                    '
                    lngReplaceCount = [ReplaceText](EntityTypes.ACAD_TABLE)
                ' The combined mask equals AllEntities, 31.
                Case "ALL"
                    '
                    '   全部の置換
                    '
                    lngReplaceCount = [ReplaceText](EntityTypes.TEXT Or EntityTypes.MTEXT Or EntityTypes.DIMENSION Or EntityTypes.INSERT Or EntityTypes.ACAD_TABLE)
            End Select
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            lngReplaceCount = -1
        End Try
        Return lngReplaceCount
    End Function

End Class
