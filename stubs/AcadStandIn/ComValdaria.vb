' Stand-in for AutoCAD's COM interface (Autodesk.AutoCAD.Interop): the members valdaria's own code calls on the
' application and the document (block collection, views and the active viewport, regeneration, purge, commands) and
' Delete on the drawing's objects. Plain classes, there is no COM here: everything works on the managed stand-in.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common

Namespace Autodesk.AutoCAD.Interop

    Partial Public Class AcadApplication
        ''' <summary>The application itself.</summary>
        Public ReadOnly Property Application As AcadApplication
            Get
                Return Me
            End Get
        End Property
    End Class

    Partial Public Class AcadDocument
        ''' <summary>The drawing's block definitions (model space and the layouts' paper spaces among them).</summary>
        Public ReadOnly Property Blocks As AcadBlocks
            Get
                Return New AcadBlocks(Doc.Database)
            End Get
        End Property

        ''' <summary>The drawing's named views.</summary>
        Public ReadOnly Property Views As AcadViews
            Get
                Return New AcadViews(Doc.Database)
            End Get
        End Property

        ''' <summary>
        ''' The current view as a viewport object. Changes to it (SetView) show only once it is assigned back, as in
        ''' AutoCAD.
        ''' </summary>
        Public Property ActiveViewport As AcadViewport
            Get
                Return New AcadViewport(Doc.Editor.GetCurrentView())
            End Get
            Set(value As AcadViewport)
                If value Is Nothing Then Throw New COMException("Invalid argument", ComSupport.E_INVALIDARG)
                Dim v = Doc.Editor.GetCurrentView()
                v.Target = value.View.Target
                v.ViewDirection = value.View.ViewDirection
                v.ViewTwist = value.View.ViewTwist
                Doc.Editor.SetCurrentView(v)
                ' Centre (WCS) and size go through the document's view, which keeps VIEWCTR and VIEWSIZE with it.
                Dim c = value.View.CenterPoint, t = value.View.Target
                Dim half As New Vector3d(value.View.Width / 2, value.View.Height / 2, 0)
                Dim center As New Point3d(c.X + t.X, c.Y + t.Y, t.Z)
                View.ZoomWindow(center - half, center + half)
            End Set
        End Property

        ''' <summary>Runs the string as typed at the command line: queued to run after the current command.</summary>
        Public Sub SendCommand(Command As String)
            Doc.SendStringToExecute(Command, True, False, True)
        End Sub

        ''' <summary>Regenerates the drawing (the stand-in draws nothing, so there is nothing to recompute).</summary>
        Public Sub Regen(WhichViewports As AcRegenType)
        End Sub

        ''' <summary>
        ''' Removes the unused named objects: blocks, layers, linetypes, text, dimension, multileader and table
        ''' styles, again and again until nothing more can go (what a purged block used may then be unused too).
        ''' </summary>
        Public Sub PurgeAll()
            Dim db = Doc.Database
            Try
                Do
                    Dim ids As New ObjectIdCollection()
                    For Each tableId In {db.BlockTableId, db.LayerTableId, db.LinetypeTableId, db.TextStyleTableId, db.DimStyleTableId}
                        For Each id As ObjectId In DirectCast(tableId.Obj, SymbolTable)
                            If Not id.IsErased Then ids.Add(id)
                        Next
                    Next
                    For Each dictId In {db.MLeaderStyleDictionaryId, db.TableStyleDictionaryId}
                        If dictId.IsNull Then Continue For
                        For Each entry As DBDictionaryEntry In DirectCast(dictId.Obj, DBDictionary)
                            If Not entry.Value.IsErased Then ids.Add(entry.Value)
                        Next
                    Next
                    db.Purge(ids)
                    If ids.Count = 0 Then Exit Do
                    Using tr = db.TransactionManager.StartTransaction()
                        For Each id As ObjectId In ids
                            tr.GetObject(id, OpenMode.ForWrite).Erase()
                        Next
                        tr.Commit()
                    End Using
                Loop
            Catch ex As Runtime.Exception
                Throw ComSupport.ComError(ex)
            End Try
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Interop.Common

    Public Enum AcRegenType
        acActiveViewport = 0
        acAllViewports = 1
    End Enum

    Partial Public Class AcadObject
        ''' <summary>
        ''' Erases the object. A block definition goes only when it is no layout's and no reference uses it; the
        ''' error is a COMException, as from AutoCAD.
        ''' </summary>
        Public Sub Delete()
            If Id.IsNull OrElse Id.IsErased Then Throw New COMException("The object was erased", ComSupport.E_FAIL)
            Dim btr = TryCast(Id.Obj, BlockTableRecord)
            If btr IsNot Nothing Then
                If btr.IsLayout Then Throw New COMException("Object is referenced", ComSupport.E_FAIL)
                If btr.GetBlockReferenceIds(True, False).Count > 0 Then Throw New COMException("Object is referenced", ComSupport.E_FAIL)
            End If
            ComSupport.Edit(Of DBObject)(Id, Sub(o) o.Erase())
        End Sub
    End Class

    ''' <summary>The drawing's block definitions, by name or by index.</summary>
    Public Class AcadBlocks
        Implements IEnumerable
        Private ReadOnly Db As Database
        Friend Sub New(db As Database)
            Me.Db = db
        End Sub
        Private Function Ids() As List(Of ObjectId)
            Return DirectCast(Db.BlockTableId.Obj, BlockTable).Cast(Of ObjectId)().Where(Function(i) Not i.IsErased).ToList()
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return Ids().Count
            End Get
        End Property
        ''' <summary>The block of that name (a String) or index (a number).</summary>
        Default Public ReadOnly Property Item(Index As Object) As AcadBlock
            Get
                Dim id As ObjectId
                If TypeOf Index Is String Then
                    Dim bt = DirectCast(Db.BlockTableId.Obj, BlockTable)
                    If Not bt.Has(CStr(Index)) Then Throw New COMException("Key not found", ComSupport.E_INVALIDARG)
                    id = bt(CStr(Index))
                Else
                    Dim all = Ids()
                    Dim i = Convert.ToInt32(Index)
                    If i < 0 OrElse i >= all.Count Then Throw New COMException("Invalid index", ComSupport.E_INVALIDARG)
                    id = all(i)
                End If
                Return DirectCast(ComSupport.Wrap(id), AcadBlock)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Ids().Select(Function(i) DirectCast(ComSupport.Wrap(i), AcadBlock)).ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>A named view of the drawing.</summary>
    Public Class AcadView
        Inherits AcadObject
        Friend Sub New(id As ObjectId)
            MyBase.New(id)
        End Sub
        Friend ReadOnly Property Record As ViewTableRecord
            Get
                Return DirectCast(Id.Obj, ViewTableRecord)
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return Record.Name
            End Get
        End Property
        ''' <summary>The centre (X, Y) in the view's own coordinates.</summary>
        Public ReadOnly Property Center As Object
            Get
                Return New Double() {Record.CenterPoint.X, Record.CenterPoint.Y}
            End Get
        End Property
        Public ReadOnly Property Height As Double
            Get
                Return Record.Height
            End Get
        End Property
        Public ReadOnly Property Width As Double
            Get
                Return Record.Width
            End Get
        End Property
    End Class

    ''' <summary>The drawing's named views, by name or by index.</summary>
    Public Class AcadViews
        Implements IEnumerable
        Private ReadOnly Db As Database
        Friend Sub New(db As Database)
            Me.Db = db
        End Sub
        Private Function Ids() As List(Of ObjectId)
            Return DirectCast(Db.ViewTableId.Obj, ViewTable).Cast(Of ObjectId)().Where(Function(i) Not i.IsErased).ToList()
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return Ids().Count
            End Get
        End Property
        ''' <summary>The view of that name (a String) or index (a number).</summary>
        Default Public ReadOnly Property Item(Index As Object) As AcadView
            Get
                If TypeOf Index Is String Then
                    Dim vt = DirectCast(Db.ViewTableId.Obj, ViewTable)
                    If Not vt.Has(CStr(Index)) Then Throw New COMException("Key not found", ComSupport.E_INVALIDARG)
                    Return New AcadView(vt(CStr(Index)))
                End If
                Dim all = Ids()
                Dim i = Convert.ToInt32(Index)
                If i < 0 OrElse i >= all.Count Then Throw New COMException("Invalid index", ComSupport.E_INVALIDARG)
                Return New AcadView(all(i))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Ids().Select(Function(i) New AcadView(i)).ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' The drawing's active tiled viewport: a copy of the current view that SetView changes; assigning it to the
    ''' document's ActiveViewport shows it.
    ''' </summary>
    Public Class AcadViewport
        Friend ReadOnly View As ViewTableRecord
        Friend Sub New(view As ViewTableRecord)
            Me.View = view
        End Sub
        ''' <summary>Takes the named view's centre, size, target, direction and twist.</summary>
        Public Sub SetView(View As AcadView)
            If View Is Nothing Then Throw New COMException("Invalid argument", ComSupport.E_INVALIDARG)
            Dim r = View.Record
            Me.View.CenterPoint = r.CenterPoint
            Me.View.Height = r.Height
            Me.View.Width = r.Width
            Me.View.Target = r.Target
            Me.View.ViewDirection = r.ViewDirection
            Me.View.ViewTwist = r.ViewTwist
        End Sub
        Public ReadOnly Property Height As Double
            Get
                Return View.Height
            End Get
        End Property
        Public ReadOnly Property Width As Double
            Get
                Return View.Width
            End Get
        End Property
    End Class

End Namespace
