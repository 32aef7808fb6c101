' Stand-in for AutoCAD's managed API: symbol tables and their records, dictionaries, layouts, styles, xrecords,
' groups and annotation scales.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Partial Public MustInherit Class DBObject
        ''' <summary>The ids this object refers to (for purging).</summary>
        Friend Overridable Function References() As IEnumerable(Of ObjectId)
            Return Array.Empty(Of ObjectId)()
        End Function
        Friend Overridable Function IsPurgeable() As Boolean
            Return False
        End Function
        ''' <summary>Re-points the ids of a copy taken from another database to records of this one.</summary>
        Friend Overridable Sub RemapFrom(source As Database, target As Database)
        End Sub
    End Class

    Public MustInherit Class SymbolTable
        Inherits DBObject
        Implements IEnumerable(Of ObjectId)
        Friend _records As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        Friend _order As New List(Of ObjectId)

        Public Function Has(name As String) As Boolean
            Dim id As ObjectId
            Return name IsNot Nothing AndAlso _records.TryGetValue(name, id) AndAlso Not id.IsErased
        End Function
        Public Function Has(id As ObjectId) As Boolean
            Return _order.Contains(id) AndAlso Not id.IsErased
        End Function
        Default Public ReadOnly Property Item(name As String) As ObjectId
            Get
                Dim id As ObjectId
                If name Is Nothing OrElse Not _records.TryGetValue(name, id) OrElse id.IsErased Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound, name)
                Return id
            End Get
        End Property
        Public Function Add(rec As SymbolTableRecord) As ObjectId
            CheckWrite()
            If Has(rec.Name) Then Throw New Runtime.Exception(ErrorStatus.DuplicateRecordName, rec.Name)
            Return AddRaw(rec, Database)
        End Function
        Friend Function AddRaw(rec As SymbolTableRecord, db As Database) As ObjectId
            db.AddObject(rec, ObjectId)
            RemoveName(rec.Name)
            _records(rec.Name) = rec.ObjectId
            _order.Add(rec.ObjectId)
            Return rec.ObjectId
        End Function
        Friend Sub RemoveName(name As String)
            Dim id As ObjectId
            If _records.TryGetValue(name, id) Then _records.Remove(name) : _order.Remove(id)
        End Sub
        Friend Sub Rename(oldName As String, newName As String)
            Dim id As ObjectId
            If oldName IsNot Nothing AndAlso _records.TryGetValue(oldName, id) Then
                Transaction.NoteWrite(Me)
                _records.Remove(oldName)
                _records(newName) = id
            End If
        End Sub
        ''' <summary>
        ''' Returns the same table, so enumerating it still skips erased records, unlike AutoCAD,
        ''' where IncludingErased yields a table whose enumeration also lists erased ones.
        ''' </summary>
        Public ReadOnly Property IncludingErased As SymbolTable
            Get
                Return Me
            End Get
        End Property
        Public Function GetEnumerator() As SymbolTableEnumerator
            Return New SymbolTableEnumerator(_order.Where(Function(i) Not i.IsErased).ToList())
        End Function
        Private Function GetEnumerator2() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public NotInheritable Class SymbolTableEnumerator
        Implements IEnumerator(Of ObjectId)
        Private ReadOnly _ids As List(Of ObjectId)
        Private _i As Integer = -1
        Friend Sub New(ids As List(Of ObjectId))
            _ids = ids
        End Sub
        Public ReadOnly Property Current As ObjectId Implements IEnumerator(Of ObjectId).Current
            Get
                Return _ids(_i)
            End Get
        End Property
        Private ReadOnly Property Current1 As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            _i += 1
            Return _i < _ids.Count
        End Function
        Public Sub Reset() Implements IEnumerator.Reset
            _i = -1
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>Helpers for the standard records.</summary>
    Public NotInheritable Class SymbolUtilityServices
        Public Shared Function GetLayerZeroId(db As Database) As ObjectId
            Return db.TableId(db.LayerTableId, "0")
        End Function
    End Class

    ''' <summary>The layouts of the working drawing.</summary>
    Public NotInheritable Class LayoutManager
        Public Shared ReadOnly Property Current As New LayoutManager()
        Private ReadOnly Property Db As Database
            Get
                Return HostApplicationServices.WorkingDatabase
            End Get
        End Property
        Private ReadOnly Property Dict As DBDictionary
            Get
                Return DirectCast(Db.LayoutDictionaryId.Obj, DBDictionary)
            End Get
        End Property
        Public Property CurrentLayout As String
            Get
                Return If(Db.TileMode, "Model", Db.VarStr("CTAB"))
            End Get
            Set(value As String)
                ApplicationServices.Application.SetSystemVariable("CTAB", DirectCast(GetLayoutId(value).Obj, Layout).LayoutName)
            End Set
        End Property
        Public Function GetLayoutId(name As String) As ObjectId
            Return Dict.GetAt(name)
        End Function
        ''' <summary>A new layout with its own paper space block, after the others.</summary>
        Public Function CreateLayout(name As String) As ObjectId
            If Dict.Contains(name) Then Throw New Runtime.Exception(ErrorStatus.DuplicateKey, name)
            Dim bt = DirectCast(Db.BlockTableId.Obj, BlockTable)
            Transaction.NoteWrite(bt) : Transaction.NoteWrite(Dict)
            Dim n = 0
            While bt.Has(BlockTableRecord.PaperSpace & n) : n += 1 : End While
            Dim btr As New BlockTableRecord() With {.Name = BlockTableRecord.PaperSpace & n}
            bt.AddRaw(btr, Db)
            Transaction.NoteNew(btr)
            Dim lay As New Layout() With {.LayoutName = name, .TabOrder = Dict.Count}
            Db.AddLayout(lay, btr)
            Transaction.NoteNew(lay)
            Dim sheet = Viewport.SheetViewport(lay.PlotPaperSize)
            btr.AppendRaw(sheet)
            Transaction.NoteNew(sheet)
            Return lay.ObjectId
        End Function
        Public Sub RenameLayout(oldName As String, newName As String)
            Dim lay = DirectCast(GetLayoutId(oldName).Obj, Layout)
            Transaction.NoteWrite(lay)
            Dim wasCurrent = String.Equals(Db.VarStr("CTAB"), lay.LayoutName, StringComparison.OrdinalIgnoreCase)
            lay.LayoutName = newName
            If wasCurrent Then Db.Vars("CTAB") = newName
        End Sub
    End Class

    Public MustInherit Class SymbolTableRecord
        Inherits DBObject
        Friend _name As String = ""
        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                If _db IsNot Nothing Then CheckWrite()
                If _db IsNot Nothing AndAlso Not OwnerId.IsNull Then DirectCast(OwnerId.Obj, SymbolTable).Rename(_name, value)
                _name = value
            End Set
        End Property
        Public ReadOnly Property IsDependent As Boolean
            Get
                Return _name.Contains("|")
            End Get
        End Property
        ''' <summary>
        ''' Always true in this stub, unlike AutoCAD, where a record that depends on an unresolved
        ''' external reference reports false.
        ''' </summary>
        Public ReadOnly Property IsResolved As Boolean
            Get
                Return True
            End Get
        End Property
        Friend Overrides Function IsPurgeable() As Boolean
            Return True
        End Function
    End Class

    Public Class BlockTable
        Inherits SymbolTable
    End Class
    Public Class LayerTable
        Inherits SymbolTable
        ''' <summary>
        ''' Does nothing in this stub, unlike AutoCAD, which fills in the usage data that IsUsed
        ''' reads; here IsUsed scans the entities each time it is read, so calling this first is not
        ''' needed.
        ''' </summary>
        Public Sub GenerateUsageData()
        End Sub
    End Class
    Public Class LinetypeTable
        Inherits SymbolTable
    End Class
    Public Class TextStyleTable
        Inherits SymbolTable
    End Class
    Public Class DimStyleTable
        Inherits SymbolTable
    End Class
    Public Class RegAppTable
        Inherits SymbolTable
    End Class
    Public Class UcsTable
        Inherits SymbolTable
    End Class
    Public Class ViewTable
        Inherits SymbolTable
    End Class
    Public Class ViewportTable
        Inherits SymbolTable
    End Class

    Public Class RegAppTableRecord
        Inherits SymbolTableRecord
    End Class

    Public Class LayerTableRecord
        Inherits SymbolTableRecord
        Friend _color As Colors.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 7)
        Friend _linetype As ObjectId
        Public Property IsFrozen As Boolean
        Public Property IsOff As Boolean
        Public Property IsLocked As Boolean
        Public Property IsPlottable As Boolean = True
        Public Property IsHidden As Boolean
        Public Property ViewportVisibilityDefault As Boolean
        Public Property LineWeight As LineWeight = LineWeight.ByLineWeightDefault
        Public Property Description As String = ""
        Public Property PlotStyleName As String = "Normal"
        Public Property Transparency As Colors.Transparency
        Public Property Color As Colors.Color
            Get
                Return _color
            End Get
            Set(value As Colors.Color)
                CheckWrite() : _color = value
            End Set
        End Property
        Public Property LinetypeObjectId As ObjectId
            Get
                If _linetype.IsNull AndAlso _db IsNot Nothing Then Return _db.TableId(_db.LinetypeTableId, "Continuous")
                Return _linetype
            End Get
            Set(value As ObjectId)
                CheckWrite() : _linetype = value
            End Set
        End Property
        Public ReadOnly Property IsUsed As Boolean
            Get
                Return _db IsNot Nothing AndAlso _db.Objects.Values.Any(Function(o) TypeOf o Is Entity AndAlso Not o.IsErased AndAlso DirectCast(o, Entity).LayerId = ObjectId)
            End Get
        End Property
        Friend Overrides Function References() As IEnumerable(Of ObjectId)
            Return {LinetypeObjectId}
        End Function
        Friend Overrides Function IsPurgeable() As Boolean
            Return Name <> "0" AndAlso Name <> "Defpoints" AndAlso Not (_db IsNot Nothing AndAlso String.Equals(_db.VarStr("CLAYER"), Name, StringComparison.OrdinalIgnoreCase))
        End Function
        Friend Overrides Sub RemapFrom(source As Database, target As Database)
            _linetype = target.MapRecord(_linetype, source)
        End Sub
    End Class

    Public Class LinetypeTableRecord
        Inherits SymbolTableRecord
        Public Property AsciiDescription As String = ""
        Public Property Comments As String = ""
        Public Property PatternLength As Double
        Public Property NumDashes As Integer
        Friend Overrides Function IsPurgeable() As Boolean
            Return Not {"ByBlock", "ByLayer", "Continuous"}.Contains(Name, StringComparer.OrdinalIgnoreCase)
        End Function
    End Class

    Public Class TextStyleTableRecord
        Inherits SymbolTableRecord
        Public Property FileName As String = ""
        Public Property BigFontFileName As String = ""
        Public Property TextSize As Double
        Public Property XScale As Double = 1
        Public Property ObliquingAngle As Double
        Public Property IsShapeFile As Boolean
        Public Property IsVertical As Boolean
        Public Property PriorSize As Double = 2.5
        Public Property FlagBits As Byte
        Public Property Font As GraphicsInterface.FontDescriptor
        Friend Overrides Function IsPurgeable() As Boolean
            Return Name <> "Standard"
        End Function
    End Class

    ''' <summary>A dimension style: its DIM* variables, by name.</summary>
    Public Class DimStyleTableRecord
        Inherits SymbolTableRecord
        Friend _vars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Friend Function GetVar(n As String) As Object
            Dim v As Object = Nothing
            If _vars.TryGetValue(n, v) Then Return v
            Return SystemVariables.DefaultOf(n)
        End Function
        Friend Sub SetVar(n As String, v As Object)
            CheckWrite() : _vars(n) = v
        End Sub
        Public Property Dimscale As Double
            Get
                Return CDbl(GetVar("DIMSCALE"))
            End Get
            Set(value As Double)
                SetVar("DIMSCALE", value)
            End Set
        End Property
        Public Property Dimasz As Double
            Get
                Return CDbl(GetVar("DIMASZ"))
            End Get
            Set(value As Double)
                SetVar("DIMASZ", value)
            End Set
        End Property
        Public Property Dimtxt As Double
            Get
                Return CDbl(GetVar("DIMTXT"))
            End Get
            Set(value As Double)
                SetVar("DIMTXT", value)
            End Set
        End Property
        Public Property Dimdli As Double
            Get
                Return CDbl(GetVar("DIMDLI"))
            End Get
            Set(value As Double)
                SetVar("DIMDLI", value)
            End Set
        End Property
        Public Property Dimfxlen As Double
            Get
                Return CDbl(GetVar("DIMFXLEN"))
            End Get
            Set(value As Double)
                SetVar("DIMFXLEN", value)
            End Set
        End Property
        Public Property Dimsah As Boolean
            Get
                Return CBool(GetVar("DIMSAH"))
            End Get
            Set(value As Boolean)
                SetVar("DIMSAH", value)
            End Set
        End Property
        Public Property Dimse1 As Boolean
            Get
                Return CBool(GetVar("DIMSE1"))
            End Get
            Set(value As Boolean)
                SetVar("DIMSE1", value)
            End Set
        End Property
        Public Property Dimse2 As Boolean
            Get
                Return CBool(GetVar("DIMSE2"))
            End Get
            Set(value As Boolean)
                SetVar("DIMSE2", value)
            End Set
        End Property
        Public Property Dimsd1 As Boolean
            Get
                Return CBool(GetVar("DIMSD1"))
            End Get
            Set(value As Boolean)
                SetVar("DIMSD1", value)
            End Set
        End Property
        Public Property Dimsd2 As Boolean
            Get
                Return CBool(GetVar("DIMSD2"))
            End Get
            Set(value As Boolean)
                SetVar("DIMSD2", value)
            End Set
        End Property
        Public Property Dimtad As Integer
            Get
                Return CInt(GetVar("DIMTAD"))
            End Get
            Set(value As Integer)
                SetVar("DIMTAD", value)
            End Set
        End Property
        Public Property Dimtmove As Integer
            Get
                Return CInt(GetVar("DIMTMOVE"))
            End Get
            Set(value As Integer)
                SetVar("DIMTMOVE", value)
            End Set
        End Property
        Public Property Dimlunit As Integer
            Get
                Return CInt(GetVar("DIMLUNIT"))
            End Get
            Set(value As Integer)
                SetVar("DIMLUNIT", value)
            End Set
        End Property
        Public Property Dimtvp As Double
            Get
                Return CDbl(GetVar("DIMTVP"))
            End Get
            Set(value As Double)
                SetVar("DIMTVP", value)
            End Set
        End Property
        Public Property Dimblk As ObjectId
        Public Property Dimblk1 As ObjectId
        Public Property Dimblk2 As ObjectId
        Public Property Dimtxsty As ObjectId
        Friend Overrides Function IsPurgeable() As Boolean
            Return Name <> "Standard"
        End Function
    End Class

    Public MustInherit Class AbstractViewTableRecord
        Inherits SymbolTableRecord
        Public Property CenterPoint As Point2d
        Public Property Height As Double = 300
        Public Property Width As Double = 400
        Public Property Target As Point3d
        Public Property ViewDirection As Vector3d = Vector3d.ZAxis
        Public Property ViewTwist As Double
        Public Property LensLength As Double = 50
        Public Property PerspectiveEnabled As Boolean
        Friend _sun As ObjectId
        Public ReadOnly Property SunId As ObjectId
            Get
                Return _sun
            End Get
        End Property
        ''' <summary>Gives the view a sun object (owned by it), returning its id.</summary>
        Public Function SetSun(sun As DBObject) As ObjectId
            If sun.Database Is Nothing Then Database.AddObject(sun, ObjectId) : Transaction.NoteNew(sun)
            _sun = sun.ObjectId
            Return _sun
        End Function
    End Class

    Public Class ViewTableRecord
        Inherits AbstractViewTableRecord
        Friend _ucs As CoordinateSystem3d = New CoordinateSystem3d(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis)
        Public Property IsPaperspaceView As Boolean
        Public Property UcsAssociatedToView As Boolean
        Public Property UcsName As ObjectId
        Public Property CategoryName As String = ""
        Public Sub SetUcs(origin As Point3d, xAxis As Vector3d, yAxis As Vector3d)
            _ucs = New CoordinateSystem3d(origin, xAxis, yAxis) : UcsAssociatedToView = True
        End Sub
        Public Sub SetUcs(ucsId As ObjectId)
            Dim u = DirectCast(ucsId.Obj, UcsTableRecord)
            _ucs = New CoordinateSystem3d(u.Origin, u.XAxis, u.YAxis) : UcsName = ucsId : UcsAssociatedToView = True
        End Sub
        Public Sub SetUcsToWorld()
            _ucs = New CoordinateSystem3d(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis)
        End Sub
        Public Function GetUcs(ByRef origin As Point3d, ByRef xAxis As Vector3d, ByRef yAxis As Vector3d) As Integer
            origin = _ucs.Origin : xAxis = _ucs.Xaxis : yAxis = _ucs.Yaxis
            Return 0
        End Function
    End Class

    Public Class ViewportTableRecord
        Inherits AbstractViewTableRecord
        Public Property LowerLeftCorner As Point2d = New Point2d(0, 0)
        Public Property UpperRightCorner As Point2d = New Point2d(1, 1)
        Public Property GridEnabled As Boolean
        Public Property Ucs As CoordinateSystem3d = New CoordinateSystem3d(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis)
        Public Property Number As Integer = 2
        Public Sub SetUcs(origin As Point3d, xAxis As Vector3d, yAxis As Vector3d)
            Ucs = New CoordinateSystem3d(origin, xAxis, yAxis)
        End Sub
        Public Sub SetUcsToWorld()
            Ucs = New CoordinateSystem3d(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis)
        End Sub
    End Class

    Public Class UcsTableRecord
        Inherits SymbolTableRecord
        Public Property Origin As Point3d = Point3d.Origin
        Public Property XAxis As Vector3d = Vector3d.XAxis
        Public Property YAxis As Vector3d = Vector3d.YAxis
    End Class

    ' ---------------- dictionaries and named objects ----------------

    Public Structure DBDictionaryEntry
        Public ReadOnly Property Key As String
        Public ReadOnly Property Value As ObjectId
        Public Sub New(key As String, value As ObjectId)
            Me.Key = key : Me.Value = value
        End Sub
        Public Shared Widening Operator CType(e As DBDictionaryEntry) As DictionaryEntry
            Return New DictionaryEntry(e.Key, e.Value)
        End Operator
    End Structure

    Public Class DBDictionary
        Inherits DBObject
        Implements IEnumerable(Of DBDictionaryEntry)
        Friend _entries As New List(Of KeyValuePair(Of String, ObjectId))
        Public Function Contains(key As String) As Boolean
            Return _entries.Any(Function(kv) String.Equals(kv.Key, key, StringComparison.OrdinalIgnoreCase) AndAlso Not kv.Value.IsErased)
        End Function
        Public Function Contains(id As ObjectId) As Boolean
            Return _entries.Any(Function(kv) kv.Value = id AndAlso Not id.IsErased)
        End Function
        Public Function GetAt(key As String) As ObjectId
            For Each kv In _entries
                If String.Equals(kv.Key, key, StringComparison.OrdinalIgnoreCase) AndAlso Not kv.Value.IsErased Then Return kv.Value
            Next
            Throw New Runtime.Exception(ErrorStatus.KeyNotFound, key)
        End Function
        Default Public ReadOnly Property Item(key As String) As ObjectId
            Get
                Return GetAt(key)
            End Get
        End Property
        Public Function SetAt(key As String, value As DBObject) As ObjectId
            CheckWrite()
            Dim id = SetAtRaw(key, value, Database)
            Return id
        End Function
        Friend Function SetAtRaw(key As String, value As DBObject, db As Database) As ObjectId
            db.AddObject(value, ObjectId)
            _entries.RemoveAll(Function(kv) String.Equals(kv.Key, key, StringComparison.OrdinalIgnoreCase))
            _entries.Add(New KeyValuePair(Of String, ObjectId)(key, value.ObjectId))
            If TypeOf value Is Layout Then DirectCast(value, Layout)._name = key
            Return value.ObjectId
        End Function
        Public Sub Remove(key As String)
            CheckWrite()
            _entries.RemoveAll(Function(kv) String.Equals(kv.Key, key, StringComparison.OrdinalIgnoreCase))
        End Sub
        Public Sub Remove(id As ObjectId)
            CheckWrite()
            _entries.RemoveAll(Function(kv) kv.Value = id)
        End Sub
        Public Sub SetName(oldName As String, newName As String)
            CheckWrite()
            For i = 0 To _entries.Count - 1
                If String.Equals(_entries(i).Key, oldName, StringComparison.OrdinalIgnoreCase) Then _entries(i) = New KeyValuePair(Of String, ObjectId)(newName, _entries(i).Value)
            Next
        End Sub
        Public Function [NameOf](id As ObjectId) As String
            For Each kv In _entries
                If kv.Value = id Then Return kv.Key
            Next
            Return Nothing
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return _entries.Where(Function(kv) Not kv.Value.IsErased).Count()
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of DBDictionaryEntry) Implements IEnumerable(Of DBDictionaryEntry).GetEnumerator
            Return _entries.Where(Function(kv) Not kv.Value.IsErased).Select(Function(kv) New DBDictionaryEntry(kv.Key, kv.Value)).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
        ''' <summary>
        ''' Returns the same dictionary, so enumeration and Count still skip erased entries, unlike
        ''' AutoCAD, where IncludingErased also exposes erased entries.
        ''' </summary>
        Public ReadOnly Property IncludingErased As DBDictionary
            Get
                Return Me
            End Get
        End Property
    End Class

    Public Class Xrecord
        Inherits DBObject
        Private _data As List(Of TypedValue)
        Public Property Data As ResultBuffer
            Get
                Return If(_data Is Nothing, Nothing, New ResultBuffer(_data.ToArray()))
            End Get
            Set(value As ResultBuffer)
                CheckWrite()
                _data = If(value Is Nothing, Nothing, value.AsArray().ToList())
            End Set
        End Property
        Public Property XlateReferences As Boolean
        Public Property MergeStyle As DuplicateRecordCloning
    End Class

    Public Class Group
        Inherits DBObject
        Friend _ids As New List(Of ObjectId)
        Public Sub New()
        End Sub
        Public Sub New(description As String, selectable As Boolean)
            Me.Description = description : Me.Selectable = selectable
        End Sub
        Public Property Description As String = ""
        Public Property Selectable As Boolean = True
        Public ReadOnly Property Name As String
            Get
                Return DirectCast(OwnerId.Obj, DBDictionary).NameOf(ObjectId)
            End Get
        End Property
        Public ReadOnly Property NumEntities As Integer
            Get
                Return _ids.Where(Function(i) Not i.IsErased).Count()
            End Get
        End Property
        Public Sub Append(id As ObjectId)
            CheckWrite() : _ids.Add(id)
        End Sub
        Public Sub Append(ids As ObjectIdCollection)
            CheckWrite() : _ids.AddRange(ids)
        End Sub
        Public Function GetAllEntityIds() As ObjectId()
            Return _ids.Where(Function(i) Not i.IsErased).ToArray()
        End Function
        Public Sub Remove(id As ObjectId)
            CheckWrite() : _ids.Remove(id)
        End Sub
        Public Function Has(e As Entity) As Boolean
            Return _ids.Contains(e.ObjectId)
        End Function
        Friend Overrides Function IsPurgeable() As Boolean
            Return NumEntities = 0
        End Function
    End Class

    Public Class TableStyle
        Inherits DBObject
        Public Property Name As String = ""
    End Class

    Public Class MlineStyle
        Inherits DBObject
        Public Property Name As String = ""
    End Class

    Public Class PlotSettings
        Inherits DBObject
        Friend _name As String = ""
        Friend _modelType As Boolean
        Public Sub New()
        End Sub
        Public Sub New(modelType As Boolean)
            _modelType = modelType
        End Sub
        Public Property PlotSettingsName As String
            Get
                Return _name
            End Get
            Set(value As String)
                CheckWrite() : _name = value
            End Set
        End Property
        Public ReadOnly Property ModelType As Boolean
            Get
                Return _modelType
            End Get
        End Property
        Public Property PlotConfigurationName As String = "なし"
        Public Property CanonicalMediaName As String = "ISO_full_bleed_A4_(297.00_x_210.00_MM)"
        Public Property PlotRotation As PlotRotation
        Public Property PlotPaperUnits As PlotPaperUnit = PlotPaperUnit.Millimeters
        Public Property PlotType As PlotType = PlotType.Layout
        Public Property PlotCentered As Boolean
        Public Property UseStandardScale As Boolean = True
        Public Property StdScaleType As StdScaleType = StdScaleType.StdScale1To1
        Public Property CustomPrintScale As CustomScale = New CustomScale(1, 1)
        Public Property CurrentStyleSheet As String = ""
        Public Property PlotWindowArea As Extents2d
        Public Property PlotOrigin As Point2d
        Public Property PlotViewportBorders As Boolean
        Public Property ScaleLineweights As Boolean
        Public Property PrintLineweights As Boolean = True
        Public Property PlotPlotStyles As Boolean = True
        Public Property ShowPlotStyles As Boolean
        Public Property DrawViewportsFirst As Boolean = True
        Public Property PlotHidden As Boolean
        Public Property ShadePlot As PlotSettingsShadePlotType
        Public ReadOnly Property PlotPaperSize As Point2d
            Get
                Return PlotSettingsValidator.PaperSize(CanonicalMediaName)
            End Get
        End Property
        ''' <summary>
        ''' Always zero margins in this stub, unlike AutoCAD, which takes the printable margins from
        ''' the plot device and paper.
        ''' </summary>
        Public ReadOnly Property PlotPaperMargins As Extents2d
            Get
                Return New Extents2d(0, 0, 0, 0)
            End Get
        End Property
        Public Overloads Sub CopyFrom(other As DBObject)
            CheckWrite()
            Dim p = DirectCast(other, PlotSettings)
            For Each f In AllFields(GetType(PlotSettings))
                If f.DeclaringType Is GetType(PlotSettings) AndAlso f.Name <> "_modelType" AndAlso f.Name <> "_name" Then f.SetValue(Me, f.GetValue(p))
            Next
        End Sub
    End Class

    Public Enum PlotSettingsShadePlotType
        AsDisplayed = 0
        Wireframe = 1
        Hidden = 2
        Rendered = 3
    End Enum
    Public Enum PlotRotation
        Degrees000 = 0
        Degrees090 = 1
        Degrees180 = 2
        Degrees270 = 3
    End Enum
    Public Enum PlotPaperUnit
        Inches = 0
        Millimeters = 1
        Pixels = 2
    End Enum
    Public Enum PlotType
        Display = 0
        Extents = 1
        Limits = 2
        View = 3
        Window = 4
        Layout = 5
    End Enum
    Public Enum StdScaleType
        ScaleToFit = 0
        StdScale1To128thInch = 1
        StdScale1To1 = 16
    End Enum
    Public Structure CustomScale
        Public ReadOnly Property Numerator As Double
        Public ReadOnly Property Denominator As Double
        Public Sub New(numerator As Double, denominator As Double)
            Me.Numerator = numerator : Me.Denominator = denominator
        End Sub
    End Structure

    Public Class Layout
        Inherits PlotSettings
        Friend _btr As ObjectId
        Public Sub New()
            MyBase.New(False)
        End Sub
        Public Property LayoutName As String
            Get
                Return _name
            End Get
            Set(value As String)
                If _db IsNot Nothing Then
                    CheckWrite()
                    Dim d = DirectCast(OwnerId.Obj, DBDictionary)
                    Transaction.NoteWrite(d)
                    d.SetName(_name, value)
                End If
                _name = value
            End Set
        End Property
        Public Property TabOrder As Integer
        Public Property TabSelected As Boolean
        Public Property AnnoAllVisible As Boolean = True
        Public ReadOnly Property BlockTableRecordId As ObjectId
            Get
                Return _btr
            End Get
        End Property
        Public Property Limits As Extents2d
        Public Function GetViewports() As ObjectIdCollection
            Dim r As New ObjectIdCollection()
            For Each id As ObjectId In DirectCast(_btr.Obj, BlockTableRecord).EntityIds
                If TypeOf id.Obj Is Viewport AndAlso Not id.IsErased Then r.Add(id)
            Next
            Return r
        End Function
        ''' <summary>
        ''' Does nothing in this stub, unlike AutoCAD, where Initialize sets up the layout's default
        ''' paper-space content; here CreateLayout already appends the sheet viewport.
        ''' </summary>
        Public Sub Initialize()
        End Sub
    End Class

    ''' <summary>Checks and sets plot settings; the device and paper lists are a plain built-in set.</summary>
    Public Class PlotSettingsValidator
        Public Shared ReadOnly Property Current As New PlotSettingsValidator()
        Friend Shared ReadOnly Devices As String() = {"なし", "DWG To PDF.pc3", "AutoCAD PDF (General Documentation).pc3"}
        Friend Shared ReadOnly Media As String() = {
            "ISO_full_bleed_A4_(297.00_x_210.00_MM)", "ISO_full_bleed_A3_(420.00_x_297.00_MM)", "ISO_full_bleed_A2_(594.00_x_420.00_MM)",
            "ISO_full_bleed_A1_(841.00_x_594.00_MM)", "ISO_full_bleed_A0_(1189.00_x_841.00_MM)", "ISO_full_bleed_B4_(353.00_x_250.00_MM)",
            "ISO_A4_(297.00_x_210.00_MM)", "ISO_A3_(420.00_x_297.00_MM)", "ISO_A2_(594.00_x_420.00_MM)", "ISO_A1_(841.00_x_594.00_MM)",
            "ISO_A4_(210.00_x_297.00_MM)"}
        Friend Shared Function PaperSize(media As String) As Point2d
            Dim m = System.Text.RegularExpressions.Regex.Match(If(media, ""), "\(([\d.]+)_x_([\d.]+)_MM\)")
            If m.Success Then Return New Point2d(Double.Parse(m.Groups(1).Value, Globalization.CultureInfo.InvariantCulture), Double.Parse(m.Groups(2).Value, Globalization.CultureInfo.InvariantCulture))
            Return New Point2d(297, 210)
        End Function
        ''' <summary>
        ''' Does nothing in this stub, unlike AutoCAD, which reloads the device and media lists;
        ''' here those lists are the fixed arrays above.
        ''' </summary>
        Public Sub RefreshLists(ps As PlotSettings)
        End Sub
        ''' <summary>
        ''' Always the fixed device array in this stub, unlike AutoCAD, which lists the plot devices
        ''' installed on the machine.
        ''' </summary>
        Public Function GetPlotDeviceList() As Specialized.StringCollection
            Dim c As New Specialized.StringCollection()
            c.AddRange(Devices)
            Return c
        End Function
        Public Function GetCanonicalMediaNameList(ps As PlotSettings) As Specialized.StringCollection
            Dim c As New Specialized.StringCollection()
            If ps.PlotConfigurationName <> "なし" Then c.AddRange(Media) Else c.Add(Media(0))
            Return c
        End Function
        ''' <summary>
        ''' Always these three names in this stub, unlike AutoCAD, which lists the plot style tables
        ''' found on the plot style search path.
        ''' </summary>
        Public Function GetPlotStyleSheetList() As Specialized.StringCollection
            Dim c As New Specialized.StringCollection()
            c.AddRange({"acad.ctb", "monochrome.ctb", "acad.stb"})
            Return c
        End Function
        ''' <summary>
        ''' Only swaps underscores for spaces in this stub, unlike AutoCAD, which asks the plot
        ''' device for the paper's display name.
        ''' </summary>
        Public Function GetLocaleMediaName(ps As PlotSettings, canonicalName As String) As String
            Return canonicalName.Replace("_", " ")
        End Function
        Public Function GetLocaleMediaName(ps As PlotSettings, index As Integer) As String
            Return GetLocaleMediaName(ps, GetCanonicalMediaNameList(ps)(index))
        End Function
        Public Sub SetPlotConfigurationName(ps As PlotSettings, plotDeviceName As String, mediaName As String)
            If Not Devices.Contains(plotDeviceName, StringComparer.OrdinalIgnoreCase) Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, plotDeviceName)
            ps.CheckWrite()
            ps.PlotConfigurationName = plotDeviceName
            If mediaName IsNot Nothing Then SetCanonicalMediaName(ps, mediaName)
        End Sub
        Public Sub SetCanonicalMediaName(ps As PlotSettings, mediaName As String)
            If Not GetCanonicalMediaNameList(ps).Contains(mediaName) Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, mediaName)
            ps.CheckWrite() : ps.CanonicalMediaName = mediaName
        End Sub
        Public Sub SetPlotType(ps As PlotSettings, t As PlotType)
            ps.CheckWrite() : ps.PlotType = t
        End Sub
        Public Sub SetPlotRotation(ps As PlotSettings, r As PlotRotation)
            ps.CheckWrite() : ps.PlotRotation = r
        End Sub
        Public Sub SetPlotCentered(ps As PlotSettings, centered As Boolean)
            ps.CheckWrite() : ps.PlotCentered = centered
        End Sub
        Public Sub SetPlotPaperUnits(ps As PlotSettings, u As PlotPaperUnit)
            ps.CheckWrite() : ps.PlotPaperUnits = u
        End Sub
        Public Sub SetUseStandardScale(ps As PlotSettings, useStandard As Boolean)
            ps.CheckWrite() : ps.UseStandardScale = useStandard
        End Sub
        Public Sub SetStdScaleType(ps As PlotSettings, t As StdScaleType)
            ps.CheckWrite() : ps.StdScaleType = t
        End Sub
        Public Sub SetCustomPrintScale(ps As PlotSettings, s As CustomScale)
            ps.CheckWrite() : ps.CustomPrintScale = s : ps.UseStandardScale = False
        End Sub
        Public Sub SetCurrentStyleSheet(ps As PlotSettings, name As String)
            ps.CheckWrite() : ps.CurrentStyleSheet = name
        End Sub
        Public Sub SetPlotWindowArea(ps As PlotSettings, area As Extents2d)
            ps.CheckWrite() : ps.PlotWindowArea = area
        End Sub
        Public Sub SetPlotOrigin(ps As PlotSettings, origin As Point2d)
            ps.CheckWrite() : ps.PlotOrigin = origin
        End Sub
        ''' <summary>
        ''' Ignores its arguments in this stub, unlike AutoCAD, which sets whether the view zooms to
        ''' the paper when the settings are applied.
        ''' </summary>
        Public Sub SetZoomToPaperOnUpdate(ps As PlotSettings, doZoom As Boolean)
        End Sub
    End Class

    ' ---------------- annotation scales ----------------

    Public MustInherit Class ObjectContext
        Inherits DBObject
        Public Property Name As String = ""
        Public Property UniqueIdentifier As Long
        Public ReadOnly Property CollectionName As String
            Get
                Return "ACDB_ANNOTATIONSCALES"
            End Get
        End Property
    End Class

    Public Class AnnotationScale
        Inherits ObjectContext
        Public Property PaperUnits As Double = 1
        Public Property DrawingUnits As Double = 1
        Public ReadOnly Property Scale As Double
            Get
                Return PaperUnits / DrawingUnits
            End Get
        End Property
        ''' <summary>
        ''' Always false in this stub, unlike AutoCAD, where scales added only for the session
        ''' report true.
        ''' </summary>
        Public ReadOnly Property IsTemporaryScale As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides Function Clone() As Object
            Return New AnnotationScale() With {.Name = Name, .PaperUnits = PaperUnits, .DrawingUnits = DrawingUnits}
        End Function
    End Class

    Public Class ObjectContextManager
        Inherits Runtime.DisposableWrapper
        Private ReadOnly _db As Database
        Friend Sub New(db As Database)
            _db = db
        End Sub
        Public Function GetContextCollection(name As String) As ObjectContextCollection
            If name <> "ACDB_ANNOTATIONSCALES" Then Return Nothing
            Return New ObjectContextCollection(_db)
        End Function
    End Class

    ''' <summary>The drawing's annotation scales, kept in its ACAD_SCALELIST dictionary.</summary>
    Public Class ObjectContextCollection
        Inherits Runtime.DisposableWrapper
        Implements IEnumerable(Of ObjectContext)
        Private ReadOnly _db As Database
        Friend Sub New(db As Database)
            _db = db
        End Sub
        Private ReadOnly Property Dict As DBDictionary
            Get
                Return DirectCast(_db.ScaleListDictionaryId.Obj, DBDictionary)
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return "ACDB_ANNOTATIONSCALES"
            End Get
        End Property
        Public ReadOnly Property CurrentContext As ObjectContext
            Get
                Return _db.Cannoscale
            End Get
        End Property
        Public Function HasContext(name As String) As Boolean
            Return GetContext(name) IsNot Nothing
        End Function
        Public Function GetContext(name As String) As ObjectContext
            For Each c In Me
                If c.Name = name Then Return c
            Next
            Return Nothing
        End Function
        Public Sub AddContext(ctx As ObjectContext)
            If HasContext(ctx.Name) Then Throw New Runtime.Exception(ErrorStatus.DuplicateKey, ctx.Name)
            Transaction.NoteWrite(Dict)
            Dim copy = If(ctx.Database Is Nothing, ctx, DirectCast(ctx.Clone(), ObjectContext))
            Dim n = 0
            While Dict.Contains("A" & n) : n += 1 : End While
            Dict.SetAtRaw("A" & n, copy, _db)
            Transaction.NoteNew(copy)
        End Sub
        Public Sub RemoveContext(name As String)
            Dim c = GetContext(name)
            If c Is Nothing Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound, name)
            If c.Name = _db.VarStr("CANNOSCALE") Then Throw New Runtime.Exception(ErrorStatus.InvalidContext, name)
            Transaction.NoteWrite(Dict)
            Transaction.NoteWrite(c)
            Dict.Remove(c.ObjectId)
            c._erased = True
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of ObjectContext) Implements IEnumerable(Of ObjectContext).GetEnumerator
            Return Dict.Select(Function(e) DirectCast(e.Value.Obj, ObjectContext)).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ' ---------------- extents ----------------

    Public Structure Extents3d
        Public ReadOnly Property MinPoint As Point3d
        Public ReadOnly Property MaxPoint As Point3d
        Public Sub New(min As Point3d, max As Point3d)
            MinPoint = min : MaxPoint = max
        End Sub
        Public Sub AddPoint(p As Point3d)
            _MinPoint = New Point3d(Math.Min(MinPoint.X, p.X), Math.Min(MinPoint.Y, p.Y), Math.Min(MinPoint.Z, p.Z))
            _MaxPoint = New Point3d(Math.Max(MaxPoint.X, p.X), Math.Max(MaxPoint.Y, p.Y), Math.Max(MaxPoint.Z, p.Z))
        End Sub
        Public Sub AddExtents(e As Extents3d)
            AddPoint(e.MinPoint) : AddPoint(e.MaxPoint)
        End Sub
        Public Sub TransformBy(m As Matrix3d)
            Dim pts = {MinPoint, MaxPoint, New Point3d(MinPoint.X, MaxPoint.Y, MinPoint.Z), New Point3d(MaxPoint.X, MinPoint.Y, MaxPoint.Z)}
            Dim first = pts(0).TransformBy(m)
            _MinPoint = first : _MaxPoint = first
            For Each p In pts
                AddPoint(p.TransformBy(m))
            Next
        End Sub
        Public Overrides Function ToString() As String
            Return "(" & MinPoint.ToString() & "," & MaxPoint.ToString() & ")"
        End Function
    End Structure

    Public Structure Extents2d
        Public ReadOnly Property MinPoint As Point2d
        Public ReadOnly Property MaxPoint As Point2d
        Public Sub New(min As Point2d, max As Point2d)
            MinPoint = min : MaxPoint = max
        End Sub
        Public Sub New(minX As Double, minY As Double, maxX As Double, maxY As Double)
            Me.New(New Point2d(minX, minY), New Point2d(maxX, maxY))
        End Sub
    End Structure

End Namespace

Namespace Autodesk.AutoCAD.GraphicsInterface
    Public Structure FontDescriptor
        Public ReadOnly Property TypeFace As String
        Public ReadOnly Property Bold As Boolean
        Public ReadOnly Property Italic As Boolean
        Public ReadOnly Property CharacterSet As Integer
        Public ReadOnly Property PitchAndFamily As Integer
        Public Sub New(typeFace As String, bold As Boolean, italic As Boolean, characterSet As Integer, pitchAndFamily As Integer)
            Me.TypeFace = typeFace : Me.Bold = bold : Me.Italic = italic : Me.CharacterSet = characterSet : Me.PitchAndFamily = pitchAndFamily
        End Sub
    End Structure
End Namespace

Namespace Autodesk.AutoCAD.Colors
    Public Structure Transparency
        Public ReadOnly Property Alpha As Byte
        ''' <summary>
        ''' Never set by this stub's only constructor, so it is always false, unlike AutoCAD, where
        ''' a Transparency built with the ByLayer method reports true.
        ''' </summary>
        Public ReadOnly Property IsByLayer As Boolean
        Public Sub New(alpha As Byte)
            Me.Alpha = alpha
        End Sub
    End Structure
End Namespace
