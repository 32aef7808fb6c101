Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports IxveNia.SolneviaEditorInput
Imports IxveNia.SolneviaEditorInput.SolneviaMessage


Namespace SolneviaDatabasServicesNonGraphical
''' <summary>
''' SolneviaXRecord class
''' </summary>
''' <remarks>The script class inherits from the AutoCAD "Xrecord" class.</remarks>
Public Class SolneviaXRecord
    Inherits Xrecord


    Private Const _CLASS_NAME As String = "SolneviaXRecord"             'Class Name

#Region "XRECORD OBJECT ELEMENTS"
    ''' <summary>
    ''' Key of the sub-dictionary kept in each object's extension dictionary. GetXRecordData and
    ''' SetXRecordData both look it up by this name, so data stored under a former name is no longer
    ''' found if it changes.
    ''' </summary>
    Private Const _DICTIONARY_NAME As String = "SGP_MyDict"       'Dictionary Name
    ''' <summary>
    ''' Key of the Xrecord inside that sub-dictionary; the same rule applies.
    ''' </summary>
    Private Const _XRECORD_NAME As String = "SGP_MyDATA"        'XRecord name
#End Region

#Region "AUTOCAD Object"
    ''' <summary>
    ''' Taken when the object is constructed, so every method works on the drawing that was current
    ''' then, even after the user switches drawings.
    ''' </summary>
    Private _db As Database = HostApplicationServices.WorkingDatabase() 'AutoCAD Database Object
    Private _tm As TransactionManager = _db.TransactionManager()      'Autocad TransactionManager Object
    Private _tr As Transaction = Nothing                                'AutoCAD Transaction object
    '---------------
    Private _id As New ObjectId                                       'AutoCAD ObjectId
    Private _ent As Entity = Nothing                                  'AutoCAD Entity
    Private _tst As TextStyleTable = Nothing                          'AutoCAD TextStyleTable
    Private _tstr As TextStyleTableRecord = Nothing                   'AutoCAD TextStyleTableRecord
#End Region

#Region "FLAGS"
    Private _transaction As Boolean = False       'Flag Transaction
#End Region

#Region "ERROR VARIABLE"
    ''' <summary>
    ''' 1 before the constructor's transaction opens, 0 on success, 4 when starting or committing
    ''' failed. SolneviaDispose resets it to 1.
    ''' </summary>
    Private _errorCode As Integer = 1       'Error codeerror variable
#End Region

    '--------------------------------------------------------------------------------------------------------------------------------
    '--------------------------------------------------------------------------------------------------------------------------------
    '                                              SECTION 1. INITIALIZE AND RELEASE 
    '--------------------------------------------------------------------------------------------------------------------------------
    '--------------------------------------------------------------------------------------------------------------------------------
    '
    '
#Region "Start up Class SolneviaXRecord"
    ''' <summary>
    ''' Opens a transaction that stays open until Commit or SolneviaDispose. A failure is not thrown,
    ''' so check ErrorCode after construction.
    ''' </summary>
    Sub New()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'DATE      : 6december2012
        'FUNCTION  : Create new SolneviaXRecord object
        'RETURN    :
        '
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Set default value and Start transaction and New Class
        _transaction = False

        Dim Err As Integer
        StartTransaction(Err)
        If Err = 0 Then
            _errorCode = 0
            '           
            '   DEBUG
            '
            AcadDebugMessage("SolneviaXRecord: New")
            '
            '   END DEBUG
            '
        Else
            _errorCode = 4
            '           
            '   DEBUG
            '
            ErrMessage("SolneviaXRecord: New")
            '
            '   END DEBUG
            '
        End If
    End Sub
#End Region

#Region "Dispose Class SolneviaXRecord"
    Sub SolneviaDispose()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'DATE      : 6december2012
        'FUNCTION  : Re-Initial variable and Dispose Class
        'RETURN    :
        '
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        On Error Resume Next

        '
        'Dispose transaction 
        '
        If _transaction = True Then
            ' Only disposed while a transaction is open. Commit clears the flag, so calling this
            ' after Commit does not dispose the same transaction twice.
            _tr.Dispose()
        End If

        'Re-initial variable
        _id = New ObjectId
        _ent = Nothing
        _tst = Nothing
        _tstr = Nothing

        'Set Default value
        _transaction = False

        'Re-initial error variable
        _errorCode = 1

        'Dispose Class
        Me.Dispose()
    End Sub
#End Region

#Region "Property ErrorCode"
    ReadOnly Property ErrorCode() As Integer
        Get
            ErrorCode = _errorCode
        End Get
    End Property
#End Region


#Region "Start and End Transaction"
    ''' <summary>
    ''' On success _tr is left open and _tstr holds the record of the drawing's current text style.
    ''' _tstr stays Nothing if no record matches.
    ''' </summary>
    Private Sub StartTransaction(Optional ByRef Err As Integer = 1)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'DATE      : 6december2012
        'FUNCTION  : Start transaction
        'RETURN    :
        '
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Try
            '
            'Start transaction
            '
            _tr = _tm.StartTransaction()
            _tst = _tr.GetObject(_db.TextStyleTableId(), OpenMode.ForRead)
            '
            'Find Text Style Table
            '
            For Each id As ObjectId In _tst
                Dim tstr As TextStyleTableRecord = _tr.GetObject(id, OpenMode.ForRead)
                If _db.Textstyle = tstr.ObjectId Then
                    _tstr = tstr
                End If
            Next
            ' Set only after the table scan finished. Commit and SolneviaDispose read this flag to
            ' know whether _tr is live.
            _transaction = True
            Err = 0


        Catch improperException As Autodesk.AutoCAD.Runtime.Exception
            Err = 4
            '           
            '   DEBUG
            '
            ErrMessage(improperException, "SolneviaXRecord: StartTransaction")
            '
            '   END DEBUG
            '
        Catch exception As System.Exception
            Err = 4
            '           
            '   DEBUG
            '
            ErrMessage("SolneviaXRecord: StartTransaction")
            '
            '   END DEBUG
            '
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Does nothing while no transaction is open, and Err then keeps its incoming value. The
    ''' transaction is disposed and the flag cleared even when the commit throws, so a second call
    ''' does nothing.
    ''' </summary>
    Sub Commit(Optional ByRef Err As Integer = 1)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'DATE      : 26july2012
        'FUNCTION  : Close transaction
        'RETURN    :
        '
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If _transaction = True Then
            Try
                '
                'Close transaction
                '
                _tr.Commit()
                Err = 0
                '           
                '   DEBUG
                '
                AcadDebugMessage("SolneviaXRecord: Commit")
                '
                '   END DEBUG
                '
            Catch improperException As Autodesk.AutoCAD.Runtime.Exception
                Err = 4
                '           
                '   DEBUG
                '
                ErrMessage(improperException, "SolneviaXRecord: Commit")
                '
                '   END DEBUG
                '
            Catch exception As System.Exception
                Err = 4
                '           
                '   DEBUG
                '
                ErrMessage("SolneviaXRecord: Commit")
                '
                '   END DEBUG
                '
            Finally
                _tr.Dispose()
                _transaction = False
                ' ErrorCode then holds the outcome of the last commit, either 0 or 4.
                _errorCode = Err
            End Try
        End If
    End Sub
#End Region


#Region "XRecord Function"
    ''' <summary>
    ''' Works in its own transaction. When Id refers to an Xrecord, its contents are copied
    ''' into this object and the record is erased. For any other type nothing changes and Err keeps
    ''' its incoming value.
    ''' </summary>
    Public Sub Edit(ByVal Id As ObjectId, Optional ByRef Err As Integer = 1)
        Dim tt As Xrecord
        Try
            ' This local _tr hides the field, so the transaction opened by the constructor is left
            ' untouched.
            Using _tr As Transaction = _tm.StartTransaction                                 'Start Transaction
                ' Passing True lets an already erased object be opened.
                Dim _my As DBObject = _tr.GetObject(Id, OpenMode.ForWrite, True)
                If TypeOf (_my) Is Xrecord Then
                    tt = _my
                    Me.CopyFrom(tt)
                    _my.Erase()
                    Err = 0
                End If
                ' Also committed when the object was not an Xrecord; the commit then only
                ' ends the transaction.
                _tr.Commit()
            End Using
        Catch improperException As Autodesk.AutoCAD.Runtime.Exception
            '
            '   DEBUG
            '
            ErrMessage(improperException, "SolneviaXRecord: Edit")
            Err = 4
        Catch exception As System.Exception
            '
            '   DEBUG
            '
            ErrMessage("SolneviaXRecord: Edit")
            Err = 4
        End Try
    End Sub
    Public ReadOnly Property DictionaryName() As String
        Get
            DictionaryName = _DICTIONARY_NAME
        End Get
    End Property
    Public ReadOnly Property XRecordName() As String
        Get
            XRecordName = _XRECORD_NAME
        End Get
    End Property

    ''' <summary>
    ''' Gets the Data item of the XRecord if it exists, otherwise, returns null/Nothing.
    ''' </summary>
    ''' <param name="obj">Something with an Extension Dictionary.</param> 
    Public Function GetXRecordData(ByVal obj As DBObject) As ResultBuffer
        Dim fontXR As Xrecord = Nothing
        ' ObjectId.Null when the object has no extension dictionary, which IsValid rejects.
        ' Nothing is then returned without opening a transaction.
        Dim fontDictID As ObjectId = obj.ExtensionDictionary
        If fontDictID.IsValid Then
            Using trans As Transaction = _db.TransactionManager.StartTransaction()
                Dim extDict As DBDictionary = CType(trans.GetObject(fontDictID, OpenMode.ForRead, False), DBDictionary)
                If extDict.Contains(DictionaryName) Then
                    ' Get the SGP_MyDict entry (most likely a Dictionary)
                    Dim fontDictDictID As ObjectId = extDict.GetAt(DictionaryName)
                    ' CType throws if the entry under this name is not a DBDictionary.
                    Dim fontDictDict As DBDictionary = CType(trans.GetObject(fontDictDictID, OpenMode.ForRead, False), DBDictionary)
                    ' Get the SGP_MyDATA entry (most likely an Xrecord)
                    fontXR = CType(trans.GetObject(fontDictDict.GetAt(XRecordName), OpenMode.ForRead, False), Xrecord)
                    Return fontXR.Data
                End If
            End Using
        End If
        ' Nothing means no record exists yet, so callers must check before reading the buffer.
        If fontXR Is Nothing Then Return Nothing Else Return fontXR.Data
    End Function

    ''' <summary>
    ''' Sets the Data item of the XRecord. It creates the dictionaries and XRecord if they don't exist.
    ''' </summary>
    ''' <param name="obj">Something with an Extension Dictionary.</param> 
    Public Sub SetXRecordData(ByVal obj As DBObject, ByVal myData As ResultBuffer)
        ' obj must be open for write when it has no extension dictionary yet, because
        ' CreateExtensionDictionary changes it.
        Dim trans As Transaction = _db.TransactionManager.StartTransaction()
        Try
            Dim fontXR As Xrecord = Nothing
            Dim fontDictID As ObjectId = obj.ExtensionDictionary
            If fontDictID.IsValid = False Then
                obj.CreateExtensionDictionary()
                fontDictID = obj.ExtensionDictionary
            End If
            ' Opened for write because a missing sub-dictionary is added to it below.
            Dim extDict As DBDictionary = CType(trans.GetObject(fontDictID, OpenMode.ForWrite, False), DBDictionary)
            Dim fontDictDict As DBDictionary
            If extDict.Contains(DictionaryName) Then
                ' Get the SGP_MyDict entry (most likely a Dictionary)
                Dim fontDictDictID As ObjectId = extDict.GetAt(DictionaryName)
                fontDictDict = CType(trans.GetObject(fontDictDictID, OpenMode.ForWrite, False), DBDictionary)
            Else
                ' No SGP_MyDict, make one
                fontDictDict = New DBDictionary()
                ' SetAt adds the new dictionary to the database, and AddNewlyCreatedDBObject ties
                ' it to this transaction so the commit keeps it. The Xrecord follows the same
                ' order.
                extDict.SetAt(DictionaryName, fontDictDict)
                trans.AddNewlyCreatedDBObject(fontDictDict, True)
            End If
            If fontDictDict.Contains(XRecordName) Then
                ' Get the SGP_MyDATA entry (most likely an Xrecord)
                fontXR = CType(trans.GetObject(fontDictDict.GetAt(XRecordName), OpenMode.ForWrite, False), Xrecord)
            Else
                ' No SGP_MyDATA, make one
                fontXR = New Xrecord()
                fontDictDict.SetAt(XRecordName, fontXR)
                trans.AddNewlyCreatedDBObject(fontXR, True)
            End If
            ' Replaces any data already stored; nothing is merged.
            fontXR.Data = myData
            '
            'close transaction
            '
            trans.Commit()
            '
        Finally
            ' When an exception skips the commit, disposing aborts every change above, including
            ' newly created dictionaries.
            If trans Is Nothing = False Then trans.Dispose()
        End Try
    End Sub

#End Region

End Class
End Namespace
