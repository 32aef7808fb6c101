' Stand-in for AutoCAD's Geometry API (Autodesk.AutoCAD.Geometry): points, vectors, scale factors and tolerance.
Option Strict On
Option Explicit On

Imports System.Globalization

Namespace Autodesk.AutoCAD.Geometry

    ''' <summary>The tolerances used when comparing points and vectors.</summary>
    Public Structure Tolerance
        Private ReadOnly _equalVector As Double
        Private ReadOnly _equalPoint As Double

        Public Sub New(ByVal equalVector As Double, ByVal equalPoint As Double)
            _equalVector = equalVector
            _equalPoint = equalPoint
        End Sub

        Public ReadOnly Property EqualVector As Double
            Get
                Return _equalVector
            End Get
        End Property

        Public ReadOnly Property EqualPoint As Double
            Get
                Return _equalPoint
            End Get
        End Property

        ''' <summary>The global tolerance: 1e-12 for vectors, 1e-10 for points.</summary>
        Public Shared ReadOnly Property [Global] As Tolerance
            Get
                Return New Tolerance(0.000000000001, 0.0000000001)
            End Get
        End Property
    End Structure

    ' AutoCAD's "(x,y,z)" text form of points, vectors and scale factors.
    Friend NotInheritable Class GeometryText
        Friend Shared Function Fmt(ByVal ParamArray values() As Double) As String
            Dim parts(values.Length - 1) As String
            For i As Integer = 0 To values.Length - 1
                parts(i) = values(i).ToString(CultureInfo.InvariantCulture)
            Next
            Return "(" & String.Join(",", parts) & ")"
        End Function
    End Class

    ' ------------------------------------------------------------------ 2D

    Public Structure Point2d
        Private ReadOnly _x As Double
        Private ReadOnly _y As Double

        Public Sub New(ByVal x As Double, ByVal y As Double)
            _x = x
            _y = y
        End Sub

        Public ReadOnly Property X As Double
            Get
                Return _x
            End Get
        End Property

        Public ReadOnly Property Y As Double
            Get
                Return _y
            End Get
        End Property

        ''' <summary>The coordinate of that index: 0 is X, 1 is Y.</summary>
        Public ReadOnly Property Coordinate(ByVal index As Integer) As Double
            Get
                Select Case index
                    Case 0 : Return _x
                    Case 1 : Return _y
                    Case Else : Throw New ArgumentOutOfRangeException(NameOf(index))
                End Select
            End Get
        End Property

        Public Shared ReadOnly Property Origin As Point2d
            Get
                Return New Point2d(0, 0)
            End Get
        End Property

        Public Function GetDistanceTo(ByVal point As Point2d) As Double
            Return GetVectorTo(point).Length
        End Function

        Public Function GetVectorTo(ByVal point As Point2d) As Vector2d
            Return New Vector2d(point.X - _x, point.Y - _y)
        End Function

        ''' <summary>This point turned by angle (radians, counter-clockwise) about wrtPoint.</summary>
        Public Function RotateBy(ByVal angle As Double, ByVal wrtPoint As Point2d) As Point2d
            Dim v As Vector2d = wrtPoint.GetVectorTo(Me).RotateBy(angle)
            Return wrtPoint + v
        End Function

        Public Function IsEqualTo(ByVal point As Point2d) As Boolean
            Return IsEqualTo(point, Tolerance.Global)
        End Function

        Public Function IsEqualTo(ByVal point As Point2d, ByVal tolerance As Tolerance) As Boolean
            Return GetDistanceTo(point) <= tolerance.EqualPoint
        End Function

        Public Shared Operator +(ByVal p As Point2d, ByVal v As Vector2d) As Point2d
            Return New Point2d(p.X + v.X, p.Y + v.Y)
        End Operator

        Public Shared Operator -(ByVal p As Point2d, ByVal v As Vector2d) As Point2d
            Return New Point2d(p.X - v.X, p.Y - v.Y)
        End Operator

        Public Shared Operator -(ByVal p1 As Point2d, ByVal p2 As Point2d) As Vector2d
            Return New Vector2d(p1.X - p2.X, p1.Y - p2.Y)
        End Operator

        Public Shared Operator =(ByVal a As Point2d, ByVal b As Point2d) As Boolean
            Return a.IsEqualTo(b)
        End Operator

        Public Shared Operator <>(ByVal a As Point2d, ByVal b As Point2d) As Boolean
            Return Not a.IsEqualTo(b)
        End Operator

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If Not TypeOf obj Is Point2d Then Return False
            Dim p As Point2d = DirectCast(obj, Point2d)
            Return p.X = _x AndAlso p.Y = _y
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return _x.GetHashCode() Xor (_y.GetHashCode() << 1)
        End Function

        Public Overrides Function ToString() As String
            Return GeometryText.Fmt(_x, _y)
        End Function
    End Structure

    Public Structure Vector2d
        Private ReadOnly _x As Double
        Private ReadOnly _y As Double

        Public Sub New(ByVal x As Double, ByVal y As Double)
            _x = x
            _y = y
        End Sub

        Public ReadOnly Property X As Double
            Get
                Return _x
            End Get
        End Property

        Public ReadOnly Property Y As Double
            Get
                Return _y
            End Get
        End Property

        Public Shared ReadOnly Property XAxis As Vector2d
            Get
                Return New Vector2d(1, 0)
            End Get
        End Property

        Public Shared ReadOnly Property YAxis As Vector2d
            Get
                Return New Vector2d(0, 1)
            End Get
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(_x * _x + _y * _y)
            End Get
        End Property

        ''' <summary>Angle from the X axis, counter-clockwise, in [0, 2π).</summary>
        Public ReadOnly Property Angle As Double
            Get
                Dim a As Double = Math.Atan2(_y, _x)
                If a < 0 Then a += 2 * Math.PI
                Return a
            End Get
        End Property

        ''' <summary>The unsigned angle between the two vectors, in [0, π].</summary>
        Public Function GetAngleTo(ByVal vector As Vector2d) As Double
            Dim cross As Double = _x * vector.Y - _y * vector.X
            Dim dot As Double = _x * vector.X + _y * vector.Y
            Return Math.Abs(Math.Atan2(cross, dot))
        End Function

        ''' <summary>This vector turned by angle (radians, counter-clockwise).</summary>
        Public Function RotateBy(ByVal angle As Double) As Vector2d
            Dim c As Double = Math.Cos(angle)
            Dim s As Double = Math.Sin(angle)
            Return New Vector2d(_x * c - _y * s, _x * s + _y * c)
        End Function

        Public Function GetNormal() As Vector2d
            Dim l As Double = Length
            If l = 0 Then Return Me
            Return New Vector2d(_x / l, _y / l)
        End Function

        Public Function DotProduct(ByVal vector As Vector2d) As Double
            Return _x * vector.X + _y * vector.Y
        End Function

        Public Shared Operator +(ByVal a As Vector2d, ByVal b As Vector2d) As Vector2d
            Return New Vector2d(a.X + b.X, a.Y + b.Y)
        End Operator

        Public Shared Operator -(ByVal a As Vector2d, ByVal b As Vector2d) As Vector2d
            Return New Vector2d(a.X - b.X, a.Y - b.Y)
        End Operator

        Public Shared Operator -(ByVal a As Vector2d) As Vector2d
            Return New Vector2d(-a.X, -a.Y)
        End Operator

        Public Shared Operator *(ByVal f As Double, ByVal v As Vector2d) As Vector2d
            Return New Vector2d(f * v.X, f * v.Y)
        End Operator

        Public Shared Operator *(ByVal v As Vector2d, ByVal f As Double) As Vector2d
            Return New Vector2d(f * v.X, f * v.Y)
        End Operator

        Public Shared Operator /(ByVal v As Vector2d, ByVal f As Double) As Vector2d
            Return New Vector2d(v.X / f, v.Y / f)
        End Operator

        Public Function IsEqualTo(ByVal vector As Vector2d) As Boolean
            Return IsEqualTo(vector, Tolerance.Global)
        End Function

        Public Function IsEqualTo(ByVal vector As Vector2d, ByVal tolerance As Tolerance) As Boolean
            Return (Me - vector).Length <= tolerance.EqualVector
        End Function

        Public Shared Operator =(ByVal a As Vector2d, ByVal b As Vector2d) As Boolean
            Return a.IsEqualTo(b)
        End Operator

        Public Shared Operator <>(ByVal a As Vector2d, ByVal b As Vector2d) As Boolean
            Return Not a.IsEqualTo(b)
        End Operator

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If Not TypeOf obj Is Vector2d Then Return False
            Dim v As Vector2d = DirectCast(obj, Vector2d)
            Return v.X = _x AndAlso v.Y = _y
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return _x.GetHashCode() Xor (_y.GetHashCode() << 1)
        End Function

        Public Overrides Function ToString() As String
            Return GeometryText.Fmt(_x, _y)
        End Function
    End Structure

    ' ------------------------------------------------------------------ 3D

    Public Structure Point3d
        Private ReadOnly _x As Double
        Private ReadOnly _y As Double
        Private ReadOnly _z As Double

        Public Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double)
            _x = x
            _y = y
            _z = z
        End Sub

        Public ReadOnly Property X As Double
            Get
                Return _x
            End Get
        End Property

        Public ReadOnly Property Y As Double
            Get
                Return _y
            End Get
        End Property

        Public ReadOnly Property Z As Double
            Get
                Return _z
            End Get
        End Property

        Public Shared ReadOnly Property Origin As Point3d
            Get
                Return New Point3d(0, 0, 0)
            End Get
        End Property

        Public Function DistanceTo(ByVal point As Point3d) As Double
            Return GetVectorTo(point).Length
        End Function

        Public Function GetVectorTo(ByVal point As Point3d) As Vector3d
            Return New Vector3d(point.X - _x, point.Y - _y, point.Z - _z)
        End Function

        ''' <summary>The point mapped by the matrix (translation included).</summary>
        Public Function TransformBy(ByVal leftSide As Matrix3d) As Point3d
            Return leftSide.Apply(Me)
        End Function

        Public Function IsEqualTo(ByVal point As Point3d) As Boolean
            Return IsEqualTo(point, Tolerance.Global)
        End Function

        Public Function IsEqualTo(ByVal point As Point3d, ByVal tolerance As Tolerance) As Boolean
            Return DistanceTo(point) <= tolerance.EqualPoint
        End Function

        Public Shared Operator +(ByVal p As Point3d, ByVal v As Vector3d) As Point3d
            Return New Point3d(p.X + v.X, p.Y + v.Y, p.Z + v.Z)
        End Operator

        Public Shared Operator -(ByVal p As Point3d, ByVal v As Vector3d) As Point3d
            Return New Point3d(p.X - v.X, p.Y - v.Y, p.Z - v.Z)
        End Operator

        Public Shared Operator -(ByVal p1 As Point3d, ByVal p2 As Point3d) As Vector3d
            Return New Vector3d(p1.X - p2.X, p1.Y - p2.Y, p1.Z - p2.Z)
        End Operator

        Public Shared Operator *(ByVal m As Matrix3d, ByVal p As Point3d) As Point3d
            Return m.Apply(p)
        End Operator

        Public Shared Operator =(ByVal a As Point3d, ByVal b As Point3d) As Boolean
            Return a.IsEqualTo(b)
        End Operator

        Public Shared Operator <>(ByVal a As Point3d, ByVal b As Point3d) As Boolean
            Return Not a.IsEqualTo(b)
        End Operator

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If Not TypeOf obj Is Point3d Then Return False
            Dim p As Point3d = DirectCast(obj, Point3d)
            Return p.X = _x AndAlso p.Y = _y AndAlso p.Z = _z
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return _x.GetHashCode() Xor (_y.GetHashCode() << 1) Xor (_z.GetHashCode() << 2)
        End Function

        Public Overrides Function ToString() As String
            Return GeometryText.Fmt(_x, _y, _z)
        End Function
    End Structure

    Public Structure Vector3d
        Private ReadOnly _x As Double
        Private ReadOnly _y As Double
        Private ReadOnly _z As Double

        Public Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double)
            _x = x
            _y = y
            _z = z
        End Sub

        Public ReadOnly Property X As Double
            Get
                Return _x
            End Get
        End Property

        Public ReadOnly Property Y As Double
            Get
                Return _y
            End Get
        End Property

        Public ReadOnly Property Z As Double
            Get
                Return _z
            End Get
        End Property

        Public Shared ReadOnly Property XAxis As Vector3d
            Get
                Return New Vector3d(1, 0, 0)
            End Get
        End Property

        Public Shared ReadOnly Property YAxis As Vector3d
            Get
                Return New Vector3d(0, 1, 0)
            End Get
        End Property

        Public Shared ReadOnly Property ZAxis As Vector3d
            Get
                Return New Vector3d(0, 0, 1)
            End Get
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(_x * _x + _y * _y + _z * _z)
            End Get
        End Property

        Public Function DotProduct(ByVal vector As Vector3d) As Double
            Return _x * vector.X + _y * vector.Y + _z * vector.Z
        End Function

        Public Function CrossProduct(ByVal vector As Vector3d) As Vector3d
            Return New Vector3d(_y * vector.Z - _z * vector.Y,
                                _z * vector.X - _x * vector.Z,
                                _x * vector.Y - _y * vector.X)
        End Function

        ''' <summary>The unit vector of the same direction; a zero vector stays zero.</summary>
        Public Function GetNormal() As Vector3d
            Dim l As Double = Length
            If l = 0 Then Return Me
            Return New Vector3d(_x / l, _y / l, _z / l)
        End Function

        ''' <summary>The unsigned angle between the two vectors, in [0, π].</summary>
        Public Function GetAngleTo(ByVal vector As Vector3d) As Double
            Return Math.Atan2(CrossProduct(vector).Length, DotProduct(vector))
        End Function

        ''' <summary>The angle from this vector to the other, counter-clockwise seen from the tip of
        ''' referenceVector, in [0, 2π).</summary>
        Public Function GetAngleTo(ByVal vector As Vector3d, ByVal referenceVector As Vector3d) As Double
            Dim a As Double = GetAngleTo(vector)
            If CrossProduct(vector).DotProduct(referenceVector) < 0 Then a = 2 * Math.PI - a
            If a >= 2 * Math.PI Then a = 0
            Return a
        End Function

        ''' <summary>The vector mapped by the matrix (translation ignored).</summary>
        Public Function TransformBy(ByVal leftSide As Matrix3d) As Vector3d
            Return leftSide.Apply(Me)
        End Function

        Public Function IsEqualTo(ByVal vector As Vector3d) As Boolean
            Return IsEqualTo(vector, Tolerance.Global)
        End Function

        Public Function IsEqualTo(ByVal vector As Vector3d, ByVal tolerance As Tolerance) As Boolean
            Return (Me - vector).Length <= tolerance.EqualVector
        End Function

        Public Shared Operator +(ByVal a As Vector3d, ByVal b As Vector3d) As Vector3d
            Return New Vector3d(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
        End Operator

        Public Shared Operator -(ByVal a As Vector3d, ByVal b As Vector3d) As Vector3d
            Return New Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator

        Public Shared Operator -(ByVal a As Vector3d) As Vector3d
            Return New Vector3d(-a.X, -a.Y, -a.Z)
        End Operator

        Public Shared Operator *(ByVal f As Double, ByVal v As Vector3d) As Vector3d
            Return New Vector3d(f * v.X, f * v.Y, f * v.Z)
        End Operator

        Public Shared Operator *(ByVal v As Vector3d, ByVal f As Double) As Vector3d
            Return New Vector3d(f * v.X, f * v.Y, f * v.Z)
        End Operator

        Public Shared Operator *(ByVal m As Matrix3d, ByVal v As Vector3d) As Vector3d
            Return m.Apply(v)
        End Operator

        Public Shared Operator /(ByVal v As Vector3d, ByVal f As Double) As Vector3d
            Return New Vector3d(v.X / f, v.Y / f, v.Z / f)
        End Operator

        Public Shared Operator =(ByVal a As Vector3d, ByVal b As Vector3d) As Boolean
            Return a.IsEqualTo(b)
        End Operator

        Public Shared Operator <>(ByVal a As Vector3d, ByVal b As Vector3d) As Boolean
            Return Not a.IsEqualTo(b)
        End Operator

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If Not TypeOf obj Is Vector3d Then Return False
            Dim v As Vector3d = DirectCast(obj, Vector3d)
            Return v.X = _x AndAlso v.Y = _y AndAlso v.Z = _z
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return _x.GetHashCode() Xor (_y.GetHashCode() << 1) Xor (_z.GetHashCode() << 2)
        End Function

        Public Overrides Function ToString() As String
            Return GeometryText.Fmt(_x, _y, _z)
        End Function
    End Structure

    ''' <summary>The X, Y and Z scale factors of a block reference.</summary>
    Public Structure Scale3d
        Private ReadOnly _x As Double
        Private ReadOnly _y As Double
        Private ReadOnly _z As Double

        Public Sub New(ByVal factor As Double)
            Me.New(factor, factor, factor)
        End Sub

        Public Sub New(ByVal xFactor As Double, ByVal yFactor As Double, ByVal zFactor As Double)
            _x = xFactor
            _y = yFactor
            _z = zFactor
        End Sub

        Public ReadOnly Property X As Double
            Get
                Return _x
            End Get
        End Property

        Public ReadOnly Property Y As Double
            Get
                Return _y
            End Get
        End Property

        Public ReadOnly Property Z As Double
            Get
                Return _z
            End Get
        End Property

        Public Function IsEqualTo(ByVal other As Scale3d) As Boolean
            Return IsEqualTo(other, Tolerance.Global)
        End Function

        Public Function IsEqualTo(ByVal other As Scale3d, ByVal tolerance As Tolerance) As Boolean
            Return Math.Abs(_x - other.X) <= tolerance.EqualPoint AndAlso
                   Math.Abs(_y - other.Y) <= tolerance.EqualPoint AndAlso
                   Math.Abs(_z - other.Z) <= tolerance.EqualPoint
        End Function

        Public Shared Operator =(ByVal a As Scale3d, ByVal b As Scale3d) As Boolean
            Return a.IsEqualTo(b)
        End Operator

        Public Shared Operator <>(ByVal a As Scale3d, ByVal b As Scale3d) As Boolean
            Return Not a.IsEqualTo(b)
        End Operator

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If Not TypeOf obj Is Scale3d Then Return False
            Dim s As Scale3d = DirectCast(obj, Scale3d)
            Return s.X = _x AndAlso s.Y = _y AndAlso s.Z = _z
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return _x.GetHashCode() Xor (_y.GetHashCode() << 1) Xor (_z.GetHashCode() << 2)
        End Function

        Public Overrides Function ToString() As String
            Return GeometryText.Fmt(_x, _y, _z)
        End Function
    End Structure

End Namespace
