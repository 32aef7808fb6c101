' Wraps layer work on the active drawing's database in a class that derives from LayerTableRecord.
' An instance opens one transaction in its constructor, opens the layer table for write and
' remembers the current layer's record. AddLayer, SetLayer and GetCurrentLayerTableRecord then
' work inside that transaction until Commit or SolneviaDispose closes it. Edit and the shared
' methods instead open and close their own short transaction on each call. The shared reads chain
' together: GetAllLayerNames gets every layer id from GetAllLayerObjectIDs and then asks
' GetLayerName for each one, with results coming back as return values plus an optional ByRef Err
' argument.
#Region " Imports "

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports IxveNia.SolneviaEditorInput

#End Region

Namespace SolneviaDatabasServicesNonGraphical

#Region " SolneviaLayerTableRecord (Class) "
''' <summary>
''' Wraps one transaction that the constructor opens and that stays open until Commit or
''' SolneviaDispose. Error codes used across the class are 0 success, 1 initial or reset, 4 member
''' call failed, 8 layer already exists, 16 nothing found or empty result, 32 AutoCAD exception and
''' 64 any other exception.
''' </summary>
Public Class SolneviaLayerTableRecord
    Inherits Autodesk.AutoCAD.DatabaseServices.LayerTableRecord

    ' State of the error of this class 
    ' 0 ... No Error 
    ' 1 ... Initial error 
    ' 4 ... Error while calling member function
    Private Const _CLASS_NAME As String = "SolneviaLayerTable"

    ''' <summary>
    ''' Database and transaction manager are captured from whichever document is active when the
    ''' instance is created, so later instance calls keep working on that drawing even if another
    ''' document becomes active.
    ''' </summary>
    Private _db As Autodesk.AutoCAD.DatabaseServices.Database = _
    Application.DocumentManager.MdiActiveDocument.Database
    Private _tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = _db.TransactionManager
    Private _tr As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
    Private _id As Autodesk.AutoCAD.DatabaseServices.ObjectId = Nothing
    Private _ent As Autodesk.AutoCAD.DatabaseServices.Entity = Nothing
    Private _lt As Autodesk.AutoCAD.DatabaseServices.LayerTable = Nothing
    Private _ltr As Autodesk.AutoCAD.DatabaseServices.LayerTableRecord = Nothing

    ''' <summary>
    ''' True only between a successful StartTransaction and Commit or SolneviaDispose; Commit does
    ''' nothing while it is False.
    ''' </summary>
    Private _transaction As Boolean = False

    ''' <summary>
    ''' Starts at 1 and the constructor turns it into 0 or 4; callers read it through ErrorCode.
    ''' </summary>
    Private _errorCode As Integer = 1

#Region " New / Dispose "
    ''' <summary>
    ''' Starts the shared transaction right away, so a caller must end each instance with Commit or
    ''' SolneviaDispose to release it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        _transaction = False
        Dim Err As Integer
        ' StartTransaction reports through Err; on failure it has already disposed its transaction
        ' and left _transaction False, so ErrorCode 4 is the only trace of the failure.
        StartTransaction(Err)
        If Err = 0 Then
            _errorCode = 0
            IxveNia.SolneviaEditorInput.SolneviaMessage.AcadDebugMessage("SolneviaLayerTable: New")
        Else
            _errorCode = 4
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("SolneviaLayerTable: New")
        End If

    End Sub
    ''' <summary>
    ''' Ends the instance without committing: disposing a transaction that was never committed drops
    ''' every change AddLayer and SetLayer made through it. On Error Resume Next keeps the remaining
    ''' resets running even if one step throws.
    ''' </summary>
    Public Sub SolneviaDispose()

        On Error Resume Next

        ' After Commit _transaction is False, so a transaction already disposed there is not
        ' disposed a second time.
        If _transaction = True Then
            _tr.Dispose()
        End If

        _id = Nothing
        _ent = Nothing
        _lt = Nothing
        _ltr = Nothing
        _transaction = False
        ' ErrorCode returns to its initial value 1 after disposal.
        _errorCode = 1
        MyBase.Dispose()
    End Sub

#End Region

#Region " Property ErrorCode "
    '------
    ' Property ErrorCode
    '------
    Public ReadOnly Property ErrorCode() As Integer
        Get
            Return _errorCode
        End Get
    End Property
#End Region


#Region " Instance Methods "
    ''' <summary>
    ''' Err becomes 0 only after the table is open and the scan has finished; either catch sets 4
    ''' and disposes the partly opened transaction.
    ''' </summary>
    Private Sub StartTransaction(Optional ByRef Err As Integer = 1)
        Try
            _tr = _tm.StartTransaction
            ' Opened ForWrite inside the long-lived transaction, so AddLayer and SetLayer can only
            ' work while _transaction is True, that is before Commit or SolneviaDispose.
            _lt = _tr.GetObject(_db.LayerTableId, OpenMode.ForWrite)

            ' Scans every record for the one whose id equals the database's current layer
            ' (Clayer); if none matches, _ltr stays Nothing. Example: with layers 0, A and B and B
            ' current, _ltr ends as B's record.
            For Each objId As Autodesk.AutoCAD.DatabaseServices.ObjectId In _lt
                Dim ltr As Autodesk.AutoCAD.DatabaseServices.LayerTableRecord = _
                    _tr.GetObject(objId, OpenMode.ForRead)

                If _db.Clayer = ltr.ObjectId Then
                    _ltr = ltr
                End If
            Next


            ' Set last so that a failure anywhere above leaves it False and a later Commit does
            ' nothing.
            _transaction = True
            Err = 0
        Catch exp As Autodesk.AutoCAD.Runtime.Exception
            Err = 4
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(exp, "SolneviaLayerTable: StartTransaction")
            If _tr IsNot Nothing Then _tr.Dispose()
            Exit Sub
        Catch
            Err = 4
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("SolneviaLayerTable: StartTransaction")
            If _tr IsNot Nothing Then _tr.Dispose()
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Acts only while the shared transaction is open; a second call, or a call after
    ''' SolneviaDispose, leaves Err as the caller passed it.
    ''' </summary>
    Public Sub Commit(Optional ByRef Err As Integer = 1)
        If _transaction = True Then
            Try
                _tr.Commit()
                Err = 0
                IxveNia.SolneviaEditorInput.SolneviaMessage.AcadDebugMessage("SolneviaLayerTable: Commit")
            Catch exp As Autodesk.AutoCAD.Runtime.Exception
                Err = 4
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(exp, "SolneviaLayerTable: Commit")
            Catch
                Err = 4
                IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("SolneviaLayerTable: Commit")
            Finally
                ' The transaction is disposed whether Commit succeeds or throws, so the instance
                ' cannot carry further edits afterwards.
                Me._tr.Dispose()
                _transaction = False
                ' ErrorCode only reflects the constructor, Commit and SolneviaDispose, while
                ' per-call results come back through each method's Err argument.
                _errorCode = Err
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Needs the open shared transaction. Returns the new layer's id, or a null ObjectId when the
    ''' name already exists (Err 8) or the add throws (Err 4). The new record reaches the drawing
    ''' only when Commit runs.
    ''' </summary>
    Function AddLayer(ByVal LayerName As String, Optional ByRef Err As Integer = 1) As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim retID, ltrId As Autodesk.AutoCAD.DatabaseServices.ObjectId
        retID = Nothing
        ltrId = Nothing
        Try
            ' This local hides the field of the same name and reopens the table through _tr for
            ' write.
            Dim _lt As Autodesk.AutoCAD.DatabaseServices.LayerTable = _
                _tr.GetObject(_db.LayerTableId, OpenMode.ForWrite, False)

            ' check whether the layer exists
            If _lt.Has(LayerName) Then
                Err = 8
            Else
                ' if a layer does not exist
                ' add a new layer
                Dim newLayer As New Autodesk.AutoCAD.DatabaseServices.LayerTableRecord()
                newLayer.Name = LayerName
                _lt.Add(newLayer)
                ' Registers the new record with the transaction so it is written on Commit and
                ' dropped if the transaction is disposed uncommitted.
                _tm.AddNewlyCreatedDBObject(newLayer, True)

                ' The two assignments leave the layer switched on.
                newLayer.IsOff = True
                newLayer.IsOff = False
                ' Looks the id back up by name rather than keeping the return value of Add.
                ltrId = _lt(LayerName)
                Err = 0
            End If

        Catch exp As Autodesk.AutoCAD.Runtime.Exception
            SolneviaEditorInput.SolneviaMessage.ErrMessage(exp, "SolneviaLayerTable: AddLayer")
            Err = 4
        Catch
            SolneviaEditorInput.SolneviaMessage.ErrMessage("SolneviaLayerTable: AddLayer")
            Err = 4
        Finally
            ' Runs in every case, so an existing name or a thrown exception returns the still-null
            ' ltrId.
            retID = ltrId
        End Try
        Return retID
    End Function

    ''' <summary>
    ''' Moves entity Id to the named layer, creating the layer through AddLayer when it is missing;
    ''' both steps run in the shared transaction, so the change lasts only after Commit. Id must
    ''' refer to an entity, or the CType cast throws and Err becomes 4.
    ''' </summary>
    Sub SetLayer(ByVal Id As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal LayerName As String, Optional ByRef Err As Integer = 1)
        Try
            Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity = _
                CType(_tr.GetObject(Id, OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.Entity)

            Dim _lt As Autodesk.AutoCAD.DatabaseServices.LayerTable = _
                _tr.GetObject(_db.LayerTableId, OpenMode.ForWrite, False)

            Dim LayerId As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim ErrAdd As Integer

            ' check whether the layer exists
            If _lt.Has(LayerName) Then
                ' get layer id and set layer
                ent.LayerId = _lt(LayerName)
                Err = 0
            Else
                ' if a layer does not exist
                ' add a new layer
                LayerId = Me.AddLayer(LayerName, ErrAdd)
                If ErrAdd = 0 Then
                    ent.LayerId = LayerId
                    Err = 0
                End If

            End If

        Catch exp As Autodesk.AutoCAD.Runtime.Exception
            SolneviaEditorInput.SolneviaMessage.ErrMessage(exp, "SolneviaLayerTable: SetLayer")
            Err = 4
        Catch
            SolneviaEditorInput.SolneviaMessage.ErrMessage("SolneviaLayerTable: SetLayer")
            Err = 4
        End Try
    End Sub

    ''' <summary>
    ''' Uses its own transaction, not the shared one. When Id refers to a layer record, copies its
    ''' properties onto this instance and erases that record; for any other object type nothing
    ''' changes and Err keeps its incoming value, though the transaction still commits.
    ''' </summary>
    Sub Edit(ByVal Id As Autodesk.AutoCAD.DatabaseServices.ObjectId, Optional ByRef Err As Integer = 1)
        Dim ltr As Autodesk.AutoCAD.DatabaseServices.LayerTableRecord = Nothing
        Try
            Dim tr As Autodesk.AutoCAD.DatabaseServices.Transaction = _tm.StartTransaction
            Using tr
                ' The True argument lets an already erased object be opened too.
                Dim obj As Autodesk.AutoCAD.DatabaseServices.DBObject = tr.GetObject(Id, OpenMode.ForWrite, True)
                If TypeOf obj Is Autodesk.AutoCAD.DatabaseServices.LayerTableRecord Then
                    ltr = CType(obj, Autodesk.AutoCAD.DatabaseServices.LayerTableRecord)
                    Me.CopyFrom(ltr)
                    obj.Erase()
                    Err = 0
                End If
                tr.Commit()
            End Using
        Catch exp As Autodesk.AutoCAD.Runtime.Exception
            SolneviaEditorInput.SolneviaMessage.ErrMessage(exp, "SolneviaLayerTable: Edit")
            Err = 32
        Catch
            SolneviaEditorInput.SolneviaMessage.ErrMessage("SolneviaLayerTable: Edit")
            Err = 64
        End Try
    End Sub

    Function GetCurrentLayerTableRecord() As Autodesk.AutoCAD.DatabaseServices.LayerTableRecord
        ' The record was opened ForRead inside _tr and must not be used after Commit or
        ' SolneviaDispose.
        Return _ltr
    End Function

#End Region

#Region " Shared Methods "


    ''' <summary>
    ''' Returns the id of the named layer, creating it with the given ACI color when it is missing,
    ''' all in one transaction committed before returning. On an exception Err is 32 for an AutoCAD
    ''' exception or 64 for any other, and the transaction is not committed.
    ''' </summary>
    Public Shared Function SetLayerObjectID(ByVal LayerName As String, _
           Optional ByVal ColorIndex As Int16 = 7, _
           Optional ByRef Err As Integer = 1) As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim retID, DefaultLayerID As Autodesk.AutoCAD.DatabaseServices.ObjectId
        retID = Nothing
        DefaultLayerID = Nothing
        Dim _db As Autodesk.AutoCAD.DatabaseServices.Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim _tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = _db.TransactionManager
        Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = _tm.StartTransaction()
            Try
                ' The table is opened for read first and reopened for write only when a layer must
                ' be added, so looking up an existing layer needs no write open.
                Dim _lt As Autodesk.AutoCAD.DatabaseServices.LayerTable = _
                    tr.GetObject(_db.LayerTableId, OpenMode.ForRead, False)

                ' check whether the layer exists
                If _lt.Has(LayerName) = True Then
                    DefaultLayerID = _lt(LayerName)
                Else
                    ' if a layer does not exist
                    ' add a new layer
                    Dim newLayer As New Autodesk.AutoCAD.DatabaseServices.LayerTableRecord()
                    newLayer.Name = LayerName
                    ' Set default color of new layer to the color of the new block 
                    newLayer.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, Convert.ToInt16(ColorIndex))

                    Dim lt As Autodesk.AutoCAD.DatabaseServices.LayerTable = _
                        tr.GetObject(_db.LayerTableId, OpenMode.ForWrite, False)

                    ' Add returns the new record's id, which is used directly as the result here.
                    DefaultLayerID = lt.Add(newLayer)

                    _tm.AddNewlyCreatedDBObject(newLayer, True)
                    newLayer.IsOff = True
                    newLayer.IsOff = False
                End If
                ' Committing makes a new layer permanent at once, unlike AddLayer, whose layer
                ' waits for the instance's Commit.
                tr.Commit()
                Err = 0
            Catch exp As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(exp, "SolneviaLayerTable: _SetLayerObjectID.err001")
                Err = 32
            Catch
                SolneviaEditorInput.SolneviaMessage.ErrMessage("SolneviaLayerTable: _SetLayerObjectID.err002")
                Err = 64
            End Try
        End Using

        ' Read after the Using block, so the transaction is already disposed when the id is
        ' returned.
        retID = DefaultLayerID
        Return retID
    End Function
    ''' <summary>
    ''' Read-only lookup: a missing name returns a null ObjectId with Err 16 and shows an error
    ''' message instead of creating the layer.
    ''' </summary>
    Public Shared Function GetLayerObjectID(ByVal LayerName As String, _
            Optional ByRef Err As Integer = 1) As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim retID, LayerId As Autodesk.AutoCAD.DatabaseServices.ObjectId
        retID = Nothing
        LayerId = Nothing
        Dim _db As Autodesk.AutoCAD.DatabaseServices.Database = _
            Application.DocumentManager.MdiActiveDocument.Database
        Dim _tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = _db.TransactionManager
        Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = _tm.StartTransaction()
            Try
                Dim _lt As Autodesk.AutoCAD.DatabaseServices.LayerTable = _
                    tr.GetObject(_db.LayerTableId, OpenMode.ForRead, False)

                ' check whether the layer exists
                If _lt.Has(LayerName) = True Then
                    LayerId = _lt(LayerName)
                    Err = 0
                Else
                    SolneviaEditorInput.SolneviaMessage.ErrMessage("SolneviaLayerTable: GetLayerObjectID.err001")
                    Err = 16
                End If
                tr.Commit()
            Catch exp As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(exp, "SolneviaLayerTable: GetLayerObjectID.err002")
                Err = 32
            Catch
                SolneviaEditorInput.SolneviaMessage.ErrMessage("SolneviaLayerTable: GetLayerObjectID.err003")
                Err = 64
            End Try
        End Using
        retID = LayerId
        Return retID
    End Function

    ''' <summary>
    ''' ObjectID must name a layer record; any other object type makes the conversion to
    ''' LayerTableRecord fail and lands in one of the catch blocks. A record with an empty name
    ''' gives Nothing with Err 16.
    ''' </summary>
    Public Shared Function GetLayerName(ByVal ObjectID As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
            Optional ByRef Err As Integer = 1) As String
        Dim retName, LayerName As String
        retName = Nothing
        LayerName = Nothing
        Dim _db As Autodesk.AutoCAD.DatabaseServices.Database = _
            Application.DocumentManager.MdiActiveDocument.Database
        Dim _tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = _db.TransactionManager
        Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = _tm.StartTransaction()
            Try
                Dim ltr As Autodesk.AutoCAD.DatabaseServices.LayerTableRecord = _
                    tr.GetObject(ObjectID, OpenMode.ForRead)
                LayerName = ltr.Name
                If LayerName.Length > 0 Then
                    retName = LayerName
                    Err = 0
                Else
                    SolneviaEditorInput.SolneviaMessage.ErrMessage("SolneviaLayerTable: GetLayerName.err001")
                    Err = 16
                End If
                tr.Commit()
            Catch exp As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(exp, "SolneviaLayerTable: GetLayerName.err002")
                Err = 32
            Catch
                SolneviaEditorInput.SolneviaMessage.ErrMessage("SolneviaLayerTable: GetLayerName.err003")
                Err = 64
            End Try
        End Using
        Return retName
    End Function

    ''' <summary>
    ''' Collects the id of every record the layer table enumerates. An empty table gives Nothing
    ''' with Err 16, so callers must check Err before using the result.
    ''' </summary>
    Public Shared Function GetAllLayerObjectIDs(Optional ByRef Err As Integer = 1) As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
        Dim retObjectIDCollection, objectIDCollection As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
        retObjectIDCollection = Nothing
        Dim _db As Autodesk.AutoCAD.DatabaseServices.Database = _
            Application.DocumentManager.MdiActiveDocument.Database
        Dim _tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = _db.TransactionManager
        Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = _tm.StartTransaction()
            Try
                objectIDCollection = New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                Dim _lt As Autodesk.AutoCAD.DatabaseServices.LayerTable = _
                    tr.GetObject(_db.LayerTableId, OpenMode.ForRead)

                ' Only ids are copied, so the collection stays usable after the transaction
                ' closes.
                For Each objectId As Autodesk.AutoCAD.DatabaseServices.ObjectId In _lt
                    objectIDCollection.Add(objectId)
                Next

                If objectIDCollection.Count > 0 Then
                    retObjectIDCollection = objectIDCollection
                    Err = 0
                Else
                    Err = 16
                    SolneviaEditorInput.SolneviaMessage.ErrMessage("SolneviaLayerTable: GetAllLayerObjectIDs.err001")
                End If

                tr.Commit()

            Catch exp As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(exp, "SolneviaLayerTable: GetAllLayerObjectIDs.err002")
                Err = 32
            Catch
                SolneviaEditorInput.SolneviaMessage.ErrMessage("SolneviaLayerTable: GetAllLayerObjectIDs.err003")
                Err = 64
            End Try

        End Using


        Return retObjectIDCollection
    End Function
    ''' <summary>
    ''' Each name is read in its own transaction through GetLayerName, so n layers cost n+1
    ''' transactions. Ids whose name lookup fails are skipped rather than failing the whole call.
    ''' Example: three ids with one failing lookup give a two-item list and Err 0.
    ''' </summary>
    Public Shared Function GetAllLayerNames(Optional ByRef Err As Integer = 1) As ArrayList
        Dim retArrayList As ArrayList
        retArrayList = Nothing
        Try
            Dim ErrLocal As Integer
            ErrLocal = 0
            Dim objectIdCollection As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection = _
                GetAllLayerObjectIDs(ErrLocal)
            If ErrLocal = 0 Then
                Dim objectIdArrayList As New ArrayList
                For Each objectId As Autodesk.AutoCAD.DatabaseServices.ObjectId In objectIdCollection
                    ' ErrLocal is overwritten for each id, so the result of the previous id has no
                    ' effect on the next check.
                    Dim layerName As String = GetLayerName(objectId, ErrLocal)
                    If ErrLocal = 0 Then
                        objectIdArrayList.Add(layerName)
                    End If

                Next
                If objectIdArrayList.Count > 0 Then
                    retArrayList = objectIdArrayList
                    Err = 0
                Else
                    Err = 16
                    SolneviaEditorInput.SolneviaMessage.ErrMessage("SolneviaLayerTable: GetAllLayerNames.err001")
                End If
            Else
                ' Passes the code from GetAllLayerObjectIDs through unchanged, for example 16 when
                ' the table yields no ids.
                Err = ErrLocal
                SolneviaEditorInput.SolneviaMessage.ErrMessage("SolneviaLayerTable: GetAllLayerNames.err002")
            End If


        Catch exp As Autodesk.AutoCAD.Runtime.Exception
            SolneviaEditorInput.SolneviaMessage.ErrMessage(exp, "SolneviaLayerTable: GetLayerNames.err003")
            Err = 32
        Catch
            SolneviaEditorInput.SolneviaMessage.ErrMessage("SolneviaLayerTable: GetLayerNames.err004")
            Err = 64
        End Try
        Return retArrayList
    End Function


#End Region


End Class
#End Region

End Namespace
