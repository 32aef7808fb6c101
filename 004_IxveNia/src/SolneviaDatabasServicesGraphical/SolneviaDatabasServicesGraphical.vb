Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports IxveNia.SolneviaColors.SolneviaColor
Imports IxveNia.SolneviaDatabasServicesNonGraphical
Imports IxveNia.SolneviaEditorInput
Imports IxveNia.SolneviaEditorInput.SolneviaMessage

Namespace SolneviaDatabasServicesGraphical




    ''' <summary>
    ''' Contains methods, properties and functions working with the MText object based on class SolneviaMText.
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Is derived from AutoCAD MText class MText.
    ''' </remarks>
    ''' 
    Public Class SolneviaMText

        Inherits MText


#Region " MEMBERS "

        Private Const _CLASS_NAME As String = "SolneviaMText"


        ''' <summary>
        ''' The database is taken once, when the object is built. Every later transaction in this
        ''' class, including the one in Edit, runs on that database even if the working database
        ''' changes afterwards.
        ''' </summary>
        Private _db As Database = HostApplicationServices.WorkingDatabase
        Private _tm As TransactionManager = _db.TransactionManager
        Private _tr As Transaction = Nothing


        Private _id As ObjectId = Nothing
        Private _ent As Entity = Nothing
        Private _transaction As Boolean = False
        ''' <summary>
        ''' Starts at 1, meaning nothing has happened yet. The constructors set 0 or 4; Commit, the
        ''' colour setters and SolneviaDispose overwrite it later.
        ''' </summary>
        Private _errorCode As Integer = 1

#End Region


#Region " CONSTRUCTOR "

        ''' <summary>
        ''' Create new empty MText object with default values in ModelSpace or Layout, the Color, Layer and Linetype properties are set to ByLayer.
        ''' </summary>
        ''' 
        ''' <param name="IsPaperSpace">The MText object is added to the ModelSpace or PaperSpace.</param>
        ''' 
        Public Sub New(Optional ByVal IsPaperSpace As Boolean = False)

            _transaction = False

            ' Err starts at 0 here, but StartTransaction sets it on every path, so the test below
            ' reads its result and not this start value.
            Dim Err As Integer

            StartTransaction(IsPaperSpace, Err)
            ' The 4, 32 or 64 from StartTransaction are all reduced to 4 in ErrorCode, so
            ' ErrorCode cannot tell them apart.
            If Err = 0 Then
                '
                ' Success creating new MText object.
                '
                _errorCode = 0
                '
                AcadDebugMessage("SolneviaMText: New.scc001")
                '
            Else
                '
                ' Some error.
                '
                _errorCode = 4
                '
                ErrMessage("SolneviaMText: New.err001")
                Return
                '
            End If

        End Sub


        ''' <summary>
        ''' Create new MText object with default values in ModelSpace or Layout at the specified Location with the specified Contents, the Color, Layer and Linetype properties are set to ByLayer.
        ''' </summary>
        ''' 
        ''' <param name="Location">Specifies the Location of the MText object in WCS coordinates.</param>
        ''' <param name="Contents">Specifies the Contents of the MText object as a string.</param>
        ''' <param name="IsPaperSpace">The MText object is added to the ModelSpace or PaperSpace.</param>
        ''' 
        Public Sub New(ByVal Location As Point3d, _
                       ByVal Contents As String, _
                       Optional ByVal IsPaperSpace As Boolean = False)

            _transaction = False

            Dim Err As Integer

            StartTransaction(IsPaperSpace, Err)
            If Err = 0 Then
                '
                ' Success creation new MText object and ObjectId _id with new transaction.
                '
                Me.Location = Location
                ' Location and Contents are set only when StartTransaction reported 0; on failure
                ' the text keeps its default values.
                Me.Contents = Contents
                _errorCode = 0
                '
                AcadDebugMessage("SolneviaMText: New.scc101")
                '
            Else
                '
                ' Some error
                '
                _errorCode = 4
                '
                ErrMessage("SolneviaMText: New.err102")
                Return
                '
            End If

        End Sub

#End Region


#Region " DISPOSE "

        ''' <summary>
        ''' Closes SolneviaMText object, aborts active transaction and releases unmanaged resources and handles. Dispose method update errorCodeStatus
        ''' from 4 to 1.
        ''' </summary>
        ''' 
        Public Sub SolneviaDispose()

            '
            '-- Disposes transaction manager and release unmanaged resources and handles.
            '
            On Error Resume Next
            ' A transaction still open here was never committed, so disposing it aborts its
            ' changes. After Commit, _transaction is False and _tr is not disposed a second time.
            ' On Error Resume Next lets the remaining steps, including Me.Dispose, run even if
            ' this one fails.
            If _transaction Then _tr.Dispose()

            '
            '-- Release handles.
            '
            _id = Nothing      '(By Val)
            _ent = Nothing     '(By Ref)
            _transaction = False
            ' ErrorCode returns to 1 whatever the earlier outcome was, so read it before calling
            ' this.
            _errorCode = 1

            '
            '-- Closes  MText object and releases unmanaged resources and handles.
            '
            Me.Dispose()

        End Sub

#End Region


#Region " PROPERTYES "

        ''' <summary>
        ''' Reads code status for the SolneviaMText class methods.
        ''' </summary>
        ''' 
        ''' <returns>
        ''' 0 The object was successfully created.
        ''' 1 Nothing happens, default value.  
        ''' 4 Error handling the code in the method.
        ''' 16 Error handling the more critical code as CATCH in the methods, without return value.
        ''' 32 It may be recoverable.
        ''' 64 Could not be recovered.
        ''' </returns>
        ''' 
        Public ReadOnly Property ErrorCode As Integer
            Get
                ' Holds the outcome of the last constructor, Commit or colour setter. Edit,
                ' UseLayer and UseLinetype never change it, and SolneviaDispose resets it to 1.
                Return _errorCode
            End Get
        End Property

#End Region


#Region " METHODS "
        '
        '-- SolneviaMText transaction manager methods.
        '

        ''' <summary>
        ''' Starts an active transaction on the MText object.
        ''' </summary>
        ''' 
        ''' <param name="IsPaperSpace">True if the transaction is in the Layout, default False.</param>
        ''' <param name="Err">Returns error code SolneviaMText is created (0), otherwise error code (4, 32, 64) default 1.</param>
        ''' 
        ''' <remarks>
        ''' Starts the new AutoCAD transaction manager and gets the current TextStyleTableRecord for the document.
        ''' The MText objects adds to modelSpace or layout, based on the IsPaperSpace parameter.
        ''' </remarks>
        ''' 
        Private Sub StartTransaction(Optional ByVal IsPaperSpace As Boolean = False, _
                                     Optional ByRef Err As Integer = 1)

            Dim currentTextStyle As TextStyleTableRecord
            Dim useTextStyle As SolneviaTextStyleTableRecord
            Dim recID As Integer

            Try

                '
                '-- Starts the transaction.
                '
                _tr = _tm.StartTransaction()

                '
                '-- Get the current TextStyleTableRecord.
                '
                useTextStyle = New SolneviaTextStyleTableRecord
                ' The current text style is read before AddEntity, so the new text enters the
                ' drawing with that style and its annotative setting already applied.
                currentTextStyle = useTextStyle.GetCurrentTextStyleTableRecord()
                useTextStyle.Commit()   ' Commit and close TextStyleTableRecord.

                '
                '-- Assigns textStyle and its annotative property to MText object.
                '
                TextStyleId = currentTextStyle.ObjectId
                ' The text takes the annotative flag of its style, so an annotative style gives
                ' annotative text.
                Annotative = currentTextStyle.Annotative

                '
                '-- Adds a new MText object to the layout or modelspace.
                '
                _id = SolneviaTransactionManager.AddEntity(Me, IsPaperSpace, recID)   '(By Val)
                ' AddEntity reports success with 0 in recID; any other value is treated as a
                ' failed add and gives Err 4.
                If recID = 0 Then
                    '
                    '-- Gets the new object for write.
                    '
                    _ent = _tr.GetObject(_id, OpenMode.ForWrite, True)
                    ' _transaction becomes True only after the new entity is open for write in
                    ' _tr, with True allowing an erased object to be opened. Commit and
                    ' SolneviaDispose act on _tr only while this flag is set.
                    _transaction = True
                    Err = 0
                Else
                    '
                    ' The object was not added into ModelSpace or Layout.
                    ' Not created properly.
                    '
                    Err = 4
                    '
                    ErrMessage("SolneviaMText: StartTransaction.err001")
                    Return
                    '
                    '
                End If
                Return
                '
            Catch ex1 As Autodesk.AutoCAD.Runtime.Exception
                '
                ' Entity was not created properly.
                '
                Err = 32
                '
                ErrMessage(ex1, "SolneviaMText: StartTransaction.err002")
                ' An AutoCAD runtime exception gives 32 and any other exception 64; the
                ' constructor turns both into ErrorCode 4.
                Return
                '
            Catch ex2 As System.Exception
                '
                ' Critical error.
                '
                Err = 64
                '
                ErrMessage("SolneviaMText: StartTransaction.err003")
                Return
                '
            Finally
                '
                If Not _transaction AndAlso _tr IsNot Nothing Then
                    _tr.Dispose()
                    _tr = Nothing
                End If
            End Try

        End Sub


        ''' <summary>
        ''' End the active transaction.
        ''' </summary>
        ''' 
        ''' <param name="Err">Error code SolneviaMText is created (0), otherwise error code (4) default 1.</param>
        ''' 
        ''' <remarks>
        ''' This method the commit sets the transaction after making changes to the Database.
        ''' </remarks>
        ''' 
        Public Sub Commit(Optional ByRef Err As Integer = 1)

            ' Without an active transaction Commit does nothing: Err keeps the value passed in, 1
            ' if omitted, and ErrorCode is unchanged. A second Commit is therefore a no-op.
            If _transaction Then
                ' The Finally block runs even after the Returns in the Catch blocks, so _tr is
                ' disposed after every attempt. A failed commit aborts the changes, and ErrorCode
                ' takes Err: 0 on success, 4 for either exception type.
                Try
                    '
                    '-- Commits all changes made during the AutoCAD transaction.
                    '
                    _tr.Commit()
                    Err = 0
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = 4
                    ErrMessage(ex, "SolneviaMText: Commit.err001")
                    Return
                Catch ex As System.Exception
                    Err = 4
                    ErrMessage("SolneviaMText: Commit.err002")
                    Return
                Finally
                    ' Disposes TransactionManager and releases unmanaged and managed resources and handles.
                    _tr.Dispose()
                    _transaction = False
                    _errorCode = Err
                End Try
            End If

        End Sub

        '
        '-- SolneviaMText object methods.
        '

        ''' <summary>
        ''' Sets layer properly to the SolneviaMText object.
        ''' </summary>
        ''' 
        ''' <definition>
        ''' Public Property UseLayer As String
        ''' </definition>
        ''' 
        ''' <param name="value">Specifies what layer name is used in SolneviaMText.</param>
        ''' 
        Public WriteOnly Property UseLayer() As String
            Set(ByVal value As String)
                '
                ' Gets layer object id.
                '
                Using layerRecord As New SolneviaLayerTableRecord
                    '
                    '-- Checks and if layer is not exists, creates new layer.
                    '
                    layerRecord.SetLayer(ObjectId, value)
                    ' Using disposes the layer wrapper even if SetLayer throws. The setter acts
                    ' through ObjectId, which refers to this object only once it is in the
                    ' database, and it leaves ErrorCode unchanged.
                    layerRecord.Commit()
                End Using
            End Set
        End Property


        ''' <summary>
        ''' Sets linetype properly to the SolneviaMText object.
        ''' </summary>
        ''' 
        ''' <definition>
        ''' Public Property UseLinetype As String
        ''' </definition>
        ''' 
        ''' <param name="value">Specifies what linetype name is used in SolneviaMText.</param>
        ''' 
        Public WriteOnly Property UseLinetype() As String
            Set(ByVal value As String)
                '
                ' Gets linetype object id.
                '
                Using linetypeRecord As New SolneviaLinetypeTableRecord
                    '
                    '-- Checks and if linetype is not exists, open linetype file and load it.
                    '
                    linetypeRecord.SetLinetype(ObjectId, value)
                    ' Same pattern as UseLayer: the wrapper is disposed even if SetLinetype
                    ' throws, and ErrorCode is not changed.
                    linetypeRecord.Commit()
                End Using
            End Set
        End Property


        ''' <summary>
        ''' Sets ACI color properly to the SolneviaMText object.
        ''' </summary>
        ''' 
        ''' <definition>
        ''' Public Property UseACIColor As Short
        ''' </definition>
        ''' 
        ''' <param name="value">Specifies what ACI color display is used in SolneviaMText.</param>
        ''' 
        Public WriteOnly Property UseACIColor() As Short
            Set(ByVal value As Short)
                '
                ' Sets ACI color.
                '
                SetACIColor(ObjectId, value, _errorCode)
            End Set
        End Property


        ''' <summary>
        ''' Sets RGB color properly to the SolneviaMText object.
        ''' </summary>
        ''' 
        ''' <definition>
        ''' Public Property UseRGBColor As String
        ''' </definition>
        ''' 
        ''' <param name="value">Specifies what color name is used in SolneviaMText.</param>
        ''' 
        ''' <remarks>
        ''' For example: to specify the value of color you can use SolneviaColorName.Red.
        ''' </remarks>
        ''' 
        Public WriteOnly Property UseRGBColor() As String
            Set(ByVal value As String)
                '
                ' Sets RGB color.
                '
                SetRGBColor(ObjectId, value, _errorCode)
            End Set
        End Property


        ''' <summary>
        ''' Edits the MText object with changes.
        ''' </summary>
        ''' 
        ''' <param name="Id">The ObjectId of edited MText object.</param>
        ''' <param name="Err">Error code edit is successfull (0), otherwise error code.</param>
        ''' 
        Public Sub Edit(ByVal Id As ObjectId, _
                        Optional ByRef Err As Integer = 1)

            Try
                Dim sourceText As MText
                '
                Using trans As Transaction = _tm.StartTransaction
                    ' This transaction comes from the same manager as _tr. While _tr is open it is
                    ' nested inside it, so its changes become final only when Commit ends _tr.
                    ' Passing True lets an already erased object be opened.
                    Dim obj As DBObject = trans.GetObject(Id, OpenMode.ForWrite, True)

                    ' If Id is not an MText nothing is copied or erased, the empty transaction is
                    ' still committed, and Err keeps the value passed in, 1 by default.
                    If TypeOf obj Is MText Then
                        sourceText = obj
                        ' The data is copied into this object before the source is erased, so the
                        ' source's content moves here and the original is removed.
                        Me.CopyFrom(sourceText)
                        obj.Erase()
                        Err = 0
                    End If

                    trans.Commit()
                End Using

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMessage(ex, "SolneviaMText: Edit.err001")
                ' Edit reports only through Err and leaves ErrorCode unchanged. An exception
                ' before trans.Commit leaves Using to dispose trans, which aborts what was done in
                ' it.
                Err = 32

            Catch ex As System.Exception
                ErrMessage("SolneviaMText: Edit.err002")
                Err = 64

            End Try

        End Sub

#End Region

    End Class

#Region " SEPARATOR "

    ''' <summary>
    ''' Contains methods, properties and functions working with the DBPoint object based on class SolneviaPoint.
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Is derived from AutoCAD DBPoint class DBPoint.
    ''' </remarks>
    ''' 
    Public Class SolneviaPoint

        Inherits DBPoint


#Region " MEMBERS "

        Private Const _CLASS_NAME As String = "SolneviaPoint"

        Private _db As Database = HostApplicationServices.WorkingDatabase
        Private _tm As TransactionManager = _db.TransactionManager
        Private _tr As Transaction = Nothing


        Private _id As ObjectId = Nothing
        Private _ent As Entity = Nothing
        Private _transaction As Boolean = False
        ''' <summary>
        ''' Same meaning and start value as in SolneviaMText: 1 until a constructor sets 0 or 4.
        ''' </summary>
        Private _errorCode As Integer = 1

#End Region


#Region " CONSTRUCTOR "

        ''' <summary>
        ''' Create new empty DBPoint object with default values in ModelSpace or Layout, the Color, Layer and Linetype properties are set to ByLayer.
        ''' </summary>
        ''' 
        ''' <param name="IsPaperSpace">The DBPoint object is added to the ModelSpace or PaperSpace.</param>
        ''' 
        Public Sub New(Optional ByVal IsPaperSpace As Boolean = False)

            _transaction = False

            Dim Err As Integer

            StartTransaction(IsPaperSpace, Err)
            ' As in SolneviaMText, the 4, 32 or 64 from StartTransaction all become ErrorCode 4.
            If Err = 0 Then
                '
                ' Success creating new DBPoint object.
                '
                _errorCode = 0
                '
                AcadDebugMessage("SolneviaPoint: New.scc001")
                '
            Else
                '
                ' Some error.
                '
                _errorCode = 4
                '
                ErrMessage("SolneviaPoint: New.err001")
                Return
                '
            End If

        End Sub


        ''' <summary>
        ''' Create new DBPoint object with default values in ModelSpace or Layout at the specified Position, the Color, Layer and Linetype properties are set to ByLayer.
        ''' </summary>
        ''' 
        ''' <param name="Position">Specifies the Position of the DBPoint object in WCS coordinates.</param>
        ''' <param name="IsPaperSpace">The DBPoint object is added to the ModelSpace or PaperSpace.</param>
        ''' 
        Public Sub New(ByVal Position As Point3d, _
                       Optional ByVal IsPaperSpace As Boolean = False)

            _transaction = False

            Dim Err As Integer

            StartTransaction(IsPaperSpace, Err)
            If Err = 0 Then
                '
                ' Success creation new DBPoint object and ObjectId _id with new transaction.
                '
                Me.Position = Position
                '
                _errorCode = 0
                '
                AcadDebugMessage("SolneviaPoint: New.scc001")
                '
            Else
                '
                ' Some error
                '
                _errorCode = 4
                '
                ErrMessage("SolneviaPoint: New.err001")
                Return
                '
            End If

        End Sub

#End Region


#Region " DISPOSE "

        ''' <summary>
        ''' Closes SolneviaPoint object, aborts active transaction and releases unmanaged resources and handles. Dispose method update errorCodeStatus from 4 to 1.
        ''' </summary>
        ''' 
        Public Sub SolneviaDispose()

            '
            '-- Disposes transaction manager and release unmanaged resources and handles.
            '
            On Error Resume Next
            ' Disposing an uncommitted transaction aborts its changes; after Commit the flag is
            ' False, so _tr is not disposed twice. Errors here are ignored and the remaining steps
            ' still run.
            If _transaction Then _tr.Dispose()

            '
            '-- Release handles.
            '
            _id = Nothing      '(By Val)
            _ent = Nothing     '(By Ref)
            _transaction = False
            ' ErrorCode returns to 1 regardless of the earlier outcome.
            _errorCode = 1

            '
            '-- Closes  DBPoint object and releases unmanaged resources and handles.
            '
            Me.Dispose()

        End Sub

#End Region


#Region " PROPERTYES "

        ''' <summary>
        ''' Reads code status for the SolneviaPoint class methods.
        ''' </summary>
        ''' 
        ''' <returns>
        ''' 0 The object was successfully created.
        ''' 1 Nothing happens, default value.  
        ''' 4 Error handling the code in the method.
        ''' 16 Error handling the more critical code as CATCH in the methods, without return value.
        ''' 32 It may be recoverable.
        ''' 64 Could not be recovered.
        ''' </returns>
        ''' 
        Public ReadOnly Property ErrorCode As Integer
            Get
                Return _errorCode
            End Get
        End Property

#End Region


#Region " METHODS "
        '
        '-- SolneviaPoint transaction manager methods.
        '

        ''' <summary>
        ''' Starts an active transaction on the DBPoint object.
        ''' </summary>
        ''' 
        ''' <param name="IsPaperSpace">True if the transaction is in the Layout, default False.</param>
        ''' <param name="Err">Returns error code SolneviaPoint is created (0), otherwise error code (4, 32, 64) default 1.</param>
        ''' 
        ''' <remarks>
        ''' Adds the DBPoint object to modelSpace or layout, based on the IsPaperSpace parameter,
        ''' and starts the new AutoCAD transaction.
        ''' </remarks>
        ''' 
        Private Sub StartTransaction(Optional ByVal IsPaperSpace As Boolean = False, _
                                     Optional ByRef Err As Integer = 1)

            Try
                '
                '-- Adds a new DBPoint object to the layout or modelspace.
                '
                Dim recID As Integer
                ' Unlike SolneviaMText, the point is added before any transaction starts, and _tr
                ' is started only after a successful add, so a failed add leaves no transaction
                ' open.
                _id = SolneviaTransactionManager.AddEntity(Me, IsPaperSpace, recID)    '(By Val)
                '
                If recID = 0 Then
                    '
                    '-- Starts the transaction.
                    '
                    _tr = _tm.StartTransaction()
                    _ent = _tr.GetObject(_id, OpenMode.ForWrite, True)
                    ' The flag is set only after the point is open for write in _tr; Commit and
                    ' SolneviaDispose touch _tr only while it is True.
                    _transaction = True
                    Err = 0
                Else
                    '
                    ' The object was not added into ModelSpace or Layout.
                    ' Not created properly.
                    '
                    Err = 4
                    '
                    ErrMessage("SolneviaPoint: StartTransaction.err001")
                    Return
                    '
                    '
                End If
                Return
                '
            Catch ex1 As Autodesk.AutoCAD.Runtime.Exception
                '
                ' Entity was not created properly.
                '
                Err = 32
                '
                ErrMessage(ex1, "SolneviaPoint: StartTransaction.err002")
                Return
                '
            Catch ex2 As System.Exception
                '
                ' Critical error.
                '
                Err = 64
                '
                ErrMessage("SolneviaPoint: StartTransaction.err003")
                Return
                '
            Finally
                '
            End Try
            '
        End Sub


        ''' <summary>
        ''' End the active transaction.
        ''' </summary>
        ''' 
        ''' <param name="Err">Error code SolneviaPoint is created (0), otherwise error code (32, 64) default 1.</param>
        ''' 
        ''' <remarks>
        ''' This method the commit sets the transaction after making changes to the Database.
        ''' </remarks>
        ''' 
        Public Sub Commit(Optional ByRef Err As Integer = 1)

            ' Without an active transaction Commit does nothing: Err keeps its passed value and
            ' ErrorCode is unchanged.
            If _transaction Then
                ' Unlike SolneviaMText, a failed commit keeps 32 for an AutoCAD runtime exception
                ' and 64 for any other. The Finally block still runs after those Returns,
                ' disposing _tr and copying Err into ErrorCode.
                Try
                    '
                    '-- Commits all changes made during the AutoCAD transaction.
                    '
                    _tr.Commit()
                    Err = 0
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = 32
                    ErrMessage(ex, "SolneviaPoint: Commit.err001")
                    Return
                Catch ex As System.Exception
                    Err = 64
                    ErrMessage("SolneviaPoint: Commit.err002")
                    Return
                Finally
                    ' Disposes TransactionManager and releases unmanaged and managed resources and handles.
                    _tr.Dispose()
                    _transaction = False
                    _errorCode = Err
                End Try
            End If

        End Sub

        '
        '-- SolneviaPoint object methods.
        '

        ''' <summary>
        ''' Sets layer properly to the SolneviaPoint object.
        ''' </summary>
        ''' <definition>
        ''' Public Property UseLayer As String
        ''' </definition>
        ''' <param name="value">Specifies what layer is used in SolneviaPoint.</param>
        ''' 
        Public WriteOnly Property UseLayer() As String
            Set(ByVal value As String)
                '
                ' Gets layer object id.
                '
                Using layerRecord As New SolneviaLayerTableRecord
                    '
                    '-- Checks and if layer is not exists, creates new layer.
                    '
                    layerRecord.SetLayer(ObjectId, value)
                    ' Using disposes the layer wrapper even if SetLayer throws. The call works
                    ' through ObjectId, so it needs the point to be in the database, and it does
                    ' not change ErrorCode.
                    layerRecord.Commit()
                End Using
            End Set
        End Property


        ''' <summary>
        ''' Sets ACI color properly to the SolneviaPoint object.
        ''' </summary>
        ''' <definition>
        ''' Public Property UseACIColor As Short
        ''' </definition>
        ''' <param name="value">Specifies what ACI color display is used in SolneviaPoint.</param>
        ''' 
        Public WriteOnly Property UseACIColor() As Short
            Set(ByVal value As Short)
                '
                ' Sets ACI color.
                '
                SetACIColor(ObjectId, value, _errorCode)
            End Set
        End Property


        ''' <summary>
        ''' Sets RGB color properly to the SolneviaPoint object.
        ''' </summary>
        ''' <definition>
        ''' Public Property UseRGBColor As String
        ''' </definition>
        ''' <param name="value">Specifies what color name is used in SolneviaPoint.</param>
        ''' 
        ''' <remarks>
        ''' For example: to specify the value of color you can use SolneviaColorName.Red.
        ''' </remarks>
        ''' 
        Public WriteOnly Property UseRGBColor() As String
            Set(ByVal value As String)
                '
                ' Sets RGB color.
                '
                SetRGBColor(ObjectId, value, _errorCode)
            End Set
        End Property


        ''' <summary>
        ''' Edits the DBPoint with changes.
        ''' </summary>
        ''' 
        ''' <param name="Id">The ObjectId of edited DBPoint object.</param>
        ''' <param name="Err">Error code edit is successfull (0), otherwise error code.</param>
        ''' 
        Public Sub Edit(ByVal Id As ObjectId, _
                        Optional ByRef Err As Integer = 1)

            Try
                Dim point As DBPoint
                '
                Using trans As Transaction = _tm.StartTransaction
                    ' Nested inside _tr while that is open, so the erase and copy become final
                    ' only when Commit ends _tr. True allows an erased object to be opened.
                    Dim obj As DBObject = trans.GetObject(Id, OpenMode.ForWrite, True)

                    ' If Id is not a DBPoint nothing is changed, the transaction is still
                    ' committed, and Err keeps its passed value.
                    If TypeOf obj Is DBPoint Then
                        point = obj
                        ' The source is copied into this point before it is erased, so its data
                        ' moves here and the original is removed.
                        Me.CopyFrom(point)
                        obj.Erase()
                        Err = 0
                    End If

                    trans.Commit()
                End Using

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                '
                ' Error
                ErrMessage(ex, "SolneviaPoint: Edit.err001")
                ' Only Err reports the failure; ErrorCode is not changed, and Using disposes trans
                ' without committing it.
                Err = 32

            Catch ex As System.Exception
                '
                ' Critical error
                ErrMessage("SolneviaPoint: Edit.err002")
                Err = 64

            End Try

        End Sub


#End Region

    End Class

#End Region

End Namespace
