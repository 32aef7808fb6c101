' Stand-in for AutoCAD's managed API: texts, attributes, blocks and block references, points, dimensions.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum TextHorizontalMode
        TextLeft = 0
        TextCenter = 1
        TextRight = 2
        TextAlign = 3
        TextMid = 4
        TextFit = 5
    End Enum
    Public Enum TextVerticalMode
        TextBase = 0
        TextBottom = 1
        TextVerticalMid = 2
        TextTop = 3
    End Enum
    Public Enum AttachmentPoint
        TopLeft = 1
        TopCenter = 2
        TopRight = 3
        MiddleLeft = 4
        MiddleCenter = 5
        MiddleRight = 6
        BottomLeft = 7
        BottomCenter = 8
        BottomRight = 9
        BaseLeft = 10
        BaseCenter = 11
        BaseRight = 12
        BaseAlign = 13
        BottomAlign = 14
        MiddleAlign = 15
        TopAlign = 16
        BaseFit = 17
        BottomFit = 18
        MiddleFit = 19
        TopFit = 20
        BaseMid = 21
        BottomMid = 22
        MiddleMid = 23
        TopMid = 24
    End Enum

    Public Class DBText
        Inherits Entity
        Friend _pos, _align As Point3d
        Friend _text As String = ""
        Friend _h As Double
        Friend _rot As Double
        Friend _style As String
        Public Property WidthFactor As Double = 1
        Public Property Oblique As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Thickness As Double
        Public Property HorizontalMode As TextHorizontalMode
        Public Property VerticalMode As TextVerticalMode
        Public Property IsMirroredInX As Boolean
        Public Property IsMirroredInY As Boolean
        Public Property Position As Point3d
            Get
                Return _pos
            End Get
            Set(value As Point3d)
                CheckWrite() : _pos = value
            End Set
        End Property
        Public Property AlignmentPoint As Point3d
            Get
                Return If(HorizontalMode = TextHorizontalMode.TextLeft AndAlso VerticalMode = TextVerticalMode.TextBase, _pos, _align)
            End Get
            Set(value As Point3d)
                CheckWrite() : _align = value
            End Set
        End Property
        Public Property TextString As String
            Get
                Return _text
            End Get
            Set(value As String)
                CheckWrite() : _text = If(value, "")
            End Set
        End Property
        Public Property Height As Double
            Get
                Return _h
            End Get
            Set(value As Double)
                CheckWrite() : _h = value
            End Set
        End Property
        Public Property Rotation As Double
            Get
                Return _rot
            End Get
            Set(value As Double)
                CheckWrite() : _rot = value
            End Set
        End Property
        Public Property TextStyleId As ObjectId
            Get
                Return TextStyleIdOf(_style)
            End Get
            Set(value As ObjectId)
                CheckWrite() : _style = DirectCast(value.Obj, TextStyleTableRecord).Name
            End Set
        End Property
        Public ReadOnly Property TextStyleName As String
            Get
                Return If(_style, "Standard")
            End Get
        End Property
        Public Property Justify As AttachmentPoint
            Get
                ' Reads always give BaseLeft in this stub, whatever HorizontalMode and
                ' VerticalMode hold; AutoCAD reports the justification that matches the text's
                ' current modes.
                Return AttachmentPoint.BaseLeft
            End Get
            Set(value As AttachmentPoint)
                CheckWrite()
                Dim n = CInt(value)
                ' Only TopLeft through BaseRight are turned into modes here; the aligned, fit and
                ' mid values are silently ignored in this stub, whereas AutoCAD applies them.
                If n <= 12 AndAlso n >= 1 Then
                    HorizontalMode = CType((n - 1) Mod 3, TextHorizontalMode)
                    VerticalMode = CType({3, 2, 1, 0}((n - 1) \ 3), TextVerticalMode)
                End If
            End Set
        End Property
        Public Sub AdjustAlignment(alignmentDb As Database)
            If HorizontalMode <> TextHorizontalMode.TextLeft OrElse VerticalMode <> TextVerticalMode.TextBase Then
                ' Places the insertion point from the alignment point with an estimated text width (0.8 x height a character).
                Dim w = _text.Length * _h * 0.8 * WidthFactor
                Dim dx = Select_(HorizontalMode, 0, w / 2, w), dy = {0, 0, _h / 2, _h}(VerticalMode)
                Dim ca = Math.Cos(_rot), sa = Math.Sin(_rot)
                _pos = MkPt(_align.X - dx * ca + dy * sa, _align.Y - dx * sa - dy * ca, _align.Z)
            End If
        End Sub
        Private Shared Function Select_(m As TextHorizontalMode, l As Double, c As Double, r As Double) As Double
            Select Case m
                Case TextHorizontalMode.TextCenter, TextHorizontalMode.TextMid : Return c
                Case TextHorizontalMode.TextRight : Return r
                Case Else : Return l
            End Select
        End Function
        Friend Overrides Function DefPoints() As Point3d()
            Return {_pos}
        End Function
        Friend Overrides Function ExtentPoints() As Point3d()
            Dim w = Math.Max(1, _text.Length) * _h * 0.8 * WidthFactor
            Dim ca = Math.Cos(_rot), sa = Math.Sin(_rot)
            Return {_pos, MkPt(_pos.X + w * ca, _pos.Y + w * sa, _pos.Z), MkPt(_pos.X - _h * sa, _pos.Y + _h * ca, _pos.Z), MkPt(_pos.X + w * ca - _h * sa, _pos.Y + w * sa + _h * ca, _pos.Z)}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            CheckWrite()
            _pos = _pos.TransformBy(m) : _align = _align.TransformBy(m)
            _rot = AngleAfter(_rot, m) : _h *= ScaleOf(m)
        End Sub
        Friend Overrides Function Describe() As String
            Return "position=" & FmtPt(_pos) & " height=" & Fmt(_h) & " rotation=" & Fmt(_rot * 180 / Math.PI) & " style=" & Quote(TextStyleName) & " text=" & Quote(_text)
        End Function
    End Class

    Public Class AttributeDefinition
        Inherits DBText
        Public Property Tag As String = ""
        Public Property Prompt As String = ""
        Public Property Constant As Boolean
        Public Property Invisible As Boolean
        Public Property Verifiable As Boolean
        Public Property Preset As Boolean
        Public Property LockPositionInBlock As Boolean
        Public Property IsMTextAttributeDefinition As Boolean
        Public Property FieldLength As Integer
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d, text As String, tag As String, prompt As String, style As ObjectId)
            _pos = position : _text = text : Me.Tag = tag : Me.Prompt = prompt
            If Not style.IsNull Then _style = DirectCast(style.Obj, TextStyleTableRecord).Name
        End Sub
        Friend Overrides Function Describe() As String
            Return "tag=" & Quote(Tag) & " " & MyBase.Describe()
        End Function
    End Class

    Public Class AttributeReference
        Inherits DBText
        Public Property Tag As String = ""
        Public Property Invisible As Boolean
        Public Property IsMTextAttribute As Boolean
        Public Property FieldLength As Integer
        Public Property LockPositionInBlock As Boolean
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d, text As String, tag As String, style As ObjectId)
            _pos = position : _text = text : Me.Tag = tag
            If Not style.IsNull Then _style = DirectCast(style.Obj, TextStyleTableRecord).Name
        End Sub
        Public Sub SetAttributeFromBlock(definition As AttributeDefinition, blockTransform As Matrix3d)
            CheckWrite()
            Tag = definition.Tag : _text = definition.TextString : _h = definition.Height : _rot = definition.Rotation
            _style = definition._style : _pos = definition.Position : _align = definition._align
            HorizontalMode = definition.HorizontalMode : VerticalMode = definition.VerticalMode
            WidthFactor = definition.WidthFactor : Invisible = definition.Invisible : FieldLength = definition.FieldLength
            _layer = definition._layer : _color = definition._color
            TransformBy(blockTransform)
        End Sub
        Public Sub SetAttributeFromBlock(blockTransform As Matrix3d)
            TransformBy(blockTransform)
        End Sub
        Friend Overrides Function Describe() As String
            Return "tag=" & Quote(Tag) & " " & MyBase.Describe()
        End Function
    End Class

    Public Class MText
        Inherits Entity
        Friend _loc As Point3d
        Friend _contents As String = ""
        Friend _h As Double
        Friend _rot As Double
        Friend _style As String
        Public Property Width As Double
        Public Property Height As Double
        Public Property Attachment As AttachmentPoint = AttachmentPoint.TopLeft
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property LineSpacingFactor As Double = 1
        Public Property BackgroundFill As Boolean
        Public Property UseBackgroundColor As Boolean
        Public Property BackgroundScaleFactor As Double = 1.5
        Public Property Location As Point3d
            Get
                Return _loc
            End Get
            Set(value As Point3d)
                CheckWrite() : _loc = value
            End Set
        End Property
        Public Property Contents As String
            Get
                Return _contents
            End Get
            Set(value As String)
                CheckWrite() : _contents = If(value, "")
            End Set
        End Property
        ''' <summary>The contents without formatting codes.</summary>
        Public ReadOnly Property Text As String
            Get
                Dim t = System.Text.RegularExpressions.Regex.Replace(_contents, "\\[A-Za-z][^;\\{}]*;", "")
                t = t.Replace("\P", vbCrLf).Replace("{", "").Replace("}", "")
                Return t
            End Get
        End Property
        Public Property TextHeight As Double
            Get
                Return _h
            End Get
            Set(value As Double)
                CheckWrite() : _h = value
            End Set
        End Property
        Public Property Rotation As Double
            Get
                Return _rot
            End Get
            Set(value As Double)
                CheckWrite() : _rot = value
            End Set
        End Property
        Public Property Direction As Vector3d
            Get
                Return New Vector3d(Math.Cos(_rot), Math.Sin(_rot), 0)
            End Get
            Set(value As Vector3d)
                ' This setter skips the write check that the other setters make; in AutoCAD,
                ' setting it on an object not open for write throws.
                _rot = Norm(Math.Atan2(value.Y, value.X))
            End Set
        End Property
        Public Property TextStyleId As ObjectId
            Get
                Return TextStyleIdOf(_style)
            End Get
            Set(value As ObjectId)
                CheckWrite() : _style = DirectCast(value.Obj, TextStyleTableRecord).Name
            End Set
        End Property
        Public ReadOnly Property TextStyleName As String
            Get
                Return If(_style, "Standard")
            End Get
        End Property
        Public ReadOnly Property ActualHeight As Double
            Get
                ' Estimated here from the line count, a 1.667 line pitch and the text height;
                ' AutoCAD measures the text as it is laid out with its font.
                Return _h * LineSpacingFactor * 1.667 * (Text.Split({vbCrLf}, StringSplitOptions.None).Length - 1) + _h
            End Get
        End Property
        Public ReadOnly Property ActualWidth As Double
            Get
                Return Text.Split({vbCrLf}, StringSplitOptions.None).Max(Function(l) l.Length) * _h * 0.8
            End Get
        End Property
        ''' <summary>
        ''' The RTF is stored unconverted as the contents, and 0 is always returned; AutoCAD
        ''' converts the RTF into MText formatting codes.
        ''' </summary>
        Public Function SetContentsRtf(rtf As String) As Integer
            Contents = rtf
            Return 0
        End Function
        ''' <summary>
        ''' Only the attachment changes in this stub and Location stays as it was; AutoCAD also
        ''' moves Location so that the text stays where it is drawn.
        ''' </summary>
        Public Sub SetAttachmentMovingLocation(a As AttachmentPoint)
            Attachment = a
        End Sub
        Friend Overrides Function DefPoints() As Point3d()
            Return {_loc}
        End Function
        Friend Overrides Function ExtentPoints() As Point3d()
            Dim w = If(Width > 0, Width, ActualWidth), h = ActualHeight
            Return {_loc, MkPt(_loc.X + w, _loc.Y - h, _loc.Z), MkPt(_loc.X - w, _loc.Y + h, _loc.Z)}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            CheckWrite()
            _loc = _loc.TransformBy(m) : _rot = AngleAfter(_rot, m)
            Dim s = ScaleOf(m)
            _h *= s : Width *= s
        End Sub
        Public Overrides Sub Explode(entitySet As DBObjectCollection)
            Dim lines = Text.Split({vbCrLf}, StringSplitOptions.None)
            For i = 0 To lines.Length - 1
                Dim t As New DBText() With {._pos = MkPt(_loc.X, _loc.Y - _h - i * _h * 1.667, _loc.Z), ._text = lines(i), ._h = _h, ._rot = _rot, ._style = _style, ._layer = _layer, ._color = _color}
                entitySet.Add(t)
            Next
        End Sub
        Friend Overrides Function Describe() As String
            Return "location=" & FmtPt(_loc) & " height=" & Fmt(_h) & " rotation=" & Fmt(_rot * 180 / Math.PI) & " style=" & Quote(TextStyleName) & " text=" & Quote(_contents)
        End Function
    End Class

    Public Class DBPoint
        Inherits Entity
        Friend _p As Point3d
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Thickness As Double
        Public Property EcsRotation As Double
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d)
            _p = position
        End Sub
        Public Property Position As Point3d
            Get
                Return _p
            End Get
            Set(value As Point3d)
                CheckWrite() : _p = value
            End Set
        End Property
        Friend Overrides Function DefPoints() As Point3d()
            Return {_p}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            CheckWrite() : _p = _p.TransformBy(m)
        End Sub
        Friend Overrides Function Describe() As String
            Return "position=" & FmtPt(_p)
        End Function
    End Class

    ' ---------------- blocks ----------------

    Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Implements IEnumerable(Of ObjectId)
        Public Const ModelSpace As String = "*Model_Space"
        Public Const PaperSpace As String = "*Paper_Space"
        Friend _entities As New List(Of ObjectId)
        Friend _layout As ObjectId
        Public Property Origin As Point3d
        Public Property Comments As String = ""
        Public Property Explodable As Boolean = True
        Public Property BlockScaling As BlockScaling
        Public Property Units As UnitsValue
        Public Property PathName As String = ""
        ''' <summary>The block's preview image: a blank placeholder (the stand-in draws no previews).</summary>
        Public ReadOnly Property PreviewIcon As Bitmap
            Get
                Return New Bitmap(32, 32)
            End Get
        End Property
        Public ReadOnly Property IsLayout As Boolean
            Get
                Return Not _layout.IsNull
            End Get
        End Property
        Public Property LayoutId As ObjectId
            Get
                Return _layout
            End Get
            Set(value As ObjectId)
                _layout = value
            End Set
        End Property
        Public ReadOnly Property IsAnonymous As Boolean
            Get
                Return Name.StartsWith("*") AndAlso Not IsLayout
            End Get
        End Property
        Public ReadOnly Property IsFromExternalReference As Boolean
            Get
                Return PathName <> ""
            End Get
        End Property
        Public ReadOnly Property IsFromOverlayReference As Boolean
            Get
                ' Always False in this stub, even when PathName is set; AutoCAD reports whether
                ' the external reference is attached as an overlay.
                Return False
            End Get
        End Property
        Public ReadOnly Property IsDynamicBlock As Boolean
            Get
                ' Always False here, so no block is ever treated as dynamic; AutoCAD reports True
                ' for dynamic block definitions.
                Return False
            End Get
        End Property
        Public ReadOnly Property HasAttributeDefinitions As Boolean
            Get
                Return _entities.Any(Function(i) Not i.IsErased AndAlso TypeOf i.Obj Is AttributeDefinition)
            End Get
        End Property
        Friend ReadOnly Property EntityIds As List(Of ObjectId)
            Get
                Return _entities
            End Get
        End Property
        Public Function AppendEntity(entity As Entity) As ObjectId
            CheckWrite()
            Return AppendRaw(entity)
        End Function
        Friend Function AppendRaw(entity As Entity) As ObjectId
            _db.AddObject(entity, ObjectId)
            _entities.Add(entity.ObjectId)
            Return entity.ObjectId
        End Function
        ''' <summary>
        ''' Both arguments are ignored in this stub: every reference in the database that is not
        ''' erased, has an owner and points at this record is returned.
        ''' </summary>
        Public Function GetBlockReferenceIds(directOnly As Boolean, forceValidity As Boolean) As ObjectIdCollection
            Dim r As New ObjectIdCollection()
            For Each o In _db.Objects.Values
                If TypeOf o Is BlockReference AndAlso Not o.IsErased AndAlso DirectCast(o, BlockReference)._btr = ObjectId AndAlso Not o.OwnerId.IsNull Then r.Add(o.ObjectId)
            Next
            Return r
        End Function
        Public Function GetAnonymousBlockIds() As ObjectIdCollection
            ' Always empty in this stub; AutoCAD lists the anonymous blocks that were made from a
            ' dynamic block.
            Return New ObjectIdCollection()
        End Function
        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return _entities.Where(Function(i) Not i.IsErased).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
        Public ReadOnly Property IncludingErased As BlockTableRecord
            Get
                ' Returns the record itself, so enumerating it still skips erased entities; in
                ' AutoCAD this view also yields the ids of erased entities.
                Return Me
            End Get
        End Property
        Friend Overrides Function IsPurgeable() As Boolean
            Return Not IsLayout AndAlso Not Name.StartsWith("*") AndAlso GetBlockReferenceIds(True, False).Count = 0
        End Function
        Public Overrides Sub [Erase](doIt As Boolean)
            MyBase.Erase(doIt)
        End Sub
    End Class

    Public Enum BlockScaling
        Any = 0
        Uniform = 1
    End Enum

    Public Class AttributeCollection
        Implements IEnumerable
        Private ReadOnly _owner As BlockReference
        Friend Sub New(owner As BlockReference)
            _owner = owner
        End Sub
        Public Function AppendAttribute(attr As AttributeReference) As ObjectId
            _owner.CheckWrite()
            Dim db = _owner.Database
            db.AddObject(attr, _owner.ObjectId)
            _owner._attrs.Add(attr.ObjectId)
            Return attr.ObjectId
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return _owner._attrs.Where(Function(i) Not i.IsErased).Count()
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As ObjectId
            Get
                Return _owner._attrs.Where(Function(i) Not i.IsErased).ElementAt(index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _owner._attrs.Where(Function(i) Not i.IsErased).ToList().GetEnumerator()
        End Function
    End Class

    Public Class DynamicBlockReferenceProperty
        Public Property PropertyName As String = ""
        Public Property Value As Object
        Public Property [ReadOnly] As Boolean
        Public Property Description As String = ""
        Public Property Show As Boolean = True
        Public Property UnitsType As Integer
        Public Function GetAllowedValues() As Object()
            ' Always an empty array in this stub; AutoCAD lists the values a dynamic property
            ' accepts.
            Return Array.Empty(Of Object)()
        End Function
    End Class

    Public Class DynamicBlockReferencePropertyCollection
        Inherits List(Of DynamicBlockReferenceProperty)
    End Class

    Public Class BlockReference
        Inherits Entity
        Friend _pos As Point3d
        Friend _btr As ObjectId
        Friend _rot As Double
        Friend _scale As New Scale3d(1, 1, 1)
        Friend _attrs As New List(Of ObjectId)
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            _pos = position : _btr = blockTableRecord
        End Sub
        Public Property Position As Point3d
            Get
                Return _pos
            End Get
            Set(value As Point3d)
                CheckWrite()
                Dim d = _pos.GetVectorTo(value)
                _pos = value
                MoveAttributes(Matrix3d.Displacement(d))
            End Set
        End Property
        Public Property BlockTableRecord As ObjectId
            Get
                Return _btr
            End Get
            Set(value As ObjectId)
                CheckWrite() : _btr = value
            End Set
        End Property
        Public ReadOnly Property DynamicBlockTableRecord As ObjectId
            Get
                Return _btr
            End Get
        End Property
        Public ReadOnly Property AnonymousBlockTableRecord As ObjectId
            Get
                ' Always Null here, because no reference is treated as an anonymous representation
                ' of a dynamic block.
                Return ObjectId.Null
            End Get
        End Property
        Public ReadOnly Property IsDynamicBlock As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property DynamicBlockReferencePropertyCollection As DynamicBlockReferencePropertyCollection
            Get
                ' A fresh, empty collection is returned on each read, so setting Value on an item
                ' changes nothing in the reference.
                Return New DynamicBlockReferencePropertyCollection()
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return If(_btr.IsNull, "", DirectCast(_btr.Obj, BlockTableRecord).Name)
            End Get
        End Property
        Public Property Rotation As Double
            Get
                Return _rot
            End Get
            Set(value As Double)
                CheckWrite()
                Dim d = value - _rot
                _rot = value
                MoveAttributes(Matrix3d.Rotation(d, Vector3d.ZAxis, _pos))
            End Set
        End Property
        Public Property ScaleFactors As Scale3d
            Get
                Return _scale
            End Get
            Set(value As Scale3d)
                CheckWrite() : _scale = value
            End Set
        End Property
        Public ReadOnly Property AttributeCollection As AttributeCollection
            Get
                Return New AttributeCollection(Me)
            End Get
        End Property
        Public ReadOnly Property BlockTransform As Matrix3d
            Get
                Dim origin = If(_btr.IsNull, Point3d.Origin, DirectCast(_btr.Obj, BlockTableRecord).Origin)
                Dim sc As New Matrix3d({_scale.X, 0, 0, 0, 0, _scale.Y, 0, 0, 0, 0, _scale.Z, 0, 0, 0, 0, 1})
                Return Matrix3d.Displacement(Point3d.Origin.GetVectorTo(_pos)) * Matrix3d.Rotation(_rot, Vector3d.ZAxis, Point3d.Origin) * sc * Matrix3d.Displacement(origin.GetVectorTo(Point3d.Origin))
            End Get
        End Property
        Public Function ConvertToStaticBlock() As ObjectId
            ' Returns the current block record without converting anything; AutoCAD makes a static
            ' block from the dynamic one.
            Return _btr
        End Function
        ''' <summary>
        ''' Does nothing in this stub; AutoCAD resets a dynamic block reference's properties to the
        ''' definition's defaults.
        ''' </summary>
        Public Sub ResetBlock()
        End Sub
        Private Sub MoveAttributes(m As Matrix3d)
            For Each id As ObjectId In _attrs
                If Not id.IsErased Then Transaction.NoteWrite(id.Obj) : DirectCast(id.Obj, Entity).TransformBy(m)
            Next
        End Sub
        Public Overrides Sub TransformBy(m As Matrix3d)
            CheckWrite()
            _pos = _pos.TransformBy(m)
            _rot = AngleAfter(_rot, m)
            Dim s = ScaleOf(m)
            _scale = New Scale3d(_scale.X * s * If(Mirrors(m), -1, 1), _scale.Y * s, _scale.Z * s)
            If Mirrors(m) Then _rot = Norm(_rot + Math.PI)
            MoveAttributes(m)
        End Sub
        Friend Overrides Function DefPoints() As Point3d()
            Return {_pos}
        End Function
        Friend Overrides Function ExtentPoints() As Point3d()
            Dim pts As New List(Of Point3d)
            If Not _btr.IsNull Then
                Dim m = BlockTransform
                For Each id As ObjectId In DirectCast(_btr.Obj, BlockTableRecord).EntityIds
                    If id.IsErased OrElse TypeOf id.Obj Is AttributeDefinition Then Continue For
                    For Each p In DirectCast(id.Obj, Entity).ExtentPoints() : pts.Add(p.TransformBy(m)) : Next
                Next
            End If
            If pts.Count = 0 Then pts.Add(_pos)
            Return pts.ToArray()
        End Function
        Friend Overrides Function Pieces() As List(Of CurvePiece)
            Dim r As New List(Of CurvePiece)
            Dim coll As New DBObjectCollection()
            Explode(coll)
            For Each e As Entity In coll : r.AddRange(e.Pieces()) : Next
            Return r
        End Function
        Public Overrides Sub Explode(entitySet As DBObjectCollection)
            If _btr.IsNull Then Return
            Dim m = BlockTransform
            For Each id As ObjectId In DirectCast(_btr.Obj, BlockTableRecord).EntityIds
                If id.IsErased OrElse TypeOf id.Obj Is AttributeDefinition Then Continue For
                Dim c = DirectCast(id.Obj.Clone(), Entity)
                If c.Layer = "0" Then c._layer = Layer
                c.TransformBy(m)
                entitySet.Add(c)
            Next
        End Sub
        Public Sub ExplodeToOwnerSpace()
            Dim coll As New DBObjectCollection()
            Explode(coll)
            Dim owner = DirectCast(OwnerId.Obj, BlockTableRecord)
            Transaction.NoteWrite(owner)
            For Each e As Entity In coll
                owner.AppendRaw(e)
                Transaction.NoteNew(e)
            Next
        End Sub
        Friend Overrides Function References() As IEnumerable(Of ObjectId)
            Return MyBase.References().Concat({_btr})
        End Function
        Friend Overrides Sub RemapFrom(source As Database, target As Database)
            MyBase.RemapFrom(source, target)
            _btr = target.MapRecord(_btr, source)
            _attrs = New List(Of ObjectId)
        End Sub
        Friend Overrides Function Describe() As String
            Dim s = "name=" & Quote(Name) & " position=" & FmtPt(_pos) & " rotation=" & Fmt(_rot * 180 / Math.PI) & " scale=" & Fmt(_scale.X) & "," & Fmt(_scale.Y) & "," & Fmt(_scale.Z)
            For Each id As ObjectId In _attrs
                If Not id.IsErased Then
                    Dim a = DirectCast(id.Obj, AttributeReference)
                    s &= " attr:" & a.Tag & "=" & Quote(a.TextString)
                End If
            Next
            Return s
        End Function
    End Class

    ' ---------------- dimensions ----------------

    Public MustInherit Class Dimension
        Inherits Entity
        Friend _text As String = ""
        Friend _style As ObjectId
        Friend _tpos As Point3d
        Friend _ovr As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public Property TextRotation As Double
        Public Property UsingDefaultTextPosition As Boolean = True
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Elevation As Double
        Public Property HorizontalRotation As Double
        Public Property TextAttachment As AttachmentPoint = AttachmentPoint.MiddleCenter
        Public Property TextLineSpacingFactor As Double = 1
        Public Property DimBlockId As ObjectId
        Public Property DimensionText As String
            Get
                Return _text
            End Get
            Set(value As String)
                CheckWrite() : _text = If(value, "")
            End Set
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
                Dim s = DimensionStyle
                Return If(s.IsNull, "Standard", DirectCast(s.Obj, DimStyleTableRecord).Name)
            End Get
        End Property
        Public Property TextPosition As Point3d
            Get
                Return If(UsingDefaultTextPosition, DefaultTextPosition(), _tpos)
            End Get
            Set(value As Point3d)
                CheckWrite() : _tpos = value : UsingDefaultTextPosition = False
            End Set
        End Property
        Friend Overridable Function DefaultTextPosition() As Point3d
            Return _tpos
        End Function
        Public MustOverride ReadOnly Property Measurement As Double
        ''' <summary>The displayed text: the override with "<>" replaced by the measurement.</summary>
        Public ReadOnly Property FormattedMeasurement As String
            Get
                Dim m = Math.Round(Measurement * CDbl(Dv("DIMLFAC")), CInt(Dv("DIMDEC")))
                Return m.ToString("0.########", Globalization.CultureInfo.InvariantCulture)
            End Get
        End Property
        Public Property Prefix As String
            Get
                Return CStr(Dv("DIMPOST")).Split({"<>"}, StringSplitOptions.None)(0)
            End Get
            Set(value As String)
                CheckWrite()
                _ovr("DIMPOST") = value & "<>" & Suffix
            End Set
        End Property
        Public Property Suffix As String
            Get
                Dim parts = CStr(Dv("DIMPOST")).Split({"<>"}, StringSplitOptions.None)
                Return If(parts.Length > 1, parts(1), parts(0))
            End Get
            Set(value As String)
                CheckWrite()
                Dim pre = If(CStr(Dv("DIMPOST")).Contains("<>"), Prefix, "")
                _ovr("DIMPOST") = pre & "<>" & value
            End Set
        End Property
        ''' <summary>A dimension variable: this dimension's override, else its style's value.</summary>
        Friend Function Dv(name As String) As Object
            Dim v As Object = Nothing
            If _ovr.TryGetValue(name, v) Then Return v
            Dim s = DimensionStyle
            If Not s.IsNull Then Return DirectCast(s.Obj, DimStyleTableRecord).GetVar(name)
            Return SystemVariables.DefaultOf(name)
        End Function
        Friend Sub SetDv(name As String, v As Object)
            CheckWrite() : _ovr(name) = v
        End Sub
        Public Property Dimscale As Double
            Get
                Return CDbl(Dv("DIMSCALE"))
            End Get
            Set(value As Double)
                SetDv("DIMSCALE", value)
            End Set
        End Property
        Public Property Dimasz As Double
            Get
                Return CDbl(Dv("DIMASZ"))
            End Get
            Set(value As Double)
                SetDv("DIMASZ", value)
            End Set
        End Property
        Public Property Dimtxt As Double
            Get
                Return CDbl(Dv("DIMTXT"))
            End Get
            Set(value As Double)
                SetDv("DIMTXT", value)
            End Set
        End Property
        Public Property Dimtad As Integer
            Get
                Return CInt(Dv("DIMTAD"))
            End Get
            Set(value As Integer)
                SetDv("DIMTAD", value)
            End Set
        End Property
        Public Property Dimtmove As Integer
            Get
                Return CInt(Dv("DIMTMOVE"))
            End Get
            Set(value As Integer)
                SetDv("DIMTMOVE", value)
            End Set
        End Property
        Public Property Dimsah As Boolean
            Get
                Return CBool(Dv("DIMSAH"))
            End Get
            Set(value As Boolean)
                SetDv("DIMSAH", value)
            End Set
        End Property
        Public Property Dimse1 As Boolean
            Get
                Return CBool(Dv("DIMSE1"))
            End Get
            Set(value As Boolean)
                SetDv("DIMSE1", value)
            End Set
        End Property
        Public Property Dimse2 As Boolean
            Get
                Return CBool(Dv("DIMSE2"))
            End Get
            Set(value As Boolean)
                SetDv("DIMSE2", value)
            End Set
        End Property
        Public Property Dimsd1 As Boolean
            Get
                Return CBool(Dv("DIMSD1"))
            End Get
            Set(value As Boolean)
                SetDv("DIMSD1", value)
            End Set
        End Property
        Public Property Dimsd2 As Boolean
            Get
                Return CBool(Dv("DIMSD2"))
            End Get
            Set(value As Boolean)
                SetDv("DIMSD2", value)
            End Set
        End Property
        Public Property Dimlunit As Integer
            Get
                Return CInt(Dv("DIMLUNIT"))
            End Get
            Set(value As Integer)
                SetDv("DIMLUNIT", value)
            End Set
        End Property
        Public Property Dimfxlen As Double
            Get
                Return CDbl(Dv("DIMFXLEN"))
            End Get
            Set(value As Double)
                SetDv("DIMFXLEN", value)
            End Set
        End Property
        Public Property DimfxlenOn As Boolean
            Get
                Return CInt(Dv("DIMFXLON")) <> 0
            End Get
            Set(value As Boolean)
                SetDv("DIMFXLON", CShort(If(value, 1, 0)))
            End Set
        End Property
        Public Property Dimtvp As Double
            Get
                Return CDbl(Dv("DIMTVP"))
            End Get
            Set(value As Double)
                SetDv("DIMTVP", value)
            End Set
        End Property
        Public Property Dimblk As ObjectId
            Get
                Return If(TypeOf Dv("DIMBLKID") Is ObjectId, DirectCast(Dv("DIMBLKID"), ObjectId), ObjectId.Null)
            End Get
            Set(value As ObjectId)
                SetDv("DIMBLKID", value)
            End Set
        End Property
        Public Property Dimblk1 As ObjectId
            Get
                Return If(TypeOf Dv("DIMBLK1ID") Is ObjectId, DirectCast(Dv("DIMBLK1ID"), ObjectId), ObjectId.Null)
            End Get
            Set(value As ObjectId)
                SetDv("DIMBLK1ID", value)
            End Set
        End Property
        Public Property Dimblk2 As ObjectId
            Get
                Return If(TypeOf Dv("DIMBLK2ID") Is ObjectId, DirectCast(Dv("DIMBLK2ID"), ObjectId), ObjectId.Null)
            End Get
            Set(value As ObjectId)
                SetDv("DIMBLK2ID", value)
            End Set
        End Property
        ''' <summary>
        ''' Does nothing in this stub; AutoCAD rebuilds the dimension's graphics from its current
        ''' geometry and style.
        ''' </summary>
        Public Sub GenerateLayout()
        End Sub
        ''' <summary>
        ''' Does nothing here, whatever the flag; AutoCAD regenerates the block that draws the
        ''' dimension.
        ''' </summary>
        Public Sub RecomputeDimensionBlock(forceUpdate As Boolean)
        End Sub
        Public Function GetDimstyleData() As DimStyleTableRecord
            Return DirectCast(DimensionStyle.Obj.Clone(), DimStyleTableRecord)
        End Function
        Public Sub SetDimstyleData(style As DimStyleTableRecord)
            For Each kv In style._vars : _ovr(kv.Key) = kv.Value : Next
        End Sub
        Friend Overrides Function References() As IEnumerable(Of ObjectId)
            Return MyBase.References().Concat({DimensionStyle})
        End Function
        Friend Overrides Sub RemapFrom(source As Database, target As Database)
            MyBase.RemapFrom(source, target)
            _style = target.MapRecord(_style, source)
        End Sub
        Friend Function DescribeText() As String
            Return " measurement=" & Fmt(Measurement) & " text=" & Quote(_text) & If(_ovr.ContainsKey("DIMPOST"), " post=" & Quote(CStr(_ovr("DIMPOST"))), "") & " style=" & Quote(DimensionStyleName)
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            CheckWrite() : _tpos = _tpos.TransformBy(m)
        End Sub
    End Class

    Public Class RotatedDimension
        Inherits Dimension
        Public Property XLine1Point As Point3d
        Public Property XLine2Point As Point3d
        Public Property DimLinePoint As Point3d
        Public Property Rotation As Double
        Public Property Oblique As Double
        Public Sub New()
        End Sub
        Public Sub New(rotation As Double, line1Point As Point3d, line2Point As Point3d, dimensionLinePoint As Point3d, dimensionText As String, dimensionStyle As ObjectId)
            Me.Rotation = rotation : XLine1Point = line1Point : XLine2Point = line2Point : DimLinePoint = dimensionLinePoint
            _text = If(dimensionText, "") : _style = dimensionStyle
        End Sub
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return Math.Abs(XLine1Point.GetVectorTo(XLine2Point).DotProduct(New Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0)))
            End Get
        End Property
        ''' <summary>The ends of the dimension line: the extension line points projected onto it.</summary>
        Friend Function DimLineEnds() As Point3d()
            Dim d = New Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0)
            Dim proj = Function(p As Point3d) DimLinePoint + d * DimLinePoint.GetVectorTo(p).DotProduct(d)
            Return {proj(XLine1Point), proj(XLine2Point)}
        End Function
        Friend Overrides Function DefaultTextPosition() As Point3d
            Dim e = DimLineEnds()
            Return MkPt((e(0).X + e(1).X) / 2, (e(0).Y + e(1).Y) / 2, e(0).Z)
        End Function
        Friend Overrides Function DefPoints() As Point3d()
            Return {XLine1Point, XLine2Point, DimLinePoint}
        End Function
        Friend Overrides Function ExtentPoints() As Point3d()
            Return {XLine1Point, XLine2Point}.Concat(DimLineEnds()).ToArray()
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            MyBase.TransformBy(m)
            XLine1Point = XLine1Point.TransformBy(m) : XLine2Point = XLine2Point.TransformBy(m) : DimLinePoint = DimLinePoint.TransformBy(m)
            Rotation = AngleAfter(Rotation, m)
        End Sub
        Friend Overrides Function Describe() As String
            Return "xline1=" & FmtPt(XLine1Point) & " xline2=" & FmtPt(XLine2Point) & " dimline=" & FmtPt(DimLinePoint) & " rotation=" & Fmt(Rotation * 180 / Math.PI) & DescribeText()
        End Function
    End Class

    Public Class AlignedDimension
        Inherits Dimension
        Public Property XLine1Point As Point3d
        Public Property XLine2Point As Point3d
        Public Property DimLinePoint As Point3d
        Public Property Oblique As Double
        Public Sub New()
        End Sub
        Public Sub New(line1Point As Point3d, line2Point As Point3d, dimensionLinePoint As Point3d, dimensionText As String, dimensionStyle As ObjectId)
            XLine1Point = line1Point : XLine2Point = line2Point : DimLinePoint = dimensionLinePoint : _text = If(dimensionText, "") : _style = dimensionStyle
        End Sub
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return XLine1Point.DistanceTo(XLine2Point)
            End Get
        End Property
        Friend Overrides Function DefPoints() As Point3d()
            Return {XLine1Point, XLine2Point, DimLinePoint}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            MyBase.TransformBy(m)
            XLine1Point = XLine1Point.TransformBy(m) : XLine2Point = XLine2Point.TransformBy(m) : DimLinePoint = DimLinePoint.TransformBy(m)
        End Sub
        Friend Overrides Function Describe() As String
            Return "xline1=" & FmtPt(XLine1Point) & " xline2=" & FmtPt(XLine2Point) & " dimline=" & FmtPt(DimLinePoint) & DescribeText()
        End Function
    End Class

    Public Class DiametricDimension
        Inherits Dimension
        Public Property ChordPoint As Point3d
        Public Property FarChordPoint As Point3d
        Public Property LeaderLength As Double
        Public Sub New()
        End Sub
        Public Sub New(chordPoint As Point3d, farChordPoint As Point3d, leaderLength As Double, dimensionText As String, dimensionStyle As ObjectId)
            Me.ChordPoint = chordPoint : Me.FarChordPoint = farChordPoint : Me.LeaderLength = leaderLength : _text = If(dimensionText, "") : _style = dimensionStyle
        End Sub
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return ChordPoint.DistanceTo(FarChordPoint)
            End Get
        End Property
        Friend Overrides Function DefPoints() As Point3d()
            Return {ChordPoint, FarChordPoint}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            MyBase.TransformBy(m)
            ChordPoint = ChordPoint.TransformBy(m) : FarChordPoint = FarChordPoint.TransformBy(m) : LeaderLength *= ScaleOf(m)
        End Sub
        Friend Overrides Function Describe() As String
            Return "chord=" & FmtPt(ChordPoint) & " farchord=" & FmtPt(FarChordPoint) & DescribeText()
        End Function
    End Class

    Public Class RadialDimension
        Inherits Dimension
        Public Property Center As Point3d
        Public Property ChordPoint As Point3d
        Public Property LeaderLength As Double
        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, chordPoint As Point3d, leaderLength As Double, dimensionText As String, dimensionStyle As ObjectId)
            Me.Center = center : Me.ChordPoint = chordPoint : Me.LeaderLength = leaderLength : _text = If(dimensionText, "") : _style = dimensionStyle
        End Sub
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return Center.DistanceTo(ChordPoint)
            End Get
        End Property
        Friend Overrides Function DefPoints() As Point3d()
            Return {Center, ChordPoint}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            MyBase.TransformBy(m)
            Center = Center.TransformBy(m) : ChordPoint = ChordPoint.TransformBy(m)
        End Sub
        Friend Overrides Function Describe() As String
            Return "center=" & FmtPt(Center) & " chord=" & FmtPt(ChordPoint) & DescribeText()
        End Function
    End Class

    Public Class ArcDimension
        Inherits Dimension
        Public Property CenterPoint As Point3d
        Public Property XLine1Point As Point3d
        Public Property XLine2Point As Point3d
        Public Property ArcPoint As Point3d
        Public Sub New()
        End Sub
        Public Sub New(centerPoint As Point3d, xLine1Point As Point3d, xLine2Point As Point3d, arcPoint As Point3d, dimensionText As String, dimensionStyle As ObjectId)
            Me.CenterPoint = centerPoint : Me.XLine1Point = xLine1Point : Me.XLine2Point = xLine2Point : Me.ArcPoint = arcPoint : _text = If(dimensionText, "") : _style = dimensionStyle
        End Sub
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Dim a = CenterPoint.GetVectorTo(XLine1Point).GetAngleTo(CenterPoint.GetVectorTo(XLine2Point))
                Return a * CenterPoint.DistanceTo(XLine1Point)
            End Get
        End Property
        Friend Overrides Function DefPoints() As Point3d()
            Return {CenterPoint, XLine1Point, XLine2Point, ArcPoint}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            MyBase.TransformBy(m)
            CenterPoint = CenterPoint.TransformBy(m) : XLine1Point = XLine1Point.TransformBy(m) : XLine2Point = XLine2Point.TransformBy(m) : ArcPoint = ArcPoint.TransformBy(m)
        End Sub
        Friend Overrides Function Describe() As String
            Return "center=" & FmtPt(CenterPoint) & " xline1=" & FmtPt(XLine1Point) & " xline2=" & FmtPt(XLine2Point) & DescribeText()
        End Function
    End Class

    ''' <summary>
    ''' TransformBy is not overridden here, so only the stored text position moves and the line
    ''' points and ArcPoint stay put; AutoCAD transforms all of them.
    ''' </summary>
    Public Class LineAngularDimension2
        Inherits Dimension
        Public Property XLine1Start As Point3d
        Public Property XLine1End As Point3d
        Public Property XLine2Start As Point3d
        Public Property XLine2End As Point3d
        Public Property ArcPoint As Point3d
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return XLine1Start.GetVectorTo(XLine1End).GetAngleTo(XLine2Start.GetVectorTo(XLine2End))
            End Get
        End Property
        Friend Overrides Function DefPoints() As Point3d()
            Return {XLine1Start, XLine1End, XLine2Start, XLine2End, ArcPoint}
        End Function
        Friend Overrides Function Describe() As String
            Return "line1=" & FmtPt(XLine1Start) & ";" & FmtPt(XLine1End) & " line2=" & FmtPt(XLine2Start) & ";" & FmtPt(XLine2End) & DescribeText()
        End Function
    End Class

    ''' <summary>
    ''' Like the two-line angular dimension, TransformBy here moves only the stored text position,
    ''' and the centre, extension and arc points keep their values; AutoCAD transforms them too.
    ''' </summary>
    Public Class Point3AngularDimension
        Inherits Dimension
        Public Property CenterPoint As Point3d
        Public Property XLine1Point As Point3d
        Public Property XLine2Point As Point3d
        Public Property ArcPoint As Point3d
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return CenterPoint.GetVectorTo(XLine1Point).GetAngleTo(CenterPoint.GetVectorTo(XLine2Point))
            End Get
        End Property
        Friend Overrides Function DefPoints() As Point3d()
            Return {CenterPoint, XLine1Point, XLine2Point, ArcPoint}
        End Function
        Friend Overrides Function Describe() As String
            Return "center=" & FmtPt(CenterPoint) & " xline1=" & FmtPt(XLine1Point) & " xline2=" & FmtPt(XLine2Point) & DescribeText()
        End Function
    End Class

End Namespace
