' Registers AutoCAD commands in the Adds group, each a thin entry point that first calls
' ProtectCheck and returns without doing anything when it reports False. Past that gate, a command
' does one of two things. It either hands a fixed name to SendCommand, mapping ADDS_X to ADD_X or
' ADDS_TATEGUn to Add_Tegun. Or it builds one of the forms FrmStamp, FrmStampML or FrmSteel,
' presets a radio option, tab or text box, and shows it modally through
' Application.ShowModalDialog. Every method uses the same handler pair, so exceptions raised in
' its body are reported through SolneviaMessage.ErrMessage. Option Compare Text makes string
' comparisons with = or Like in this file case-insensitive.
Option Compare Text

Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports IxveNia.SolneviaEditorInput
Imports IxveNia.SolneviaEditorInput.Common
Imports IxveNia.AeckGeometry
Imports IxveNia.AeckGeometry.Common
Imports IxveNia.AeckPallet.Pallet
Imports IxveNia.Aeck_BiminaGraphics
Imports adds.geometry
Imports adds.Tools
Imports adds180


Namespace Valdaria
Partial Public Class CommandClass

    ''' <summary>
    ''' Registered under group "Adds" with the global name ADDS_LHOLE; CommandFlags.Modal means
    ''' AutoCAD runs it only when no other command is active, never transparently inside one.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_LHOLE", CommandFlags.Modal)> _
    Public Sub ADDS_LHOLE()
        Try

            ' ProtectCheck is the only gate. On False the Exit Sub leaves before SendCommand, and
            ' no message is shown from here.
            If ProtectCheck() = False Then
                Exit Sub
            End If

            'コマンドの起動
            SendCommand("ADD_LHOLE")


        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' The AutoCAD handler must stay above the System.Exception handler, because
            ' Autodesk.AutoCAD.Runtime.Exception derives from System.Exception and VB picks the
            ' first matching Catch; swapped, this branch would never run.
            SolneviaMessage.ErrMessage(ex, "ADDS_LHOLE コマンドでエラー")
        Catch ex As System.Exception
            ' This overload receives only the text, so the caught exception object is not passed
            ' on to ErrMessage in this branch.
            SolneviaMessage.ErrMessage("ADDS_LHOLE コマンドでエラー")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Same gate and handling as ADDS_LHOLE; only the name given to SendCommand differs,
    ''' ADD_LHOLE2.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_LHOLE2", CommandFlags.Modal)> _
    Public Sub ADDS_LHOLE2()
        Try

            If ProtectCheck() = False Then
                Exit Sub
            End If

            'コマンドの起動
            SendCommand("ADD_LHOLE2")

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_LHOLE2 コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_LHOLE2 コマンドでエラー")
        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Forwards ADD_LHOLEC; a failure inside SendCommand is caught by the handlers below, like in
    ''' the other forwarding commands.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_LHOLEC", CommandFlags.Modal)> _
    Public Sub ADDS_LHOLEC()
        Try

            If ProtectCheck() = False Then
                Exit Sub
            End If

            'コマンドの起動
            SendCommand("ADD_LHOLEC")

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_LHOLEC コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_LHOLEC コマンドでエラー")
        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Forwards ADD_LINE after the ProtectCheck gate.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_LINE", CommandFlags.Modal)> _
    Public Sub ADDS_LINE()
        Try

            If ProtectCheck() = False Then
                Exit Sub
            End If

            'コマンドの起動
            SendCommand("ADD_LINE")

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_LINE コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_LINE コマンドでエラー")
        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Forwards ADD_PCUT after the ProtectCheck gate.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_PCUT", CommandFlags.Modal)> _
    Public Sub ADDS_PCUT()
        Try

            If ProtectCheck() = False Then
                Exit Sub
            End If

            'コマンドの起動
            SendCommand("ADD_PCUT")

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_PCUT コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_PCUT コマンドでエラー")
        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Forwards ADD_PERLINES after the ProtectCheck gate.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_PERLINES", CommandFlags.Modal)> _
    Public Sub ADDS_PERLINES()
        Try

            If ProtectCheck() = False Then
                Exit Sub
            End If

            'コマンドの起動
            SendCommand("ADD_PERLINES")

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_PERLINES コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_PERLINES コマンドでエラー")
        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Forwards ADD_SECTION after the ProtectCheck gate.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_SECTION", CommandFlags.Modal)> _
    Public Sub ADDS_SECTION()
        Try

            If ProtectCheck() = False Then
                Exit Sub
            End If

            'コマンドの起動
            SendCommand("ADD_SECTION")

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_SECTION コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_SECTION コマンドでエラー")
        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Opens the stamp form with its TypeDrawing option preselected; ADDS_STAMP2 and ADDS_STAMP3
    ''' open the same form with TypeKentiku and TypeUser instead.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_STAMP1", CommandFlags.Modal)> _
    Public Sub ADDS_STAMP1()
        Try

            If ProtectCheck() = False Then
                Exit Sub
            End If


            'ここから処理

            Dim result As DialogResult = System.Windows.Forms.DialogResult.Abort
            ' Using guarantees the form is disposed once ShowModalDialog returns or throws, so
            ' each run builds a fresh form with no state kept from the previous one.
            Using dialog As New FrmStamp
                ' The option is set before the form is shown, so the dialog opens with it already
                ' checked; setting it after ShowModalDialog would only touch a closed form.
                dialog.TypeDrawing.Checked = True
                ' ShowModalDialog blocks this command until the dialog closes and parents it to
                ' the AutoCAD main window.
                result = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(dialog)
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_STAMP1 コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_STAMP1 コマンドでエラー")
        Finally

        End Try


    End Sub
    ''' <summary>
    ''' Same as ADDS_STAMP1 except the preselected option is TypeKentiku.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_STAMP2", CommandFlags.Modal)> _
    Public Sub ADDS_STAMP2()
        Try

            If ProtectCheck() = False Then
                Exit Sub
            End If


            'ここから処理

            Dim result As DialogResult = System.Windows.Forms.DialogResult.Abort
            Using dialog As New FrmStamp
                ' Checking this option before display is the only thing that distinguishes
                ' ADDS_STAMP2 from ADDS_STAMP1 and ADDS_STAMP3.
                dialog.TypeKentiku.Checked = True
                result = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(dialog)
            End Using


        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_STAMP2 コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_STAMP2 コマンドでエラー")
        Finally

        End Try


    End Sub
    ''' <summary>
    ''' Same as ADDS_STAMP1 except the preselected option is TypeUser.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_STAMP3", CommandFlags.Modal)> _
    Public Sub ADDS_STAMP3()
        Try

            If ProtectCheck() = False Then
                Exit Sub
            End If


            'ここから処理

            Dim result As DialogResult = System.Windows.Forms.DialogResult.Abort
            Using dialog As New FrmStamp
                dialog.TypeUser.Checked = True
                result = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(dialog)
            End Using


        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_STAMP3 コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_STAMP3 コマンドでエラー")
        Finally

        End Try


    End Sub

    ''' <summary>
    ''' Uses FrmStampML rather than FrmStamp, with TypeUser preset like ADDS_STAMP3.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_STAMPML", CommandFlags.Modal)> _
    Public Sub ADDS_STAMPML()
        Try

            If ProtectCheck() = False Then
                Exit Sub
            End If


            'ここから処理

            Dim result As DialogResult = System.Windows.Forms.DialogResult.Abort
            Using dialog As New FrmStampML
                dialog.TypeUser.Checked = True
                result = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(dialog)
            End Using


        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_STAMPML コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_STAMPML コマンドでエラー")
        Finally

        End Try


    End Sub



    ''' <summary>
    ''' Opens the steel form on tab index 0 with no other presets.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_STLHA", CommandFlags.Modal)> _
    Public Sub ADDS_STLHA()
        Try

            If ProtectCheck() = False Then
                Exit Sub
            End If


            'ここから処理

            Dim result As DialogResult = System.Windows.Forms.DialogResult.Abort
            Using frmStl As New FrmSteel

                ' SelectTab takes a zero-based index. Indexes 0 to 3 are used across the steel
                ' commands, and an index past the last tab throws ArgumentOutOfRangeException,
                ' which the System.Exception handler reports.
                frmStl.TabControl1.SelectTab(0)

                result = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frmStl)

            End Using


        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_STLHA コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_STLHA コマンドでエラー")
        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Opens the same tab 0 as ADDS_STLHA; the only difference is the rotation text preset below.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_STLHB", CommandFlags.Modal)> _
    Public Sub ADDS_STLHB()
        Try

            If ProtectCheck() = False Then
                Exit Sub
            End If


            'ここから処理

            Dim result As DialogResult = System.Windows.Forms.DialogResult.Abort
            Using frmStl As New FrmSteel

                frmStl.TabControl1.SelectTab(0)

                ' The rotation is preset as the string "90", not a number, so the form sees it
                ' exactly as if the user had typed 90 into the box.
                frmStl.TextBoxRotate.Text = "90"

                result = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frmStl)

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_STLHB コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_STLHB コマンドでエラー")
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Opens the steel form on tab index 1, the second tab.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_STLP", CommandFlags.Modal)> _
    Public Sub ADDS_STLP()
        Try

            If ProtectCheck() = False Then
                Exit Sub
            End If

            Dim result As DialogResult = System.Windows.Forms.DialogResult.Abort
            Using frmStl As New FrmSteel

                frmStl.TabControl1.SelectTab(1)

                result = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frmStl)

            End Using


        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_STLP コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_STLP コマンドでエラー")
        Finally

        End Try


    End Sub

    ''' <summary>
    ''' Opens the steel form on tab index 2, the third tab.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_STLL", CommandFlags.Modal)> _
    Public Sub ADDS_STLL()
        Try

            If ProtectCheck() = False Then
                Exit Sub
            End If

            Dim result As DialogResult = System.Windows.Forms.DialogResult.Abort

            Using frm As New FrmSteel

                frm.TabControl1.SelectTab(2)

                result = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)

            End Using


        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_STLL コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_STLL コマンドでエラー")
        Finally

        End Try


    End Sub
    ''' <summary>
    ''' Opens the steel form on tab index 3, the fourth tab and the highest index any command here
    ''' selects, so FrmSteel.TabControl1 needs at least four tabs.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_STLM", CommandFlags.Modal)> _
    Public Sub ADDS_STLM()
        Try

            If ProtectCheck() = False Then
                Exit Sub
            End If



            'ここから処理

            Dim result As DialogResult = System.Windows.Forms.DialogResult.Abort
            Using frm As New FrmSteel

                frm.TabControl1.SelectTab(3)

                result = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_STLM コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_STLM コマンドでエラー")
        Finally

        End Try


    End Sub

    ''' <summary>
    ''' Forwards ADD_DITXT after the ProtectCheck gate.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_DITXT", CommandFlags.Modal)> _
    Public Sub ADDS_DITXT()
        Try

            If ProtectCheck() = False Then
                Exit Sub
            End If

            'コマンドの起動
            SendCommand("ADD_DITXT")


        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_DITXT コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_DITXT コマンドでエラー")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' First of seven commands ADDS_TATEGU1 to ADDS_TATEGU7 that are identical apart from the
    ''' number in the name they forward.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_TATEGU1", CommandFlags.Modal)> _
    Public Sub ADDS_TATEGU1()
        Try

            If ProtectCheck() = False Then
                Exit Sub
            End If


            ' Passed in mixed case, Add_Tategu1, unlike the upper-case ADD_ names used by the
            ' other forwarding commands.
            SendCommand("Add_Tategu1")

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_TATEGU1 コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_TATEGU1 コマンドでエラー")
        Finally

        End Try


    End Sub

    ''' <summary>
    ''' Forwards Add_Tategu2 after the ProtectCheck gate.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_TATEGU2", CommandFlags.Modal)> _
    Public Sub ADDS_TATEGU2()
        Try

            If ProtectCheck() = False Then
                Exit Sub
            End If

            SendCommand("Add_Tategu2")

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_TATEGU2 コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_TATEGU2 コマンドでエラー")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Forwards Add_Tategu3 after the ProtectCheck gate.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_TATEGU3", CommandFlags.Modal)> _
    Public Sub ADDS_TATEGU3()
        Try

            If ProtectCheck() = False Then
                Exit Sub
            End If


            SendCommand("Add_Tategu3")

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_TATEGU3 コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_TATEGU3 コマンドでエラー")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Forwards Add_Tategu4 after the ProtectCheck gate.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_TATEGU4", CommandFlags.Modal)> _
    Public Sub ADDS_TATEGU4()
        Try

            If ProtectCheck() = False Then
                Exit Sub
            End If


            SendCommand("Add_Tategu4")


        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_TATEGU4 コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_TATEGU4 コマンドでエラー")
        Finally

        End Try


    End Sub
    ''' <summary>
    ''' Forwards Add_Tategu5 after the ProtectCheck gate.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_TATEGU5", CommandFlags.Modal)> _
    Public Sub ADDS_TATEGU5()
        Try

            If ProtectCheck() = False Then
                Exit Sub
            End If


            SendCommand("Add_Tategu5")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_TATEGU5 コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_TATEGU5 コマンドでエラー")
        Finally

        End Try


    End Sub
    ''' <summary>
    ''' Forwards Add_Tategu6 after the ProtectCheck gate.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_TATEGU6", CommandFlags.Modal)> _
    Public Sub ADDS_TATEGU6()
        Try

            If ProtectCheck() = False Then
                Exit Sub
            End If


            SendCommand("Add_Tategu6")

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_TATEGU6 コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_TATEGU6 コマンドでエラー")
        Finally

        End Try


    End Sub
    ''' <summary>
    ''' Forwards Add_Tategu7 after the ProtectCheck gate.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_TATEGU7", CommandFlags.Modal)> _
    Public Sub ADDS_TATEGU7()
        Try

            If ProtectCheck() = False Then
                Exit Sub
            End If


            SendCommand("Add_Tategu7")

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' The text here starts with a space and has no space before コマンド, unlike the other
            ' messages.
            SolneviaMessage.ErrMessage(ex, " ADDS_TATEGU7コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage(" ADDS_TATEGU7コマンドでエラー")
        Finally

        End Try


    End Sub

End Class

End Namespace
