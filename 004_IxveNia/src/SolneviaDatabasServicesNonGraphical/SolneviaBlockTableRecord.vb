Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime

Imports IxveNia.SolneviaEditorInput

Namespace SolneviaDatabasServicesNonGraphical

''' <summary>
''' An instance is itself the block record that gets added to the block table. Status codes: 0
''' success, 1 not yet run, 2 empty name, 4 transaction failure, 8 name already exists, 16 not
''' found, 32 AutoCAD exception, 64 other exception, 256 file missing.
''' </summary>
Public Class SolneviaBlockTableRecord
  Inherits BlockTableRecord

#Region "contants"
  Private Const _CLASS_NAME As String = "SolneviaBlockTableRecord"
#End Region

#Region "Field"
  'Transaction objects
  Private _db As Database
  Private _tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager
  Private _tr As Transaction
  Private _id As ObjectId
  Private _ent As Entity
  Private _bt As BlockTable

  'Status controlling the transfer of ststems
  Private _transaction As Boolean

  ' Error number
  Private _errorCode As Integer

#End Region

#Region "Constractor"

  ''' <summary>
  ''' New
  ''' </summary>
  ''' <history>
  ''' <log date="2010/08/08">
  ''' Initial date
  ''' </log>
  ''' </history>
  Public Sub New()
    MyBase.New()

    ' Every step of this instance uses the working database captured here, even if another drawing
    ' becomes current later.
    _db = HostApplicationServices.WorkingDatabase
    _tm = _db.TransactionManager
    _tr = Nothing
    _id = New ObjectId
    _ent = Nothing
    _bt = Nothing

    'Status initialization of the transaction
    _transaction = False

    ' Error number initialization
    _errorCode = 1

    'Start transaction
    _transaction = False
    Dim Err As Integer
    ' The transaction stays open after construction. The caller must end it with Commit or
    ' SolneviaDispose, or the new record and its entities are never saved.
    StartTransaction(Err)

    If Err = 0 Then
      _errorCode = 0
      SolneviaMessage.AcadDebugMessage(_CLASS_NAME & ": New")
    Else
      _errorCode = 4
      SolneviaMessage.ErrMessage(_CLASS_NAME & ": New")
    End If
  End Sub

  ''' <summary>
  ''' New
  ''' </summary>
  ''' <param name="ObjectIDs">Block-referencing object</param>
  ''' <param name="BlockName">Block name</param>
  ''' <history>
  ''' <log date="2010/12/06">
  ''' Initial date
  ''' </log>
  ''' </history>
  Public Sub New(ByVal ObjectIDs As ObjectIdCollection, _
                 ByVal BlockName As String)


    MyBase.New()

    _db = HostApplicationServices.WorkingDatabase
    _tm = _db.TransactionManager
    _tr = Nothing
    _id = New ObjectId
    _ent = Nothing
    _bt = Nothing

    'Status initialization of the transaction
    _transaction = False

    ' Error number initialization
    _errorCode = 1

    'Start transaction
    _transaction = False
    Dim Err As Integer
    StartTransaction(Err)

    ' The source objects are cloned, not moved. The originals stay in their owner and the copies
    ' go into this record.
    If Err = 0 Then

      'Opening the block table
      Dim bt As BlockTable = _tr.GetObject(_db.BlockTableId, _
                                           OpenMode.ForWrite)

      'Determines if there is the same block name
      If bt.Has(BlockName) Then
        ' The duplicate check runs before the record is added, so the block table is left
        ' unchanged. The transaction is still open here, and Commit or SolneviaDispose still ends
        ' it.
        _errorCode = 8
        Exit Sub
      End If

      ' Determine whether the argument
      If BlockName.Length <= 0 Then
        _errorCode = 2
        Exit Sub
      End If

      'Set Block name
      Me.Name = BlockName

      'Add the block table
      bt.Add(Me)

      'Interconnects Transaction
      _tr.AddNewlyCreatedDBObject(Me, True)

      'Add the object in the block
      Try
        For Each id As ObjectId In ObjectIDs

          'Get the source object
          Dim ent0 As Entity = _tr.GetObject(id, OpenMode.ForWrite)

          'Clone objects
          Dim ent1 As Entity = ent0.Clone

          'Add the object in the block
          Me.AppendEntity(ent1)

          'Interconnects Transaction
          _tr.AddNewlyCreatedDBObject(ent1, True)
        Next
      Catch
        _tr.Dispose()
        _transaction = False
        Throw
      End Try

      _errorCode = 0
      SolneviaMessage.AcadDebugMessage(_CLASS_NAME & ": New")

    Else
      _errorCode = 4
      SolneviaMessage.ErrMessage(_CLASS_NAME & ": New")
    End If

  End Sub

  ''' <summary>
  ''' Dispose
  ''' </summary>
  ''' <history>
  ''' <log date="2012/02/27">
  ''' Initial date
  ''' </log>
  ''' </history>
  Public Sub SolneviaDispose()
    ' Every cleanup step runs even if the transaction was already disposed or the base Dispose
    ' throws.
    On Error Resume Next

    'Abort the transaction
    If _transaction Then
      ' Disposing without a commit aborts the transaction. Everything done since construction is
      ' discarded, including the new record.
      _tr.Dispose()
    End If

    'object clear
    _id = Nothing
    _ent = Nothing
    _bt = Nothing

    'Status initialization
    _transaction = False

    ' Error number initialization
    _errorCode = 1

    MyBase.Dispose()
  End Sub

  ''' <summary>
  ''' ErrorCode property
  ''' </summary>
  ''' <history>
  ''' <log date="2010/09/13">
  ''' Initial date
  ''' </log>
  ''' </history>
  Public ReadOnly Property ErrorCode() As Integer
    Get
      Return _errorCode
    End Get
  End Property
#End Region

#Region "Method"

#Region "private Method"
  ''' <summary>
  ''' Start transaction
  ''' </summary>
  ''' <param name="Err">Error code</param>
  ''' <history>
  ''' <log date="2010/08/08">
  ''' Initial date
  ''' </log>
  ''' </history>
  Private Sub StartTransaction(Optional ByRef Err As Integer = 1)

    Try
      'Start transaction
      _tr = _tm.StartTransaction

      'Opening the block table
      _bt = _tr.GetObject(_db.BlockTableId, OpenMode.ForWrite)

      'Status initialization of the transaction
      _transaction = True

      'Error code setting
      Err = 0

    Catch ex As Autodesk.AutoCAD.Runtime.Exception

      'Error code setting
      Err = 4

      'Error message
      SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": StartTransaction")

    Catch

      'Error code setting
      Err = 4

      'Error message
      SolneviaMessage.ErrMessage(_CLASS_NAME & ": StartTransaction")
    Finally

    End Try

  End Sub

#End Region

#Region "public Method"
  ''' <summary>
  ''' Commit
  ''' </summary>
  ''' <param name="Err">Error code</param>
  ''' <history>
  ''' <log date="2010/08/08">
  ''' Initial date
  ''' </log>
  ''' </history>
  Public Sub Commit(Optional ByRef Err As Integer = 1)

    ' Without an open transaction, Commit does nothing. Both Err and ErrorCode keep their previous
    ' values.
    If Not _transaction Then
      Exit Sub
    End If

    Try
      'End of transaction
      _tr.Commit()
      Err = 0
      SolneviaMessage.AcadDebugMessage(_CLASS_NAME & ": Commit")
    Catch ex As Autodesk.AutoCAD.Runtime.Exception
      Err = 4
      SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": Commit")
    Catch
      Err = 4
      SolneviaMessage.ErrMessage(_CLASS_NAME & ": Commit")
    Finally
      ' The transaction is disposed even after a failed commit, so a second Commit call returns at
      ' once. ErrorCode mirrors the result of the last commit.
      _tr.Dispose()
      _transaction = False
      _errorCode = Err
    End Try
  End Sub

  ''' <summary>
  ''' Edit
  ''' </summary>
  ''' <param name="Id">Block table record ID</param>
  ''' <param name="Err">Error code</param>
  ''' <history>
  ''' <log date="2010/12/06">
  ''' Initial date
  ''' </log>
  ''' </history>
  Public Sub Edit(ByVal Id As ObjectId, _
                  Optional ByRef Err As Integer = 1)

    Try
      Dim tr As Transaction = _tm.StartTransaction
      Try
        ' Edit opens its own transaction, separate from _tr. The last argument allows an erased
        ' record to be opened as well.
        Dim ent As DBObject = tr.GetObject(Id, _
                                           OpenMode.ForWrite, True)

        ' If Id is not a block record, nothing changes and Err keeps the caller's value, which
        ' defaults to 1.
        If TypeOf (ent) Is BlockTableRecord Then
          Dim btr As BlockTableRecord = ent

          'copy data entities
          Me.CopyFrom(btr)

          'Disable entity
          ent.Erase()
          Err = 0
        End If
        tr.Commit()

      Finally
        If tr IsNot Nothing Then
          tr.Dispose()
        End If
      End Try

    Catch ex As Autodesk.AutoCAD.Runtime.Exception
      SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": Edit")
      Err = 4
    Catch
      SolneviaMessage.ErrMessage(_CLASS_NAME & ": Edit")
      Err = 4
    End Try
  End Sub

  ''' <summary>
  ''' Get ObjectID of BlockTableRecord
  ''' </summary>
  ''' <param name="BlockName">Block name</param>
  ''' <param name="Err">Error code</param>
  ''' <returns>BlockTableRecord ObjectId</returns>
  ''' <history>
  ''' <log date="2010/11/28">
  ''' Initial date
  ''' </log>
  ''' </history>
  Public Shared Function GetBlockTableRecordObjectID(ByVal BlockName As String, _
                                                     Optional ByRef Err As Integer = 1) As ObjectId

    ' A null ObjectId is returned when the name is not found (16) or when an exception occurs (32
    ' or 64).
    Dim objID As New ObjectId

    Dim db As Database = HostApplicationServices.WorkingDatabase
    Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager

    Try
      Dim tr As Transaction = tm.StartTransaction

      Try
        Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead, False)

        If bt.Has(BlockName) Then
          objID = bt(BlockName)
          Err = 0
        Else
          SolneviaMessage.AcadDebugMessage(_CLASS_NAME & ": GetBlockTableRecordObjectID: BlockName is not found.")
          Err = 16
        End If

        tr.Commit()

      Finally
        If tr IsNot Nothing Then
          tr.Dispose()
        End If
      End Try

    Catch ex As Autodesk.AutoCAD.Runtime.Exception
      SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": GetBlockTableRecordObjectID.err001")
      Err = 32
    Catch
      SolneviaMessage.ErrMessage(_CLASS_NAME & ": GetBlockTableRecordObjectID.err002")
      Err = 64
    End Try

    Return objID
  End Function

  ''' <summary>
  ''' Get all Block Table Record Names
  ''' </summary>
  ''' <param name="Err">Error code</param>
  ''' <returns>All Block Table Record name (Collection)</returns>
  ''' <history>
  ''' <log date="2010/11/28">
  ''' Initial date
  ''' </log>
  ''' </history>
  Public Overloads Shared Function GetAllBlockTableRecordNames(Optional ByRef Err As Integer = 1) As Collection

    ' Nothing is returned, not an empty collection, when no named block exists or when an
    ' exception occurs. Check Err first.
    Dim colBtrNames As Collection = Nothing
    Dim colBtrNamesExcept As New Collection
    Dim db As Database = HostApplicationServices.WorkingDatabase
    Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager

    Try
      Dim tr As Transaction = tm.StartTransaction

      Try

        Dim listBtr As New ArrayList
        Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead, True)

        For Each objId As ObjectId In bt

          Dim btr As BlockTableRecord = tm.GetObject(objId, OpenMode.ForRead)
          Dim BlockName As String = btr.Name

          ' Names starting with "*" are excluded. These are the model and paper space records and
          ' anonymous blocks.
          If Not (BlockName = String.Empty Or BlockName.Substring(0, 1) = "*") Then
            colBtrNamesExcept.Add(BlockName)
          End If
        Next


        If colBtrNamesExcept.Count > 0 Then
          colBtrNames = colBtrNamesExcept
          Err = 0
        Else
          Err = 16
        End If

        tr.Commit()

      Finally
        If tr IsNot Nothing Then
          tr.Dispose()
        End If
      End Try

    Catch ex As Autodesk.AutoCAD.Runtime.Exception
      SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": GetAllBlockTableRecordNames.err001")
      Err = 32
    Catch
      SolneviaMessage.ErrMessage(_CLASS_NAME & ": GetAllBlockTableRecordNames.err002")
      Err = 64
    End Try

    Return colBtrNames
  End Function

  ''' <summary>
  ''' Get all Dynamic Block Table Record names
  ''' </summary>
  ''' <param name="Err">Error code</param>
  ''' <returns>All Block Table Record name (Collection)</returns>
  ''' <history>
  ''' <log date="2010/11/28">
  ''' Initial date
  ''' </log>
  ''' </history>
  Public Shared Function GetAllDynamicBlockTableRecordName(Optional ByRef Err As Integer = 1) As Collection
    Dim colBtrDyn As Collection = Nothing
    Dim colBtrDynName As New Collection

    Try

      Dim ErrTemp As Integer = 0

      ' Names come from block references, not from definitions. A dynamic block with no references
      ' is not listed. A block referenced twice appears twice, because Collection.Add without a
      ' key accepts duplicates.
      Dim objIdCol As ObjectIdCollection = SolneviaDatabasServicesGraphical.SolneviaBlockReference.GetAllDynamicBlockReferences(ErrTemp)

      If ErrTemp = 0 Then

        If objIdCol.Count > 0 Then
          For Each objId As ObjectId In objIdCol
            colBtrDynName.Add(SolneviaDatabasServicesGraphical.SolneviaBlockReference.GetBlockReferenceName(objId, 1))
          Next

          colBtrDyn = colBtrDynName
          Err = 0
        Else
          Err = 16
        End If

      Else
        SolneviaMessage.ErrMessage(_CLASS_NAME & ": GetAllDynamicBlockTableRecordName.err001")
        ' A failed reference lookup is reported as 1, not as 32 or 64.
        Err = 1
      End If


    Catch ex As Autodesk.AutoCAD.Runtime.Exception
      SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": GetAllDynamicBlockTableRecordName.err002")
      Err = 32
    Catch
      SolneviaMessage.ErrMessage(_CLASS_NAME & ": GetAllDynamicBlockTableRecordName.err003")
      Err = 64
    End Try

    Return colBtrDyn
  End Function


  ''' <summary>
  ''' Save BlockTable To DWG
  ''' </summary>
  ''' <param name="BlockName">Block name</param>
  ''' <param name="DwgFileName">DWG file name</param>
  ''' <param name="Err">Error code</param>
  ''' <history>
  ''' <log date="2010/11/28">
  ''' Initial date
  ''' </log>
  ''' </history>
  Public Shared Sub SaveBlockTableToDWG(ByVal BlockName As String, _
                                        ByVal DwgFileName As String, _
                                        Optional ByRef Err As Integer = 1)
    Dim db As Database = HostApplicationServices.WorkingDatabase
    Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
    Try
      Dim tr As Transaction = tm.StartTransaction
      Try
        Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
        If bt.Has(BlockName) Then
          Dim idBtr As ObjectId = bt.Item(BlockName)
          ' Wblock builds a separate database that holds only this block's contents. The Using
          ' block disposes it after the save.
          Using db2 As Database = db.Wblock(idBtr)
            db2.SaveAs(DwgFileName, _
                       DwgVersion.Current)
          End Using
          Err = 0
        Else
          ' If the block name is missing, no file is written.
          Err = 16
        End If
        tr.Commit()

      Finally
        If tr IsNot Nothing Then
          tr.Dispose()
        End If
      End Try

    Catch ex As Autodesk.AutoCAD.Runtime.Exception
      SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": WriteBlockToDWG.err001")
      Err = 32
    Catch
      SolneviaMessage.ErrMessage(_CLASS_NAME & ": WriteBlockToDWG.err002")
      Err = 64
    End Try

  End Sub


  ''' <summary>
  ''' Add BlockTable from DWG
  ''' </summary>
  ''' <param name="BlockName">Block name</param>
  ''' <param name="DwgFileName">DWG file name</param>
  ''' <param name="Err">Error code</param>
  ''' <history>
  ''' <log date="2010/09/01">
  ''' Initial date
  ''' </log>
  ''' </history>
  Public Shared Sub AddBlockTableToDWG(ByVal BlockName As String, _
                                       ByVal DwgFileName As String, _
                                       Optional ByRef Err As Integer = 1)
    Dim db As Database = HostApplicationServices.WorkingDatabase
    Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
    Try
      Dim tr As Transaction = tm.StartTransaction
      Try

        'Opening the block table
        Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                            OpenMode.ForRead)

        ' And evaluates both sides, so the file check runs even when the block name is missing.
        If bt.Has(BlockName) And System.IO.File.Exists(DwgFileName) Then

          Dim ids As New ObjectIdCollection
          ids.Add(bt.Item(BlockName))

          Dim documentManager As DocumentCollection = Application.DocumentManager
          ' The drawing is opened in the editor before the duplicate check. Both branches below
          ' therefore queue a CLOSE.
          Dim targetDocument As Document = documentManager.Open(DwgFileName, False)
          Dim targetDatabase As Database = targetDocument.Database

          Try
            Using documentLock As DocumentLock = targetDocument.LockDocument()
              Dim tm2 As Autodesk.AutoCAD.DatabaseServices.TransactionManager = targetDatabase.TransactionManager
              Try
                Dim tr2 As Transaction = tm2.StartTransaction()
                Try
                  Dim bt2 As BlockTable = tr2.GetObject(targetDatabase.BlockTableId, OpenMode.ForWrite)
                  If bt2.Has(BlockName) Then

                    ' SendStringToExecute only queues the command. The target document closes
                    ' after this method returns, not here.
                    targetDocument.SendStringToExecute("CLOSE" & vbLf, False, True, False)

                    Err = 8
                  Else

                    Dim idMap As New IdMapping()
                    ' This copies the block definition from the working database into the target
                    ' drawing. Ignore keeps any record of the same name that already exists in the
                    ' target.
                    db.WblockCloneObjects(ids, targetDatabase.BlockTableId, idMap, DuplicateRecordCloning.Ignore, False)

                    ' The save is queued, not run. Err = 0 means the clone succeeded, not that the
                    ' file has been written.
                    targetDocument.SendStringToExecute("QSAVE" & vbLf & "CLOSE" & vbLf, False, True, False)

                    Err = 0
                  End If

                  tr2.Commit()
                Finally
                  If tr2 IsNot Nothing Then
                    tr2.Dispose()
                  End If
                End Try

              Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": AddBlockTableToDWG.err001")
                Err = 32
              Catch
                SolneviaMessage.ErrMessage(_CLASS_NAME & ": AddBlockTableToDWG.err002")
                Err = 64
              End Try
            End Using

          Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": AddBlockTableToDWG.err011")
            Err = 32
          Catch
            SolneviaMessage.ErrMessage(_CLASS_NAME & ": AddBlockTableToDWG.err012")
            Err = 64
          End Try

        Else
          ' Only the first failing condition is reported. If both the block and the file are
          ' missing, the result is 16.
          If Not bt.Has(BlockName) Then
            SolneviaMessage.ErrMessage(_CLASS_NAME & "Not found block name(" & BlockName & " )")
            Err = 16
          ElseIf Not System.IO.File.Exists(DwgFileName) Then
            SolneviaMessage.ErrMessage(_CLASS_NAME & "Not found dwg file(" & DwgFileName & " )")
            Err = 256
          End If
        End If
        tr.Commit()

      Finally
        If tr IsNot Nothing Then
          tr.Dispose()
        End If
      End Try

    Catch ex As Autodesk.AutoCAD.Runtime.Exception
      SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": AddBlockTableToDWG.err021")
      Err = 32
    Catch
      SolneviaMessage.ErrMessage(_CLASS_NAME & ": AddBlockTableToDWG.err022")
      Err = 64
    End Try
  End Sub

  ''' <summary>
  ''' Insert block from DWG
  ''' </summary>
  ''' <param name="DwgFileName">DWG filename</param>
  ''' <param name="IsPaperSpace">
  ''' If 'True', the block is inserted into PaperSpace.
  ''' If 'False', the block is inserted into ModelSpace.
  ''' </param>
  ''' <param name="Err">Error code</param>
  ''' <returns>BlockTableRecord ObjectId</returns>
  ''' <history>
  ''' <log date="2010/08/14">
  ''' Initial date
  ''' </log>
  ''' </history>
  Public Shared Function InsertBlockFromDWG(ByVal DwgFileName As String, _
                                            Optional ByVal IsPaperSpace As Boolean = False, _
                                            Optional ByRef Err As Integer = 1) As ObjectId

    Dim idBlkRef As New ObjectId

    Dim db As Database = HostApplicationServices.WorkingDatabase
    Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager

    Try
      Dim tr As Transaction = tm.StartTransaction

      Try

        'Opening the block table
        Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                            OpenMode.ForWrite, _
                                            False)

        Dim btr As BlockTableRecord = Nothing

        'Opening the block table record
        If IsPaperSpace Then
          btr = tr.GetObject(bt.Item(BlockTableRecord.PaperSpace), _
                             OpenMode.ForWrite, _
                             False)
        Else
          btr = tr.GetObject(bt.Item(BlockTableRecord.ModelSpace), _
                             OpenMode.ForWrite, _
                             False)
        End If


        'Block insert
        Dim idBtr As ObjectId = New ObjectId
        ' The block name is taken from the file name, so "C:\parts\Bolt.dwg" gives "Bolt". If that
        ' name already exists, the file is never read and the existing definition is reused.
        Dim blockName As String = System.IO.Path.GetFileNameWithoutExtension(DwgFileName)
        If bt.Has(blockName) Then

          Dim btr2 As BlockTableRecord = tr.GetObject(bt.Item(blockName), OpenMode.ForRead)
          idBtr = btr2.Id

        Else

          Using db2 As New Database
            db2.ReadDwgFile(DwgFileName, System.IO.FileShare.Read, True, "")

            ' This adds a new block definition under blockName, built from the contents of the read
            ' drawing.
            idBtr = db.Insert(blockName, _
                              db2, _
                              False)

          End Using

        End If

        tr.Commit()

        ' The id is set only after a successful commit. On any exception a null ObjectId is
        ' returned.
        idBlkRef = idBtr
        Err = 0

      Finally

        If tr IsNot Nothing Then
          tr.Dispose()
        End If

      End Try

    Catch ex As Autodesk.AutoCAD.Runtime.Exception
      SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": InsertBlockFromDWG.err001")
      Err = 32
    Catch
      SolneviaMessage.ErrMessage(_CLASS_NAME & ": InsertBlockFromDWG.err002")
      Err = 64
    End Try

    Return idBlkRef
  End Function

#End Region

#End Region

End Class

End Namespace
