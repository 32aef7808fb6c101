' Registers a set of AutoCAD commands in the "Adds" group. Each one runs ProtectCheck and then
' hands a second command name to adds.Tools.SendCommand; that name is usually the registered name
' with the S of ADDS removed. None of these methods draws or edits anything itself, so the
' forwarded string is the only link between a visible command and the work it starts. Every method
' keeps the same order: the check first, the forward only when the check does not return False,
' and any exception reported through SolneviaMessage.ErrMessage instead of being passed back to
' AutoCAD. The file makes no string comparisons, so Option Compare Text has no effect on the code
' shown.
Option Compare Text

#Region " Imports "

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Imports SolneviaEditorInput = IxveNia.SolneviaEditorInput
Imports AeckDatabase = IxveNia.AeckDatabase

#End Region

Namespace Valdaria

    Partial Public Class CommandClass

        ''' <summary>
        ''' 面積文字作図
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_AREATXT", CommandFlags.Modal)> _
        Public Sub ADDS_AREATXT()
            ' ProtectCheck is the first call. When it returns False, the command ends with no
            ' message and nothing is forwarded. If ProtectCheck itself throws, the handlers below
            ' report the failure under this command's name.
            Try
                If ProtectCheck() = False Then Exit Sub
                ' ADDS_AREATXT forwards ADD_AREATXT. The forwarded string and the error text are
                ' the only parts that change from one wrapper to the next.
                adds.Tools.SendCommand("ADD_AREATXT")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' The AutoCAD runtime exception must be caught before System.Exception because it
                ' derives from it. In the reverse order this clause could never run. The exception
                ' object is passed on, so ErrMessage receives its details along with the fixed
                ' text.
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_AREATXT コマンドでエラー")
            Catch ex As System.Exception
                ' Any other exception is reported with the fixed text only, and its details are
                ' dropped. Nothing is rethrown, so from AutoCAD's side the command simply ends.
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_AREATXT コマンドでエラー")
            Finally
            End Try
        End Sub

        ''' <summary>
        ''' 矢印作図
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_ARROW", CommandFlags.Modal)> _
        Public Sub ADDS_ARROW()
            Try
                If ProtectCheck() = False Then Exit Sub
                ' ADDS_ARROW forwards ADD_ARROW, following the same drop-the-S mapping as the
                ' other wrappers.
                adds.Tools.SendCommand("ADD_ARROW")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' The message text repeats the registered command name so the user can tell which
                ' wrapper failed. Keep it in step if the command is renamed.
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_ARROW コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_ARROW コマンドでエラー")
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' 方位表示
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_AZIMUTH", CommandFlags.Modal)> _
        Public Sub ADDS_AZIMUTH()
            Try
                If ProtectCheck() = False Then Exit Sub
                ' This line runs only when ProtectCheck passed, because the Exit Sub above skips
                ' it otherwise. ADDS_AZIMUTH forwards ADD_AZIMUTH.
                adds.Tools.SendCommand("ADD_AZIMUTH")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_AZIMUTH コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_AZIMUTH コマンドでエラー")
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' 四角ブロック
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_BLOCKA", CommandFlags.Modal)> _
        Public Sub ADDS_BLOCKA()
            ' The CommandMethod attribute sets the group "Adds" and the name ADDS_BLOCKA on its
            ' own. Renaming the registered command does not change the string sent below, and
            ' renaming that string does not change the command.
            Try
                If ProtectCheck() = False Then Exit Sub
                ' ADDS_BLOCKA forwards ADD_BLOCKA.
                adds.Tools.SendCommand("ADD_BLOCKA")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_BLOCKA コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_BLOCKA コマンドでエラー")
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' U型ブロック
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_BLOCKU", CommandFlags.Modal)> _
        Public Sub ADDS_BLOCKU()
            Try
                If ProtectCheck() = False Then Exit Sub
                ' The forwarded literal is written ADD_BlockU in mixed case and is passed exactly
                ' as written. Option Compare Text governs only comparisons made in this file, not
                ' the text handed to SendCommand.
                adds.Tools.SendCommand("ADD_BlockU")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_BLOCKU コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_BLOCKU コマンドでエラー")
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' 境界延長，アンパサンド(&)を有効化
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_TRMEXT", CommandFlags.Modal)> _
        Public Sub ADDS_TRMEXT()
            ' The method is registered with CommandFlags.Modal, so AutoCAD will not start it
            ' transparently while another command is active. The same flag is on every command in
            ' this file.
            Try
                If ProtectCheck() = False Then Exit Sub
                ' ADDS_TRMEXT forwards ADD_TRMEXT.
                adds.Tools.SendCommand("ADD_TRMEXT")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_TRMEXT コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_TRMEXT コマンドでエラー")
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' 中心線作図(クロスライン)
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_CLINE", CommandFlags.Modal)> _
        Public Sub ADDS_CLINE()
            Try
                If ProtectCheck() = False Then Exit Sub
                ' ADDS_CLINE forwards ADD_CLINE.
                adds.Tools.SendCommand("ADD_CLINE")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_CLINE コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_CLINE コマンドでエラー")
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' 角度寸法文字の平行移動
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_COPYA", CommandFlags.Modal)> _
        Public Sub ADDS_COPYA()
            Try
                If ProtectCheck() = False Then Exit Sub
                ' ADDS_COPYA forwards ADD_COPYA.
                adds.Tools.SendCommand("ADD_COPYA")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_COPYA コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_COPYA コマンドでエラー")
            Finally

            End Try
        End Sub
        ''' <summary>
        ''' 角度寸法設定
        ''' </summary>
        <CommandMethod("Adds", "ADDS_DIMARC", CommandFlags.Modal)> _
        Public Sub ADDS_DIMARC()
            Try
                If ProtectCheck() = False Then Exit Sub
                ' This literal is also in mixed case, Add_dimarc, unlike the upper-case names
                ' nearby. It is sent unchanged, the same as ADD_BlockU above.
                adds.Tools.SendCommand("Add_dimarc")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' The error text uses the registered upper-case name ADDS_DIMARC, not the
                ' forwarded Add_dimarc, so messages always name the command the user typed.
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_DIMARC コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_DIMARC コマンドでエラー")
            Finally

            End Try
        End Sub
        ''' <summary>
        ''' DIMALL
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_DIMALL", CommandFlags.Modal)> _
        Public Sub ADDS_DIMALL()
            Try
                If ProtectCheck() = False Then Exit Sub
                ' ADDS_DIMALL forwards ADD_DIMALL.
                adds.Tools.SendCommand("ADD_DIMALL")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_DIMALL コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_DIMALL コマンドでエラー")
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' DIMATOTAL
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_DIMATOTAL", CommandFlags.Modal)> _
        Public Sub ADDS_DIMATOTAL()
            Try
                If ProtectCheck() = False Then Exit Sub
                ' ADDS_DIMATOTAL forwards ADD_DIMATOTAL.
                adds.Tools.SendCommand("ADD_DIMATOTAL")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_DIMATOTAL コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_DIMATOTAL コマンドでエラー")
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' 寸法文字のドット変更
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_DIMDOT", CommandFlags.Modal)> _
        Public Sub ADDS_DIMDOT()
            Try
                If ProtectCheck() = False Then Exit Sub
                ' ADDS_DIMDOT forwards ADD_DIMDOT.
                adds.Tools.SendCommand("ADD_DIMDOT")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_DIMDOT コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_DIMDOT コマンドでエラー")
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' ダラ寸法修正
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_DIMLF", CommandFlags.Modal)> _
        Public Sub ADDS_DIMLF()
            ' This wrapper and the dimension wrappers after it differ only in the two literals.
            ' Adding another command means copying the block and changing the attribute name, the
            ' forwarded name and both message strings together.
            Try
                If ProtectCheck() = False Then Exit Sub
                ' ADDS_DIMLF forwards ADD_DIMLF.
                adds.Tools.SendCommand("ADD_DIMLF")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_DIMLF コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_DIMLF コマンドでエラー")
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' 寸法文字の回転
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_DIMRG", CommandFlags.Modal)> _
        Public Sub ADDS_DIMRG()
            Try
                If ProtectCheck() = False Then Exit Sub
                ' ADDS_DIMRG forwards ADD_DIMRG.
                adds.Tools.SendCommand("ADD_DIMRG")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_DIMRG コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_DIMRG コマンドでエラー")
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' ダラ寸法(垂直)
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_DIMUPLF", CommandFlags.Modal)> _
        Public Sub ADDS_DIMUPLF()
            Try
                If ProtectCheck() = False Then Exit Sub
                ' ADDS_DIMUPLF forwards ADD_DIMUPLF.
                adds.Tools.SendCommand("ADD_DIMUPLF")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_DIMUPLF コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_DIMUPLF コマンドでエラー")
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' 引き出し寸法角度0-偶数端ダラ寸法
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_DIMUPRG", CommandFlags.Modal)> _
        Public Sub ADDS_DIMUPRG()
            Try
                If ProtectCheck() = False Then Exit Sub
                ' ADDS_DIMUPRG forwards ADD_DIMUPRG.
                adds.Tools.SendCommand("ADD_DIMUPRG")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_DIMUPRG コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_DIMUPRG コマンドでエラー")
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' DIMDWLF
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_DIMDWLF", CommandFlags.Modal)> _
        Public Sub ADDS_DIMDWLF()
            Try
                If ProtectCheck() = False Then Exit Sub
                ' ADDS_DIMDWLF forwards ADD_DIMDWLF.
                adds.Tools.SendCommand("ADD_DIMDWLF")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_DIMDWLF コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_DIMDWLF コマンドでエラー")
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' DIMDWRG
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_DIMDWRG", CommandFlags.Modal)> _
        Public Sub ADDS_DIMDWRG()
            Try
                If ProtectCheck() = False Then Exit Sub
                ' ADDS_DIMDWRG forwards ADD_DIMDWRG.
                adds.Tools.SendCommand("ADD_DIMDWRG")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_DIMDWRG コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_DIMDWRG コマンドでエラー")
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' 寸法矢印の','反転
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_DIMFLIPARROW", CommandFlags.Modal)> _
        Public Sub ADDS_DIMFLIPARROW()
            Try
                If ProtectCheck() = False Then Exit Sub
                ' ADDS_DIMFLIPARROW forwards ADD_DIMFLIPARROW.
                adds.Tools.SendCommand("ADD_DIMFLIPARROW")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' The runtime-exception branch is the only path that passes the exception object.
                ' The System.Exception branch below reports the same text without it.
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_DIMFLIPARROW コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_DIMFLIPARROW コマンドでエラー")
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' DIMHOM
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_DIMHOM", CommandFlags.Modal)> _
        Public Sub ADDS_DIMHOM()
            Try
                If ProtectCheck() = False Then Exit Sub
                ' ADDS_DIMHOM forwards ADD_DIMHOM.
                adds.Tools.SendCommand("ADD_DIMHOM")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_DIMHOM コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_DIMHOM コマンドでエラー")
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' 寸法文字変更
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_DIML1", CommandFlags.Modal)> _
        Public Sub ADDS_DIML1()
            Try
                If ProtectCheck() = False Then Exit Sub
                ' ADDS_DIML1 forwards ADD_DIML1.
                adds.Tools.SendCommand("ADD_DIML1")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_DIML1 コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_DIML1 コマンドでエラー")
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' 水平寸法文字変更
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_DIMLA1", CommandFlags.Modal)> _
        Public Sub ADDS_DIMLA1()
            Try
                If ProtectCheck() = False Then Exit Sub
                ' ADDS_DIMLA1 forwards ADD_DIMLA1.
                adds.Tools.SendCommand("ADD_DIMLA1")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_DIMLA1 コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_DIMLA1 コマンドでエラー")
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' 寸法文字水平に回転
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_QDIMH", CommandFlags.Modal)> _
        Public Sub ADDS_QDIMH()
            Try
                If ProtectCheck() = False Then Exit Sub
                ' ADDS_QDIMH forwards ADD_QDIMH.
                adds.Tools.SendCommand("ADD_QDIMH")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_QDIMH コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_QDIMH コマンドでエラー")
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' 寸法文字垂直に回転
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_QDIMV", CommandFlags.Modal)> _
        Public Sub ADDS_QDIMV()
            Try
                If ProtectCheck() = False Then Exit Sub
                ' ADDS_QDIMV forwards ADD_QDIMV.
                adds.Tools.SendCommand("ADD_QDIMV")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_QDIMV コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_QDIMV コマンドでエラー")
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' 文字列平行移動
        ''' </summary>
        ''' <remarks></remarks>
        <CommandMethod("Adds", "ADDS_DIMT", CommandFlags.Modal)> _
        Public Sub ADDS_DIMT()
            ' The last wrapper keeps the same shape: check, forward, two catch clauses and an
            ' empty Finally, so there is no cleanup after either success or failure.
            Try
                If ProtectCheck() = False Then Exit Sub
                ' ADDS_DIMT forwards ADD_DIMT.
                adds.Tools.SendCommand("ADD_DIMT")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' As with every wrapper here, the failure is shown to the user and not rethrown.
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "ADDS_DIMT コマンドでエラー")
            Catch ex As System.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_DIMT コマンドでエラー")
            Finally

            End Try
        End Sub

    End Class

End Namespace
