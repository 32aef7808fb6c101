' Builds a text-window report of how many block references the user selected, grouped by block
' name and split into ordinary and dynamic blocks. AddsDbcount asks for a selection limited to
' INSERT entities and passes each id to GetBlockProp, which reads the reference in its own
' transaction and hands back a name and a dynamic flag. Each list is then sorted and runs of equal
' names are counted. Dynamic block names carry every property name and value, so references that
' differ in any parameter are counted separately.
Option Compare Text

Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Module DbCount

    '************************************************************************
    '* 関数名  : Sub AddsDbcount()
    '* 機能　  :TEXTSCRでダイナミックブロックをカウントします。
    '* 戻り値　: 無し
    '************************************************************************
    Friend Sub AddsDbcount()

        ' The outer transaction spans the whole report; GetBlockProp opens a further transaction
        ' for each reference inside it.
        Dim oDbase As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim oTrans As TransactionManager
        Dim oTransaction As Transaction
        oTrans = oDbase.TransactionManager
        oTransaction = oTrans.StartTransaction
        Dim Ed As Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor

        '全てのブロックの選択セットを作成
        Try
            'ブロック参照の選択
            Dim etype() As TypedValue = {New TypedValue(DxfCode.Start, "INSERT")}

            ' Filtering on the INSERT type means every selected id is a block reference.
            Dim sf As New SelectionFilter(etype)

            Dim result As PromptSelectionResult

            Dim pso As New PromptSelectionOptions

            pso.MessageForAdding = "対象となるブロックを選択 :"
            ' With duplicates not allowed, a reference picked more than once appears only once in
            ' the set and is counted once.
            pso.AllowDuplicates = False

            result = Ed.GetSelection(pso, sf)

            ' Cancel or an empty pick ends here; returning inside Try still runs Finally, which
            ' disposes the uncommitted transaction.
            If result.Status <> PromptStatus.OK Then
                Ed.WriteMessage(vbCrLf & "対象となるブロックがありません")
                Return
            End If

            '選択の作成
            Dim sSet As SelectionSet
            sSet = result.Value

            Dim oId As ObjectId
            Dim sIdArray() As ObjectId
            sIdArray = sSet.GetObjectIds

            Dim StrBlockName As String = String.Empty
            Dim listBlock As ArrayList = New ArrayList
            Dim listDBlock As ArrayList = New ArrayList
            Dim IsDB As Boolean
            For Each oId In sIdArray
                ' The name goes into one list or the other with duplicates kept, since duplicates
                ' are what gets counted.
                GetBlockProp(oId, IsDB, StrBlockName)
                If IsDB = True Then
                    listDBlock.Add(StrBlockName)
                Else
                    listBlock.Add(StrBlockName)
                End If
            Next

            '報告
            If listBlock.Count > 0 Then
                Ed.WriteMessage(vbCrLf & "<<ブロック>>")
                ' Sorting puts equal names next to each other, so each run is one entry. For B, A,
                ' B: sorted A, B, B; A makes the count 1, B differs so "A 1" is printed and the
                ' count restarts at 1, the second B makes 2, and the lines after the loop print "B
                ' 2".
                listBlock.Sort()
                Dim StrPreBlockName As String
                ' Starts at 0 because the first element always matches StrPreBlockName and raises
                ' it to 1.
                Dim BlockCount As Long = 0
                StrPreBlockName = listBlock(0)
                Dim StrBlockNameElm As String
                For Each StrBlockNameElm In listBlock
                    ' Under Option Compare Text this test ignores case, so names differing only in
                    ' case join one run when the sort places them side by side.
                    If StrPreBlockName = StrBlockNameElm Then
                        BlockCount += 1
                    Else
                        Ed.WriteMessage(vbCrLf & "● " & StrPreBlockName)
                        Ed.WriteMessage(vbCrLf & "   ---> " & BlockCount & " 個")
                        StrPreBlockName = StrBlockNameElm
                        BlockCount = 1
                    End If
                Next
                ' The last run has no differing name after it, so it is never printed inside the
                ' loop and is printed here.
                Ed.WriteMessage(vbCrLf & "● " & StrPreBlockName)
                Ed.WriteMessage(vbCrLf & "   ---> " & BlockCount & " 個")
            End If

            '報告
            If listDBlock.Count > 0 Then
                Ed.WriteMessage(vbCrLf & vbCrLf & "<<ダイナミック ブロック>>")
                listDBlock.Sort()
                Dim StrPreBlockName As String
                Dim BlockCount As Long = 0
                ' Same run counting as above, but names here include property values, e.g.
                ' "Door(*U5) / Width: 900", so references with other values form separate runs.
                StrPreBlockName = listDBlock(0)
                Dim StrBlockNameElm As String
                For Each StrBlockNameElm In listDBlock
                    If StrPreBlockName = StrBlockNameElm Then
                        BlockCount += 1
                    Else
                        Ed.WriteMessage(vbCrLf & "● " & StrPreBlockName)
                        ' Entries in this section end with an extra line break, leaving a blank
                        ' line between them.
                        Ed.WriteMessage(vbCrLf & "   ---> " & BlockCount & " 個" & vbCrLf)
                        StrPreBlockName = StrBlockNameElm
                        BlockCount = 1
                    End If
                Next
                Ed.WriteMessage(vbCrLf & "● " & StrPreBlockName)
                Ed.WriteMessage(vbCrLf & "   ---> " & BlockCount & " 個" & vbCrLf)
            End If

            Dim Doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            ' SendStringToExecute queues TEXTSCR to run after the current command ends, opening
            ' the text window that shows the report.
            Doc.SendStringToExecute("TEXTSCR" & vbLf, False, True, False)

            oTransaction.Commit()

        Catch exp As Autodesk.AutoCAD.Runtime.Exception
            oTransaction.Abort()
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(exp, "線分始点の赤丸の削除に失敗しました")
        Catch exp As System.Exception
            ' This handler does not call Abort; Dispose in Finally still ends the uncommitted
            ' transaction.
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("線分始点の赤丸の削除に失敗しました")
        Finally
            oTransaction.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' ブロックのプロパティを取得する関数
    ''' </summary>
    ''' <param name="oId">ブロック参照のObjectId</param>
    ''' <param name="IsDB">ダイナミックブロックの場合 True</param>
    ''' <param name="BlkName">ブロック名</param>
    Private Function GetBlockProp(ByVal oId As ObjectId, ByRef IsDB As Boolean, ByRef BlkName As String) As Boolean

        Dim oDbase As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim oTrans As TransactionManager
        Dim oTransaction As Transaction
        ' The result is True unless an AutoCAD runtime exception escapes; other exceptions are
        ' reported but leave it True.
        Dim flg As Boolean

        oTrans = oDbase.TransactionManager
        oTransaction = oTrans.StartTransaction

        Try
            flg = True
            Dim blkref As BlockReference
            ' Cleared first so an object that is not a block reference comes back with an empty
            ' name; IsDB is then left as the caller passed it.
            BlkName = ""
            Dim ent As DBObject = oTrans.GetObject(oId, OpenMode.ForRead)
            'ブロック参照である場合
            If TypeOf (ent) Is BlockReference Then
                ' BlockTableRecord is the definition actually inserted, which for a dynamic block
                ' may be an anonymous one, so the dynamic branch also reads
                ' DynamicBlockTableRecord for the base name.
                blkref = ent
                'BlockTableRecord の取得
                Dim btr As BlockTableRecord = oTransaction.GetObject(blkref.BlockTableRecord,
                                    OpenMode.ForRead, False)
                '属する BlockTableRecord の名前表示
                BlkName = btr.Name
                'ダイナミックブロックの場合
                If (blkref.IsDynamicBlock = True) Then
                    ' The base definition's name comes first and the inserted definition's name
                    ' follows in parentheses, e.g. "Door(*U5)".
                    Dim DynBtr As BlockTableRecord = oTransaction.GetObject(blkref.DynamicBlockTableRecord,
                                                        OpenMode.ForRead, False)
                    'ダイナミックブロックタイプ名表示
                    BlkName = DynBtr.Name & "(" & BlkName & ")"
                    IsDB = True

                    'プロパティ数取得
                    Dim BlockReferenceName As DynamicBlockReferencePropertyCollection = blkref.DynamicBlockReferencePropertyCollection()
                    ' Each property appends " / name: value"; if a value cannot be read, its own
                    ' handler reports it, the name stays without a value, and the loop moves on.
                    For Each prop As DynamicBlockReferenceProperty In BlockReferenceName
                        Try
                            BlkName = BlkName & " / " & prop.PropertyName
                            BlkName = BlkName & ": " & prop.Value.ToString
                        Catch exp As Autodesk.AutoCAD.Runtime.Exception
                            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(exp, "ダイナミック－プロパティの取得に失敗しました")
                        Catch exp As System.Exception
                            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ダイナミック－プロパティの取得に失敗しました")
                        End Try
                    Next
                Else
                    IsDB = False
                End If
                ' Commit only runs for a block reference; otherwise Dispose in Finally ends the
                ' transaction without committing.
                oTransaction.Commit()
            End If

        Catch exp As Autodesk.AutoCAD.Runtime.Exception
            oTransaction.Abort()
            flg = False
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(exp, "ダイナミック－プロパティの取得に失敗しました")
        Catch exp As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ダイナミック－プロパティの取得に失敗しました")
        Finally
            oTransaction.Dispose()
        End Try
        Return flg
    End Function

    Private Function PropTypeToString(propType As Long) As String

        Dim result As String = String.Empty

        ' A code not listed here returns an empty string; for example 40 gives "実数" and -9999
        ' gives "なし".
        Select Case propType
            Case -9999
                result = "なし"
            Case 70
                result = "16ビット整数"
            Case 90
                result = "整数(Long)"
            Case 40
                result = "実数"
            Case 91
                result = "32ビット整数(OldId)"
            Case 10
                result = "2D点"
            Case 11
                result = "3D点"
            Case 1
                result = "文字列"
        End Select

        Return result
    End Function

End Module
