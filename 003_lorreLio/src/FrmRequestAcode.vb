' Shows a request code derived from the machine's network adapters and checks a code the user
' types against it. On load the request code is built as "C" plus a string form of an adapter sum.
' The Cancel button sets TextBoxRet to "NG" and then runs CheckBcode, which can change it to "OK".
' A valid code is saved to the registry, and a label starting with "使用期限" also yields "OK". The
' blnAcodeChanged flag, set by editing the code box, decides whether the entered code is checked
' at all.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Microsoft.Win32

Public Class FrmRequestAcode

    ''' <summary>
    ''' Set only by TextBoxAcode's TextChanged handler, so a code box the user never edits skips
    ''' decoding and falls to the label-based branch.
    ''' </summary>
    Private blnAcodeChanged As Boolean

    Private Sub RequestAcode_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Using obj As New LorreLio
            ' Both checks strip this leading "C" again with Mid(...,2), so only the converted
            ' adapter bytes take part in the comparison.
            TextBoxRcode.Text = "C" & obj.Byte2Str(obj.GetEnumNetworkAdaptersSUM())
        End Using
    End Sub

    Private Sub CommandButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandButtonCancel.Click
        ' "NG" is written first so that it stays as the result unless CheckBcode overwrites it
        ' with "OK" before the form closes.
        TextBoxRet.Text = "NG"
        Call CheckBcode()
        Me.Close()
    End Sub

    Private Sub CheckAcode()
        ' Decoding is attempted only when the user has edited the box and left it non-empty.
        If blnAcodeChanged And Len(TextBoxAcode.Text) > 0 Then
            Using obj As New LorreLio
                Dim dr As Byte()
                Dim ACodeByte As Byte()
                Dim regKey As RegistryKey
                Dim strKey As String
                Try
                    ' Mode 0 recovers bytes from the entered code. If conversion or decoding
                    ' throws, six zero bytes take their place, so the comparison still runs
                    ' instead of the form aborting.
                    dr = obj.GetSource(obj.Str2Byte(TextBoxAcode.Text), 0)
                Catch
                    Dim b6(5) As Byte
                    b6(0) = 0
                    b6(1) = 0
                    b6(2) = 0
                    b6(3) = 0
                    b6(4) = 0
                    b6(5) = 0
                    dr = b6
                End Try
                ACodeByte = obj.Str2Byte(Mid(TextBoxRcode.Text, 2))
                ' Both arrays are turned back into strings, so equality is tested on their text
                ' form rather than on array references.
                If Not IsNothing(dr) AndAlso obj.Byte2Str(dr) = obj.Byte2Str(ACodeByte) Then
                    Try
                        strKey = "Software\TalvaTec\AddMenu21\ver10"
                        ' The machine-wide hive is tried first. If that write throws, the Catch
                        ' repeats it under the current user's hive, and only if both fail is a
                        ' warning shown. The result becomes "OK" in every one of these cases.
                        regKey = Registry.LocalMachine.CreateSubKey(strKey)
                        regKey.SetValue("Acode", TextBoxAcode.Text)
                        regKey.Close()
                        MsgBox("正しい A コードが入力されました。", MsgBoxStyle.OkOnly, "アドメニュー21 ver.10")
                    Catch
                        Try
                            strKey = "Software\TalvaTec\AddMenu21\ver10"
                            regKey = Registry.CurrentUser.CreateSubKey(strKey)
                            regKey.SetValue("Acode", TextBoxAcode.Text)
                            regKey.Close()
                            MsgBox("正しい A コードが入力されました。", MsgBoxStyle.OkOnly, "アドメニュー21 ver.10")
                        Catch
                            MsgBox("正しい A コードですが、レジストリに書き込めません。", MsgBoxStyle.Exclamation, "アドメニュー21 ver.10")
                        End Try
                    End Try
                    TextBoxRet.Text = "OK"
                ElseIf Mid(Label1.Text, 1, 4) = "使用期限" Then
                    MsgBox("A コードは正しくありませんが、期限まで使用できます。", MsgBoxStyle.Exclamation, "アドメニュー21 ver.10")
                    TextBoxRet.Text = "OK"
                Else
                    MsgBox("誤った A コードです。アドメニュー21 を使用できません。", vbCritical, "アドメニュー21 ver.10")
                End If
            End Using
        ElseIf Mid(Label1.Text, 1, 4) = "使用期限" Then
            TextBoxRet.Text = "OK"
        End If
    End Sub

    Private Sub CheckBcode()
        If blnAcodeChanged And Len(TextBoxAcode.Text) > 0 Then
            Using obj As New LorreLio
                Dim sria1 As Byte()
                Dim RCodeByte As Byte()
                Try
                    ' This mirrors CheckAcode but decodes with mode 1 and compares against the
                    ' request code.
                    sria1 = obj.GetSource(obj.Str2Byte(TextBoxAcode.Text), 1)
                Catch
                    Dim b6(5) As Byte
                    b6(0) = 0
                    b6(1) = 0
                    b6(2) = 0
                    b6(3) = 0
                    b6(4) = 0
                    b6(5) = 0
                    sria1 = b6
                End Try
                RCodeByte = obj.Str2Byte(Mid(TextBoxRcode.Text, 2))
                If Not IsNothing(sria1) AndAlso obj.Byte2Str(sria1) = obj.Byte2Str(RCodeByte) Then
                    Dim strACode As String = String.Empty
                    Dim regKey As RegistryKey
                    Dim strKey As String
                    ' The Acode stored next is derived, not typed: the request bytes are encrypted
                    ' in mode 0 and converted to a string. The entered text is kept separately as
                    ' Bcode.
                    strACode = obj.Byte2Str(obj.Encrypt(RCodeByte, 0))
                    Try
                        strKey = "Software\TalvaTec\AddMenu21\ver10"
                        ' The same fallback order applies here, first the machine hive and then
                        ' the user hive, and both values are written in each attempt.
                        regKey = Registry.LocalMachine.CreateSubKey(strKey)
                        regKey.SetValue("Bcode", TextBoxAcode.Text)
                        regKey.SetValue("Acode", strACode)
                        regKey.Close()
                        MsgBox("正しい A コード（建築用）が入力されました。", MsgBoxStyle.OkOnly, "アドメニュー21 ver.10")
                    Catch
                        Try
                            strKey = "Software\TalvaTec\AddMenu21\ver10"
                            regKey = Registry.CurrentUser.CreateSubKey(strKey)
                            regKey.SetValue("Bcode", TextBoxAcode.Text)
                            regKey.SetValue("Acode", strACode)
                            regKey.Close()
                            MsgBox("正しい A コード（建築用）が入力されました。", MsgBoxStyle.OkOnly, "アドメニュー21 ver.10")
                        Catch
                            MsgBox("正しい A コード（建築用）ですが、レジストリに書き込めません。", MsgBoxStyle.Exclamation, "アドメニュー21 ver.10")
                        End Try
                    End Try
                    TextBoxRet.Text = "OK"
                ElseIf Mid(Label1.Text, 1, 4) = "使用期限" Then
                    MsgBox("A コード は正しくありませんが、アドメニュー21 建築用を期限まで使用できます。", MsgBoxStyle.Exclamation, "アドメニュー21 ver.10")
                    TextBoxRet.Text = "OK"
                Else
                    MsgBox("誤った A コードです。アドメニュー21 建築用を使用できません。", vbCritical, "アドメニュー21 ver.10")
                End If
            End Using
        ElseIf Mid(Label1.Text, 1, 4) = "使用期限" Then
            TextBoxRet.Text = "OK"
        End If
    End Sub

    Private Sub TextBoxAcode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxAcode.TextChanged
        Me.blnAcodeChanged = True
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Using f As New FrmRequestAcode2
            ' The full request code, including its "C" prefix, is handed to the second form. That
            ' form is shown through AutoCAD's modal dialog helper and disposed by Using when it
            ' closes.
            f.TextBoxRcode.Text = TextBoxRcode.Text
            Dim rt As DialogResult = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(f)
        End Using
    End Sub

End Class
