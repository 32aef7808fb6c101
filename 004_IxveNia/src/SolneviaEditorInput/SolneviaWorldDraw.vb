' Regenerates the active AutoCAD document's drawing through its editor's Regen call and reports
' the outcome through the ByRef Err code. Err is Success after Regen returns, ErrorWithException
' with tag err001 for an AutoCAD runtime exception, and ErrorWithoutException with err002 for any
' other exception; both error cases are also shown through SolneviaMessage.ErrMessage.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput

Namespace SolneviaEditorInput

#Region "WorldDraw"
    Public Class SolneviaWorldDraw

#Region "メンバー定数"
        Private Const _CLASS_NAME As String = "SolneviaWorldDraw"
#End Region


#Region "Regen"

        Public Shared Sub SolneviaRegen(Optional ByRef Err As Integer = SolneviaRuntime.SolneviaDefine.Errcode.Failure)
            Const METHOD_NAME As String = "SolneviaRegen" ' メソッド名

            Try

                Dim acDocEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor

                acDocEd.Regen()


                Err = SolneviaRuntime.SolneviaDefine.Errcode.Success

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' エラーの捕捉
                Err = SolneviaRuntime.SolneviaDefine.Errcode.ErrorWithException
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, _CLASS_NAME & METHOD_NAME & ".err001")

            Catch
                ' エラーの捕捉
                Err = SolneviaRuntime.SolneviaDefine.Errcode.ErrorWithoutException
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(_CLASS_NAME & METHOD_NAME & ".err002")

            End Try
        End Sub

#End Region


    End Class

#End Region

End Namespace
