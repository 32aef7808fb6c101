' Stand-in for AutoCAD's managed API: Autodesk.AutoCAD.DatabaseServices core
' (ObjectId, Handle, DBObject, transactions, result buffers). The database lives in memory.
Imports System.Reflection
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
        ForNotify = 2
    End Enum

    Public Structure Handle
        Public ReadOnly Property Value As Long
        Public Sub New(value As Long)
            Me.Value = value
        End Sub
        Public Overrides Function ToString() As String
            Return Value.ToString("X")
        End Function
        Public Shared Operator =(a As Handle, b As Handle) As Boolean
            Return a.Value = b.Value
        End Operator
        Public Shared Operator <>(a As Handle, b As Handle) As Boolean
            Return a.Value <> b.Value
        End Operator
    End Structure

    ''' <summary>Identifies an object of an in-memory database (it holds the object itself).</summary>
    Public Structure ObjectId
        Implements IComparable(Of ObjectId)
        Friend ReadOnly Slot As ObjectSlot
        Friend Sub New(o As DBObject)
            Slot = o._slot
        End Sub
        ''' <summary>The object this id stands for now (a derived managed object is replaced by its AutoCAD type once disposed).</summary>
        Friend ReadOnly Property Obj As DBObject
            Get
                Return Slot?.Obj
            End Get
        End Property
        Public Shared ReadOnly Property Null As ObjectId
            Get
                Return New ObjectId()
            End Get
        End Property
        Public ReadOnly Property IsNull As Boolean
            Get
                Return Obj Is Nothing
            End Get
        End Property
        Public ReadOnly Property IsValid As Boolean
            Get
                Return Obj IsNot Nothing AndAlso Obj.Database IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return Obj IsNot Nothing AndAlso Obj.IsErased
            End Get
        End Property
        Public ReadOnly Property IsEffectivelyErased As Boolean
            Get
                Return IsErased OrElse (Obj IsNot Nothing AndAlso Obj.OwnerId.IsErased)
            End Get
        End Property
        Public ReadOnly Property IsResident As Boolean
            Get
                Return Obj IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return If(Obj Is Nothing, New Handle(0), Obj.Handle)
            End Get
        End Property
        Public ReadOnly Property ObjectClass As RXClass
            Get
                Return If(Obj Is Nothing, Nothing, RXClass.GetClass(Obj.GetType()))
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return Obj?.Database
            End Get
        End Property
        ''' <summary>
        ''' Gives the handle value cast to a pointer; in AutoCAD this property is the address of the
        ''' native object id and has nothing to do with the handle, so code that compares or stores
        ''' it sees different values in this stub.
        ''' </summary>
        Public ReadOnly Property OldIdPtr As IntPtr
            Get
                Return New IntPtr(Handle.Value)
            End Get
        End Property
        ''' <summary>
        ''' When the database has no transaction running, this stub falls back to opening the object
        ''' directly; AutoCAD's ObjectId.GetObject instead throws a no-active-transactions error, so
        ''' code that works here outside a transaction can fail in AutoCAD.
        ''' </summary>
        Public Function GetObject(mode As OpenMode, Optional openErased As Boolean = False, Optional forceOpenOnLockedLayer As Boolean = False) As DBObject
            Dim tr = Obj?.Database?.TransactionManager.TopTransaction
            If tr IsNot Nothing Then Return tr.GetObject(Me, mode, openErased, forceOpenOnLockedLayer)
            Return Transaction.Open(Me, mode, openErased)
        End Function
        <Obsolete>
        Public Function Open(mode As OpenMode, Optional openErased As Boolean = False, Optional forceOpenOnLockedLayer As Boolean = False) As DBObject
            Return Transaction.Open(Me, mode, openErased)
        End Function
        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return a.Slot Is b.Slot
        End Operator
        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return a.Slot IsNot b.Slot
        End Operator
        Public Overrides Function Equals(o As Object) As Boolean
            Return TypeOf o Is ObjectId AndAlso DirectCast(o, ObjectId).Slot Is Slot
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return If(Slot Is Nothing, 0, Slot.GetHashCode())
        End Function
        Public Function CompareTo(other As ObjectId) As Integer Implements IComparable(Of ObjectId).CompareTo
            Return Handle.Value.CompareTo(other.Handle.Value)
        End Function
        Public Overrides Function ToString() As String
            Return "(" & Handle.Value.ToString() & ")"
        End Function
    End Structure

    ''' <summary>What an ObjectId points at: the object that stands for one database record.</summary>
    Friend NotInheritable Class ObjectSlot
        Friend Obj As DBObject
    End Class

    Public Class ObjectIdCollection
        Inherits List(Of ObjectId)
        Public Sub New()
        End Sub
        Public Sub New(ids As IEnumerable(Of ObjectId))
            MyBase.New(ids)
        End Sub
        Public Shadows Function Add(id As ObjectId) As Integer
            MyBase.Add(id)
            Return Count - 1
        End Function
        Public Sub CopyTo(ids As ObjectId(), index As Integer)
            MyBase.CopyTo(ids, index)
        End Sub
    End Class

    Public Class DBObjectCollection
        Inherits List(Of DBObject)
        Public Shadows Function Add(o As DBObject) As Integer
            MyBase.Add(o)
            Return Count - 1
        End Function
        ''' <summary>
        ''' Does nothing in this stub; in AutoCAD disposing the collection frees its native storage,
        ''' though not the objects it lists.
        ''' </summary>
        Public Sub Dispose()
        End Sub
    End Class

    Public Class IdPair
        Public Property Key As ObjectId
        Public Property Value As ObjectId
        Public Property IsCloned As Boolean = True
        Public Property IsPrimary As Boolean = True
        Public Property IsOwnerXlated As Boolean = True
    End Class

    Public Class IdMapping
        Inherits Runtime.DisposableWrapper
        Implements IEnumerable(Of IdPair)
        Friend ReadOnly Pairs As New Dictionary(Of ObjectId, IdPair)
        Public Sub Add(p As IdPair)
            Pairs(p.Key) = p
        End Sub
        Default Public ReadOnly Property Item(key As ObjectId) As IdPair
            Get
                Return Pairs(key)
            End Get
        End Property
        Public Function Lookup(key As ObjectId) As IdPair
            Dim p As IdPair = Nothing
            Pairs.TryGetValue(key, p)
            Return p
        End Function
        Public Function GetEnumerator() As IEnumerator(Of IdPair) Implements IEnumerable(Of IdPair).GetEnumerator
            Return Pairs.Values.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Enum DuplicateRecordCloning
        NotApplicable = 0
        Ignore = 1
        Replace = 2
        XrefMangleName = 3
        MangleName = 4
    End Enum

    ''' <summary>Any object of the database. Its state is kept in its fields, which transactions snapshot and restore.</summary>
    Public MustInherit Class DBObject
        Inherits GraphicsInterface.Drawable
        Friend _db As Database
        Friend _slot As ObjectSlot
        Friend _handle As Long
        Friend _owner As ObjectId
        Friend _erased As Boolean
        Friend _xdata As List(Of TypedValue)
        Friend _extDict As ObjectId
        Friend _writeEnabled As Boolean
        Friend _annotative As AnnotativeStates = AnnotativeStates.NotApplicable
        Friend _contexts As New List(Of String)

        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return If(_db Is Nothing, ObjectId.Null, New ObjectId(Me))
            End Get
        End Property
        Public Overrides ReadOnly Property Id As ObjectId
            Get
                Return ObjectId
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(_handle)
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return _db
            End Get
        End Property
        Public ReadOnly Property OwnerId As ObjectId
            Get
                Return _owner
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return _erased
            End Get
        End Property
        Public ReadOnly Property IsWriteEnabled As Boolean
            Get
                Return _writeEnabled OrElse _db Is Nothing
            End Get
        End Property
        ''' <summary>
        ''' Fixed at True in this stub; AutoCAD reports False once the object has been closed, so
        ''' checks on it never fail here.
        ''' </summary>
        Public ReadOnly Property IsReadEnabled As Boolean
            Get
                Return True
            End Get
        End Property
        ''' <summary>
        ''' Never set, so it is always False in this stub; AutoCAD reports True for an object
        ''' created in the current open that has not yet been closed or committed.
        ''' </summary>
        Public ReadOnly Property IsNewObject As Boolean
        Public ReadOnly Property ExtensionDictionary As ObjectId
            Get
                Return _extDict
            End Get
        End Property
        ''' <summary>
        ''' Fixed at False in this stub; AutoCAD reports True for proxy objects that stand in for
        ''' classes whose application is not loaded.
        ''' </summary>
        Public ReadOnly Property IsAProxy As Boolean
            Get
                Return False
            End Get
        End Property

        Public Sub [Erase]()
            [Erase](True)
        End Sub
        Public Overridable Sub [Erase](doIt As Boolean)
            CheckWrite()
            _erased = doIt
        End Sub
        Public Sub UpgradeOpen()
            Transaction.NoteWrite(Me)
        End Sub
        ''' <summary>
        ''' Empty in this stub, so an object stays write-enabled after this call; in AutoCAD it
        ''' drops the object back to read-only, and later changes then throw a not-open-for-write
        ''' error.
        ''' </summary>
        Public Sub DowngradeOpen()
        End Sub
        Friend Sub CheckWrite()
            If _db IsNot Nothing AndAlso Not _writeEnabled Then Throw New Runtime.Exception(ErrorStatus.NotOpenForWrite)
        End Sub

        Public Property XData As ResultBuffer
            Get
                If _xdata Is Nothing OrElse _xdata.Count = 0 Then Return Nothing
                Return New ResultBuffer(_xdata.ToArray())
            End Get
            Set(value As ResultBuffer)
                CheckWrite()
                If value Is Nothing Then Return
                ' Setting xdata replaces the data of each application it names; a name alone removes it.
                Dim groups = Transaction.SplitApps(value.AsArray())
                Dim current = Transaction.SplitApps(_xdata)
                For Each g In groups
                    current.RemoveAll(Function(c) String.Equals(CStr(c(0).Value), CStr(g(0).Value), StringComparison.OrdinalIgnoreCase))
                    If g.Count > 1 Then current.Add(g)
                Next
                _xdata = current.SelectMany(Function(g) g).ToList()
            End Set
        End Property
        Public Function GetXDataForApplication(appName As String) As ResultBuffer
            If _xdata Is Nothing Then Return Nothing
            Dim res As New List(Of TypedValue)
            Dim inApp = False
            For Each tv In _xdata
                If tv.TypeCode = DxfCode.ExtendedDataRegAppName Then inApp = String.Equals(CStr(tv.Value), appName, StringComparison.OrdinalIgnoreCase)
                If inApp Then res.Add(tv)
            Next
            Return If(res.Count = 0, Nothing, New ResultBuffer(res.ToArray()))
        End Function

        Public Sub CreateExtensionDictionary()
            If Not _extDict.IsNull Then Return
            CheckWrite()
            Dim d As New DBDictionary()
            _db.AddObject(d, ObjectId)
            Transaction.NoteNew(d)
            _extDict = d.ObjectId
        End Sub

        Public Property Annotative As AnnotativeStates
            Get
                Return _annotative
            End Get
            Set(value As AnnotativeStates)
                CheckWrite()
                _annotative = value
                If value = AnnotativeStates.True AndAlso _contexts.Count = 0 AndAlso _db IsNot Nothing Then
                    _contexts.Add(_db.Cannoscale.Name)
                End If
            End Set
        End Property

        Public Sub AddContext(ctx As ObjectContext)
            CheckWrite()
            If Not _contexts.Contains(ctx.Name) Then _contexts.Add(ctx.Name)
        End Sub
        Public Sub RemoveContext(ctx As ObjectContext)
            CheckWrite()
            _contexts.Remove(ctx.Name)
        End Sub
        Public Function HasContext(ctx As ObjectContext) As Boolean
            Return _contexts.Contains(ctx.Name)
        End Function

        ''' <summary>
        ''' Ignores owner, idMap and isPrimary in this stub and just returns a copy that belongs to
        ''' no database; AutoCAD's DeepClone adds the copy to the owner's database and records the
        ''' source-to-clone pair in idMap.
        ''' </summary>
        Public Function DeepClone(owner As DBObject, idMap As IdMapping, isPrimary As Boolean) As DBObject
            Dim c = DirectCast(Clone(), DBObject)
            Return c
        End Function

        ''' <summary>A copy that is not in any database.</summary>
        Public Overrides Function Clone() As Object
            Dim c = DirectCast(Snapshot(), DBObject)
            c._db = Nothing : c._slot = Nothing : c._handle = 0 : c._owner = ObjectId.Null : c._erased = False : c._extDict = ObjectId.Null
            c._writeEnabled = True
            Return c
        End Function

        Friend Function Snapshot() As DBObject
            Dim c = DirectCast(MemberwiseClone(), DBObject)
            For Each f In AllFields(Me.GetType())
                Dim v = f.GetValue(c)
                If v Is Nothing Then Continue For
                Dim t = v.GetType()
                If t.IsGenericType AndAlso (t.GetGenericTypeDefinition() Is GetType(List(Of )) OrElse t.GetGenericTypeDefinition() Is GetType(Dictionary(Of ,)) OrElse t.GetGenericTypeDefinition() Is GetType(SortedDictionary(Of ,))) Then
                    If t.GetGenericTypeDefinition() Is GetType(Dictionary(Of ,)) Then
                        Dim cmpProp = t.GetProperty("Comparer")
                        f.SetValue(c, Activator.CreateInstance(t, v, cmpProp.GetValue(v)))
                    Else
                        f.SetValue(c, Activator.CreateInstance(t, v))
                    End If
                End If
            Next
            Return c
        End Function

        Friend Sub RestoreFrom(snap As DBObject)
            For Each f In AllFields(Me.GetType())
                f.SetValue(Me, f.GetValue(snap))
            Next
        End Sub

        Private Shared ReadOnly FieldCache As New Dictionary(Of Type, List(Of FieldInfo))
        Friend Shared Function AllFields(t As Type) As List(Of FieldInfo)
            SyncLock FieldCache
                Dim r As List(Of FieldInfo) = Nothing
                If FieldCache.TryGetValue(t, r) Then Return r
                r = New List(Of FieldInfo)
                Dim tt = t
                While tt IsNot Nothing AndAlso tt IsNot GetType(Object)
                    For Each f In tt.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                        r.Add(f)
                    Next
                    tt = tt.BaseType
                End While
                FieldCache(t) = r
                Return r
            End SyncLock
        End Function

        ''' <summary>
        ''' Disposing a managed object derived from an AutoCAD class (as add-in wrappers are) leaves the record in the
        ''' database as its AutoCAD class, as AutoCAD does: opening it again gives e.g. a Line, not the wrapper.
        ''' </summary>
        Protected Overrides Sub DisposeCore()
            If _slot Is Nothing OrElse _slot.Obj IsNot Me Then Return
            Dim t = Me.GetType()
            If t.Assembly Is GetType(DBObject).Assembly Then Return
            While t.Assembly IsNot GetType(DBObject).Assembly
                t = t.BaseType
            End While
            Dim native = DirectCast(Activator.CreateInstance(t, True), DBObject)
            For Each f In AllFields(t)
                f.SetValue(native, f.GetValue(Me))
            Next
            _slot.Obj = native
            _db.Objects(_handle) = native
            _db.TransactionManager.Replace(Me, native)
        End Sub

        ''' <summary>Called when this object enters a database; entities take the database defaults.</summary>
        Friend Overridable Sub OnAdded()
        End Sub
    End Class

    Public Class ObjectErasedEventArgs
        Inherits EventArgs
        Public ReadOnly Property DBObject As DBObject
        Public ReadOnly Property Erased As Boolean
        Public Sub New(o As DBObject, erased As Boolean)
            DBObject = o : Me.Erased = erased
        End Sub
    End Class

    ''' <summary>A transaction: objects opened for write are snapshot; Abort (or Dispose without Commit) restores them.</summary>
    Public Class Transaction
        Inherits Runtime.DisposableWrapper
        Friend ReadOnly Manager As TransactionManager
        Friend ReadOnly Snaps As New Dictionary(Of DBObject, DBObject)
        Friend ReadOnly Created As New List(Of DBObject)
        Private _done As Boolean
        Friend Sub New(m As TransactionManager)
            Manager = m
        End Sub
        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return Manager
            End Get
        End Property

        Public Overridable Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return GetObject(id, mode, False, False)
        End Function
        Public Overridable Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            Return GetObject(id, mode, openErased, False)
        End Function
        Public Overridable Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean, forceOpenOnLockedLayer As Boolean) As DBObject
            If id.IsNull Then Throw New Runtime.Exception(ErrorStatus.NullObjectId)
            ' A committed or aborted transaction has ended: it opens nothing more.
            If _done Then Throw New Runtime.Exception(ErrorStatus.NoActiveTransactions)
            Dim o = id.Obj
            If o.IsErased AndAlso Not openErased Then Throw New Runtime.Exception(ErrorStatus.WasErased)
            If mode = OpenMode.ForWrite Then
                If Not forceOpenOnLockedLayer AndAlso TypeOf o Is Entity AndAlso DirectCast(o, Entity).IsOnLockedLayer() Then
                    Throw New Runtime.Exception(ErrorStatus.OnLockedLayer)
                End If
                NoteWriteIn(o)
            End If
            Return o
        End Function

        Friend Sub NoteWriteIn(o As DBObject)
            If Not Snaps.ContainsKey(o) AndAlso Not Created.Contains(o) Then Snaps(o) = o.Snapshot()
            o._writeEnabled = True
        End Sub

        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If add Then
                If Not Created.Contains(obj) Then Created.Add(obj)
                obj._writeEnabled = True
            Else
                Created.Remove(obj)
            End If
        End Sub

        Public Overridable Sub Commit()
            If _done Then Return
            _done = True
            Dim outer = Manager.Outer(Me)
            If outer IsNot Nothing Then
                ' Nested: the outer transaction takes over what is undoable.
                For Each kv In Snaps
                    If Not outer.Snaps.ContainsKey(kv.Key) AndAlso Not outer.Created.Contains(kv.Key) Then outer.Snaps(kv.Key) = kv.Value
                Next
                For Each c In Created
                    If Not outer.Created.Contains(c) Then outer.Created.Add(c)
                Next
            Else
                For Each o In Snaps.Keys : o._writeEnabled = False : Next
                For Each o In Created : o._writeEnabled = False : Next
            End If
            Manager.Pop(Me)
            Manager.Database.RaiseChanged()
        End Sub

        Public Overridable Sub Abort()
            If _done Then Return
            _done = True
            For Each kv In Snaps
                kv.Key.RestoreFrom(kv.Value)
                kv.Key._writeEnabled = False
            Next
            For Each c In Created
                c._erased = True
                c._writeEnabled = False
                If c._db IsNot Nothing Then c._db.RemoveObject(c)
            Next
            Manager.Pop(Me)
        End Sub

        Protected Overrides Sub DisposeCore()
            If Not _done Then Abort()
        End Sub

        ''' <summary>Opening without a transaction (ObjectId.Open): changes are kept at once.</summary>
        Friend Shared Function Open(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            If id.IsNull Then Throw New Runtime.Exception(ErrorStatus.NullObjectId)
            If id.Obj.IsErased AndAlso Not openErased Then Throw New Runtime.Exception(ErrorStatus.WasErased)
            If mode = OpenMode.ForWrite Then id.Obj._writeEnabled = True
            Return id.Obj
        End Function

        Friend Shared Sub NoteWrite(o As DBObject)
            Dim tr = o._db?.TransactionManager.TopTransaction
            If tr IsNot Nothing Then tr.NoteWriteIn(o) Else o._writeEnabled = True
        End Sub

        Friend Shared Sub NoteNew(o As DBObject)
            Dim tr = o._db?.TransactionManager.TopTransaction
            If tr IsNot Nothing Then tr.AddNewlyCreatedDBObject(o, True) Else o._writeEnabled = False
        End Sub

        Friend Shared Function SplitApps(list As IEnumerable(Of TypedValue)) As List(Of List(Of TypedValue))
            Dim r As New List(Of List(Of TypedValue))
            If list Is Nothing Then Return r
            For Each tv In list
                If tv.TypeCode = DxfCode.ExtendedDataRegAppName Then
                    r.Add(New List(Of TypedValue) From {tv})
                ElseIf r.Count > 0 Then
                    r(r.Count - 1).Add(tv)
                End If
            Next
            Return r
        End Function
    End Class

    Public Class OpenCloseTransaction
        Inherits Transaction
        Friend Sub New(m As TransactionManager)
            MyBase.New(m)
        End Sub
    End Class

    Public Class TransactionManager
        Inherits Runtime.RXObject
        Friend ReadOnly Database As Database
        Private ReadOnly Stack As New List(Of Transaction)
        Friend Sub New(db As Database)
            Database = db
        End Sub
        Public Overridable Function StartTransaction() As Transaction
            Dim t As New Transaction(Me)
            Stack.Add(t)
            Return t
        End Function
        ''' <summary>
        ''' In this stub the open-close transaction is pushed on the same stack as ordinary ones, so
        ''' it becomes TopTransaction and takes part in nesting; in AutoCAD an open-close
        ''' transaction is kept apart from the manager's stack and is not returned as
        ''' TopTransaction.
        ''' </summary>
        Public Function StartOpenCloseTransaction() As Transaction
            Dim t As New OpenCloseTransaction(Me)
            Stack.Add(t)
            Return t
        End Function
        Public ReadOnly Property TopTransaction As Transaction
            Get
                Return If(Stack.Count = 0, Nothing, Stack(Stack.Count - 1))
            End Get
        End Property
        Public ReadOnly Property NumberOfActiveTransactions As Integer
            Get
                Return Stack.Count
            End Get
        End Property
        Public Function GetObject(id As ObjectId, mode As OpenMode, Optional openErased As Boolean = False, Optional forceOpenOnLockedLayer As Boolean = False) As DBObject
            If TopTransaction Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NoActiveTransactions)
            Return TopTransaction.GetObject(id, mode, openErased, forceOpenOnLockedLayer)
        End Function
        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            TopTransaction?.AddNewlyCreatedDBObject(obj, add)
        End Sub
        ''' <summary>
        ''' This flush method and the two below are empty because the stub has no display; in
        ''' AutoCAD they queue, flush or enable the redraw of changed entities.
        ''' </summary>
        Public Sub QueueForGraphicsFlush()
        End Sub
        Public Sub FlushGraphics()
        End Sub
        Public Sub EnableGraphicsFlush(doIt As Boolean)
        End Sub
        ''' <summary>Open transactions that hold an object hold its replacement instead.</summary>
        Friend Sub Replace(old As DBObject, native As DBObject)
            For Each t In Stack
                Dim snap As DBObject = Nothing
                If t.Snaps.TryGetValue(old, snap) Then t.Snaps.Remove(old) : t.Snaps(native) = snap
                Dim i = t.Created.IndexOf(old)
                If i >= 0 Then t.Created(i) = native
            Next
        End Sub
        Friend Function Outer(t As Transaction) As Transaction
            Dim i = Stack.IndexOf(t)
            Return If(i > 0, Stack(i - 1), Nothing)
        End Function
        Friend Sub Pop(t As Transaction)
            ' Ending a transaction ends the ones started inside it too.
            Dim i = Stack.IndexOf(t)
            If i >= 0 Then Stack.RemoveRange(i, Stack.Count - i)
        End Sub
    End Class

    Public Structure TypedValue
        Public ReadOnly Property TypeCode As Short
        Public ReadOnly Property Value As Object
        Public Sub New(typeCode As Integer, value As Object)
            Me.TypeCode = CShort(typeCode) : Me.Value = value
        End Sub
        Public Sub New(typeCode As Integer)
            Me.New(typeCode, Nothing)
        End Sub
        Public Overrides Function ToString() As String
            Return "(" & TypeCode & "," & If(Value Is Nothing, "", Value.ToString()) & ")"
        End Function
    End Structure

    Public Class ResultBuffer
        Inherits Runtime.DisposableWrapper
        Implements IEnumerable
        Private ReadOnly Items As New List(Of TypedValue)
        Public Sub New()
        End Sub
        Public Sub New(ParamArray values As TypedValue())
            Items.AddRange(values)
        End Sub
        Public Sub Add(v As TypedValue)
            Items.Add(v)
        End Sub
        Public Function AsArray() As TypedValue()
            Return Items.ToArray()
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Enum DxfCode
        Invalid = -9999
        [Operator] = -4
        XDataStart = -3
        FirstEntityId = -2
        HeaderId = -2
        [End] = -1
        Start = 0
        [Text] = 1
        XRefPath = 1
        ShapeName = 2
        BlockName = 2
        AttributeTag = 2
        SymbolTableName = 2
        MlineStyleName = 2
        SymbolTableRecordName = 2
        AttributePrompt = 3
        DimStyleName = 3
        LinetypeProse = 3
        TextFontFile = 3
        Description = 3
        DimPostString = 3
        TextBigFontFile = 4
        DimensionAlternativePrefixSuffix = 4
        CLShapeName = 4
        SymbolTableRecordComments = 4
        [Handle] = 5
        DimensionBlock = 5
        LinetypeName = 6
        TextStyleName = 7
        LayerName = 8
        CLShapeText = 9
        XCoordinate = 10
        YCoordinate = 20
        ZCoordinate = 30
        Elevation = 38
        Thickness = 39
        Real = 40
        TxtSize = 40
        TxtStyleXScale = 41
        ViewWidth = 41
        ViewportAspect = 41
        TxtStylePSize = 42
        ViewLensLength = 42
        ViewFrontClip = 43
        ViewBackClip = 44
        ShapeXOffset = 44
        ShapeYOffset = 45
        ViewHeight = 45
        ShapeScale = 46
        PixelScale = 47
        LinetypeScale = 48
        DashLength = 49
        MlineOffset = 49
        LinetypeElement = 49
        Angle = 50
        ViewportSnapAngle = 50
        ViewportTwist = 51
        Visibility = 60
        LayerLinetype = 61
        Color = 62
        HasSubentities = 66
        ViewportVisibility = 67
        ViewportActive = 68
        ViewportNumber = 69
        Int16 = 70
        ViewMode = 71
        TxtStyleFlags = 71
        RegAppFlags = 71
        ViewportCircleSides = 72
        LinetypeAlign = 72
        ViewportZoom = 73
        LinetypePdc = 73
        ViewportIcon = 74
        ViewportSnap = 75
        ViewportGrid = 76
        ViewportSnapStyle = 77
        ViewportSnapPair = 78
        Int32 = 90
        Subclass = 100
        EmbeddedObjectStart = 101
        ControlString = 102
        DimVarHandle = 105
        UcsOrg = 110
        UcsOrientationX = 111
        UcsOrientationY = 112
        XReal = 140
        ViewBrightness = 141
        ViewContrast = 142
        Int64 = 160
        XInt16 = 170
        NormalX = 210
        NormalY = 220
        NormalZ = 230
        XXInt16 = 270
        Int8 = 280
        RenderMode = 281
        Bool = 290
        XTextString = 300
        BinaryChunk = 310
        ArbitraryHandle = 320
        SoftPointerId = 330
        HardPointerId = 340
        SoftOwnershipId = 350
        HardOwnershipId = 360
        LineWeight = 370
        PlotStyleNameType = 380
        PlotStyleNameId = 390
        ExtendedInt16 = 400
        LayoutName = 410
        ColorRgb = 420
        ColorName = 430
        Alpha = 440
        GradientObjType = 450
        GradientPatType = 451
        GradientTintType = 452
        GradientColCount = 453
        GradientAngle = 460
        GradientShift = 461
        GradientTintVal = 462
        GradientColVal = 463
        GradientName = 470
        Comment = 999
        ExtendedDataAsciiString = 1000
        ExtendedDataRegAppName = 1001
        ExtendedDataControlString = 1002
        ExtendedDataLayerName = 1003
        ExtendedDataBinaryChunk = 1004
        ExtendedDataHandle = 1005
        ExtendedDataXCoordinate = 1010
        ExtendedDataWorldXCoordinate = 1011
        ExtendedDataWorldXDisp = 1012
        ExtendedDataWorldXDir = 1013
        ExtendedDataYCoordinate = 1020
        ExtendedDataWorldYCoordinate = 1021
        ExtendedDataWorldYDisp = 1022
        ExtendedDataWorldYDir = 1023
        ExtendedDataZCoordinate = 1030
        ExtendedDataWorldZCoordinate = 1031
        ExtendedDataWorldZDisp = 1032
        ExtendedDataWorldZDir = 1033
        ExtendedDataReal = 1040
        ExtendedDataDist = 1041
        ExtendedDataScale = 1042
        ExtendedDataInteger16 = 1070
        ExtendedDataInteger32 = 1071
    End Enum

    Public Enum AnnotativeStates
        NotApplicable = 0
        [True] = 1
        [False] = 2
    End Enum

End Namespace

Namespace Autodesk.AutoCAD.GraphicsInterface
    ''' <summary>Stand-in: anything that can be drawn.</summary>
    Public MustInherit Class Drawable
        Inherits Runtime.RXObject
        Public Overridable ReadOnly Property Id As DatabaseServices.ObjectId
            Get
                Return DatabaseServices.ObjectId.Null
            End Get
        End Property
        Public Overridable ReadOnly Property IsPersistent As Boolean
            Get
                Return Not Id.IsNull
            End Get
        End Property
    End Class
End Namespace
