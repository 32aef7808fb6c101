' Stand-in for AutoCAD's managed API: the in-memory Database with a new drawing's tables, dictionaries and header
' variables. Drawing files are plain text, one entity a line, in the form PrintDrawing writes.
Imports System.IO
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum DwgVersion
        Current = 33
        AC1015 = 23
        AC1021 = 27
        AC1024 = 29
        AC1027 = 31
        AC1032 = 33
        Newest = 33
    End Enum

    Public Enum FileOpenMode
        OpenForReadAndReadShare = 1
        OpenForReadAndWriteNoShare = 2
        OpenForReadAndAllShare = 3
        OpenTryForReadShare = 4
    End Enum

    Public Enum MeasurementValue
        English = 0
        Metric = 1
    End Enum

    Public Enum UnitsValue
        Undefined = 0
        Inches = 1
        Feet = 2
        Millimeters = 4
        Centimeters = 5
        Meters = 6
    End Enum

    Public NotInheritable Class HostApplicationServices
        Public Shared Property WorkingDatabase As Database
        Public Shared ReadOnly Property Current As New HostApplicationServices()
        ''' <summary>
        ''' Here hint and db are ignored and the name is looked up only through
        ''' Application.FindSupportFile; a name not found throws FileNotFound, as AutoCAD does.
        ''' </summary>
        Public Function FindFile(fileName As String, db As Database, hint As FindFileHint) As String
            Dim f = ApplicationServices.Application.FindSupportFile(fileName)
            If f Is Nothing Then Throw New Runtime.Exception(ErrorStatus.FileNotFound)
            Return f
        End Function
        Public ReadOnly Property UserRegistryProductRootKey As String
            Get
                Return ApplicationServices.Application.ProductRootKey
            End Get
        End Property
        Public ReadOnly Property MachineRegistryProductRootKey As String
            Get
                Return ApplicationServices.Application.ProductRootKey
            End Get
        End Property
        Public ReadOnly Property RegistryProductRootKey As String
            Get
                Return ApplicationServices.Application.ProductRootKey
            End Get
        End Property
        Public ReadOnly Property Program As String
            Get
                Return "acad"
            End Get
        End Property
        ''' <summary>The user's roaming folder of this AutoCAD (...\Autodesk\AutoCAD 2010\R18.0\jpn\), ending in a separator.</summary>
        Public ReadOnly Property RoamableRootFolder As String
            Get
                Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Autodesk", "AutoCAD 2010", "R18.0", "jpn") & IO.Path.DirectorySeparatorChar
            End Get
        End Property
    End Class

    Public Enum FindFileHint
        [Default] = 0
        FontFile = 1
        CompiledShapeFile = 2
        TrueTypeFontFile = 3
        EmbeddedImageFile = 4
        XRefDrawing = 5
        PatternFile = 6
        ArxApplication = 7
        FontMapFile = 8
        UnderlayFile = 9
    End Enum

    Public Class DatabaseSummaryInfo
    End Class

    Public Class Database
        Inherits Runtime.DisposableWrapper
        Friend ReadOnly Objects As New Dictionary(Of Long, DBObject)
        Friend NextHandle As Long = 1
        Friend WantedHandle As Long
        Friend ReadOnly Vars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly _tm As TransactionManager
        Public Event ObjectAppended As EventHandler
        Public Event ObjectModified As EventHandler
        Public Event ObjectErased As ObjectErasedEventHandler
        Public Delegate Sub ObjectErasedEventHandler(sender As Object, e As ObjectErasedEventArgs)
        Friend Event Changed As EventHandler

        Public ReadOnly Property BlockTableId As ObjectId
        Public ReadOnly Property LayerTableId As ObjectId
        Public ReadOnly Property LinetypeTableId As ObjectId
        Public ReadOnly Property TextStyleTableId As ObjectId
        Public ReadOnly Property DimStyleTableId As ObjectId
        Public ReadOnly Property RegAppTableId As ObjectId
        Public ReadOnly Property UcsTableId As ObjectId
        Public ReadOnly Property ViewTableId As ObjectId
        Public ReadOnly Property ViewportTableId As ObjectId
        Public ReadOnly Property NamedObjectsDictionaryId As ObjectId
        Public ReadOnly Property GroupDictionaryId As ObjectId
        Public ReadOnly Property LayoutDictionaryId As ObjectId
        Public ReadOnly Property MLeaderStyleDictionaryId As ObjectId
        Public ReadOnly Property TableStyleDictionaryId As ObjectId
        Public ReadOnly Property PlotSettingsDictionaryId As ObjectId
        Public ReadOnly Property MLStyleDictionaryId As ObjectId
        Public ReadOnly Property ScaleListDictionaryId As ObjectId
        Public ReadOnly Property ObjectContextManager As ObjectContextManager
        Private _layerStates As LayerStateManager
        Public ReadOnly Property LayerStateManager As LayerStateManager
            Get
                If _layerStates Is Nothing Then _layerStates = New LayerStateManager(Me)
                Return _layerStates
            End Get
        End Property
        Public Property Filename As String = ""
        Public Property OriginalFileName As String = ""
        Public Property LayerFilters As LayerManager.LayerFilterTree

        Public Sub New()
            Me.New(True, False)
        End Sub

        ''' <summary>
        ''' In this stub noDocument is ignored, unlike AutoCAD, where it decides whether the new
        ''' database is tied to the current document.
        ''' </summary>
        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
            _tm = New TransactionManager(Me)
            ObjectContextManager = New ObjectContextManager(Me)
            LayerFilters = New LayerManager.LayerFilterTree()
            SystemVariables.InitDatabaseVars(Vars)
            If Not buildDefaultDrawing Then Return
            Dim bt As New BlockTable() : _BlockTableId = AddObject(bt, ObjectId.Null)
            Dim lt As New LayerTable() : _LayerTableId = AddObject(lt, ObjectId.Null)
            Dim ltt As New LinetypeTable() : _LinetypeTableId = AddObject(ltt, ObjectId.Null)
            Dim tst As New TextStyleTable() : _TextStyleTableId = AddObject(tst, ObjectId.Null)
            Dim dst As New DimStyleTable() : _DimStyleTableId = AddObject(dst, ObjectId.Null)
            Dim rat As New RegAppTable() : _RegAppTableId = AddObject(rat, ObjectId.Null)
            Dim ut As New UcsTable() : _UcsTableId = AddObject(ut, ObjectId.Null)
            Dim vt As New ViewTable() : _ViewTableId = AddObject(vt, ObjectId.Null)
            Dim vpt As New ViewportTable() : _ViewportTableId = AddObject(vpt, ObjectId.Null)
            Dim nod As New DBDictionary() : _NamedObjectsDictionaryId = AddObject(nod, ObjectId.Null)
            _GroupDictionaryId = NewDict(nod, "ACAD_GROUP")
            _LayoutDictionaryId = NewDict(nod, "ACAD_LAYOUT")
            _MLeaderStyleDictionaryId = NewDict(nod, "ACAD_MLEADERSTYLE")
            _TableStyleDictionaryId = NewDict(nod, "ACAD_TABLESTYLE")
            _PlotSettingsDictionaryId = NewDict(nod, "ACAD_PLOTSETTINGS")
            _MLStyleDictionaryId = NewDict(nod, "ACAD_MLINESTYLE")
            _ScaleListDictionaryId = NewDict(nod, "ACAD_SCALELIST")

            For Each n In {"ByBlock", "ByLayer", "Continuous"}
                lt_Add(ltt, New LinetypeTableRecord() With {.Name = n, .AsciiDescription = If(n = "Continuous", "Solid line", "")})
            Next
            Dim l0 As New LayerTableRecord() With {.Name = "0"}
            l0._color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 7)
            l0._linetype = ltt("Continuous")
            lt_Add(lt, l0)
            Dim std As New TextStyleTableRecord() With {.Name = "Standard", .FileName = "txt", .XScale = 1}
            lt_Add(tst, std)
            Dim ds As New DimStyleTableRecord() With {.Name = "Standard"}
            ds.Dimtxsty = std.ObjectId
            lt_Add(dst, ds)
            lt_Add(rat, New RegAppTableRecord() With {.Name = "ACAD"})
            lt_Add(vpt, New ViewportTableRecord() With {.Name = "*Active"})

            Dim ms As New BlockTableRecord() With {.Name = BlockTableRecord.ModelSpace}
            lt_Add(bt, ms)
            Dim ps As New BlockTableRecord() With {.Name = BlockTableRecord.PaperSpace}
            lt_Add(bt, ps)
            Dim model As New Layout() With {.LayoutName = "Model", .TabOrder = 0}
            model._modelType = True
            AddLayout(model, ms)
            Dim layout1 As New Layout() With {.LayoutName = "Layout1", .TabOrder = 1}
            AddLayout(layout1, ps)
            ps.AppendRaw(Viewport.SheetViewport(layout1.PlotPaperSize))

            Dim mls As New MLeaderStyle() With {.Name = "Standard"}
            mls._textStyle = std.ObjectId
            DirectCast(_MLeaderStyleDictionaryId.Obj, DBDictionary).SetAtRaw("Standard", mls, Me)
            DirectCast(_TableStyleDictionaryId.Obj, DBDictionary).SetAtRaw("Standard", New TableStyle() With {.Name = "Standard"}, Me)
            DirectCast(_MLStyleDictionaryId.Obj, DBDictionary).SetAtRaw("Standard", New MlineStyle() With {.Name = "Standard"}, Me)
            Dim sl = DirectCast(_ScaleListDictionaryId.Obj, DBDictionary)
            Dim i = 0
            For Each sc In {"1:1|1|1", "1:2|1|2", "1:5|1|5", "1:10|1|10", "1:20|1|20", "1:30|1|30", "1:50|1|50", "1:100|1|100",
                            "1:200|1|200", "1:500|1|500", "1:1000|1|1000", "2:1|2|1", "5:1|5|1", "10:1|10|1", "100:1|100|1"}
                Dim parts = sc.Split("|"c)
                Dim a As New AnnotationScale() With {.Name = parts(0), .PaperUnits = CDbl(parts(1)), .DrawingUnits = CDbl(parts(2))}
                sl.SetAtRaw("A" & i.ToString("0"), a, Me)
                i += 1
            Next
        End Sub

        Private Function NewDict(nod As DBDictionary, key As String) As ObjectId
            Dim d As New DBDictionary()
            nod.SetAtRaw(key, d, Me)
            Return d.ObjectId
        End Function

        Private Sub lt_Add(t As SymbolTable, r As SymbolTableRecord)
            t.AddRaw(r, Me)
        End Sub

        Friend Sub AddLayout(lay As Layout, btr As BlockTableRecord)
            DirectCast(_LayoutDictionaryId.Obj, DBDictionary).SetAtRaw(lay.LayoutName, lay, Me)
            lay._btr = btr.ObjectId
            btr._layout = lay.ObjectId
        End Sub

        ''' <summary>Puts an object into this database under an owner; gives it a handle.</summary>
        Friend Function AddObject(o As DBObject, owner As ObjectId) As ObjectId
            If o._db IsNot Nothing AndAlso o._db IsNot Me Then Throw New Runtime.Exception(ErrorStatus.WrongDatabase)
            If o._db Is Nothing Then
                o._db = Me
                ' A drawing read from a file keeps the handles it was saved with, where they are free.
                If WantedHandle > 0 AndAlso Not Objects.ContainsKey(WantedHandle) Then
                    o._handle = WantedHandle
                    NextHandle = Math.Max(NextHandle, WantedHandle + 1)
                Else
                    o._handle = NextHandle : NextHandle += 1
                End If
                WantedHandle = 0
                o._slot = New ObjectSlot With {.Obj = o}
                Objects(o._handle) = o
                o._owner = owner
                o.OnAdded()
                RaiseEvent ObjectAppended(Me, EventArgs.Empty)
            End If
            Return o.ObjectId
        End Function

        Friend Sub RemoveObject(o As DBObject)
            Objects.Remove(o._handle)
        End Sub

        Friend Sub RaiseChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return _tm
            End Get
        End Property

        ''' <summary>
        ''' createIfNotFound and identifier are ignored in this stub, so an unknown handle always
        ''' throws InvalidInput, whereas AutoCAD can hand back a new id for a missing handle when
        ''' createIfNotFound is True.
        ''' </summary>
        Public Function GetObjectId(createIfNotFound As Boolean, objHandle As Handle, identifier As Integer) As ObjectId
            Dim o As DBObject = Nothing
            If Objects.TryGetValue(objHandle.Value, o) Then Return o.ObjectId
            Throw New Runtime.Exception(ErrorStatus.InvalidInput, "Invalid handle " & objHandle.ToString())
        End Function

        Public Function TryGetObjectId(objHandle As Handle, ByRef id As ObjectId) As Boolean
            Dim o As DBObject = Nothing
            If Objects.TryGetValue(objHandle.Value, o) Then id = o.ObjectId : Return True
            id = ObjectId.Null
            Return False
        End Function

        Public Function AddDBObject(o As DBObject) As ObjectId
            Dim id = AddObject(o, ObjectId.Null)
            Transaction.NoteNew(o)
            Return id
        End Function

        ' ---- header variables ----
        Friend Function VarStr(name As String) As String
            Dim v As Object = Nothing
            Return If(Vars.TryGetValue(name, v), CStr(v), "")
        End Function
        Friend Function TableId(tableOf As ObjectId, name As String) As ObjectId
            Dim t = DirectCast(tableOf.Obj, SymbolTable)
            Return If(t.Has(name), t(name), ObjectId.Null)
        End Function
        Public Property Clayer As ObjectId
            Get
                Return TableId(LayerTableId, VarStr("CLAYER"))
            End Get
            Set(value As ObjectId)
                Vars("CLAYER") = DirectCast(value.Obj, SymbolTableRecord).Name
            End Set
        End Property
        Public Property Textstyle As ObjectId
            Get
                Return TableId(TextStyleTableId, VarStr("TEXTSTYLE"))
            End Get
            Set(value As ObjectId)
                Vars("TEXTSTYLE") = DirectCast(value.Obj, SymbolTableRecord).Name
            End Set
        End Property
        Public Property Dimstyle As ObjectId
            Get
                Return TableId(DimStyleTableId, VarStr("DIMSTYLE"))
            End Get
            Set(value As ObjectId)
                Vars("DIMSTYLE") = DirectCast(value.Obj, SymbolTableRecord).Name
            End Set
        End Property
        Public Property Celtype As ObjectId
            Get
                Return TableId(LinetypeTableId, VarStr("CELTYPE"))
            End Get
            Set(value As ObjectId)
                Vars("CELTYPE") = DirectCast(value.Obj, SymbolTableRecord).Name
            End Set
        End Property
        Public Property MLeaderstyle As ObjectId
            Get
                Dim d = DirectCast(MLeaderStyleDictionaryId.Obj, DBDictionary)
                Return If(d.Contains(VarStr("CMLEADERSTYLE")), d.GetAt(VarStr("CMLEADERSTYLE")), ObjectId.Null)
            End Get
            Set(value As ObjectId)
                Vars("CMLEADERSTYLE") = DirectCast(value.Obj, MLeaderStyle).Name
            End Set
        End Property
        Public Property Tablestyle As ObjectId
            Get
                Dim d = DirectCast(TableStyleDictionaryId.Obj, DBDictionary)
                Return If(d.Contains(VarStr("CTABLESTYLE")), d.GetAt(VarStr("CTABLESTYLE")), ObjectId.Null)
            End Get
            Set(value As ObjectId)
                Vars("CTABLESTYLE") = DirectCast(value.Obj, TableStyle).Name
            End Set
        End Property
        Public Property Cecolor As Colors.Color
            Get
                Dim v = VarStr("CECOLOR").ToUpperInvariant()
                If v = "BYLAYER" Then Return Colors.Color.FromColorIndex(Colors.ColorMethod.ByLayer, 256)
                If v = "BYBLOCK" Then Return Colors.Color.FromColorIndex(Colors.ColorMethod.ByBlock, 0)
                Return Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, CShort(v))
            End Get
            Set(value As Colors.Color)
                Vars("CECOLOR") = If(value.IsByLayer, "BYLAYER", If(value.IsByBlock, "BYBLOCK", value.ColorIndex.ToString()))
            End Set
        End Property
        Public Property Cannoscale As AnnotationScale
            Get
                Dim n = VarStr("CANNOSCALE")
                For Each a As AnnotationScale In ObjectContextManager.GetContextCollection("ACDB_ANNOTATIONSCALES")
                    If a.Name = n Then Return a
                Next
                Return Nothing
            End Get
            Set(value As AnnotationScale)
                Vars("CANNOSCALE") = value.Name
            End Set
        End Property
        Public Property Ltscale As Double
            Get
                Return CDbl(Vars("LTSCALE"))
            End Get
            Set(value As Double)
                Vars("LTSCALE") = value
            End Set
        End Property
        Public Property Dimscale As Double
            Get
                Return CDbl(Vars("DIMSCALE"))
            End Get
            Set(value As Double)
                Vars("DIMSCALE") = value
            End Set
        End Property
        Public Property Textsize As Double
            Get
                Return CDbl(Vars("TEXTSIZE"))
            End Get
            Set(value As Double)
                Vars("TEXTSIZE") = value
            End Set
        End Property
        Public Property Psltscale As Boolean
            Get
                Return CInt(Vars("PSLTSCALE")) <> 0
            End Get
            Set(value As Boolean)
                Vars("PSLTSCALE") = CShort(If(value, 1, 0))
            End Set
        End Property
        Public Property TileMode As Boolean
            Get
                Return CInt(Vars("TILEMODE")) <> 0
            End Get
            Set(value As Boolean)
                Vars("TILEMODE") = CShort(If(value, 1, 0))
            End Set
        End Property
        Public Property Limmin As Point2d
            Get
                Return DirectCast(Vars("LIMMIN"), Point2d)
            End Get
            Set(value As Point2d)
                Vars("LIMMIN") = value
            End Set
        End Property
        Public Property Limmax As Point2d
            Get
                Return DirectCast(Vars("LIMMAX"), Point2d)
            End Get
            Set(value As Point2d)
                Vars("LIMMAX") = value
            End Set
        End Property
        Public Property Insunits As UnitsValue
            Get
                Return CType(CInt(Vars("INSUNITS")), UnitsValue)
            End Get
            Set(value As UnitsValue)
                Vars("INSUNITS") = CShort(value)
            End Set
        End Property
        Public Property Measurement As MeasurementValue
            Get
                Return CType(CInt(Vars("MEASUREMENT")), MeasurementValue)
            End Get
            Set(value As MeasurementValue)
                Vars("MEASUREMENT") = CShort(value)
            End Set
        End Property
        Public Property Ucsorg As Point3d = Point3d.Origin
        Public Property Ucsxdir As Vector3d = Vector3d.XAxis
        Public Property Ucsydir As Vector3d = Vector3d.YAxis
        Public Property Ucsname As ObjectId
        Public Property Pucsorg As Point3d = Point3d.Origin
        Public Property Pucsxdir As Vector3d = Vector3d.XAxis
        Public Property Pucsydir As Vector3d = Vector3d.YAxis
        Public Property Latitude As Double = 37.795
        Public Property Longitude As Double = -122.394
        Public Property NorthDirection As Double
        Public Property TimeZone As TimeZone = TimeZone.PacificTime
        Public Property Extmin As Point3d
        Public Property Extmax As Point3d

        Public ReadOnly Property CurrentSpaceId As ObjectId
            Get
                Dim ld = DirectCast(LayoutDictionaryId.Obj, DBDictionary)
                Dim tab = If(TileMode, "Model", VarStr("CTAB"))
                If tab = "Model" OrElse Not ld.Contains(tab) Then Return DirectCast(BlockTableId.Obj, BlockTable)(BlockTableRecord.ModelSpace)
                Return DirectCast(ld.GetAt(tab).Obj, Layout).BlockTableRecordId
            End Get
        End Property
        ''' <summary>As in AutoCAD, *Paper_Space is the current layout's block: switching layouts swaps the block names.</summary>
        Friend Sub MakePaperSpaceCurrent()
            Dim bt = DirectCast(BlockTableId.Obj, BlockTable)
            Dim btr = DirectCast(CurrentSpaceId.Obj, BlockTableRecord)
            Dim ps = DirectCast(bt(BlockTableRecord.PaperSpace).Obj, BlockTableRecord)
            If btr Is ps OrElse btr.ObjectId = bt(BlockTableRecord.ModelSpace) Then Return
            bt._records(btr._name) = ps.ObjectId
            bt._records(BlockTableRecord.PaperSpace) = btr.ObjectId
            ps._name = btr._name
            btr._name = BlockTableRecord.PaperSpace
        End Sub
        Public ReadOnly Property PaperSpaceVportId As ObjectId
            Get
                Dim btr = DirectCast(CurrentSpaceId.Obj, BlockTableRecord)
                For Each id As ObjectId In btr.EntityIds
                    If TypeOf id.Obj Is Viewport AndAlso Not id.IsErased Then Return id
                Next
                Return ObjectId.Null
            End Get
        End Property

        ' ---- cloning between databases ----
        Public Sub DeepCloneObjects(ids As ObjectIdCollection, ownerId As ObjectId, mapping As IdMapping, deferXlation As Boolean)
            ' deferXlation is ignored here.
            CloneInto(ids, ownerId, mapping)
        End Sub

        Public Sub WblockCloneObjects(ids As ObjectIdCollection, ownerId As ObjectId, mapping As IdMapping, cloning As DuplicateRecordCloning, deferTranslation As Boolean)
            ' deferTranslation is ignored here.
            CloneInto(ids, ownerId, mapping, cloning)
        End Sub

        Private Sub CloneInto(ids As ObjectIdCollection, ownerId As ObjectId, mapping As IdMapping, Optional cloning As DuplicateRecordCloning = DuplicateRecordCloning.Ignore)
            Dim target = ownerId.Database
            Dim owner = ownerId.Obj
            For Each id As ObjectId In ids
                Dim src = id.Obj
                Dim copy As DBObject
                If TypeOf owner Is BlockTableRecord Then
                    copy = target.ImportEntity(DirectCast(src, Entity), Me)
                    DirectCast(owner, BlockTableRecord).AppendRaw(DirectCast(copy, Entity))
                ElseIf TypeOf owner Is SymbolTable Then
                    Dim t = DirectCast(owner, SymbolTable)
                    Dim name = DirectCast(src, SymbolTableRecord).Name
                    If t.Has(name) Then
                        If cloning <> DuplicateRecordCloning.Replace Then
                            mapping?.Add(New IdPair() With {.Key = id, .Value = t(name), .IsCloned = False})
                            Continue For
                        End If
                        t.RemoveName(name)
                    End If
                    copy = target.ImportRecord(DirectCast(src, SymbolTableRecord), Me)
                    t.AddRaw(DirectCast(copy, SymbolTableRecord), target)
                ElseIf TypeOf owner Is DBDictionary Then
                    Dim d = DirectCast(owner, DBDictionary)
                    Dim key = DirectCast(id.Obj.OwnerId.Obj, DBDictionary).NameOf(id)
                    If d.Contains(key) AndAlso cloning <> DuplicateRecordCloning.Replace Then
                        mapping?.Add(New IdPair() With {.Key = id, .Value = d.GetAt(key), .IsCloned = False})
                        Continue For
                    End If
                    copy = DirectCast(src.Clone(), DBObject)
                    d.SetAtRaw(key, copy, target)
                Else
                    copy = DirectCast(src.Clone(), DBObject)
                    target.AddObject(copy, ownerId)
                End If
                Transaction.NoteNew(copy)
                mapping?.Add(New IdPair() With {.Key = id, .Value = copy.ObjectId})
            Next
        End Sub

        ''' <summary>A copy of an entity of another database, its layer, linetype, style and block brought along by name.</summary>
        Friend Function ImportEntity(e As Entity, source As Database) As Entity
            Dim c = DirectCast(e.Clone(), Entity)
            If source IsNot Me Then c.RemapFrom(source, Me)
            Return c
        End Function

        Friend Function ImportRecord(r As SymbolTableRecord, source As Database) As SymbolTableRecord
            Dim c = DirectCast(r.Clone(), SymbolTableRecord)
            If source IsNot Me Then c.RemapFrom(source, Me)
            Return c
        End Function

        ''' <summary>The id of the record of this name in this database's table of the given kind, brought over from the source if missing.</summary>
        Friend Function MapRecord(srcId As ObjectId, source As Database) As ObjectId
            If srcId.IsNull OrElse srcId.Database Is Me Then Return srcId
            Dim rec = TryCast(srcId.Obj, SymbolTableRecord)
            If rec Is Nothing Then Return ObjectId.Null
            Dim srcTable = DirectCast(rec.OwnerId.Obj, SymbolTable)
            Dim myTable As SymbolTable = Nothing
            For Each tid In {BlockTableId, LayerTableId, LinetypeTableId, TextStyleTableId, DimStyleTableId, RegAppTableId, UcsTableId, ViewTableId, ViewportTableId}
                If tid.Obj.GetType() Is srcTable.GetType() Then myTable = DirectCast(tid.Obj, SymbolTable)
            Next
            If myTable.Has(rec.Name) Then Return myTable(rec.Name)
            Dim c = ImportRecord(rec, source)
            myTable.AddRaw(c, Me)
            Transaction.NoteNew(c)
            If TypeOf rec Is BlockTableRecord Then
                For Each eid In DirectCast(rec, BlockTableRecord).EntityIds
                    If Not eid.IsErased Then DirectCast(c, BlockTableRecord).AppendRaw(ImportEntity(DirectCast(eid.Obj, Entity), source))
                Next
            End If
            Return c.ObjectId
        End Function

        ''' <summary>Inserts the model space of another database as a block definition of this one.</summary>
        Public Function Insert(blockName As String, dataBase As Database, preserveSourceDatabase As Boolean) As ObjectId
            ' preserveSourceDatabase is ignored in this stub.
            Dim bt = DirectCast(BlockTableId.Obj, BlockTable)
            Dim btr As BlockTableRecord
            If bt.Has(blockName) Then
                btr = DirectCast(bt(blockName).Obj, BlockTableRecord)
                Transaction.NoteWrite(btr)
                btr._entities.Clear()
            Else
                btr = New BlockTableRecord() With {.Name = blockName}
                bt.AddRaw(btr, Me)
                Transaction.NoteNew(btr)
            End If
            Dim srcMs = DirectCast(DirectCast(dataBase.BlockTableId.Obj, BlockTable)(BlockTableRecord.ModelSpace).Obj, BlockTableRecord)
            For Each id As ObjectId In srcMs.EntityIds
                If Not id.IsErased Then btr.AppendRaw(ImportEntity(DirectCast(id.Obj, Entity), dataBase))
            Next
            btr.Origin = dataBase.Insbase
            Return btr.ObjectId
        End Function

        Public Property Insbase As Point3d

        ''' <summary>A new database holding copies of the given entities in its model space.</summary>
        Public Function Wblock(ids As ObjectIdCollection, basePoint As Point3d) As Database
            Dim db As New Database(True, True)
            Dim ms = DirectCast(DirectCast(db.BlockTableId.Obj, BlockTable)(BlockTableRecord.ModelSpace).Obj, BlockTableRecord)
            For Each id As ObjectId In ids
                Dim c = db.ImportEntity(DirectCast(id.Obj, Entity), Me)
                c.TransformBy(Matrix3d.Displacement(basePoint.GetVectorTo(Point3d.Origin)))
                ms.AppendRaw(c)
            Next
            Return db
        End Function

        ''' <summary>A new database holding copies of a block's entities in its model space.</summary>
        Public Function Wblock(blockId As ObjectId) As Database
            Dim btr = DirectCast(blockId.Obj, BlockTableRecord)
            Dim db = Wblock(New ObjectIdCollection(btr.EntityIds.Where(Function(i) Not i.IsErased)), Point3d.Origin)
            db.Insbase = btr.Origin
            Return db
        End Function

        Public ReadOnly Property CurrentViewportTableRecordId As ObjectId
            Get
                Return TableId(ViewportTableId, "*Active")
            End Get
        End Property

        Public Function Wblock() As Database
            Dim ms = DirectCast(DirectCast(BlockTableId.Obj, BlockTable)(BlockTableRecord.ModelSpace).Obj, BlockTableRecord)
            Return Wblock(New ObjectIdCollection(ms.EntityIds.Where(Function(i) Not i.IsErased)), Point3d.Origin)
        End Function

        Private Shared ReadOnly StandardLinetypes As String() = (
            "BORDER BORDER2 BORDERX2 CENTER CENTER2 CENTERX2 DASHDOT DASHDOT2 DASHDOTX2 DASHED DASHED2 DASHEDX2 DIVIDE DIVIDE2 DIVIDEX2 " &
            "DOT DOT2 DOTX2 HIDDEN HIDDEN2 HIDDENX2 PHANTOM PHANTOM2 PHANTOMX2 ACAD_ISO02W100 ACAD_ISO03W100 ACAD_ISO04W100 ACAD_ISO05W100 " &
            "ACAD_ISO06W100 ACAD_ISO07W100 ACAD_ISO08W100 ACAD_ISO09W100 ACAD_ISO10W100 ACAD_ISO11W100 ACAD_ISO12W100 ACAD_ISO13W100 " &
            "ACAD_ISO14W100 ACAD_ISO15W100 FENCELINE1 FENCELINE2 TRACKS BATTING HOT_WATER_SUPPLY GAS_LINE ZIGZAG").Split(" "c)

        ''' <summary>
        ''' Records added by this stub carry only a name, with no description or dash pattern read
        ''' from the file, unlike AutoCAD, which loads each linetype's pattern.
        ''' </summary>
        Public Sub LoadLineTypeFile(ltName As String, filename As String)
            Dim t = DirectCast(LinetypeTableId.Obj, LinetypeTable)
            Dim path = ApplicationServices.Application.FindSupportFile(filename)
            Dim names As New List(Of String)
            If path IsNot Nothing Then
                For Each line In File.ReadAllLines(path)
                    If line.StartsWith("*") Then
                        Dim n = line.Substring(1).Split(","c)(0).Trim()
                        If ltName = "*" OrElse String.Equals(n, ltName, StringComparison.OrdinalIgnoreCase) Then names.Add(n)
                    End If
                Next
            ElseIf filename IsNot Nothing AndAlso {"acad.lin", "acadiso.lin"}.Contains(IO.Path.GetFileName(filename).ToLowerInvariant()) Then
                ' AutoCAD's own linetype files, which come with AutoCAD.
                names.AddRange(StandardLinetypes.Where(Function(n) ltName = "*" OrElse String.Equals(n, ltName, StringComparison.OrdinalIgnoreCase)))
            Else
                Throw New Runtime.Exception(ErrorStatus.FileNotFound, filename)
            End If
            If names.Count = 0 Then Throw New Runtime.Exception(ErrorStatus.UndefinedLineType)
            For Each n In names
                If Not t.Has(n) Then
                    Dim r As New LinetypeTableRecord() With {.Name = n}
                    t.AddRaw(r, Me)
                    Transaction.NoteNew(r)
                End If
            Next
        End Sub

        Public Sub Purge(ids As ObjectIdCollection)
            ' Keeps in the collection only what nothing refers to.
            Dim used As New HashSet(Of ObjectId)
            For Each o In Objects.Values
                If o.IsErased Then Continue For
                For Each r In o.References()
                    used.Add(r)
                Next
            Next
            For i = ids.Count - 1 To 0 Step -1
                If used.Contains(ids(i)) OrElse Not ids(i).Obj.IsPurgeable() Then ids.RemoveAt(i)
            Next
        End Sub

        ''' <summary>
        ''' This stub has an empty body and leaves the graph unchanged, whereas AutoCAD takes out of
        ''' it the ids that are still referenced.
        ''' </summary>
        Public Sub Purge(ids As ObjectIdGraph)
        End Sub

        ''' <summary>
        ''' doBestFit is ignored in this stub.
        ''' </summary>
        Public Sub UpdateExt(doBestFit As Boolean)
            Dim ext As Extents3d? = Nothing
            For Each id As ObjectId In DirectCast(DirectCast(BlockTableId.Obj, BlockTable)(BlockTableRecord.ModelSpace).Obj, BlockTableRecord).EntityIds
                If id.IsErased Then Continue For
                Try
                    Dim e = DirectCast(id.Obj, Entity).GeometricExtents
                    If ext.HasValue Then Dim x = ext.Value : x.AddExtents(e) : ext = x Else ext = e
                Catch
                End Try
            Next
            If ext.HasValue Then Extmin = ext.Value.MinPoint : Extmax = ext.Value.MaxPoint
        End Sub

        ''' <summary>
        ''' This stub has an empty body, whereas AutoCAD reads in any objects not yet loaded and can
        ''' close the drawing file.
        ''' </summary>
        Public Sub CloseInput(closeFile As Boolean)
        End Sub

        ' ---- drawing files ----
        Public Sub SaveAs(fileName As String, version As DwgVersion)
            ' The version argument is ignored, so every file is written in the one text form.
            Using w As New StreamWriter(fileName, False, Text.Encoding.UTF8)
                PrintDrawing(w)
            End Using
            Filename = fileName
        End Sub
        ''' <summary>
        ''' bBakAndRename and security are ignored in this stub.
        ''' </summary>
        Public Sub SaveAs(fileName As String, bBakAndRename As Boolean, version As DwgVersion, security As Object)
            SaveAs(fileName, version)
        End Sub

        Public Sub ReadDwgFile(fileName As String, mode As FileOpenMode, allowCPConversion As Boolean, password As String)
            ' The open mode is dropped in favour of FileShare.Read, and in both overloads
            ' allowCPConversion and password are ignored.
            ReadDwgFile(fileName, FileShare.Read, allowCPConversion, password)
        End Sub
        Public Sub ReadDwgFile(fileName As String, share As FileShare, allowCPConversion As Boolean, password As String)
            If Not File.Exists(fileName) Then Throw New Runtime.Exception(ErrorStatus.FileNotFound, fileName)
            ' In AutoCAD, a database meant for ReadDwgFile is usually built with
            ' buildDefaultDrawing set to False, but this stub needs the default tables and throws
            ' on a database built without them.
            If BlockTableId.IsNull Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "database built without defaults")
            DrawingText.Read(Me, File.ReadAllLines(fileName))
            Filename = fileName
            OriginalFileName = fileName
        End Sub

        ''' <summary>Prints every entity of model and paper space, a line each (the host's drawing printout and file form).</summary>
        Public Sub PrintDrawing(w As TextWriter)
            DrawingText.Write(Me, w)
        End Sub

        ' ---- dimension style data ----
        Public Function GetDimstyleData() As DimStyleTableRecord
            ' In this stub the result is a clone of the current dimension style record, so values
            ' set through SetDimstyleData don't show up in it, whereas AutoCAD builds it from the
            ' drawing's current dimension variables.
            Dim r = DirectCast(Dimstyle.Obj.Clone(), DimStyleTableRecord)
            Return r
        End Function
        Public Sub SetDimstyleData(style As DimStyleTableRecord)
            ' Only these seventeen variables are copied in this stub, whereas AutoCAD copies every
            ' dimension variable of the style into the header.
            For Each n In {"DIMSCALE", "DIMASZ", "DIMTXT", "DIMBLK", "DIMBLK1", "DIMBLK2", "DIMSAH", "DIMSE1", "DIMSE2", "DIMSD1", "DIMSD2", "DIMTAD", "DIMTMOVE", "DIMTOFL", "DIMDLI", "DIMLUNIT", "DIMFXLEN"}
                Vars(n) = style.GetVar(n)
            Next
        End Sub

        Friend Event SysVarChanged As EventHandler
    End Class

    Public Class ObjectIdGraph
    End Class

End Namespace
