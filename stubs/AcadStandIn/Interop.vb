' Stand-in for AutoCAD's COM interface (Autodesk.AutoCAD.Interop): plain classes of the stand-in, there is no COM here.
Imports Autodesk.AutoCAD.ApplicationServices

Namespace Autodesk.AutoCAD.Interop

    Public Class AcadApplication
        Public Shared ReadOnly Property Instance As New AcadApplication()
        Private ReadOnly Docs As New Dictionary(Of Document, AcadDocument)
        Friend Function DocumentFor(doc As Document) As AcadDocument
            Dim d As AcadDocument = Nothing
            If Not Docs.TryGetValue(doc, d) Then d = New AcadDocument(doc) : Docs(doc) = d
            Return d
        End Function
        Public ReadOnly Property ActiveDocument As AcadDocument
            Get
                Return DocumentFor(Application.DocumentManager.MdiActiveDocument)
            End Get
        End Property
        Public ReadOnly Property Caption As String
            Get
                Return Application.Caption
            End Get
        End Property
        Public ReadOnly Property Version As String
            Get
                Return "18.0s (LMS Tech)"
            End Get
        End Property
    End Class

    Public Class AcadDocument
        Friend ReadOnly Doc As Document
        Friend Sub New(doc As Document)
            Me.Doc = doc
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileName(Doc.Name)
            End Get
        End Property
        Public ReadOnly Property FullName As String
            Get
                Return Doc.Name
            End Get
        End Property
    End Class

End Namespace
