' Cleans up the active drawing in up to three independent steps, one per checked box: a full purge
' of unused named objects through the COM document, erasure of groups with no members inside a
' transaction, and removal of deletable top-level layer filters. Each step adds a line to the
' shared result text only when it succeeds, and reports its own errors. A final message box shows
' that text, or a nothing-found message. Button1 instead queues the FILTERS command and closes the
' form.
Option Compare Text
Option Explicit
Option Strict

Imports System
Imports System.Collections
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.LayerManager
Imports IxveNia.SolneviaEditorInput
Imports IxveNia.SolneviaEditorInput.SolneviaMessage

Public Class FrmPurgeA

    Private Sub CommandButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandButtonOK.Click

        Dim STR As String = ""

        If CheckBox1.Checked Then
            Dim acDoc As Autodesk.AutoCAD.Interop.AcadDocument

            Dim acAppAc As Autodesk.AutoCAD.Interop.AcadApplication
            acAppAc = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, Autodesk.AutoCAD.Interop.AcadApplication)

            'get the active document
            acDoc = acAppAc.ActiveDocument
            Try
                ' The purge runs on the COM ActiveDocument outside any transaction, so none of the
                ' later steps can roll it back.
                acDoc.PurgeAll()

                STR = "●　使用されていないシェイプ・ブロック・マルチライン スタイル・印刷スタイル・画層" + vbCrLf + _
                     "　　寸法スタイル・線種・表スタイル・文字スタイル を削除しました。" + vbCrLf

            Catch eX As Autodesk.AutoCAD.Runtime.Exception
                Call ErrMessage(eX, "標準名前削除 でエラー")
            Catch ex As System.Exception
                Call ErrMessage("標準名前削除 でエラー")
            End Try

        End If

        If CheckBox2.Checked Then
            Dim acCurDb As Database
            acCurDb = Application.DocumentManager.MdiActiveDocument.Database

            Dim tMngr As TransactionManager
            tMngr = acCurDb.TransactionManager

            Dim tr As Transaction
            tr = tMngr.StartTransaction

            Try
                Dim i As Integer
                i = 0

                'グループ名辞書をトランザクション中で開く
                Dim groupDict As DBDictionary
                ' The group dictionary is opened with openErased set to True, and each group is
                ' first read with the same flag.
                groupDict = DirectCast(tMngr.GetObject(acCurDb.GroupDictionaryId, OpenMode.ForWrite, True), DBDictionary)

                'すべてのグループでイテレート
                Dim entry As System.Collections.DictionaryEntry
                For Each entry In groupDict
                    Dim curGroupId As ObjectId
                    curGroupId = CType((entry.Value), ObjectId)
                    Dim group As Group
                    group = DirectCast(tMngr.GetObject(curGroupId, OpenMode.ForRead, True), Group)

                    'グループに所属するエンティティのリストを取得
                    Dim entList() As ObjectId
                    entList = group.GetAllEntityIds()

                    '空のグループを消去
                    If entList.Length = 0 Then
                        Dim groupX As DBObject
                        ' The group was fetched read-only above, so it is opened again for write
                        ' because erasing needs write access.
                        groupX = tMngr.GetObject(curGroupId, OpenMode.ForWrite, False, False)
                        'グループオブジェクトを消去
                        groupX.Erase(True)

                        ' i counts only the groups erased here and is reported after the commit.
                        i = i + 1
                    End If
                Next
                ' Commit comes only after the whole loop, so a failure part-way leaves the
                ' erasures uncommitted.
                tr.Commit()
                STR = STR + "●　空のグループ " & i & " 個を削除しました。" + vbCrLf

            Catch eX As Autodesk.AutoCAD.Runtime.Exception
                tr.Abort()
                Call ErrMessage(eX, "空のグループ削除 でエラー")
            Catch ex As System.Exception
                Call ErrMessage("空のグループ削除 でエラー")
            Finally
                tr.Dispose()
            End Try

        End If
        If CheckBox3.Checked Then
            Dim n1, n2 As Integer
            Try
                n2 = 0

                Dim ltft As LayerFilterTree
                ltft = HostApplicationServices.WorkingDatabase.LayerFilters

                Dim lfc As LayerFilterCollection
                lfc = ltft.Root.NestedFilters

                ' n1 is taken before any removal, so the loop runs exactly once per original
                ' filter.
                n1 = lfc.Count
                Dim idx As Integer = 0
                ' idx advances only past kept filters because Remove shifts later items down; with
                ' A deletable, B not, C deletable: n=1 removes A at 0, n=2 keeps B and idx becomes
                ' 1, n=3 removes C at 1, giving n2=2.
                For n As Integer = 1 To n1
                    Dim lf As LayerFilter
                    lf = lfc(idx)
                    If lf.AllowDelete Then
                        lfc.Remove(lf)
                        n2 = n2 + 1
                    Else
                        idx = idx + 1
                    End If
                Next
                ' The edited tree is assigned back so the removals are stored in the working
                ' database.
                HostApplicationServices.WorkingDatabase.LayerFilters = ltft

                STR = STR + "●　画層フィルタ " & n1 & " 個のうち " & n2 & " 個を削除しました。" + vbCrLf

            Catch eX As Autodesk.AutoCAD.Runtime.Exception
                Call ErrMessage(eX, "画層フィルタ削除 でエラー")

            Catch ex As System.Exception
                Call ErrMessage("画層フィルタ削除 でエラー")
            End Try

        End If

       
        ' STR is still empty only when no checked step succeeded, or when no box was checked.
        If Len(STR) = 0 Then
            STR = "処理対象のオブジェクトは見つかりませんでした。"
        End If

        MsgBox(STR)

    End Sub

    Private Sub CommandButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandButtonCancel.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        ' Chr(10) acts as Enter to run the command, and the form closes right after the command is
        ' queued.
        acDoc.SendStringToExecute("FILTERS" & Chr(10), False, True, False)

        Me.Close()

    End Sub

End Class
