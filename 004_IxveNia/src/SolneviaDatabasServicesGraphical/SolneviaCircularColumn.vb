' Builds a circular column as a DBPoint that enters the working database when constructed, using
' the same add-then-hold pattern as SolneviaArc. StartTransaction adds the point and keeps it open
' for writing, and Commit or SolneviaDispose ends that transaction. ErrorCode reports the outcome
' of construction, of Commit and of the colour setters. The full constructor chains to the short
' one, so the point is already in the drawing before its position and column fields are assigned.
' Edit copies another point's database data onto this one.
Option Compare Text
Option Explicit
Option Strict

Imports System
Imports IxveNia.SolneviaDatabasServicesNonGraphical
Imports IxveNia.SolneviaEditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace SolneviaDatabasServicesGraphical
    ''' <summary>
    ''' A circular column drawn as a DBPoint. It adds itself to the working database when
    ''' constructed and holds a write transaction until Commit or SolneviaDispose. Diameter, Offset,
    ''' Rotation and ColumnStyleTable are kept only in fields of this object.
    ''' </summary>
    Public Class SolneviaCircularColumn
        Inherits DBPoint
        Private Const _CLASS_NAME As String = "SolneviaCircularColumn"
        Private _db As Database
        Private _tm As TransactionManager
        Private _tr As Transaction
        Private _id As ObjectId
        Private _columnID As ObjectId
        Private _ent As Entity
        Private _transaction As Boolean
        Private _errorCode As Int32

        Private _diameter As Double
        Private _offset As Point2d
        Private _isWall As Boolean
        Private _rotation As Double
        Private _columnStyleTable As SolneviaColumnStyleTable


        Public Sub New(Optional IsPaperSpace As Boolean = False)
            MyBase.New()
            _db = HostApplicationServices.WorkingDatabase
            _tm = _db.TransactionManager
            _tr = Nothing
            _id = Nothing
            _columnID = Nothing
            _ent = Nothing
            _transaction = False
            _errorCode = ERR_GENERIC

            _diameter = 0.0
            ' Assigning Nothing to the Point2d structure gives its default value, the origin
            ' (0,0).
            _offset = Nothing
            _isWall = False
            _rotation = 0.0
            _columnStyleTable = Nothing

            _transaction = False
            Dim Err As Int32
            ' If this fails, ErrorCode records ERR_TRANSACTION_FAIL and no transaction is held.
            ' The full constructor still goes on to set its fields afterwards.
            StartTransaction(IsPaperSpace, Err)
            If Err = ERR_NOERR Then
                _errorCode = ERR_NOERR
                SolneviaMessage.AcadDebugMessage(_CLASS_NAME & ": New." & SCC001)
            Else
                _errorCode = ERR_TRANSACTION_FAIL
                SolneviaMessage.ErrMessage(_CLASS_NAME & ": New." & ERR001)
            End If
        End Sub

        ''' <summary>
        ''' As New(IsPaperSpace), then sets the position and the column's fields.
        ''' </summary>
        Public Sub New(ByVal Position As Point3d, ByVal Diameter As Double, ByVal Offset As Point2d, _
                       ByVal ColumnStyleTable As SolneviaColumnStyleTable, ByVal Rotation As Double, _
                       ByVal IsWall As Boolean, Optional ByVal IsPaperSpace As Boolean = False)
            ' The point is added and opened before Position is set, so the position goes onto the
            ' entity that is already in the database. Position and the fields are assigned whether
            ' or not the chained constructor succeeded, so callers must check ErrorCode.
            Me.New(IsPaperSpace)
            Me.Position = Position
            _diameter = Diameter : _offset = Offset
            _columnStyleTable = ColumnStyleTable : _rotation = Rotation : _isWall = IsWall
        End Sub


        Public Sub SolneviaDispose()
            ' Runs the same sequence as in SolneviaArc: errors are skipped, an open transaction is
            ' disposed without a commit, and the state is reset before the point itself is
            ' disposed.
            On Error Resume Next
            If _transaction Then
                _tr.Dispose()
            End If
            _id = Nothing
            _ent = Nothing
            _transaction = False
            _errorCode = ERR_GENERIC
            Me.Dispose()
        End Sub

        'Propierties
        Public ReadOnly Property ErrorCode() As Int32
            Get
                Return _errorCode
            End Get
        End Property

        Private Sub StartTransaction(Optional ByVal IsPaperSpace As Boolean = False, Optional ByRef Err As Int32 = ERR_GENERIC)
            Dim newErr As Int32
            Try
                ' The second transaction is opened only after AddEntity succeeds, and only then
                ' does _transaction become True.
                _id = SolneviaTransactionManager.AddEntity(Me, IsPaperSpace, newErr)
                If newErr = ERR_NOERR Then
                    _tr = _tm.StartTransaction()
                    _ent = CType(_tr.GetObject(_id, OpenMode.ForWrite, True), Entity)
                    _transaction = True
                    Err = ERR_NOERR
                Else
                    Err = ERR_TRANSACTION_FAIL
                    SolneviaMessage.ErrMessage(_CLASS_NAME & ": StartTransaction." & ERR001)
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Err = ERR_AUTOCAD
                SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": StartTransaction." & ERR002)
            Catch ex As System.Exception
                Err = 64
                SolneviaMessage.ErrMessage(_CLASS_NAME & ": StartTransaction." & ERR003)
            Finally
            End Try
        End Sub

        Public Sub Commit(Optional ByRef Err As Int32 = ERR_GENERIC)
            ' With no open transaction this leaves Err untouched. With one, the Finally disposes
            ' it and stores Err in ErrorCode whether or not the commit succeeded, so calling
            ' Commit twice is harmless.
            If _transaction Then
                Try
                    _tr.Commit()
                    Err = ERR_NOERR
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = ERR_AUTOCAD
                    SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": Commit." & ERR001)
                Catch ex As System.Exception
                    Err = 64
                    SolneviaMessage.ErrMessage(_CLASS_NAME & ": Commit." & ERR002)
                Finally
                    _tr.Dispose()
                    _transaction = False
                    _errorCode = Err
                End Try
            End If
        End Sub

        Public WriteOnly Property UseLayer() As String
            Set(ByVal value As String)
                ' Me.ObjectId is valid only after the constructor has added the point. This setter
                ' leaves ErrorCode unchanged, whereas the colour setters below update it through
                ' the ByRef _errorCode.
                Using alayertblrec As New SolneviaLayerTableRecord
                    alayertblrec.SetLayer(Me.ObjectId, value)
                    alayertblrec.Commit()
                End Using
            End Set
        End Property

        Public WriteOnly Property UseACIColor() As Int16
            Set(ByVal value As Int16)
                Call SolneviaColors.SolneviaColor.SetACIColor(Me.ObjectId, value, _errorCode)
            End Set
        End Property

        Public WriteOnly Property UseRGBColor() As String
            Set(ByVal value As String)
                Call SolneviaColors.SolneviaColor.SetRGBColor(Me.ObjectId, value, _errorCode)
            End Set
        End Property

        'Public Methods
        Public Sub Edit(ByVal Id As ObjectId, Optional ByRef Err As Int32 = ERR_GENERIC)
            ' Any DBPoint is accepted, not only one built as a column. CopyFrom copies only the
            ' point's database data, so Diameter, Offset, Rotation, IsWall and ColumnStyleTable
            ' keep their current values. Other object types leave Err as passed in, and the
            ' transaction still commits.
            Try
                Dim circularColumn As DBPoint
                Using trAux As Transaction = _tm.StartTransaction
                    Dim obj As DBObject = trAux.GetObject(Id, OpenMode.ForWrite, True)
                    'checking if object selected is already created
                    If TypeOf obj Is DBPoint Then
                        'Get the circularColumn just to point the properties
                        circularColumn = CType(obj, DBPoint)
                        'Updating Entity with the circularColumn everywhere
                        Me.CopyFrom(circularColumn)
                        'Erasing the selected entity
                        obj.Erase()
                        Err = ERR_NOERR
                    End If
                    trAux.Commit()
                End Using

            Catch exc As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(exc, _CLASS_NAME & ": Edit." & ERR001)
                Err = ERR_AUTOCAD
            Catch exc As System.Exception
                SolneviaMessage.ErrMessage(_CLASS_NAME & ": Edit." & ERR002)
                Err = 64
            End Try
        End Sub

        Public Property Diameter As Double
            Get
                Return _diameter
            End Get
            Set(value As Double)
                _diameter = value
            End Set
        End Property

        Public Property Offset As Point2d
            Get
                Return _offset
            End Get
            Set(value As Point2d)
                _offset = value
            End Set
        End Property

        ''' <summary>
        ''' IsWall has no setter, so it can only be set through the full constructor.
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
            Set(value As Double)
                _rotation = value
            End Set
        End Property

        Public Property ColumnStyleTable As SolneviaColumnStyleTable
            Get
                Return _columnStyleTable
            End Get
            Set(value As SolneviaColumnStyleTable)
                _columnStyleTable = value
            End Set
        End Property

        Public Sub Regen(Optional ByRef Err As Int32 = ERR_GENERIC)

        End Sub

        Public Sub Move(Optional ByRef Err As Int32 = ERR_GENERIC)

        End Sub

        Public Sub Copy(Optional ByRef Err As Int32 = ERR_GENERIC)

        End Sub

        Public Sub Rotate(Optional ByRef Err As Int32 = ERR_GENERIC)

        End Sub

        Public Sub Delete(Optional ByRef Err As Int32 = ERR_GENERIC)

        End Sub

        Public Sub Array(Optional ByRef Err As Int32 = ERR_GENERIC)

        End Sub

    End Class
End Namespace
