' Wraps an AutoCAD circle so that constructing it also places it in model or paper space of the
' working drawing and opens a transaction on it, which stays open until Commit or SolneviaDispose
' closes it. Every constructor goes through StartTransaction, and its outcome lands in the shared
' _errorCode read through ErrorCode, as do the outcomes of Commit and the colour setters. Edit and
' Offset each run their own short transaction to copy another circle, or an offset of one, onto
' this instance and then erase the source of the copy. Option Compare Text makes the space-name
' tests below case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports IxveNia.SolneviaEditorInput

Namespace SolneviaDatabasServicesGraphical

    ''' <summary>
    ''' A circle that adds itself to the current drawing when constructed and keeps a transaction
    ''' open on itself until Commit or SolneviaDispose. ErrorCode reports the outcome of the last
    ''' constructor, Commit or colour setter.
    ''' </summary>
    Public Class SolneviaCircle
        Inherits Circle
        Private Const _CLASS_NAME = "SolneviaCircle"

        ''' <summary>
        ''' Read once per instance, because field initializers run before each constructor body, so
        ''' _tm and every transaction this instance starts belong to the drawing that was current at
        ''' construction.
        ''' </summary>
        Private _db As Database = HostApplicationServices.WorkingDatabase
        Private _tm As TransactionManager = _db.TransactionManager
        Private _tr As Transaction = Nothing
        Private _id As ObjectId = Nothing
        Private _ent As Entity = Nothing

        ''' <summary>
        ''' True only while _tr is open; Commit and SolneviaDispose test it, so _tr is disposed at
        ''' most once through them.
        ''' </summary>
        Private _transaction As Boolean = False
        ''' <summary>
        ''' Starts as NoFoundError and is overwritten on every constructor path, then by Commit and
        ''' by UseACIColor or UseRGBColor.
        ''' </summary>
        Private _errorCode As Integer = SolneviaSystemError.NoFoundError

#Region "Constructors"
        ''' <summary>
        ''' Creates an empty circle in model space by default, or in paper space when IsPaperSpace
        ''' is True; the caller sets the geometry while the transaction is open.
        ''' </summary>
        Public Sub New(Optional ByVal IsPaperSpace As Boolean = False)
            _transaction = False
            Dim Err As Integer

            ' Open current drawing database.
            Call Me.StartTransaction(IsPaperSpace, Err)
            If Err = SolneviaSystemError.NoError Then
                _errorCode = SolneviaSystemError.NoError
                SolneviaMessage.AcadDebugMessage("SolneviaCircle: New.scc001")
            Else
                _errorCode = SolneviaSystemError.TransactionError
                SolneviaMessage.ErrMessage("SolneviaCircle: New.err001")
            End If
        End Sub

        ''' <summary>
        ''' Places the new circle in the same space as the object BaseObjectID; only the space is
        ''' taken from that object, not its geometry. If the space cannot be read, StartTransaction
        ''' is never called, nothing is added and ErrorCode is NoFoundError.
        ''' </summary>
        Public Sub New(ByVal BaseObjectID As ObjectId)
            Dim IsPaperSpace As Boolean
            Dim Err As Integer
            Dim SpaceName As String

            _transaction = False
            Err = SolneviaSystemError.NoError
            IsPaperSpace = False
            SpaceName = SolneviaTransactionManager.GetObjectSpaceName(BaseObjectID, Err)
            If Err = SolneviaSystemError.NoError Then
                ' With Option Compare Text these comparisons ignore case. A name that matches
                ' neither space leaves IsPaperSpace False, so the circle goes to model space.
                If SpaceName = BlockTableRecord.ModelSpace Then
                    IsPaperSpace = False
                ElseIf SpaceName = BlockTableRecord.PaperSpace Then
                    IsPaperSpace = True
                End If
                Call Me.StartTransaction(IsPaperSpace, Err)
                If Err = SolneviaSystemError.NoError Then
                    _errorCode = SolneviaSystemError.NoError
                    SolneviaMessage.AcadDebugMessage("SolneviaCircle: New.scc001")
                Else
                    _errorCode = SolneviaSystemError.TransactionError
                    SolneviaMessage.ErrMessage("SolneviaCircle: New.err001")
                End If
            Else
                _errorCode = SolneviaSystemError.NoFoundError
                SolneviaMessage.ErrMessage("SolneviaCircle: New.err002 spaceName not find")
            End If
        End Sub

        ''' <summary>
        ''' Example: Radius 2.5 sets centre, normal and radius and gives NoError; Radius 0 or -1
        ''' leaves the geometry unset and gives TransactionError.
        ''' </summary>
        Public Sub New(ByVal Center As Point3d, ByVal Normal As Vector3d, ByVal Radius As Double, Optional ByVal IsPaperSpace As Boolean = False)
            Dim Err As Integer

            _transaction = False
            Call Me.StartTransaction(IsPaperSpace, Err)
            If Err = SolneviaSystemError.NoError Then
                ' The check runs after StartTransaction, so a rejected radius still leaves the
                ' circle added and its transaction open until Commit or SolneviaDispose ends it.
                If Radius <= 0# Then
                    _errorCode = SolneviaSystemError.TransactionError
                    SolneviaMessage.ErrMessage("SolneviaCircle: " & My.Resources.SOLNEVIA_MSG_RADIUS_LESS_ZERO)
                Else
                    Me.Center = Center
                    Me.Normal = Normal
                    Me.Radius = Radius
                    _errorCode = SolneviaSystemError.NoError
                    SolneviaMessage.AcadDebugMessage("SolneviaCircle: New.scc001")
                End If
            Else
                _errorCode = SolneviaSystemError.TransactionError
                SolneviaMessage.ErrMessage("SolneviaCircle: New.err001")
            End If
        End Sub
#End Region

#Region "Dispose"

        ''' <summary>
        ''' Can be called whether or not Commit ran: it disposes an open transaction without
        ''' committing, resets the state and then disposes the entity itself. On Error Resume Next
        ''' lets the reset and Me.Dispose run even if disposing _tr raises.
        ''' </summary>
        Public Sub SolneviaDispose()
            On Error Resume Next
            If _transaction Then
                _tr.Dispose()
            End If
            _id = Nothing
            _ent = Nothing
            _transaction = False
            ' ErrorCode reads NoError after this, whatever failed before.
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
        ''' The circle is handed to SolneviaTransactionManager.AddEntity first and only then opened
        ''' for write in a new transaction. _transaction becomes True only when both steps succeed,
        ''' so on failure Commit and SolneviaDispose have nothing to close. Err is set on every
        ''' path.
        ''' </summary>
        Private Sub StartTransaction(Optional ByVal IsPaperSpace As Boolean = False, Optional ByRef Err As Integer = SolneviaSystemError.NoFoundError)
            Dim ErrorCode As Integer

            Try
                _id = SolneviaTransactionManager.AddEntity(Me, IsPaperSpace, ErrorCode)
                If ErrorCode = SolneviaSystemError.NoError Then
                    _tr = _tm.StartTransaction
                    ' Passing True for openErased lets GetObject return the object even if it is
                    ' erased.
                    _ent = CType(_tr.GetObject(_id, OpenMode.ForWrite, True), Entity)
                    _transaction = True
                    Err = SolneviaSystemError.NoError
                Else
                    Err = SolneviaSystemError.TransactionError
                    SolneviaMessage.ErrMessage("SolneviaCircle: StartTransaction.err001")
                End If
            Catch ae As Autodesk.AutoCAD.Runtime.Exception
                Err = SolneviaSystemError.RuntimeError
                SolneviaMessage.ErrMessage(ae, "SolneviaCircle: StartTransaction.err002")
            Catch ex As System.Exception
                Err = SolneviaSystemError.GeneralError
                SolneviaMessage.ErrMessage("SolneviaCircle: StartTransaction.err003")
            Finally
            End Try
        End Sub

        ''' <summary>
        ''' Does nothing when no transaction is open, for example after a failed constructor or a
        ''' second call. In that case Err keeps the caller's value and ErrorCode is unchanged.
        ''' </summary>
        Public Sub Commit(Optional ByRef Err As Integer = SolneviaSystemError.NoFoundError)
            If _transaction Then
                Try
                    _tr.Commit()
                    Err = SolneviaSystemError.NoError
                Catch ae As Autodesk.AutoCAD.Runtime.Exception
                    Err = SolneviaSystemError.RuntimeError
                    SolneviaMessage.ErrMessage(ae, "SolneviaCircle: Commit.err001")
                Catch ex As System.Exception
                    Err = SolneviaSystemError.GeneralError
                    SolneviaMessage.ErrMessage("SolneviaCircle: Commit.err002")
                Finally
                    ' Finally runs whether or not Commit threw, so the transaction is always
                    ' disposed and cannot be committed twice; ErrorCode then mirrors Err.
                    _tr.Dispose()
                    _transaction = False
                    _errorCode = Err
                End Try
            End If
        End Sub


#End Region

#Region "Entity Property"

        ''' <summary>
        ''' Each setter acts through Me.ObjectId, which is set only once the circle has been added
        ''' to a database. The helper record is committed and then disposed by Using.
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
                ' The helper writes its result into _errorCode by reference, so ErrorCode reports
                ' the outcome of the last colour set.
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
        ''' Copies the properties of the circle Id onto this instance with CopyFrom and erases that
        ''' circle, all in a separate transaction committed here. If Id is not a circle, nothing
        ''' changes, the transaction still commits and Err keeps the caller's value.
        ''' </summary>
        Public Sub Edit(ByVal Id As ObjectId, Optional ByRef Err As Integer = SolneviaSystemError.NoFoundError)
            Dim myTransaction As Transaction
            Dim dbObject As DBObject
            Dim myDbObject As Circle

            Try
                myTransaction = _tm.StartTransaction
                Try
                    dbObject = myTransaction.GetObject(Id, OpenMode.ForWrite, True)
                    If TypeOf dbObject Is Circle Then
                        myDbObject = DirectCast(dbObject, Circle)
                        Me.CopyFrom(myDbObject)
                        dbObject.Erase()
                        Err = SolneviaSystemError.NoError
                    End If
                    myTransaction.Commit()
                Finally
                    ' This inner Finally disposes the transaction even when GetObject, CopyFrom or
                    ' Erase throws; the outer handlers then report the error.
                    If Not myTransaction Is Nothing Then
                        myTransaction.Dispose()
                    End If
                End Try
            Catch ae As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ae, "SolneviaCircle: Edit.err001")
                Err = SolneviaSystemError.RuntimeError
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("SolneviaCircle: Edit.err002")
                Err = SolneviaSystemError.GeneralError
            End Try
        End Sub

        ''' <summary>
        ''' Builds an offset of the circle BaseObjectId at distance OffsetDist and adds it to the
        ''' same space as the base. It then copies the offset's properties onto this instance and
        ''' erases the added offset entity, leaving the base circle in place. Everything runs in one
        ''' transaction, which is committed even on the not-a-circle branch.
        ''' </summary>
        Public Sub Offset(ByVal BaseObjectId As ObjectId, ByVal OffsetDist As Double, Optional ByRef Err As Integer = SolneviaSystemError.NoFoundError)
            ' Start the transaction
            Dim myTransaction As Transaction
            Dim dbObject As DBObject
            Dim myCircle As Circle
            Dim myDbObjectCollection As DBObjectCollection
            Dim myEntity As Entity
            Dim IsNewEntityPaperSpace As Boolean
            Dim ErrorCode As Integer
            Dim SpaceName As String
            Dim myNewObjectId As ObjectId
            Dim myNewEnt As Circle
            Dim intErr As Integer

            Try
                myTransaction = _tm.StartTransaction()
                Try
                    ' Open the base object as DBObject for write
                    dbObject = myTransaction.GetObject(BaseObjectId, OpenMode.ForWrite, True)
                    ' Check is circle
                    If TypeOf dbObject Is Circle Then
                        myCircle = DirectCast(dbObject, Circle)
                        myDbObjectCollection = myCircle.GetOffsetCurves(OffsetDist)
                        ' Only the first curve returned by GetOffsetCurves is used.
                        myEntity = DirectCast(myDbObjectCollection.Item(0), Entity)
                        ' 取得物件所在空間為Paperspace or Modelspace
                        ErrorCode = 0
                        IsNewEntityPaperSpace = False
                        ' If the space cannot be read, no entity is added, nothing is copied and
                        ' Err keeps the caller's value, but the transaction is still committed.
                        SpaceName = SolneviaTransactionManager.GetObjectSpaceName(BaseObjectId, ErrorCode)
                        If ErrorCode = SolneviaSystemError.NoError Then
                            ' BaseObjectId is in Modelspace or Paperspace
                            If SpaceName = BlockTableRecord.ModelSpace Then
                                IsNewEntityPaperSpace = False
                            ElseIf SpaceName = BlockTableRecord.PaperSpace Then
                                IsNewEntityPaperSpace = True
                            End If
                            intErr = 0
                            myNewObjectId = SolneviaTransactionManager.AddEntity(myEntity, IsNewEntityPaperSpace, intErr)
                            If intErr = 0 Then
                                ' DirectCast throws InvalidCastException if the offset curve is
                                ' not a Circle, and the outer handler turns that into
                                ' GeneralError.
                                myNewEnt = DirectCast(myEntity, Circle)
                                Me.CopyFrom(myNewEnt)
                                myEntity.Erase()
                                Err = SolneviaSystemError.NoError
                            Else
                                SolneviaMessage.ErrMessage("SolneviaCircle: Offset.err001 Space is not found.")
                                Err = SolneviaSystemError.NoFoundError
                            End If
                        End If
                    Else
                        ' not circle
                        SolneviaMessage.ErrMessage("SolneviaCircle: Offset.err002 Entity is not Circle.")
                        Err = SolneviaSystemError.NoFoundError
                    End If
                    ' commit the transaction
                    myTransaction.Commit()
                Finally
                    If Not myTransaction Is Nothing Then
                        myTransaction.Dispose()
                    End If
                End Try
            Catch ae As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ae, "SolneviaCircle: Offset.err003")
                Err = SolneviaSystemError.RuntimeError
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("SolneviaCircle: Offset.err004")
                Err = SolneviaSystemError.GeneralError
            End Try
        End Sub
#End Region

    End Class
End Namespace
