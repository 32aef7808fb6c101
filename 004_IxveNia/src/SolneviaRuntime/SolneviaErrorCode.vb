Option Compare Text

Imports IxveNia.SolneviaRuntime.SolneviaDefine

' Error codes under the names the wrappers use. Each takes the value of the Errcode of the same
' meaning, so every "OK" is 0 and every failure is non-zero.

Namespace SolneviaRuntime
    Partial Public Class SolneviaDefine
        ''' <summary>
        ''' Error codes of SolneviaLibrary.
        ''' </summary>
        Public Enum SolneviaErrorCode
            Ok = Errcode.Success
            Unknown = Errcode.Failure
            CreationFailure = Errcode.TransactionError
            SelectionSetCountIsZero = Errcode.UnExistError
            AcadException = Errcode.ErrorWithException
            UnhandledException = Errcode.ErrorWithoutException
            SelectionSetUnexpectedEntities = Errcode.TooManyError
        End Enum
    End Class
End Namespace

''' <summary>
''' Error codes of SolneviaCircle and SolneviaDiametricDimension.
''' </summary>
Public Enum SolneviaSystemError
    NoError = Errcode.Success
    NoFoundError = Errcode.Failure
    TransactionError = Errcode.TransactionError
    RuntimeError = Errcode.ErrorWithException
    GeneralError = Errcode.ErrorWithoutException
End Enum

''' <summary>
''' Error codes of SolneviaColumnStyleTable, SolneviaDimStyleTableRecord and SolneviaMLeaderStyle.
''' </summary>
Public Enum SolneviaErrorCodesEnum
    NONE = Errcode.Success
    ERR = Errcode.Failure
    ETR_ERROR = Errcode.ErrorWithException
    UNKNOWN_ERROR = Errcode.ErrorWithoutException
End Enum

''' <summary>
''' Error codes of SolneviaLine and SolneviaMLeader, used both as ErrorCodeType.X and unqualified.
''' </summary>
Friend Module ErrorCodeType
    Public Const SolneviaErrOK As Integer = Errcode.Success
    Public Const SolneviaErrNotExecuted As Integer = Errcode.Failure
    Public Const SolneviaErrOnStartTransaction As Integer = Errcode.TransactionError
    Public Const SolneviaErrAutocad As Integer = Errcode.ErrorWithException
    Public Const SolneviaErrOtherNet As Integer = Errcode.ErrorWithoutException
End Module

''' <summary>
''' Error codes and message tags of SolneviaArc, SolneviaCircularColumn and SolneviaPolyline.
''' </summary>
Friend Module SolneviaErrorConst
    Public Const ERR_NOERR As Integer = Errcode.Success
    Public Const ERR_GENERIC As Integer = Errcode.Failure
    Public Const ERR_TRANSACTION_FAIL As Integer = Errcode.TransactionError
    Public Const ERR_AUTOCAD As Integer = Errcode.ErrorWithException

    Public Const e_FunctionOK As Integer = Errcode.Success
    Public Const e_FunctionError As Integer = Errcode.Failure
    Public Const e_FunctionFatal As Integer = Errcode.TransactionError

    Public Const SCC001 As String = "scc001"
    Public Const ERR001 As String = "err001"
    Public Const ERR002 As String = "err002"
    Public Const ERR003 As String = "err003"
    Public Const ERR004 As String = "err004"
End Module
