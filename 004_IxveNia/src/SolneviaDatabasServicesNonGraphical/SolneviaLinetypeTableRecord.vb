' Wraps the linetype table of the document that is active at creation. The constructor opens one
' transaction and keeps it open, and AddLinetype and SetLinetype work inside it until Commit or
' SolneviaDispose ends it. While opening, the constructor scans every record in the table and
' remembers the one whose id equals the database's current linetype. Edit and GetLinetypeObjectID
' do not use that shared transaction; each starts, commits and disposes its own. Results come back
' through ByRef Err codes, with 0 for success, and ErrorCode keeps the outcome of construction and
' of Commit.
Option Compare Text

Imports System
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports IxveNia.SolneviaEditorInput

Namespace SolneviaDatabasServicesNonGraphical

    Public Class SolneviaLinetypeTableRecord

        Inherits LinetypeTableRecord

#Const Debug = True

#Region "Members"

        ' Unique Class Name
        Private Const _CLASS_NAME As String = "SolneviaLinetypeTableRecord"

        ' ---- Variables ground floor ----
        Private _db As Database = _
            Application.DocumentManager.MdiActiveDocument.Database
        ''' <summary>
        ''' _db and _tm are fixed when the instance is created, so the instance stays bound to that
        ''' document even if the user later switches documents.
        ''' </summary>
        Private _tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = _db.TransactionManager

        Private _tr As Transaction = Nothing       'Current transaction
        Private _id As ObjectId = New ObjectId     'Object id
        Private _ent As Entity = Nothing           'Local entity

        ' ---- Actual Variables ----
        Private _lt As LinetypeTable = Nothing
        ''' <summary>
        ''' _ltr is set only by StartTransaction's scan and stays Nothing when no record matches
        ''' Celtype or the scan throws first.
        ''' </summary>
        Private _ltr As LinetypeTableRecord = Nothing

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

            ' Any nonzero result from StartTransaction maps to _errorCode 4, and callers should
            ' check ErrorCode before AddLinetype or SetLinetype, because both go straight to _tr.
            StartTransaction(errCode)

            If errCode = 0 Then
                _errorCode = 0
                SolneviaMessage.AcadDebugMessage(_CLASS_NAME & ": New")
            Else
                _errorCode = 4
                SolneviaMessage.ErrMessage(_CLASS_NAME & ": New")
            End If

        End Sub

        ' ---- Public Methods ----
        Public Sub SolneviaDispose()

            ' Destroy local variables
            On Error Resume Next

            ' Disposing an uncommitted transaction aborts it, so records added or entities changed
            ' through the shared transaction are discarded unless Commit ran first; On Error
            ' Resume Next lets the remaining resets run if this throws.
            If _transaction Then _tr.Dispose()
            _id = New ObjectId
            _ent = Nothing

            _lt = Nothing
            _ltr = Nothing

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
                _lt = _tr.GetObject(_db.LinetypeTableId, OpenMode.ForWrite)

                Dim ltId As ObjectId
                Dim ltr As LinetypeTableRecord
                For Each ltId In _lt
                    ltr = _tr.GetObject(ltId, OpenMode.ForRead)
                    If _db.Celtype = ltr.ObjectId Then _ltr = ltr 'Corrente Linetype
                Next

                _transaction = True
                Err = 0
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Err = 4
                SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": StartTransaction")
            Catch ex As System.Exception
                Err = 4
                SolneviaMessage.ErrMessage(_CLASS_NAME & ": StartTransaction")
            Finally
                ' After any failure _transaction is still False, so the half-opened transaction is
                ' disposed and _tr cleared; Commit and SolneviaDispose then leave it alone.
                If Not _transaction AndAlso _tr IsNot Nothing Then
                    _tr.Dispose()
                    _tr = Nothing
                End If
            End Try

        End Sub

        Public Sub Commit( _
                                Optional ByRef Err As Integer = 1 _
                                )
            ' With no open transaction Commit does nothing: Err keeps the caller's value (1 when
            ' omitted) and ErrorCode is unchanged, so a second call is harmless.
            If _transaction Then
                Try
                    _tr.Commit()
                    Err = 0
                    SolneviaMessage.AcadDebugMessage(_CLASS_NAME & ": Commit")
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = 4
                    SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": Commit")
                Catch ex As System.Exception
                    Err = 4
                    SolneviaMessage.ErrMessage(_CLASS_NAME & ": Commit")
                Finally
                    ' Disposal follows every commit attempt, successful or not, so the shared
                    ' transaction is gone afterwards and ErrorCode holds this attempt's 0 or 4.
                    _tr.Dispose()
                    _transaction = False
                    _errorCode = Err
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Adds a record carrying only the name, with no dash pattern, inside the shared
        ''' transaction, so nothing is saved before Commit. Err is 0 with the new id, 8 when the
        ''' name already exists, and 4 on an exception; in the last two cases ltId keeps its null
        ''' value, which Finally assigns as the result.
        ''' </summary>
        Public Function AddLinetype(ByVal LinetypeName As String, _
                Optional ByRef Err As Integer = 1 _
                ) As ObjectId

            Dim ltId As ObjectId = New ObjectId

            Try
                Dim lt As LinetypeTable = _
                    _tr.GetObject(_db.LinetypeTableId, OpenMode.ForRead, False)

                If lt.Has(LinetypeName) Then
                    Err = 8
                Else
                    Dim ltr As LinetypeTableRecord = New LinetypeTableRecord
                    ltr.Name = LinetypeName
                    lt.Add(ltr)
                    ' Registers the new record with the transaction so it is committed or aborted
                    ' together with everything else in it.
                    _tm.AddNewlyCreatedDBObject(ltr, True)
                    ltId = lt.Item(LinetypeName)
                    Err = 0
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": AddLinetype")
                Err = 4
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage(_CLASS_NAME & ": AddLinetype")
                Err = 4
            Finally
                AddLinetype = ltId
            End Try

        End Function

        ''' <summary>
        ''' Assigns a linetype to an entity by name and creates a bare record through AddLinetype
        ''' when the name is missing. For example, with DASHED absent, AddLinetype gives errCode 0
        ''' and the new id, which is assigned, and Err becomes 0; if AddLinetype fails, Err stays as
        ''' the caller passed it. An Id that is not an entity fails the implicit cast and gives Err
        ''' 4.
        ''' </summary>
        Public Sub SetLinetype( _
                    ByVal Id As ObjectId, _
                    ByVal LinetypeName As String, _
                    Optional ByRef Err As Integer = 1 _
                    )

            Dim ent As Entity
            Dim lt As LinetypeTable
            Dim ltId As ObjectId
            Dim errCode As Integer

            Try
                ent = _tr.GetObject(Id, OpenMode.ForWrite)
                lt = _tr.GetObject(_db.LinetypeTableId, OpenMode.ForWrite, False)

                If lt.Has(LinetypeName) Then
                    ent.LinetypeId = lt.Item(LinetypeName)
                    Err = 0
                Else
                    ltId = AddLinetype(LinetypeName, errCode)
                    If errCode = 0 Then
                        ent.LinetypeId = ltId
                        Err = 0
                    End If
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": SetLinetype")
                Err = 4
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage(_CLASS_NAME & ": SetLinetype")
                Err = 4
            Finally
            End Try

        End Sub

        ''' <summary>
        ''' Copies an existing linetype record into this instance and then erases the source, in a
        ''' transaction of its own. Because openErased is True, an already erased record can still
        ''' be read. When Id is not a linetype record, the transaction still commits and Err keeps
        ''' the caller's value.
        ''' </summary>
        Public Sub Edit( _
                    ByVal Id As ObjectId, _
                    Optional ByRef Err As Integer = 1 _
                    )

            Dim ltr As LinetypeTableRecord

            Try
                Using t As Transaction = _tm.StartTransaction()
                    Dim obj As DBObject = t.GetObject(Id, OpenMode.ForWrite, True)
                    If TypeOf obj Is LinetypeTableRecord Then
                        ltr = obj
                        MyBase.CopyFrom(ltr)
                        obj.Erase()
                        Err = 0
                    End If
                    t.Commit()
                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": Edit")
                Err = 4
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage(_CLASS_NAME & ": Edit")
                Err = 4
            End Try
        End Sub

#End Region

#Region "CurrentLinetypeRecord"

        Public Function GetCurrentLinetypeTableRecord() As LinetypeTableRecord
            Return _ltr
        End Function

#End Region

#Region "Linetype Methods"

        ''' <summary>
        ''' Name lookup in a separate read-only transaction. A missing name gives Err 16, an AutoCAD
        ''' exception gives 32 and any other exception gives 64, and in each of these cases the null
        ''' ObjectId is returned.
        ''' </summary>
        Function GetLinetypeObjectID(ByVal Linetype As String, _
                Optional ByRef Err As Integer = 1 _
                ) As ObjectId

            Dim ltId As ObjectId = New ObjectId
            Dim t As Transaction = _tm.StartTransaction()

            Using t
                Try
                    Dim lt As LinetypeTable = _
                        t.GetObject(_db.LinetypeTableId, OpenMode.ForRead)

                    If lt.Has(Linetype) Then
                        ltId = lt.Item(Linetype)
                        Err = 0
                    Else
                        Err = 16
                        SolneviaMessage.ErrMessage(_CLASS_NAME & ": GetLinetypeObjectID.err001")
                    End If
                    t.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = 32
                    SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": GetLinetypeObjectID.err002")
                Catch ex As System.Exception
                    Err = 64
                    SolneviaMessage.ErrMessage(_CLASS_NAME & ": GetLinetypeObjectID.err003")
                End Try
            End Using

            Return ltId

        End Function

#End Region

#End Region

    End Class

End Namespace
