' Numbers attribute blocks in sequence: a starting value is asked for, then each picked block with
' attributes receives the current value through Tools.ChangeAttVal, and GetNextNumber produces the
' next value. Errors are reported through SolneviaMessage.
Imports adds
Imports IxveNia

Module INumber
    Friend Sub SOLNEVIA_INumber()
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = _
                Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        Try
            Dim CText As String = InputBox( _
                                    "初期値を入力してください(数値は必須)" + vbCrLf + "　例：「1」「A1」「1FL」「1/15」「1-8」", _
                                    "属性値を連番で", "1")
            ' An empty reply, including Cancel, ends the command before any pick.
            If Len(CText) = 0 Then Exit Sub
            Dim flag As Boolean = True

            ' flag stays True, so the loop ends only through the Exit Sub on a non-OK pick, such
            ' as pressing Esc.
            While flag
                Dim Bres As Autodesk.AutoCAD.EditorInput.PromptEntityResult

                'Entityの選択オプション
                Dim enOpt As New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbCrLf + "属性付きブロックを選択 : ")
                enOpt.SetRejectMessage(vbCrLf + "ブロックを選択してください")
                ' True requests an exact class match, so only plain BlockReference objects are
                ' accepted.
                enOpt.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.BlockReference), True)
                '選択
                Bres = ed.GetEntity(enOpt)
                If Bres.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                    Exit Sub
                End If

                If Tools.IsBlkWithAtt(Bres.ObjectId) Then
                    Tools.ChangeAttVal(Bres.ObjectId, CText)
                    ' The value advances only after a write, so blocks without attributes use up
                    ' no number.
                    CText = GetNextNumber(CText)
                Else
                    ed.WriteMessage(vbCrLf + "このブロックには属性がありません")
                End If
            End While

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "属性値を連番に でエラー")
            Exit Sub
        Catch
            SolneviaEditorInput.SolneviaMessage.ErrMessage("属性値を連番に でエラー")
            Exit Sub
        End Try
    End Sub

    '引き数で渡された文字列の数字を１増やす
    Friend Function GetNextNumber(ByVal CText As String) As String
        Dim num As Long = 0
        Dim Ltext As String = ""
        Dim Rtext As String = ""

        ' Fully numeric text is incremented as a whole: "15" gives "16", and "009" gives "10"
        ' because leading zeros are lost.
        If IsNumeric(CText) Then
            Ltext = ""
            Rtext = ""
            num = CType(CText, Long)
            GetNextNumber = Ltext & CStr(num + 1) & Rtext
        ElseIf IsNumeric(Mid(CText, 1, 1)) Then 'はじめの文字列が数字
            Dim i As Integer
            For i = 2 To Len(CText)
                If Not IsNumeric(Mid(CText, i, 1)) Then Exit For
            Next i

            Ltext = ""
            Rtext = Mid(CText, i, (Len(CText) - i + 1))
            num = CType(Mid(CText, 1, i - 1), Long)

            GetNextNumber = Ltext & CStr(num + 1) & Rtext
        ElseIf IsNumeric(Mid(CText, Len(CText), 1)) Then 'おわりが数字
            Dim i As Integer
            For i = 2 To Len(CText)
                If IsNumeric(Mid(CText, i, 1)) Then Exit For
            Next i

            Ltext = Mid(CText, 1, i - 1)
            Rtext = ""
            num = CType(Mid(CText, i, (Len(CText) - i + 1)), Long)

            GetNextNumber = Ltext & CStr(num + 1) & Rtext
        Else
            ' Text with a digit at neither end comes back unchanged, so the same value repeats.
            GetNextNumber = CText
        End If
    End Function

End Module
