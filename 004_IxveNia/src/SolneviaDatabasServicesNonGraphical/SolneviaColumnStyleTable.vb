' Keeps an in-memory list of column style objects and wraps the current dimension style and
' multileader style of the AutoCAD working database. Each style wrapper inherits the style class
' it wraps and reads the working database when it is created. Its constructor opens one
' transaction and fetches the current style through it. Callers can then read or switch the
' current style by name, or copy another style into the wrapper with Edit. They end with Commit or
' SolneviaDispose. Results come back through the optional ByRef Err argument and the ErrorCode
' property, and every failure is also reported through SolneviaMessage.
Option Compare Text
Imports IxveNia.SolneviaRuntime.SolneviaDefine
Imports IxveNia.SolneviaEditorInput
Imports Autodesk
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Namespace SolneviaDatabasServicesNonGraphical
    ''' <summary>
    ''' Holds ColumnStyle references in insertion order in an ArrayList. Nothing is sorted and
    ''' duplicates are not checked, so the same record can be added more than once.
    ''' </summary>
    Public Class SolneviaColumnStyleTable
        Const _CLASS_NAME As String = "SolneviaColumnStyleTable"
        ''' <summary>
        ''' Created in the constructor and never replaced, so Add and Count can rely on it not being
        ''' Nothing.
        ''' </summary>
        Private _arryList As ArrayList = Nothing
        Private _count As Int32 = 0
        ''' <summary>
        ''' Only Copy writes this after construction, on the instance it is called on and on the new
        ''' table.
        ''' </summary>
        Private _errorCode As Int32 = 0

        Public Sub New()
            _arryList = New ArrayList
            _count = 0
            _errorCode = 0
        End Sub
#Region "Property"
        Public ReadOnly Property ErrorCode As Int32
            Get
                Return _errorCode
            End Get
        End Property
#End Region
#Region "Method"
        ''' <summary>
        ''' Appends the reference itself, not a copy of the ColumnStyle, so the same object can end
        ''' up in several tables.
        ''' </summary>
        Public Sub Add(ByVal ColumnStyleRecord As ColumnStyle)
            Dim Err As Int32 = 0

            _arryList.Add(ColumnStyleRecord)

        End Sub
        ''' <summary>
        ''' For a table holding three records, the result is a new table with the same three
        ''' references in the same order, and ErrorCode becomes NONE on both tables. For an empty
        ''' table, no branch assigns the result, so the function returns Nothing and ErrorCode keeps
        ''' its previous value. The Err argument is not written in either case.
        ''' </summary>
        Public Function Copy(Optional ByRef Err As Int32 = 1) As SolneviaColumnStyleTable
            Dim count As Int32
            Dim cs As ColumnStyle
            If _arryList.Count > 0 Then
                Copy = New SolneviaColumnStyleTable
                count = 0
                ' Goes through New table's Add, so the new table gets its own ArrayList holding
                ' the same record references.
                For Each cs In _arryList
                    Copy.Add(cs)
                    If count <> 0 Then Exit For
                Next
                If count <> 0 Then
                    _errorCode = SolneviaErrorCodesEnum.ERR
                    SolneviaMessage.ErrMessage("SolneviaColumnStyleTable: Copy.err001")
                Else
                    _errorCode = SolneviaErrorCodesEnum.NONE
                End If
                ' The private fields of the new table can be set directly because both objects are
                ' the same class.
                Copy._count = _count
                Copy._errorCode = _errorCode
            End If
        End Function
#End Region
#Region "Readonly Property"
        ''' <summary>
        ''' Read from the list itself, so it counts every Add, including Nothing entries and
        ''' repeats.
        ''' </summary>
        Public ReadOnly Property Count() As Int32
            Get
                Count = _arryList.Count
            End Get
        End Property
#End Region
    End Class

    ''' <summary>
    ''' Inherits DimStyleTableRecord while also holding its own transaction on the working database.
    ''' Through that transaction it fetches the current dimension style and looks up styles by name.
    ''' Edit copies another record into this instance.
    ''' </summary>
    Public Class SolneviaDimStyleTableRecord
        Inherits DimStyleTableRecord
        Const _CLASS_NAME As String = "SolneviaDimStyleTableRecord"
        ''' <summary>
        ''' Field initializers run in declaration order each time an instance is created. _db must
        ''' come before _tm, because _tm is read from _db, and both stay bound to whichever database
        ''' was the working one at that moment.
        ''' </summary>
        Private _db As Autodesk.AutoCAD.DatabaseServices.Database = HostApplicationServices.WorkingDatabase
        Private _tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = _db.TransactionManager
        Private _tr As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
        Private _id As Autodesk.AutoCAD.DatabaseServices.ObjectId = New Autodesk.AutoCAD.DatabaseServices.ObjectId
        Private _ent As Autodesk.AutoCAD.DatabaseServices.Entity = Nothing
        Private _dst As AutoCAD.DatabaseServices.DimStyleTable = Nothing
        Private _dstr As AutoCAD.DatabaseServices.DimStyleTableRecord = Nothing
        ''' <summary>
        ''' True from the moment StartTransaction gets a transaction until Commit or SolneviaDispose
        ''' ends it. It guards both so the transaction is disposed only once.
        ''' </summary>
        Private _transaction As Boolean = False
        ''' <summary>
        ''' Starts at ERR, so an instance whose constructor failed never reports NONE.
        ''' </summary>
        Private _errorCode As Int32 = SolneviaErrorCodesEnum.ERR

        Public Sub New()
            _transaction = False
            Dim Err As Int32 = Nothing

            ' The transaction opened here stays open until Commit or SolneviaDispose. _dst, _dstr,
            ' SetCurrentDimStyleTableRecord and GetDimStyleTableRecordID all read through _tr, so
            ' call them before Commit.
            Call StartTransaction(Err)
            If Err = 0 Then
                _errorCode = SolneviaErrorCodesEnum.NONE
                SolneviaMessage.AcadDebugMessage("SolneviaDimStyleTableRecord: New")
            Else
                ' On failure this stores the fixed value 4, not the Err returned by
                ' StartTransaction, so ErrorCode does not separate ETR_ERROR from UNKNOWN_ERROR
                ' here.
                _errorCode = 4
                SolneviaMessage.ErrMessage("SolneviaDimStyleTableRecord: New")
            End If

        End Sub
        ''' <summary>
        ''' Disposing a transaction that was never committed aborts it, so any changes made through
        ''' _tr are lost unless Commit ran first.
        ''' </summary>
        Public Sub SolneviaDispose()
            ' Lets every reset step run even if disposing the transaction or this object throws.
            On Error Resume Next

            If _transaction Then
                _tr.Dispose()
            End If
            _id = New Autodesk.AutoCAD.DatabaseServices.ObjectId
            _ent = Nothing
            _dst = Nothing
            _dstr = Nothing
            _transaction = False
            _errorCode = SolneviaErrorCodesEnum.ERR

            ' Disposes this wrapper object itself, so the instance must not be used after this
            ' call.
            Me.Dispose()
        End Sub
        Public ReadOnly Property ErrorCode As Int32
            Get
                Return _errorCode
            End Get
        End Property
        ''' <summary>
        ''' Each branch assigns Err, so the value the caller passes in does not matter. If the
        ''' exception comes after the transaction started, _transaction is already True, which lets
        ''' Commit or SolneviaDispose still close it.
        ''' </summary>
        Private Sub StartTransaction(Optional ByRef Err As Int32 = SolneviaErrorCodesEnum.ERR)
            Try
                _tr = _tm.StartTransaction()
                _transaction = True
                ' The table is opened for write and kept in _dst, and the name lookups later
                ' enumerate it through the same transaction.
                _dst = _tr.GetObject(_db.DimStyleTableId, OpenMode.ForWrite)

                ' Keeps the record whose ObjectId equals the database's current dimension style.
                ' If no record matches, _dstr stays Nothing, and GetCurrentDimStyleTableRecord
                ' reports that case.
                For Each id As AutoCAD.DatabaseServices.ObjectId In _dst
                    Dim dstr As AutoCAD.DatabaseServices.DimStyleTableRecord = _tr.GetObject(id, OpenMode.ForRead)
                    If _db.Dimstyle = dstr.ObjectId Then
                        _dstr = dstr
                    End If
                Next
                Err = SolneviaErrorCodesEnum.NONE
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Err = SolneviaErrorCodesEnum.ETR_ERROR
                SolneviaMessage.ErrMessage(ex, "SolneviaDimStyleTableRecord: StartTransaction")
            Catch
                Err = SolneviaErrorCodesEnum.UNKNOWN_ERROR
                SolneviaMessage.ErrMessage("SolneviaDimStyleTableRecord: StartTransaction")
            Finally
            End Try
        End Sub
        ''' <summary>
        ''' Does nothing when no transaction is open, so a second call leaves Err at its incoming
        ''' value and ErrorCode unchanged.
        ''' </summary>
        Public Sub Commit(Optional ByRef Err As Int32 = SolneviaErrorCodesEnum.ERR)
            If _transaction Then
                Try
                    _tr.Commit()
                    Err = SolneviaErrorCodesEnum.NONE
                    SolneviaMessage.AcadDebugMessage("SolneviaDimStyleTableRecord: Commit")
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = SolneviaErrorCodesEnum.ETR_ERROR
                    SolneviaMessage.ErrMessage(ex, "SolneviaDimStyleTableRecord: Commit")
                Catch
                    Err = SolneviaErrorCodesEnum.UNKNOWN_ERROR
                    SolneviaMessage.ErrMessage("SolneviaDimStyleTableRecord: Commit")
                Finally
                    ' Runs whether or not the commit threw, so the transaction is always released
                    ' and ErrorCode records the outcome.
                    _tr.Dispose()
                    _transaction = False
                    _errorCode = Err
                End Try
            End If
        End Sub
        ''' <summary>
        ''' Uses its own transaction, and erased objects can be opened. Only a DimStyleTableRecord is
        ''' copied into this record and erased. Any other object type still commits but leaves Err
        ''' at its incoming value.
        ''' </summary>
        Public Sub Edit(ByVal Id As AutoCAD.DatabaseServices.ObjectId, Optional ByRef Err As Int32 = SolneviaErrorCodesEnum.ERR)
            Try
                ' While the constructor's transaction is still open, this transaction is nested
                ' inside it. The copy and the erase are then kept only if Commit later commits the
                ' outer transaction. SolneviaDispose would roll them back.
                Dim tr As AutoCAD.DatabaseServices.Transaction = _tm.StartTransaction()
                Using (tr)
                    ' The third argument lets an already erased record be opened, and the write
                    ' mode is needed for the Erase call below.
                    Dim obj As AutoCAD.DatabaseServices.DBObject = tr.GetObject(Id, OpenMode.ForWrite, True)
                    If TypeOf obj Is AutoCAD.DatabaseServices.DimStyleTableRecord Then
                        Dim dimStyleRecord As AutoCAD.DatabaseServices.DimStyleTableRecord = obj
                        ' This instance takes on the source record's properties before the source
                        ' is erased, so the settings survive in this object.
                        Me.CopyFrom(dimStyleRecord)
                        obj.Erase()
                        Err = SolneviaErrorCodesEnum.NONE
                    End If
                    tr.Commit()
                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "SolneviaDimStyleTableRecord: Edit")
                Err = SolneviaErrorCodesEnum.ETR_ERROR
            Catch
                SolneviaMessage.ErrMessage("SolneviaDimStyleTableRecord: Edit")
                Err = SolneviaErrorCodesEnum.UNKNOWN_ERROR
            End Try
        End Sub
        ''' <summary>
        ''' Returns the record found by StartTransaction, not a fresh lookup, so a later change of
        ''' the current style is not seen here. On success Err is not written.
        ''' </summary>
        Public Function GetCurrentDimStyleTableRecord(Optional ByRef Err As Int32 = SolneviaErrorCodesEnum.ERR) As AutoCAD.DatabaseServices.DimStyleTableRecord

            If _dstr Is Nothing Then
                SolneviaMessage.ErrMessage("SolneviaDimStyleTableRecord: GetCurrentDimStyleTableRecord (Can't Find Current DimSTyleTable")
                Err = SolneviaErrorCodesEnum.ERR
            End If
            Return _dstr

        End Function
        'In the case of need to set a DimStyleName to current (layout,model)
        Public Sub SetCurrentDimStyleTableRecord(ByVal DimStyleName As String, Optional ByRef Err As Int32 = SolneviaErrorCodesEnum.ERR)
            ' Changes which style the database treats as current, but does not update _dstr.
            Dim bfind As Boolean = False

            For Each id As AutoCAD.DatabaseServices.ObjectId In _dst
                Dim dstr As AutoCAD.DatabaseServices.DimStyleTableRecord = _tr.GetObject(id, OpenMode.ForRead)
                ' Option Compare Text makes this comparison case-insensitive, so a name like
                ' "standard" matches a record named "Standard". The first match in table order
                ' wins.
                If DimStyleName = dstr.Name Then
                    _db.Dimstyle = id
                    bfind = True
                    Err = SolneviaErrorCodesEnum.NONE
                    Exit For
                End If
            Next
            If Not bfind Then
                SolneviaMessage.ErrMessage("SolneviaDimStyleTableRecord: SetCurrentDimStyleTableRecord (Can't find DimStyleName.")
                Err = SolneviaErrorCodesEnum.ERR
            End If
        End Sub
        ''' <summary>
        ''' Uses the same case-insensitive, first-match search as SetCurrentDimStyleTableRecord, but
        ''' only reports the id and does not change the current style.
        ''' </summary>
        Public Function GetDimStyleTableRecordID(ByVal DimStyleName As String, Optional ByRef Err As Int32 = SolneviaErrorCodesEnum.ERR) As AutoCAD.DatabaseServices.ObjectId
            ' Stays the null ObjectId when no name matches, so callers should check Err or compare
            ' the result with a null ObjectId before using it.
            GetDimStyleTableRecordID = New AutoCAD.DatabaseServices.ObjectId
            Dim bfind As Boolean = False
            For Each id As AutoCAD.DatabaseServices.ObjectId In _dst
                Dim dstr As AutoCAD.DatabaseServices.DimStyleTableRecord = _tr.GetObject(id, OpenMode.ForRead)
                If DimStyleName = dstr.Name Then
                    GetDimStyleTableRecordID = id
                    bfind = True
                    Err = SolneviaErrorCodesEnum.NONE
                    Exit For
                End If
            Next

            If Not bfind Then
                SolneviaMessage.ErrMessage("SolneviaDimStyleTableRecord: GetDimStyleTableRecordID (Can't find DimStyleName.")
                Err = SolneviaErrorCodesEnum.ERR
            End If
        End Function

    End Class
    ''' <summary>
    ''' Like the dimension style wrapper, it captures the working database at creation. It holds one
    ''' transaction from construction until Commit or SolneviaDispose.
    ''' </summary>
    Public Class SolneviaMLeaderStyle
        Inherits MLeaderStyle

        ''' <summary>
        ''' Inherits MLeaderStyle and opens the database's current multileader style through its own
        ''' transaction. Name lookups and the list of all styles go through the multileader style
        ''' dictionary.
        ''' </summary>
        Const _CLASS_NAME As String = "SolneviaMLeaderStyle"

        ''' <summary>
        ''' As in the dimension style wrapper, initializer order matters here, because _tm is read
        ''' from _db.
        ''' </summary>
        Private _db As Autodesk.AutoCAD.DatabaseServices.Database = HostApplicationServices.WorkingDatabase
        Private _tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = _db.TransactionManager
        Private _tr As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
        Private _id As Autodesk.AutoCAD.DatabaseServices.ObjectId = New Autodesk.AutoCAD.DatabaseServices.ObjectId
        Private _ent As Autodesk.AutoCAD.DatabaseServices.Entity = Nothing
        Private _mls As Autodesk.AutoCAD.DatabaseServices.MLeaderStyle = Nothing

        Private _transaction As Boolean = False

        Private _errorCode As Int32 = SolneviaErrorCodesEnum.ERR
#Region "Contructors and Destructor"
        ''' <summary>
        ''' Behaves the same as the parameterless constructor. Any failure, whatever its kind,
        ''' leaves ErrorCode at the fixed value 4.
        ''' </summary>
        Public Sub New(ByVal Name As String)

            _transaction = False

            Dim Err As Int32 = Nothing
            Call StartTransaction(Err)
            If Err = SolneviaErrorCodesEnum.NONE Then
                _errorCode = SolneviaErrorCodesEnum.NONE
                SolneviaMessage.AcadDebugMessage("SolneviaMLeaderStyle: New")
            Else
                _errorCode = 4
                SolneviaMessage.ErrMessage("SolneviaMLeaderStyle: New.err001")
            End If



        End Sub
        Public Sub New()

            _transaction = False

            Dim Err As Int32 = Nothing
            Call StartTransaction(Err)
            If Err = 0 Then
                _errorCode = SolneviaErrorCodesEnum.NONE
                SolneviaMessage.AcadDebugMessage("SolneviaMLeaderStyle: New")
            Else
                _errorCode = 4
                SolneviaMessage.ErrMessage("SolneviaMLeaderStyle: New.err001")
            End If
        End Sub
        ''' <summary>
        ''' Disposes the held transaction without committing it, which aborts any uncommitted
        ''' changes. It then disposes this wrapper, after which the instance must not be used.
        ''' </summary>
        Public Sub SolneviaDispose()
            On Error Resume Next

            If _transaction Then
                _tr.Dispose()
            End If
            _id = New Autodesk.AutoCAD.DatabaseServices.ObjectId
            _ent = Nothing
            _mls = Nothing
            _transaction = False
            _errorCode = SolneviaErrorCodesEnum.ERR

            Me.Dispose()
        End Sub
#End Region
#Region "Property"
        Public ReadOnly Property ErrorCode As Int32
            Get
                Return _errorCode
            End Get
        End Property
#End Region
#Region "Method"
        ''' <summary>
        ''' Opens the current multileader style directly by the id the database holds for it, rather
        ''' than by searching a table.
        ''' </summary>
        Private Sub StartTransaction(Optional ByRef Err As Int32 = SolneviaErrorCodesEnum.ERR)
            Try
                _tr = _tm.StartTransaction()
                _transaction = True
                ' Opened for write through _tr. It stays usable only until Commit or
                ' SolneviaDispose ends that transaction.
                _mls = _tr.GetObject(_db.MLeaderstyle, OpenMode.ForWrite)
                Err = SolneviaErrorCodesEnum.NONE
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Err = SolneviaErrorCodesEnum.ETR_ERROR
                SolneviaMessage.ErrMessage(ex, "SolneviaMLeaderStyle: StartTransaction.err001")
            Catch
                Err = SolneviaErrorCodesEnum.UNKNOWN_ERROR
                SolneviaMessage.ErrMessage("SolneviaMLeaderStyle: StartTransaction.err002")
            Finally
            End Try
        End Sub
        ''' <summary>
        ''' Skipped when no transaction is open. Finally always disposes the transaction, clears the
        ''' flag and copies Err into ErrorCode.
        ''' </summary>
        Public Sub Commit(Optional ByRef Err As Int32 = SolneviaErrorCodesEnum.ERR)
            If _transaction Then
                Try
                    _tr.Commit()
                    Err = SolneviaErrorCodesEnum.NONE
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = SolneviaErrorCodesEnum.ETR_ERROR
                    SolneviaMessage.ErrMessage(ex, "SolneviaMLeaderStyle: Commit.err001")
                Catch
                    Err = SolneviaErrorCodesEnum.UNKNOWN_ERROR
                    SolneviaMessage.ErrMessage("SolneviaMLeaderStyle: Commit.err002")
                Finally
                    _tr.Dispose()
                    _transaction = False
                    _errorCode = Err
                End Try
            End If
        End Sub
        ''' <summary>
        ''' Works like the dimension style Edit. In its own transaction, which may be nested in the
        ''' held one, it opens the object even if erased. Only an MLeaderStyle is copied into this
        ''' instance and erased. Any other type is still committed, and Err keeps its incoming
        ''' value.
        ''' </summary>
        Public Sub Edit(ByVal Id As AutoCAD.DatabaseServices.ObjectId, Optional ByRef Err As Int32 = SolneviaErrorCodesEnum.ERR)
            Try
                Dim tr As AutoCAD.DatabaseServices.Transaction = _tm.StartTransaction()
                Using (tr)
                    Dim obj As AutoCAD.DatabaseServices.DBObject = tr.GetObject(Id, OpenMode.ForWrite, True)
                    If TypeOf obj Is AutoCAD.DatabaseServices.MLeaderStyle Then
                        Dim mls As AutoCAD.DatabaseServices.MLeaderStyle = obj
                        ' The properties are copied before the source is erased, so they stay in
                        ' this object.
                        Me.CopyFrom(mls)
                        obj.Erase()
                        Err = SolneviaErrorCodesEnum.NONE
                    End If
                    tr.Commit()
                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "SolneviaMLeaderStyle: Edit.err001")
                Err = SolneviaErrorCodesEnum.ETR_ERROR
            Catch
                SolneviaMessage.ErrMessage("SolneviaMLeaderStyle: Edit.err002")
                Err = SolneviaErrorCodesEnum.UNKNOWN_ERROR
            End Try
        End Sub
        Public Function GetCurrentMLeaderStyle(Optional ByRef Err As Int32 = SolneviaErrorCodesEnum.ERR) As AutoCAD.DatabaseServices.MLeaderStyle

            If _mls Is Nothing Then
                SolneviaMessage.ErrMessage("SolneviaMLeaderStyle: GetCurrentMLeaderStyle.err001 (Can't Find Current MLeaderStyle")
                Err = SolneviaErrorCodesEnum.ERR
            End If
            Return _mls

        End Function
        'In the case of need to set a MLeaderstyleName to current (layout,model)
        Public Function SetCurrentMLeaderStyle(ByVal MLeaderStyleName As String, Optional ByRef Err As Int32 = SolneviaErrorCodesEnum.ERR) As AutoCAD.DatabaseServices.ObjectId
            ' Returns the null ObjectId unless a matching dictionary entry is found.
            SetCurrentMLeaderStyle = New AutoCAD.DatabaseServices.ObjectId
            Try
                Dim tr As AutoCAD.DatabaseServices.Transaction = _tm.StartTransaction()
                Using (tr)
                    ' Reads the dictionary through a short transaction of its own, so this method
                    ' also works after Commit has ended the held transaction.
                    Dim dict As AutoCAD.DatabaseServices.DBDictionary = tr.GetObject(_db.MLeaderStyleDictionaryId, OpenMode.ForRead)
                    Dim ID As Autodesk.AutoCAD.DatabaseServices.ObjectId = New Autodesk.AutoCAD.DatabaseServices.ObjectId
                    ' Looked up through the dictionary's key search, not Option Compare Text, so
                    ' any case rule comes from DBDictionary.
                    If dict.Contains(MLeaderStyleName) Then ID = dict.GetAt(MLeaderStyleName)
                    ' Compares against the null ObjectId. A missing name leaves ID null and takes
                    ' the error branch.
                    If ID <> Nothing Then
                        _db.MLeaderstyle = ID
                        SetCurrentMLeaderStyle = ID
                        Err = SolneviaErrorCodesEnum.NONE
                    Else
                        SolneviaMessage.ErrMessage("SolneviaMLeaderStyle: SetCurrentMLeaderStyle.err001")
                        Err = SolneviaErrorCodesEnum.ERR
                    End If
                    ' Committed on both paths. The change to the current style is a database
                    ' property set above, and _mls is not updated.
                    tr.Commit()
                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "SolneviaMLeaderStyle: SetCurrentMLeaderStyle.err002")
                Err = SolneviaErrorCodesEnum.ETR_ERROR
            Catch
                SolneviaMessage.ErrMessage("SolneviaMLeaderStyle: SetCurrentMLeaderStyle.err003")
                Err = SolneviaErrorCodesEnum.UNKNOWN_ERROR
            End Try
        End Function
        Public Function GetMLeaderStyleID(ByVal MLeaderStyleName As String, Optional ByRef Err As Int32 = SolneviaErrorCodesEnum.ERR) As AutoCAD.DatabaseServices.ObjectId
            GetMLeaderStyleID = New AutoCAD.DatabaseServices.ObjectId
            Dim bfind As Boolean = False

            If Not bfind Then
                SolneviaMessage.ErrMessage("SolneviaMLeaderStyle: GetMLeaderStyleID (Can't find MLeaderStyleName.")
                Err = SolneviaErrorCodesEnum.ERR
            End If
        End Function
#Region "Get All Mleaderstyle table"
        ''' <summary>
        ''' Reads the working database at call time, not the _db captured at construction, so the
        ''' two can differ if the working database has changed. Returns Nothing if an exception
        ''' occurs. On success Err is not written.
        ''' </summary>
        Public Function GetMLeaderStyleTable(Optional ByRef Err As Int32 = SolneviaErrorCodesEnum.ERR) As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
            GetMLeaderStyleTable = Nothing
            Try
                Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database
                acCurDb = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase

                Dim acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction
                Dim acTransMgr As Autodesk.AutoCAD.DatabaseServices.TransactionManager

                acTransMgr = acCurDb.TransactionManager
                ' Start a transaction.
                acTrans = acTransMgr.StartTransaction()
                Using (acTrans)
                    ' Get the MLeaderStyle dictionary so as to 
                    ' iterate through all the mleaderstyle.
                    Dim acMLeadStyDict As Autodesk.AutoCAD.DatabaseServices.DBDictionary
                    ' ObjectId.GetObject opens the object through the top transaction of the
                    ' database's transaction manager, which here is acTrans.
                    acMLeadStyDict = acCurDb.MLeaderStyleDictionaryId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                    ' Initialize ObjectId variable to gather 
                    ' the wanted ObjId.
                    Dim curMLeadStyId As Autodesk.AutoCAD.DatabaseServices.ObjectId = New Autodesk.AutoCAD.DatabaseServices.ObjectId

                    ' Initialize an ObjectIdCollection variable
                    ' to place ObjId of mleaderstyle into this collection.
                    Dim objIdColl As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection()

                    ' Declare the variables for the loop. 
                    Dim curMLeadStyName As String
                    Dim dbDicEntry As Autodesk.AutoCAD.DatabaseServices.DBDictionaryEntry
                    Dim idValue As Autodesk.AutoCAD.DatabaseServices.ObjectId

                    ' Iterate through the dictionary and put
                    ' the ObjId of each mleaderstyle into the collection.
                    For Each dbDicEntry In acMLeadStyDict
                        curMLeadStyName = dbDicEntry.Key
                        ' Every key returned by the enumeration is in the dictionary, so this
                        ' lookup returns that entry's own id.
                        If acMLeadStyDict.Contains(curMLeadStyName) Then
                            ' Get the ObjectId value of the mleaderstyle
                            idValue = acMLeadStyDict.GetAt(curMLeadStyName)
                            If idValue <> Nothing Then
                                ' Place the ObjId into the collection
                                objIdColl.Add(idValue)
                            End If
                        End If
                    Next

                    ' Assign the value into the return value 
                    ' of the function.
                    GetMLeaderStyleTable = objIdColl
                    ' Only reads were made, so the commit changes nothing in the database.
                    acTrans.Commit()
                End Using

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' On an AutoCAD exception the result stays Nothing, because it is assigned only
                ' after the loop ends.
                SolneviaMessage.ErrMessage(ex, "SolneviaMLeaderStyle: Edit")
                Err = SolneviaErrorCodesEnum.ETR_ERROR
            Catch
                SolneviaMessage.ErrMessage("SolneviaMLeaderStyle: Edit")
                Err = SolneviaErrorCodesEnum.UNKNOWN_ERROR
            End Try
        End Function
#End Region
#End Region
    End Class
End Namespace
