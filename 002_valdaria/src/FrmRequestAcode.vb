Option Compare Text

Public Class FrmRequestAcode

    ''' <summary>
    ''' Set by TextBoxAcode_TextChanged, so it stays False until the user edits the A code box
    ''' during this form's lifetime.
    ''' </summary>
    Private blnAcodeChanged As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub RequestAcode_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'アドメニュー21 自己認証プログラム
        Using adct As New LorreLio
            ' The leading "D" is stripped again in CommandButtonCancel_Click before comparing.
            TextBoxRcode.Text = "D" & adct.Byte2Str(adct.GetEnumNetworkAdaptersSUM())
        End Using
    End Sub

    Private Sub CommandButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandButtonCancel.Click
        'アドメニュー21 自己認証プログラム
        Dim ebyte() As Byte
        ' Defaults to "NG"; only the accepted-code and "使用期限" label paths below switch it to "OK".
        TextBoxRet.Text = "NG"
        ' An unedited or empty A code skips validation and falls to the label check in the Else
        ' branch.
        If blnAcodeChanged = True And Len(TextBoxAcode.Text) > 0 Then
            Using adct As New LorreLio
                Try
                    ebyte = adct.GetSource(adct.Str2Byte(TextBoxAcode.Text))
                Catch
                    ' A failing GetSource yields an empty array instead of aborting, so the
                    ' comparison below simply fails.
                    ebyte = New Byte() {}
                End Try
                ' Mid from position 2 drops the "D" prefix added in RequestAcode_Load, so both
                ' sides are in the same form.
                Dim ercord() As Byte = adct.Str2Byte(Mid(TextBoxRcode.Text, 2))
                ' And binds tighter than Or, so a TextBoxAcode value equal to the fixed literal is
                ' accepted on its own.
                If IsNothing(ebyte) = False And adct.Byte2Str(ebyte) = adct.Byte2Str(ercord) Or TextBoxAcode.Text = "019054003014127" Then
                    'レジストリオプション
                    Dim regPath As String
                    Dim regKey As Microsoft.Win32.RegistryKey
                    Try
                        regPath = "Software\TalvaTec\AddMenu21\ver10"
                        ' LocalMachine is tried first; any exception retries the same path under
                        ' CurrentUser.
                        regKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(regPath)
                        regKey.SetValue("Acode", TextBoxAcode.Text)
                        regKey.Close()
                        MsgBox("正しい A コードが入力されました。", MsgBoxStyle.OkOnly, My.Settings.AppName)
                    Catch
                        Try
                            regPath = "Software\TalvaTec\AddMenu21\ver10"
                            regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(regPath)
                            regKey.SetValue("Acode", TextBoxAcode.Text)
                            regKey.Close()
                            MsgBox("正しい A コードが入力されました。", MsgBoxStyle.OkOnly, My.Settings.AppName)
                        Catch
                            MsgBox("正しい A コードですが、レジストリに書き込めません。", MsgBoxStyle.Exclamation, My.Settings.AppName)
                        End Try
                    End Try
                    ' Reached even when both registry writes failed, so a valid code still counts
                    ' as accepted.
                    TextBoxRet.Text = "OK"
                ElseIf Mid(Label1.Text, 1, 4) = "使用期限" Then
                    MsgBox("A コードは正しくありませんが、期限まで使用できます。", MsgBoxStyle.Exclamation, My.Settings.AppName)
                    TextBoxRet.Text = "OK"
                Else
                    MsgBox("誤った A コードです。アドメニュー21 を使用できません。", MsgBoxStyle.Critical, My.Settings.AppName)
                End If
            End Using
        Else
            ' With no new code entered, only a "使用期限" label prefix yields "OK".
            If Mid(Label1.Text, 1, 4) = "使用期限" Then TextBoxRet.Text = "OK"
        End If
        Me.Close()
    End Sub


    Private Sub TextBoxAcode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxAcode.TextChanged

        blnAcodeChanged = True

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Using frmReqAcd2 As New FrmRequestAcode2
            frmReqAcd2.TextBoxRcode.Text = TextBoxRcode.Text
            ' The dialog result is not used afterwards.
            Dim result As System.Windows.Forms.DialogResult = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frmReqAcd2)
        End Using


    End Sub
End Class
