' Wraps an AutoCAD Arc that adds itself to the working database's model or paper space as soon as
' it is constructed. It then keeps a write transaction on the arc open so the caller can set
' geometry and properties. Each constructor calls StartTransaction and records the outcome in
' ErrorCode. The caller then calls Commit to save the changes, or SolneviaDispose to drop the
' transaction and the object. Edit and Offset use their own short transactions to copy another
' arc's data, or an offset of it, onto this arc through CopyFrom. The layer, linetype and colour
' setters work through Me.ObjectId, so the arc must already have been added.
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
    Public Class SolneviaArc
        Inherits Arc
        'Vars
        Private Const _CLASS_NAME As String = "SolneviaArc"
        Private _db As Database
        Private _tm As TransactionManager
        ''' <summary>
        ''' _tr is the long-lived transaction opened by StartTransaction. _transaction is True only
        ''' while that transaction is open, and Commit and SolneviaDispose check it so the
        ''' transaction is disposed only once.
        ''' </summary>
        Private _tr As Transaction
        Private _id As ObjectId
        Private _ent As Entity
        Private _transaction As Boolean
        ''' <summary>
        ''' _errorCode starts as ERR_GENERIC and is replaced by each constructor, by Commit and by
        ''' the colour setters. SolneviaDispose sets it back to ERR_GENERIC.
        ''' </summary>
        Private _errorCode As Int32

        'Constructor/Destructor
        Public Sub New(Optional ByVal IsPaperSpace As Boolean = False)
            MyBase.New()
            _db = HostApplicationServices.WorkingDatabase
            _tm = _db.TransactionManager
            _tr = Nothing
            _id = Nothing
            _ent = Nothing
            _transaction = False
            _errorCode = ERR_GENERIC

            _transaction = False
            Dim Err As Int32
            ' The arc is added to the database here, so even an arc with default geometry is
            ' already in the drawing when the constructor returns.
            StartTransaction(IsPaperSpace, Err)
            If Err = ERR_NOERR Then
                _errorCode = ERR_NOERR
                SolneviaMessage.AcadDebugMessage(_CLASS_NAME & ": New." & SCC001)
            Else
                _errorCode = ERR_TRANSACTION_FAIL
                SolneviaMessage.ErrMessage(_CLASS_NAME & ": New." & ERR001)
            End If
        End Sub

        Public Sub New(ByVal BaseObjectID As ObjectId)
            MyBase.New()

            _db = HostApplicationServices.WorkingDatabase
            _tm = _db.TransactionManager
            _tr = Nothing
            _id = Nothing
            _ent = Nothing
            _transaction = False
            _errorCode = ERR_GENERIC

            _transaction = False
            Dim Err As Int32 = ERR_NOERR
            Dim isPaperSpace As Boolean = False
            ' The new arc goes to the same space as BaseObjectID, but only the space is taken from
            ' it, not its geometry. A name that is neither ModelSpace nor PaperSpace leaves
            ' isPaperSpace False, so the arc goes to model space.
            Dim spaceName As String = SolneviaTransactionManager.GetObjectSpaceName(BaseObjectID, Err)
            If Err = ERR_NOERR Then
                If spaceName = BlockTableRecord.ModelSpace Then
                    isPaperSpace = False
                ElseIf spaceName = BlockTableRecord.PaperSpace Then
                    isPaperSpace = True
                End If
                Dim ErrSpace As Int32
                StartTransaction(isPaperSpace, ErrSpace)
                If ErrSpace = ERR_NOERR Then
                    _errorCode = ERR_NOERR
                    SolneviaMessage.AcadDebugMessage(_CLASS_NAME & ": New." & SCC001)
                Else
                    _errorCode = ERR_TRANSACTION_FAIL
                    SolneviaMessage.ErrMessage(_CLASS_NAME & ": New." & ERR001)
                End If
            Else
                ' When the space lookup fails, no transaction is started and the arc is not added
                ' to the database, so a later Commit does nothing.
                _errorCode = ERR_GENERIC
                SolneviaMessage.ErrMessage(_CLASS_NAME & ": New." & ERR002 & " spaceName not find")
            End If

        End Sub

        Public Sub New(ByVal Center As Point3d, ByVal Normal As Vector3d, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, Optional ByVal IsPaperSpace As Boolean = False)
            MyBase.New()
            _db = HostApplicationServices.WorkingDatabase
            _tm = _db.TransactionManager
            _tr = Nothing
            _id = Nothing
            _ent = Nothing
            _transaction = False
            _errorCode = ERR_GENERIC

            _transaction = False
            Dim Err As Int32
            ' The arc is added before its geometry is set, so the values below are assigned to an
            ' entity that is already in the database.
            StartTransaction(IsPaperSpace, Err)
            If Err = ERR_NOERR Then
                ' A zero or negative radius is reported in ErrorCode, and the arc keeps the default
                ' geometry it was added with.
                If Radius <= 0.0 Then
                    _errorCode = ERR_TRANSACTION_FAIL
                    SolneviaMessage.ErrMessage(_CLASS_NAME & ": " & My.Resources.SOLNEVIA_MSG_RADIUS_LESS_ZERO)
                Else
                    Me.Center = Center
                    Me.Normal = Normal
                    Me.Radius = Radius
                    Me.StartAngle = StartAngle
                    Me.EndAngle = EndAngle
                    _errorCode = ERR_NOERR
                    SolneviaMessage.AcadDebugMessage(_CLASS_NAME & ": New." & SCC001)
                End If
            Else
                _errorCode = ERR_TRANSACTION_FAIL
                SolneviaMessage.ErrMessage(_CLASS_NAME & ": New." & ERR001)
            End If

        End Sub

        Public Sub SolneviaDispose()
            ' On Error Resume Next lets every reset step run even if disposing the transaction
            ' throws. The transaction is disposed here only if Commit has not already done so, and
            ' disposing it without a commit discards the changes made through it.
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
                ' AddEntity puts Me into model or paper space and returns its ObjectId. A separate
                ' transaction is opened only after that succeeds. If AddEntity fails, no
                ' transaction exists and _transaction stays False.
                _id = SolneviaTransactionManager.AddEntity(Me, IsPaperSpace, newErr)
                If newErr = ERR_NOERR Then
                    _tr = _tm.StartTransaction()
                    ' Passing True opens the record even if it is erased. The transaction and _ent
                    ' stay open after this method returns, until Commit or SolneviaDispose.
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

        ''' <summary>
        ''' With no open transaction, for example after a failed constructor or a second Commit,
        ''' this does nothing and leaves Err as passed in. Otherwise the Finally always disposes the
        ''' transaction and copies the result into ErrorCode, so a failed commit still closes it.
        ''' </summary>
        Public Sub Commit(Optional ByRef Err As Int32 = ERR_GENERIC)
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
                ' The layer helper commits its own work, and the Using block disposes it
                ' afterwards. This setter leaves ErrorCode unchanged, unlike the colour setters,
                ' which write their result straight into _errorCode.
                Using alayertblrec As New SolneviaLayerTableRecord
                    alayertblrec.SetLayer(Me.ObjectId, value)
                    alayertblrec.Commit()
                End Using
            End Set
        End Property

        Public WriteOnly Property UseLinetype() As String
            Set(ByVal value As String)
                ' Works the same way as UseLayer, through the linetype table helper.
                Using linetblrec As New SolneviaLinetypeTableRecord
                    linetblrec.SetLinetype(Me.ObjectId, value)
                    linetblrec.Commit()
                End Using
            End Set
        End Property

        Public WriteOnly Property UseACIColor() As Int16
            Set(ByVal value As Int16)
                ' _errorCode is passed by reference, so the colour helper's result becomes this
                ' object's ErrorCode.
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
            ' Edit uses its own transaction, separate from _tr. When Id is an Arc, its data is
            ' copied onto this arc and the source is then erased, both inside trAux. When Id is
            ' not an Arc, nothing changes, Err keeps the caller's value, and the empty transaction
            ' is still committed. If an exception is thrown before Commit, trAux is disposed
            ' uncommitted, which discards the erase.
            Try
                Dim Arco As Arc
                Using trAux As Transaction = _tm.StartTransaction
                    Dim obj As DBObject = trAux.GetObject(Id, OpenMode.ForWrite, True)
                    'checking if object selected is already created
                    If TypeOf obj Is Arc Then
                        'Get the Arco just to point the properties
                        Arco = CType(obj, Arc)
                        'Updating Entity with the Arco everywhere
                        Me.CopyFrom(Arco)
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

        Public Sub Offset(ByVal BaseObjectId As ObjectId, ByVal OffsetDist As Double, Optional ByRef Err As Int32 = ERR_GENERIC)
            ' The base arc is only read. Its offset curve is added to the base arc's space, copied
            ' onto this arc with CopyFrom and then erased. The net effect is that this arc takes
            ' the offset geometry while the base arc stays unchanged.
            Try
                Dim newArco As Arc
                Dim newDBObj As Arc
                Using trAux As Transaction = _tm.StartTransaction
                    Dim obj As DBObject = trAux.GetObject(BaseObjectId, OpenMode.ForWrite, True)
                    'checking if object selected is already created
                    If TypeOf obj Is Arc Then
                        'Get the Arco just to point the properties
                        newArco = CType(obj, Arc)

                        Dim curveCollection As DBObjectCollection = newArco.GetOffsetCurves(OffsetDist)

                        ' Only the first curve from GetOffsetCurves is used. The later cast to Arc
                        ' expects that curve to be an arc, and a failed cast is reported by the
                        ' System.Exception handler.
                        Dim entNewOffset As Entity = CType(curveCollection.Item(0), Entity)

                        'Adding to modelspace or psp (if there are any object in the psp).
                        Dim Err2 As Int32 = ERR_NOERR
                        Dim spaceId As ObjectId
                        ' Space selection works as in the ObjectId constructor, so an unrecognised
                        ' name falls back to model space. If the lookup itself fails, nothing is
                        ' added and Err keeps the caller's value.
                        Dim spaceName As String = SolneviaTransactionManager.GetObjectSpaceName(BaseObjectId, Err2)
                        If Err2 = ERR_NOERR Then
                            Dim isPaperSpace As Boolean = False
                            If spaceName = BlockTableRecord.ModelSpace Then
                                isPaperSpace = False
                            ElseIf spaceName = BlockTableRecord.PaperSpace Then
                                isPaperSpace = True
                            End If
                            Dim ErrSpace As Int32 = ERR_NOERR
                            spaceId = SolneviaTransactionManager.AddEntity(entNewOffset, isPaperSpace, ErrSpace)
                            If ErrSpace = ERR_NOERR Then
                                'Updating Entity with the Arco everywhere
                                newDBObj = CType(entNewOffset, Arc)
                                Me.CopyFrom(newDBObj)
                                'Erasing the new offset entity
                                entNewOffset.Erase()
                                Err = ERR_NOERR
                            Else
                                SolneviaMessage.ErrMessage(_CLASS_NAME & ": Offset." & ERR001 & " Space is not found.")
                                Err = ERR_GENERIC
                            End If
                        End If

                    Else
                        SolneviaMessage.ErrMessage(_CLASS_NAME & ": Offset." & ERR002 & " Entity is not Arc.")
                        Err = ERR_GENERIC
                    End If
                    ' Commit runs on every path that did not throw, including the path where the
                    ' entity is not an Arc.
                    trAux.Commit()
                End Using

            Catch exc As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(exc, _CLASS_NAME & ": Offset." & ERR003)
                Err = ERR_AUTOCAD
            Catch exc As System.Exception
                SolneviaMessage.ErrMessage(_CLASS_NAME & ": Offset." & ERR004)
                Err = 64
            End Try
        End Sub

    End Class
End Namespace
