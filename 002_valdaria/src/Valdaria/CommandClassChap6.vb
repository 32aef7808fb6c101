' Registers AutoCAD commands in the "Adds" group, each a thin wrapper that checks ProtectCheck and
' then hands off to a dimension or editing routine, opens a modal WinForms dialog, or passes
' another command name to SendCommand. The dimension commands declare UsePickSet and Redraw and
' run SendCancel in their Finally blocks. The Modal commands further down leave Finally empty.
' Most commands report errors in two tiers: AutoCAD runtime exceptions are passed to ErrMessage
' with the exception object, and any other exception gets only the fixed message. Option Compare
' Text makes string comparisons in this file case-insensitive, and Option Strict Off permits late
' binding and implicit narrowing conversions.
Option Compare Text
Option Strict Off
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports OdbcDb
Imports adds.Tools
Imports IxveNia.AeckGlobalSymbol
Imports IxveNia.AeckDrawingInteletect
Imports IxveNia.SolneviaEditorInput
Imports IxveNia.AeckWinForms
Imports IxveNia.AeckEntityInlitetect
Imports IxveNia.AeckLayerTableInlitetect
Imports IxveNia.AeckXrefInlitetect

Namespace Valdaria

    ' 追加（寸法用文字列追加　'０４／０５／１８
    Partial Public Class CommandClass

        '○ComplementAttr.vb 
        <CommandMethod("Adds", "ADDS_DIM_ADDCOMMA", CommandFlags.UsePickSet Or CommandFlags.Redraw)> _
        Public Sub ADDS_DIM_ADDCOMMA()
            ' The shared pattern is to gate on ProtectCheck and then delegate. An Exit Sub inside
            ' Try still runs the Finally block, so SendCancel runs even when the check fails.
            Try
                If ProtectCheck() = False Then Exit Sub
                ' True selects the adding mode of AECK_Dim_Comma; ADDS_DIM_REMOVECOMMA calls the
                ' same routine with False.
                Call AeckDimension.AECK_Dim_Comma(True)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' The AutoCAD runtime exception derives from System.Exception, so it must be
                ' caught first. Reversing the two Catch clauses would send every error to the
                ' generic handler without exception details.
                SolneviaMessage.ErrMessage(ex, "ADDS_DIM_ADDCOMMA コマンドでエラー")
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_DIM_ADDCOMMA コマンドでエラー")
            Finally
                ' Runs on every path out of the Try: normal completion, the early exit after a
                ' failed ProtectCheck, and either Catch.
                SendCancel()
            End Try
        End Sub

        <CommandMethod("Adds", "ADDS_DIM_REMOVECOMMA", CommandFlags.UsePickSet Or CommandFlags.Redraw)> _
        Public Sub ADDS_DIM_REMOVECOMMA()
            Try
                If ProtectCheck() = False Then Exit Sub
                ' False switches AECK_Dim_Comma to its removal mode, mirroring ADDS_DIM_ADDCOMMA.
                Call AeckDimension.AECK_Dim_Comma(False)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "ADDS_DIM_REMOVECOMMA コマンドでエラー")
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_DIM_REMOVECOMMA コマンドでエラー")
            Finally
                SendCancel()
            End Try
        End Sub

        <CommandMethod("Adds", "ADDS_DIM_ADDBOTTOM", CommandFlags.UsePickSet Or CommandFlags.Redraw)> _
        Public Sub ADDS_DIM_ADDBOTTOM()
            Try
                If ProtectCheck() = False Then Exit Sub
                ' No command in this file calls AECK_Dim_AddText with True; this command always
                ' passes False.
                Call AeckDimension.AECK_Dim_AddText(False)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "ADDS_DIM_ADDBOTTOM コマンドでエラー")
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_DIM_ADDBOTTOM コマンドでエラー")
            Finally
                SendCancel()
            End Try
        End Sub

        ''' <summary>
        ''' UsePickSet lets the command work on objects the user selected before starting it, and
        ''' Redraw keeps that selection visible afterward.
        ''' </summary>
        <CommandMethod("Adds", "ADDS_DIMEXT_CHG", CommandFlags.UsePickSet Or CommandFlags.Redraw)> _
        Public Sub ADDS_DIMEXT_CHG()

            Try

                If ProtectCheck() = False Then Exit Sub
                ' Unlike the comma commands, this routine takes no mode argument.
                Call AeckDimension.AECK_DimExt_Chg()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "ADDS_DIMEXT_CHG コマンドでエラー")
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_DIMEXT_CHG コマンドでエラー")
            Finally
                SendCancel()
            End Try
        End Sub

        '○DimChg.vb

        <CommandMethod("Adds", "ADDS_DIM_ALIGN", CommandFlags.UsePickSet Or CommandFlags.Redraw)> _
        Public Sub ADDS_DIM_ALIGN()
            Try

                If ProtectCheck() = False Then Exit Sub
                ' Called only after ProtectCheck succeeds; any selection handling happens inside
                ' AECK_Dim_Align.
                Call AeckDimension.AECK_Dim_Align()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "ADDS_DIM_ALIGN コマンドでエラー")
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_DIM_ALIGN コマンドでエラー")
            Finally
                SendCancel()
            End Try
        End Sub

        <CommandMethod("Adds", "ADDS_DIM_ARRANGE", CommandFlags.UsePickSet Or CommandFlags.Redraw)> _
        Public Sub ADDS_DIM_ARRANGE()
            Try

                If ProtectCheck() = False Then Exit Sub
                ' Same wrapper shape as ADDS_DIM_ALIGN, delegating to AECK_Dim_Arrange.
                Call AeckDimension.AECK_Dim_Arrange()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "ADDS_DIM_ARRANGE コマンドでエラー")
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_DIM_ARRANGE コマンドでエラー")
            Finally
                SendCancel()
            End Try
        End Sub

        ' 追加（ADDS_CHGDIM）
        <CommandMethod("Adds", "ADDS_ChgDim", CommandFlags.UsePickSet Or CommandFlags.Redraw)> _
        Public Sub ADDS_CHGDIM()
            ' This command opens its dialog directly, with no ProtectCheck call before it.
            Try
                ' Abort is the value Res keeps if ShowModalDialog throws before returning a
                ' result.
                Dim Res As DialogResult = DialogResult.Abort
                ' Using disposes the form once the dialog closes, including when an exception
                ' leaves the block.
                Using Frm As New FrmChgDim
                    ' Application.ShowModalDialog shows the form modally under AutoCAD's main
                    ' window and blocks until the form closes.
                    Res = Application.ShowModalDialog(Frm)
                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "ADDS_ChgDim コマンドでエラー")
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_ChgDim コマンドでエラー")
            Finally
                SendCancel()
            End Try

        End Sub

        '○EntEdit.vb

        <CommandMethod("Adds", "ADDS_CPYDV", CommandFlags.Modal)> _
        Public Sub ADDS_CPYDV()
            ' From here on the commands are declared Modal, and their Finally blocks do not call
            ' SendCancel.
            Try

                If ProtectCheck() = False Then Exit Sub
                ' The copy work is done entirely by EntEdit.SOLNEVIA_CopyDev; this wrapper only
                ' adds the gate and error reporting.
                Call EntEdit.SOLNEVIA_CopyDev()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "ADDS_CPYDV コマンドでエラー")
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_CPYDV コマンドでエラー")
            Finally
            End Try
        End Sub

        '○DimDraw.vb
        '**ADDS_DKIGO
        <CommandMethod("Adds", "ADDS_DKIGO", CommandFlags.Modal)> _
        Public Sub ADDS_DKIGO()
            Try

                If ProtectCheck() = False Then Exit Sub
                Dim Res As DialogResult = DialogResult.Abort
                ' The form is created only after ProtectCheck passes, so a failed check shows no
                ' dialog.
                Using Frm As New FrmDanmenKigo
                    Res = Application.ShowModalDialog(Frm)

                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "ADDS_DKIGO コマンドでエラー")
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_DKIGO コマンドでエラー")
            Finally
            End Try

        End Sub

        '**ADDS_KOUBAI
        <CommandMethod("Adds", "ADDS_KOUBAI", CommandFlags.Modal)> _
        Public Sub ADDS_KOUBAI()
            Try

                If ProtectCheck() = False Then Exit Sub
                Dim Res As DialogResult = DialogResult.Abort
                ' Same dialog wrapper as ADDS_DKIGO, using FrmKoubai.
                Using Frm As New FrmKoubai
                    Res = Application.ShowModalDialog(Frm)

                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "ADDS_KOUBAI コマンドでエラー")
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_KOUBAI コマンドでエラー")
            Finally
            End Try

        End Sub

        '**ADDS_RECTAN 【長方形】
        <CommandMethod("Adds", "ADDS_RECTAN", CommandFlags.Modal)> _
        Public Sub ADDS_RECTAN()
            Try

                If ProtectCheck() = False Then Exit Sub
                Dim Res As DialogResult = DialogResult.Abort
                Using Frm As New FrmRectan

                    ' FrmRectan serves both ADDS_RECTAN and ADDS_SQUARE, and the radio button
                    ' preset before ShowModalDialog chooses the mode. Here the Rc button is
                    ' checked.
                    Frm.RadioButtonRc.Checked = True
                    Res = Application.ShowModalDialog(Frm)

                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "ADDS_RECTAN コマンドでエラー")
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_RECTAN コマンドでエラー")
            Finally
            End Try

        End Sub

        '**ADDS_SQUARE 【正方形】
        <CommandMethod("Adds", "ADDS_SQUARE", CommandFlags.Modal)> _
        Public Sub ADDS_SQUARE()
            Try

                If ProtectCheck() = False Then Exit Sub
                Dim Res As DialogResult = DialogResult.Abort
                Using Frm As New FrmRectan

                    ' The same FrmRectan class is preset with RadioButtonSq instead, so the dialog
                    ' opens in the mode ADDS_RECTAN does not select.
                    Frm.RadioButtonSq.Checked = True
                    Res = Application.ShowModalDialog(Frm)

                End Using
            Catch
                ' The bare Catch takes every exception with one message and passes no exception
                ' object. Unlike most commands, this one has no separate handler for AutoCAD
                ' runtime errors.
                SolneviaMessage.ErrMessage("ADDS_SQUARE コマンドでエラー")
            Finally
            End Try

        End Sub

        '**ADDS_RECTANCM	【RC柱】
        <CommandMethod("Adds", "ADDS_RECTANCM", CommandFlags.Modal)> _
        Public Sub ADDS_RECTANCM()

            Try

                If ProtectCheck() = False Then Exit Sub
                Dim Res As DialogResult = DialogResult.Abort
                ' Opens FrmColumn through the same gate-then-dialog sequence.
                Using Frm As New FrmColumn
                    Res = Application.ShowModalDialog(Frm)

                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "ADDS_RECTANCM コマンドでエラー")
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_RECTANCM コマンドでエラー")
            Finally
            End Try

        End Sub

        '**ADDS_RECTANNC	【RC梁】
        <CommandMethod("Adds", "ADDS_RECTANNC", CommandFlags.Modal)> _
        Public Sub ADDS_RECTANNC()
            Try

                If ProtectCheck() = False Then Exit Sub
                Dim Res As DialogResult = DialogResult.Abort
                ' Opens FrmBeam through the same gate-then-dialog sequence.
                Using Frm As New FrmBeam
                    Res = Application.ShowModalDialog(Frm)

                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "ADDS_RECTANNC コマンドでエラー")
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_RECTANNC コマンドでエラー")
            Finally
            End Try

        End Sub

        '**ADDS_WALL	【壁心配筋】
        <CommandMethod("Adds", "ADDS_WALL", CommandFlags.Modal)> _
        Public Sub ADDS_WALL()
            Try

                If ProtectCheck() = False Then Exit Sub
                Dim Res As DialogResult = DialogResult.Abort
                ' Opens FrmWall through the same gate-then-dialog sequence.
                Using Frm As New FrmWall
                    Res = Application.ShowModalDialog(Frm)

                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "ADDS_WALL コマンドでエラー")
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_WALL コマンドでエラー")
            Finally
            End Try

        End Sub

        <CommandMethod("Adds", "ADDS_RepBLK", CommandFlags.Modal)> _
        Public Sub ADDS_REPBLK()

            Try

                If ProtectCheck() = False Then Exit Sub
                Dim Res As DialogResult = DialogResult.Abort

                ' Opens FrmReplaceBlocks through the same gate-then-dialog sequence.
                Using Frm As New FrmReplaceBlocks
                    Res = Application.ShowModalDialog(Frm)

                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "ADDS_RepBLK コマンドでエラー")
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_RepBLK コマンドでエラー")
            Finally
            End Try

        End Sub

        'SetScaleViewports　へ移動　’１６／１０／２５（火）
        '**ADDS_SETSCALE_VIEWPORTS
        <CommandMethod("Adds", "ADDS_SETSCALE_VIEWPORTS", CommandFlags.Modal)> _
        Public Sub ADDS_SETSCALE_VIEWPORTS()
            Try

                If ProtectCheck() = False Then Exit Sub
                Dim Res As DialogResult = DialogResult.Abort
                ' The viewport scale dialog is created and disposed here. The routine called by
                ' ADDS_SETVPLOCKED also sits on the SetScaleViewports class.
                Using Frm As New FrmSetScaleViewports
                    Res = Application.ShowModalDialog(Frm)
                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "ADDS_SETSCALE_VIEWPORTS コマンドでエラー")
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_SETSCALE_VIEWPORTS コマンドでエラー")
            Finally
            End Try

        End Sub

        'ＡＥＣＫ＿ＳｅｔＶｉｅｗｐｏｒｔＬｏｃｋｅｄ（ﾋﾞｭｰﾎﾟｰﾄロック）　'０６／１２／０４
        '**ADDS_SETVPLOCKED (追加　'０７．６．２２）
        <CommandMethod("Adds", "ADDS_SETVPLOCKED", CommandFlags.Modal)> _
        Public Sub ADDS_SETVPLOCKED()
            Try

                If ProtectCheck() = False Then Exit Sub
                ' No dialog is shown; the change is made directly by
                ' SetScaleViewports.AECK_ChangeVPLocked.
                Call SetScaleViewports.AECK_ChangeVPLocked()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "ADDS_SETVPLOCKED コマンドでエラー")
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_SETVPLOCKED コマンドでエラー")
            Finally
            End Try
        End Sub

        '**ADDS_TSIN 【外部算定表】
        <CommandMethod("Adds", "ADDS_TSIN", CommandFlags.Modal)> _
        Public Sub ADDS_TSIN()
            Try
                ' ZoomAll runs before ProtectCheck, so the view is zoomed even when the check then
                ' fails and the dialog never opens.
                ZoomAll()

                If ProtectCheck() = False Then Exit Sub
                Dim Res As DialogResult = DialogResult.Abort
                Using Frm As New FrmTsin
                    Res = Application.ShowModalDialog(Frm)
                End Using

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "ADDS_TSIN コマンドでエラー")
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_TSIN コマンドでエラー")
            Finally

            End Try
        End Sub

        '**ADDS_TSIN2 【内部算定表】
        <CommandMethod("Adds", "ADDS_TSIN2", CommandFlags.Modal)> _
        Public Sub ADDS_TSIN2()
            Try

                If ProtectCheck() = False Then Exit Sub
                Dim Res As DialogResult = DialogResult.Abort
                ' ADDS_TSIN2 uses FrmKsin rather than FrmTsin, and it skips the ZoomAll call made
                ' by ADDS_TSIN.
                Using Frm As New FrmKsin
                    Res = Application.ShowModalDialog(Frm)
                End Using

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "ADDS_TSIN2 コマンドでエラー")
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_TSIN2 コマンドでエラー")
            Finally

            End Try
        End Sub

        '**ADDS_AERASE
        <CommandMethod("Adds", "ADDS_AERASE", CommandFlags.Modal)> _
        Public Sub ADDS_AERASE()
            Try

                If ProtectCheck() = False Then Exit Sub
                ' The command name string is the only thing this wrapper supplies; ADDS_AERASE2
                ' and ADDS_AREALTXT differ from it only in the name passed to SendCommand.
                Call SendCommand("ADD_AERASE")

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "ADDS_AERASE コマンドでエラー")
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_AERASE コマンドでエラー")
            Finally
            End Try
        End Sub

        '**ADDS_AERASE2
        <CommandMethod("Adds", "ADDS_AERASE2", CommandFlags.Modal)> _
        Public Sub ADDS_AERASE2()

            Try

                If ProtectCheck() = False Then Exit Sub
                ' Same hand-off as ADDS_AERASE with a different command name.
                Call SendCommand("ADD_AERASE2")

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "ADDS_AERASE2 コマンドでエラー")
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_AERASE2 コマンドでエラー")
            Finally
            End Try
        End Sub

        '**ADDS_AREALTXT
        <CommandMethod("Adds", "ADDS_AREALTXT", CommandFlags.Modal)> _
        Public Sub ADDS_AREALTXT()

            Try

                If ProtectCheck() = False Then Exit Sub
                ' Same hand-off pattern, passing ADD_AREALTXT to SendCommand.
                Call SendCommand("ADD_AREALTXT")

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "ADDS_AREALTXT コマンドでエラー")
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("ADDS_AREALTXT コマンドでエラー")
            Finally
            End Try
        End Sub

    End Class

End Namespace
