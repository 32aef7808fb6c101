Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports IxveNia.SolneviaRuntime.SolneviaDefine
Imports IxveNia.SolneviaEditorInput.SolneviaMessage

Namespace SolneviaEditorInput
''' <summary>
''' SolneviaPrompt class
''' </summary>
''' <remarks>The script class prompts the user through the AutoCAD "Editor".</remarks>
Public Class SolneviaPrompt


    Private Const _CLASS_NAME As String = "SolneviaPrompt"         'Class Name

    ''' <summary>
    ''' It Will prompt user input string.
    ''' </summary>
    ''' <param name="Prompt">[Input] : Prompt String.</param>
    ''' <param name="RetString">[Output] : Return String result.</param>
    ''' <param name="DefaultString">[Optional Input] : Default String.</param>
    ''' <returns>Boolean result.
    ''' <para>True: Get string compelete.</para>
    ''' <para>False: Operator break or any error occured.</para>
    ''' </returns>
    ''' <remarks>none.</remarks>
    Public Shared Function GetString(ByVal Prompt As String, ByRef RetString As String, Optional ByVal DefaultString As String = "") As Boolean
        GetString = False
        '
        'Init return String as String.Empty;
        '
        RetString = String.Empty
        Dim rtn As Boolean = False
        '
        'Get editor
        '
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Try
            '
            'get Input String
            '
            Dim pr As PromptResult
            Dim pso As New Autodesk.AutoCAD.EditorInput.PromptStringOptions(Prompt)
            ' Only a non-empty default is offered. A Nothing default throws here; the exception is
            ' caught below and the function returns False.
            If (DefaultString.Length > 0) Then
                pso.DefaultValue = DefaultString
            End If
            pr = ed.GetString(pso)
            '
            'Operator break or any error occured
            '
            If (pr.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Cancel) Then
                AcadMessage(My.Resources.SOLNEVIA_PROMPT_CANCEL)
                rtn = False
            ElseIf (pr.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Error) Then
                ErrMessage(ControlChars.Lf & My.Resources.SOLNEVIA_PROMPT_GET_STRING)
                rtn = False
            ElseIf (pr.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK) Then
                RetString = pr.StringResult
                rtn = True
            Else
                rtn = False
            End If

        Catch improperException As Autodesk.AutoCAD.Runtime.Exception
            '           
            '   DEBUG
            '
            ErrMessage(improperException, "SolneviaPrompt: GetString")
            rtn = False
            ' Exit Function inside Catch still runs Finally, which copies rtn into the result.
            Exit Function
            '
            '   END DEBUG
            '
        Catch exception As System.Exception
            '           
            '   DEBUG
            '
            ErrMessage("SolneviaPrompt: GetString")
            rtn = False
            Exit Function
            '
            '   END DEBUG
            '
        Finally
            ' Every path, including both catches, sets the result here.
            GetString = rtn
        End Try
    End Function

    ''' <summary>
    ''' It Will prompt user to pick a point.
    ''' </summary>
    ''' <param name="Prompt">[Input] : Prompt String.</param>
    ''' <param name="Pt">[Output] : The point picked, in the current UCS (unchanged unless True).</param>
    ''' <returns>Boolean result.
    ''' <para>True: Get point compelete.</para>
    ''' <para>False: Enter, Esc or any error occured.</para>
    ''' </returns>
    Public Shared Function GetPoint(ByVal Prompt As String, ByRef Pt As Point3d) As Boolean
        Return GetPointResult(New PromptPointOptions(Prompt), Pt)
    End Function

    ''' <summary>
    ''' It Will prompt user to pick a point, with a dashed rubber band line from BasePt.
    ''' </summary>
    ''' <param name="Prompt">[Input] : Prompt String.</param>
    ''' <param name="BasePt">[Input] : Base point, in the current UCS.</param>
    ''' <param name="Pt">[Output] : The point picked, in the current UCS (unchanged unless True).</param>
    ''' <returns>As GetPoint.</returns>
    Public Shared Function GetPointRubberBandArea(ByVal Prompt As String, ByVal BasePt As Point3d, ByRef Pt As Point3d) As Boolean
        Dim ppo As New PromptPointOptions(Prompt)
        ppo.UseBasePoint = True
        ppo.BasePoint = BasePt
        ppo.UseDashedLine = True
        Return GetPointResult(ppo, Pt)
    End Function

    ''' <summary>
    ''' True only on PromptStatus.OK; Enter (None), Esc (Cancel, with the cancel message) and
    ''' errors give False.
    ''' </summary>
    Private Shared Function GetPointResult(ByVal Options As PromptPointOptions, ByRef Pt As Point3d) As Boolean
        Try
            Options.AllowNone = True
            Dim pr As PromptPointResult = Application.DocumentManager.MdiActiveDocument.Editor.GetPoint(Options)
            If (pr.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Cancel) Then
                AcadMessage(My.Resources.SOLNEVIA_PROMPT_CANCEL)
            ElseIf (pr.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK) Then
                Pt = pr.Value
                Return True
            End If
        Catch improperException As Autodesk.AutoCAD.Runtime.Exception
            ErrMessage(improperException, "SolneviaPrompt: GetPoint")
        Catch exception As System.Exception
            ErrMessage("SolneviaPrompt: GetPoint")
        End Try
        Return False
    End Function

End Class
End Namespace
