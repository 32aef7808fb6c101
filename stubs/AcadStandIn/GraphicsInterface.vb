' Stand-in for AutoCAD's managed API: Autodesk.AutoCAD.GraphicsInterface (transient graphics). The add-in only names
' TransientManager; the stand-in draws nothing on screen and keeps the transients it is given, by drawing mode.
' (Drawable and FontDescriptor are in DatabaseCore.vb and Tables.vb.)
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.GraphicsInterface

    Public Enum TransientDrawingMode
        DirectShortTerm = 0
        DirectTopmost = 1
        Highlight = 2
        Main = 3
        Contrast = 4
    End Enum

    Public NotInheritable Class TransientManager
        Private Shared ReadOnly _current As New TransientManager()
        Private ReadOnly _items As New List(Of Tuple(Of Drawable, TransientDrawingMode, Integer))

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property CurrentTransientManager As TransientManager
            Get
                Return _current
            End Get
        End Property

        ''' <summary>Adds a transient; False when this drawable is already one.</summary>
        Public Function AddTransient(drawable As Drawable, mode As TransientDrawingMode, subDrawingMode As Integer, viewportNumbers As IntegerCollection) As Boolean
            If drawable Is Nothing OrElse _items.Any(Function(t) t.Item1 Is drawable) Then Return False
            _items.Add(Tuple.Create(drawable, mode, subDrawingMode))
            Return True
        End Function

        ''' <summary>Takes a transient away; False when this drawable is not one.</summary>
        Public Function EraseTransient(drawable As Drawable, viewportNumbers As IntegerCollection) As Boolean
            Return _items.RemoveAll(Function(t) t.Item1 Is drawable) > 0
        End Function

        Public Sub EraseTransients(mode As TransientDrawingMode, subDrawingMode As Integer, viewportNumbers As IntegerCollection)
            _items.RemoveAll(Function(t) t.Item2 = mode AndAlso t.Item3 = subDrawingMode)
        End Sub

        Public Sub UpdateTransient(drawable As Drawable, viewportNumbers As IntegerCollection)
        End Sub
    End Class

End Namespace
