' Stand-in for AutoCAD's managed API: Autodesk.AutoCAD.EditorInput selection sets and filters (filters really filter).
Imports System.Text
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.EditorInput

    Public Enum SelectionMethod
        Unavailable = -1
        NonGraphical = 0
        PickPoint = 1
        Window = 2
        Crossing = 3
        Fence = 4
        SubEntity = 5
    End Enum

    Public Class SelectedObject
        Public ReadOnly Property ObjectId As ObjectId
        Public ReadOnly Property SelectionMethod As SelectionMethod
        Public ReadOnly Property GraphicsSystemMarker As IntPtr
        Public Sub New(id As ObjectId, method As SelectionMethod, gsMarker As IntPtr)
            ObjectId = id
            SelectionMethod = method
            GraphicsSystemMarker = gsMarker
        End Sub
        Public Function GetSubentities() As Object()
            ' This stub always returns an empty Object array, whatever the selection method.
            ' AutoCAD's GetSubentities returns SelectedSubObject items for the sub-entities that
            ' were picked.
            Return New Object() {}
        End Function
    End Class

    Public Class SelectionSet
        Implements ICollection, IEnumerable
        Private ReadOnly _items As New List(Of SelectedObject)
        Friend Sub New(items As IEnumerable(Of SelectedObject))
            _items.AddRange(items)
        End Sub
        Public Shared Function FromObjectIds(ids As ObjectId()) As SelectionSet
            Return New SelectionSet(If(ids, {}).Select(Function(i) New SelectedObject(i, SelectionMethod.NonGraphical, IntPtr.Zero)))
        End Function
        Public ReadOnly Property Count As Integer Implements ICollection.Count
            Get
                Return _items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As SelectedObject
            Get
                Return _items(index)
            End Get
        End Property
        Public Function GetObjectIds() As ObjectId()
            Return _items.Select(Function(s) s.ObjectId).ToArray()
        End Function
        Public Sub CopyTo(array As SelectedObject(), index As Integer)
            _items.CopyTo(array, index)
        End Sub
        Private Sub CopyTo1(array As Array, index As Integer) Implements ICollection.CopyTo
            For i = 0 To _items.Count - 1
                array.SetValue(_items(i), index + i)
            Next
        End Sub
        Public ReadOnly Property IsSynchronized As Boolean Implements ICollection.IsSynchronized
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property SyncRoot As Object Implements ICollection.SyncRoot
            Get
                Return _items
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
        Public Overrides Function ToString() As String
            Return "(" & String.Join(",", _items.Select(Function(s) s.ObjectId.ToString())) & ")"
        End Function
    End Class

    Public Class SelectionFilter
        Private ReadOnly _values As TypedValue()
        Public Sub New(value As TypedValue())
            _values = If(value, {})
        End Sub
        Public Function GetFilter() As TypedValue()
            Return CType(_values.Clone(), TypedValue())
        End Function
        ''' <summary>Whether an entity passes the filter.</summary>
        Friend Function Accepts(ent As Entity) As Boolean
            Return FilterEval.Accepts(_values, ent)
        End Function
    End Class

    ''' <summary>Evaluates filter lists as AutoCAD does: items are ANDed; -4 operators group them
    ''' (&lt;OR OR&gt;, &lt;AND AND&gt;, &lt;NOT NOT&gt;, &lt;XOR XOR&gt;) or compare the next number
    ''' (=, !=, &lt;, &gt;, ...); strings match as wildcard lists (wcmatch).</summary>
    Friend Module FilterEval

        Friend Function Accepts(values As TypedValue(), ent As Entity) As Boolean
            Dim pos = 0
            Dim nodes = ParseList(values, pos, Nothing)
            Return nodes.All(Function(n) n(ent))
        End Function

        Private Function ParseList(values As TypedValue(), ByRef pos As Integer, closing As String) As List(Of Func(Of Entity, Boolean))
            Dim nodes As New List(Of Func(Of Entity, Boolean))
            Dim relOp As String = Nothing
            While pos < values.Length
                Dim tv = values(pos)
                pos += 1
                If tv.TypeCode = -4 Then
                    Dim op = Convert.ToString(tv.Value).Trim().ToUpperInvariant()
                    If op.StartsWith("<") AndAlso op.Length > 1 AndAlso Char.IsLetter(op(1)) Then
                        Dim kind = op.Substring(1)
                        Dim children = ParseList(values, pos, kind & ">")
                        Select Case kind
                            Case "OR" : nodes.Add(Function(e) children.Any(Function(c) c(e)))
                            Case "AND" : nodes.Add(Function(e) children.All(Function(c) c(e)))
                            ' The operand count is not checked here: NOT inverts the AND of
                            ' however many items it encloses, and XOR is true when exactly one of
                            ' any number of items matches. AutoCAD expects exactly one operand
                            ' inside NOT and two inside XOR.
                            Case "NOT" : nodes.Add(Function(e) Not children.All(Function(c) c(e)))
                            Case "XOR" : nodes.Add(Function(e) children.Where(Function(c) c(e)).Count() = 1)
                            Case Else : Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "filter operator " & op)
                        End Select
                    ElseIf op.EndsWith(">") AndAlso op.Length > 1 AndAlso Char.IsLetter(op(0)) Then
                        If closing IsNot Nothing AndAlso op = closing Then Return nodes
                        Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "unbalanced filter operator " & op)
                    Else
                        relOp = op
                    End If
                Else
                    Dim item = tv, rel = relOp
                    relOp = Nothing
                    nodes.Add(Function(e) MatchItem(item, rel, e))
                End If
            End While
            If closing IsNot Nothing Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "filter operator " & closing & " missing")
            Return nodes
        End Function

        Private Function MatchItem(tv As TypedValue, rel As String, e As Entity) As Boolean
            Dim code = CInt(tv.TypeCode)
            Select Case code
                Case 0 : Return WcMatch(DxfNameOf(e), Convert.ToString(tv.Value))
                Case 1 : Return WcMatch(TextOf(e), Convert.ToString(tv.Value))
                Case 2 : Return WcMatch(Prop(e, "Name"), Convert.ToString(tv.Value))
                Case 5 : Return WcMatch(e.Handle.ToString(), Convert.ToString(tv.Value))
                Case 6 : Return WcMatch(Prop(e, "Linetype"), Convert.ToString(tv.Value))
                Case 7 : Return WcMatch(Prop(e, "TextStyleName"), Convert.ToString(tv.Value))
                Case 8 : Return WcMatch(e.Layer, Convert.ToString(tv.Value))
                Case 62 : Return Compare(CDbl(e.ColorIndex), tv.Value, rel)
                Case 67 : Return Compare(If(InPaperSpace(e), 1.0, 0.0), tv.Value, rel)
                Case 410 : Return WcMatch(LayoutNameOf(e), Convert.ToString(tv.Value))
                Case 40
                    Dim v = NumProp(e, "Height", "TextHeight", "Radius")
                    Return v.HasValue AndAlso Compare(v.Value, tv.Value, rel)
                Case 370 : Return Compare(CDbl(CInt(e.LineWeight)), tv.Value, rel)
                Case 1001
                    Try
                        Return e.GetXDataForApplication(Convert.ToString(tv.Value)) IsNot Nothing
                    Catch
                        Return False
                    End Try
                Case Else
                    ' Any group code not listed above accepts every entity in this stub, so a
                    ' filter on such a code never narrows the selection. AutoCAD filters on
                    ' further codes too, such as 10 for point values or 39 for thickness.
                    Return True
            End Select
        End Function

        Private Function Compare(actual As Double, wanted As Object, rel As String) As Boolean
            Dim w As Double
            Try
                w = Convert.ToDouble(wanted, Globalization.CultureInfo.InvariantCulture)
            Catch
                Return False
            End Try
            Select Case If(rel, "=")
                Case "*" : Return True
                Case "=" : Return actual = w
                Case "!=", "/=", "<>" : Return actual <> w
                Case "<" : Return actual < w
                Case "<=" : Return actual <= w
                Case ">" : Return actual > w
                Case ">=" : Return actual >= w
                Case "&" : Return (CLng(actual) And CLng(w)) <> 0
                Case "&=" : Return (CLng(actual) And CLng(w)) = CLng(w)
                Case Else : Return actual = w
            End Select
        End Function

        Friend Function DxfNameOf(o As DBObject) As String
            Dim n As String = Nothing
            Try
                n = o.GetRXClass().DxfName
            Catch
            End Try
            If String.IsNullOrEmpty(n) Then n = o.GetType().Name.ToUpperInvariant()
            Return n
        End Function

        Friend Function TextOf(e As Entity) As String
            For Each name In {"TextString", "Contents", "DimensionText"}
                Dim v = Prop(e, name)
                If v IsNot Nothing Then Return v
            Next
            Return ""
        End Function

        Friend Function Prop(o As Object, name As String) As String
            Try
                Dim p = o.GetType().GetProperty(name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
                If p Is Nothing OrElse p.GetIndexParameters().Length > 0 Then Return Nothing
                Return Convert.ToString(p.GetValue(o, Nothing), Globalization.CultureInfo.InvariantCulture)
            Catch
                Return Nothing
            End Try
        End Function

        Private Function NumProp(o As Object, ParamArray names As String()) As Double?
            For Each name In names
                Try
                    Dim p = o.GetType().GetProperty(name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
                    If p Is Nothing Then Continue For
                    Dim v = p.GetValue(o, Nothing)
                    If v Is Nothing Then Continue For
                    Return Convert.ToDouble(v, Globalization.CultureInfo.InvariantCulture)
                Catch
                End Try
            Next
            Return Nothing
        End Function

        Friend Function OwnerBlock(e As Entity) As BlockTableRecord
            Try
                Return TryCast(e.OwnerId.Obj, BlockTableRecord)
            Catch
                Return Nothing
            End Try
        End Function

        Private Function InPaperSpace(e As Entity) As Boolean
            Dim b = OwnerBlock(e)
            Return b IsNot Nothing AndAlso b.IsLayout AndAlso Not String.Equals(b.Name, BlockTableRecord.ModelSpace, StringComparison.OrdinalIgnoreCase)
        End Function

        Private Function LayoutNameOf(e As Entity) As String
            Dim b = OwnerBlock(e)
            If b Is Nothing OrElse Not b.IsLayout Then Return ""
            Try
                Return DirectCast(b.LayoutId.Obj, Layout).LayoutName
            Catch
                Return If(InPaperSpace(e), "", "Model")
            End Try
        End Function

        ''' <summary>AutoCAD's wcmatch: comma-separated patterns; # digit, @ letter, . other, * any run,
        ''' ? one character, ~ negation, [...] sets, ` escape; not case-sensitive.</summary>
        Friend Function WcMatch(text As String, pattern As String) As Boolean
            text = If(text, "")
            For Each pat In SplitPatterns(If(pattern, ""))
                Dim neg = pat.StartsWith("~") AndAlso pat.Length > 1
                Dim body = If(neg, pat.Substring(1), pat)
                Dim ok = Regex.IsMatch(text, "^" & ToRegex(body) & "$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                If ok Xor neg Then Return True
            Next
            Return False
        End Function

        Private Function SplitPatterns(pattern As String) As List(Of String)
            Dim res As New List(Of String)
            Dim sb As New StringBuilder()
            Dim inSet = False
            Dim i = 0
            While i < pattern.Length
                Dim c = pattern(i)
                If c = "`"c AndAlso i + 1 < pattern.Length Then
                    sb.Append(c).Append(pattern(i + 1)) : i += 2 : Continue While
                End If
                If c = "["c Then inSet = True
                If c = "]"c Then inSet = False
                If c = ","c AndAlso Not inSet Then
                    res.Add(sb.ToString()) : sb.Clear()
                Else
                    sb.Append(c)
                End If
                i += 1
            End While
            res.Add(sb.ToString())
            Return res
        End Function

        Private Function ToRegex(p As String) As String
            Dim sb As New StringBuilder()
            Dim i = 0
            While i < p.Length
                Dim c = p(i)
                Select Case c
                    Case "`"c
                        If i + 1 < p.Length Then sb.Append(Regex.Escape(p(i + 1).ToString())) : i += 1
                    Case "#"c : sb.Append("[0-9]")
                    Case "@"c : sb.Append("\p{L}")
                    Case "."c : sb.Append("[^\p{L}0-9]")
                    Case "*"c : sb.Append(".*")
                    Case "?"c : sb.Append(".")
                    Case "["c
                        Dim j = p.IndexOf("]"c, i + 2)
                        If j < 0 Then
                            sb.Append("\[")
                        Else
                            Dim setBody = p.Substring(i + 1, j - i - 1)
                            Dim neg = setBody.StartsWith("~")
                            If neg Then setBody = setBody.Substring(1)
                            sb.Append("[").Append(If(neg, "^", ""))
                            For Each ch In setBody
                                If ch = "-"c Then sb.Append("-") Else sb.Append(Regex.Escape(ch.ToString()).Replace("]", "\]"))
                            Next
                            sb.Append("]")
                            i = j
                        End If
                    Case Else : sb.Append(Regex.Escape(c.ToString()))
                End Select
                i += 1
            End While
            Return sb.ToString()
        End Function
    End Module

    ''' <summary>Plane geometry of the selection modes (window, crossing, fence, polygons) in UCS XY.</summary>
    Friend Module SelectGeometry

        ''' <summary>The entity as a point chain (and whether it is a closed area such as an extents box),
        ''' in the coordinates of toUcs.</summary>
        Friend Function Outline(e As Entity, toUcs As Matrix3d, ByRef closed As Boolean) As List(Of Point2d)
            Dim pts As New List(Of Point2d)
            closed = False
            Try
                Dim pieces = e.Pieces()
                If pieces IsNot Nothing AndAlso pieces.Count > 0 Then
                    For Each pc In pieces
                        Dim n = If(pc.IsArc, Math.Max(8, CInt(Math.Ceiling(pc.Sweep / (Math.PI / 32)))), 1)
                        For k = 0 To n
                            If k = 0 AndAlso pts.Count > 0 Then Continue For
                            pts.Add(To2d(pc.PointAt(pc.Length * k / n), toUcs))
                        Next
                    Next
                    Return pts
                End If
            Catch
            End Try
            Try
                Dim ext = e.GeometricExtents
                Dim a = ext.MinPoint, b = ext.MaxPoint
                For Each p In {New Point3d(a.X, a.Y, a.Z), New Point3d(b.X, a.Y, a.Z), New Point3d(b.X, b.Y, a.Z), New Point3d(a.X, b.Y, a.Z)}
                    pts.Add(To2d(p, toUcs))
                Next
                closed = Not (a.X = b.X AndAlso a.Y = b.Y)
                If Not closed Then pts.RemoveRange(1, 3)
            Catch
                For Each name In {"Position", "StartPoint", "Center"}
                    Try
                        Dim pi = e.GetType().GetProperty(name)
                        If pi IsNot Nothing Then pts.Add(To2d(CType(pi.GetValue(e, Nothing), Point3d), toUcs)) : Exit For
                    Catch
                    End Try
                Next
            End Try
            Return pts
        End Function

        Private Function To2d(p As Point3d, m As Matrix3d) As Point2d
            Dim q = p.TransformBy(m)
            Return New Point2d(q.X, q.Y)
        End Function

        Friend Function Segments(pts As List(Of Point2d), closed As Boolean) As List(Of Point2d())
            Dim segs As New List(Of Point2d())
            For i = 0 To pts.Count - 2
                segs.Add({pts(i), pts(i + 1)})
            Next
            If closed AndAlso pts.Count > 2 Then segs.Add({pts(pts.Count - 1), pts(0)})
            If pts.Count = 1 Then segs.Add({pts(0), pts(0)})
            Return segs
        End Function

        Friend Function InsidePolygon(p As Point2d, poly As IList(Of Point2d)) As Boolean
            Dim inside = False
            Dim j = poly.Count - 1
            For i = 0 To poly.Count - 1
                Dim a = poly(i), b = poly(j)
                If (a.Y > p.Y) <> (b.Y > p.Y) Then
                    Dim x = (b.X - a.X) * (p.Y - a.Y) / (b.Y - a.Y) + a.X
                    If p.X < x Then inside = Not inside
                End If
                j = i
            Next
            Return inside
        End Function

        Friend Function SegmentsCross(a As Point2d, b As Point2d, c As Point2d, d As Point2d) As Boolean
            Dim d1 = Orient(c, d, a), d2 = Orient(c, d, b), d3 = Orient(a, b, c), d4 = Orient(a, b, d)
            If ((d1 > 0 AndAlso d2 < 0) OrElse (d1 < 0 AndAlso d2 > 0)) AndAlso ((d3 > 0 AndAlso d4 < 0) OrElse (d3 < 0 AndAlso d4 > 0)) Then Return True
            Return (d1 = 0 AndAlso OnSeg(c, d, a)) OrElse (d2 = 0 AndAlso OnSeg(c, d, b)) OrElse
                   (d3 = 0 AndAlso OnSeg(a, b, c)) OrElse (d4 = 0 AndAlso OnSeg(a, b, d))
        End Function

        Private Function Orient(a As Point2d, b As Point2d, c As Point2d) As Double
            Dim v = (b.X - a.X) * (c.Y - a.Y) - (b.Y - a.Y) * (c.X - a.X)
            Return If(Math.Abs(v) < 0.000000000001, 0, v)
        End Function

        Private Function OnSeg(a As Point2d, b As Point2d, p As Point2d) As Boolean
            Return p.X >= Math.Min(a.X, b.X) - 0.000000001 AndAlso p.X <= Math.Max(a.X, b.X) + 0.000000001 AndAlso
                   p.Y >= Math.Min(a.Y, b.Y) - 0.000000001 AndAlso p.Y <= Math.Max(a.Y, b.Y) + 0.000000001
        End Function

        ''' <summary>Window (all inside) or crossing (inside or touching) against a polygon area.</summary>
        Friend Function InArea(e As Entity, toUcs As Matrix3d, area As IList(Of Point2d), crossing As Boolean) As Boolean
            Dim closed As Boolean
            Dim pts = Outline(e, toUcs, closed)
            If pts.Count = 0 Then Return False
            If Not crossing Then Return pts.All(Function(p) InsidePolygon(p, area) OrElse OnBoundary(p, area))
            If pts.Any(Function(p) InsidePolygon(p, area)) Then Return True
            Dim edges = Segments(New List(Of Point2d)(area), True)
            For Each s In Segments(pts, closed)
                For Each ed In edges
                    If SegmentsCross(s(0), s(1), ed(0), ed(1)) Then Return True
                Next
            Next
            If closed AndAlso InsidePolygon(area(0), pts) Then Return True
            Return False
        End Function

        Private Function OnBoundary(p As Point2d, area As IList(Of Point2d)) As Boolean
            For Each s In Segments(New List(Of Point2d)(area), True)
                If SegmentsCross(s(0), s(1), p, p) Then Return True
            Next
            Return False
        End Function

        Friend Function CrossesFence(e As Entity, toUcs As Matrix3d, fence As IList(Of Point2d)) As Boolean
            Dim closed As Boolean
            Dim pts = Outline(e, toUcs, closed)
            If pts.Count = 0 Then Return False
            Dim fsegs = Segments(New List(Of Point2d)(fence), False)
            For Each s In Segments(pts, closed)
                For Each f In fsegs
                    If SegmentsCross(s(0), s(1), f(0), f(1)) Then Return True
                Next
            Next
            Return False
        End Function

        Friend Function Rect(a As Point2d, b As Point2d) As List(Of Point2d)
            Dim x0 = Math.Min(a.X, b.X), x1 = Math.Max(a.X, b.X), y0 = Math.Min(a.Y, b.Y), y1 = Math.Max(a.Y, b.Y)
            Return New List(Of Point2d) From {New Point2d(x0, y0), New Point2d(x1, y0), New Point2d(x1, y1), New Point2d(x0, y1)}
        End Function
    End Module

End Namespace
