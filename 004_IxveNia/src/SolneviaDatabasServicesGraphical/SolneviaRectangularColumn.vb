' Creates a rectangular column as a point entity that is added to the working drawing as soon as
' it is constructed, and keeps its own transaction open on it. Callers set the column's size,
' offset, rotation and style through properties, then call Commit to save or SolneviaDispose to
' drop the open transaction. Layer and colour setters, and Edit, each work through their own
' separate transaction or helper. Success and failure are reported through ByRef Err codes and the
' ErrorCode property: 0 means success, and 4, 32 or 64 mark the kind of failure.
Option Compare Text

Imports Autodesk.AutoCAD.Runtime
Imports IxveNia.SolneviaEditorInput.SolneviaMessage

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.TransactionManager

Imports Autodesk.AutoCAD.Geometry

Imports IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaSortEntsTable

Imports IxveNia.SolneviaColors.SolneviaColor

Imports IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaLayerTableRecord

#Const Debug = True 'Define Debug constant

Namespace SolneviaDatabasServicesGraphical
    ''' <summary>
    ''' Rectangular column drawn as a point entity. Constructing one adds it to the drawing at once
    ''' and keeps a transaction open until Commit or SolneviaDispose.
    ''' </summary>
    Public Class SolneviaRectangularColumn
        Inherits DBPoint
        'Global variables
        Private Const _CLASS_NAME As String = "SolneviaRectangularColumn"

        ''' <summary>
        ''' Captured when the object is built, so the column always goes into the drawing that was
        ''' the working database at that moment.
        ''' </summary>
        Private _db As Database = HostApplicationServices.WorkingDatabase
        Private _tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = _db.TransactionManager

        ''' <summary>
        ''' Opened by StartTransaction and ended by Commit or SolneviaDispose; _transaction records
        ''' whether it is still open, so neither of those methods touches it twice.
        ''' </summary>
        Private _tr As Transaction = Nothing

        Private _id As ObjectId = New ObjectId

        Private _columnID As ObjectId = New ObjectId

        Private _ent As Entity = Nothing
        Private _transaction As Boolean = False

        ''' <summary>
        ''' Starts at 1 and stays there until construction sets it to 0 or 4. Commit then overwrites
        ''' it with its own result, and SolneviaDispose resets it to 1.
        ''' </summary>
        Private _errorCode As Integer = 1

        ''' <summary>
        ''' Assigning Nothing to a value type gives its default, so the size and rotation start at 0
        ''' and _isWall starts False.
        ''' </summary>
        Private _width As Double = Nothing
        Private _depth As Double = Nothing
        Private _offset As New Point2d()
        Private _isWall As Boolean = Nothing
        Private _rotation As Double = Nothing
        Private _columnStyleTable As SolneviaDatabasServicesNonGraphical.SolneviaColumnStyleTable = Nothing

        Public Sub New(Optional ByVal IsPaperSpace As Boolean = False)
            MyBase.New()
            _transaction = False

            Dim err1 As Integer
            ' Adds this point to model space, or to paper space when IsPaperSpace is True, and
            ' opens a transaction on it. err1 comes back 0 only if both steps succeed.
            StartTransaction(IsPaperSpace, err1)

            If err1 = 0 Then
                _errorCode = 0
                AcadDebugMessage("SolneviaRectangularColumn: New.scc001")
            Else
                _errorCode = 4
                ErrMessage("SolneviaRectangularColumn: New.err001")
            End If
        End Sub

        ''' <summary>
        ''' As New(IsPaperSpace), then sets the position and the column's fields.
        ''' </summary>
        Public Sub New(ByVal Position As Point3d, ByVal Width As Double, ByVal Depth As Double, ByVal Offset As Point2d, _
                       ByVal ColumnStyleTable As SolneviaDatabasServicesNonGraphical.SolneviaColumnStyleTable, _
                       ByVal Rotation As Double, ByVal IsWall As Boolean, Optional ByVal IsPaperSpace As Boolean = False)
            ' Must be the first statement. The point is therefore already added and opened before
            ' Position and the column fields are assigned below.
            Me.New(IsPaperSpace)
            Me.Position = Position
            _width = Width : _depth = Depth : _offset = Offset
            _columnStyleTable = ColumnStyleTable : _rotation = Rotation : _isWall = IsWall
        End Sub

        Public Sub SolneviaDispose()
            ' Resume Next lets every reset step run even if disposing the transaction throws. The
            ' transaction is disposed without being committed, so its open changes are abandoned.
            On Error Resume Next

            If _transaction Then
                _tr.Dispose()
            End If
            _id = Nothing
            _ent = Nothing
            _transaction = False
            _errorCode = 1
            MyBase.Dispose()
        End Sub

        Public ReadOnly Property ErrorCode As Integer
            Get
                Return _errorCode
            End Get
        End Property

        ''' <summary>
        ''' The entity must be added first to obtain its ObjectId, and only then is it reopened for
        ''' write in the new transaction. The True argument allows an erased object to be opened. A
        ''' failed add gives 4, an AutoCAD exception 32 and any other exception 64.
        ''' </summary>
        Private Sub StartTransaction(Optional ByVal IsPaperSpace As Boolean = False, Optional ByRef Err As Integer = 1)
            Dim err1 As Integer
            Try
                _id = SolneviaTransactionManager.AddEntity(Me, IsPaperSpace, err1)
                If err1 = 0 Then
                    _tr = _tm.StartTransaction
                    _ent = _tr.GetObject(_id, OpenMode.ForWrite, True)
                    _transaction = True
                    Err = 0
                Else
                    Err = 4
                    ErrMessage("SolneviaRectangularColumn: StartTransaction.err001")
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Err = 32
                ErrMessage(ex, "SolneviaRectangularColumn: StartTransaction.err002")
            Catch ex As System.Exception
                Err = 64
                ErrMessage("SolneviaRectangularColumn: StartTransaction.err003")
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' Does nothing when no transaction is open, leaving Err at the caller's value and
        ''' ErrorCode unchanged. Otherwise Finally always disposes the transaction and clears the
        ''' flag, even if the commit throws, so a second Commit is a no-op.
        ''' </summary>
        Public Sub Commit(Optional ByRef Err As Integer = 1)
            If _transaction Then
                Try
                    _tr.Commit()
                    Err = 0
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = 32
                    ErrMessage(ex, "SolneviaRectangularColumn: Commit.err001")
                Catch ex As System.Exception
                    Err = 64
                    ErrMessage("SolneviaRectangularColumn: Commit.err002")
                Finally
                    _tr.Dispose()
                    _transaction = False
                    _errorCode = Err
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Works through its own layer record object on this entity's ObjectId, committing and
        ''' disposing it inside the setter, separately from this object's transaction.
        ''' </summary>
        Public WriteOnly Property UseLayer As String
            Set(ByVal Value As String)
                Using iLayerTR As New SolneviaDatabasServicesNonGraphical.SolneviaLayerTableRecord
                    iLayerTR.SetLayer(Me.ObjectId, Value, 1)
                    iLayerTR.Commit(1)
                End Using
            End Set
        End Property

        Public WriteOnly Property UseACIColor As Short
            Set(ByVal Value As Short)
                ' The colour helpers write their status straight into _errorCode, so ErrorCode
                ' reflects the most recent colour call.
                SetACIColor(Me.ObjectId, Value, _errorCode)
            End Set
        End Property

        Public WriteOnly Property UseRGBColor As String
            Set(ByVal Value As String)
                SetRGBColor(Me.ObjectId, Value, _errorCode)
            End Set
        End Property

        ''' <summary>
        ''' Replaces this point's properties with those of another point and erases that source
        ''' point, all inside a separate short transaction. If Id is not a DBPoint, nothing is
        ''' copied or erased, the transaction still commits, and Err keeps the caller's value, 1 by
        ''' default.
        ''' </summary>
        Public Sub Edit(ByVal Id As ObjectId, Optional ByRef Err As Integer = 1)
            Dim tmpRec As DBPoint
            Try
                Using tr As Transaction = _tm.StartTransaction
                    Dim tmpDBObj As Autodesk.AutoCAD.DatabaseServices.DBObject
                    tmpDBObj = tr.GetObject(Id, OpenMode.ForWrite, True)
                    If TypeOf tmpDBObj Is DBPoint Then
                        tmpRec = tmpDBObj
                        ' The copy must happen before Erase, while the source object is still open
                        ' and intact.
                        Me.CopyFrom(tmpRec)
                        tmpDBObj.Erase()
                        Err = 0
                    End If
                    tr.Commit()
                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMessage(ex, "SolneviaRectangularColumn: Edit.err001")
                Err = 32
            Catch
                ErrMessage("SolneviaRectangularColumn: Edit.err002")
                Err = 64
            End Try
        End Sub

        Public Property Width As Double
            Get
                Return _width
            End Get
            Set(ByVal Value As Double)
                _width = Value
            End Set
        End Property

        Public Property Depth As Double
            Get
                Return _depth
            End Get
            Set(ByVal Value As Double)
                _depth = Value
            End Set
        End Property

        Public Property Offset As Point2d
            Get
                Return _offset
            End Get
            Set(ByVal Value As Point2d)
                _offset = Value
            End Set

        End Property

        ''' <summary>
        ''' Read-only, so it can be set only through the full constructor.
        ''' </summary>
        Public ReadOnly Property IsWall As Boolean
            Get
                Return _isWall
            End Get
        End Property

        Public Property Rotation As Double
            Get
                Return _rotation
            End Get
            Set(ByVal Value As Double)
                _rotation = Value
            End Set
        End Property

        Public Property ColumnStyleTable As SolneviaDatabasServicesNonGraphical.SolneviaColumnStyleTable
            Get
                Return _columnStyleTable
            End Get
            Set(ByVal Value As SolneviaDatabasServicesNonGraphical.SolneviaColumnStyleTable)
                _columnStyleTable = Value
            End Set
        End Property

        Public Sub Regen(Optional ByRef Err As Integer = 1)
        End Sub

        Public Sub Move(Optional ByRef Err As Integer = 1)
        End Sub

        Public Sub Copy(Optional ByRef Err As Integer = 1)
        End Sub

        Public Sub Rotate(Optional ByRef Err As Integer = 1)
        End Sub

        Public Sub Delete(Optional ByRef Err As Integer = 1)
        End Sub

        Public Sub Array(Optional ByRef Err As Integer = 1)
        End Sub

    End Class

End Namespace
