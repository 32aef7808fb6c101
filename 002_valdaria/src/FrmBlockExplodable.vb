' Runs batch jobs over AutoCAD drawing files in user-chosen subfolders. Button2 fills
' CheckedListBox1 with the subfolders of a picked folder, and that list is the only state the two
' action buttons share. For each .dwg in each checked folder, Button1 inserts the drawing at the
' origin, calls BlockExplodable and BlockEntityBylayer with flags taken from the radio buttons,
' passes the name and path to WBlock, and deletes the inserted entity. Button3 does the same
' insert, then calls WBlock once for every block name except the file's own. Option Compare Text
' makes the "*.dwg" match and the block-name comparison case-insensitive.
Option Compare Text
Imports adds.Tools
Imports System.IO
Imports IxveNia.SolneviaEditorInput

Public Class FrmBlockExplodable
#Region "フォルダ選択ボタン"
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The list is cleared before the dialog opens, so cancelling leaves it empty. Only the
        ' immediate subfolders are listed, each pre-checked, and files in the chosen folder itself
        ' are not included.
        Me.CheckedListBox1.Items.Clear()

        With Me.FolderBrowserDialog1
            .SelectedPath = TextBox1.Text
            If .ShowDialog() = DialogResult.OK Then
                ' An empty selected path reports an error and stops.
                If Len(.SelectedPath) > 0 Then
                    Dim folder As String = .SelectedPath
                    TextBox1.Text = folder

                    Dim dirs As String() = Directory.GetDirectories(folder)
                    Dim dir As String
                    For Each dir In dirs
                        Me.CheckedListBox1.Items.Add(dir)
                        Me.CheckedListBox1.SetItemChecked(Me.CheckedListBox1.Items.Count - 1, True)
                    Next
                Else
                    SolneviaMessage.CriticalMessage("ブロックフォルダ名の取得に失敗しました。")
                    Exit Sub
                End If
            End If
        End With

    End Sub
#End Region

#Region "実行"
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Block_Explodable As Boolean = False
        If Me.RadioButton1.Checked Then
            Block_Explodable = True
        End If
        ' Each ByLayer flag starts True and is set False only by its own radio button. For
        ' example, checking only RadioButtonB2 gives Color True, Ltype False and Lweight True.
        Dim chgByLayerColor As Boolean = True
        Dim chgByLayerLtype As Boolean = True
        Dim chgByLayerLweight As Boolean = True
        If Me.RadioButtonB1.Checked Then
            chgByLayerColor = False
        End If
        If Me.RadioButtonB2.Checked Then
            chgByLayerLtype = False
        End If
        If Me.RadioButtonB3.Checked Then
            chgByLayerLweight = False
        End If

        Dim collection As CheckedListBox.CheckedItemCollection = Me.CheckedListBox1.CheckedItems
        If collection.Count > 0 Then
            '実行
            For Each d As String In collection
                ' GetFiles is not recursive, and the array is taken once before the loop starts.
                Dim dwg As String() = Directory.GetFiles(d)
                Dim cnt As Integer = 0
                For Each dwgFl As String In dwg
                    ' "C:\x\DOOR.DWG" also matches because of Option Compare Text.
                    If dwgFl Like "*.dwg" Then
                        Try
                            Dim filename As String = Path.GetFileNameWithoutExtension(dwgFl)

                            Dim pt As New Autodesk.AutoCAD.Geometry.Point3d(0, 0, 0)
                            '挿入、爆発
                            Dim ed As Autodesk.AutoCAD.DatabaseServices.ObjectId = adds.Tools.InsertBlk(dwgFl, pt, False, "", 1, 0)
                            '内部ブロック爆発
                            If Me.CheckBox1.Checked Then
                                ' When CheckBox1 is checked, every name from GetBlockNames gets
                                ' both calls. Otherwise only the name derived from the file gets
                                ' them, so "C:\x\door.dwg" gives "door".
                                Dim list As ArrayList = GetBlockNames()
                                For Each blk As String In list
                                    BlockExplodable(blk, Block_Explodable)
                                    BlockEntityBylayer(blk, chgByLayerColor, chgByLayerLtype, chgByLayerLweight)
                                Next
                            Else
                                BlockExplodable(filename, Block_Explodable)
                                BlockEntityBylayer(filename, chgByLayerColor, chgByLayerLtype, chgByLayerLweight)
                            End If

                            'Wblock
                            adds.Tools.WBlock(filename, dwgFl)

                            ' The WBlock call above receives the source path as its target. The
                            ' inserted entity's id is then handed to EntDel.
                            EntDel(ed)

                            ' cnt counts only files that finish without an exception. A failure is
                            ' reported for that file and the loop moves on to the next one.
                            cnt += 1
                        Catch ex As Exception
                            SolneviaMessage.ErrMessage(ex, "ファイル名：" & dwgFl)
                        End Try
                    End If
                Next
                ' A summary is printed for every checked folder, even when its count is zero.
                SolneviaMessage.AcadMessage(d & " フォルダ内の " & cnt.ToString & " 個のファイルを処理しました")
            Next
        End If

        ' The form closes even when no folder was checked.
        Me.Close()
    End Sub
#End Region

#Region "WBLOCK"
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim collection As CheckedListBox.CheckedItemCollection = Me.CheckedListBox1.CheckedItems
        If collection.Count > 0 Then
            '実行
            For Each d As String In collection
                Dim dwg As String() = Directory.GetFiles(d)
                Dim cnt As Integer = 0
                For Each dwgFl As String In dwg
                    If dwgFl Like "*.dwg" Then

                        Try
                            Dim filename As String = Path.GetFileNameWithoutExtension(dwgFl)

                            Dim pt As New Autodesk.AutoCAD.Geometry.Point3d(0, 0, 0)
                            '挿入、爆発
                            Dim ed As Autodesk.AutoCAD.DatabaseServices.ObjectId = adds.Tools.InsertBlk(dwgFl, pt, False, "", 1, 0)
                            '内部ブロックをwblock
                            Dim list As ArrayList = GetBlockNames()
                            For Each blk As String In list
                                ' The block named after the file is skipped. Block "hinge" from
                                ' folder "C:\x" is written to "C:\x\hinge.dwg", and because the
                                ' file list was fetched earlier, new files are not picked up in
                                ' this run.
                                If blk <> filename Then
                                    adds.Tools.WBlock(blk, d & "\" & blk & ".dwg")
                                End If
                            Next

                            EntDel(ed)

                            cnt += 1
                        Catch ex As Exception
                            SolneviaMessage.ErrMessage(ex, "ファイル名：" & dwgFl)
                        End Try
                    End If
                Next
                SolneviaMessage.AcadMessage(d & " フォルダ内の " & cnt.ToString & " 個のファイルを処理しました")
            Next
        End If

        Me.Close()
    End Sub
#End Region
End Class
