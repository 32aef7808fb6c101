' Stand-in for AutoCAD's managed API: Autodesk.AutoCAD.Runtime (commands, extension applications, errors, classes).
Namespace Autodesk.AutoCAD.Runtime

    <Flags>
    Public Enum CommandFlags
        Modal = 0
        Transparent = 1
        UsePickSet = 2
        Redraw = 4
        NoPerspective = 8
        NoMultiple = 16
        NoTileMode = 32
        NoPaperSpace = 64
        NoOem = 256
        Undefined = 512
        InProgress = 1024
        Defun = 2048
        NoNewStack = 65536
        NoInternalLock = 131072
        DocReadLock = 524288
        DocExclusiveLock = 1048576
        Session = 2097152
        Interruptible = 4194304
        NoHistory = 8388608
        NoUndoMarker = 16777216
        NoBlockEditor = 33554432
        NoActionRecording = 67108864
        ActionMacro = 134217728
    End Enum

    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public NotInheritable Class CommandMethodAttribute
        Inherits Attribute
        Public ReadOnly Property GroupName As String
        Public ReadOnly Property GlobalName As String
        Public ReadOnly Property LocalizedNameId As String
        Public ReadOnly Property Flags As CommandFlags
        Public Property HelpTopic As String
        Public Sub New(globalName As String)
            Me.New(Nothing, globalName, Nothing, CommandFlags.Modal)
        End Sub
        Public Sub New(globalName As String, flags As CommandFlags)
            Me.New(Nothing, globalName, Nothing, flags)
        End Sub
        Public Sub New(groupName As String, globalName As String, flags As CommandFlags)
            Me.New(groupName, globalName, Nothing, flags)
        End Sub
        Public Sub New(groupName As String, globalName As String, localizedNameId As String, flags As CommandFlags)
            Me.GroupName = groupName : Me.GlobalName = globalName : Me.LocalizedNameId = localizedNameId : Me.Flags = flags
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Assembly, AllowMultiple:=True)>
    Public NotInheritable Class CommandClassAttribute
        Inherits Attribute
        Public ReadOnly Property Type As Type
        Public Sub New(type As Type)
            Me.Type = type
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Assembly)>
    Public NotInheritable Class ExtensionApplicationAttribute
        Inherits Attribute
        Public ReadOnly Property Type As Type
        Public Sub New(type As Type)
            Me.Type = type
        End Sub
    End Class

    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    Public Enum ErrorStatus
        OK = 0
        NotImplementedYet = 1
        InvalidInput = 3
        KeyNotFound = 20
        DuplicateKey = 21
        InvalidIndex = 22
        NullObjectId = 26
        WrongDatabase = 37
        NotOpenForWrite = 51
        WasErased = 64
        DuplicateRecordName = 115
        InvalidLayer = 126
        InvalidDwgVersion = 138
        FileNotFound = 86
        NotApplicable = 4
        OnLockedLayer = 79
        UndefinedLineType = 83
        InvalidExtents = 84
        PointNotOnEntity = 85
        NoActiveTransactions = 80
        InvalidContext = 81
        NotInGroup = 82
        NotInDatabase = 53
        UserBreak = 101
        LayerGroupCodeMissing = 128
        BadDxfSequence = 160
        NonPlanarEntity = 161
        InvalidPlotArea = 162
        CannotRestoreFromAcisFile = 163
        WrongObjectType = 164
        CannotBeErasedByCaller = 165
        InvalidSymbolTableName = 169
        NotThatKindOfClass = 170
        GeneralModelingFailure = 171
    End Enum

    ''' <summary>AutoCAD's exception: carries an ErrorStatus.</summary>
    <Serializable>
    Public Class Exception
        Inherits System.Exception
        Public ReadOnly Property ErrorStatus As ErrorStatus
        Public Sub New()
            Me.New(ErrorStatus.InvalidInput)
        End Sub
        Public Sub New(status As ErrorStatus)
            MyBase.New(status.ToString())
            ErrorStatus = status
        End Sub
        Public Sub New(status As ErrorStatus, message As String)
            MyBase.New(message)
            ErrorStatus = status
        End Sub
    End Class

    Public MustInherit Class DisposableWrapper
        Implements IDisposable
        Public ReadOnly Property IsDisposed As Boolean
        Public ReadOnly Property UnmanagedObject As IntPtr
            Get
                ' The stub wraps no native object, so this pointer is always zero, whereas in
                ' AutoCAD it points at the wrapped native object.
                Return IntPtr.Zero
            End Get
        End Property
        Public Sub Dispose() Implements IDisposable.Dispose
            If Not IsDisposed Then DisposeCore()
            _IsDisposed = True
        End Sub
        Protected Overridable Sub DisposeCore()
        End Sub
        ''' <summary>Two wrappers are equal when they wrap the same object (both Nothing too).</summary>
        Public Shared Operator =(a As DisposableWrapper, b As DisposableWrapper) As Boolean
            ' Equality here is reference identity, so two separate wrapper instances are never
            ' equal, while AutoCAD compares the native objects they wrap.
            Return ReferenceEquals(a, b)
        End Operator
        Public Shared Operator <>(a As DisposableWrapper, b As DisposableWrapper) As Boolean
            Return Not ReferenceEquals(a, b)
        End Operator
    End Class

    Public MustInherit Class RXObject
        Inherits DisposableWrapper
        Implements ICloneable
        Public Function GetRXClass() As RXClass
            Return RXClass.GetClass(Me.GetType())
        End Function
        Public Overridable Function Clone() As Object Implements ICloneable.Clone
            ' This is a shallow MemberwiseClone, so the copy shares every reference-type field
            ' with the original; AutoCAD's Clone copies the native object.
            Return MemberwiseClone()
        End Function
        ''' <summary>Copies the state of another object of this type (or a base of it), keeping this object's identity.</summary>
        Public Overridable Sub CopyFrom(source As RXObject)
            ' The stub copies by reflection rather than through a native object. The first loop
            ' climbs to the nearest type this object also is. The second copies the fields of that
            ' type and its bases, skipping those declared on DBObject and DisposableWrapper. A
            ' source of an unrelated type stops at Object, so nothing is copied.
            Dim t = source.GetType()
            While Not t.IsAssignableFrom(Me.GetType())
                t = t.BaseType
            End While
            While t IsNot Nothing AndAlso t IsNot GetType(Object)
                For Each f In t.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.DeclaredOnly)
                    If t Is GetType(DatabaseServices.DBObject) OrElse t Is GetType(DisposableWrapper) Then Continue For
                    f.SetValue(Me, f.GetValue(source))
                Next
                t = t.BaseType
            End While
        End Sub
        Public Function IsKindOf(c As RXClass) As Boolean
            Return c.ManagedType.IsAssignableFrom(Me.GetType())
        End Function
    End Class

    ''' <summary>Run-time class of an object: its managed type and its DXF name.</summary>
    Public NotInheritable Class RXClass
        Private Shared ReadOnly Known As New Dictionary(Of Type, RXClass)
        Public ReadOnly Property ManagedType As Type
        Private Sub New(t As Type)
            ManagedType = t
        End Sub
        Public Shared Function GetClass(t As Type) As RXClass
            ' Managed classes derived from AutoCAD's have the run-time class of their AutoCAD base.
            While t.Assembly IsNot GetType(RXClass).Assembly AndAlso t.BaseType IsNot Nothing
                t = t.BaseType
            End While
            SyncLock Known
                Dim c As RXClass = Nothing
                If Not Known.TryGetValue(t, c) Then c = New RXClass(t) : Known(t) = c
                Return c
            End SyncLock
        End Function
        Public ReadOnly Property Name As String
            Get
                ' Only DBText and DBPoint are renamed. Types such as Polyline2d or Solid3d get
                ' AcDbPolyline2d and AcDbSolid3d, unlike AutoCAD's AcDb2dPolyline and AcDb3dSolid.
                Return "AcDb" & ManagedType.Name.Replace("DBText", "Text").Replace("DBPoint", "Point")
            End Get
        End Property
        Public ReadOnly Property DxfName As String
            Get
                Dim n = ManagedType.Name
                Select Case n
                    Case "Line" : Return "LINE"
                    Case "Circle" : Return "CIRCLE"
                    Case "Arc" : Return "ARC"
                    Case "Polyline" : Return "LWPOLYLINE"
                    Case "Polyline2d", "Polyline3d", "PolyFaceMesh", "PolygonMesh" : Return "POLYLINE"
                    Case "DBText" : Return "TEXT"
                    Case "MText" : Return "MTEXT"
                    Case "BlockReference" : Return "INSERT"
                    Case "AttributeDefinition" : Return "ATTDEF"
                    Case "AttributeReference" : Return "ATTRIB"
                    Case "DBPoint" : Return "POINT"
                    Case "RotatedDimension", "AlignedDimension", "DiametricDimension", "RadialDimension", "LineAngularDimension2",
                         "Point3AngularDimension", "ArcDimension", "OrdinateDimension", "RadialDimensionLarge", "Dimension"
                        Return If(n = "ArcDimension", "ARC_DIMENSION", "DIMENSION")
                    Case "MLeader" : Return "MULTILEADER"
                    Case "Leader" : Return "LEADER"
                    Case "Hatch" : Return "HATCH"
                    Case "Viewport" : Return "VIEWPORT"
                    Case "Table" : Return "ACAD_TABLE"
                    Case "Solid3d" : Return "3DSOLID"
                    Case "Ellipse" : Return "ELLIPSE"
                    Case "Spline" : Return "SPLINE"
                    Case "Region" : Return "REGION"
                    Case "Xline" : Return "XLINE"
                    Case "Ray" : Return "RAY"
                    Case "Solid" : Return "SOLID"
                    Case "Mline" : Return "MLINE"
                    Case "RasterImage" : Return "IMAGE"
                    Case "Wipeout" : Return "WIPEOUT"
                    Case "Face" : Return "3DFACE"
                    Case "PdfReference" : Return "PDFUNDERLAY"
                    Case "Xrecord" : Return "XRECORD"
                    Case "DBDictionary" : Return "DICTIONARY"
                    Case "Group" : Return "GROUP"
                    Case "Layout" : Return "LAYOUT"
                    ' Unlisted types fall back to the upper-cased type name, so BlockTableRecord
                    ' gives BLOCKTABLERECORD, where AutoCAD uses BLOCK_RECORD.
                    Case Else : Return n.ToUpperInvariant()
                End Select
            End Get
        End Property
        Public Function IsDerivedFrom(other As RXClass) As Boolean
            Return other.ManagedType.IsAssignableFrom(ManagedType)
        End Function
    End Class

End Namespace
