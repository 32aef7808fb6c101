' Stand-in for AutoCAD's managed API: Entity and the curves (Line, Circle, Arc, Polyline, Polyline2d/3d, Ellipse,
' Spline, Xline, Ray). Entities hold their properties; geometry is computed for real (in the XY plane for arcs).
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>
    ''' Each curve breaks itself into straight and circular pieces in the XY plane, and the Curve
    ''' base answers length, point, parameter, closest-point, derivative, area and intersection
    ''' queries by walking those pieces in order. So a subclass mostly supplies its pieces, its
    ''' defining points and how a transform rewrites its fields. Property setters call CheckWrite
    ''' before changing anything. An entity added to a database picks up the current layer, linetype
    ''' and colour, unless SetDatabaseDefaults has already run.
    ''' </summary>
    Public Enum LineWeight
        ByLineWeightDefault = -3
        ByBlock = -2
        ByLayer = -1
        LineWeight000 = 0
        LineWeight005 = 5
        LineWeight009 = 9
        LineWeight013 = 13
        LineWeight015 = 15
        LineWeight018 = 18
        LineWeight020 = 20
        LineWeight025 = 25
        LineWeight030 = 30
        LineWeight035 = 35
        LineWeight040 = 40
        LineWeight050 = 50
        LineWeight053 = 53
        LineWeight060 = 60
        LineWeight070 = 70
        LineWeight080 = 80
        LineWeight090 = 90
        LineWeight100 = 100
        LineWeight106 = 106
        LineWeight120 = 120
        LineWeight140 = 140
        LineWeight158 = 158
        LineWeight200 = 200
        LineWeight211 = 211
    End Enum

    Public Enum Intersect
        OnBothOperands = 0
        ExtendThis = 1
        ExtendArgument = 2
        ExtendBoth = 3
    End Enum

    Public MustInherit Class Entity
        Inherits DBObject
        Friend _layer As String
        Friend _color As Colors.Color
        Friend _linetype As String
        Friend _ltscale As Double = 1
        Friend _lineweight As LineWeight = LineWeight.ByLayer
        Friend _visible As Boolean = True
        Friend _defaultsSet As Boolean

        ' ---- common properties ----
        Public Property Layer As String
            Get
                Return If(_layer, "0")
            End Get
            Set(value As String)
                CheckWrite()
                Dim db = If(_db, HostApplicationServices.WorkingDatabase)
                If db IsNot Nothing AndAlso Not DirectCast(db.LayerTableId.Obj, LayerTable).Has(value) Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound, value)
                _layer = If(db Is Nothing, value, DirectCast(db.LayerTableId.Obj, LayerTable)(value).Obj.ToName())
            End Set
        End Property
        Public Property LayerId As ObjectId
            Get
                Return If(_db Is Nothing, ObjectId.Null, _db.TableId(_db.LayerTableId, Layer))
            End Get
            Set(value As ObjectId)
                CheckWrite() : _layer = DirectCast(value.Obj, LayerTableRecord).Name
            End Set
        End Property
        Public Property Color As Colors.Color
            Get
                Return If(_color, Colors.Color.FromColorIndex(Colors.ColorMethod.ByLayer, 256))
            End Get
            Set(value As Colors.Color)
                CheckWrite() : _color = value
            End Set
        End Property
        Public Property ColorIndex As Integer
            Get
                Return Color.ColorIndex
            End Get
            Set(value As Integer)
                CheckWrite() : _color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, CShort(value))
            End Set
        End Property
        Public Property Linetype As String
            Get
                Return If(_linetype, "ByLayer")
            End Get
            Set(value As String)
                CheckWrite()
                Dim db = If(_db, HostApplicationServices.WorkingDatabase)
                If db IsNot Nothing AndAlso Not DirectCast(db.LinetypeTableId.Obj, LinetypeTable).Has(value) Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound, value)
                _linetype = If(db Is Nothing, value, DirectCast(db.LinetypeTableId.Obj, LinetypeTable)(value).Obj.ToName())
            End Set
        End Property
        Public Property LinetypeId As ObjectId
            Get
                Return If(_db Is Nothing, ObjectId.Null, _db.TableId(_db.LinetypeTableId, Linetype))
            End Get
            Set(value As ObjectId)
                CheckWrite() : _linetype = DirectCast(value.Obj, LinetypeTableRecord).Name
            End Set
        End Property
        Public Property LinetypeScale As Double
            Get
                Return _ltscale
            End Get
            Set(value As Double)
                CheckWrite() : _ltscale = value
            End Set
        End Property
        Public Property LineWeight As LineWeight
            Get
                Return _lineweight
            End Get
            Set(value As LineWeight)
                CheckWrite() : _lineweight = value
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                CheckWrite() : _visible = value
            End Set
        End Property
        Public Property Transparency As Colors.Transparency
        Public Property PlotStyleName As String = "ByLayer"
        Public Property Material As String = "ByLayer"
        Public ReadOnly Property BlockId As ObjectId
            Get
                Return OwnerId
            End Get
        End Property
        Public ReadOnly Property BlockName As String
            Get
                Return If(OwnerId.IsNull, "", DirectCast(OwnerId.Obj, BlockTableRecord).Name)
            End Get
        End Property
        ''' <summary>
        ''' This is true for every entity here, including a Polyline3d whose vertices leave one
        ''' plane, which AutoCAD reports as not planar.
        ''' </summary>
        Public Overridable ReadOnly Property IsPlanar As Boolean
            Get
                Return True
            End Get
        End Property

        Public Sub SetDatabaseDefaults()
            SetDatabaseDefaults(If(_db, HostApplicationServices.WorkingDatabase))
        End Sub
        Public Sub SetDatabaseDefaults(db As Database)
            If db Is Nothing Then Return
            _layer = db.VarStr("CLAYER")
            _linetype = db.VarStr("CELTYPE")
            _color = db.Cecolor
            _ltscale = CDbl(db.Vars("CELTSCALE"))
            _defaultsSet = True
        End Sub
        Friend Overrides Sub OnAdded()
            ' Entities appended without their properties set take the database's current ones, as AutoCAD does.
            If Not _defaultsSet Then
                If _layer Is Nothing Then _layer = _db.VarStr("CLAYER")
                If _linetype Is Nothing Then _linetype = _db.VarStr("CELTYPE")
                If _color Is Nothing Then _color = _db.Cecolor
                _defaultsSet = True
            End If
        End Sub
        ''' <summary>A text style's id by name in this entity's database (or the working one); the current style when unset.</summary>
        Friend Function TextStyleIdOf(style As String) As ObjectId
            Dim db = If(_db, HostApplicationServices.WorkingDatabase)
            If db Is Nothing Then Return ObjectId.Null
            Return db.TableId(db.TextStyleTableId, If(style, db.VarStr("TEXTSTYLE")))
        End Function
        ''' <summary>The given dimension style, or the current one when none is set.</summary>
        Friend Function DimStyleOr(style As ObjectId) As ObjectId
            If style.IsNull Then
                Dim db = If(_db, HostApplicationServices.WorkingDatabase)
                If db IsNot Nothing Then Return db.Dimstyle
            End If
            Return style
        End Function
        Friend Function IsOnLockedLayer() As Boolean
            Dim lid = LayerId
            Return Not lid.IsNull AndAlso DirectCast(lid.Obj, LayerTableRecord).IsLocked
        End Function
        Friend Overrides Function References() As IEnumerable(Of ObjectId)
            Return {LayerId, LinetypeId}
        End Function
        Friend Overrides Sub RemapFrom(source As Database, target As Database)
            If _layer IsNot Nothing AndAlso DirectCast(source.LayerTableId.Obj, LayerTable).Has(_layer) Then target.MapRecord(source.TableId(source.LayerTableId, _layer), source)
            If _linetype IsNot Nothing AndAlso DirectCast(source.LinetypeTableId.Obj, LinetypeTable).Has(_linetype) Then target.MapRecord(source.TableId(source.LinetypeTableId, _linetype), source)
        End Sub

        ' ---- geometry ----
        ''' <summary>The entity's defining points, transformed by TransformBy and bounding its extents.</summary>
        Friend Overridable Function DefPoints() As Point3d()
            Return Array.Empty(Of Point3d)()
        End Function
        Public Overridable Sub TransformBy(m As Matrix3d)
            CheckWrite()
        End Sub
        Public Function GetTransformedCopy(m As Matrix3d) As Entity
            Dim c = DirectCast(Clone(), Entity)
            c.TransformBy(m)
            Return c
        End Function
        Public Overridable ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim pts = ExtentPoints()
                If pts.Length = 0 Then Throw New Runtime.Exception(ErrorStatus.InvalidExtents)
                Dim e As New Extents3d(pts(0), pts(0))
                For Each p In pts : e.AddPoint(p) : Next
                Return e
            End Get
        End Property
        Public ReadOnly Property Bounds As Extents3d?
            Get
                Try
                    Return GeometricExtents
                Catch
                    Return Nothing
                End Try
            End Get
        End Property
        Friend Overridable Function ExtentPoints() As Point3d()
            Return DefPoints()
        End Function
        ''' <summary>
        ''' Only the old-style polylines override this. A lightweight Polyline therefore throws
        ''' NotApplicable here, while AutoCAD explodes it into lines and arcs.
        ''' </summary>
        Public Overridable Sub Explode(entitySet As DBObjectCollection)
            Throw New Runtime.Exception(ErrorStatus.NotApplicable)
        End Sub
        ''' <summary>
        ''' This method, Unhighlight, Draw and RecordGraphicsModified do nothing here, whereas in
        ''' AutoCAD they change or refresh how the entity shows in the drawing view.
        ''' </summary>
        Public Sub Highlight()
        End Sub
        Public Sub Unhighlight()
        End Sub
        Public Sub Draw()
        End Sub
        Public Sub RecordGraphicsModified(setModified As Boolean)
        End Sub
        ''' <summary>
        ''' The grips here are only the defining points, and the snap modes and geometry ids are
        ''' ignored. A line gives its two ends without AutoCAD's midpoint grip, and a circle gives
        ''' its centre without AutoCAD's four quadrant grips.
        ''' </summary>
        Public Sub GetGripPoints(points As Point3dCollection, snapModes As IntegerCollection, geometryIds As IntegerCollection)
            For Each p In DefPoints() : points.Add(p) : Next
        End Sub

        ''' <summary>The entity as lines and arcs, for intersections.</summary>
        Friend Overridable Function Pieces() As List(Of CurvePiece)
            Return New List(Of CurvePiece)
        End Function

        ''' <summary>
        ''' The graphic system markers are ignored, so the whole of both entities is always
        ''' intersected, unlike AutoCAD, which can restrict the test to the subentities the markers
        ''' pick. Ellipses, splines, xlines and rays intersect as their chord or long-segment
        ''' approximations, so their points are approximate or, far out, missing.
        ''' </summary>
        Public Sub IntersectWith(entityPointer As Entity, intersectType As Intersect, points As Point3dCollection, thisGraphicSystemMarker As IntPtr, otherGraphicSystemMarker As IntPtr)
            For Each p In CurvePiece.Intersections(Pieces(), entityPointer.Pieces(), intersectType)
                points.Add(p)
            Next
        End Sub
        Public Sub IntersectWith(entityPointer As Entity, intersectType As Intersect, points As Point3dCollection, thisGraphicSystemMarker As Long, otherGraphicSystemMarker As Long)
            IntersectWith(entityPointer, intersectType, points, IntPtr.Zero, IntPtr.Zero)
        End Sub
        Public Sub IntersectWith(entityPointer As Entity, intersectType As Intersect, points As Point3dCollection, thisGraphicSystemMarker As Integer, otherGraphicSystemMarker As Integer)
            IntersectWith(entityPointer, intersectType, points, IntPtr.Zero, IntPtr.Zero)
        End Sub

        ''' <summary>Main geometry and text, as the host prints it (name=value pairs).</summary>
        Friend Overridable Function Describe() As String
            Return ""
        End Function
    End Class

    Friend Module NameHelp
        <System.Runtime.CompilerServices.Extension>
        Friend Function ToName(o As DBObject) As String
            Return DirectCast(o, SymbolTableRecord).Name
        End Function
        Friend Function Fmt(d As Double) As String
            Dim r = Math.Round(d, 6)
            If r = 0 Then r = 0
            Return r.ToString("0.######", Globalization.CultureInfo.InvariantCulture)
        End Function
        Friend Function FmtPt(pt As Point3d) As String
            Return Fmt(pt.X) & "," & Fmt(pt.Y) & "," & Fmt(pt.Z)
        End Function
        Friend Function FmtPt2(pt As Point2d) As String
            Return Fmt(pt.X) & "," & Fmt(pt.Y)
        End Function
        Friend Function Quote(s As String) As String
            Return """" & If(s, "").Replace("\", "\\").Replace("""", "\""").Replace(vbCrLf, "\n").Replace(vbLf, "\n").Replace(vbCr, "\n") & """"
        End Function
        Friend Function MkPt(x As Double, y As Double, Optional z As Double = 0) As Point3d
            Return New Point3d(x, y, z)
        End Function
        Friend Function Rot(v As Vector3d) As Double
            Return Math.Atan2(v.Y, v.X)
        End Function
        Friend Function Norm(a As Double) As Double
            Dim t = a Mod (2 * Math.PI)
            If t < 0 Then t += 2 * Math.PI
            Return t
        End Function
        ''' <summary>Angle of the X axis after transforming an in-plane direction of the given angle.</summary>
        Friend Function AngleAfter(angle As Double, m As Matrix3d) As Double
            Dim v = New Vector3d(Math.Cos(angle), Math.Sin(angle), 0).TransformBy(m)
            Return Norm(Math.Atan2(v.Y, v.X))
        End Function
        Friend Function ScaleOf(m As Matrix3d) As Double
            Return New Vector3d(1, 0, 0).TransformBy(m).Length
        End Function
        Friend Function Mirrors(m As Matrix3d) As Boolean
            Dim x = New Vector3d(1, 0, 0).TransformBy(m), y = New Vector3d(0, 1, 0).TransformBy(m)
            Dim z = New Vector3d(0, 0, 1).TransformBy(m)
            Return x.CrossProduct(y).DotProduct(z) < 0 OrElse (x.X * y.Y - x.Y * y.X) < 0
        End Function
    End Module

    ''' <summary>A line segment or circular arc (XY plane), the pieces curves are made of.</summary>
    Friend Class CurvePiece
        Public IsArc As Boolean
        Public A, B As Point3d         ' line ends, or arc start/end points
        Public C As Point3d            ' arc centre
        Public R, S, E As Double       ' arc radius, start and end angles (counter-clockwise from S to E)
        Public FullCircle As Boolean
        Public Reversed As Boolean     ' runs clockwise, from E back to S
        Public Shared Function Line(a As Point3d, b As Point3d) As CurvePiece
            Return New CurvePiece With {.A = a, .B = b}
        End Function
        Public Shared Function Arc(c As Point3d, r As Double, s As Double, e As Double, Optional full As Boolean = False) As CurvePiece
            s = Norm(s) : e = Norm(e)
            Return New CurvePiece With {.IsArc = True, .C = c, .R = r, .S = s, .E = e, .FullCircle = full,
                .A = MkPt(c.X + r * Math.Cos(s), c.Y + r * Math.Sin(s), c.Z), .B = MkPt(c.X + r * Math.Cos(e), c.Y + r * Math.Sin(e), c.Z)}
        End Function
        Public ReadOnly Property Sweep As Double
            Get
                If FullCircle Then Return 2 * Math.PI
                Dim sw = Norm(E - S)
                Return If(sw = 0, 2 * Math.PI, sw)
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return If(IsArc, R * Sweep, A.DistanceTo(B))
            End Get
        End Property
        Public Function PointAt(d As Double) As Point3d
            If IsArc Then
                Dim ang = If(Reversed, E - d / R, S + d / R)
                Return MkPt(C.X + R * Math.Cos(ang), C.Y + R * Math.Sin(ang), C.Z)
            End If
            If Length = 0 Then Return A
            Return A + A.GetVectorTo(B) * (d / Length)
        End Function
        Public Function Tangent(d As Double) As Vector3d
            If IsArc Then
                Dim ang = If(Reversed, E - d / R, S + d / R)
                If Reversed Then Return New Vector3d(Math.Sin(ang), -Math.Cos(ang), 0)
                Return New Vector3d(-Math.Sin(ang), Math.Cos(ang), 0)
            End If
            Return A.GetVectorTo(B).GetNormal()
        End Function
        ''' <summary>Distance along the piece of the closest point to p (clamped unless extend).</summary>
        Public Function ClosestDist(p As Point3d, extend As Boolean) As Double
            If IsArc Then
                Dim ang = Norm(Math.Atan2(p.Y - C.Y, p.X - C.X) - S)
                If ang <= Sweep OrElse extend Then Return If(Reversed, (Sweep - ang) * R, ang * R)
                Return If(p.DistanceTo(A) <= p.DistanceTo(B), 0, Length)
            End If
            Dim v = A.GetVectorTo(B)
            If v.Length = 0 Then Return 0
            Dim t = A.GetVectorTo(p).DotProduct(v) / v.Length
            If Not extend Then t = Math.Max(0, Math.Min(v.Length, t))
            Return t
        End Function
        Public Function OnPiece(p As Point3d, extend As Boolean) As Boolean
            If extend Then Return True
            If IsArc Then
                Dim ang = Norm(Math.Atan2(p.Y - C.Y, p.X - C.X) - S)
                Return FullCircle OrElse ang <= Sweep + 0.000000001
            End If
            Dim v = A.GetVectorTo(B)
            Dim t = A.GetVectorTo(p).DotProduct(v) / (v.Length * v.Length)
            Return t >= -0.000000001 AndAlso t <= 1 + 0.000000001
        End Function
        Public Shared Function Intersections(a As List(Of CurvePiece), b As List(Of CurvePiece), mode As Intersect) As List(Of Point3d)
            Dim res As New List(Of Point3d)
            Dim extA = mode = Intersect.ExtendThis OrElse mode = Intersect.ExtendBoth
            Dim extB = mode = Intersect.ExtendArgument OrElse mode = Intersect.ExtendBoth
            For Each pa In a
                For Each pb In b
                    For Each p In Raw(pa, pb)
                        If pa.OnPiece(p, extA AndAlso a.Count = 1) AndAlso pb.OnPiece(p, extB AndAlso b.Count = 1) AndAlso Not res.Any(Function(q) q.DistanceTo(p) < 0.000001) Then res.Add(p)
                    Next
                Next
            Next
            Return res
        End Function
        Private Shared Function Raw(p As CurvePiece, q As CurvePiece) As List(Of Point3d)
            Dim r As New List(Of Point3d)
            If Not p.IsArc AndAlso Not q.IsArc Then
                Dim d1 = p.A.GetVectorTo(p.B), d2 = q.A.GetVectorTo(q.B)
                Dim den = d1.X * d2.Y - d1.Y * d2.X
                If Math.Abs(den) < 0.000000000001 Then Return r
                Dim t = ((q.A.X - p.A.X) * d2.Y - (q.A.Y - p.A.Y) * d2.X) / den
                r.Add(p.A + d1 * t)
            ElseIf p.IsArc AndAlso q.IsArc Then
                Dim d = p.C.DistanceTo(q.C)
                If d < 0.000000001 OrElse d > p.R + q.R + 0.000000001 OrElse d < Math.Abs(p.R - q.R) - 0.000000001 Then Return r
                Dim a = (p.R * p.R - q.R * q.R + d * d) / (2 * d)
                Dim h = Math.Sqrt(Math.Max(0, p.R * p.R - a * a))
                Dim ux = (q.C.X - p.C.X) / d, uy = (q.C.Y - p.C.Y) / d
                Dim mx = p.C.X + a * ux, my = p.C.Y + a * uy
                r.Add(MkPt(mx - h * uy, my + h * ux, p.C.Z))
                If h > 0.000000001 Then r.Add(MkPt(mx + h * uy, my - h * ux, p.C.Z))
            Else
                Dim ln = If(p.IsArc, q, p), ar = If(p.IsArc, p, q)
                Dim dx = ln.B.X - ln.A.X, dy = ln.B.Y - ln.A.Y
                Dim fx = ln.A.X - ar.C.X, fy = ln.A.Y - ar.C.Y
                Dim aa = dx * dx + dy * dy, bb = 2 * (fx * dx + fy * dy), cc = fx * fx + fy * fy - ar.R * ar.R
                Dim disc = bb * bb - 4 * aa * cc
                If aa = 0 OrElse disc < -0.000000001 Then Return r
                disc = Math.Sqrt(Math.Max(0, disc))
                For Each t In {(-bb - disc) / (2 * aa), (-bb + disc) / (2 * aa)}
                    Dim pt0 = MkPt(ln.A.X + t * dx, ln.A.Y + t * dy, ln.A.Z)
                    If Not r.Any(Function(x) x.DistanceTo(pt0) < 0.000000001) Then r.Add(pt0)
                Next
            End If
            Return r
        End Function
    End Class

    ''' <summary>Curves: parameter, distance and point queries over their pieces.</summary>
    Public MustInherit Class Curve
        Inherits Entity
        Public Overridable ReadOnly Property Closed As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overridable Property StartPoint As Point3d
            Get
                Return Pieces()(0).A
            End Get
            Set(value As Point3d)
                Throw New Runtime.Exception(ErrorStatus.NotApplicable)
            End Set
        End Property
        Public Overridable Property EndPoint As Point3d
            Get
                Dim ps = Pieces()
                Return ps(ps.Count - 1).B
            End Get
            Set(value As Point3d)
                Throw New Runtime.Exception(ErrorStatus.NotApplicable)
            End Set
        End Property
        Public Overridable ReadOnly Property StartParam As Double
            Get
                Return 0
            End Get
        End Property
        Public Overridable ReadOnly Property EndParam As Double
            Get
                Return TotalLength()
            End Get
        End Property
        Friend Function TotalLength() As Double
            Return Pieces().Sum(Function(p) p.Length)
        End Function
        ''' <summary>Distance along the curve of a parameter; by default the parameter is the distance.</summary>
        Public Overridable Function GetDistanceAtParameter(param As Double) As Double
            Return param
        End Function
        Public Overridable Function GetParameterAtDistance(dist As Double) As Double
            Return dist
        End Function
        Public Function GetPointAtDist(dist As Double) As Point3d
            Dim ps = Pieces()
            If dist < -0.000000001 OrElse dist > TotalLength() + 0.000000001 Then Throw New Runtime.Exception(ErrorStatus.InvalidInput)
            For Each p In ps
                If dist <= p.Length + 0.000000001 Then Return p.PointAt(Math.Min(dist, p.Length))
                dist -= p.Length
            Next
            Return EndPoint
        End Function
        Public Function GetPointAtParameter(param As Double) As Point3d
            Return GetPointAtDist(GetDistanceAtParameter(param))
        End Function
        Public Function GetDistAtPoint(point As Point3d) As Double
            Dim acc = 0.0
            For Each p In Pieces()
                Dim d = p.ClosestDist(point, False)
                If p.PointAt(d).DistanceTo(point) < 0.000001 Then Return acc + d
                acc += p.Length
            Next
            Throw New Runtime.Exception(ErrorStatus.PointNotOnEntity)
        End Function
        Public Function GetParameterAtPoint(point As Point3d) As Double
            Return GetParameterAtDistance(GetDistAtPoint(point))
        End Function
        Public Function GetClosestPointTo(givenPoint As Point3d, extend As Boolean) As Point3d
            Dim best As Point3d = StartPoint, bd = Double.MaxValue
            Dim ps = Pieces()
            For Each p In ps
                Dim q = p.PointAt(p.ClosestDist(givenPoint, extend AndAlso ps.Count = 1))
                If q.DistanceTo(givenPoint) < bd Then bd = q.DistanceTo(givenPoint) : best = q
            Next
            Return best
        End Function
        ''' <summary>
        ''' The direction is ignored here, so this returns the plain closest point, whereas AutoCAD
        ''' finds the closest point as seen along that projection direction.
        ''' </summary>
        Public Function GetClosestPointTo(givenPoint As Point3d, direction As Vector3d, extend As Boolean) As Point3d
            Return GetClosestPointTo(givenPoint, extend)
        End Function
        ''' <summary>
        ''' A unit tangent is returned here. AutoCAD gives the derivative with respect to the
        ''' curve's own parameter, so for a circle or arc, whose parameter is an angle, its length
        ''' there is the radius.
        ''' </summary>
        Public Function GetFirstDerivative(param As Double) As Vector3d
            Dim dist = GetDistanceAtParameter(param)
            For Each p In Pieces()
                If dist <= p.Length + 0.000000001 Then Return p.Tangent(Math.Min(dist, p.Length))
                dist -= p.Length
            Next
            Return Pieces().Last().Tangent(Pieces().Last().Length)
        End Function
        Public Function GetFirstDerivative(point As Point3d) As Vector3d
            Return GetFirstDerivative(GetParameterAtPoint(point))
        End Function
        Public Overridable ReadOnly Property Area As Double
            Get
                ' Shoelace over the pieces, arcs as their chord plus the segment area.
                Dim a = 0.0
                For Each p In Pieces()
                    a += (p.A.X * p.B.Y - p.B.X * p.A.Y) / 2
                    If p.IsArc Then a += p.R * p.R * (p.Sweep - Math.Sin(p.Sweep)) / 2
                Next
                Return Math.Abs(a)
            End Get
        End Property
        ''' <summary>
        ''' Only Line, Circle, Arc and Polyline override this. An ellipse or spline therefore throws
        ''' NotApplicable here, although AutoCAD offsets both.
        ''' </summary>
        Public Overridable Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            Throw New Runtime.Exception(ErrorStatus.NotApplicable)
        End Function
        ''' <summary>
        ''' Only Line overrides this. Circles, arcs, polylines and the other curves throw
        ''' NotApplicable here, where AutoCAD splits them at the given points.
        ''' </summary>
        Public Overridable Function GetSplitCurves(points As Point3dCollection) As DBObjectCollection
            Throw New Runtime.Exception(ErrorStatus.NotApplicable)
        End Function
        Public Function GetSplitCurves(params As DoubleCollection) As DBObjectCollection
            Dim pts As New Point3dCollection()
            For Each d As Double In params : pts.Add(GetPointAtParameter(d)) : Next
            Return GetSplitCurves(pts)
        End Function
    End Class

    Public Class Line
        Inherits Curve
        Friend _s, _e As Point3d
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Thickness As Double
        Public Sub New()
        End Sub
        Public Sub New(pointer1 As Point3d, pointer2 As Point3d)
            _s = pointer1 : _e = pointer2
        End Sub
        Public Overrides Property StartPoint As Point3d
            Get
                Return _s
            End Get
            Set(value As Point3d)
                CheckWrite() : _s = value
            End Set
        End Property
        Public Overrides Property EndPoint As Point3d
            Get
                Return _e
            End Get
            Set(value As Point3d)
                CheckWrite() : _e = value
            End Set
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return _s.DistanceTo(_e)
            End Get
        End Property
        Public ReadOnly Property Angle As Double
            Get
                Return Norm(Math.Atan2(_e.Y - _s.Y, _e.X - _s.X))
            End Get
        End Property
        Public ReadOnly Property Delta As Vector3d
            Get
                Return _s.GetVectorTo(_e)
            End Get
        End Property
        Friend Overrides Function DefPoints() As Point3d()
            Return {_s, _e}
        End Function
        Friend Overrides Function Pieces() As List(Of CurvePiece)
            Return New List(Of CurvePiece) From {CurvePiece.Line(_s, _e)}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            CheckWrite() : _s = _s.TransformBy(m) : _e = _e.TransformBy(m)
        End Sub
        Public Overrides Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            ' A line moves to its left by a positive distance (a negative one goes toward smaller coordinates).
            Dim n = New Vector3d(-(_e.Y - _s.Y), _e.X - _s.X, 0).GetNormal() * offsetDist
            Dim l = DirectCast(Clone(), Line)
            l._s = _s + n : l._e = _e + n
            Return New DBObjectCollection() From {l}
        End Function
        Public Overrides Function GetSplitCurves(points As Point3dCollection) As DBObjectCollection
            Dim ds = points.Cast(Of Point3d)().Select(Function(p) GetDistAtPoint(p)).OrderBy(Function(d) d).ToList()
            Dim res As New DBObjectCollection()
            Dim prev = _s
            For Each d In ds.Concat({Length})
                Dim q = GetPointAtDist(d)
                If prev.DistanceTo(q) > 0.000000001 Then
                    Dim l = DirectCast(Clone(), Line) : l._s = prev : l._e = q : res.Add(l)
                End If
                prev = q
            Next
            Return res
        End Function
        Friend Overrides Function Describe() As String
            Return "start=" & FmtPt(_s) & " end=" & FmtPt(_e)
        End Function
    End Class

    Public Class Circle
        Inherits Curve
        Friend _c As Point3d
        Friend _r As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Thickness As Double
        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double)
            _c = center : Me.Normal = normal : _r = radius
        End Sub
        Public Property Center As Point3d
            Get
                Return _c
            End Get
            Set(value As Point3d)
                CheckWrite() : _c = value
            End Set
        End Property
        Public Property Radius As Double
            Get
                Return _r
            End Get
            Set(value As Double)
                CheckWrite()
                If value <= 0 Then Throw New Runtime.Exception(ErrorStatus.InvalidInput)
                _r = value
            End Set
        End Property
        Public Property Diameter As Double
            Get
                Return 2 * _r
            End Get
            Set(value As Double)
                Radius = value / 2
            End Set
        End Property
        Public ReadOnly Property Circumference As Double
            Get
                Return 2 * Math.PI * _r
            End Get
        End Property
        Public Overrides ReadOnly Property Closed As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property EndParam As Double
            Get
                Return 2 * Math.PI
            End Get
        End Property
        Public Overrides Function GetDistanceAtParameter(param As Double) As Double
            Return param * _r
        End Function
        Public Overrides Function GetParameterAtDistance(dist As Double) As Double
            Return dist / _r
        End Function
        Public Overrides ReadOnly Property Area As Double
            Get
                Return Math.PI * _r * _r
            End Get
        End Property
        Friend Overrides Function DefPoints() As Point3d()
            Return {_c}
        End Function
        Friend Overrides Function ExtentPoints() As Point3d()
            Return {MkPt(_c.X - _r, _c.Y - _r, _c.Z), MkPt(_c.X + _r, _c.Y + _r, _c.Z)}
        End Function
        Friend Overrides Function Pieces() As List(Of CurvePiece)
            Return New List(Of CurvePiece) From {CurvePiece.Arc(_c, _r, 0, 0, True)}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            CheckWrite() : _r *= ScaleOf(m) : _c = _c.TransformBy(m)
        End Sub
        Public Overrides Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            If _r + offsetDist <= 0 Then Throw New Runtime.Exception(ErrorStatus.InvalidInput)
            Dim c = DirectCast(Clone(), Circle) : c._r = _r + offsetDist
            Return New DBObjectCollection() From {c}
        End Function
        Friend Overrides Function Describe() As String
            Return "center=" & FmtPt(_c) & " radius=" & Fmt(_r)
        End Function
    End Class

    Public Class Arc
        Inherits Curve
        Friend _c As Point3d
        Friend _r, _sa, _ea As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Thickness As Double
        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, radius As Double, startAngle As Double, endAngle As Double)
            _c = center : _r = radius : _sa = Norm(startAngle) : _ea = Norm(endAngle)
        End Sub
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double, startAngle As Double, endAngle As Double)
            Me.New(center, radius, startAngle, endAngle)
            Me.Normal = normal
        End Sub
        Public Property Center As Point3d
            Get
                Return _c
            End Get
            Set(value As Point3d)
                CheckWrite() : _c = value
            End Set
        End Property
        Public Property Radius As Double
            Get
                Return _r
            End Get
            Set(value As Double)
                CheckWrite() : _r = value
            End Set
        End Property
        Public Property StartAngle As Double
            Get
                Return _sa
            End Get
            Set(value As Double)
                CheckWrite() : _sa = Norm(value)
            End Set
        End Property
        Public Property EndAngle As Double
            Get
                Return _ea
            End Get
            Set(value As Double)
                CheckWrite() : _ea = Norm(value)
            End Set
        End Property
        Public ReadOnly Property TotalAngle As Double
            Get
                Return Pieces()(0).Sweep
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return _r * TotalAngle
            End Get
        End Property
        Public Overrides ReadOnly Property StartParam As Double
            Get
                Return _sa
            End Get
        End Property
        Public Overrides ReadOnly Property EndParam As Double
            Get
                Return _sa + TotalAngle
            End Get
        End Property
        Public Overrides Function GetDistanceAtParameter(param As Double) As Double
            Return (param - _sa) * _r
        End Function
        Public Overrides Function GetParameterAtDistance(dist As Double) As Double
            Return _sa + dist / _r
        End Function
        Friend Overrides Function DefPoints() As Point3d()
            Return {_c, StartPoint, EndPoint}
        End Function
        Friend Overrides Function ExtentPoints() As Point3d()
            Dim pts As New List(Of Point3d) From {StartPoint, EndPoint}
            Dim pc = Pieces()(0)
            For k = 0 To 3
                Dim a = k * Math.PI / 2
                If Norm(a - _sa) <= pc.Sweep Then pts.Add(MkPt(_c.X + _r * Math.Cos(a), _c.Y + _r * Math.Sin(a), _c.Z))
            Next
            Return pts.ToArray()
        End Function
        Friend Overrides Function Pieces() As List(Of CurvePiece)
            Return New List(Of CurvePiece) From {CurvePiece.Arc(_c, _r, _sa, _ea)}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            CheckWrite()
            Dim s = StartPoint.TransformBy(m), e = EndPoint.TransformBy(m)
            _c = _c.TransformBy(m) : _r *= ScaleOf(m)
            If Mirrors(m) Then Dim t = s : s = e : e = t
            _sa = Norm(Math.Atan2(s.Y - _c.Y, s.X - _c.X)) : _ea = Norm(Math.Atan2(e.Y - _c.Y, e.X - _c.X))
        End Sub
        Public Overrides Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            If _r + offsetDist <= 0 Then Throw New Runtime.Exception(ErrorStatus.InvalidInput)
            Dim c = DirectCast(Clone(), Arc) : c._r = _r + offsetDist
            Return New DBObjectCollection() From {c}
        End Function
        Friend Overrides Function Describe() As String
            Return "center=" & FmtPt(_c) & " radius=" & Fmt(_r) & " start=" & Fmt(_sa * 180 / Math.PI) & " end=" & Fmt(_ea * 180 / Math.PI)
        End Function
    End Class

    ''' <summary>Lightweight polyline: 2D vertices with bulges and widths, at an elevation.</summary>
    Public Class Polyline
        Inherits Curve
        Friend _v As New List(Of PolyVertex)
        Friend _closed As Boolean
        Public Property Elevation As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Thickness As Double
        Public Property Plinegen As Boolean
        Friend Structure PolyVertex
            Public Pt As Point2d
            Public Bulge, SW, EW As Double
        End Structure
        Public Sub New()
        End Sub
        Public Sub New(vertices As Integer)
        End Sub
        Public Overloads Property Closed As Boolean
            Get
                Return _closed
            End Get
            Set(value As Boolean)
                CheckWrite() : _closed = value
            End Set
        End Property
        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return _v.Count
            End Get
        End Property
        Public Property ConstantWidth As Double
            Get
                Return If(_v.Count = 0, 0, _v(0).SW)
            End Get
            Set(value As Double)
                CheckWrite()
                For i = 0 To _v.Count - 1
                    Dim x = _v(i) : x.SW = value : x.EW = value : _v(i) = x
                Next
            End Set
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return TotalLength()
            End Get
        End Property
        Public Sub AddVertexAt(index As Integer, pt As Point2d, bulge As Double, startWidth As Double, endWidth As Double)
            CheckWrite()
            _v.Insert(index, New PolyVertex With {.Pt = pt, .Bulge = bulge, .SW = startWidth, .EW = endWidth})
        End Sub
        Public Sub RemoveVertexAt(index As Integer)
            CheckWrite() : _v.RemoveAt(index)
        End Sub
        Public Function GetPoint2dAt(index As Integer) As Point2d
            Return _v(index).Pt
        End Function
        Public Function GetPoint3dAt(index As Integer) As Point3d
            Return MkPt(_v(index).Pt.X, _v(index).Pt.Y, Elevation)
        End Function
        Public Sub SetPointAt(index As Integer, pt As Point2d)
            CheckWrite() : Dim x = _v(index) : x.Pt = pt : _v(index) = x
        End Sub
        Public Function GetBulgeAt(index As Integer) As Double
            Return _v(index).Bulge
        End Function
        Public Sub SetBulgeAt(index As Integer, bulge As Double)
            CheckWrite() : Dim x = _v(index) : x.Bulge = bulge : _v(index) = x
        End Sub
        Public Function GetStartWidthAt(index As Integer) As Double
            Return _v(index).SW
        End Function
        Public Function GetEndWidthAt(index As Integer) As Double
            Return _v(index).EW
        End Function
        Public Sub SetStartWidthAt(index As Integer, w As Double)
            CheckWrite() : Dim x = _v(index) : x.SW = w : _v(index) = x
        End Sub
        Public Sub SetEndWidthAt(index As Integer, w As Double)
            CheckWrite() : Dim x = _v(index) : x.EW = w : _v(index) = x
        End Sub
        Public Function GetSegmentType(index As Integer) As SegmentType
            If index >= SegCount() Then Return SegmentType.Empty
            Return If(_v(index).Bulge = 0, SegmentType.Line, SegmentType.Arc)
        End Function
        Public Function GetLineSegmentAt(index As Integer) As LineSegment3d
            Dim pc = Seg(index)
            Return New LineSegment3d(pc.A, pc.B)
        End Function
        Private Function SegCount() As Integer
            Return If(_closed, _v.Count, Math.Max(0, _v.Count - 1))
        End Function
        Private Function Seg(i As Integer) As CurvePiece
            Dim a = GetPoint3dAt(i), b = GetPoint3dAt((i + 1) Mod _v.Count)
            Dim bulge = _v(i).Bulge
            If bulge = 0 Then Return CurvePiece.Line(a, b)
            Dim theta = 4 * Math.Atan(bulge)
            Dim chord = a.DistanceTo(b)
            Dim r = chord / (2 * Math.Sin(Math.Abs(theta) / 2))
            Dim mid = MkPt((a.X + b.X) / 2, (a.Y + b.Y) / 2, a.Z)
            Dim h = r * Math.Cos(theta / 2)
            Dim dir = a.GetVectorTo(b).GetNormal()
            Dim left = New Vector3d(-dir.Y, dir.X, 0)
            Dim c = mid + left * (h * Math.Sign(bulge))
            Dim sa = Math.Atan2(a.Y - c.Y, a.X - c.X), ea = Math.Atan2(b.Y - c.Y, b.X - c.X)
            Dim pc = If(bulge > 0, CurvePiece.Arc(c, r, sa, ea), CurvePiece.Arc(c, r, ea, sa))
            If bulge < 0 Then Dim t = pc.A : pc.A = pc.B : pc.B = t : pc.Reversed = True
            Return pc
        End Function
        Friend Overrides Function Pieces() As List(Of CurvePiece)
            Dim r As New List(Of CurvePiece)
            For i = 0 To SegCount() - 1 : r.Add(Seg(i)) : Next
            If r.Count = 0 AndAlso _v.Count = 1 Then r.Add(CurvePiece.Line(GetPoint3dAt(0), GetPoint3dAt(0)))
            Return r
        End Function
        Public Overrides Property StartPoint As Point3d
            Get
                Return GetPoint3dAt(0)
            End Get
            Set(value As Point3d)
                SetPointAt(0, New Point2d(value.X, value.Y))
            End Set
        End Property
        Public Overrides Property EndPoint As Point3d
            Get
                Return If(_closed, GetPoint3dAt(0), GetPoint3dAt(_v.Count - 1))
            End Get
            Set(value As Point3d)
                SetPointAt(_v.Count - 1, New Point2d(value.X, value.Y))
            End Set
        End Property
        Public Overrides ReadOnly Property EndParam As Double
            Get
                Return SegCount()
            End Get
        End Property
        Public Overrides Function GetDistanceAtParameter(param As Double) As Double
            Dim i = CInt(Math.Floor(param)), acc = 0.0
            Dim ps = Pieces()
            For k = 0 To Math.Min(i, ps.Count) - 1 : acc += ps(k).Length : Next
            If i < ps.Count Then acc += (param - i) * ps(i).Length
            Return acc
        End Function
        Public Overrides Function GetParameterAtDistance(dist As Double) As Double
            Dim ps = Pieces()
            For k = 0 To ps.Count - 1
                If dist <= ps(k).Length + 0.000000001 Then Return k + If(ps(k).Length = 0, 0, Math.Min(dist, ps(k).Length) / ps(k).Length)
                dist -= ps(k).Length
            Next
            Return ps.Count
        End Function
        Friend Overrides Function DefPoints() As Point3d()
            Return Enumerable.Range(0, _v.Count).Select(Function(i) GetPoint3dAt(i)).ToArray()
        End Function
        Friend Overrides Function ExtentPoints() As Point3d()
            Dim pts As New List(Of Point3d)(DefPoints())
            For Each pc In Pieces().Where(Function(x) x.IsArc)
                For k = 0 To 3
                    Dim a = k * Math.PI / 2
                    If Norm(a - pc.S) <= pc.Sweep Then pts.Add(MkPt(pc.C.X + pc.R * Math.Cos(a), pc.C.Y + pc.R * Math.Sin(a), pc.C.Z))
                Next
            Next
            Return pts.ToArray()
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            CheckWrite()
            Dim flip = Mirrors(m)
            For i = 0 To _v.Count - 1
                Dim q = GetPoint3dAt(i).TransformBy(m)
                Dim x = _v(i) : x.Pt = New Point2d(q.X, q.Y) : x.SW *= ScaleOf(m) : x.EW *= ScaleOf(m)
                If flip Then x.Bulge = -x.Bulge
                _v(i) = x
            Next
            Elevation = New Point3d(0, 0, Elevation).TransformBy(m).Z
        End Sub
        ''' <summary>
        ''' Arc segments are offset here as if they were straight chords, with their bulges kept,
        ''' and widths are left unchanged. AutoCAD instead offsets an arc segment about its own
        ''' centre, changing its radius.
        ''' </summary>
        Public Overrides Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            ' Each straight segment moves to its right by the distance (left for negative); corners meet by intersection.
            Dim n = _v.Count
            If n < 2 Then Throw New Runtime.Exception(ErrorStatus.InvalidInput)
            Dim segs = SegCount()
            Dim lines As New List(Of Tuple(Of Point3d, Point3d))
            For i = 0 To segs - 1
                Dim pc = Seg(i)
                Dim a = GetPoint3dAt(i), b = GetPoint3dAt((i + 1) Mod n)
                Dim dir = a.GetVectorTo(b).GetNormal()
                Dim right = New Vector3d(dir.Y, -dir.X, 0) * offsetDist
                lines.Add(Tuple.Create(a + right, b + right))
            Next
            Dim res = DirectCast(Clone(), Polyline)
            For i = 0 To n - 1
                Dim p As Point3d
                Dim prevI = If(i = 0, If(_closed, segs - 1, -1), i - 1)
                Dim nextI = If(i < segs, i, -1)
                If prevI >= 0 AndAlso nextI >= 0 Then
                    p = LineX(lines(prevI), lines(nextI))
                ElseIf nextI >= 0 Then
                    p = lines(nextI).Item1
                Else
                    p = lines(prevI).Item2
                End If
                Dim x = res._v(i) : x.Pt = New Point2d(p.X, p.Y)
                res._v(i) = x
            Next
            Return New DBObjectCollection() From {res}
        End Function
        Private Shared Function LineX(l1 As Tuple(Of Point3d, Point3d), l2 As Tuple(Of Point3d, Point3d)) As Point3d
            Dim d1 = l1.Item1.GetVectorTo(l1.Item2), d2 = l2.Item1.GetVectorTo(l2.Item2)
            Dim den = d1.X * d2.Y - d1.Y * d2.X
            If Math.Abs(den) < 0.000000000001 Then Return l2.Item1
            Dim t = ((l2.Item1.X - l1.Item1.X) * d2.Y - (l2.Item1.Y - l1.Item1.Y) * d2.X) / den
            Return l1.Item1 + d1 * t
        End Function
        Friend Overrides Function Describe() As String
            Dim sb As New Text.StringBuilder()
            sb.Append("closed=" & If(_closed, 1, 0) & " elevation=" & Fmt(Elevation) & " vertices=")
            sb.Append(String.Join(";", _v.Select(Function(x) FmtPt2(x.Pt) & If(x.Bulge <> 0, "b" & Fmt(x.Bulge), "") & If(x.SW <> 0 OrElse x.EW <> 0, "w" & Fmt(x.SW) & "/" & Fmt(x.EW), ""))))
            Return sb.ToString()
        End Function
    End Class

    Public Enum SegmentType
        Line = 0
        Arc = 1
        Coincident = 2
        Point = 3
        Empty = 4
    End Enum

    Public Enum Poly2dType
        SimplePoly = 0
        FitCurvePoly = 1
        QuadSplinePoly = 2
        CubicSplinePoly = 3
    End Enum
    Public Enum Poly3dType
        SimplePoly = 0
        QuadSplinePoly = 1
        CubicSplinePoly = 2
    End Enum

    Public Class Vertex2d
        Inherits Entity
        Public Property Position As Point3d
        Public Property Bulge As Double
        Public Property StartWidth As Double
        Public Property EndWidth As Double
        Public Sub New()
        End Sub
        ''' <summary>
        ''' The tangent argument is ignored and no tangent is stored, unlike AutoCAD's Vertex2d,
        ''' which keeps it.
        ''' </summary>
        Public Sub New(position As Point3d, bulge As Double, startWidth As Double, endWidth As Double, tangent As Double)
            Me.Position = position : Me.Bulge = bulge : Me.StartWidth = startWidth : Me.EndWidth = endWidth
        End Sub
        Public Overrides Sub TransformBy(m As Matrix3d)
            Position = Position.TransformBy(m)
        End Sub
    End Class

    Public Class PolylineVertex3d
        Inherits Entity
        Public Property Position As Point3d
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d)
            Me.Position = position
        End Sub
        Public Overrides Sub TransformBy(m As Matrix3d)
            Position = Position.TransformBy(m)
        End Sub
    End Class

    ''' <summary>Old-style polylines: vertices are sub-entities of their own.</summary>
    Public MustInherit Class PolylineBase
        Inherits Curve
        Friend _verts As New List(Of Point3d)
        Friend _bulges As New List(Of Double)
        Friend _closed As Boolean
        Public Overloads Property Closed As Boolean
            Get
                Return _closed
            End Get
            Set(value As Boolean)
                CheckWrite() : _closed = value
            End Set
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return TotalLength()
            End Get
        End Property
        Friend Overrides Function DefPoints() As Point3d()
            Return _verts.ToArray()
        End Function
        ''' <summary>
        ''' Every vertex is flattened here to the first vertex's Z before building pieces. A
        ''' Polyline3d with varying heights therefore measures lengths, points and intersections in
        ''' that plane, not in 3D as AutoCAD does.
        ''' </summary>
        Friend Overrides Function Pieces() As List(Of CurvePiece)
            Dim pl As New Polyline()
            For i = 0 To _verts.Count - 1
                pl._v.Add(New Polyline.PolyVertex With {.Pt = New Point2d(_verts(i).X, _verts(i).Y), .Bulge = _bulges(i)})
            Next
            pl._closed = _closed
            pl.Elevation = If(_verts.Count > 0, _verts(0).Z, 0)
            Return pl.Pieces()
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            CheckWrite()
            For i = 0 To _verts.Count - 1 : _verts(i) = _verts(i).TransformBy(m) : Next
        End Sub
        Public Overrides Sub Explode(entitySet As DBObjectCollection)
            For Each pc In Pieces()
                Dim e As Entity = If(pc.IsArc, New Arc(pc.C, pc.R, pc.S, pc.E), New Line(pc.A, pc.B))
                e._layer = _layer : e._color = _color : e._linetype = _linetype
                entitySet.Add(e)
            Next
        End Sub
        Friend Overrides Function Describe() As String
            Return "closed=" & If(_closed, 1, 0) & " vertices=" & String.Join(";", _verts.Select(Function(v) FmtPt(v)))
        End Function
    End Class

    Public Class Polyline2d
        Inherits PolylineBase
        Public Property Elevation As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property PolyType As Poly2dType
        Public Property ConstantWidth As Double
        Public Sub New()
        End Sub
        Public Sub New(type As Poly2dType, vertices As Point3dCollection, elevation As Double, closed As Boolean, startWidth As Double, endWidth As Double, bulges As DoubleCollection)
            PolyType = type : Me.Elevation = elevation : _closed = closed
            For i = 0 To vertices.Count - 1
                _verts.Add(MkPt(vertices(i).X, vertices(i).Y, elevation))
                _bulges.Add(If(bulges IsNot Nothing AndAlso i < bulges.Count, bulges(i), 0))
            Next
        End Sub
        ''' <summary>
        ''' Only the vertex's XY position and bulge are copied here, its widths are dropped, and
        ''' Null is returned. AutoCAD instead makes the vertex an object owned by the polyline in
        ''' the database and returns its id.
        ''' </summary>
        Public Function AppendVertex(v As Vertex2d) As ObjectId
            CheckWrite()
            _verts.Add(MkPt(v.Position.X, v.Position.Y, Elevation)) : _bulges.Add(v.Bulge)
            Return ObjectId.Null
        End Function
    End Class

    Public Class Polyline3d
        Inherits PolylineBase
        Public Property PolyType As Poly3dType
        Public Sub New()
        End Sub
        Public Sub New(type As Poly3dType, vertices As Point3dCollection, closed As Boolean)
            PolyType = type : _closed = closed
            For Each v As Point3d In vertices : _verts.Add(v) : _bulges.Add(0) : Next
        End Sub
        ''' <summary>
        ''' The position is copied and Null is returned here, whereas AutoCAD adds the vertex to the
        ''' database as a sub-entity of the polyline and returns its id.
        ''' </summary>
        Public Function AppendVertex(v As PolylineVertex3d) As ObjectId
            CheckWrite() : _verts.Add(v.Position) : _bulges.Add(0)
            Return ObjectId.Null
        End Function
    End Class

    Public Class Ellipse
        Inherits Curve
        Public Property Center As Point3d
        Public Property MajorAxis As Vector3d = Vector3d.XAxis
        Public Property RadiusRatio As Double = 1
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property StartAngle As Double
        Public Property EndAngle As Double = 2 * Math.PI
        Friend Overrides Function Pieces() As List(Of CurvePiece)
            ' Approximated by 64 chords.
            Dim r As New List(Of CurvePiece)
            Dim a = MajorAxis.Length, b = a * RadiusRatio, rot = Math.Atan2(MajorAxis.Y, MajorAxis.X)
            Dim prev As Point3d = Nothing
            For k = 0 To 64
                Dim t = StartAngle + (EndAngle - StartAngle) * k / 64
                Dim x = a * Math.Cos(t), y = b * Math.Sin(t)
                Dim q = MkPt(Center.X + x * Math.Cos(rot) - y * Math.Sin(rot), Center.Y + x * Math.Sin(rot) + y * Math.Cos(rot), Center.Z)
                If k > 0 Then r.Add(CurvePiece.Line(prev, q))
                prev = q
            Next
            Return r
        End Function
        Friend Overrides Function ExtentPoints() As Point3d()
            Return Pieces().Select(Function(x) x.A).ToArray()
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            CheckWrite() : Center = Center.TransformBy(m) : MajorAxis = MajorAxis.TransformBy(m)
        End Sub
        Friend Overrides Function Describe() As String
            Return "center=" & FmtPt(Center) & " major=" & Fmt(MajorAxis.X) & "," & Fmt(MajorAxis.Y) & " ratio=" & Fmt(RadiusRatio)
        End Function
    End Class

    Public Class Spline
        Inherits Curve
        Friend _fit As New List(Of Point3d)
        Public ReadOnly Property NumFitPoints As Integer
            Get
                Return _fit.Count
            End Get
        End Property
        Friend Overrides Function DefPoints() As Point3d()
            Return _fit.ToArray()
        End Function
        ''' <summary>
        ''' A spline is treated here as straight chords between its fit points, so its length,
        ''' points and intersections differ from AutoCAD's smooth curve through them.
        ''' </summary>
        Friend Overrides Function Pieces() As List(Of CurvePiece)
            Dim r As New List(Of CurvePiece)
            For i = 0 To _fit.Count - 2 : r.Add(CurvePiece.Line(_fit(i), _fit(i + 1))) : Next
            Return r
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            CheckWrite()
            For i = 0 To _fit.Count - 1 : _fit(i) = _fit(i).TransformBy(m) : Next
        End Sub
    End Class

    Public Class Xline
        Inherits Curve
        Public Property BasePoint As Point3d
        Public Property UnitDir As Vector3d = Vector3d.XAxis
        Public Property SecondPoint As Point3d
            Get
                Return BasePoint + UnitDir
            End Get
            Set(value As Point3d)
                UnitDir = BasePoint.GetVectorTo(value).GetNormal()
            End Set
        End Property
        Friend Overrides Function Pieces() As List(Of CurvePiece)
            ' A finite segment reaching 1000000 units each way from the base point stands for the
            ' line here. Queries and intersections beyond that reach miss it, unlike AutoCAD's
            ' unbounded Xline.
            Return New List(Of CurvePiece) From {CurvePiece.Line(BasePoint - UnitDir * 1000000.0, BasePoint + UnitDir * 1000000.0)}
        End Function
        Friend Overrides Function DefPoints() As Point3d()
            Return {BasePoint}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            CheckWrite() : BasePoint = BasePoint.TransformBy(m) : UnitDir = UnitDir.TransformBy(m).GetNormal()
        End Sub
        Friend Overrides Function Describe() As String
            Return "base=" & FmtPt(BasePoint) & " dir=" & Fmt(UnitDir.X) & "," & Fmt(UnitDir.Y)
        End Function
    End Class

    Public Class Ray
        Inherits Xline
        Friend Overrides Function Pieces() As List(Of CurvePiece)
            ' The ray ends 1000000 units from its base point here, unlike AutoCAD's ray, which
            ' runs on without end.
            Return New List(Of CurvePiece) From {CurvePiece.Line(BasePoint, BasePoint + UnitDir * 1000000.0)}
        End Function
    End Class

End Namespace
