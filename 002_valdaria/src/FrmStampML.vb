' Drives a dialog that places multileader annotations carrying a stamp text chosen from a data
' file with one entry per line. Choosing one of three type radio buttons picks a data file through
' TypeChanged, and DataFileChanged loads its lines into the text list. Save appends to that same
' file, and Delete rewrites it. OK hides the dialog, runs the placement loop in DrawingMLeader
' with the chosen text, layer, color and leader style, and then writes the settings back through
' AcadReg so that the next Load and TypeChanged restore them. Option Compare Text makes the = and
' <> string tests here case-insensitive, including the color names and data file names.
Option Compare Text
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common

Public Class FrmStampML

    ''' <summary>一般図データファイル</summary>
    Const DRAWING_DAT_FILE = "DRAWING.DAT"
    ''' <summary>建築図データファイル</summary>
    Const KENTIKU_DAT_FILE = "KENTIKU.DAT"
    ''' <summary>ユーザデータファイル</summary>
    Const USER_DAT_FILE = "USER.DAT"

    ''' <summary>
    ''' Registry accessor shared across the form: Load and TypeChanged read the StampType,
    ''' StampMLayer, StampMLTextColor and StampMLeaderStyle values from it, and SaveInputData writes
    ''' them.
    ''' </summary>
    Private AcadReg As adds.AcadRegistry = adds.AcadRegistry.GetInstance

    Private Sub FrmStamp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Any exception while filling the lists is swallowed, which leaves the dialog open with
        ' whatever was filled so far.
        Try

            '文字列表示コンボボックスにデータリストを登録

            '作図対象画層のリスト
            Dim AryLay As ArrayList = Nothing

            ' If the layer lookup reports failure, only the current layer (CLAYER) is offered, so
            ' there is still one choice.
            If adds.Tools.getLayerNames(AryLay) = True Then
                For Each sLayer As String In AryLay
                    ComboBoxLyr.Items.Add(sLayer)
                Next
            Else
                ComboBoxLyr.Items.Add(adds.SysVar.SysVarString("CLAYER"))
            End If

            ' Defaults come from the current system variables first, so the registry values read
            ' below override them only when present.
            ComboBoxLyr.Text = adds.SysVar.SysVarString("CLAYER")

            Dim AryLay2 As ArrayList = Nothing

            If adds.Tools.getMLeaderStyleNames(AryLay2) = True Then
                For Each sLayer As String In AryLay2
                    ComboBoxStyle.Items.Add(sLayer)
                Next
            Else
                ComboBoxStyle.Items.Add(adds.SysVar.SysVarString("CMLEADERSTYLE"))
            End If

            ComboBoxStyle.Text = adds.SysVar.SysVarString("CMLEADERSTYLE")

            '作図対象画層の取得
            Dim stmp As String = AcadReg.GetEnvA("StampMLayer")
            ' An empty registry value means nothing was saved yet, so the default set above stays.
            If stmp <> String.Empty Then
                ComboBoxLyr.Text = stmp
            End If

            '文字色の取得
            Dim scolor As String = AcadReg.GetEnvA("StampMLTextColor")
            If scolor <> String.Empty Then
                ComboBoxColor.Text = scolor
            Else
                ' Without a saved color, white is the default, which DrawingMLeader maps to color
                ' index 7.
                ComboBoxColor.Text = "white"
            End If

            '引出線スタイルの取得
            Dim sstyle As String = AcadReg.GetEnvA("StampMLeaderStyle")
            If sstyle <> String.Empty Then
                ComboBoxStyle.Text = sstyle
            End If

        Catch ex As Exception
        End Try

    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' An empty stamp text stops here, and the dialog stays shown.
        If ComboBoxText.Text = String.Empty Then
            IxveNia.SolneviaEditorInput.SolneviaMessage.CriticalMessage("記入文字を選択してください")
            Exit Sub
        End If

        ' The dialog is hidden rather than closed, so the user can pick points in the drawing
        ' while DrawingMLeader runs; settings are saved only after the placement loop ends.
        Me.Hide()

        DrawingMLeader()

        '現在のコマンドパラメタ値をレジストリに保存する
        SaveInputData()
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    Private Sub ButtonRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRef.Click
        ' The previous file is kept so that the list is reloaded only when a different, non-empty
        ' file is chosen; cancelling the dialog leaves the text unchanged and skips the reload.
        Dim LastDfile As String = TextBoxDfile.Text

        With OpenFileDialog1
            .Filter = "データ (*.dat)|*.dat"
            .Title = "データファイルを選択"
            .CheckFileExists = True
            If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                If Len(.FileName) = 0 Then
                    IxveNia.SolneviaEditorInput.SolneviaMessage.CriticalMessage("データファイル名の取得に失敗しました。")
                    Exit Sub
                End If
                TextBoxDfile.Text = .FileName
            End If
        End With

        If TextBoxDfile.Text = LastDfile Or TextBoxDfile.Text = String.Empty Then
        Else
            DataFileChanged(TextBoxDfile.Text)
        End If

    End Sub

    Private Sub ButtonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSave.Click
        '文字列の登録
        Dim newStr As String = ComboBoxText.Text
        Dim strFname As String = TextBoxDfile.Text
        ' FindFile resolves the name shown in the text box to a path; an empty result means there
        ' is no target, and nothing is written.
        Dim strPath As String = adds.Tools.FindFile(strFname)

        ' The text goes into the list before any file check, so it appears in the list for this
        ' session even when it is a duplicate or no file was found.
        ComboBoxText.Items.Add(newStr)

        If strPath <> String.Empty Then
            ' CheckTextData reports whether the text already exists in the file; only new texts
            ' are appended, and append mode True keeps the existing lines.
            If adds.Tools.CheckTextData(strPath, newStr) Then
                '重複データ有り
            Else
                Dim streams As StreamWriter = Nothing
                Try
                    If strPath <> String.Empty Then
                        streams = New StreamWriter(strPath, True)
                        streams.WriteLine(newStr)
                        streams.Flush()
                    End If
                Catch ex As Exception
                    IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "データファイルへの保存に失敗しました")
                Finally
                    If streams IsNot Nothing Then streams.Close()
                End Try

            End If
        Else
            '保存先が見つからない！
        End If

    End Sub

    Private Sub ButtonDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDel.Click
        Dim strFname As String = TextBoxDfile.Text
        Dim strPath As String = adds.Tools.FindFile(strFname)
        Dim delStr As String = ComboBoxText.Text
        ' The entry is removed from the list first, and then the first remaining entry is
        ' selected.
        ComboBoxText.Items.Remove(delStr)
        If ComboBoxText.Items.Count > 0 Then ComboBoxText.SelectedIndex = 0
        If strPath <> String.Empty Then

            ' The file is rewritten only if it contained the deleted text; the whole file is
            ' replaced (append False) by the list's remaining items, so any file line not in the
            ' list is dropped too.
            If adds.Tools.CheckTextData(strPath, delStr) Then
                '該当データ存在〇の場合はファイルをオープンしコンボボックスのデータを書き込む
                Dim streams As StreamWriter = Nothing
                Try
                    streams = New StreamWriter(strPath, False)
                    Dim stmp As String
                    For Each stmp In ComboBoxText.Items
                        streams.WriteLine(stmp)
                    Next
                    streams.Flush()

                Catch ex As Exception
                    IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "データファイルの書込みに失敗しました")
                Finally
                    If streams IsNot Nothing Then streams.Close()
                End Try
            Else
            End If
        Else
        End If

    End Sub

    Private Sub CheckBoxLyr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxLyr.CheckedChanged
        ' Checking the box pins the layer to the current layer and locks the list; unchecking only
        ' unlocks it and keeps the pinned name.
        If CheckBoxLyr.Checked Then
            Dim slyr As String = adds.SysVar.SysVarString("CLAYER")
            ComboBoxLyr.Text = slyr
            ComboBoxLyr.Enabled = False
        Else
            ComboBoxLyr.Enabled = True
        End If
    End Sub

    Private Sub DrawingMLeader()

        Dim strText As String = ComboBoxText.Text '記入文字
        Dim strLayer As String = ComboBoxLyr.Text '作図対象画層
        '色をセット
        Dim strColor As Autodesk.AutoCAD.Colors.Color
        strColor = Nothing
        Dim colorText As String = ComboBoxColor.Text
        ' Color names map to AutoCAD color index values: 256 is ByLayer, 0 is ByBlock, and 1 to 7
        ' are the standard colors. Matching is case-insensitive, so "Red" gives 1, and any
        ' unlisted name, such as "orange", falls back to 7.
        If colorText = "BYLAYER" Then
            strColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 256)
        ElseIf colorText = "BYBLOCK" Then
            strColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 0)
        ElseIf colorText = "red" Then
            strColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 1)
        ElseIf colorText = "yellow" Then
            strColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 2)
        ElseIf colorText = "green" Then
            strColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 3)
        ElseIf colorText = "cyan" Then
            strColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 4)
        ElseIf colorText = "blue" Then
            strColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 5)
        ElseIf colorText = "magenta" Then
            strColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 6)
        ElseIf colorText = "white" Then
            strColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 7)
        Else
            strColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 7)
        End If
        Dim strStyle As String = ComboBoxStyle.Text    '作図対象引出線スタイル

        Dim isDimanno As Boolean = False
        ' True is passed to the jig only when the Dimanno system variable equals 1; any other
        ' value gives False.
        If adds.SysVar.SysVarInteger("Dimanno") = 1 Then isDimanno = True

        '引出線オブジェクトを作図
        Dim objId As ObjectId
        ' Each pass places one leader with the same settings; the loop ends only when
        ' CreateMLeaderJig returns a null ObjectId, so several stamps can be placed in a row.
        Do '作図モードのままになるよう
            objId = adds.Tools.CreateMLeaderJig(strText, strStyle, 0.0R, strLayer, Nothing, strColor, _
                                       "", 1.0R, LineWeight.ByLayer, isDimanno, False)
            'コマンドキャンセル（エスケープ）まで繰り返し
            If objId.IsNull Then Exit Do
        Loop

    End Sub

    Private Sub TypeDrawing_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TypeDrawing.CheckedChanged
        ' Each handler acts only for the button being checked, so switching types runs TypeChanged
        ' once rather than also for the button being unchecked.
        If TypeDrawing.Checked Then TypeChanged()
    End Sub

    Private Sub TypeKentiku_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TypeKentiku.CheckedChanged
        If TypeKentiku.Checked Then TypeChanged()
    End Sub

    Private Sub TypeUser_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TypeUser.CheckedChanged
        If TypeUser.Checked Then TypeChanged()
    End Sub

    Private Sub TypeChanged()
        Dim strFname As String = String.Empty
        ' The user type starts from USER.DAT, but a StampType saved by SaveInputData replaces it
        ' unless it names one of the two built-in files. For example, a saved "drawing.dat" keeps
        ' USER.DAT, while a path saved from the browse button is used.
        If TypeUser.Checked Then
            TextBoxDfile.Enabled = True
            ButtonRef.Enabled = True
            strFname = adds.Tools.FindFile(USER_DAT_FILE)

            Dim strFnameReg As String = AcadReg.GetEnvA("StampType")
            If strFnameReg <> String.Empty Then
                If strFnameReg = DRAWING_DAT_FILE Or strFnameReg = KENTIKU_DAT_FILE Then
                    'Nothing to do
                Else
                    strFname = adds.Tools.FindFile(strFnameReg)
                End If
            End If
        Else
            TextBoxDfile.Enabled = False
            ButtonRef.Enabled = False
            ' Built-in types lock the file box and browse button and use their fixed file name.
            If TypeDrawing.Checked = True Then
                strFname = DRAWING_DAT_FILE
            ElseIf TypeKentiku.Checked = True Then
                strFname = KENTIKU_DAT_FILE
            End If
        End If
        ' The text box shows the resolved path, while DataFileChanged receives strFname itself,
        ' which for built-in types is the bare file name.
        TextBoxDfile.Text = adds.Tools.FindFile(strFname)

        DataFileChanged(strFname)

    End Sub

    ''' <summary>データファイルが変わったときの処理</summary>
    ''' <param name="strFname">データファイル名　パスがわからなければ相対パスのまま</param>
    ''' <remarks></remarks>
    Private Sub DataFileChanged(ByVal strFname As String)

        '登録文字を再設定
        ComboBoxText.Items.Clear()

        ' The list is cleared before the read, so a failed read leaves it empty and reports an
        ' error; after a successful read, the first entry is selected as the current text.
        Try

            Dim arylist As ArrayList = Nothing

            If adds.Tools.readTxtFile(strFname, arylist) Then
                Dim sItem As String
                For Each sItem In arylist
                    ComboBoxText.Items.Add(sItem)

                Next
                ComboBoxText.SelectedIndex = 0
            Else
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("データファイルの読込みに失敗しました")
            End If

        Catch ex As Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "データファイルの読込みに失敗しました")
        End Try

    End Sub

    Private Sub SaveInputData()
        Dim stmp As String = String.Empty
        ' StampType stores the fixed file name for the built-in types but the full text-box path
        ' for the user type, which is why TypeChanged ignores saved values equal to a built-in
        ' name; with no type checked, an empty string is stored.
        If TypeDrawing.Checked = True Then
            stmp = DRAWING_DAT_FILE
        ElseIf TypeKentiku.Checked = True Then
            stmp = KENTIKU_DAT_FILE
        ElseIf TypeUser.Checked = True Then
            stmp = TextBoxDfile.Text
        End If

        AcadReg.SetEnvA("StampType", stmp)
        AcadReg.SetEnvA("StampMLayer", ComboBoxLyr.Text)
        AcadReg.SetEnvA("StampMLTextColor", ComboBoxColor.Text)
        AcadReg.SetEnvA("StampMLeaderStyle", ComboBoxStyle.Text) '引出線スタイル
    End Sub

End Class
