Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports IxveNia.SolneviaRuntime.SolneviaDefine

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

End Class
End Namespace
