' Declares an empty class named sample in the SolneviaPlottingServices namespace.
Option Compare Text

Namespace SolneviaPlottingServices
Public Class sample

End Class
End Namespace
