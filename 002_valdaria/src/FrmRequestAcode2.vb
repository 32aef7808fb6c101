' Shows a license document in a rich-text box and builds a mail request from the dialog. The load
' handler reads a folder path from the registry helper and keeps it in strAddsLocation, which the
' toggle button reuses to swap between the license and privacy-policy RTF files. CheckBox1 enables
' OK, and CheckBox2 enables the contact panel and turns on field checks and a detailed mail body.
' OK hands a mailto URI to the system and then closes the dialog.
Option Compare Text

Imports System.IO
Imports IxveNia.SolneviaEditorInput.SolneviaMessage
Imports adds

Public Class FrmRequestAcode2

    ''' <summary>
    ''' Set once on load; if reading it fails, it stays unset and later RTF loads go to their own
    ''' Catch blocks.
    ''' </summary>
    Private strAddsLocation As String
    Private AcadReg As AcadRegistry = AcadRegistry.GetInstance

    Private Sub FrmRequestAcode2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            strAddsLocation = AcadReg.AddsLocation
            RichTextBox1.LoadFile(Path.Combine(strAddsLocation, "License.rtf"))
        Catch ex As Exception
            ErrMessage(ex, "「メールで Aコード を申請」ダイアログボックスでエラー")
        End Try

    End Sub

    ''' <summary>
    ''' The contact fields in Panel1 are checked and sent only while this box is ticked.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged

        If CheckBox2.Checked = True Then
            Panel1.Enabled = True
        Else
            Panel1.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' The caption names the document to show next, so it doubles as the toggle state; it is
    ''' changed only after a load succeeds, which keeps caption and content in step.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        If Button1.Text = "プライバシーポリシー" Then

            Try
                RichTextBox1.LoadFile(Path.Combine(strAddsLocation, "PrivacyPolicy.rtf"))
                Button1.Text = "使用許諾契約"
            Catch ex As Exception
                ErrMessage(ex, "使用許諾契約 でエラー")
            End Try

        Else

            Try
                RichTextBox1.LoadFile(Path.Combine(strAddsLocation, "License.rtf"))
                Button1.Text = "プライバシーポリシー"
            Catch ex As Exception
                ErrMessage(ex, "プライバシーポリシー でエラー")
            End Try

        End If

    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Dim strBody As String

        ' Fields are checked in order (serial, name, e-mail); the first blank one gets focus and
        ' the dialog stays open.
        If CheckBox2.Checked = True Then

            If TextBoxSno.Text = String.Empty Then
                MsgBox("シリアルNo が空白です", MsgBoxStyle.Exclamation)
                TextBoxSno.Focus()
                Exit Sub
            End If

            If TextBoxName.Text = String.Empty Then
                MsgBox("氏名 が空白です", MsgBoxStyle.Exclamation)
                TextBoxName.Focus()
                Exit Sub
            End If

            If TextBoxEmail.Text = String.Empty Then
                MsgBox("E-mail が空白です", MsgBoxStyle.Exclamation)
                TextBoxEmail.Focus()
                Exit Sub
            Else
                ' Only an "@" is required, so "a@b" passes.
                If InStr(TextBoxEmail.Text, "@") = 0 Then
                    MsgBox("E-mail を確認してください", MsgBoxStyle.Exclamation)
                    TextBoxEmail.Focus()
                    Exit Sub
                End If
            End If

        End If

        Try

            If CheckBox2.Checked = True Then
                ' Line breaks are written as percent-encoded CR LF (%0D%0A) because the text
                ' becomes part of a mailto URI; field values are inserted without encoding.
                strBody = "アドメニュー21 の 使用許諾契約に同意しAコードを申請します。%0D%0A%0D%0Aリクエストコード : " & TextBoxRcode.Text & _
                       "%0D%0AシリアルNo : " & TextBoxSno.Text & _
                       "%0D%0A郵便番号 : " & TextBoxZip.Text & _
                       "%0D%0A住所 : " & TextBoxAddress.Text & _
                       "%0D%0ATEL : " & TextBoxTel.Text & _
                       "%0D%0AFAX : " & TextBoxFax.Text & _
                       "%0D%0AE-mail : " & TextBoxEmail.Text & _
                       "%0D%0A会社名 : " & TextBoxC.Text & _
                       "%0D%0A部署名 : " & TextBoxG.Text & _
                       "%0D%0A氏名 : " & TextBoxName.Text

                ' Starting a mailto URI passes it to the default mail handler instead of sending
                ' mail directly.
                Process.Start("mailto:info@support.example?subject=アドメニュー21ver10 Aコード申請 RC = " & TextBoxRcode.Text & "&body=" & strBody)
            Else
                Process.Start("mailto:info@support.example?subject=アドメニュー21ver10 Aコード申請 RC = " & TextBoxRcode.Text)
            End If

        Catch ex As Exception
            ErrMessage(ex, "メールを作成 でエラー")
        Finally
            Me.Close()
        End Try

    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' OK stays usable only while this box is checked.
        If CheckBox1.Checked = True Then
            ButtonOK.Enabled = True
        Else
            ButtonOK.Enabled = False
        End If
    End Sub

End Class
