' Stand-in for AutoCAD's Geometry API (Autodesk.AutoCAD.Geometry): the 3D transformation matrix and coordinate system.
Option Strict On
Option Explicit On

Namespace Autodesk.AutoCAD.Geometry

    ''' <summary>A coordinate system: an origin and three axes.</summary>
    Public Structure CoordinateSystem3d
        Private ReadOnly _origin As Point3d
        Private ReadOnly _xAxis As Vector3d
        Private ReadOnly _yAxis As Vector3d
        Private ReadOnly _zAxis As Vector3d

        ''' <summary>Z is X cross Y.</summary>
        Public Sub New(ByVal origin As Point3d, ByVal xAxis As Vector3d, ByVal yAxis As Vector3d)
            Me.New(origin, xAxis, yAxis, xAxis.CrossProduct(yAxis))
        End Sub

        Friend Sub New(ByVal origin As Point3d, ByVal xAxis As Vector3d, ByVal yAxis As Vector3d, ByVal zAxis As Vector3d)
            _origin = origin
            _xAxis = xAxis
            _yAxis = yAxis
            _zAxis = zAxis
        End Sub

        Public ReadOnly Property Origin As Point3d
            Get
                Return _origin
            End Get
        End Property

        Public ReadOnly Property Xaxis As Vector3d
            Get
                Return _xAxis
            End Get
        End Property

        Public ReadOnly Property Yaxis As Vector3d
            Get
                Return _yAxis
            End Get
        End Property

        Public ReadOnly Property Zaxis As Vector3d
            Get
                Return _zAxis
            End Get
        End Property
    End Structure

    ''' <summary>A 4x4 transformation matrix acting on column vectors: the upper 3x3 block is the
    ''' linear part and the last column the translation. A*B applies B first, then A. The default
    ''' value (as with a new structure) is the zero matrix, not the identity.</summary>
    Public Structure Matrix3d
        ' Row-major, 16 elements; Nothing stands for the zero matrix. Never changed once made.
        Private ReadOnly _m As Double()

        ''' <summary>A matrix from 16 values, row by row.</summary>
        Public Sub New(ByVal data As Double())
            If data Is Nothing OrElse data.Length <> 16 Then
                Throw New ArgumentException("A Matrix3d needs 16 values.", NameOf(data))
            End If
            _m = CType(data.Clone(), Double())
        End Sub

        Private Shared Function FromArray(ByVal data As Double()) As Matrix3d
            Return New Matrix3d(data)
        End Function

        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal column As Integer) As Double
            Get
                If row < 0 OrElse row > 3 OrElse column < 0 OrElse column > 3 Then
                    Throw New ArgumentOutOfRangeException(NameOf(row))
                End If
                If _m Is Nothing Then Return 0
                Return _m(row * 4 + column)
            End Get
        End Property

        Public Function ToArray() As Double()
            If _m Is Nothing Then Return New Double(15) {}
            Return CType(_m.Clone(), Double())
        End Function

        Private Function E(ByVal row As Integer, ByVal column As Integer) As Double
            If _m Is Nothing Then Return 0
            Return _m(row * 4 + column)
        End Function

        ' A matrix with the given 3x3 linear part (row-major) and translation.
        Private Shared Function Affine(ByVal a As Double(,), ByVal t As Vector3d) As Matrix3d
            Return FromArray(New Double() {
                a(0, 0), a(0, 1), a(0, 2), t.X,
                a(1, 0), a(1, 1), a(1, 2), t.Y,
                a(2, 0), a(2, 1), a(2, 2), t.Z,
                0, 0, 0, 1})
        End Function

        ' A matrix whose columns are the three axes and the origin.
        Private Shared Function FromAxes(ByVal origin As Point3d, ByVal x As Vector3d, ByVal y As Vector3d, ByVal z As Vector3d) As Matrix3d
            Return FromArray(New Double() {
                x.X, y.X, z.X, origin.X,
                x.Y, y.Y, z.Y, origin.Y,
                x.Z, y.Z, z.Z, origin.Z,
                0, 0, 0, 1})
        End Function

        Public Shared ReadOnly Property Identity As Matrix3d
            Get
                Return FromArray(New Double() {1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1})
            End Get
        End Property

        ''' <summary>Moves by the vector.</summary>
        Public Shared Function Displacement(ByVal vector As Vector3d) As Matrix3d
            Return FromArray(New Double() {1, 0, 0, vector.X, 0, 1, 0, vector.Y, 0, 0, 1, vector.Z, 0, 0, 0, 1})
        End Function

        ''' <summary>Turns by angle (radians, counter-clockwise seen from the tip of axis) about the
        ''' line through center along axis.</summary>
        Public Shared Function Rotation(ByVal angle As Double, ByVal axis As Vector3d, ByVal center As Point3d) As Matrix3d
            Dim u As Vector3d = axis.GetNormal()
            If u.Length = 0 Then Throw New ArgumentException("The rotation axis has zero length.", NameOf(axis))
            Dim c As Double = Math.Cos(angle)
            Dim s As Double = Math.Sin(angle)
            Dim k As Double = 1 - c
            Dim x As Double = u.X, y As Double = u.Y, z As Double = u.Z
            Dim a(,) As Double = {
                {c + x * x * k, x * y * k - z * s, x * z * k + y * s},
                {y * x * k + z * s, c + y * y * k, y * z * k - x * s},
                {z * x * k - y * s, z * y * k + x * s, c + z * z * k}}
            Return Affine(a, FixedPointTranslation(a, center))
        End Function

        ''' <summary>Scales uniformly by scaleAll about center.</summary>
        Public Shared Function Scaling(ByVal scaleAll As Double, ByVal center As Point3d) As Matrix3d
            Dim a(,) As Double = {{scaleAll, 0, 0}, {0, scaleAll, 0}, {0, 0, scaleAll}}
            Return Affine(a, FixedPointTranslation(a, center))
        End Function

        ''' <summary>Mirrors about the line: each point goes to the point opposite it across the
        ''' line (a half turn about the line).</summary>
        Public Shared Function Mirroring(ByVal line As Line3d) As Matrix3d
            If line Is Nothing Then Throw New ArgumentNullException(NameOf(line))
            Dim d As Vector3d = line.Direction
            Dim v() As Double = {d.X, d.Y, d.Z}
            Dim a(2, 2) As Double
            For i As Integer = 0 To 2
                For j As Integer = 0 To 2
                    a(i, j) = 2 * v(i) * v(j) - If(i = j, 1.0, 0.0)
                Next
            Next
            Return Affine(a, FixedPointTranslation(a, line.PointOnLine))
        End Function

        ' The translation t that keeps p fixed under x -> A x + t.
        Private Shared Function FixedPointTranslation(ByVal a As Double(,), ByVal p As Point3d) As Vector3d
            Return New Vector3d(p.X - (a(0, 0) * p.X + a(0, 1) * p.Y + a(0, 2) * p.Z),
                                p.Y - (a(1, 0) * p.X + a(1, 1) * p.Y + a(1, 2) * p.Z),
                                p.Z - (a(2, 0) * p.X + a(2, 1) * p.Y + a(2, 2) * p.Z))
        End Function

        ''' <summary>Maps the coordinate system (fromOrigin, fromXAxis, fromYAxis, fromZAxis) onto
        ''' (toOrigin, toXAxis, toYAxis, toZAxis): fromOrigin goes to toOrigin, fromOrigin +
        ''' fromXAxis to toOrigin + toXAxis, and so on.</summary>
        Public Shared Function AlignCoordinateSystem(ByVal fromOrigin As Point3d, ByVal fromXAxis As Vector3d, ByVal fromYAxis As Vector3d, ByVal fromZAxis As Vector3d,
                                                     ByVal toOrigin As Point3d, ByVal toXAxis As Vector3d, ByVal toYAxis As Vector3d, ByVal toZAxis As Vector3d) As Matrix3d
            Dim source As Matrix3d = FromAxes(fromOrigin, fromXAxis, fromYAxis, fromZAxis)
            Dim target As Matrix3d = FromAxes(toOrigin, toXAxis, toYAxis, toZAxis)
            Return target * source.Inverse()
        End Function

        ''' <summary>Maps the plane system of a plane through the origin with the given normal (its
        ''' axes by the arbitrary axis rule, as an entity's OCS) to world coordinates.</summary>
        Public Shared Function PlaneToWorld(ByVal normal As Vector3d) As Matrix3d
            Dim n As Vector3d = normal.GetNormal()
            If n.Length = 0 Then Throw New ArgumentException("The normal has zero length.", NameOf(normal))
            Dim ax As Vector3d
            If Math.Abs(n.X) < 1.0 / 64 AndAlso Math.Abs(n.Y) < 1.0 / 64 Then
                ax = Vector3d.YAxis.CrossProduct(n).GetNormal()
            Else
                ax = Vector3d.ZAxis.CrossProduct(n).GetNormal()
            End If
            Dim ay As Vector3d = n.CrossProduct(ax).GetNormal()
            Return FromAxes(Point3d.Origin, ax, ay, n)
        End Function

        ''' <summary>The inverse of PlaneToWorld(normal).</summary>
        Public Shared Function WorldToPlane(ByVal normal As Vector3d) As Matrix3d
            Return PlaneToWorld(normal).Inverse()
        End Function

        ''' <summary>The origin and the images of the three unit axes.</summary>
        Public ReadOnly Property CoordinateSystem3d As CoordinateSystem3d
            Get
                Return New CoordinateSystem3d(New Point3d(E(0, 3), E(1, 3), E(2, 3)),
                                              New Vector3d(E(0, 0), E(1, 0), E(2, 0)),
                                              New Vector3d(E(0, 1), E(1, 1), E(2, 1)),
                                              New Vector3d(E(0, 2), E(1, 2), E(2, 2)))
            End Get
        End Property

        ''' <summary>The inverse matrix (Gauss-Jordan with partial pivoting). A singular matrix
        ''' throws InvalidOperationException.</summary>
        Public Function Inverse() As Matrix3d
            Dim a(3, 7) As Double
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    a(i, j) = E(i, j)
                Next
                a(i, 4 + i) = 1
            Next
            Dim scale As Double = 0
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    scale = Math.Max(scale, Math.Abs(a(i, j)))
                Next
            Next
            For col As Integer = 0 To 3
                Dim pivot As Integer = col
                For r As Integer = col + 1 To 3
                    If Math.Abs(a(r, col)) > Math.Abs(a(pivot, col)) Then pivot = r
                Next
                If scale = 0 OrElse Math.Abs(a(pivot, col)) <= scale * 0.000000000001 Then
                    Throw New InvalidOperationException("The matrix is singular and has no inverse.")
                End If
                If pivot <> col Then
                    For j As Integer = 0 To 7
                        Dim t As Double = a(col, j) : a(col, j) = a(pivot, j) : a(pivot, j) = t
                    Next
                End If
                Dim p As Double = a(col, col)
                For j As Integer = 0 To 7
                    a(col, j) /= p
                Next
                For r As Integer = 0 To 3
                    If r <> col AndAlso a(r, col) <> 0 Then
                        Dim f As Double = a(r, col)
                        For j As Integer = 0 To 7
                            a(r, j) -= f * a(col, j)
                        Next
                    End If
                Next
            Next
            Dim result(15) As Double
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    result(i * 4 + j) = a(i, 4 + j)
                Next
            Next
            Return FromArray(result)
        End Function

        Public Shared Operator *(ByVal a As Matrix3d, ByVal b As Matrix3d) As Matrix3d
            Dim r(15) As Double
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    Dim s As Double = 0
                    For k As Integer = 0 To 3
                        s += a.E(i, k) * b.E(k, j)
                    Next
                    r(i * 4 + j) = s
                Next
            Next
            Return FromArray(r)
        End Operator

        ' The point mapped by the matrix; a projective last row divides by w when w is not 0 or 1.
        Friend Function Apply(ByVal p As Point3d) As Point3d
            Dim x As Double = E(0, 0) * p.X + E(0, 1) * p.Y + E(0, 2) * p.Z + E(0, 3)
            Dim y As Double = E(1, 0) * p.X + E(1, 1) * p.Y + E(1, 2) * p.Z + E(1, 3)
            Dim z As Double = E(2, 0) * p.X + E(2, 1) * p.Y + E(2, 2) * p.Z + E(2, 3)
            Dim w As Double = E(3, 0) * p.X + E(3, 1) * p.Y + E(3, 2) * p.Z + E(3, 3)
            If w <> 0 AndAlso w <> 1 Then Return New Point3d(x / w, y / w, z / w)
            Return New Point3d(x, y, z)
        End Function

        ' The vector mapped by the linear part only.
        Friend Function Apply(ByVal v As Vector3d) As Vector3d
            Return New Vector3d(E(0, 0) * v.X + E(0, 1) * v.Y + E(0, 2) * v.Z,
                                E(1, 0) * v.X + E(1, 1) * v.Y + E(1, 2) * v.Z,
                                E(2, 0) * v.X + E(2, 1) * v.Y + E(2, 2) * v.Z)
        End Function

        Public Function IsEqualTo(ByVal other As Matrix3d) As Boolean
            Return IsEqualTo(other, Tolerance.Global)
        End Function

        Public Function IsEqualTo(ByVal other As Matrix3d, ByVal tolerance As Tolerance) As Boolean
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    If Math.Abs(E(i, j) - other.E(i, j)) > tolerance.EqualVector Then Return False
                Next
            Next
            Return True
        End Function

        Public Shared Operator =(ByVal a As Matrix3d, ByVal b As Matrix3d) As Boolean
            Return a.IsEqualTo(b)
        End Operator

        Public Shared Operator <>(ByVal a As Matrix3d, ByVal b As Matrix3d) As Boolean
            Return Not a.IsEqualTo(b)
        End Operator

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If Not TypeOf obj Is Matrix3d Then Return False
            Dim other As Matrix3d = DirectCast(obj, Matrix3d)
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    If E(i, j) <> other.E(i, j) Then Return False
                Next
            Next
            Return True
        End Function

        Public Overrides Function GetHashCode() As Integer
            Dim h As Long = 17
            For i As Integer = 0 To 15
                h = ((h * 31) Xor E(i \ 4, i Mod 4).GetHashCode()) And &HFFFFFFFL
            Next
            Return CInt(h)
        End Function

        ''' <summary>"((a,b,c,d),(...),(...),(...))", row by row.</summary>
        Public Overrides Function ToString() As String
            Dim rows(3) As String
            For i As Integer = 0 To 3
                rows(i) = GeometryText.Fmt(E(i, 0), E(i, 1), E(i, 2), E(i, 3))
            Next
            Return "(" & String.Join(",", rows) & ")"
        End Function
    End Structure

End Namespace
