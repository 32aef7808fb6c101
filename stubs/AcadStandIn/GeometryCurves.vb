' Stand-in for AutoCAD's Geometry API (Autodesk.AutoCAD.Geometry): the unbounded 3D line and the 2D circle.
Option Strict On
Option Explicit On

Namespace Autodesk.AutoCAD.Geometry

    ''' <summary>A bounded line segment in space.</summary>
    Public Class LineSegment3d
        Public Sub New(ByVal startPoint As Point3d, ByVal endPoint As Point3d)
            Me.StartPoint = startPoint
            Me.EndPoint = endPoint
        End Sub
        Public ReadOnly Property StartPoint As Point3d
        Public ReadOnly Property EndPoint As Point3d
    End Class

    ''' <summary>An unbounded line in space.</summary>
    Public Class Line3d
        Implements IDisposable

        Private _point As Point3d
        Private _direction As Vector3d

        ''' <summary>The X axis through the origin.</summary>
        Public Sub New()
            Me.New(Point3d.Origin, Vector3d.XAxis)
        End Sub

        ''' <summary>The line through both points.</summary>
        Public Sub New(ByVal point1 As Point3d, ByVal point2 As Point3d)
            Me.New(point1, point1.GetVectorTo(point2))
        End Sub

        ''' <summary>The line through point along vector.</summary>
        Public Sub New(ByVal point As Point3d, ByVal vector As Vector3d)
            _point = point
            _direction = vector.GetNormal()
        End Sub

        Public ReadOnly Property PointOnLine As Point3d
            Get
                Return _point
            End Get
        End Property

        ''' <summary>The unit direction (zero when the line was made from two equal points).</summary>
        Public ReadOnly Property Direction As Vector3d
            Get
                Return _direction
            End Get
        End Property

        ''' <summary>The distance from the point to the (unbounded) line.</summary>
        Public Function GetDistanceTo(ByVal point As Point3d) As Double
            Dim w As Vector3d = _point.GetVectorTo(point)
            If _direction.Length = 0 Then Return w.Length
            Return w.CrossProduct(_direction).Length
        End Function

        Public Function IntersectWith(ByVal line As Line3d) As Point3d()
            Return IntersectWith(line, Tolerance.Global)
        End Function

        ''' <summary>The single point where the two unbounded lines meet, or Nothing when they are
        ''' parallel (or the same line), skew, or either is degenerate.</summary>
        Public Function IntersectWith(ByVal line As Line3d, ByVal tolerance As Tolerance) As Point3d()
            If line Is Nothing Then Throw New ArgumentNullException(NameOf(line))
            Dim d1 As Vector3d = _direction
            Dim d2 As Vector3d = line.Direction
            If d1.Length = 0 OrElse d2.Length = 0 Then Return Nothing
            Dim n As Vector3d = d1.CrossProduct(d2)
            Dim nLen As Double = n.Length
            If nLen <= tolerance.EqualVector Then Return Nothing
            Dim w As Vector3d = _point.GetVectorTo(line.PointOnLine)
            ' Distance between the two lines, measured along their common normal.
            If Math.Abs(w.DotProduct(n)) / nLen > tolerance.EqualPoint Then Return Nothing
            ' _point + s*d1 = other + t*d2  =>  s = ((w x d2) . n) / |n|^2
            Dim s As Double = w.CrossProduct(d2).DotProduct(n) / (nLen * nLen)
            Return New Point3d() {_point + s * d1}
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A circle in the plane (full circle only).</summary>
    Public Class CircularArc2d
        Implements IDisposable

        Private ReadOnly _center As Point2d
        Private ReadOnly _radius As Double

        Public Sub New(ByVal center As Point2d, ByVal radius As Double)
            _center = center
            _radius = radius
        End Sub

        Public ReadOnly Property Center As Point2d
            Get
                Return _center
            End Get
        End Property

        Public ReadOnly Property Radius As Double
            Get
                Return _radius
            End Get
        End Property

        Public Function IntersectWith(ByVal arc As CircularArc2d) As Point2d()
            Return IntersectWith(arc, Tolerance.Global)
        End Function

        ''' <summary>The points where the two circles meet: two, one where they touch, or Nothing
        ''' when they are apart, one lies inside the other, or they are concentric. Seen from this
        ''' circle's center toward the other's, the first point lies to the left.</summary>
        Public Function IntersectWith(ByVal arc As CircularArc2d, ByVal tolerance As Tolerance) As Point2d()
            If arc Is Nothing Then Throw New ArgumentNullException(NameOf(arc))
            Dim r1 As Double = Math.Abs(_radius)
            Dim r2 As Double = Math.Abs(arc.Radius)
            Dim v As Vector2d = _center.GetVectorTo(arc.Center)
            Dim d As Double = v.Length
            If d <= tolerance.EqualPoint Then Return Nothing
            If d > r1 + r2 + tolerance.EqualPoint Then Return Nothing
            If d < Math.Abs(r1 - r2) - tolerance.EqualPoint Then Return Nothing
            Dim u As Vector2d = v / d
            ' Distance from this center to the chord, and half the chord.
            Dim a As Double = (r1 * r1 - r2 * r2 + d * d) / (2 * d)
            Dim h2 As Double = r1 * r1 - a * a
            Dim h As Double = If(h2 > 0, Math.Sqrt(h2), 0.0)
            Dim foot As Point2d = _center + a * u
            If h <= tolerance.EqualPoint Then Return New Point2d() {foot}
            Dim perp As New Vector2d(-u.Y, u.X)
            Return New Point2d() {foot + h * perp, foot - h * perp}
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
