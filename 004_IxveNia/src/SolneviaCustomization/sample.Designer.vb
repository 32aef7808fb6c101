Option Compare Text
Option Strict Off
Option Explicit On


Namespace SolneviaCustomization
    Public Class sample

    End Class
End Namespace
