' Defines the ADDS commands as AutoCAD command methods on CommandClass. Each command calls
' ProtectCheck first and stops without a message when it returns False. It then does one of three
' things: opens a modal Windows Forms dialog, sends a command string, or calls a shared routine in
' another class. Each command catches its own errors and reports them through ErrMessage, so no
' exception escapes a command. The only state kept between calls is the palette set and its hosted
' form, which the first ADDS_OBJVIEW builds and later calls reuse. Option Compare Text makes the
' default string comparisons in this file case-insensitive.
Option Compare Text

#Region " Imports "

Imports System
Imports adds
Imports ADDS.SolneviaAddsCommon
Imports adds180Lib
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DynamicBlockReferencePropertyUnitsEnum
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Interop
Imports IxveNia.SolneviaEditorInput
Imports IxveNia.SolneviaTransaction
Imports Microsoft.Win32
' ******** 追加参照
Imports Autodesk.AutoCAD.Windows
Imports System.Windows.Forms

#End Region

Namespace Valdaria
Partial Public Class CommandClass

#Region " フィールド宣言 "

    ''' <summary>
    ''' These three helpers are created when the CommandClass instance is constructed. The methods
    ''' below call SysVar and Tools through their type names rather than through these fields.
    ''' </summary>
    Dim AcadReg As AcadRegistry = AcadRegistry.GetInstance()
    Dim AddsSysVar As New SysVar
    Dim AddsTools As New Tools
    ''' <summary>
    ''' Stays Nothing until the first ADDS_OBJVIEW. ADDS_OBJVIEW uses its null state to decide
    ''' between building a new palette and reusing the existing one.
    ''' </summary>
    Dim PltSet As PaletteSet
    ''' <summary>
    ''' Assigned in the same branch that creates PltSet. The reuse branch in ADDS_OBJVIEW depends on
    ''' VboForm being non-null whenever PltSet is non-null.
    ''' </summary>
    Dim VboForm As ControlViewByObj

#End Region

#Region " ADDSコマンド定義 "

#Region " ADDS_OBJVIEW のコマンド定義 "

    ' ADDS_OBJVIEW
    <CommandMethod("ADDS", "ADDS_OBJVIEW", CommandFlags.Modal)> _
    Public Sub ADDS_OBJVIEW()
        Try
            ' When ProtectCheck returns False, Exit Sub leaves the Try and the command ends with
            ' no message. The same guard opens every command in this class.
            If ProtectCheck() = False Then Exit Sub
            ' パレット表示
            If PltSet Is Nothing Then ' パレットの生成を確認する
                ' The palette is built only once per CommandClass instance. Later calls take the
                ' Else branch and reuse the same PaletteSet and form.
                PltSet = New PaletteSet("図形の種類ごとに表示") ' タイトル定義
                ' パレットの設定
                PltSet.Style = PaletteSetStyles.ShowAutoHideButton Or PaletteSetStyles.ShowCloseButton Or _
                        PaletteSetStyles.ShowTabForSingle Or PaletteSetStyles.ShowPropertiesMenu
                ' The initial size is 240 by 495 and the minimum size is 240 by 470. The user can
                ' shorten the palette by at most 25 pixels but cannot make it narrower than its
                ' starting width.
                PltSet.Size = New System.Drawing.Size(240, 495) ' サイズ
                PltSet.MinimumSize = New System.Drawing.Size(240, 470) ' サイズ
                ' The form must exist before it can be added as the palette's only tab. ReadDwg is
                ' then called on this same instance.
                VboForm = New ControlViewByObj ' パレットに表示するフォームインスタンスの生成
                PltSet.Add("種類ごとに表示", VboForm) ' パレットへのフォーム追加
                PltSet.Visible = True ' パレットのビジブルON
                ' Docking to the left is applied after the palette has been made visible.
                PltSet.Dock = DockSides.Left
                ' エンティティタイプを読込む
                VboForm.ReadDwg()
            Else
                ' Nothing in this class sets PltSet back to Nothing, so a palette the user has
                ' closed is shown again here. ReadDwg then reloads the form's contents from the
                ' current drawing.
                PltSet.Visible = True ' パレットのビジブルON
                ' エンティティタイプを読込む
                VboForm.ReadDwg()
            End If
        Catch Exs As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Exs, "ADDS_OBJVIEW コマンドでエラー")
        Catch Ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_OBJVIEW コマンドでエラー")
        Finally
        End Try
    End Sub

#End Region

#Region " ADDS_OPTIONS のコマンド定義 "

    ' ADDS_OPTIONS
    <CommandMethod("ADDS", "ADDS_OPTIONS", CommandFlags.Modal)> _
    Public Sub ADDS_OPTIONS()
        Try
            If ProtectCheck() = False Then Exit Sub
            ' The string names the OPTIONS command prefixed with + and a tab number. The If below
            ' picks that number from the application caption.
            Dim StrCmd As String = "+OPTIONS 10"
            ' InStr returns a 1-based position, or 0 when the text is absent. Text comparison
            ' makes the match case-insensitive. For example, a caption such as "AutoCAD
            ' Architecture - Drawing1.dwg" gives 1, which selects tab 16; a plain AutoCAD caption
            ' gives 0 and keeps tab 10.
            If InStr(Tools.AcadCaption(), "AutoCAD Architecture", CompareMethod.Text) > 0 Then
                StrCmd = "+OPTIONS 16"
            Else
                StrCmd = "+OPTIONS 10"
            End If
            ' The options dialog is opened by sending a command string, not through an API call.
            Tools.SendCommand(StrCmd)
        Catch Exs As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Exs, "ADDS_OPTIONS でエラー")
        Catch Ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_OPTIONS でエラー")
        Finally

        End Try
    End Sub

#End Region

#Region " ADDS_SetDwg のコマンド定義 "

    ' ADDS_SetDwg
    <CommandMethod("ADDS", "ADDS_SetDwg", CommandFlags.Modal)> _
    Public Sub ADDS_SetDwg()
        Try
            If ProtectCheck() = False Then Exit Sub
            ' TILEMODE is nonzero on the Model tab and 0 on a layout. The value selects which of
            ' the two setup forms is shown.
            Dim TileModeValue As Integer = SysVar.SysVarInteger("TILEMODE")
            Dim dr As DialogResult = DialogResult.Abort
            If TileModeValue <> 0 Then
                Using frm As New FrmSetDwg_Model
                    ' ShowModalDialog blocks until the form closes. The Using block then disposes
                    ' the form, so each run of the command starts with a fresh form instance.
                    dr = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
                End Using
            Else
                ' This branch runs only when TILEMODE is 0, that is, while a layout is active.
                Using frm As New FrmSetDwg_Layout
                    dr = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
                End Using
            End If
        Catch Exs As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Exs, "ADDS_SETDWG コマンドでエラー")
        Catch Ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_SETDWG コマンドでエラー")
        Finally
        End Try
    End Sub

#End Region

#Region " ADDS_LayerChange のコマンド定義 "

    ' ADDS_AsibaChgLyr 
    <CommandMethod("Adds", "ADDS_LayerChange", CommandFlags.Modal)> _
    Public Sub ADDS_AsibaChgLyr()
        ' The command name users type is ADDS_LayerChange, even though the method is named
        ' ADDS_AsibaChgLyr.
        Try
            If ProtectCheck() = False Then Exit Sub
            Dim dr As DialogResult = DialogResult.Abort
            ' Uses the same create, show modal and dispose pattern as the other dialog commands in
            ' this class.
            Using frm As New FrmLayerChange
                dr = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
            End Using
        Catch Exs As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Exs, "ADDS_LeyarChange コマンドでエラー")
        Catch Ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_LeyarChange コマンドでエラー")
        Finally
        End Try
    End Sub
#End Region

#Region " ADDS_SETTOOLBARS のコマンド定義 "

    ' ADDS_SETTOOLBARS
    <CommandMethod("Adds", "ADDS_SETTOOLBARS", CommandFlags.Modal)> _
    Public Sub ADDS_SETTOOLBARS()

        Try
            If ProtectCheck() = False Then Exit Sub
            Dim dr As DialogResult = DialogResult.Abort
            ' This form is opened unconditionally, with no check of the active space.
            Using frm As New FrmSetlyrTB
                dr = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
            End Using
        Catch Exs As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Exs, "ADDS_SETTOOLBARS コマンドでエラー")
        Catch Ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_SETTOOLBARS コマンドでエラー")
        Finally
        End Try
    End Sub

#End Region

#Region " ADDS_CreateView のコマンド定義 "

    ' ADDS_CreateView
    <CommandMethod("Adds", "ADDS_CreateView", CommandFlags.Modal)> _
    Public Sub ADDS_CreateView()

        Try
            If ProtectCheck() = False Then Exit Sub
            Dim dr As DialogResult = DialogResult.Abort
            ' Opens the view-creation dialog with no precondition other than ProtectCheck.
            Using frm As New FrmCreateView
                dr = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
            End Using
        Catch Exs As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Exs, "ADDS_CreateView コマンドでエラー")
        Catch Ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_CreateView コマンドでエラー")
        Finally
        End Try
    End Sub

#End Region

#Region " ADDS_SETVIEW　のコマンド定義 "

    ' ADDS_SetView
    <CommandMethod("Adds", "ADDS_SetView", CommandFlags.Modal)> _
    Public Sub ADDS_SetView()
        Try
            If ProtectCheck() = False Then Exit Sub
            Dim dr As DialogResult = DialogResult.Abort
            ' Uses the same modal pattern. The DialogResult is captured, but no later step in this
            ' method branches on it.
            Using frm As New FrmSetView
                dr = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
            End Using
        Catch Exs As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Exs, "ADDS_SetView コマンドでエラー")
        Catch Ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_SetView コマンドでエラー")
        Finally
        End Try
    End Sub

#End Region

#Region " ADDS_SETVIEWPORTS　のコマンド定義 "

    ' ADDS_SETVIEWPORTS 
    <CommandMethod("Adds", "ADDS_SETVIEWPORTS", CommandFlags.Modal)> _
    Public Sub ADDS_SETVIEWPORTS()
        Try
            If ProtectCheck() = False Then Exit Sub
            ' The check is the reverse of ADDS_SetDwg: this command is refused on the Model tab,
            ' where TILEMODE is nonzero.
            Dim TileModeValue As Integer = SysVar.SysVarInteger("TILEMODE")
            Dim dr As DialogResult = DialogResult.Abort
            If TileModeValue <> 0 Then
                ' Shows a critical message and ends the command without opening the viewport form.
                IxveNia.SolneviaEditorInput.SolneviaMessage.CriticalMessage("｢ビューポート設定｣はモデルタブでは使えません")
            Else
                Using frm As New FrmSet_ViewPorts
                    dr = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
                End Using
            End If
        Catch Exs As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Exs, "ADDS_SETVIEWPORTS コマンドでエラー")
        Catch Ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_SETVIEWPORTS コマンドでエラー")
        Finally
        End Try
    End Sub

#End Region

#Region " ADDS_BLKCOUNT のコマンド定義 "

    ' ADDS_BLKCOUNT 
    <CommandMethod("Adds", "ADDS_BLKCOUNT", CommandFlags.Modal)> _
    Public Sub ADDS_BLKCOUNT()
        Try
            If ProtectCheck() = False Then Exit Sub
            ' All of the counting work happens in DbCount.AddsDbcount. This method only adds the
            ' guard and the error reporting.
            DbCount.AddsDbcount()
        Catch Exs As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Exs, "ADDS_BLKCOUNT コマンドでエラー")
        Catch Ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_BLKCOUNT コマンドでエラー")
        Finally
        End Try
    End Sub

#End Region

#Region " ADDS_INUMBER のコマンド定義 "

    ' ADDS_INUMBER
    <CommandMethod("Adds", "ADDS_INUMBER", CommandFlags.Modal)> _
    Public Sub ADDS_INUMBER()
        Try
            If ProtectCheck() = False Then Exit Sub
            ' Hands off to INumber.SOLNEVIA_INumber. Any AutoCAD or .NET exception it raises comes
            ' back here and is reported with this command's name.
            INumber.SOLNEVIA_INumber()
        Catch Exs As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Exs, "ADDS_INUMBER コマンドでエラー")
        Catch Ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_INUMBER コマンドでエラー")
        Finally
        End Try
    End Sub

#End Region

#Region " ADDS_PURG_A のコマンド定義 "

    ' ADDS_PurgeAll
    <CommandMethod("Adds", "ADDS_PURGEA", CommandFlags.Modal)> _
    Public Sub ADDS_PURGEA()
        Dim dr As DialogResult = DialogResult.Abort
        Try
            If ProtectCheck() = False Then Exit Sub
            ' Unlike most commands here, dr is declared before the Try, but the flow is the same:
            ' guard, then a modal form.
            Using frm As New FrmPurgeA
                dr = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
            End Using
        Catch Exs As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Exs, "ADDS_PURGEA コマンドでエラー")
        Catch Ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_PURGEA コマンドでエラー")
        Finally
        End Try
    End Sub

#End Region

#Region " ADDS_Area_Tri"
    ' ******** 面積計算

    <CommandMethod("Adds", "ADDS_AREATRI", CommandFlags.Modal)> _
    Public Sub ADDS_AreaTri()
        Dim dr As DialogResult = DialogResult.Abort
        Try
            If ProtectCheck() = False Then Exit Sub
            ' The area calculation runs inside FrmAreaTri. This method only opens it modally and
            ' disposes it.
            Using frm As New FrmAreaTri
                dr = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
            End Using
        Catch Exs As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Exs, "ADDS_AREATRI コマンドでエラー")
        Catch Ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_AREATRI コマンドでエラー")
        Finally
        End Try
    End Sub

#End Region

#Region " ADDS_ARRAYARC のコマンド定義 "

    ' ADDS_ARRAYARC 
    <CommandMethod("Adds", "ADDS_ARRAYARC", CommandFlags.Modal)> _
    Public Sub ADDS_ARRAYARC()

        Try
            If ProtectCheck() = False Then Exit Sub
            Dim dr As DialogResult = DialogResult.Abort
            ' Uses the modal dialog pattern with the FrmArrayArc form.
            Using frm As New FrmArrayArc
                dr = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
            End Using
        Catch Exs As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Exs, "ADDS_ARRAYARC コマンドでエラー")
        Catch Ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_ARRAYARC コマンドでエラー")
        Finally
        End Try
    End Sub

#End Region

#Region " ADDS_ARRAYEDG のコマンド定義 "

    ' ADDS_ARRAYEDG 
    <CommandMethod("Adds", "ADDS_ARRAYEDG", CommandFlags.Modal)> _
    Public Sub ADDS_ARRAYEDG()

        Try
            If ProtectCheck() = False Then Exit Sub
            Dim dr As DialogResult = DialogResult.Abort
            ' Same as ADDS_ARRAYARC, but opens FrmArrayEdge.
            Using frm As New FrmArrayEdge
                dr = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
            End Using
        Catch Exs As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Exs, "ADDS_ARRAYEDG コマンドでエラー")
        Catch Ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_ARRAYEDG コマンドでエラー")
        Finally
        End Try
    End Sub

#End Region

#Region " ADDS_ARRAYA"
    <CommandMethod("Adds", "ADDS_ARRAYA", CommandFlags.Modal)> _
    Public Sub ADDS_ARRAYA()
        ' ADDSコマンドラインの起動
        Try
            If ProtectCheck() = False Then Exit Sub
            ' Instead of calling code directly, this sends the string "ADD_ARRAYA" through
            ' Tools.SendCommand. The error handlers therefore cover only the sending step.
            Tools.SendCommand("ADD_ARRAYA")
        Catch Exs As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Exs, "ADDS_ARRAYA コマンドでエラー")
        Catch Ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_ARRAYA コマンドでエラー")
        Finally
        End Try
    End Sub
#End Region

#Region " ADDS_ALIGN"
    <CommandMethod("Adds", "ADDS_ALIGN", CommandFlags.Modal)> _
        Public Sub ADDS_ALIGN()
        Try
            If ProtectCheck() = False Then Exit Sub
            ' ADDS_ALIGN and ADDS_MATCH are both thin entry points into EntEdit and differ only in
            ' which routine they call.
            EntEdit.SOLNEVIA_AlignToCurve()
        Catch Exs As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Exs, "ADDS_ALIGN コマンドでエラー")
        Catch Ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_ALIGN コマンドでエラー")
        Finally
        End Try
    End Sub
#End Region

#Region " ADDS_MATCH"
    <CommandMethod("Adds", "ADDS_MATCH", CommandFlags.Modal)> _
        Public Sub ADDS_MATCH()
        Try
            If ProtectCheck() = False Then Exit Sub
            ' Calls the EntEdit text routine under the guard and error handling shared by all
            ' commands here.
            EntEdit.SOLNEVIA_TextCopyPaste()
        Catch Exs As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Exs, "ADDS_MATCH コマンドでエラー")
        Catch Ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_MATCH コマンドでエラー")
        Finally
        End Try
    End Sub
#End Region

#Region " ADDS_BALOON"
    <CommandMethod("Adds", "ADDS_BALOON", CommandFlags.Modal)> _
        Public Sub ADDS_BALOON()

        Try
            If ProtectCheck() = False Then Exit Sub
            ' Delegates to Baloon.AECK_Baloon with no arguments.
            Baloon.AECK_Baloon()
        Catch Exs As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Exs, "ADDS_BALOON コマンドでエラー")
        Catch Ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_BALOON コマンドでエラー")
        Finally
        End Try
    End Sub
#End Region

#Region " ADDS_DIM_SUM "
    ''' <summary>
    ''' The dimension commands are registered with UsePickSet instead of Modal. This lets them work
    ''' on objects the user selected before starting the command.
    ''' </summary>
    <CommandMethod("Adds", "ADDS_DIM_SUM", CommandFlags.UsePickSet Or CommandFlags.Redraw)> _
        Public Sub ADDS_DIM_SUM()

        Try
            If ProtectCheck() = False Then Exit Sub
            ' ADDS_DIM_SUM is the only dimension command here without a Finally that calls
            ' SendCancel.
            AeckDimension.AECK_Dim_Sum()
        Catch Exs As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Exs, "ADDS_DIM_SUM コマンドでエラー")
        Catch Ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_DIM_SUM コマンドでエラー")
        Finally
        End Try
    End Sub
#End Region

#Region " ADDS_DIM_BREAK "
    <CommandMethod("Adds", "ADDS_DIM_BREAK", CommandFlags.UsePickSet Or CommandFlags.Redraw)> _
        Public Sub ADDS_DIM_BREAK()
        Try
            If ProtectCheck() = False Then Exit Sub
            AeckDimension.AECK_Dim_Break()
        Catch Exs As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Exs, "ADDS_DIM_BREAK コマンドでエラー")
        Catch Ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_DIM_BREAK コマンドでエラー")
        Finally
            ' Finally runs on every exit path, including success, a caught exception and the Exit
            ' Sub taken when ProtectCheck returns False. SendCancel is therefore issued on all of
            ' them.
            Tools.SendCancel()
        End Try
    End Sub
#End Region

#Region " ADDS_DIM_COMPO "
    <CommandMethod("Adds", "ADDS_DIM_COMPO", CommandFlags.UsePickSet Or CommandFlags.Redraw)> _
        Public Sub ADDS_DIM_COMPO()
        Try
            If ProtectCheck() = False Then Exit Sub
            ' Same structure as ADDS_DIM_BREAK, including the SendCancel in Finally.
            AeckDimension.AECK_Dim_Compo()
        Catch Exs As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Exs, "ADDS_DIM_COMPO コマンドでエラー")
        Catch Ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_DIM_COMPO コマンドでエラー")
        Finally
            Tools.SendCancel()
        End Try
    End Sub
#End Region

#Region " ADDS_DIM_ADDPREFIX "
    <CommandMethod("Adds", "ADDS_DIM_ADDPREFIX", CommandFlags.UsePickSet Or CommandFlags.Redraw)> _
        Public Sub ADDS_DIM_ADDPREFIX()
        Try
            If ProtectCheck() = False Then Exit Sub
            ' This is the only command in this class that passes an argument to its handler. It
            ' passes True to AECK_Dim_AddText.
            AeckDimension.AECK_Dim_AddText(True)
        Catch Exs As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(Exs, "ADDS_DIM_ADDPREFIX コマンドでエラー")
        Catch Ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("ADDS_DIM_ADDPREFIX コマンドでエラー")
        Finally
            ' As in the other two dimension commands with a Finally, SendCancel runs whether or
            ' not AECK_Dim_AddText succeeds.
            Tools.SendCancel()
        End Try
    End Sub
#End Region

#End Region

End Class
End Namespace
