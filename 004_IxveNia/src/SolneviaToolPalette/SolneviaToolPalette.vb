' Declares the SolneviaToolPalette class, which has no members, in its namespace.
Option Compare Text

Namespace SolneviaToolPalette
Public Class SolneviaToolPalette

End Class
End Namespace
