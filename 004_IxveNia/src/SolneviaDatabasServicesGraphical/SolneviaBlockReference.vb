' Wraps an AutoCAD block reference that adds itself to the working database when constructed and
' keeps a transaction open on itself until Commit or SolneviaDispose ends it. Between those calls,
' the layer, linetype and color setters act on the entity through its ObjectId, and Edit pulls the
' properties of another block reference into this one. Shared helpers open their own short read
' transactions on the working database to fetch, name, test or collect block references. Most
' routines report an integer code: 0 on success, 4 when the add fails, 16 for an object of the
' wrong kind, 32 for an AutoCAD runtime exception and 64 for any other exception.
Option Compare Text

#Region "Imports"

Imports IxveNia.SolneviaEditorInput
Imports IxveNia.SolneviaEditorInput.SolneviaMessage
Imports IxveNia.SolneviaDatabasServicesNonGraphical
Imports IxveNia.SolneviaColors
Imports IxveNia.SolneviaTransactionManager

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry


#End Region

Namespace SolneviaDatabasServicesGraphical

    ''' <summary>
    ''' Inherits BlockReference so the instance itself is the entity added to the database; each
    ''' instance has to end with Commit or SolneviaDispose, otherwise its transaction stays open.
    ''' </summary>
    Public Class SolneviaBlockReference
        Inherits BlockReference

        Private Const _CLASS_NAME As String = "SolneviaBlockReference"

#Region "Constructors and destructors"

        ''' <summary>
        ''' IsPaperSpace is passed to the add step to choose the target space. Any failure in
        ''' StartTransaction becomes code 4 here: for example, an AutoCAD exception in AddEntity
        ''' gives Err 32 inside StartTransaction, and the constructor still stores 4 in ErrorCode.
        ''' </summary>
        Public Sub New(ByVal Position As Point3d, ByVal BlockTableRecord As ObjectId, Optional ByVal IsPaperSpace As Boolean = False)
            MyBase.New(Position, BlockTableRecord)

            ' Cleared before the transaction starts, so Commit and SolneviaDispose touch _tr only
            ' after StartTransaction has opened it.
            _transaction = False
            Dim ErrorCode As Integer
            ' Field initializers have already run, so the entity is added to the working database
            ' captured at construction, and a transaction stays open on it until Commit or
            ' SolneviaDispose.
            StartTransaction(IsPaperSpace, ErrorCode)

            If ErrorCode = 0 Then
                Me.Position = Position
                Me.BlockTableRecord = BlockTableRecord

                _ErrorCode = 0

                AcadDebugMessage("SolneviaBlockReference: New.scc001")
            Else
                _ErrorCode = 4

                ErrMessage("SolneviaBlockReference: New.err001")
            End If
        End Sub

        ''' <summary>
        ''' Ends the object without committing: an open transaction is disposed, which in AutoCAD
        ''' aborts its changes. The cached id and entity are dropped, and ErrorCode goes back to 1,
        ''' its starting value. On Error Resume Next lets each later step run even if an earlier one
        ''' throws.
        ''' </summary>
        Public Sub SolneviaDispose()
            On Error Resume Next
            If _transaction = True Then _tr.Dispose()
            _id = Nothing
            _ent = Nothing
            _transaction = False
            _ErrorCode = 1
            MyBase.Dispose()
        End Sub

#End Region

#Region "Transaction"

        ''' <summary>
        ''' Captured when the instance is created, so every instance transaction, including the one
        ''' in Edit, runs against the database that was working at construction, even if another
        ''' document becomes current later.
        ''' </summary>
        Private _db As Database = HostApplicationServices.WorkingDatabase
        Private _tm As TransactionManager = _db.TransactionManager
        Private _tr As Transaction = Nothing
        ''' <summary>
        ''' _id is the ObjectId returned by AddEntity and _ent is that entity opened for write; both
        ''' are held while _transaction is True. _transaction is the only guard Commit and
        ''' SolneviaDispose check before using _tr.
        ''' </summary>
        Private _id As ObjectId = Nothing
        Private _ent As Entity = Nothing
        Private _transaction As Boolean = False

#End Region

#Region "ErrorCode Property"

        ''' <summary>
        ''' Starts at 1 and is overwritten by the constructor, Commit and SolneviaDispose; 1 is both
        ''' the value before any outcome is recorded and the value after disposal.
        ''' </summary>
        Private _ErrorCode As Integer = 1

        Public ReadOnly Property ErrorCode() As Integer
            Get
                Return _ErrorCode
            End Get
        End Property

#End Region

#Region "Transaction methods"

        '
        ' Temporally function for transaction.
        '
        ' begin of temporally code
        '
        Private Sub StartTransaction(Optional ByVal IsPaperSpace As Boolean = False, Optional ByRef Err As Integer = 1)
            ' Adds this entity to model or paper space first. Only if that succeeds does it start
            ' a transaction and open the new id for write, with erased objects allowed; if the add
            ' fails, no transaction exists and _transaction stays False. Every path sets Err to 0,
            ' 4, 32 or 64.
            Dim AddErr As Integer
            Try
                _id = SolneviaTransactionManager.AddEntity(Me, IsPaperSpace, AddErr)

                If AddErr = 0 Then
                    _tr = _tm.StartTransaction()
                    _ent = _tr.GetObject(_id, OpenMode.ForWrite, True)
                    _transaction = True
                    Err = 0
                Else
                    Err = 4

                    ErrMessage("SolneviaBlockReference: StartTransaction.err001")
                End If
            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                Err = 32

                ErrMessage(Ex, "SolneviaBlockReference: StartTransaction.err002")
            Catch
                Err = 64

                ErrMessage("SolneviaBlockReference: StartTransaction.err003")
            Finally
            End Try
        End Sub

        ''' <summary>
        ''' Does nothing when no transaction is open, and Err keeps its incoming value, so a second
        ''' call after a commit has no effect. Otherwise the Finally block disposes the transaction
        ''' and copies Err into ErrorCode whatever the outcome. For example, an AutoCAD exception
        ''' from _tr.Commit gives Err 32, the transaction is still disposed, and ErrorCode reads 32.
        ''' </summary>
        Public Sub Commit(Optional ByRef Err As Integer = 1)
            If _transaction = True Then
                Try
                    _tr.Commit()
                    Err = 0
                Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = 32

                    ErrMessage(Ex, "SolneviaBlockReference: Commit.err001")
                Catch
                    Err = 64

                    ErrMessage("SolneviaBlockReference: Commit.err002")
                Finally
                    _tr.Dispose()
                    _transaction = False
                    _ErrorCode = Err
                End Try
            End If
        End Sub
        '
        ' Temporally function for transaction.
        '
        ' end of temporally code
        '

#End Region

#Region "Methods and propertys for layer"

        ''' <summary>
        ''' Applies the layer through a short-lived SolneviaLayerTableRecord keyed by this entity's
        ''' ObjectId, so the entity must already be in the database, which the constructor arranges.
        ''' The helper is committed and then disposed by Using.
        ''' </summary>
        Public WriteOnly Property UseLayer() As String
            Set(ByVal value As String)
                Using Layer As New SolneviaLayerTableRecord
                    Layer.SetLayer(Me.ObjectId, value)
                    Layer.Commit()
                End Using
            End Set
        End Property

        ''' <summary>
        ''' Works the same way as UseLayer, through a short-lived linetype helper keyed by this
        ''' entity's ObjectId.
        ''' </summary>
        Public WriteOnly Property UseLinetype() As String
            Set(ByVal value As String)
                Using Linetype As New SolneviaLinetypeTableRecord
                    Linetype.SetLinetype(Me.ObjectId, value)
                    Linetype.Commit()
                End Using
            End Set
        End Property

#End Region

#Region "Methods and properties for colors"

        ''' <summary>
        ''' Colors are applied by ObjectId, like layer and linetype, so they too depend on the
        ''' entity having been added at construction; _ErrorCode is passed to the color helper with
        ''' the value.
        ''' </summary>
        Public WriteOnly Property UseACIColor() As Short
            Set(ByVal value As Short)
                SolneviaColor.SetACIColor(Me.ObjectId, value, _ErrorCode)
            End Set
        End Property

        Public WriteOnly Property UseRGBColor() As String
            Set(ByVal value As String)
                SolneviaColor.SetRGBColor(Me.ObjectId, value, _ErrorCode)
            End Set
        End Property

#End Region

#Region "Methods for text"

        ''' <summary>
        ''' Opens Id for write in a new transaction on the database captured at construction, with
        ''' erased objects allowed. If Id is a block reference, CopyFrom copies its properties into
        ''' this object and the source is then erased, so this object takes over its properties
        ''' while the original is removed. When Id is not a block reference, nothing is copied or
        ''' erased and Err keeps its incoming value, which defaults to 1.
        ''' </summary>
        Public Sub Edit(ByVal Id As ObjectId, Optional ByRef Err As Integer = 1)
            Try
                Using tr As Transaction = _tm.StartTransaction()
                    Dim bref As BlockReference
                    Dim ent As DBObject = tr.GetObject(Id, OpenMode.ForWrite, True)

                    If TypeOf ent Is BlockReference Then
                        bref = ent
                        MyBase.CopyFrom(bref)

                        ent.Erase()
                        Err = 0
                    End If
                    ' Committed in both branches, so the erase is kept; Using then disposes the
                    ' transaction.
                    tr.Commit()
                End Using
            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMessage(Ex, "SolneviaBlockReference: Edit.err001")
                Err = 32
            Catch
                ErrMessage("SolneviaBlockReference: Edit.err002")
                Err = 64
            End Try
        End Sub

#End Region

#Region "Shared Functions"

        ''' <summary>
        ''' Opens the id for read under a fresh transaction and returns a clone when it is a block
        ''' reference. Otherwise the result is Nothing with Err 16, or Nothing with Err 32 or 64
        ''' when an exception is raised.
        ''' </summary>
        Public Shared Function GetBlockReference(ByVal ObjectID As ObjectId, Optional ByRef Err As Integer = 1) As BlockReference
            Dim Value As BlockReference = Nothing
            Dim Db As Database = HostApplicationServices.WorkingDatabase
            Dim Tm As TransactionManager = Db.TransactionManager

            Try
                Using Tr As Transaction = Tm.StartTransaction()
                    ' TransactionManager.GetObject works through the top transaction, which here
                    ' is Tr.
                    Dim Ent As DBObject = Tm.GetObject(ObjectID, OpenMode.ForRead)

                    If TypeOf Ent Is BlockReference Then
                        Dim BlkRef As BlockReference = Ent
                        ' A copy is returned: the reference itself closes with this transaction.
                        Value = BlkRef.Clone()
                        Err = 0
                    Else
                        Err = 16
                    End If
                    Tr.Commit()
                End Using
            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMessage(Ex, "SolneviaBlockReference: GetBlockReference.err001")
                Err = 32
            Catch
                ErrMessage("SolneviaBlockReference: GetBlockReference.err002")
                Err = 64
            End Try
            Return Value
        End Function

        ''' <summary>
        ''' Returns the reference's own name, but for a dynamic block it returns the name of the
        ''' dynamic definition record instead. A dynamic reference can point to an anonymous variant
        ''' whose name differs from the definition's.
        ''' </summary>
        Public Shared Function GetBlockReferenceName(ByVal ObjectID As ObjectId, Optional ByRef Err As Integer = 1) As String
            Dim Value As String = Nothing
            Dim Db As Database = HostApplicationServices.WorkingDatabase
            Dim Tm As TransactionManager = Db.TransactionManager

            Try
                Using Tr As Transaction = Tm.StartTransaction()
                    Dim Ent As DBObject = Tm.GetObject(ObjectID, OpenMode.ForRead)

                    If TypeOf Ent Is BlockReference Then
                        Dim BlkRef As BlockReference = Ent
                        Value = BlkRef.Name

                        If BlkRef.IsDynamicBlock Then
                            Dim Bid As ObjectId = BlkRef.DynamicBlockTableRecord
                            Dim Btr As BlockTableRecord = Tr.GetObject(Bid, OpenMode.ForRead)

                            Value = Btr.Name
                        End If
                        Err = 0
                    Else
                        Err = 16
                    End If
                    Tr.Commit()
                End Using
            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMessage(Ex, "SolneviaBlockReference: GetBlockReferenceName.err001")
                Err = 32
            Catch
                ErrMessage("SolneviaBlockReference: GetBlockReferenceName.err002")
                Err = 64
            End Try
            Return Value
        End Function

        ''' <summary>
        ''' Walks every block table record and, for each dynamic definition, collects reference ids.
        ''' The arguments True, True to GetBlockReferenceIds ask for direct references only, with
        ''' validity forced.
        ''' </summary>
        Friend Shared Function GetAllDynamicBlockReferences(Optional ByRef Err As Integer = 1) As ObjectIdCollection
            Dim Value As ObjectIdCollection = Nothing
            Dim Db As Database = HostApplicationServices.WorkingDatabase
            Dim Tm As TransactionManager = Db.TransactionManager

            Try
                Using Tr As Transaction = Tm.StartTransaction()
                    Dim Bt As BlockTable = Tr.GetObject(Db.BlockTableId, OpenMode.ForRead)

                    Dim AllRef As New ObjectIdCollection

                    For Each Bid As ObjectId In Bt
                        Dim Btr As BlockTableRecord = Tr.GetObject(Bid, OpenMode.ForRead)

                        If Btr.IsDynamicBlock Then
                            ' References held by the definition record itself are gathered first,
                            ' then references to the anonymous variants of each dynamic definition.
                            Dim DirectRefs As ObjectIdCollection = Btr.GetBlockReferenceIds(True, True)
                            For Each DirectRef As ObjectId In DirectRefs
                                AllRef.Add(DirectRef)
                            Next DirectRef

                            Dim AnonActiveIds As ObjectIdCollection = Btr.GetAnonymousBlockIds()

                            For Each AnonId As ObjectId In AnonActiveIds
                                Dim AnonBtr As BlockTableRecord = Tr.GetObject(AnonId, OpenMode.ForRead)

                                Dim activeRefs As ObjectIdCollection = AnonBtr.GetBlockReferenceIds(True, True)
                                For Each activeBref As ObjectId In activeRefs
                                    AllRef.Add(activeBref)
                                Next activeBref
                            Next AnonId
                        End If
                    Next Bid

                    ' An empty result gives Nothing and Err 16 rather than an empty collection, so
                    ' callers have to test for Nothing before iterating.
                    If AllRef.Count > 0 Then
                        Value = AllRef
                        Err = 0
                    Else
                        Err = 16
                    End If
                    Tr.Commit()
                End Using
            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMessage(Ex, "SolneviaBlockReference: GetAllDynamicBlockReferences.err002")
                Err = 32
            Catch
                ErrMessage("SolneviaBlockReference: GetAllDynamicBlockReferences.err003")
                Err = 64
            End Try
            Return Value
        End Function

        ''' <summary>
        ''' Returns True only when the id opens as a block reference. Any other object gives False
        ''' with Err 16, and an exception while opening gives False with Err 32 or 64.
        ''' </summary>
        Friend Shared Function IsBlockReference(ByVal ID As ObjectId, Optional ByRef Err As Integer = 1) As Boolean
            Dim Value As Boolean = False
            Dim Db As Database = HostApplicationServices.WorkingDatabase
            Dim Tm As TransactionManager = Db.TransactionManager

            Try
                Using Tr As Transaction = Tm.StartTransaction()
                    Dim Ent As DBObject = Tm.GetObject(ID, OpenMode.ForRead)

                    If TypeOf Ent Is Autodesk.AutoCAD.DatabaseServices.BlockReference Then
                        Value = True
                        Err = 0
                    Else
                        Err = 16
                    End If
                    Tr.Commit()
                End Using
            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMessage(Ex, "SolneviaBlockReference: IsBlockReference.err001")
                Err = 32
            Catch
                ErrMessage("SolneviaBlockReference: IsBlockReference.err002")
                Err = 64
            End Try
            Return Value
        End Function

        ''' <summary>
        ''' A non-block object and a plain, non-dynamic block reference both give False with Err 16,
        ''' so Err alone cannot tell these two cases apart.
        ''' </summary>
        Friend Shared Function IsDynamicBlockReference(ByVal ObjectID As ObjectId, Optional ByRef Err As Integer = 1) As Boolean
            Dim Value As Boolean = False
            Dim Db As Database = HostApplicationServices.WorkingDatabase
            Dim Tm As TransactionManager = Db.TransactionManager

            Try
                Using Tr As Transaction = Tm.StartTransaction()
                    Dim Ent As DBObject = Tm.GetObject(ObjectID, OpenMode.ForRead)

                    If TypeOf Ent Is BlockReference Then
                        Dim Blkref As BlockReference = Ent

                        If Blkref.IsDynamicBlock Then
                            Value = True
                            Err = 0
                        Else
                            Err = 16
                        End If
                    Else
                        Err = 16
                    End If
                    Tr.Commit()
                End Using
            Catch Ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMessage(Ex, "SolneviaBlockReference: IsDynamicBlockReference.err001")
                Err = 32
            Catch
                ErrMessage("SolneviaBlockReference: IsDynamicBlockReference.err002")
                Err = 64
            End Try
            Return Value
        End Function

#End Region

    End Class

End Namespace
