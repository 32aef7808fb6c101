' Stand-in for AutoCAD's ribbon (namespace Autodesk.Windows): a ribbon control holding tabs, found by their Id.
' A ribbon made with New holds no tabs until some are added.
Imports System.Collections.ObjectModel

Namespace Autodesk.Windows

    Public Class RibbonTab
        Public Property Id As String = ""
        Public Property Title As String = ""
    End Class

    Public Class RibbonTabCollection
        Inherits Collection(Of RibbonTab)
    End Class

    Public Class RibbonControl
        Public ReadOnly Property Tabs As New RibbonTabCollection()

        ''' <summary>The tab of this Id, or Nothing.</summary>
        Public Function FindTab(id As String) As RibbonTab
            Return Tabs.FirstOrDefault(Function(t) t.Id = id)
        End Function
    End Class

End Namespace
