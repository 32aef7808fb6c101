' Wraps an AutoCAD diameter dimension so that constructing it picks up the current dimension
' style, adds it to model or paper space of the working drawing and opens a transaction on it.
' That transaction stays open until Commit or SolneviaDispose. Both constructors go through
' StartTransaction, and its result sets the _errorCode read by ErrorCode, as do Commit and the
' colour setters. Edit copies an existing diameter dimension onto this instance in its own
' transaction and erases the original.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports IxveNia.SolneviaEditorInput

Namespace SolneviaDatabasServicesGraphical

    ''' <summary>
    ''' A diameter dimension that adds itself to the current drawing when constructed, using the
    ''' current dimension style. It keeps a transaction open on itself until Commit or
    ''' SolneviaDispose.
    ''' </summary>
    Public Class SolneviaDiametricDimension
        Inherits DiametricDimension
        Private Const _CLASS_NAME = "SolneviaDiametricDimension"

        ''' <summary>
        ''' Read per instance at creation, so every transaction started here belongs to the drawing
        ''' that was current at construction.
        ''' </summary>
        Private _db As Database = HostApplicationServices.WorkingDatabase
        Private _tm As TransactionManager = _db.TransactionManager
        Private _tr As Transaction = Nothing
        Private _id As ObjectId = Nothing
        Private _ent As Entity = Nothing

        ''' <summary>
        ''' True only between a successful StartTransaction and Commit or SolneviaDispose; both test
        ''' it before touching _tr.
        ''' </summary>
        Private _transaction As Boolean = False
        Private _errorCode As Integer = SolneviaSystemError.NoFoundError

#Region "Constructors"

        ''' <summary>
        ''' Leaves the chord points for the caller to set while the transaction is open;
        ''' IsPaperSpace True places the dimension in paper space.
        ''' </summary>
        Public Sub New(Optional ByVal IsPaperSpace As Boolean = False)
            MyBase.New()
            _transaction = False
            Dim Err As Integer

            ' Open current drawing database.
            Call Me.StartTransaction(IsPaperSpace, Err)
            If Err = SolneviaSystemError.NoError Then
                _errorCode = SolneviaSystemError.NoError
                SolneviaMessage.AcadDebugMessage(_CLASS_NAME & ": New")
            Else
                _errorCode = SolneviaSystemError.TransactionError
                SolneviaMessage.ErrMessage(_CLASS_NAME & ": New")
            End If
        End Sub

        ''' <summary>
        ''' ChordPoint and FarChordPoint are set only after the dimension has been added and opened.
        ''' If StartTransaction fails they stay unset and ErrorCode is TransactionError.
        ''' </summary>
        Public Sub New(ByVal ChordPoint As Point3d, ByVal FarChordPoint As Point3d, Optional ByVal IsPaperSpace As Boolean = False)
            MyBase.New()
            _transaction = False
            Dim Err As Integer

            ' Open current drawing database.
            Call Me.StartTransaction(IsPaperSpace, Err)
            If Err = SolneviaSystemError.NoError Then
                Me.ChordPoint = ChordPoint
                Me.FarChordPoint = FarChordPoint
                _errorCode = SolneviaSystemError.NoError
                SolneviaMessage.AcadDebugMessage(_CLASS_NAME & ": New")
            Else
                _errorCode = SolneviaSystemError.TransactionError
                SolneviaMessage.ErrMessage(_CLASS_NAME & ": New")
            End If
        End Sub

#End Region

#Region "Dispose"

        ''' <summary>
        ''' Disposes an open transaction without committing, then disposes the entity. On Error
        ''' Resume Next keeps the reset going if disposing _tr raises, and ErrorCode ends as
        ''' NoError.
        ''' </summary>
        Public Sub SolneviaDispose()
            On Error Resume Next
            If _transaction Then
                _tr.Dispose()
            End If
            _id = Nothing
            _ent = Nothing
            _transaction = False
            _errorCode = SolneviaSystemError.NoError
            Me.Dispose()
        End Sub

#End Region

#Region "ErrorCode"
        Public ReadOnly Property ErrorCode() As Integer
            Get
                ErrorCode = _errorCode
            End Get
        End Property

#End Region

#Region "Transaction"
        ''' <summary>
        ''' The style is applied before AddEntity, so the dimension enters the drawing already
        ''' carrying the current dimension style and its Annotative setting. The record's ObjectId
        ''' and Annotative flag are read after the helper commits.
        ''' </summary>
        Private Sub StartTransaction(Optional ByVal IsPaperSpace As Boolean = False, Optional ByRef Err As Integer = SolneviaSystemError.NoFoundError)
            Dim ErrorCode As Integer
            Dim myDimStyleTableRecord As DimStyleTableRecord
            Dim SolneviaDimStyleTableRecord As SolneviaDatabasServicesNonGraphical.SolneviaDimStyleTableRecord

            Try
                ' Set dimension style scale to drawing annotation scale setting
                SolneviaDimStyleTableRecord = New SolneviaDatabasServicesNonGraphical.SolneviaDimStyleTableRecord
                myDimStyleTableRecord = SolneviaDimStyleTableRecord.GetCurrentDimStyleTableRecord
                SolneviaDimStyleTableRecord.Commit()
                Me.DimensionStyle = myDimStyleTableRecord.ObjectId
                Me.Annotative = myDimStyleTableRecord.Annotative
                ' Add New Object to Transaction Manager
                _id = SolneviaTransactionManager.AddEntity(Me, IsPaperSpace, ErrorCode)
                ' _transaction becomes True only when the add and the write open both succeed; on
                ' failure, Commit and SolneviaDispose have nothing to close.
                If ErrorCode = SolneviaSystemError.NoError Then
                    _tr = _tm.StartTransaction
                    _ent = CType(_tr.GetObject(_id, OpenMode.ForWrite, True), Entity)
                    _transaction = True
                    Err = SolneviaSystemError.NoError
                Else
                    Err = SolneviaSystemError.TransactionError
                    SolneviaMessage.ErrMessage(_CLASS_NAME & ": StartTransaction.err001")
                End If
            Catch ae As Autodesk.AutoCAD.Runtime.Exception
                Err = SolneviaSystemError.RuntimeError
                SolneviaMessage.ErrMessage(ae, _CLASS_NAME & ": StartTransaction")
            Catch ex As System.Exception
                Err = SolneviaSystemError.GeneralError
                SolneviaMessage.ErrMessage(_CLASS_NAME & ": StartTransaction")
            Finally
            End Try
        End Sub

        ''' <summary>
        ''' Skipped when no transaction is open, leaving Err as the caller passed it. Both exception
        ''' kinds map to TransactionError. Finally disposes the transaction and clears the flag
        ''' whether or not Commit succeeded, so ErrorCode then matches Err.
        ''' </summary>
        Public Sub Commit(Optional ByRef Err As Integer = SolneviaSystemError.NoFoundError)
            If _transaction Then
                Try
                    _tr.Commit()
                    Err = SolneviaSystemError.NoError
                    SolneviaMessage.AcadDebugMessage(_CLASS_NAME & ": Commit")
                Catch ae As Autodesk.AutoCAD.Runtime.Exception
                    Err = SolneviaSystemError.TransactionError
                    SolneviaMessage.ErrMessage(ae, _CLASS_NAME & ": Commit")
                Catch ex As System.Exception
                    Err = SolneviaSystemError.TransactionError
                    SolneviaMessage.ErrMessage(_CLASS_NAME & ": Commit")
                Finally
                    _tr.Dispose()
                    _transaction = False
                    _errorCode = Err
                End Try
            End If
        End Sub

#End Region

#Region "Entity Property"

        ''' <summary>
        ''' Each setter acts through Me.ObjectId, which exists only once the constructor has added
        ''' the dimension. Each layer or linetype helper is committed and then disposed by Using.
        ''' </summary>
        Public WriteOnly Property UseLayer() As String
            Set(ByVal Value As String)
                Using myLayer As SolneviaDatabasServicesNonGraphical.SolneviaLayerTableRecord = New SolneviaDatabasServicesNonGraphical.SolneviaLayerTableRecord
                    myLayer.SetLayer(Me.ObjectId, Value)
                    myLayer.Commit()
                End Using
            End Set
        End Property

        Public WriteOnly Property UseLinetype() As String
            Set(ByVal Value As String)
                Using myLinetype As SolneviaDatabasServicesNonGraphical.SolneviaLinetypeTableRecord = New SolneviaDatabasServicesNonGraphical.SolneviaLinetypeTableRecord
                    myLinetype.SetLinetype(Me.ObjectId, Value)
                    myLinetype.Commit()
                End Using
            End Set
        End Property

        Public WriteOnly Property UseACIColor() As Short
            Set(ByVal Value As Short)
                ' SetACIColor and SetRGBColor write their result straight into _errorCode by
                ' reference, so ErrorCode shows the last colour outcome.
                Call SolneviaColors.SolneviaColor.SetACIColor(Me.ObjectId, Value, _errorCode)
            End Set
        End Property

        Public WriteOnly Property UseRGBColor() As String
            Set(ByVal RGBColor As String)
                Call SolneviaColors.SolneviaColor.SetRGBColor(Me.ObjectId, RGBColor, _errorCode)
            End Set
        End Property

#End Region

#Region "Entity Function and sub"

        ''' <summary>
        ''' Copies the diameter dimension Id onto this instance with CopyFrom and erases the
        ''' original, in a transaction of its own that is committed here. Any other object type
        ''' leaves everything unchanged and Err as passed, though the transaction still commits.
        ''' </summary>
        Public Sub Edit(ByVal Id As ObjectId, Optional ByRef Err As Integer = SolneviaSystemError.NoFoundError)
            Dim myTransaction As Transaction
            Dim dbObject As DBObject
            Dim myDbObject As DiametricDimension

            Try
                myTransaction = _tm.StartTransaction
                Try
                    dbObject = myTransaction.GetObject(Id, OpenMode.ForWrite, True)
                    If TypeOf dbObject Is DiametricDimension Then
                        myDbObject = DirectCast(dbObject, DiametricDimension)
                        Me.CopyFrom(myDbObject)
                        dbObject.Erase()
                        Err = SolneviaSystemError.NoError
                    End If
                    myTransaction.Commit()
                Finally
                    If Not myTransaction Is Nothing Then
                        myTransaction.Dispose()
                    End If
                End Try
            Catch ae As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ae, _CLASS_NAME & ": Edit")
                Err = SolneviaSystemError.RuntimeError
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage(_CLASS_NAME & ": Edit")
                Err = SolneviaSystemError.GeneralError
            End Try
        End Sub

#End Region

    End Class
End Namespace
