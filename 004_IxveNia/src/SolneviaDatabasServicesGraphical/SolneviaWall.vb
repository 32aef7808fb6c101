' Defines a wall entity, derived from a polyline, that adds itself to the working database when it
' is built and then keeps a write transaction open on its own record until Commit or
' SolneviaDispose ends it. Both constructors call StartTransaction first. The full constructor
' also adds vertices with their bulges, sets closure and elevation, and stores the wall style
' table. Outcomes go to ErrorCode: 0 for success, 1 before any outcome or after dispose, 2 for a
' style table problem and 4 for a failed transaction, while Commit stores its own result. Edit
' pulls geometry from an existing 2D polyline and erases that polyline.
Option Compare Text

Imports Autodesk
Imports Autodesk.AutoCAD.DatabaseServices

Imports autocad = Autodesk.AutoCAD
Imports acr = Autodesk.AutoCAD.Runtime
Imports ade = Autodesk.AutoCAD.DatabaseServices
Imports agi = Autodesk.AutoCAD.GraphicsInterface
Imports age = Autodesk.AutoCAD.EditorInput
Imports ag = Autodesk.AutoCAD.Geometry
Imports ai = Autodesk.AutoCAD.Internal

Namespace SolneviaDatabasServicesGraphical
Public Class SolneviaWall

    Inherits Polyline

#Region "Class_Properties"

    Private Const _CLASS_NAME As String = "SolneviaWall"

    ''' <summary>
    ''' The database is captured when the object is created, so every later transaction, in
    ''' StartTransaction and in Edit, runs against the database that was current at construction.
    ''' </summary>
    Private _db As Database = HostApplicationServices.WorkingDatabase
    Private _tm As TransactionManager = _db.TransactionManager
    ''' <summary>
    ''' _tr holds a usable transaction only while _transaction is True, and Commit and
    ''' SolneviaDispose check that flag before touching it.
    ''' </summary>
    Private _tr As Transaction = Nothing
    Private _id As ObjectId = Nothing
    Private _wallID As ObjectId = Nothing
    Private _ent As Entity = Nothing
    Private _transaction As Boolean = False

    ''' <summary>
    ''' 1 is the state before a constructor has finished and the value SolneviaDispose restores.
    ''' </summary>
    Private _errorCode As Integer = 1

    Private _isCleanup As Boolean = False

    Private _wallStyleTable As IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaWallStyleTable = Nothing

#End Region

#Region "Class_New"

    Public Sub New(Optional ByVal IsPaperSpace As Boolean = False)
        MyBase.New()

        _transaction = False
        Dim Err As Integer

        ' StartTransaction sets Err on every path (0, 4, 32 or 64), but this constructor reduces
        ' any nonzero result to code 4.
        StartTransaction(IsPaperSpace, Err)

        If Err = 0 Then

            _errorCode = 0

            SolneviaEditorInput.SolneviaMessage.AcadDebugMessage(_CLASS_NAME & ": New.scc001")

        Else

            _errorCode = 4

            SolneviaEditorInput.SolneviaMessage.ErrMessage(_CLASS_NAME & ": New.err001")

        End If

    End Sub

    Public Sub New(ByVal Point2ds As ag.Point2dCollection, ByVal IsClosed As Boolean, _
                   ByVal WallStyleTable As IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaWallStyleTable, _
                   Optional ByVal IsPaperSpace As Boolean = False, Optional ByVal Elevation As Double = 0.0, _
                   Optional ByVal Bulges As ag.DoubleCollection = Nothing, Optional ByVal IsCleanup As Boolean = False)

        MyBase.New()

        _transaction = False
        Dim Err As Integer
        Dim CopyErr As Integer

        StartTransaction(IsPaperSpace, Err)

        If Err = 0 Then

            Dim index As Integer = 0
            Dim locBulge As Double

            For Each Point2d As ag.Point2d In Point2ds

                locBulge = 0.0

                ' Bulges are matched to points by position. For example, 3 points with 2 bulges
                ' give the third vertex a bulge of 0, and any extra bulges are ignored.
                If Not Bulges Is Nothing Then If (Bulges.Count > index) Then locBulge = Bulges.Item(index)

                ' The base polyline starts empty, so index always equals the current vertex count
                ' and each point is appended in order, with start and end widths of 0.
                Me.AddVertexAt(index, Point2d, locBulge, 0.0, 0.0)

                index += 1

            Next

            Me.Closed = IsClosed
            Me.Elevation = Elevation

            ' On this exit the vertices are already set and the transaction is still open, so the
            ' caller still has to call Commit or SolneviaDispose.
            If WallStyleTable Is Nothing Then

                _errorCode = 2

                SolneviaEditorInput.SolneviaMessage.ErrMessage(_CLASS_NAME & ": New.err001")

                Exit Sub

            Else

                ' The wall keeps whatever Copy returns rather than the caller's instance, and a
                ' nonzero CopyErr is reported as code 2.
                _wallStyleTable = WallStyleTable.Copy(CopyErr)

                If Not CopyErr = 0 Then

                    _errorCode = 2

                    SolneviaEditorInput.SolneviaMessage.ErrMessage(_CLASS_NAME & ": New.err002")

                    Exit Sub

                End If

            End If

            ' IsCleanup is recorded only once the style table has been stored, so the early exits
            ' above leave it False.
            _isCleanup = IsCleanup

            _errorCode = 0
            SolneviaEditorInput.SolneviaMessage.AcadDebugMessage(_CLASS_NAME & ": New.scc001")

        Else

            _errorCode = 4

            SolneviaEditorInput.SolneviaMessage.ErrMessage(_CLASS_NAME & ": New.err101")

        End If

    End Sub

#End Region

#Region "Class_Dispose"

    Public Sub SolneviaDispose()
        ' Resume Next lets the flag reset and the base Dispose run even if disposing the
        ' transaction throws.
        On Error Resume Next

        If _transaction Then _tr.Dispose()
        _id = Nothing
        _ent = Nothing
        _transaction = False
        _errorCode = 1

        MyBase.Dispose()

    End Sub

#End Region

#Region "Class_ErrorCode"

    Public ReadOnly Property ErrorCode() As Integer

        Get
            Return _errorCode
        End Get

    End Property

#End Region

#Region "Class_StartTransaktion"

    ''' <summary>
    ''' Adds this entity to model space or paper space, then reopens it for write in a new
    ''' transaction held in _tr. Err is 0 on success, 4 if AddEntity reports failure, 32 for an
    ''' AutoCAD exception and 64 for any other exception.
    ''' </summary>
    Private Sub StartTransaction(Optional ByVal IsPaperSpace As Boolean = False, Optional ByRef Err As Integer = 1)

        Dim Err_code As Integer

        Try

            _id = SolneviaTransactionManager.AddEntity(Me, IsPaperSpace, Err_code)

            If Err_code = 0 Then

                _tr = _tm.StartTransaction()

                ' The third argument also allows the object to be opened if it has been erased.
                _ent = _tr.GetObject(_id, OpenMode.ForWrite, True)

                _transaction = True

                Err = 0

            Else

                Err = 4

                SolneviaEditorInput.SolneviaMessage.ErrMessage(_CLASS_NAME & ": StartTransaction.err001")

            End If

        Catch acEx As acr.Exception

            Err = 32

            SolneviaEditorInput.SolneviaMessage.ErrMessage(acEx, _CLASS_NAME & ": StartTransaction.err002")

        Catch ex As Exception

            Err = 64

            SolneviaEditorInput.SolneviaMessage.ErrMessage(_CLASS_NAME & ": StartTransaction.err003")

        Finally

        End Try

    End Sub

#End Region

#Region "Class_Commit"

    ''' <summary>
    ''' Commits and disposes the transaction that was started at construction, copying the result
    ''' (0, 32 or 64) into ErrorCode.
    ''' </summary>
    Public Sub Commit(Optional ByRef Err As Integer = 1)

        If _transaction Then

            Try

                _tr.Commit()

                Err = 0

            Catch acEx As acr.Exception

                Err = 32

                SolneviaEditorInput.SolneviaMessage.ErrMessage(acEx, _CLASS_NAME & ": Commit.err001")

            Catch ex As Exception

                Err = 64

                SolneviaEditorInput.SolneviaMessage.ErrMessage(_CLASS_NAME & ": Commit.err002")

            Finally

                ' The transaction is disposed whether or not the commit succeeded, and
                ' _transaction is cleared so a second Commit or SolneviaDispose leaves it alone. If
                ' no transaction is open, Err keeps its value, 1 by default.
                _tr.Dispose()
                _transaction = False
                _errorCode = Err

            End Try

        End If

    End Sub

#End Region

#Region "Class_LayerName"

    Public WriteOnly Property UseLayer() As String
        Set(ByVal value As String)

            ' The layer change runs through a separate helper with its own Commit, so it depends
            ' on the ObjectId assigned during construction.
            Using Layer As New IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaLayerTableRecord()
                Layer.SetLayer(MyBase.ObjectId(), value)
                Layer.Commit()

            End Using

        End Set
    End Property

#End Region

#Region "Class_Color"

    Public WriteOnly Property UseACIColor() As Short
        Set(ByVal value As Short)

            ' Both colour setters write their result into _errorCode, replacing whatever outcome
            ' the constructor stored there.
            SolneviaColors.SolneviaColor.SetACIColor(MyBase.ObjectId(), value, _errorCode)

        End Set   'ACIColor
    End Property   'ACIColor

    Public WriteOnly Property UseRGBColor() As String
        Set(ByVal value As String)

            SolneviaColors.SolneviaColor.SetRGBColor(MyBase.ObjectId(), value, _errorCode)

        End Set   'RGBColor
    End Property   'RGBColor

#End Region

#Region "Class_Edit"

    ''' <summary>
    ''' Copies the data of the object with the given Id into this wall and erases that object, using
    ''' a transaction separate from _tr. If the object is not a Polyline2d, nothing is copied and
    ''' Err keeps its incoming value (1 by default), yet the transaction still commits.
    ''' </summary>
    Public Sub Edit(ByVal Id As ObjectId, Optional ByRef Err As Integer = 1)

        Try

            Dim OldWall As ade.Polyline2d
            Dim ObjTrans As Transaction = _tm.StartTransaction()
            Dim ObjDBObj As ade.DBObject

            Using ObjTrans

                ObjDBObj = ObjTrans.GetObject(Id, ade.OpenMode.ForWrite, True)

                If TypeOf ObjDBObj Is ade.Polyline2d Then

                    OldWall = ObjDBObj
                    Me.CopyFrom(OldWall)

                    ' Erasing happens inside the same transaction as the copy, so an exception
                    ' before Commit leaves the source object in place.
                    ObjDBObj.Erase()

                    Err = 0

                End If

                ObjTrans.Commit()

            End Using

        Catch ex As acr.Exception

            SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": Edit.err001")
            Err = 32

        Catch

            SolneviaEditorInput.SolneviaMessage.ErrMessage(_CLASS_NAME & ": Edit.err002")
            Err = 64

        End Try

    End Sub

#End Region

#Region "Class_Wall_Properties"

    Public ReadOnly Property IsCleanup() As Boolean

        Get
            Return _isCleanup
        End Get

    End Property

    ''' <summary>
    ''' The setter stores the given instance directly, unlike the constructor, which keeps the
    ''' result of Copy.
    ''' </summary>
    Public Property WallStyleTable() As IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaWallStyleTable
        Get
            Return _wallStyleTable
        End Get
        Set(ByVal value As IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaWallStyleTable)
            _wallStyleTable = value
        End Set
    End Property

#End Region

#Region "Class_Regen"

    Public Sub Regen(Optional ByRef Err As Integer = 1)

    End Sub

#End Region

#Region "Class_Move"

    Public Sub Move(Optional ByRef Err As Integer = 1)

    End Sub

#End Region

#Region "Class_Copy"

    Public Sub Copy(Optional ByRef Err As Integer = 1)

    End Sub

#End Region

#Region "Class_Rotate"

    Public Sub Rotate(Optional ByRef Err As Integer = 1)

    End Sub

#End Region

#Region "Class_Delete"

    Public Sub Delete(Optional ByRef Err As Integer = 1)

    End Sub

#End Region

#Region "Class_Array"

    Public Sub Array(Optional ByRef Err As Integer = 1)

    End Sub

#End Region

End Class
End Namespace
