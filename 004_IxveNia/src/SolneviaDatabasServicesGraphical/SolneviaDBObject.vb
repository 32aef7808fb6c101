' Wraps two AutoCAD entity types, a Line and an MLeader, so that each instance places itself in
' model or paper space of the working database as it is built and then stays open for write until
' the caller ends the work. Each constructor calls the private StartTransaction, which first adds
' the entity through SolneviaTransactionManager.AddEntity and then opens it in a transaction held
' in instance fields. Commit or SolneviaDispose must follow to close that transaction. Property
' setters and the Edit, Offset and SetContents methods each run their own short transaction or
' hand off to layer, linetype and color helpers keyed by ObjectId. Status comes back as integer
' codes through the ErrorCode property or ByRef Err parameters rather than as exceptions, and
' Option Compare Text makes the space-name checks case-insensitive.
Option Compare Text

Imports IxveNia.SolneviaEditorInput.SolneviaMessage
Imports IxveNia.SolneviaDatabasServicesNonGraphical
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Namespace SolneviaDatabasServicesGraphical


    ''' <summary>
    ''' A Line that adds itself to model or paper space when constructed and stays open for write in
    ''' a transaction owned by the instance until Commit or SolneviaDispose. Each step reports a
    ''' numeric status through ErrorCode or a ByRef Err.
    ''' </summary>
    Public Class SolneviaLine
        Inherits Line

        ''' <summary>
        ''' Value will only be updated, when you construct the instance,
        ''' or invope the EditorNameSpace
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ErrorCode() As Integer
            Get
                ' Holds the last status. It is set by the constructors and Commit, reset to
                ' NotExecuted by SolneviaDispose, and overwritten by UseACIColor and UseRGBColor,
                ' which pass it ByRef.
                Return _errorCode
            End Get
        End Property

#Region " Constructor and Destructor "
        ''' <summary>
        ''' Adds an empty Line to the chosen space and leaves StartPoint and EndPoint for the caller
        ''' to set while the transaction is still open.
        ''' </summary>
        Sub New(Optional ByVal IsPaperSpace As Boolean = False)
            MyBase.New()
            ' ErrorCode starts as NotExecuted and is replaced by OK or OnStartTransaction once
            ' StartTransaction reports back through Err.
            _errorCode = ErrorCodeType.SolneviaErrNotExecuted

            ' The flag must be False before StartTransaction runs, because Commit and
            ' SolneviaDispose touch _tr only when it is True.
            _transaction = False
            Dim Err As Integer

            ' StartTransaction adds Me to the database before it opens the transaction. A
            ' transaction may therefore be open even when a later step fails, so callers should
            ' always end with Commit or SolneviaDispose.
            StartTransaction(IsPaperSpace, Err)
            ' Any failure from StartTransaction becomes SolneviaErrOnStartTransaction here,
            ' whether it was an AutoCAD exception, another .NET exception or a failed add, so the
            ' finer code is visible only in the logged message.
            If Err = ErrorCodeType.SolneviaErrOK Then
                _errorCode = ErrorCodeType.SolneviaErrOK
                AcadDebugMessage(_CLASS_NAME & ": New.scc001")
            Else
                _errorCode = ErrorCodeType.SolneviaErrOnStartTransaction
                ErrMessage(_CLASS_NAME & ": New.err001")
            End If

        End Sub

        ''' <summary>
        ''' JIgging typ constructor
        ''' </summary>
        ''' <param name="BaseObjectID"></param>
        ''' <remarks></remarks>
        Sub New(ByVal BaseObjectID As ObjectId)
            ' Builds an empty Line in the same space as an existing object. The id is used only to
            ' find that space, and none of the object's geometry or properties are copied.
            MyBase.New()
            _errorCode = ErrorCodeType.SolneviaErrNotExecuted

            _transaction = False


            '/// find paper or model space

            Dim Err As Integer = ErrorCodeType.SolneviaErrOK
            ' Defaults to model space. A space name that matches neither constant leaves this
            ' False, so the new Line still goes to model space.
            Dim IsPaperSpace As Boolean = False

            ' Err is passed ByRef and set by the lookup. Only SolneviaErrOK lets the constructor
            ' go on to add the Line.
            Dim spaceName As String = SolneviaTransactionManager.GetObjectSpaceName(BaseObjectID, Err)

            Dim newErr As Integer
            If Err = ErrorCodeType.SolneviaErrOK Then

                ' Option Compare Text makes this comparison case-insensitive, so a name that
                ' differs from the constant only in letter case still matches.
                If spaceName = BlockTableRecord.ModelSpace Then
                    IsPaperSpace = False

                ElseIf spaceName = BlockTableRecord.PaperSpace Then
                    IsPaperSpace = True
                End If

                '/// Constructor
                StartTransaction(IsPaperSpace, newErr)
                If newErr = ErrorCodeType.SolneviaErrOK Then
                    _errorCode = ErrorCodeType.SolneviaErrOK
                    AcadDebugMessage(_CLASS_NAME & ": New.scc001")
                Else
                    _errorCode = ErrorCodeType.SolneviaErrOnStartTransaction
                    ErrMessage(_CLASS_NAME & ": New.err001")
                End If
            Else
                ' A failed lookup keeps NotExecuted rather than OnStartTransaction, which sets
                ' this case apart from a failed add. No entity is added and no transaction is
                ' opened.
                _errorCode = ErrorCodeType.SolneviaErrNotExecuted
                ErrMessage(_CLASS_NAME & ": New.err002 spaceName not find")
            End If

        End Sub

        Sub New(ByVal StartPoint As Autodesk.AutoCAD.Geometry.Point3d, ByVal EndPoint As Autodesk.AutoCAD.Geometry.Point3d, Optional ByVal IsPaperSpace As Boolean = False)
            MyBase.New()
            _errorCode = ErrorCodeType.SolneviaErrNotExecuted

            _transaction = False
            Dim Err As Integer

            StartTransaction(IsPaperSpace, Err)
            ' IsEqualTo below compares within the global geometric tolerance, so two points closer
            ' together than that tolerance count as the same position.
            If Err = SolneviaErrOK Then
                '/// Same point designated error
                If StartPoint.IsEqualTo(EndPoint) Then
                    ' Equal points report SolneviaErrOnStartTransaction, the same code as a failed
                    ' start, so ErrorCode alone cannot tell the two apart.
                    _errorCode = ErrorCodeType.SolneviaErrOnStartTransaction
                    ErrMessage(_CLASS_NAME & ": " & My.Resources.SOLNEVIA_MSG_SAME_POSITION)
                    ' Leaving here skips setting the points, but the Line already added by
                    ' StartTransaction stays in the database with its transaction open, so the
                    ' caller still has to call Commit or SolneviaDispose.
                    Exit Sub
                End If

                ' The parameters share their names with the inherited properties, and the Me
                ' qualifier is what selects the property on the left side.
                Me.StartPoint = StartPoint
                Me.EndPoint = EndPoint

                _errorCode = ErrorCodeType.SolneviaErrOK
                AcadDebugMessage(_CLASS_NAME & ": New.scc001")
            Else
                _errorCode = ErrorCodeType.SolneviaErrOnStartTransaction
                ErrMessage(_CLASS_NAME & ": New.err001")
            End If

        End Sub

        ''' <summary>
        ''' Disposing a transaction that was never committed aborts it, so calling this instead of
        ''' Commit discards what was changed within that transaction.
        ''' </summary>
        Sub SolneviaDispose()
            ' Resume Next lets the later steps run even if disposing _tr throws, so the fields are
            ' still reset and MyBase.Dispose is still reached.
            On Error Resume Next
            ' End open transactions
            If _transaction Then
                _tr.Dispose()
            End If

            ' Empty the variables.
            _id = Nothing
            _ent = Nothing
            _transaction = False
            ' After this, ErrorCode reads NotExecuted again, the same value it held before
            ' construction finished.
            _errorCode = ErrorCodeType.SolneviaErrNotExecuted

            '/// Basis class call
            MyBase.Dispose()
        End Sub

#End Region

#Region "Start and End Transaction"

        ''' <summary>
        ''' Common start transaction process.
        ''' </summary>
        Private Sub StartTransaction(Optional ByVal IsPaperSpace As Boolean = False, _
                                     Optional ByRef Err As Integer = ErrorCodeType.SolneviaErrNotExecuted)

            ' addErr receives AddEntity's status. Only OK leads to opening the transaction, so _tr
            ' and _ent stay Nothing when the add fails.
            Dim addErr As Integer
            Try
                ' Me is added before the transaction starts, and GetObject then reopens it by the
                ' returned _id. The True argument lets that open succeed even if the object is
                ' erased.
                _id = SolneviaTransactionManager.AddEntity(Me, IsPaperSpace, addErr)

                If addErr = SolneviaErrOK Then
                    ' Start transaction
                    _tr = _tm.StartTransaction()

                    ' open entity in permission that you can get readed and writing
                    _ent = DirectCast(_tr.GetObject(_id, OpenMode.ForWrite, True), Entity)

                    ' transaction status start
                    _transaction = True
                    Err = SolneviaErrOK
                Else
                    Err = SolneviaErrOnStartTransaction

                    ErrMessage(_CLASS_NAME & ": StartTransaction.err001")
                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' The AutoCAD runtime exception derives from System.Exception, so it must be
                ' caught first or this handler would never be reached.
                Err = SolneviaErrAutocad
                ErrMessage(ex, _CLASS_NAME & ": StartTransaction.err002")
            Catch ex As System.Exception
                Err = SolneviaErrOtherNet
                ErrMessage(_CLASS_NAME & ": StartTransaction.err003")
            Finally

            End Try
        End Sub

        ''' <summary>
        ''' Common commit execuation and end Transaction process
        ''' </summary>
        ''' <param name="Err"></param>
        ''' <remarks></remarks>
        Public Sub Commit(Optional ByRef Err As Integer = ErrorCodeType.SolneviaErrNotExecuted)
            ' End open transactions or exception occured
            If _transaction Then
                ' This runs only while _transaction is True, so a second Commit, or a Commit after
                ' a failed start, does nothing and leaves Err at the caller's value.
                Try
                    _tr.Commit()

                    ' commit of transaction is complete
                    Err = ErrorCodeType.SolneviaErrOK

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = ErrorCodeType.SolneviaErrAutocad
                    ErrMessage(ex, _CLASS_NAME & ": Commit.err001")
                Catch ex As System.Exception
                    Err = ErrorCodeType.SolneviaErrOtherNet
                    ErrMessage(_CLASS_NAME & ": Commit.err002")
                Finally
                    ' The Finally disposes _tr and clears the flag whatever the outcome, so a
                    ' failed commit still ends the transaction and later calls become no-ops.
                    ' ErrorCode then mirrors Err.
                    _tr.Dispose()
                    _transaction = False
                    _errorCode = Err
                End Try
            End If
        End Sub
#End Region

#Region " Accuracy Locally Properies "
        ''' <summary>
        ''' Use layer name in setteng summary layer
        ''' </summary>
        ''' <remarks></remarks>
        Public WriteOnly Property UseLayer() As String
            Set(ByVal value As String)
                ' The layer is applied through a separate helper keyed by Me.ObjectId, so the
                ' instance must already be in the database. The status arguments are constants
                ' passed to ByRef parameters, which VB turns into temporary copies, so the
                ' helper's status is not kept and ErrorCode does not change.
                Using _table As New SolneviaLayerTableRecord
                    _table.SetLayer(Me.ObjectId, value, ErrorCodeType.SolneviaErrNotExecuted)
                    _table.Commit(ErrorCodeType.SolneviaErrNotExecuted)
                End Using
            End Set
        End Property

        ''' <summary>
        ''' Use linetype in setteng summary linetype
        ''' </summary>
        ''' <remarks></remarks>
        Public WriteOnly Property UseLinetype() As String
            Set(ByVal value As String)
                ' Follows the same pattern as UseLayer but uses the linetype helper, and its
                ' statuses are likewise not kept.
                Using _table As New SolneviaLinetypeTableRecord
                    _table.SetLinetype(Me.ObjectId, value, ErrorCodeType.SolneviaErrNotExecuted)
                    _table.Commit(ErrorCodeType.SolneviaErrNotExecuted)
                End Using
            End Set
        End Property

        ''' <summary>
        ''' ACI based="False: dxf 62 GroupCode"
        ''' </summary>
        ''' <remarks></remarks>
        Public WriteOnly Property UseACIColor() As Short
            Set(ByVal value As Short)
                ' Me._errorCode is passed ByRef, so the helper's status replaces ErrorCode
                ' directly, including any earlier failure code.
                SolneviaColors.SolneviaColor.SetACIColor(Me.ObjectId, value, Me._errorCode)
            End Set
        End Property

        ''' <summary>
        ''' RGB based="True: dxf 420 GroupCode"
        ''' </summary>
        ''' <remarks></remarks>
        Public WriteOnly Property UseRGBColor() As String
            Set(ByVal value As String)
                ' Works like UseACIColor, except that the value is a string passed as is to
                ' SetRGBColor, which decides what format it accepts.
                SolneviaColors.SolneviaColor.SetRGBColor(Me.ObjectId, value, Me._errorCode)
            End Set
        End Property

#End Region

#Region " Accuracy Edit functions "
        ''' <summary>
        ''' Data edit
        ''' </summary>
        ''' <param name="Id"></param>
        ''' <param name="Err"></param>
        ''' <remarks></remarks>
        Public Sub Edit(ByVal Id As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                        Optional ByRef Err As Integer = ErrorCodeType.SolneviaErrNotExecuted)

            ' Makes this instance a copy of another Line and removes that Line. CopyFrom takes its
            ' properties into Me, and the source is then erased in the same transaction.
            Try
                Dim _originalObject As Line
                ' These _tr and _ent locals shadow the instance fields of the same names, so this
                ' short transaction is separate from the constructor's and leaves it untouched.
                Using _tr As Transaction = _tm.StartTransaction()
                    Dim _ent As DBObject = _tr.GetObject(Id, OpenMode.ForWrite, True)
                    ' When Id is not a Line, nothing is copied or erased, Err keeps the caller's
                    ' value, and the transaction is still committed.
                    If TypeOf _ent Is Line Then
                        _originalObject = DirectCast(_ent, Line)
                        MyBase.CopyFrom(_originalObject)
                        _ent.Erase()
                        ' Edit reports literal values: 0 on success, 32 for an AutoCAD runtime
                        ' exception and 64 for any other exception. Other methods use the named
                        ' codes instead.
                        Err = 0
                    End If
                    _tr.Commit()
                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMessage(ex, _CLASS_NAME & ": Edit.err001")
                Err = 32
            Catch ex As System.Exception
                ErrMessage(_CLASS_NAME & ": Edit.err002")
                Err = 64
            End Try

        End Sub

        ''' <summary>
        ''' Gives this instance the geometry of a parallel copy of another Line. The copy comes from
        ''' GetOffsetCurves, is added to the source's space, is copied into Me by CopyFrom and is
        ''' then erased. The source is opened for write but not changed.
        ''' </summary>
        Public Sub Offset(ByVal BaseObjectId As ObjectId, _
                          ByVal OffsetDist As Double, _
                          Optional ByRef Err As Integer = ErrorCodeType.SolneviaErrNotExecuted)

            Try
                Using tr As Transaction = _tm.StartTransaction()
                    Dim obj As DBObject = tr.GetObject(BaseObjectId, OpenMode.ForWrite, True)
                    If TypeOf obj Is Line Then
                        Dim original As Line = DirectCast(obj, Line)
                        Dim offsetCurves As DBObjectCollection = original.GetOffsetCurves(OffsetDist)
                        Dim offsetObj As Entity = offsetCurves(0)

                        Dim i As Integer = ErrorCodeType.SolneviaErrOK
                        Dim isPaperSpace As Boolean = False
                        ' The space lookup reports through its own status i. When it fails, the
                        ' inner block is skipped without setting Err, so the caller's value
                        ' survives even though the transaction still commits.
                        Dim spaceName As String = SolneviaTransactionManager.GetObjectSpaceName(BaseObjectId, i)
                        If i = SolneviaErrOK Then

                            If spaceName = BlockTableRecord.ModelSpace Then
                                isPaperSpace = False

                            ElseIf spaceName = BlockTableRecord.PaperSpace Then
                                isPaperSpace = True
                            End If

                            Dim addErr As Integer = ErrorCodeType.SolneviaErrOK
                            ' The offset curve is added to the source's space, found by the same
                            ' name checks as the second constructor, before it is erased below.
                            Dim ObjectId As ObjectId = SolneviaTransactionManager.AddEntity(offsetObj, isPaperSpace, addErr)

                            If addErr = SolneviaErrOK Then
                                Dim Berufs As Line = DirectCast(offsetObj, Line)
                                MyBase.CopyFrom(Berufs)
                                ' Erasing right after CopyFrom leaves the offset geometry only on
                                ' Me, while the temporary Line remains in the database as an
                                ' erased object.
                                offsetObj.Erase()
                                Err = ErrorCodeType.SolneviaErrOK
                            Else
                                ErrMessage(_CLASS_NAME & ": Offset.err001 Space is not found.")
                                Err = ErrorCodeType.SolneviaErrNotExecuted
                            End If
                        End If

                    Else
                        ErrMessage(_CLASS_NAME & ": Offset.err002 Entity is not Line.")
                        Err = ErrorCodeType.SolneviaErrNotExecuted
                    End If
                    ' Commit is reached on every path that does not throw, including the
                    ' not-a-Line branch, so the source's write-open always ends through a normal
                    ' commit.
                    tr.Commit()
                End Using

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMessage(ex, _CLASS_NAME & ": Offset.err003")
                Err = SolneviaErrAutocad
            Catch ex As System.Exception
                ErrMessage(_CLASS_NAME & ": Offset.err004")
                Err = SolneviaErrOtherNet
            End Try
        End Sub

#End Region

#Region "Declarations"
        ''' <summary>
        ''' Field initializers run at construction right after MyBase.New, so _db is the working
        ''' database at that moment. _tm, and with it Edit, Offset and the constructor's
        ''' transaction, keep using that database even if the working database changes later.
        ''' </summary>
        Private _db As Database = HostApplicationServices.WorkingDatabase
        Private _tm As TransactionManager = _db.TransactionManager
        ''' <summary>
        ''' Only StartTransaction fills _tr, _id and _ent, and _transaction tells Commit and
        ''' SolneviaDispose whether _tr holds an open transaction.
        ''' </summary>
        Private _tr As Transaction = Nothing
        Private _id As ObjectId = Nothing
        Private _ent As Entity = Nothing
        Private _transaction As Boolean = False
        Private _errorCode As Integer
        Private Const _CLASS_NAME As String = "SolneviaLine"
#End Region


    End Class

    ''' <summary>
    ''' An MLeader that adds itself to model or paper space when constructed. Its transaction and
    ''' status handling work the same way as in SolneviaLine.
    ''' </summary>
    Public Class SolneviaMLeader
        Inherits MLeader

        Public ReadOnly Property ErrorCode() As Integer
            Get
                Return _errorCode
            End Get
        End Property

#Region " Constructor and Destructor "
        ''' <summary>
        ''' Adds an MLeader with no leader lines or text. Its status handling matches SolneviaLine's
        ''' first constructor.
        ''' </summary>
        Sub New(Optional ByVal IsPaperSpace As Boolean = False)
            MyBase.New()
            _errorCode = SolneviaErrNotExecuted

            _transaction = False
            Dim Err As Integer

            StartTransaction(IsPaperSpace, Err)
            If Err = ErrorCodeType.SolneviaErrOK Then
                _errorCode = SolneviaErrOK
                AcadDebugMessage(_CLASS_NAME & ": New")
            Else
                _errorCode = ErrorCodeType.SolneviaErrOnStartTransaction
                ErrMessage(_CLASS_NAME & ": New")
            End If
        End Sub

        Sub New(ByVal StartPoint As Autodesk.AutoCAD.Geometry.Point3d, _
                ByVal EndPoint As Autodesk.AutoCAD.Geometry.Point3d, _
                ByVal TextPosition As Autodesk.AutoCAD.Geometry.Point3d, _
                ByVal Contents As String, _
                Optional ByVal IsPaperSpace As Boolean = False)

            ' After the entity is added and opened, the leader is built in order: a leader
            ' cluster, then a leader line starting at StartPoint, then vertices at EndPoint and
            ' TextPosition. The drawn line therefore runs from StartPoint through EndPoint to
            ' TextPosition.
            MyBase.New()
            Me._errorCode = SolneviaErrNotExecuted

            Me._transaction = False
            Dim Err As Integer

            StartTransaction(IsPaperSpace, Err)
            If Err = SolneviaErrOK Then


                Me.AddLeader()

                Me.AddLeaderLine(StartPoint)
                ' Line index 0 refers to the leader line just added, which is the first one on
                ' this new MLeader.
                Me.AddLastVertex(0, EndPoint)
                Me.AddLastVertex(0, TextPosition)

                ' Len treats Nothing as length zero, so both Nothing and an empty string skip
                ' creating the MText and leave the leader without text.
                If Len(Contents) > 0 Then
                    Using leaderText As New MText()
                        leaderText.Contents = Contents
                        leaderText.Location = TextPosition
                        ' SetDatabaseDefaults gives the MText the database's current settings
                        ' before it is attached to the leader.
                        leaderText.SetDatabaseDefaults()
                        Me.MText = leaderText
                    End Using
                End If
                ' The MLeader's own database defaults are applied after its geometry and text are
                ' set, and TextAngleType is then fixed to InsertAngle.
                Me.SetDatabaseDefaults()
                Me.TextAngleType = TextAngleType.InsertAngle

                Me._errorCode = SolneviaErrOK
                AcadDebugMessage(_CLASS_NAME & ": New")
            Else
                Me._errorCode = SolneviaErrOnStartTransaction
                ErrMessage(_CLASS_NAME & ": New")
            End If
        End Sub

        ''' <summary>
        ''' Clean-up works as in SolneviaLine.SolneviaDispose: an open transaction is disposed
        ''' without commit, the fields are cleared and ErrorCode returns to NotExecuted.
        ''' </summary>
        Sub SolneviaDispose()
            On Error Resume Next
            ' End open transactions
            If _transaction Then
                _tr.Dispose()
            End If

            ' Empty the variables.
            _id = Nothing
            _ent = Nothing
            _transaction = False
            _errorCode = SolneviaErrNotExecuted

            '/// Basis class call
            MyBase.Dispose()
        End Sub

#End Region


#Region "Start and End Transaction"

        ''' <summary>
        ''' Common start transaction process.
        ''' </summary>
        Private Sub StartTransaction(Optional ByVal IsPaperSpace As Boolean = False, _
                                     Optional ByRef Err As Integer = SolneviaErrNotExecuted)

            ' Works as in SolneviaLine: the MLeader is added first and then reopened for write,
            ' with erased objects allowed, inside a transaction kept in _tr.
            Dim addErr As Integer
            Try
                _id = SolneviaTransactionManager.AddEntity(Me, IsPaperSpace, addErr)

                If addErr = SolneviaErrOK Then
                    ' Start transaction
                    _tr = _tm.StartTransaction()

                    ' open entity in permission that you can get readed and writing
                    _ent = DirectCast(_tr.GetObject(_id, OpenMode.ForWrite, True), Entity)

                    ' transaction status start
                    _transaction = True
                    Err = SolneviaErrOK
                Else
                    Err = SolneviaErrOnStartTransaction
                    ErrMessage(_CLASS_NAME & ": StartTransaction.err001")
                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Err = SolneviaErrAutocad
                ErrMessage(ex, _CLASS_NAME & ": StartTransaction")

            Catch ex As System.Exception
                Err = SolneviaErrOtherNet
                ErrMessage(_CLASS_NAME & ": StartTransaction")

            Finally

            End Try
        End Sub

        ''' <summary>
        ''' Common commit execuation and end Transaction process
        ''' </summary>
        ''' <param name="Err"></param>
        ''' <remarks></remarks>
        Public Sub Commit(Optional ByRef Err As Integer = SolneviaErrNotExecuted)
            ' End open transactions or exception occured
            If _transaction Then
                ' This runs only while _transaction is True. The Finally below disposes _tr and
                ' copies Err into ErrorCode whatever the outcome.
                Try
                    _tr.Commit()

                    ' commit of transaction is complete
                    Err = SolneviaErrOK
                    AcadDebugMessage(_CLASS_NAME & ": Commit")

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' Both exception types report SolneviaErrOnStartTransaction here, whereas
                    ' SolneviaLine.Commit uses SolneviaErrAutocad and SolneviaErrOtherNet.
                    Err = SolneviaErrOnStartTransaction
                    ErrMessage(ex, _CLASS_NAME & ": Commit")
                Catch ex As System.Exception
                    Err = SolneviaErrOnStartTransaction
                    ErrMessage(_CLASS_NAME & ": Commit")
                Finally
                    _tr.Dispose()
                    _transaction = False
                    _errorCode = Err
                End Try
            End If
        End Sub
#End Region


#Region " Accuracy Locally Properies "
        ''' <summary>
        ''' Use layer name in setteng summary layer
        ''' </summary>
        ''' <remarks></remarks>
        Public WriteOnly Property UseLayer() As String
            Set(ByVal value As String)
                ' As in SolneviaLine, the layer helper's status goes into a temporary copy of the
                ' constant and is not kept.
                Using _table As New SolneviaLayerTableRecord
                    _table.SetLayer(Me.ObjectId, value, ErrorCodeType.SolneviaErrNotExecuted)
                    _table.Commit(ErrorCodeType.SolneviaErrNotExecuted)
                End Using
            End Set
        End Property

        ''' <summary>
        ''' Use linetype in setteng summary linetype
        ''' </summary>
        ''' <remarks></remarks>
        Public WriteOnly Property UseLinetype() As String
            Set(ByVal value As String)
                Using _table As New SolneviaLinetypeTableRecord
                    _table.SetLinetype(Me.ObjectId, value, ErrorCodeType.SolneviaErrNotExecuted)
                    _table.Commit(ErrorCodeType.SolneviaErrNotExecuted)
                End Using
            End Set
        End Property

        ''' <summary>
        ''' ACI based="False: dxf 62 GroupCode"
        ''' </summary>
        ''' <remarks></remarks>
        Public WriteOnly Property UseACIColor() As Short
            Set(ByVal value As Short)
                ' The color helper writes its status straight into _errorCode through the ByRef
                ' argument.
                SolneviaColors.SolneviaColor.SetACIColor(Me.ObjectId, value, Me._errorCode)

            End Set
        End Property

        ''' <summary>
        ''' RGB based="True: dxf 420 GroupCode"
        ''' </summary>
        ''' <remarks></remarks>
        Public WriteOnly Property UseRGBColor() As String
            Set(ByVal value As String)
                SolneviaColors.SolneviaColor.SetRGBColor(Me.ObjectId, value, Me._errorCode)
            End Set
        End Property

#End Region


#Region " Accuracy Edit functions "
        ''' <summary>
        ''' Data edit
        ''' </summary>
        ''' <param name="Id"></param>
        ''' <param name="Err"></param>
        ''' <remarks></remarks>
        Public Sub Edit(ByVal Id As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                        Optional ByRef Err As Integer = SolneviaErrNotExecuted)

            ' Works like SolneviaLine.Edit but for MLeader sources. It returns the same literal
            ' results, 0, 32 and 64, and an Id that is not an MLeader likewise leaves Err
            ' untouched.
            Try
                Dim _originalObject As MLeader = Nothing
                Using _tr As Transaction = _tm.StartTransaction()
                    Dim _ent As DBObject = _tr.GetObject(Id, OpenMode.ForWrite, True)
                    If TypeOf _ent Is MLeader Then
                        _originalObject = DirectCast(_ent, MLeader)
                        MyBase.CopyFrom(_originalObject)
                        _ent.Erase()
                        Err = 0
                    End If
                    _tr.Commit()
                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMessage(ex, _CLASS_NAME & ": Edit")
                Err = 32
            Catch ex As System.Exception
                ErrMessage(_CLASS_NAME & ": Edit")
                Err = 64
            End Try


        End Sub

        ''' <summary>
        ''' Because it is Shared, this works on any MLeader by id without an instance, and it opens
        ''' its own transaction on the current working database rather than on an instance's _db.
        ''' </summary>
        Public Shared Sub SetContents(ByVal ID As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                                      ByVal Contents As String, Optional ByRef Err As Integer = SolneviaErrNotExecuted)
            ' The length check sits outside the Try, so only non-empty text reaches the
            ' transaction, and an empty string reports NotExecuted.
            If Contents.Length > 0 Then
                Try
                    Dim _currentDB As Database = HostApplicationServices.WorkingDatabase
                    Dim _tm As TransactionManager = _currentDB.TransactionManager
                    Dim _originalObject As MLeader

                    Using tr As Transaction = _tm.StartTransaction
                        Dim _ent As DBObject = tr.GetObject(ID, OpenMode.ForWrite, True)

                        If TypeOf _ent Is MLeader Then
                            _originalObject = CType(_ent, MLeader)
                            ' The changed MText is assigned back through the MText property so the
                            ' leader takes the new text, and Using disposes the fetched MText
                            ' afterwards.
                            Using leaderText As MText = _originalObject.MText
                                leaderText.Contents = Contents
                                _originalObject.MText = leaderText
                            End Using

                            Err = SolneviaErrOK
                        End If

                        ' When ID is not an MLeader, the transaction commits with no change and
                        ' Err keeps the caller's value.
                        tr.Commit()
                    End Using

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ErrMessage(ex, _CLASS_NAME & ": SetContents")
                    Err = SolneviaErrAutocad
                Catch ex As System.Exception
                    ErrMessage(_CLASS_NAME & ": SetContents")
                    Err = SolneviaErrOtherNet
                End Try
            Else
                ErrMessage(_CLASS_NAME & ": SetContents (Contents is empty.")
                Err = SolneviaErrNotExecuted
            End If


        End Sub

#End Region


#Region "Declarations"
        ''' <summary>
        ''' As in SolneviaLine, the working database is captured when the instance is created.
        ''' </summary>
        Private _db As Database = HostApplicationServices.WorkingDatabase
        Private _tm As TransactionManager = _db.TransactionManager
        ''' <summary>
        ''' Only StartTransaction sets _tr, _id and _ent, and _transaction guards each use of _tr in
        ''' Commit and SolneviaDispose.
        ''' </summary>
        Private _tr As Transaction = Nothing
        Private _id As ObjectId = Nothing
        Private _idMtext As ObjectId = Nothing
        Private _ent As Entity = Nothing
        Private _transaction As Boolean = False
        Private _errorCode As Integer
        Private Const _CLASS_NAME As String = "SolneviaMLeader"
#End Region

    End Class

End Namespace
