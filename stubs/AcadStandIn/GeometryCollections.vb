' Stand-in for AutoCAD's Geometry API (Autodesk.AutoCAD.Geometry): the point, vector, double and integer collections.
Option Strict On
Option Explicit On

Imports System.Collections.ObjectModel

Namespace Autodesk.AutoCAD.Geometry

    ' Each collection is an ordered list: Item (default, by index), Count, Add (returns the new
    ' index), Insert, Remove, RemoveAt, Clear, Contains, IndexOf, CopyTo, For Each.

    Public Class Point2dCollection
        Inherits Collection(Of Point2d)
        Implements IDisposable

        Public Sub New()
        End Sub

        Public Sub New(ByVal values As Point2d())
            If values IsNot Nothing Then
                For Each v As Point2d In values
                    MyBase.Add(v)
                Next
            End If
        End Sub

        Public Shadows Function Add(ByVal value As Point2d) As Integer
            MyBase.Add(value)
            Return Count - 1
        End Function

        ''' <summary>
        ''' Dispose is empty in this stub, and so is Dispose in each collection class here, because
        ''' the items live in a managed list; AutoCAD's geometry collections wrap native arrays that
        ''' Dispose releases.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Point3dCollection
        Inherits Collection(Of Point3d)
        Implements IDisposable

        Public Sub New()
        End Sub

        Public Sub New(ByVal values As Point3d())
            If values IsNot Nothing Then
                For Each v As Point3d In values
                    MyBase.Add(v)
                Next
            End If
        End Sub

        Public Shadows Function Add(ByVal value As Point3d) As Integer
            MyBase.Add(value)
            Return Count - 1
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Vector3dCollection
        Inherits Collection(Of Vector3d)
        Implements IDisposable

        Public Sub New()
        End Sub

        Public Sub New(ByVal values As Vector3d())
            If values IsNot Nothing Then
                For Each v As Vector3d In values
                    MyBase.Add(v)
                Next
            End If
        End Sub

        Public Shadows Function Add(ByVal value As Vector3d) As Integer
            MyBase.Add(value)
            Return Count - 1
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class DoubleCollection
        Inherits Collection(Of Double)
        Implements IDisposable

        Public Sub New()
        End Sub

        Public Sub New(ByVal values As Double())
            If values IsNot Nothing Then
                For Each v As Double In values
                    MyBase.Add(v)
                Next
            End If
        End Sub

        Public Shadows Function Add(ByVal value As Double) As Integer
            MyBase.Add(value)
            Return Count - 1
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class IntegerCollection
        Inherits Collection(Of Integer)
        Implements IDisposable

        Public Sub New()
        End Sub

        Public Sub New(ByVal values As Integer())
            If values IsNot Nothing Then
                For Each v As Integer In values
                    MyBase.Add(v)
                Next
            End If
        End Sub

        Public Shadows Function Add(ByVal value As Integer) As Integer
            MyBase.Add(value)
            Return Count - 1
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
