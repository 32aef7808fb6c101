Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports IxveNia.SolneviaRuntime.SolneviaDefine

Namespace SolneviaApplicationServices
    ''' <summary>
    ''' Reads AutoCAD system variables. Err is 0 on success, otherwise the Errcode of the failure
    ''' (the callers report it).
    ''' </summary>
    Public Class SolneviaSystemVariable

        ''' <summary>
        ''' Returns 0.0 on failure, because the result is never assigned there. An AutoCAD
        ''' exception, such as the one GetSystemVariable throws for a name it does not know, gives
        ''' ErrorWithException. Any other exception, such as CDbl failing on a value that is not
        ''' numeric, gives ErrorWithoutException.
        ''' </summary>
        Public Shared Function GetSystemVariableDouble(ByVal Name As String, ByRef Err As Integer) As Double
            Try
                GetSystemVariableDouble = CDbl(Application.GetSystemVariable(Name))
                Err = Errcode.Success
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Err = Errcode.ErrorWithException
            Catch ex As System.Exception
                Err = Errcode.ErrorWithoutException
            End Try
        End Function

        ''' <summary>
        ''' Maps errors the same way as GetSystemVariableDouble, but on failure the result is
        ''' Nothing.
        ''' </summary>
        Public Shared Function GetSystemVariableString(ByVal Name As String, ByRef Err As Integer) As String
            Try
                GetSystemVariableString = CStr(Application.GetSystemVariable(Name))
                Err = Errcode.Success
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Err = Errcode.ErrorWithException
            Catch ex As System.Exception
                Err = Errcode.ErrorWithoutException
            End Try
        End Function

    End Class
End Namespace
