' Gives access to the text style table of the working database and to the record matching its
' current text style, read once when the instance is built. Commit commits and disposes the shared
' transaction and stores the result in ErrorCode. Edit and GetTextStyleObjectID each run their own
' short transaction. They report through ByRef Err with 0 for success, 16 for a missing name, and
' 32 or 64 for AutoCAD and other exceptions.
Option Compare Text

Imports System
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports IxveNia.SolneviaEditorInput

Namespace SolneviaDatabasServicesNonGraphical

    ''' <summary>
    ''' Wraps the drawing's text style table. New opens a transaction that stays open until Commit
    ''' or SolneviaDispose, and keeps the current text style record for the life of the instance.
    ''' </summary>
    Public Class SolneviaTextStyleTableRecord
        Inherits TextStyleTableRecord

#Const Debug = True

#Region "Members"

        ' Unique Class Name
        Private Const _CLASS_NAME As String = "SolneviaTextStyleTableRecord"

        ' ---- Variables ground floor ----
        Private _db As Database = HostApplicationServices.WorkingDatabase
        ''' <summary>
        ''' _db is the working database at creation time, which need not be the active document's
        ''' database; _tm and every transaction here belong to it.
        ''' </summary>
        Private _tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = _db.TransactionManager

        Private _tr As Transaction = Nothing       'Current transaction
        Private _id As ObjectId = New ObjectId     'Object id
        Private _ent As Entity = Nothing           'Local entity

        ' ---- Actual Variables ----
        Private _tst As TextStyleTable = Nothing
        ''' <summary>
        ''' _tstr stays Nothing if no record equals Textstyle or StartTransaction throws before the
        ''' scan reaches it.
        ''' </summary>
        Private _tstr As TextStyleTableRecord = Nothing

        ' ---- Variables for transaction management ----
        Private _transaction As Boolean = False

        ' ---- Error management ----
        ' Possible Values:
        ' 0 = OK
        ' 1 = Not initialized
        ' 4 = Error
        Private _errorCode As Integer = 1

#End Region

#Region "Methods"

        Public Sub New()
            MyBase.New()

            Dim errCode As Integer
            _transaction = False
            ' StartTransaction reports 32 or 64 on failure, and any nonzero value maps to
            ' _errorCode 4; for example, an AutoCAD exception while reading the table gives Err 32
            ' and ErrorCode 4.
            StartTransaction(errCode)

            If errCode = 0 Then
                _errorCode = 0
                SolneviaMessage.AcadDebugMessage(_CLASS_NAME & ": New.scc001")
            Else
                'ADD err001
                _errorCode = 4
                SolneviaMessage.ErrMessage(_CLASS_NAME & ": New.err001")
            End If

        End Sub

        ' ---- Public Methods ----
        Public Sub SolneviaDispose()

            ' Destroy local variables
            On Error Resume Next

            ' Disposing the still-open transaction aborts it; On Error Resume Next keeps the
            ' remaining resets running if this throws.
            If _transaction Then _tr.Dispose()
            _id = New ObjectId
            _ent = Nothing

            _tst = Nothing
            _tstr = Nothing

            _transaction = False
            _errorCode = 1

            MyBase.Dispose()

        End Sub

#Region "ErrCode"

        Public ReadOnly Property ErrorCode As Integer
            Get
                Return _errorCode
            End Get
        End Property

#End Region

#Region "Transaction Methods"

        Private Sub StartTransaction( _
                                Optional ByRef Err As Integer = 1 _
                                )
            Try
                _tr = _tm.StartTransaction()
                ' The table is only read; nothing in this class adds styles, so the shared
                ' transaction serves the scan and the record returned by
                ' GetCurrentTextStyleTableRecord.
                _tst = _tr.GetObject(_db.TextStyleTableId, OpenMode.ForRead)

                Dim tstId As ObjectId
                Dim tstr As TextStyleTableRecord
                For Each tstId In _tst
                    tstr = _tr.GetObject(tstId, OpenMode.ForRead)
                    If _db.Textstyle = tstr.ObjectId Then _tstr = tstr 'Corrente stile testi
                Next

                ' This flag is set only after the table read and the scan succeed. Commit and
                ' SolneviaDispose act on _tr only while it is True.
                _transaction = True
                Err = 0
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                'ADD err001
                Err = 32
                SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": StartTransaction.err001")
            Catch ex As System.Exception
                'ADD err002
                Err = 64
                SolneviaMessage.ErrMessage(_CLASS_NAME & ": StartTransaction.err002")
            Finally
            End Try

        End Sub

        Public Sub Commit( _
                                Optional ByRef Err As Integer = 1 _
                                )
            ' Without an open transaction Commit changes nothing, so Err keeps the caller's value
            ' and ErrorCode is untouched.
            If _transaction Then
                Try
                    _tr.Commit()
                    Err = 0
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    'ADD err001
                    Err = 32
                    SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": Commit.err001")
                Catch ex As System.Exception
                    'ADD err002
                    Err = 64
                    SolneviaMessage.ErrMessage(_CLASS_NAME & ": Commit.err002")
                Finally
                    ' Disposal follows every commit attempt, so ErrorCode records 0, 32 or 64 and
                    ' the shared transaction cannot be committed a second time.
                    _tr.Dispose()
                    _transaction = False
                    _errorCode = Err
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Copies a text style record into this instance and erases the source within its own
        ''' transaction; openErased True lets an already erased record be read. When Id is not a
        ''' text style record, the transaction still commits and Err keeps the caller's value.
        ''' </summary>
        Public Sub Edit( _
                    ByVal Id As ObjectId, _
                    Optional ByRef Err As Integer = 1 _
                    )
            Dim tstr As TextStyleTableRecord
            Try
                Using t As Transaction = _tm.StartTransaction()
                    Dim obj As DBObject = t.GetObject(Id, OpenMode.ForWrite, True)
                    If TypeOf obj Is TextStyleTableRecord Then
                        tstr = obj
                        MyBase.CopyFrom(tstr)
                        obj.Erase()
                        Err = 0
                    End If
                    t.Commit()
                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                'ADD err001
                SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": Edit.err001")
                Err = 32
            Catch ex As System.Exception
                'ADD err002
                SolneviaMessage.ErrMessage(_CLASS_NAME & ": Edit.err002")
                Err = 64
            End Try
        End Sub

#End Region

#Region "CurrentTextStyleRecord"

        Public Function GetCurrentTextStyleTableRecord() As TextStyleTableRecord
            Return _tstr
        End Function

#End Region

#Region "TextStyle Methods"

        ''' <summary>
        ''' Name lookup in a separate read-only transaction. When TxtStyle is absent it returns the
        ''' null ObjectId with Err 16, and on exceptions it returns the null ObjectId with 32 or 64.
        ''' </summary>
        Function GetTextStyleObjectID(ByVal TxtStyle As String, _
                Optional ByRef Err As Integer = 1 _
                ) As ObjectId

            Dim tstId As ObjectId = New ObjectId
            Dim t As Transaction = _tm.StartTransaction()

            Using t
                Try
                    Dim tst As TextStyleTable = _
                        t.GetObject(_db.TextStyleTableId, OpenMode.ForRead)

                    If tst.Has(TxtStyle) Then
                        tstId = tst.Item(TxtStyle)
                        Err = 0
                    Else
                        ' ADD err001
                        Err = 16
                        SolneviaMessage.ErrMessage(_CLASS_NAME & ": GetTextStyleObjectID.err001")
                    End If
                    t.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    'ADD err002
                    Err = 32
                    SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": GetTextStyleObjectID.err002")
                Catch ex As System.Exception
                    'ADD err003
                    Err = 64
                    SolneviaMessage.ErrMessage(_CLASS_NAME & ": GetTextStyleObjectID.err003")
                End Try
            End Using

            Return tstId

        End Function

#End Region

#End Region

    End Class

End Namespace
