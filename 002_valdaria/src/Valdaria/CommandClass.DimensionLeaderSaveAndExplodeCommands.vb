' Registers AutoCAD commands in the "Adds" group for dimension text, leaders, exploding objects,
' ungrouping, and saving or exporting to DWG and DXF formats. Each handler is a thin wrapper and
' holds no drawing logic of its own. It first calls ProtectCheck and stops silently when that
' returns False. Otherwise it passes one fixed name to SendCommand, made by dropping the S from
' its own registered name. The handlers keep no fields, so they can run in any order. Failures go
' to SolneviaMessage.ErrMessage with a message naming the command.
Option Compare Text



Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports adds.Tools
Imports adds.EdgeTools
Imports adds.DimPoints

Imports IxveNia.SolneviaEditorInput
Imports adds.CuiTabEditor

Namespace Valdaria
Partial Public Class CommandClass

    ''' <summary>
    ''' CommandFlags.Modal lets AutoCAD start this only when no other command is active, so it
    ''' cannot run transparently in the middle of one. The "Adds" group name ties every command in
    ''' this file together.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_DIMTA", CommandFlags.Modal)> _
    Public Sub ADDS_DIMTA() '寸法文字を角に

        ' The Try also covers ProtectCheck, so an exception thrown by the check itself is reported
        ' under this command's message.
        Try

            ' When the check returns False, the handler exits before SendCommand, so nothing is
            ' forwarded and no message is shown.
            If Not ProtectCheck() Then Exit Sub

            ' Registered name ADDS_DIMTA becomes ADD_DIMTA here. Each handler below follows the
            ' same mapping, so both strings must be edited together when renaming.
            SendCommand("ADD_DIMTA")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' This catch must stay above the System.Exception one because the AutoCAD exception
            ' derives from it. If the order were swapped, this branch could never be reached. Only
            ' this branch passes the exception object on.
            SolneviaMessage.ErrMessage(ex, "ADDS_DIMTA コマンドでエラー")
        Catch ex As System.Exception
            ' Any other exception reaches ErrMessage as text only, so its details are not passed
            ' along.
            SolneviaMessage.ErrMessage("ADDS_DIMTA コマンドでエラー")
        Finally

        End Try

    End Sub

    <CommandMethod("Adds", "ADDS_DIMTA2", CommandFlags.Modal)> _
    Public Sub ADDS_DIMTA2() '寸法文字間を空けて

        Try

            If Not ProtectCheck() Then Exit Sub

            ' Follows the same guard-then-forward flow as ADDS_DIMTA. Only the forwarded name and
            ' the two error texts differ.
            SendCommand("ADD_DIMTA2")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_DIMTA2 コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_DIMTA2 コマンドでエラー")
        Finally

        End Try

    End Sub

    <CommandMethod("Adds", "ADDS_DIMTOTAL", CommandFlags.Modal)> _
    Public Sub ADDS_DIMTOTAL() '連寸法

        Try

            If Not ProtectCheck() Then Exit Sub

            ' ADDS_DIMTOTAL forwards ADD_DIMTOTAL. The registered name and the sent name always
            ' differ by exactly the one letter.
            SendCommand("ADD_DIMTOTAL")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_DIMTOTAL コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_DIMTOTAL コマンドでエラー")
        Finally

        End Try

    End Sub

    <CommandMethod("Adds", "ADDS_QLEADER", CommandFlags.Modal)> _
    Public Sub ADDS_QLEADER() '引出線質問モード

        Try

            If Not ProtectCheck() Then Exit Sub

            ' Forwards ADD_QLEADER. The leader handlers further down send different names, so each
            ' leader variant reaches its own target.
            SendCommand("ADD_QLEADER")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_QLEADER コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_QLEADER コマンドでエラー")
        Finally

        End Try

    End Sub

    <CommandMethod("Adds", "ADDS_DO", CommandFlags.Modal)> _
    Public Sub ADDS_DO() 'DO

        Try

            If Not ProtectCheck() Then Exit Sub

            ' Forwards ADD_DO unchanged apart from the prefix.
            SendCommand("ADD_DO")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_DO コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_DO コマンドでエラー")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' The four save handlers differ only in the year suffix carried through the registered name,
    ''' the sent name and the messages.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_SAVE14", CommandFlags.Modal)> _
    Public Sub ADDS_SAVE14() '14形式で保存

        Try

            If Not ProtectCheck() Then Exit Sub

            ' For example, ADDS_SAVE14 sends ADD_SAVE14. The format choice lives entirely in this
            ' string.
            SendCommand("ADD_SAVE14")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_SAVE14 コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_SAVE14 コマンドでエラー")
        Finally

        End Try

    End Sub

    <CommandMethod("Adds", "ADDS_SAVE2000", CommandFlags.Modal)> _
    Public Sub ADDS_SAVE2000() '2000形式で保存

        Try

            If Not ProtectCheck() Then Exit Sub

            ' Forwards ADD_SAVE2000. Adding another format means copying a handler and changing
            ' all four occurrences of its name.
            SendCommand("ADD_SAVE2000")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_SAVE2000 コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_SAVE2000 コマンドでエラー")
        Finally

        End Try

    End Sub

    <CommandMethod("Adds", "ADDS_SAVE2004", CommandFlags.Modal)> _
    Public Sub ADDS_SAVE2004() '2004形式で保存

        Try

            If Not ProtectCheck() Then Exit Sub

            ' Forwards ADD_SAVE2004.
            SendCommand("ADD_SAVE2004")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_SAVE2004 コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_SAVE2004 コマンドでエラー")
        Finally

        End Try

    End Sub

    <CommandMethod("Adds", "ADDS_SAVE2007", CommandFlags.Modal)> _
    Public Sub ADDS_SAVE2007() '2007形式で保存

        Try

            If Not ProtectCheck() Then Exit Sub

            ' Forwards ADD_SAVE2007, the newest of the save variants in this file.
            SendCommand("ADD_SAVE2007")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_SAVE2007 コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_SAVE2007 コマンドでエラー")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' The DXF handlers mirror the save handlers, but they also include a 12 and a 2010 variant
    ''' that the save set lacks.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_DXF12", CommandFlags.Modal)> _
    Public Sub ADDS_DXF12() '12形式で保存

        Try

            If Not ProtectCheck() Then Exit Sub

            ' Forwards ADD_DXF12.
            SendCommand("ADD_DXF12")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_DXF12 コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_DXF12 コマンドでエラー")
        Finally

        End Try

    End Sub

    <CommandMethod("Adds", "ADDS_DXF2000", CommandFlags.Modal)> _
    Public Sub ADDS_DXF2000() '2000形式で保存

        Try

            If Not ProtectCheck() Then Exit Sub

            ' Forwards ADD_DXF2000.
            SendCommand("ADD_DXF2000")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_DXF2000 コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_DXF2000 コマンドでエラー")
        Finally

        End Try

    End Sub

    <CommandMethod("Adds", "ADDS_DXF2004", CommandFlags.Modal)> _
    Public Sub ADDS_DXF2004() '2004形式で保存

        Try

            If Not ProtectCheck() Then Exit Sub

            ' Forwards ADD_DXF2004.
            SendCommand("ADD_DXF2004")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_DXF2004 コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_DXF2004 コマンドでエラー")
        Finally

        End Try

    End Sub

    <CommandMethod("Adds", "ADDS_DXF2007", CommandFlags.Modal)> _
    Public Sub ADDS_DXF2007() '2007形式で保存

        Try

            If Not ProtectCheck() Then Exit Sub

            ' Forwards ADD_DXF2007.
            SendCommand("ADD_DXF2007")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_DXF2007 コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_DXF2007 コマンドでエラー")
        Finally

        End Try

    End Sub

    <CommandMethod("Adds", "ADDS_DXF2010", CommandFlags.Modal)> _
    Public Sub ADDS_DXF2010() '2010形式で保存

        Try

            If Not ProtectCheck() Then Exit Sub

            ' Forwards ADD_DXF2010, the last of the export variants.
            SendCommand("ADD_DXF2010")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_DXF2010 コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_DXF2010 コマンドでエラー")
        Finally

        End Try

    End Sub


    ''' <summary>
    ''' This handler has no trailing remark but runs the same guard, forward and catch sequence as
    ''' the rest.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_EDIT", CommandFlags.Modal)> _
    Public Sub ADDS_EDIT()

        Try

            If Not ProtectCheck() Then Exit Sub

            ' Forwards ADD_EDIT.
            SendCommand("ADD_EDIT")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_EDIT コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_EDIT コマンドでエラー")
        Finally

        End Try

    End Sub


    ''' <summary>
    ''' The explode handlers each send a separate name, so dimensions, leaders, hatches and
    ''' multiline text are handled independently of one another.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_EXPDIM", CommandFlags.Modal)> _
    Public Sub ADDS_EXPDIM() '寸法文字、矢印を分解

        Try

            If Not ProtectCheck() Then Exit Sub

            ' Forwards ADD_EXPDIM.
            SendCommand("ADD_EXPDIM")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_EXPDIM コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_EXPDIM コマンドでエラー")
        Finally

        End Try

    End Sub

    <CommandMethod("Adds", "ADDS_EXPLEADER", CommandFlags.Modal)> _
    Public Sub ADDS_EXPLEADER() '引出線を分解

        Try

            If Not ProtectCheck() Then Exit Sub

            ' Forwards ADD_EXPLEADER. ADDS_LEADEREXPLD below sends a different name,
            ' ADD_LEADEREXPLD, so the two are not interchangeable.
            SendCommand("ADD_EXPLEADER")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_EXPLEADERコマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_EXPLEADER コマンドでエラー")
        Finally

        End Try

    End Sub

    <CommandMethod("Adds", "ADDS_EXPHATCH", CommandFlags.Modal)> _
    Public Sub ADDS_EXPHATCH() 'ハッチを分解

        Try

            If Not ProtectCheck() Then Exit Sub

            ' Forwards ADD_EXPHATCH.
            SendCommand("ADD_EXPHATCH")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_EXPHATCH コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_EXPHATCH コマンドでエラー")
        Finally

        End Try

    End Sub

    <CommandMethod("Adds", "ADDS_EXPMTEXT", CommandFlags.Modal)> _
    Public Sub ADDS_EXPMTEXT() 'マルチテキスト分解

        Try

            If Not ProtectCheck() Then Exit Sub

            ' Forwards ADD_EXPMTEXT.
            SendCommand("ADD_EXPMTEXT")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_EXPMTEXT コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_EXPMTEXT コマンドでエラー")
        Finally

        End Try

    End Sub

    <CommandMethod("Adds", "ADDS_GROUPUN", CommandFlags.Modal)> _
    Public Sub ADDS_GROUPUN() 'グループ化解除

        Try

            If Not ProtectCheck() Then Exit Sub

            ' Forwards ADD_GROUPUN.
            SendCommand("ADD_GROUPUN")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_GROUPUN コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_GROUPUN コマンドでエラー")
        Finally

        End Try

    End Sub

    <CommandMethod("Adds", "ADDS_HADAN", CommandFlags.Modal)> _
    Public Sub ADDS_HADAN() '端点合わせ

        Try

            If Not ProtectCheck() Then Exit Sub

            ' Forwards ADD_HADAN.
            SendCommand("ADD_HADAN")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_HADAN コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_HADAN コマンドでエラー")
        Finally

        End Try

    End Sub

    <CommandMethod("Adds", "ADDS_LEADER", CommandFlags.Modal)> _
    Public Sub ADDS_LEADER() '引出線

        Try

            If Not ProtectCheck() Then Exit Sub

            ' Forwards ADD_LEADER. The 0-degree variant below sends ADD_LEADER0 instead, so the
            ' angle choice is fixed by the name alone.
            SendCommand("ADD_LEADER")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_LEADER コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_LEADER コマンドでエラー")
        Finally

        End Try

    End Sub

    <CommandMethod("Adds", "ADDS_LEADER0", CommandFlags.Modal)> _
    Public Sub ADDS_LEADER0() '引出線 角度0°

        Try

            If Not ProtectCheck() Then Exit Sub

            ' Forwards ADD_LEADER0.
            SendCommand("ADD_LEADER0")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_LEADER0 コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_LEADER0 コマンドでエラー")
        Finally

        End Try

    End Sub


    <CommandMethod("Adds", "ADDS_LEADEREXPLD", CommandFlags.Modal)> _
    Public Sub ADDS_LEADEREXPLD()

        Try

            If Not ProtectCheck() Then Exit Sub

            ' Forwards ADD_LEADEREXPLD.
            SendCommand("ADD_LEADEREXPLD")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_LEADEREXPLD コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_LEADEREXPLD コマンドでエラー")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' This is the last handler in the file and is built like the others. A failure here is
    ''' reported under "ADDS_LEVEL".
    ''' </summary>
    <CommandMethod("Adds", "ADDS_LEVEL", CommandFlags.Modal)> _
    Public Sub ADDS_LEVEL() '立上り水平

        Try

            If Not ProtectCheck() Then Exit Sub

            ' Forwards ADD_LEVEL.
            SendCommand("ADD_LEVEL")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "ADDS_LEVEL コマンドでエラー")
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage("ADDS_LEVEL コマンドでエラー")
        Finally

        End Try

    End Sub

End Class
End Namespace
