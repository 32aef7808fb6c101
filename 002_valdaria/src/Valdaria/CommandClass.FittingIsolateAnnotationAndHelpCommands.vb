' Registers AutoCAD commands under the Adds and ADDS groups; each one first runs the protection
' check and does its work only when that check returns True, and otherwise ends with no message.
' Most commands forward a fixed command name to adds.Tools.SendCommand. The isolate commands call
' IsolateView and refresh the AppPane only on success, the text commands call FandR and report a
' count, and the rest open dialogs or a help PDF. Every command except AECK_LINE wraps its body in
' the same two catches: AutoCAD runtime errors are reported with the exception, and any other
' error is reported with a message only.
Imports System
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports IxveNia.SolneviaLibrary
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.AeckMenuItems
Imports IxveNia.SolneviaEditorInput
Imports valdaria.valdaria.Tools
Imports System.Diagnostics
Imports Autodesk.Windows
Imports adds
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application

Namespace Valdaria

    Partial Public Class CommandClass


#Region "タテグ８"
        ''' <summary>
        ''' CommandFlags.Modal lets the command start only when no other command is active. The body
        ''' only passes the name Add_Tategu8 to adds.Tools.SendCommand, so what actually happens is
        ''' decided by that command, not here.
        ''' </summary>
        <CommandMethod("Adds", "ADDS_TATEGU8", CommandFlags.Modal)> _
         Public Sub ADDS_TATEGU8()

            Try

                ' ProtectCheck builds a new checker on every call; when it returns False the
                ' command ends quietly, with no error shown.
                If ProtectCheck() = True Then
                    Call adds.Tools.SendCommand("Add_Tategu8")
                End If

            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                ' Autodesk.AutoCAD.Runtime.Exception derives from System.Exception, so this
                ' handler must stay first. If the two were swapped, the general handler would take
                ' every error and the exception would no longer reach ErrMessage.
                SolneviaMessage.ErrMessage(Ex, "ADDS_TATEGU8 コマンドでエラー")
            Catch Ex As System.Exception
                ' Only the text is shown here; the caught exception is not passed on, so its
                ' details are not reported.
                SolneviaMessage.ErrMessage("ADDS_TATEGU8 コマンドでエラー")
            End Try

        End Sub
#End Region
#Region "タテグ９"
        ''' <summary>
        ''' Same guarded forwarding as ADDS_TATEGU8, with the name Add_Tategu9.
        ''' </summary>
        <CommandMethod("Adds", "ADDS_TATEGU9", CommandFlags.Modal)> _
  Public Sub ADDS_TATEGU9()

            Try

                If ProtectCheck() = True Then
                    Call adds.Tools.SendCommand("Add_Tategu9")
                End If

            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(Ex, "ADDS_TATEGU9 コマンドでエラー")
            Catch Ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_TATEGU9 コマンドでエラー")
            End Try

        End Sub
#End Region
#Region "タテグ１０"
        ''' <summary>
        ''' Same guarded forwarding as ADDS_TATEGU8, with the name Add_Tategu10.
        ''' </summary>
        <CommandMethod("Adds", "ADDS_TATEGU10", CommandFlags.Modal)> _
  Public Sub ADDS_TATEGU10()

            Try

                If ProtectCheck() = True Then
                    Call adds.Tools.SendCommand("Add_Tategu10")
                End If

            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(Ex, "ADDS_TATEGU10 コマンドでエラー")
            Catch Ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_TATEGU10 コマンドでエラー")
            End Try

        End Sub
#End Region
#Region " 窓１"
        ''' <summary>
        ''' The window and door commands forward names spelled with the ADD_ prefix, while the
        ''' fitting commands above use Add_. Each string is passed exactly as written.
        ''' </summary>
        <CommandMethod("Adds", "ADDS_Window1", CommandFlags.Modal)> _
        Public Sub ADDS_Window1()

            Try

                If ProtectCheck() = True Then
                    Call adds.Tools.SendCommand("ADD_Window1")

                End If

            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(Ex, "ADDS_Window1 コマンドでエラー")
            Catch Ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_Window1 コマンドでエラー")
            End Try

        End Sub
#End Region
#Region " 窓２"
        ''' <summary>
        ''' Same pattern as ADDS_Window1, forwarding ADD_Window2.
        ''' </summary>
        <CommandMethod("Adds", "ADDS_Window2", CommandFlags.Modal)> _
    Public Sub ADDS_Window2()

            Try

                If ProtectCheck() = True Then
                    Call adds.Tools.SendCommand("ADD_Window2")

                End If

            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(Ex, "ADDS_Window2 コマンドでエラー")
            Catch Ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_Window2 コマンドでエラー")
            End Try

        End Sub
#End Region
#Region " 窓Ｅ"
        ''' <summary>
        ''' Same pattern as ADDS_Window1, forwarding ADD_WindowE.
        ''' </summary>
        <CommandMethod("Adds", "ADDS_WindowE", CommandFlags.Modal)> _
    Public Sub ADDS_WindowE()

            Try

                If ProtectCheck() = True Then
                    Call adds.Tools.SendCommand("ADD_WindowE")

                End If

            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(Ex, "ADDS_WindowE コマンドでエラー")
            Catch Ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_WindowE コマンドでエラー")
            End Try

        End Sub
#End Region
#Region " ドア"
        ''' <summary>
        ''' Same pattern, forwarding ADD_Door.
        ''' </summary>
        <CommandMethod("Adds", "ADDS_Door", CommandFlags.Modal)> _
   Public Sub ADDS_Door()

            Try

                If ProtectCheck() = True Then
                    Call adds.Tools.SendCommand("ADD_Door")

                End If

            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(Ex, "ADDS_Door コマンドでエラー")
            Catch Ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_Door コマンドでエラー")
            End Try

        End Sub
#End Region
#Region " ドア２"
        ''' <summary>
        ''' Same pattern, forwarding ADD_DoorE.
        ''' </summary>
        <CommandMethod("Adds", "ADDS_DoorE", CommandFlags.Modal)> _
   Public Sub ADDS_DoorE()

            Try

                If ProtectCheck() = True Then
                    Call adds.Tools.SendCommand("ADD_DoorE")

                End If

            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(Ex, "ADDS_DoorE コマンドでエラー")
            Catch Ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_DoorE コマンドでエラー")
            End Try

        End Sub
#End Region
#Region " Open"
        ''' <summary>
        ''' Same pattern, forwarding ADD_Open.
        ''' </summary>
        <CommandMethod("Adds", "ADDS_Open", CommandFlags.Modal)> _
        Public Sub ADDS_Open()

            Try

                If ProtectCheck() = True Then
                    Call adds.Tools.SendCommand("ADD_Open")

                End If

            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(Ex, "ADDS_Open コマンドでエラー")
            Catch Ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_Open コマンドでエラー")
            End Try

        End Sub
#End Region
#Region " GL"
        ''' <summary>
        ''' Same pattern, forwarding ADD_GL.
        ''' </summary>
        <CommandMethod("Adds", "ADDS_GL", CommandFlags.Modal)> _
    Public Sub ADDS_GL()

            Try

                If ProtectCheck() = True Then
                    Call adds.Tools.SendCommand("ADD_GL")

                End If

            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(Ex, "ADDS_GL コマンドでエラー")
            Catch Ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_GL コマンドでエラー")
            End Try

        End Sub
#End Region
#Region " がれき"
        ''' <summary>
        ''' Same pattern, forwarding ADD_Rubble.
        ''' </summary>
        <CommandMethod("Adds", "ADDS_Rubble", CommandFlags.Modal)> _
Public Sub ADDS_Rubble()

            Try

                If ProtectCheck() = True Then
                    Call adds.Tools.SendCommand("ADD_Rubble")

                End If

            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(Ex, "ADDS_Rubble コマンドでエラー")
            Catch Ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_Rubble コマンドでエラー")
            End Try

        End Sub
#End Region
#Region " Isolate"
        <CommandMethod("Adds", "ADDS_IsolateObjects", CommandFlags.Modal)> _
Public Sub ADDS_IsolateObjects()

            Try

                If ProtectCheck() = True Then
                    ' AddsIsolateObjects reports its outcome as a Boolean rather than by throwing.
                    ' The pane is refreshed only on True, so after a False result the pane is left
                    ' as it was and the error message is shown instead.
                    If IsolateView.AddsIsolateObjects() Then
                        ' The pane is fetched through GetInstance rather than created here, then
                        ' refreshed so it reflects the changed visibility.
                        Dim pane As AppPane = AppPane.GetInstance
                        pane.Refresh()
                    Else
                        SolneviaMessage.ErrMessage("ADDS_IsolateObjects コマンドでエラー")
                    End If

                End If


            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(Ex, "ADDS_IsolateObjects コマンドでエラー")
            Catch Ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_IsolateObjects コマンドでエラー")
            End Try

        End Sub

        <CommandMethod("Adds", "ADDS_HideObjects", CommandFlags.Modal)> _
Public Sub ADDS_HideObjects()

            Try


                If ProtectCheck() = True Then
                    ' Same success check and pane refresh as the isolate command, but for hiding
                    ' the objects.
                    If IsolateView.AddsHideObjects() Then
                        Dim pane As AppPane = AppPane.GetInstance
                        pane.Refresh()
                    Else
                        SolneviaMessage.ErrMessage("ADDS_HideObjects コマンドでエラー")
                    End If

                End If

            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(Ex, "ADDS_HideObjects コマンドでエラー")
            Catch Ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_HideObjects コマンドでエラー")
            End Try

        End Sub

        <CommandMethod("Adds", "ADDS_UnIsolateObjects", CommandFlags.Modal)> _
Public Sub ADDS_UnIsolateObjects()

            Try

                If ProtectCheck() = True Then
                    ' Same success check and pane refresh, this time after the isolation is
                    ' removed.
                    If IsolateView.AddsUnIsolateObjects() Then
                        Dim pane As AppPane = AppPane.GetInstance
                        pane.Refresh()
                    Else
                        SolneviaMessage.ErrMessage("ADDS_UnIsolateObjects コマンドでエラー")
                    End If

                End If

            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(Ex, "ADDS_UnIsolateObjects コマンドでエラー")
            Catch Ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_UnIsolateObjects コマンドでエラー")
            End Try

        End Sub
#End Region
#Region " change anno"
        <CommandMethod("Adds", "Adds_ChangeAnno", CommandFlags.Modal)> _
        Public Sub Adds_ChangeAnno()
            Try
                If ProtectCheck() = True Then
                    ' No return value from AddsChangeAnno is checked here; only exceptions reach
                    ' the user, through the handlers below.
                    ChangeAnno.AddsChangeAnno()
                End If
            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(Ex, "Adds_ChangeAnno コマンドでエラー")
            Catch Ex As System.Exception
                SolneviaMessage.ErrMessage("Adds_ChangeAnno コマンドでエラー")
            End Try
        End Sub
#End Region
#Region " help"
        <CommandMethod("Adds", "ADDS_Help", CommandFlags.Modal)> _
                Public Sub ADDS_Help()

            Try


                If ProtectCheck() = True Then

                    Dim AddsPdf As String
                    Dim myProc As System.Diagnostics.Process
                    Dim installPath As String = String.Empty
                    ' AddsLocation is used as a directory prefix, and the file name is appended
                    ' with no separator added. The path therefore resolves only when that value
                    ' ends in a backslash; otherwise the file name is glued onto the last folder
                    ' name.
                    installPath = AcadReg.AddsLocation
                    AddsPdf = installPath & "アドメニュー21ver10.pdf"
                    ' Existence is checked first, so a missing help file produces a critical
                    ' message box instead of a failure from Process.Start.
                    If System.IO.File.Exists(AddsPdf) Then
                        ' Starting a process from a document path opens it with the program
                        ' associated with the .pdf extension. Failures here are reported with the
                        ' cannot-open message and never reach the outer handlers.
                        Try
                            myProc = System.Diagnostics.Process.Start(AddsPdf)
                        Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                            SolneviaMessage.ErrMessage(Ex, "アドメニュー21ver10.pdf が開けません")
                        Catch Ex As System.Exception
                            SolneviaMessage.ErrMessage("アドメニュー21ver10.pdf が開けません")
                        End Try
                    Else
                        MsgBox("アドメニュー21ヘルプがインストールされていません。", MsgBoxStyle.Critical)
                        ' Nothing follows the If block, so this Exit Sub has the same effect as
                        ' falling through.
                        Exit Sub
                    End If

                End If
            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(Ex, "ADDS_Help コマンドでエラー")
            Catch Ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_Help コマンドでエラー")
            End Try

        End Sub
#End Region
#Region " find and replace"

        <CommandMethod("ADDS", "ADDS_FandR", Autodesk.AutoCAD.Runtime.CommandFlags.Modal)> _
        Public Sub ADDS_FRTest()

            Try
                If ProtectCheck() = True Then

                    ' ReplaceText is searched over all entity types. A value of 0 or more is shown
                    ' as the number of objects whose text was replaced: for example, 3 reports
                    ' three objects and 0 still counts as success. Any negative value shows the
                    ' failure message instead.
                    Dim ret As Long = FandR.ReplaceText(FandR.EntityTypes.AllEntities)
                    If ret >= 0 Then
                        SolneviaMessage.AcadMessage(ret.ToString & " 個のオブジェクト中の文字を置換しました")
                    Else
                        SolneviaMessage.ErrMessage("文字列の検索・置換に失敗しました")
                    End If

                End If
            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(Ex, "ADDS_FandR コマンドでエラー")
            Catch Ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_FandR コマンドでエラー")
            End Try

        End Sub
#End Region
#Region " find and replace2"
        '簡略コマンド版
        <CommandMethod("ADDS", "ADDS_FandR2", Autodesk.AutoCAD.Runtime.CommandFlags.Modal)> _
        Public Sub ADDS_FRTest2()

            Try
                If ProtectCheck() = True Then

                    ' This variant calls the overload with no entity-type argument, so which
                    ' entities are searched is left to FandR. The result is handled exactly as in
                    ' ADDS_FandR.
                    Dim ret As Long = FandR.ReplaceText()
                    If ret >= 0 Then
                        SolneviaMessage.AcadMessage(ret.ToString & " 個のオブジェクト中の文字を置換しました")
                    Else
                        SolneviaMessage.ErrMessage("文字列の検索・置換に失敗しました")
                    End If

                End If
            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(Ex, "ADDS_FandR コマンドでエラー")
            Catch Ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_FandR コマンドでエラー")
            End Try

        End Sub
#End Region
#Region " ScaleList"
        <CommandMethod("ADDS", "ADDS_ScaleList", Autodesk.AutoCAD.Runtime.CommandFlags.Modal)> _
        Public Sub ADDS_ScaleList()

            Try
                If ProtectCheck() = True Then
                    ' Abort is only the starting value; ShowModalDialog replaces it with the
                    ' result of the dialog.
                    Dim result As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.Abort

                    ' Using disposes the form once the modal dialog closes, and also when
                    ' ShowModalDialog throws.
                    Using dlg As New FrmAnnotationScale
                        result = AcadApp.ShowModalDialog(dlg)
                    End Using

                End If
            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(Ex, "ADDS_ScaleList コマンドでエラー")
            Catch Ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_ScaleList コマンドでエラー")
            End Try

        End Sub
#End Region
#Region " useribbon"
        <CommandMethod("ADDS", "ADDS_UseRibbon", Autodesk.AutoCAD.Runtime.CommandFlags.Modal)> _
        Public Sub ADDS_UseRibbon()

            Try

                If ProtectCheck() = True Then
                    Dim ribControl As New Autodesk.Windows.RibbonControl
                    Dim ribTab1 As Autodesk.Windows.RibbonTab = ribControl.FindTab("アドメニュー1")
                    Dim ribTab2 As Autodesk.Windows.RibbonTab = ribControl.FindTab("アドメニュー2")
                End If

            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(Ex, "ADDS_UseRibbon でエラー")
            Catch Ex As System.Exception

                SolneviaMessage.ErrMessage("ADDS_UseRibbon でエラー")
            End Try

        End Sub

#End Region
#Region "保護チェック機構"
        ''' <summary>
        ''' A new LorreLio is created and disposed on every command, so no result is cached between
        ''' commands. Returning from inside Using still disposes the checker.
        ''' </summary>
        Private Function ProtectCheck() As Boolean
            Using check As LorreLio = New LorreLio
                Return check.ProtectCheck
            End Using
        End Function
#End Region
#Region "テストサブルーチン"
        <CommandMethod("ADDS", "ADDS_test", Autodesk.AutoCAD.Runtime.CommandFlags.Modal)> _
 Public Sub ADDS_test()

            Try
                If ProtectCheck() = True Then
                    Dim result As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.Abort

                    ' Same modal-dialog pattern as ADDS_ScaleList, using FrmSteel; the form is
                    ' disposed when the Using block ends.
                    Using dlg As New FrmSteel
                        result = AcadApp.ShowModalDialog(dlg)
                    End Using

                End If
            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(Ex, "ADDS_test コマンドでエラー")
            Catch Ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_test コマンドでエラー")
            End Try

        End Sub
#End Region
#Region " line test. not arx"
        ''' <summary>
        ''' Unlike the other commands, this one skips ProtectCheck and has no Try block, so an
        ''' exception from SolneviaAddLine is not caught here.
        ''' </summary>
        <CommandMethod("ADDS", "AECK_LINE", Autodesk.AutoCAD.Runtime.CommandFlags.Modal)> _
        Public Sub AECK_LINE()
            Dim P0 As Point3d = New Point3d(0, 0, 0)
            Dim P1 As Point3d = New Point3d(100, 0, 0)
            Dim ret As Integer
            ' Draws a line from the origin to (100,0,0). ret is filled through the last argument:
            ' 0 is treated as success, and any other value as an error.
            SolneviaLibrary.SolneviaAddLine(P0, P1, "", Nothing, "", 1, LineWeight.ByLayer, False, ret)
            If ret = 0 Then
                SolneviaLibrary.SolneviaAcadMessage("AECK_LINE: add AeckLine.")
            Else
                SolneviaLibrary.SolneviaErrMessage("AECK_LINE: AeckLine error.")
            End If
        End Sub
#End Region
    End Class

End Namespace
