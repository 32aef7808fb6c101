' Stand-in for AutoCAD's COM interface (Autodesk.AutoCAD.Interop.Common): plain classes of the stand-in, there is no COM here.
' The drawing's objects as the COM interface shows them (objects, entities, blocks, registered applications); each
' wraps an ObjectId of the managed stand-in's in-memory Database and works on it through transactions.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Microsoft.Win32

Namespace Autodesk.AutoCAD.Interop.Common

    ''' <summary>Shared work of the COM classes: wrapping ids, converting COM values, editing in a transaction.</summary>
    Friend Module ComSupport
        Friend Const E_FAIL As Integer = &H80004005
        Friend Const E_INVALIDARG As Integer = &H80070057

        ''' <summary>The COM object of the class AutoCAD gives this kind of database object.</summary>
        Friend Function Wrap(id As ObjectId) As AcadObject
            Dim o = id.Obj
            If TypeOf o Is BlockReference Then Return New AcadBlockReference(id)
            If TypeOf o Is Viewport Then Return New AcadPViewport(id)
            If TypeOf o Is Entity Then Return New AcadEntity(id)
            If TypeOf o Is BlockTableRecord Then
                Dim btr = DirectCast(o, BlockTableRecord)
                If btr.Name.Equals(BlockTableRecord.ModelSpace, StringComparison.OrdinalIgnoreCase) Then Return New AcadModelSpace(id)
                If btr.IsLayout Then Return New AcadPaperSpace(id)
                Return New AcadBlock(id)
            End If
            If TypeOf o Is RegAppTableRecord Then Return New AcadRegisteredApplication(id)
            If TypeOf o Is PlotSettings AndAlso Not TypeOf o Is Layout Then Return New AcadPlotConfiguration(id)
            Return New AcadObject(id)
        End Function

        Friend Function ComError(ex As System.Exception) As COMException
            Return New COMException(ex.Message, E_FAIL)
        End Function

        ''' <summary>Opens the object for write in a transaction of its database, runs the change and commits.</summary>
        Friend Sub Edit(Of T As DBObject)(id As ObjectId, change As Action(Of T))
            If id.IsNull OrElse id.IsErased Then Throw New COMException("The object was erased", E_FAIL)
            Try
                Using tr = id.Database.TransactionManager.StartTransaction()
                    change(DirectCast(tr.GetObject(id, OpenMode.ForWrite), T))
                    tr.Commit()
                End Using
            Catch ex As Runtime.Exception
                Throw ComError(ex)
            End Try
        End Sub

        ''' <summary>A point given as a COM array of doubles (2 or 3 of them), or as a Point3d/Point2d.</summary>
        Friend Function ToPoint3d(value As Object) As Point3d
            If TypeOf value Is Point3d Then Return DirectCast(value, Point3d)
            If TypeOf value Is Point2d Then Dim p = DirectCast(value, Point2d) : Return New Point3d(p.X, p.Y, 0)
            Dim a = TryCast(value, Array)
            If a Is Nothing OrElse a.Length < 2 Then Throw New COMException("Invalid point", E_INVALIDARG)
            Dim c(2) As Double
            For i = 0 To Math.Min(2, a.Length - 1)
                c(i) = Convert.ToDouble(a.GetValue(a.GetLowerBound(0) + i), Globalization.CultureInfo.InvariantCulture)
            Next
            Return New Point3d(c(0), c(1), c(2))
        End Function

        Friend Function ToArray(p As Point3d) As Double()
            Return New Double() {p.X, p.Y, p.Z}
        End Function

        ' ---- the profile's registry key, where AutoCAD keeps its options ----
        Private Function ProfileKey(subKey As String) As String
            Return Application.ProductRootKey & "\Profiles\" & Application.Profile & "\" & subKey
        End Function
        Friend Function GetProfileValue(subKey As String, name As String, dflt As String) As String
            Using k = Registry.CurrentUser.OpenSubKey(ProfileKey(subKey))
                Dim v = k?.GetValue(name)
                Return If(v Is Nothing, dflt, CStr(v))
            End Using
        End Function
        Friend Sub SetProfileValue(subKey As String, name As String, value As String)
            Using k = Registry.CurrentUser.CreateSubKey(ProfileKey(subKey))
                k.SetValue(name, If(value, ""))
            End Using
        End Sub

        ''' <summary>
        ''' A copy of the entity moved by the matrix, appended to the same block (attributes copied along), in the
        ''' given transaction.
        ''' </summary>
        Friend Function CopyEntity(src As Entity, m As Matrix3d, tr As Transaction) As Entity
            Dim owner = DirectCast(tr.GetObject(src.OwnerId, OpenMode.ForWrite), BlockTableRecord)
            Dim c = DirectCast(src.Clone(), Entity)
            Dim br = TryCast(c, BlockReference)
            ' The copy gets attributes of its own below, not the original's.
            If br IsNot Nothing Then br._attrs = New List(Of ObjectId)
            c.TransformBy(m)
            owner.AppendEntity(c)
            tr.AddNewlyCreatedDBObject(c, True)
            If br IsNot Nothing Then
                For Each aid In DirectCast(src, BlockReference)._attrs
                    If aid.IsErased Then Continue For
                    Dim a = DirectCast(DirectCast(aid.Obj, Entity).Clone(), AttributeReference)
                    a.TransformBy(m)
                    br.AttributeCollection.AppendAttribute(a)
                    tr.AddNewlyCreatedDBObject(a, True)
                Next
            End If
            Return c
        End Function

        ''' <summary>
        ''' The block definition InsertBlock uses: a drawing file (a name with a folder or a drawing extension) is
        ''' read and defined as a block named after the file, replacing one of that name; a block name is used as it
        ''' is, or, when the drawing has no such block, read from NAME.dwg on the support path.
        ''' </summary>
        Friend Function BlockDefinition(db As Database, name As String) As ObjectId
            If String.IsNullOrEmpty(name) Then Throw New COMException("Invalid block name", E_INVALIDARG)
            Dim bt = DirectCast(db.BlockTableId.Obj, BlockTable)
            Dim isFile = name.IndexOfAny({"\"c, "/"c}) >= 0 OrElse
                         {".dwg", ".dxf", ".dwt"}.Any(Function(x) name.EndsWith(x, StringComparison.OrdinalIgnoreCase))
            Dim blockName = name
            Dim file As String
            If isFile Then
                blockName = Path.GetFileNameWithoutExtension(name.Split("\"c, "/"c).Last())
                file = Application.FindSupportFile(name)
            ElseIf bt.Has(name) Then
                Return bt(name)
            Else
                file = Application.FindSupportFile(name & ".dwg")
            End If
            If file Is Nothing Then Throw New COMException("File not found: " & name, E_FAIL)
            Dim src As New Database(True, True)
            src.ReadDwgFile(file, FileShare.Read, True, "")
            Return db.Insert(blockName, src, False)
        End Function
    End Module

    ''' <summary>Any object of the drawing.</summary>
    Public Class AcadObject
        Friend ReadOnly Id As ObjectId
        Friend Sub New(id As ObjectId)
            Me.Id = id
        End Sub
        ''' <summary>The id ObjectIdToObject takes (the stand-in's ObjectId.OldIdPtr).</summary>
        Public ReadOnly Property ObjectID As Long
            Get
                Return Id.Handle.Value
            End Get
        End Property
        Public ReadOnly Property Handle As String
            Get
                Return Id.Handle.ToString()
            End Get
        End Property

        ''' <summary>
        ''' Sets extended data: matching arrays of group codes (1000–1071) and values, the first pair being 1001 and
        ''' an application name registered in the drawing. It replaces what the object held for that application.
        ''' </summary>
        Public Sub SetXData(XDataType As Object, XDataValue As Object)
            Dim types = TryCast(XDataType, Array), values = TryCast(XDataValue, Array)
            If types Is Nothing OrElse values Is Nothing OrElse types.Length = 0 OrElse types.Length <> values.Length Then
                Throw New COMException("Invalid argument", ComSupport.E_INVALIDARG)
            End If
            Dim db = Id.Database
            Dim apps = DirectCast(db.RegAppTableId.Obj, RegAppTable)
            Dim list As New List(Of TypedValue)
            For i = 0 To types.Length - 1
                Dim code = Convert.ToInt32(types.GetValue(types.GetLowerBound(0) + i))
                Dim v = values.GetValue(values.GetLowerBound(0) + i)
                If i = 0 AndAlso code <> DxfCode.ExtendedDataRegAppName Then Throw New COMException("Invalid argument", ComSupport.E_INVALIDARG)
                Select Case code
                    Case DxfCode.ExtendedDataRegAppName
                        If Not apps.Has(CStr(v)) Then Throw New COMException("Application name not registered: " & CStr(v), ComSupport.E_INVALIDARG)
                        v = CStr(v)
                    Case 1010 To 1013
                        v = ComSupport.ToPoint3d(v)
                    Case 1000, 1002, 1003, 1005
                        v = CStr(v)
                    Case 1040 To 1042
                        v = Convert.ToDouble(v, Globalization.CultureInfo.InvariantCulture)
                    Case 1070
                        v = Convert.ToInt16(v, Globalization.CultureInfo.InvariantCulture)
                    Case 1071
                        v = Convert.ToInt32(v, Globalization.CultureInfo.InvariantCulture)
                    Case 1004
                    Case Else
                        Throw New COMException("Invalid group code " & code, ComSupport.E_INVALIDARG)
                End Select
                list.Add(New TypedValue(code, v))
            Next
            ComSupport.Edit(Of DBObject)(Id, Sub(o) o.XData = New ResultBuffer(list.ToArray()))
        End Sub

        ''' <summary>The extended data of one application ("" for all): group codes as Short(), values as Object() (points as Double()); Nothing for both when there is none.</summary>
        Public Sub GetXData(AppName As String, ByRef XDataType As Object, ByRef XDataValue As Object)
            Dim o = Id.Obj
            Dim rb = If(String.IsNullOrEmpty(AppName), o.XData, o.GetXDataForApplication(AppName))
            XDataType = Nothing : XDataValue = Nothing
            If rb Is Nothing Then Return
            Dim items = rb.AsArray()
            If items.Length = 0 Then Return
            Dim t(items.Length - 1) As Short
            Dim v(items.Length - 1) As Object
            For i = 0 To items.Length - 1
                t(i) = items(i).TypeCode
                v(i) = If(TypeOf items(i).Value Is Point3d, ComSupport.ToArray(DirectCast(items(i).Value, Point3d)), items(i).Value)
            Next
            XDataType = t : XDataValue = v
        End Sub
    End Class

    Public Class AcadEntity
        Inherits AcadObject
        Friend Sub New(id As ObjectId)
            MyBase.New(id)
        End Sub
        Private ReadOnly Property Ent As Entity
            Get
                Return DirectCast(Id.Obj, Entity)
            End Get
        End Property
        Public Property Layer As String
            Get
                Return Ent.Layer
            End Get
            Set(value As String)
                ComSupport.Edit(Of Entity)(Id, Sub(e) e.Layer = value)
            End Set
        End Property
        ''' <summary>Redraws the entity (the stand-in draws nothing).</summary>
        Public Sub Update()
            If Id.IsErased Then Throw New COMException("The object was erased", ComSupport.E_FAIL)
        End Sub

        ''' <summary>
        ''' Copies the entity into rows (along Y), columns (along X) and levels (along Z), the entity itself being the
        ''' first; returns the new entities.
        ''' </summary>
        Public Function ArrayRectangular(NumberOfRows As Integer, NumberOfColumns As Integer, NumberOfLevels As Integer,
                                         DistBetweenRows As Double, DistBetweenCols As Double, DistBetweenLevels As Double) As Object
            If NumberOfRows < 1 OrElse NumberOfColumns < 1 OrElse NumberOfLevels < 1 OrElse NumberOfRows * NumberOfColumns * NumberOfLevels < 2 Then
                Throw New COMException("Invalid input", ComSupport.E_INVALIDARG)
            End If
            Dim made As New List(Of Object)
            Run(Sub(src, tr)
                    For l = 0 To NumberOfLevels - 1
                        For r = 0 To NumberOfRows - 1
                            For c = 0 To NumberOfColumns - 1
                                If l = 0 AndAlso r = 0 AndAlso c = 0 Then Continue For
                                Dim m = Matrix3d.Displacement(New Vector3d(c * DistBetweenCols, r * DistBetweenRows, l * DistBetweenLevels))
                                made.Add(ComSupport.CopyEntity(src, m, tr))
                            Next
                        Next
                    Next
                End Sub)
            Return made.Select(Function(e) ComSupport.Wrap(DirectCast(e, Entity).ObjectId)).ToArray()
        End Function

        ''' <summary>
        ''' Copies the entity round the centre (about the Z axis), NumberOfObjects in all with the entity itself;
        ''' a full turn spreads them evenly, a smaller angle puts the last copy at AngleToFill. Returns the new entities.
        ''' </summary>
        Public Function ArrayPolar(NumberOfObjects As Integer, AngleToFill As Double, CenterPoint As Object) As Object
            If NumberOfObjects < 2 OrElse AngleToFill = 0 Then Throw New COMException("Invalid input", ComSupport.E_INVALIDARG)
            Dim center = ComSupport.ToPoint3d(CenterPoint)
            Dim fullTurn = Math.Abs(Math.Abs(AngleToFill) - 2 * Math.PI) < 0.000000001
            Dim stepAngle = If(fullTurn, AngleToFill / NumberOfObjects, AngleToFill / (NumberOfObjects - 1))
            Dim made As New List(Of Object)
            Run(Sub(src, tr)
                    For i = 1 To NumberOfObjects - 1
                        made.Add(ComSupport.CopyEntity(src, Matrix3d.Rotation(i * stepAngle, Vector3d.ZAxis, center), tr))
                    Next
                End Sub)
            Return made.Select(Function(e) ComSupport.Wrap(DirectCast(e, Entity).ObjectId)).ToArray()
        End Function

        ''' <summary>Runs the work in one transaction of the drawing: all of it is kept, or none.</summary>
        Private Sub Run(work As Action(Of Entity, Transaction))
            If Id.IsErased Then Throw New COMException("The object was erased", ComSupport.E_FAIL)
            Try
                Using tr = Id.Database.TransactionManager.StartTransaction()
                    work(DirectCast(tr.GetObject(Id, OpenMode.ForRead), Entity), tr)
                    tr.Commit()
                End Using
            Catch ex As Runtime.Exception
                Throw ComSupport.ComError(ex)
            End Try
        End Sub
    End Class

    Public Class AcadBlockReference
        Inherits AcadEntity
        Friend Sub New(id As ObjectId)
            MyBase.New(id)
        End Sub
    End Class

    Public Class AcadPViewport
        Inherits AcadEntity
        Friend Sub New(id As ObjectId)
            MyBase.New(id)
        End Sub
    End Class

    ''' <summary>A block definition (model space and paper space are blocks too).</summary>
    Public Class AcadBlock
        Inherits AcadObject
        Friend Sub New(id As ObjectId)
            MyBase.New(id)
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return DirectCast(Id.Obj, BlockTableRecord).Name
            End Get
        End Property
        Public ReadOnly Property IsLayout As Boolean
            Get
                Return DirectCast(Id.Obj, BlockTableRecord).IsLayout
            End Get
        End Property

        ''' <summary>
        ''' Inserts a block reference on the current layer, with the attributes its definition asks for. Name is a block
        ''' of the drawing or a drawing file (see ComSupport.BlockDefinition); the point is in WCS, the rotation in radians.
        ''' </summary>
        Public Function InsertBlock(InsertionPoint As Object, Name As String, Xscale As Double, Yscale As Double, Zscale As Double,
                                    Rotation As Double, Optional Password As Object = Nothing) As AcadBlockReference
            Dim db = Id.Database
            Dim pt = ComSupport.ToPoint3d(InsertionPoint)
            Try
                Using tr = db.TransactionManager.StartTransaction()
                    Dim defId = ComSupport.BlockDefinition(db, Name)
                    Dim space = DirectCast(tr.GetObject(Id, OpenMode.ForWrite), BlockTableRecord)
                    Dim br As New BlockReference(pt, defId)
                    br.SetDatabaseDefaults(db)
                    br.ScaleFactors = New Scale3d(Xscale, Yscale, Zscale)
                    br.Rotation = Rotation
                    space.AppendEntity(br)
                    tr.AddNewlyCreatedDBObject(br, True)
                    For Each eid In DirectCast(defId.Obj, BlockTableRecord).EntityIds
                        If eid.IsErased Then Continue For
                        Dim ad = TryCast(eid.Obj, AttributeDefinition)
                        If ad Is Nothing OrElse ad.Constant Then Continue For
                        Dim ar As New AttributeReference()
                        ar.SetAttributeFromBlock(ad, br.BlockTransform)
                        br.AttributeCollection.AppendAttribute(ar)
                        tr.AddNewlyCreatedDBObject(ar, True)
                    Next
                    tr.Commit()
                    Return New AcadBlockReference(br.ObjectId)
                End Using
            Catch ex As Runtime.Exception
                Throw ComSupport.ComError(ex)
            End Try
        End Function
    End Class

    Public Class AcadModelSpace
        Inherits AcadBlock
        Friend Sub New(id As ObjectId)
            MyBase.New(id)
        End Sub
    End Class

    Public Class AcadPaperSpace
        Inherits AcadBlock
        Friend Sub New(id As ObjectId)
            MyBase.New(id)
        End Sub
    End Class

    Public Class AcadRegisteredApplication
        Inherits AcadObject
        Friend Sub New(id As ObjectId)
            MyBase.New(id)
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return DirectCast(Id.Obj, RegAppTableRecord).Name
            End Get
        End Property
    End Class

    ''' <summary>The drawing's registered application names (the names extended data is kept under).</summary>
    Public Class AcadRegisteredApplications
        Private ReadOnly Db As Database
        Friend Sub New(db As Database)
            Me.Db = db
        End Sub
        ''' <summary>Registers the name; a name already registered gives its record.</summary>
        Public Function Add(Name As String) As AcadRegisteredApplication
            If String.IsNullOrEmpty(Name) Then Throw New COMException("Invalid input", ComSupport.E_INVALIDARG)
            Dim t = DirectCast(Db.RegAppTableId.Obj, RegAppTable)
            If t.Has(Name) Then Return New AcadRegisteredApplication(t(Name))
            Try
                Using tr = Db.TransactionManager.StartTransaction()
                    Dim table = DirectCast(tr.GetObject(Db.RegAppTableId, OpenMode.ForWrite), RegAppTable)
                    Dim rec As New RegAppTableRecord() With {.Name = Name}
                    table.Add(rec)
                    tr.AddNewlyCreatedDBObject(rec, True)
                    tr.Commit()
                    Return New AcadRegisteredApplication(rec.ObjectId)
                End Using
            Catch ex As Runtime.Exception
                Throw ComSupport.ComError(ex)
            End Try
        End Function
    End Class

End Namespace
