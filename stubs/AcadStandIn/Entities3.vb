' Stand-in for AutoCAD's managed API: hatches, leaders, multileaders and their styles, viewports, tables, solids,
' regions, images, underlays and the sun.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>
    ''' Hatches, leaders, multileaders, viewports, tables, regions, solids, images, underlays and
    ''' the sun keep their geometry in Friend lists and point arrays. DefPoints, TransformBy and
    ''' Describe read from those lists, and most setters call CheckWrite before they change
    ''' anything. Hatch boundaries and Region outlines are built from the first point of each piece
    ''' that a curve's Pieces returns, and both classes take their area from those points by the
    ''' shoelace formula. MLeader stores each leader as a list of indexes into one shared list of
    ''' leader lines. Table holds a grid of cells, and its row, column and cell views read that grid
    ''' live.
    ''' </summary>
    Public Enum HatchPatternType
        UserDefined = 0
        PreDefined = 1
        CustomDefined = 2
    End Enum
    <Flags>
    Public Enum HatchLoopTypes
        [Default] = 0
        External = 1
        Polyline = 2
        Derived = 4
        Textbox = 8
        Outermost = 16
    End Enum
    Public Enum HatchStyle
        Normal = 0
        Outer = 1
        Ignore = 2
    End Enum

    Public Class Hatch
        Inherits Entity
        Friend _loops As New List(Of List(Of ObjectId))
        Friend _boundary As New List(Of Point3d)
        Public Property PatternName As String = "SOLID"
        Public Property PatternType As HatchPatternType = HatchPatternType.PreDefined
        Public Property PatternScale As Double = 1
        Public Property PatternAngle As Double
        Public Property Associative As Boolean
        Public Property Elevation As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property HatchStyle As HatchStyle
        Public Sub SetHatchPattern(patType As HatchPatternType, name As String)
            CheckWrite() : PatternType = patType : PatternName = name
        End Sub
        ''' <summary>
        ''' In this stub, loopType is ignored and each id's points are copied once, when the loop is
        ''' appended; AutoCAD uses the loop type to classify the boundary.
        ''' </summary>
        Public Sub AppendLoop(loopType As HatchLoopTypes, dbObjIds As ObjectIdCollection)
            CheckWrite()
            _loops.Add(dbObjIds.ToList())
            For Each id As ObjectId In dbObjIds
                Dim e = TryCast(id.Obj, Entity)
                If e IsNot Nothing Then
                    For Each pc In e.Pieces() : _boundary.Add(pc.A) : Next
                End If
            Next
        End Sub
        Public ReadOnly Property NumberOfLoops As Integer
            Get
                Return _loops.Count
            End Get
        End Property
        ''' <summary>
        ''' In this stub this does nothing, unlike AutoCAD, where it computes the hatch's pattern
        ''' geometry from its loops.
        ''' </summary>
        Public Sub EvaluateHatch(underEstimateNumLines As Boolean)
        End Sub
        ''' <summary>
        ''' In this stub, the first points of all loops' pieces are joined into one polygon, so arcs
        ''' become chords and inner loops are added to the outline rather than subtracted; AutoCAD
        ''' gives the hatch's true area.
        ''' </summary>
        Public ReadOnly Property Area As Double
            Get
                Dim a = 0.0
                For i = 0 To _boundary.Count - 1
                    Dim p = _boundary(i), q = _boundary((i + 1) Mod _boundary.Count)
                    a += (p.X * q.Y - q.X * p.Y) / 2
                Next
                Return Math.Abs(a)
            End Get
        End Property
        Friend Overrides Function DefPoints() As Point3d()
            Return _boundary.ToArray()
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            CheckWrite()
            For i = 0 To _boundary.Count - 1 : _boundary(i) = _boundary(i).TransformBy(m) : Next
        End Sub
        Friend Overrides Function Describe() As String
            Return "pattern=" & Quote(PatternName) & " loops=" & _loops.Count & " area=" & Fmt(Area)
        End Function
    End Class

    Public Class Leader
        Inherits Curve
        Friend _pts As New List(Of Point3d)
        Friend _style As ObjectId
        Friend _ovr As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public Property HasArrowHead As Boolean = True
        Public Property Annotation As ObjectId
        Public Property Normal As Vector3d = Vector3d.ZAxis
        ''' <summary>
        ''' In this stub this always returns True and appends without any check on the point.
        ''' </summary>
        Public Function AppendVertex(pt As Point3d) As Boolean
            CheckWrite() : _pts.Add(pt)
            Return True
        End Function
        Public Sub SetVertexAt(index As Integer, pt As Point3d)
            CheckWrite() : _pts(index) = pt
        End Sub
        Public Function VertexAt(index As Integer) As Point3d
            Return _pts(index)
        End Function
        Public ReadOnly Property NumVertices As Integer
            Get
                Return _pts.Count
            End Get
        End Property
        Public Property DimensionStyle As ObjectId
            Get
                Return DimStyleOr(_style)
            End Get
            Set(value As ObjectId)
                CheckWrite() : _style = value
            End Set
        End Property
        Public ReadOnly Property DimensionStyleName As String
            Get
                Return If(DimensionStyle.IsNull, "Standard", DirectCast(DimensionStyle.Obj, DimStyleTableRecord).Name)
            End Get
        End Property
        Private Function Dv(n As String) As Object
            Dim v As Object = Nothing
            If _ovr.TryGetValue(n, v) Then Return v
            Return If(DimensionStyle.IsNull, SystemVariables.DefaultOf(n), DirectCast(DimensionStyle.Obj, DimStyleTableRecord).GetVar(n))
        End Function
        Public Property Dimasz As Double
            Get
                Return CDbl(Dv("DIMASZ"))
            End Get
            Set(value As Double)
                CheckWrite() : _ovr("DIMASZ") = value
            End Set
        End Property
        Public Property Dimtad As Integer
            Get
                Return CInt(Dv("DIMTAD"))
            End Get
            Set(value As Integer)
                CheckWrite() : _ovr("DIMTAD") = value
            End Set
        End Property
        Public Property Dimscale As Double
            Get
                Return CDbl(Dv("DIMSCALE"))
            End Get
            Set(value As Double)
                CheckWrite() : _ovr("DIMSCALE") = value
            End Set
        End Property
        Friend Overrides Function DefPoints() As Point3d()
            Return _pts.ToArray()
        End Function
        Friend Overrides Function Pieces() As List(Of CurvePiece)
            Dim r As New List(Of CurvePiece)
            For i = 0 To _pts.Count - 2 : r.Add(CurvePiece.Line(_pts(i), _pts(i + 1))) : Next
            Return r
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            CheckWrite()
            For i = 0 To _pts.Count - 1 : _pts(i) = _pts(i).TransformBy(m) : Next
        End Sub
        Friend Overrides Function Describe() As String
            Return "vertices=" & String.Join(";", _pts.Select(Function(x) FmtPt(x)))
        End Function
    End Class

    Public Enum ContentType
        NoneContent = 0
        BlockContent = 1
        MTextContent = 2
        ToleranceContent = 3
    End Enum
    Public Enum TextAttachmentType
        AttachmentTopOfTop = 0
        AttachmentMiddleOfTop = 1
        AttachmentMiddle = 2
        AttachmentMiddleOfBottom = 3
        AttachmentBottomOfBottom = 4
        AttachmentBottomLine = 5
        AttachmentBottomOfTopLine = 6
        AttachmentBottomOfTop = 7
        AttachmentAllLine = 8
        AttachmentCenter = 9
        AttachmentLinedCenter = 10
    End Enum
    Public Enum TextAngleType
        InsertAngle = 0
        HorizontalAngle = 1
        AlwaysRightReadingAngle = 2
    End Enum
    Public Enum TextAlignmentType
        LeftAlignment = 0
        CenterAlignment = 1
        RightAlignment = 2
    End Enum
    Public Enum LeaderType
        InVisibleLeader = 0
        StraightLeader = 1
        SplineLeader = 2
    End Enum
    Public Enum LeaderDirectionType
        UnknownLeader = 0
        LeftLeader = 1
        RightLeader = 2
        TopLeader = 3
        BottomLeader = 4
    End Enum

    Public Class MLeaderStyle
        Inherits DBObject
        Friend _textStyle As ObjectId
        Public Property Name As String = ""
        Public Property ArrowSize As Double = 4
        Public Property LandingGap As Double = 2
        Public Property DoglegLength As Double = 8
        Public Property EnableDogleg As Boolean = True
        Public Property EnableLanding As Boolean = True
        Public Property TextHeight As Double = 4
        Public Property ContentType As ContentType = ContentType.MTextContent
        Public Property LeaderLineType As LeaderType = LeaderType.StraightLeader
        Public Property TextAngleType As TextAngleType = TextAngleType.HorizontalAngle
        Public Property TextAlignmentType As TextAlignmentType
        Public Property Scale As Double = 1
        Public Property ArrowSymbolId As ObjectId
        Public Property LeaderLineColor As Colors.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByBlock, 0)
        Public Property TextColor As Colors.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByBlock, 0)
        Public Property Description As String = ""
        Public Property MaxLeaderSegmentsPoints As Integer = 2
        Public Property TextStyleId As ObjectId
            Get
                Return _textStyle
            End Get
            Set(value As ObjectId)
                CheckWrite() : _textStyle = value
            End Set
        End Property
        ''' <summary>
        ''' In this stub the call is ignored, unlike AutoCAD, which stores the attachment for that
        ''' leader direction.
        ''' </summary>
        Public Sub SetTextAttachmentType(t As TextAttachmentType, d As LeaderDirectionType)
        End Sub
        ''' <summary>
        ''' In this stub every direction gives AttachmentMiddle, whatever was set, unlike AutoCAD,
        ''' which returns the attachment stored for that direction.
        ''' </summary>
        Public Function GetTextAttachmentType(d As LeaderDirectionType) As TextAttachmentType
            Return TextAttachmentType.AttachmentMiddle
        End Function
        Public Function PostMLeaderStyleToDb(db As Database, styleName As String) As ObjectId
            Dim d = DirectCast(db.MLeaderStyleDictionaryId.Obj, DBDictionary)
            Transaction.NoteWrite(d)
            Name = styleName
            Dim id = d.SetAtRaw(styleName, Me, db)
            Transaction.NoteNew(Me)
            Return id
        End Function
        Friend Overrides Function IsPurgeable() As Boolean
            Return Name <> "Standard"
        End Function
    End Class

    Public Class MLeader
        Inherits Entity
        Friend _leaders As New List(Of List(Of Integer))
        Friend _lines As New List(Of List(Of Point3d))
        Friend _mtext As MText
        Friend _style As ObjectId
        Public Property ArrowSize As Double = 4
        Public Property LandingGap As Double = 2
        Public Property DoglegLength As Double = 8
        Public Property EnableDogleg As Boolean = True
        Public Property EnableLanding As Boolean = True
        Public Property ContentType As ContentType = ContentType.MTextContent
        Public Property LeaderLineType As LeaderType = LeaderType.StraightLeader
        Public Property TextAngleType As TextAngleType = TextAngleType.HorizontalAngle
        Public Property TextAlignmentType As TextAlignmentType
        Public Property TextAttachmentType As TextAttachmentType
        Private _textHeight As Double = 4
        ''' <summary>The leader's text height; as in AutoCAD, its text content is drawn at this height.</summary>
        Public Property TextHeight As Double
            Get
                Return _textHeight
            End Get
            Set(value As Double)
                ' In this stub this setter skips CheckWrite, unlike AutoCAD, which throws when the
                ' leader is not open for write.
                _textHeight = value
                If _mtext IsNot Nothing Then _mtext._h = value
            End Set
        End Property
        Public Property Scale As Double = 1
        Public Property BlockContentId As ObjectId
        Public Property TextStyleId As ObjectId
        Public Property MLeaderStyle As ObjectId
            Get
                If _style.IsNull Then
                    Dim db = If(_db, HostApplicationServices.WorkingDatabase)
                    If db IsNot Nothing Then Return db.MLeaderstyle
                End If
                Return _style
            End Get
            Set(value As ObjectId)
                CheckWrite() : _style = value
                Dim s = DirectCast(value.Obj, MLeaderStyle)
                ArrowSize = s.ArrowSize : LandingGap = s.LandingGap : DoglegLength = s.DoglegLength : TextHeight = s.TextHeight
            End Set
        End Property
        Public Property MText As MText
            Get
                Return If(_mtext Is Nothing, Nothing, DirectCast(_mtext.Clone(), MText))
            End Get
            Set(value As MText)
                CheckWrite() : _mtext = If(value Is Nothing, Nothing, DirectCast(value.Clone(), MText))
                If _mtext IsNot Nothing Then ContentType = ContentType.MTextContent
            End Set
        End Property
        Public Property TextLocation As Point3d
            Get
                Return If(_mtext Is Nothing, Point3d.Origin, _mtext.Location)
            End Get
            Set(value As Point3d)
                CheckWrite()
                If _mtext Is Nothing Then _mtext = New MText()
                _mtext._loc = value
            End Set
        End Property
        Public Function AddLeader() As Integer
            CheckWrite() : _leaders.Add(New List(Of Integer))
            Return _leaders.Count - 1
        End Function
        Public Function AddLeaderLine(leaderIndex As Integer) As Integer
            CheckWrite()
            _lines.Add(New List(Of Point3d))
            _leaders(leaderIndex).Add(_lines.Count - 1)
            Return _lines.Count - 1
        End Function
        Public Function AddLeaderLine(point As Point3d) As Integer
            CheckWrite()
            If _leaders.Count = 0 Then AddLeader()
            Dim li = AddLeaderLine(_leaders.Count - 1)
            _lines(li).Add(point)
            Return li
        End Function
        Public Sub AddFirstVertex(leaderLineIndex As Integer, point As Point3d)
            CheckWrite() : _lines(leaderLineIndex).Insert(0, point)
        End Sub
        Public Sub AddLastVertex(leaderLineIndex As Integer, point As Point3d)
            CheckWrite() : _lines(leaderLineIndex).Add(point)
        End Sub
        Public Function GetFirstVertex(leaderLineIndex As Integer) As Point3d
            Return _lines(leaderLineIndex)(0)
        End Function
        Public Function GetLastVertex(leaderLineIndex As Integer) As Point3d
            Return _lines(leaderLineIndex).Last()
        End Function
        Public Sub SetFirstVertex(leaderLineIndex As Integer, point As Point3d)
            CheckWrite() : _lines(leaderLineIndex)(0) = point
        End Sub
        Public Sub SetLastVertex(leaderLineIndex As Integer, point As Point3d)
            CheckWrite() : _lines(leaderLineIndex)(_lines(leaderLineIndex).Count - 1) = point
        End Sub
        Friend _doglegs As New Dictionary(Of Integer, Vector3d)
        ''' <summary>Direction of a leader's dogleg: the one set for it, else along X.</summary>
        Public Function GetDogleg(leaderIndex As Integer) As Vector3d
            Dim v As Vector3d
            Return If(_doglegs.TryGetValue(leaderIndex, v), v, Vector3d.XAxis)
        End Function
        Public Sub SetDogleg(leaderIndex As Integer, vector As Vector3d)
            CheckWrite() : _doglegs(leaderIndex) = vector.GetNormal()
        End Sub
        Public ReadOnly Property LeaderCount As Integer
            Get
                Return _leaders.Count
            End Get
        End Property
        Public ReadOnly Property LeaderLineCount As Integer
            Get
                Return _lines.Count
            End Get
        End Property
        Public Function GetLeaderLineIndexes(leaderIndex As Integer) As ArrayList
            Return New ArrayList(_leaders(leaderIndex))
        End Function
        Friend Overrides Function DefPoints() As Point3d()
            Dim r = _lines.SelectMany(Function(l) l).ToList()
            If _mtext IsNot Nothing Then r.Add(_mtext.Location)
            Return r.ToArray()
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            CheckWrite()
            For Each l In _lines
                For i = 0 To l.Count - 1 : l(i) = l(i).TransformBy(m) : Next
            Next
            _mtext?.TransformBy(m)
        End Sub
        Friend Overrides Function Describe() As String
            Return "lines=" & String.Join("|", _lines.Select(Function(l) String.Join(";", l.Select(Function(x) FmtPt(x))))) &
                If(_mtext Is Nothing, "", " textlocation=" & FmtPt(_mtext.Location) & " height=" & Fmt(_mtext.TextHeight) & " text=" & Quote(_mtext.Contents) &
                   If(_mtext._color Is Nothing OrElse _mtext._color.IsByLayer, "", " textcolor=" & _mtext._color.ColorIndex))
        End Function
    End Class

    Public Enum StandardScaleType
        ScaleToFit = 0
        CustomScale = 1
        Scale1To1 = 2
    End Enum

    Public Class Viewport
        Inherits Entity
        Friend _frozen As New List(Of ObjectId)
        Public Property CenterPoint As Point3d
        Public Property Width As Double = 100
        Public Property Height As Double = 100
        Public Property ViewCenter As Point2d
        Public Property ViewHeight As Double = 100
        Public Property ViewTarget As Point3d
        Public Property ViewDirection As Vector3d = Vector3d.ZAxis
        Public Property TwistAngle As Double
        Public Property StandardScale As StandardScaleType = StandardScaleType.CustomScale
        Public Property [On] As Boolean
        Public Property Locked As Boolean
        Public Property Number As Integer
        Public Property NonRectClipOn As Boolean
        Public Property BackClipOn As Boolean
        Public Property UcsPerViewport As Boolean = True
        Public Property Ucs As CoordinateSystem3d = New CoordinateSystem3d(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis)
        Public Sub SetUcs(origin As Point3d, xAxis As Vector3d, yAxis As Vector3d)
            CheckWrite() : Ucs = New CoordinateSystem3d(origin, xAxis, yAxis)
        End Sub
        Public Sub SetUcs(ucsId As ObjectId)
            Dim u = DirectCast(ucsId.Obj, UcsTableRecord)
            SetUcs(u.Origin, u.XAxis, u.YAxis) : UcsName = ucsId
        End Sub
        Public Property UcsName As ObjectId
        Public Sub SetUcsToWorld()
            SetUcs(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis)
        End Sub
        Public Property NonRectClipEntityId As ObjectId
        Public Property AnnotationScale As AnnotationScale
        Public Property CustomScale As Double
            Get
                Return If(ViewHeight = 0, 1, Height / ViewHeight)
            End Get
            Set(value As Double)
                CheckWrite() : ViewHeight = Height / value : StandardScale = StandardScaleType.CustomScale
            End Set
        End Property
        Public Sub FreezeLayersInViewport(layerIds As IEnumerator)
            CheckWrite()
            Dim ids As New List(Of ObjectId)
            While layerIds.MoveNext()
                ids.Add(DirectCast(layerIds.Current, ObjectId))
            End While
            ' Only layers can be frozen: any other id (a null one too) refuses the whole list.
            If ids.Any(Function(i) i.IsNull OrElse i.IsErased OrElse Not TypeOf i.Obj Is LayerTableRecord) Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "not a layer")
            For Each frozenId In ids
                If Not _frozen.Contains(frozenId) Then _frozen.Add(frozenId)
            Next
        End Sub
        Public Sub ThawLayersInViewport(layerIds As IEnumerator)
            CheckWrite()
            While layerIds.MoveNext()
                _frozen.Remove(DirectCast(layerIds.Current, ObjectId))
            End While
        End Sub
        Public Sub ThawAllLayersInViewport()
            CheckWrite() : _frozen.Clear()
        End Sub
        Public Function IsLayerFrozenInViewport(layerId As ObjectId) As Boolean
            Return _frozen.Contains(layerId)
        End Function
        Public Function GetFrozenLayers() As ObjectIdCollection
            Return New ObjectIdCollection(_frozen)
        End Function
        ''' <summary>
        ''' In this stub this does nothing, unlike AutoCAD, where it refreshes the viewport's
        ''' display.
        ''' </summary>
        Public Sub UpdateDisplay()
        End Sub
        ''' <summary>Viewports are numbered in their layout: the layout's own paper-space viewport 1, floating ones 2, 3, ...</summary>
        Friend Overrides Sub OnAdded()
            MyBase.OnAdded()
            Dim owner = TryCast(OwnerId.Obj, BlockTableRecord)
            If owner Is Nothing OrElse Number > 0 Then Return
            Dim used = owner.EntityIds.Where(Function(i) Not i.IsErased AndAlso TypeOf i.Obj Is Viewport).Select(Function(i) DirectCast(i.Obj, Viewport).Number).ToList()
            If used.Count = 0 Then Number = 1 : Return
            Dim n = 2
            While used.Contains(n) : n += 1 : End While
            Number = n
        End Sub
        ''' <summary>The layout's own paper-space viewport, covering the sheet.</summary>
        Friend Shared Function SheetViewport(paperSize As Point2d) As Viewport
            Return New Viewport() With {.CenterPoint = MkPt(paperSize.X / 2, paperSize.Y / 2), .Width = paperSize.X, .Height = paperSize.Y,
                .ViewCenter = New Point2d(paperSize.X / 2, paperSize.Y / 2), .ViewHeight = paperSize.Y, .[On] = True}
        End Function
        Friend _sun As ObjectId
        Public ReadOnly Property SunId As ObjectId
            Get
                Return _sun
            End Get
        End Property
        Public Function SetSun(sun As DBObject) As ObjectId
            If sun.Database Is Nothing Then Database.AddObject(sun, ObjectId) : Transaction.NoteNew(sun)
            _sun = sun.ObjectId
            Return _sun
        End Function
        Friend Overrides Function DefPoints() As Point3d()
            Return {CenterPoint}
        End Function
        Friend Overrides Function ExtentPoints() As Point3d()
            Return {MkPt(CenterPoint.X - Width / 2, CenterPoint.Y - Height / 2), MkPt(CenterPoint.X + Width / 2, CenterPoint.Y + Height / 2)}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            CheckWrite() : CenterPoint = CenterPoint.TransformBy(m)
            Dim s = ScaleOf(m) : Width *= s : Height *= s
        End Sub
        Friend Overrides Function Describe() As String
            Return "center=" & FmtPt(CenterPoint) & " width=" & Fmt(Width) & " height=" & Fmt(Height) & " viewcenter=" & FmtPt2(ViewCenter) & " scale=" & Fmt(CustomScale) & " locked=" & If(Locked, 1, 0) & " frozen=" & _frozen.Count
        End Function
    End Class

    Public Class Cell
        Public Property TextString As String = ""
        Public Property TextHeight As Double?
    End Class

    Public Class CellRange
        Public Property Count As Integer
    End Class

    Public Class RowsCollection
        Private ReadOnly _t As Table
        Friend Sub New(t As Table)
            _t = t
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _t._cells.Count
            End Get
        End Property
    End Class
    Public Class ColumnsCollection
        Private ReadOnly _t As Table
        Friend Sub New(t As Table)
            _t = t
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return If(_t._cells.Count = 0, 0, _t._cells(0).Count)
            End Get
        End Property
    End Class

    Public Class CellCollection
        Private ReadOnly _t As Table
        Friend Sub New(t As Table)
            _t = t
        End Sub
        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Cell
            Get
                Return _t._cells(row)(column)
            End Get
        End Property
    End Class

    Public Class Table
        Inherits Entity
        Friend _cells As New List(Of List(Of Cell))
        Public Property Position As Point3d
        Public Sub SetSize(rows As Integer, columns As Integer)
            CheckWrite()
            _cells.Clear()
            For r = 1 To rows
                _cells.Add(Enumerable.Range(0, columns).Select(Function(c) New Cell()).ToList())
            Next
        End Sub
        Public ReadOnly Property Rows As RowsCollection
            Get
                Return New RowsCollection(Me)
            End Get
        End Property
        Public ReadOnly Property Columns As ColumnsCollection
            Get
                Return New ColumnsCollection(Me)
            End Get
        End Property
        Public ReadOnly Property Cells As CellCollection
            Get
                Return New CellCollection(Me)
            End Get
        End Property
        ''' <summary>
        ''' In this stub this does nothing, unlike AutoCAD, where it computes the table's row
        ''' heights and column widths from its contents.
        ''' </summary>
        Public Sub GenerateLayout()
        End Sub
        Friend Overrides Function DefPoints() As Point3d()
            Return {Position}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            CheckWrite() : Position = Position.TransformBy(m)
        End Sub
        Friend Overrides Function Describe() As String
            Return "position=" & FmtPt(Position) & " cells=" & String.Join("|", _cells.Select(Function(r) String.Join(";", r.Select(Function(c) Quote(c.TextString)))))
        End Function
    End Class

    Public Class Region
        Inherits Entity
        Friend _outline As New List(Of Point3d)
        Public Shared Function CreateFromCurves(curveSegments As DBObjectCollection) As DBObjectCollection
            Dim res As New DBObjectCollection()
            ' In this stub each curve becomes its own region with no check that it is closed,
            ' unlike AutoCAD, which joins connected curves into closed loops before building
            ' regions.
            For Each c As Curve In curveSegments
                Dim r As New Region()
                For Each pc In c.Pieces() : r._outline.Add(pc.A) : Next
                res.Add(r)
            Next
            Return res
        End Function
        Public ReadOnly Property Area As Double
            Get
                Dim a = 0.0
                For i = 0 To _outline.Count - 1
                    Dim p = _outline(i), q = _outline((i + 1) Mod _outline.Count)
                    a += (p.X * q.Y - q.X * p.Y) / 2
                Next
                Return Math.Abs(a)
            End Get
        End Property
        Friend Overrides Function DefPoints() As Point3d()
            Return _outline.ToArray()
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            CheckWrite()
            For i = 0 To _outline.Count - 1 : _outline(i) = _outline(i).TransformBy(m) : Next
        End Sub
    End Class

    Public Class Solid3d
        Inherits Entity
        Friend _base As New List(Of Point3d)
        Friend _height As Double
        ''' <summary>
        ''' In this stub taperAngle is ignored, so the sides always rise straight, unlike AutoCAD,
        ''' which tapers them by that angle.
        ''' </summary>
        Public Sub Extrude(region As Region, height As Double, taperAngle As Double)
            CheckWrite() : _base = region._outline.ToList() : _height = height
        End Sub
        Friend Overrides Function DefPoints() As Point3d()
            Return _base.Concat(_base.Select(Function(p) MkPt(p.X, p.Y, p.Z + _height))).ToArray()
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            CheckWrite()
            For i = 0 To _base.Count - 1 : _base(i) = _base(i).TransformBy(m) : Next
        End Sub
        Friend Overrides Function Describe() As String
            Return "base=" & String.Join(";", _base.Select(Function(x) FmtPt(x))) & " height=" & Fmt(_height)
        End Function
    End Class

    Public Class Solid
        Inherits Entity
        Friend _pts(3) As Point3d
        Public Function GetPointAt(index As Short) As Point3d
            Return _pts(index)
        End Function
        Public Sub SetPointAt(index As Short, value As Point3d)
            CheckWrite() : _pts(index) = value
        End Sub
        Friend Overrides Function DefPoints() As Point3d()
            Return _pts
        End Function
    End Class

    Public Class Face
        Inherits Entity
        Friend _pts(3) As Point3d
        Friend Overrides Function DefPoints() As Point3d()
            Return _pts
        End Function
    End Class

    Public Class Mline
        Inherits Entity
        Friend _pts As New List(Of Point3d)
        Friend Overrides Function DefPoints() As Point3d()
            Return _pts.ToArray()
        End Function
    End Class

    Public Class RasterImage
        Inherits Entity
        Public Property ImageDefId As ObjectId
        Friend _pos As Point3d
        ''' <summary>The image's insertion point (its lower-left corner).</summary>
        Public Property Position As Point3d
            Get
                Return _pos
            End Get
            Set(value As Point3d)
                CheckWrite() : _pos = value
            End Set
        End Property
        Friend Overrides Function DefPoints() As Point3d()
            Return {_pos}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            CheckWrite() : _pos = _pos.TransformBy(m)
        End Sub
    End Class

    Public Class Wipeout
        Inherits RasterImage
    End Class

    Public Class PdfReference
        Inherits Entity
        Friend _pos As Point3d
        ''' <summary>The underlay's insertion point.</summary>
        Public Property Position As Point3d
            Get
                Return _pos
            End Get
            Set(value As Point3d)
                CheckWrite() : _pos = value
            End Set
        End Property
        Friend Overrides Function DefPoints() As Point3d()
            Return {_pos}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            CheckWrite() : _pos = _pos.TransformBy(m)
        End Sub
    End Class

    Public Class Sun
        Inherits DBObject
        Public Property DateTime As DateTime = New DateTime(2026, 9, 21, 15, 0, 0)
        Public Property IsDaylightSavingsOn As Boolean
        Public Property Intensity As Double = 1
        Public Property IsOn As Boolean = True
        ''' <summary>Solar position (radians) for the date, time and the drawing's location (declination and hour angle).</summary>
        Private Function Position() As Tuple(Of Double, Double)
            Dim db = Database
            Dim lat = If(db Is Nothing, 35.0, db.Latitude) * Math.PI / 180, lon = If(db Is Nothing, 139.0, db.Longitude)
            Dim tz = If(db Is Nothing, 9.0, CInt(db.TimeZone) / 1000.0)
            Dim n = DateTime.DayOfYear
            Dim decl = 23.44 * Math.PI / 180 * Math.Sin(2 * Math.PI * (284 + n) / 365)
            Dim solarHours = DateTime.TimeOfDay.TotalHours + (lon - 15 * tz) / 15 - If(IsDaylightSavingsOn, 1, 0)
            Dim h = (solarHours - 12) * 15 * Math.PI / 180
            Dim alt = Math.Asin(Math.Sin(lat) * Math.Sin(decl) + Math.Cos(lat) * Math.Cos(decl) * Math.Cos(h))
            Dim az = Math.Atan2(Math.Sin(h), Math.Cos(h) * Math.Sin(lat) - Math.Tan(decl) * Math.Cos(lat)) + Math.PI
            Return Tuple.Create(alt, az)
        End Function
        Public ReadOnly Property Altitude As Double
            Get
                Return Position().Item1
            End Get
        End Property
        Public ReadOnly Property Azimuth As Double
            Get
                Return Position().Item2
            End Get
        End Property
        ''' <summary>Unit vector towards the sun (north is +Y turned by the drawing's north direction).</summary>
        Public ReadOnly Property SunDirection As Vector3d
            Get
                Dim p = Position()
                Dim az = p.Item2 - If(Database Is Nothing, 0, Database.NorthDirection)
                Return New Vector3d(Math.Cos(p.Item1) * Math.Sin(az), Math.Cos(p.Item1) * Math.Cos(az), Math.Sin(p.Item1))
            End Get
        End Property
    End Class

    Public Enum TimeZone
        InternationalDateLine = -12000
        PacificTime = -8000
        EasternTime = -5000
        UniversalCoordinatedTime = 0
        Greenwich = 1
        Tokyo = 9000
        Seoul = 9001
    End Enum

End Namespace
