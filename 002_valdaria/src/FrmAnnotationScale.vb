' Shows two lists of annotation scales side by side: the left list holds the user's registered
' scales from adds.Annotation.GetRegistAnnoScaleS, and the right list holds the scales in the
' drawing from adds.Annotation.ListAnnoScales. Each list has its own name, paper-unit and
' drawing-unit text boxes, which are filled when a row is selected and read by the add and
' single-delete buttons. Every change goes through adds.Annotation and is followed by a refresh of
' the affected list, so the views show the stored data again. Import copies the registered scales
' into the drawing, and Export copies the drawing scales into the registered set. Option Compare
' Text makes this file's string comparisons case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput

Public Class FrmAnnotationScale
    ''' <summary>
    ''' A single comparer is shared by both list views, so its Column and Order belong to whichever
    ''' list was sorted last. A column click in one list changes the column the other list uses the
    ''' next time it is sorted.
    ''' </summary>
    Private listViewItemSorter As ListViewItemComparer

    ''' <summary>
    ''' Sets up both lists the same way, fills them, and then attaches the shared sorter. The
    ''' handlers are added here with AddHandler, not with Handles.
    ''' </summary>
    Private Sub FrmAnnotationScale_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        With ListView1
            '二行目以降の列の追加
            .Columns.Add("縮尺名", CInt(.Width / 10 * 7), HorizontalAlignment.Left)
            .Columns.Add("値", CInt(.Width / 10 * 3), HorizontalAlignment.Right)
            .BorderStyle = BorderStyle.FixedSingle  '単一罫線
            .View = View.Details                    '詳細表示
            .MultiSelect = False                    '複数選択の可否
            .CheckBoxes = False                     'アイテムの前にチェックボックスを表示する場合はTrue
            .FullRowSelect = True                   'アイテム全体が選択されるようにする場合はTrue
        End With
        With ListView2
            '二行目以降の列の追加
            .Columns.Add("縮尺名", CInt(.Width / 10 * 7), HorizontalAlignment.Left)
            .Columns.Add("値", CInt(.Width / 10 * 3), HorizontalAlignment.Right)
            .BorderStyle = BorderStyle.FixedSingle  '単一罫線
            .View = View.Details                    '詳細表示
            .MultiSelect = False                    '複数選択の可否
            .CheckBoxes = False                     'アイテムの前にチェックボックスを表示する場合はTrue
            .FullRowSelect = True                   'アイテム全体が選択されるようにする場合はTrue
        End With

        '登録済み縮尺一覧をリスト・ビューへ。
        RefreshListView1()
        '図面内の縮尺一覧をリスト・ビューへ。
        RefreshListView2()
        '各列をクリックした時にソートする。
        AddHandler ListView1.ColumnClick, AddressOf ListView_ColumnClick
        AddHandler ListView2.ColumnClick, AddressOf ListView_ColumnClick
        listViewItemSorter = New ListViewItemComparer
        listViewItemSorter.ColumnModes = {ListViewItemComparer.ComparerMode.String}
        ListView1.ListViewItemSorter = listViewItemSorter
        ListView2.ListViewItemSorter = listViewItemSorter
        '最初に2列目(1でインデックス)を降順でソートする。
        listViewItemSorter.Column = 1
        listViewItemSorter.Order = SortOrder.Descending
        ListView1.Sort()
        ListView2.Sort()
    End Sub

    ''' <summary>
    ''' Each list is attached to this handler in Load. Only the shared comparer's Column is set
    ''' here, and the list that raised the click is the only one re-sorted.
    ''' </summary>
    Private Sub ListView_ColumnClick(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        Dim selectedLv As ListView         '選択中ListView
        '新しい列が選択された時、選択された列を保存し、それでソート
        listViewItemSorter.Column = e.Column
        selectedLv = CType(sender, ListView)
        selectedLv.Sort()
    End Sub

    ''' <summary>
    ''' Sorts ascending with CompareByScale and then reverses, which leaves the largest scale first
    ''' before the items are added.
    ''' </summary>
    Private Sub RefreshListView1()
        ' The empty list created here is replaced at once by the returned list.
        Dim currentList As New List(Of AnnotationScale)
        currentList = adds.Annotation.GetRegistAnnoScaleS
        currentList.Sort(AddressOf adds.Annotation.CompareByScale)
        currentList.Reverse()


        With ListView1
            '現在の表示を消す
            .BeginUpdate()
            .Items.Clear()

            For Each annoObj As AnnotationScale In currentList
                Dim lsitem As ListViewItem = .Items.Add(annoObj.Name)
                ' The value is shown with four decimals. In AutoCAD an annotation scale's Scale is
                ' PaperUnits divided by DrawingUnits, so 1 paper unit to 100 drawing units shows
                ' as 0.0100.
                lsitem.SubItems.Add(annoObj.Scale.ToString("0.0000"))
            Next

            .EndUpdate()
        End With
    End Sub

    ''' <summary>
    ''' Does the same as RefreshListView1, but reads the scales stored in the drawing.
    ''' </summary>
    Private Sub RefreshListView2()
        Dim currentList As New List(Of AnnotationScale)
        currentList = adds.Annotation.ListAnnoScales
        currentList.Sort(AddressOf adds.Annotation.CompareByScale)
        currentList.Reverse()

        With ListView2
            '現在の表示を消す
            .BeginUpdate()
            .Items.Clear()

            For Each annoObj As AnnotationScale In currentList
                Dim lsitem As ListViewItem = .Items.Add(annoObj.Name)
                lsitem.SubItems.Add(annoObj.Scale.ToString("0.0000"))
            Next

            .EndUpdate()
        End With
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        Try
            ' SelectedIndexChanged also fires when a row is deselected. At that moment
            ' SelectedItems is empty, so index 0 throws, and the empty Catch leaves the text boxes
            ' as they were.
            Dim selectedName As String = ListView1.SelectedItems(0).Text
            Dim selectedsObj As AnnotationScale

            ' The scale is looked up again by its displayed name in a fresh list, because the list
            ' items hold only text. If the lookup returns Nothing, reading PaperUnits throws and
            ' the Catch ignores it.
            Dim currentList As List(Of AnnotationScale) = adds.Annotation.GetRegistAnnoScaleS()
            selectedsObj = adds.Annotation.GetAnnoScale(selectedName, currentList)

            Me.TextBoxSName1.Text = selectedName
            Me.TextBoxPU1.Text = selectedsObj.PaperUnits.ToString()
            Me.TextBoxDU1.Text = selectedsObj.DrawingUnits.ToString()
        Catch ex As Exception
            ''その他
        End Try
    End Sub

    Private Sub ListView2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.SelectedIndexChanged
        Try
            ' Like the left list, this relies on the Catch for the deselect event with no selected
            ' item.
            Dim selectedName As String = ListView2.SelectedItems(0).Text

            Dim selectedsObj As AnnotationScale
            Dim currentList As List(Of AnnotationScale) = adds.Annotation.ListAnnoScales
            selectedsObj = adds.Annotation.GetAnnoScale(selectedName, currentList)

            Me.TextBoxSName2.Text = selectedName
            Me.TextBoxPU2.Text = selectedsObj.PaperUnits.ToString()
            Me.TextBoxDU2.Text = selectedsObj.DrawingUnits.ToString()
        Catch ex As Exception

        End Try


    End Sub


    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

    Private Sub ButtonADel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonADel1.Click
        Dim msgB As MsgBoxResult
        ' Only a Yes answer deletes; No changes nothing and skips the refresh.
        msgB = MsgBox("ユーザ縮尺として登録されたすべての縮尺は削除されます" & vbCrLf & _
                          "よろしいですか？", MsgBoxStyle.YesNo)
        If msgB = MsgBoxResult.Yes Then
            adds.Annotation.DeleteRegScales()
            RefreshListView1()
        End If
    End Sub

    Private Sub ButtonADel2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonADel2.Click
        Dim msgB As MsgBoxResult
        msgB = MsgBox("図面で使用中の縮尺をのぞく、すべての縮尺は削除されます" & vbCrLf & _
                          "よろしいですか？", MsgBoxStyle.YesNo)
        If msgB = MsgBoxResult.Yes Then
            adds.Annotation.DeleteAnnoScales()
            RefreshListView2()
        End If
    End Sub

    Private Sub ButtonDelete1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDelete1.Click
        ' Deletes by whatever name is in the text box, which may have been typed by hand rather
        ' than taken from a selected row. No confirmation is asked.
        adds.Annotation.DeleteRegScales(Me.TextBoxSName1.Text)
        RefreshListView1()
    End Sub

    Private Sub ButtonDelete2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDelete2.Click
        adds.Annotation.DeleteAnnoScales(Me.TextBoxSName2.Text)
        RefreshListView2()
    End Sub

    Private Sub ButtonAdd1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAdd1.Click

        '★:プロパティ未入力のためアル場合、追加できないようにする。============================================

        If Me.TextBoxSName1.Text = String.Empty Then
            ' The unit boxes are checked below for text that is empty or not a number, before the
            ' CType to Double.
            MsgBox("尺度名を入力してください", vbExclamation, "アドメニュー21")
            Me.TextBoxSName1.Focus()
            Exit Sub
        End If
        ' IsNumeric turns away text such as "abc" before CType to Double would throw. Text such as
        ' "2.5" passes.
        If Me.TextBoxPU1.Text = String.Empty OrElse Not IsNumeric(Me.TextBoxPU1.Text) Then
            MsgBox("尺度プロパティ(用紙単位)を入力してください", vbExclamation, "アドメニュー21")
            Me.TextBoxPU1.Focus()
            Exit Sub
        End If
        If Me.TextBoxDU1.Text = String.Empty OrElse Not IsNumeric(Me.TextBoxDU1.Text) Then
            MsgBox("尺度プロパティ(作図単位)を入力してください", vbExclamation, "アドメニュー21")
            Me.TextBoxDU1.Focus()
            Exit Sub
        End If

        '★:追加============================================

        adds.Annotation.AddRegScale(Me.TextBoxSName1.Text, CType(Me.TextBoxPU1.Text, Double), CType(Me.TextBoxDU1.Text, Double))
        RefreshListView1()
    End Sub

    Private Sub ButtonAdd2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAdd2.Click

        '★:プロパティ未入力のためアル場合、追加できないようにする。============================================

        If Me.TextBoxSName2.Text = String.Empty Then
            ' The unit boxes are checked below for text that is empty or not a number, before the
            ' CType to Double.
            MsgBox("尺度名を入力してください", vbExclamation, "アドメニュー21")
            Me.TextBoxSName2.Focus()
            Exit Sub
        End If
        If Me.TextBoxPU2.Text = String.Empty OrElse Not IsNumeric(Me.TextBoxPU2.Text) Then
            MsgBox("尺度プロパティ(用紙単位)を入力してください", vbExclamation, "アドメニュー21")
            Me.TextBoxPU2.Focus()
            Exit Sub
        End If
        If Me.TextBoxDU2.Text = String.Empty OrElse Not IsNumeric(Me.TextBoxDU2.Text) Then
            MsgBox("尺度プロパティ(作図単位)を入力してください", vbExclamation, "アドメニュー21")
            Me.TextBoxDU2.Focus()
            Exit Sub
        End If

        '★:追加============================================

        adds.Annotation.AddAnnoScale(Me.TextBoxSName2.Text, CType(Me.TextBoxPU2.Text, Double), CType(Me.TextBoxDU2.Text, Double), False)
        RefreshListView2()
    End Sub

    Private Sub ButtonImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonImport.Click
        '右から左へインポート
        Try
            'データをすべて消して
            Dim msgB As MsgBoxResult
            msgB = MsgBox("図面で使用中の縮尺をのぞく、すべての縮尺は新しいものに置き換えられます" & vbCrLf & _
                              "よろしいですか？", MsgBoxStyle.YesNo)
            If msgB = MsgBoxResult.Yes Then

                ' The saved user list replaces the drawing's list. If the add fails after the
                ' delete, the Catch reports it and refreshes the list view.
                Dim inportList As List(Of AnnotationScale) = adds.Annotation.GetRegistAnnoScaleS
                ' The drawing's scales are deleted before the registered ones are added. If an add
                ' fails, the drawing can be left with only part of the set.
                adds.Annotation.DeleteAnnoScales()
                'インポートデータを登録する
                adds.Annotation.AddAnnoScaleS(inportList)
                RefreshListView2()
            End If
        Catch ex As Exception
            ' The message goes out through the editor's message helper. The refresh then shows
            ' whatever state the drawing was left in.
            IxveNia.SolneviaEditorInput.SolneviaMessage.CriticalMessage(ex.Message)
            RefreshListView2()

        End Try

    End Sub


    Private Sub ButtonExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExport.Click
        Try

            'データをすべて消して
            Dim msgB As MsgBoxResult
            msgB = MsgBox("登録済のすべての縮尺は新しいものに置き換えられます" & vbCrLf & _
                              "よろしいですか？", MsgBoxStyle.YesNo)
            If msgB = MsgBoxResult.Yes Then

                ' The drawing's scales are captured before the registered scales are cleared,
                ' mirroring the order used by Import.
                Dim exportList As List(Of AnnotationScale) = adds.Annotation.ListAnnoScales
                adds.Annotation.DeleteRegScales()
                'インポートデータを登録する
                adds.Annotation.RegistAnnoScaleS(exportList)
                RefreshListView1()
            Else
                ' This branch only returns early. With no refresh, the left list stays unchanged.
                Exit Sub
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
