' Defines the add-in's own ApplicationException type, with message, inner-exception and
' serialization constructors so it can be rebuilt when deserialized.
Imports System.Runtime.Serialization

<Serializable()> _
Public Class addsException
    Inherits ApplicationException

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class
