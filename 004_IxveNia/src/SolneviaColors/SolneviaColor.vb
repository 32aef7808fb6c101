Option Compare Text

Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports IxveNia.SolneviaEditorInput.SolneviaMessage
Imports IxveNia.SolneviaRuntime.SolneviaDefine

Namespace SolneviaColors
    ''' <summary>
    ''' Sets the colour of an entity in a transaction of its own database.
    ''' Err is 0 on success, otherwise the Errcode of the failure.
    ''' </summary>
    Public Class SolneviaColor

        ''' <summary>
        ''' Sets an ACI colour (0 ByBlock, 1-255, 256 ByLayer).
        ''' </summary>
        Public Shared Sub SetACIColor(ByVal Id As ObjectId, ByVal Aci As Short, ByRef Err As Integer)
            SetColor(Id, Err, Aci, Nothing)
        End Sub

        ''' <summary>
        ''' Sets a true colour given as "255:255:255" (red:green:blue).
        ''' </summary>
        Public Shared Sub SetRGBColor(ByVal Id As ObjectId, ByVal Rgb As String, ByRef Err As Integer)
            SetColor(Id, Err, 0, Rgb)
        End Sub

        Private Shared Sub SetColor(ByVal Id As ObjectId, ByRef Err As Integer, ByVal Aci As Short, ByVal Rgb As String)
            Err = Errcode.Failure
            Try
                Using tr As Transaction = Id.Database.TransactionManager.StartTransaction()
                    Dim ent As Entity = CType(tr.GetObject(Id, OpenMode.ForWrite), Entity)
                    If Rgb Is Nothing Then
                        ent.Color = Color.FromColorIndex(ColorMethod.ByAci, Aci)
                    Else
                        Dim c() As String = Rgb.Split(":"c)
                        ent.Color = Color.FromRgb(CByte(c(0)), CByte(c(1)), CByte(c(2)))
                    End If
                    tr.Commit()
                    Err = Errcode.Success
                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Err = Errcode.ErrorWithException
                ErrMessage(ex, "SolneviaColor: SetColor.err001")
            Catch ex As System.Exception
                Err = Errcode.ErrorWithoutException
                ErrMessage("SolneviaColor: SetColor.err002")
            End Try
        End Sub

    End Class
End Namespace
