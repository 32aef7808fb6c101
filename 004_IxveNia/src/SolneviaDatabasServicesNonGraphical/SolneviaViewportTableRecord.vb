' Wraps a viewport table record from the working database. Construction opens a transaction, opens
' the viewport table for write and keeps the record whose id equals the database's current
' viewport table record id. That transaction stays open across calls:
' GetCurrentViewportTableRecord hands out the record from it, Commit commits and disposes it, and
' SolneviaDispose disposes it if it is still open. Edit runs its own short transaction. ErrorCode
' reads 0 on success and 4 after a failure.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Namespace SolneviaDatabasServicesNonGraphical
    Public Class SolneviaViewportTableRecord
        Inherits ViewportTableRecord

        Const _CLASS_NAME = "SolneviaViewportTableRecord"

        Dim _db As Database
        Dim _tm As TransactionManager
        Dim _tr As Transaction

        Dim _id As ObjectId

        Dim _ent As Entity

        Dim _vt As ViewportTable
        Dim _vtr As ViewportTableRecord

        Dim _transaction As Boolean
        Dim _errorCode As Integer

        Public Sub New()
            MyBase.New()

            _db = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
            _tm = _db.TransactionManager
            _tr = Nothing
            _id = Nothing
            _ent = Nothing
            _vt = Nothing
            _vtr = Nothing
            _transaction = False
            ' Starts at 1, so it reads 0 only once StartTransaction reports success.
            _errorCode = 1

            _transaction = False

            Dim err As Integer
            StartTransaction(err)

            If (err = 0) Then
                _errorCode = 0
                SolneviaEditorInput.SolneviaMessage.AcadDebugMessage(_CLASS_NAME & ": New")
            Else
                _errorCode = 4
                SolneviaEditorInput.SolneviaMessage.ErrMessage(_CLASS_NAME & ": New")
            End If

        End Sub

        Public Sub SolneviaDispose()
            On Error Resume Next

            ' After Commit the flag is already False, so the transaction is not disposed twice. On
            ' Error Resume Next lets the remaining resets and the base Dispose run even if a step
            ' fails.
            If (_transaction) Then
                _tr.Dispose()
            End If

            _id = Nothing
            _ent = Nothing
            _vt = Nothing
            _vtr = Nothing

            _transaction = False
            _errorCode = 1

            MyBase.Dispose()
        End Sub

        Public ReadOnly Property ErrorCode() As Integer
            Get
                Return _errorCode
            End Get
        End Property

        ''' <summary>
        ''' Err stays 1 until the whole scan finishes, then becomes 0; any exception sets 4. If
        ''' GetObject throws after the transaction started, _transaction is still True, so Commit or
        ''' SolneviaDispose will still end it.
        ''' </summary>
        Private Sub StartTransaction(Optional ByRef Err As Integer = 1)
            Dim tr As ObjectId
            Dim vtr As ViewportTableRecord

            Try
                _tr = _tm.StartTransaction()
                _transaction = True

                _vt = _tr.GetObject(_db.ViewportTableId, OpenMode.ForWrite)
                ' Every record is scanned. If no id matches, _vtr stays Nothing.
                For Each tr In _vt
                    vtr = _tr.GetObject(tr, OpenMode.ForRead)
                    If _db.CurrentViewportTableRecordId = vtr.ObjectId Then
                        _vtr = vtr
                    End If
                Next

                Err = 0
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Err = 4
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": StartTransaction")
            Catch
                Err = 4
                SolneviaEditorInput.SolneviaMessage.ErrMessage(_CLASS_NAME & ": StartTransaction")
            Finally
            End Try

        End Sub

        Public Sub Commit(Optional ByRef Err As Integer = 1)
            ' Does nothing when no class transaction is open, leaving Err and ErrorCode unchanged.
            If _transaction Then

                Try
                    _tr.Commit()

                    Err = 0
                    SolneviaEditorInput.SolneviaMessage.AcadDebugMessage(_CLASS_NAME & ": Commit")
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = 4
                    SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": Commit")
                Catch
                    Err = 4
                    SolneviaEditorInput.SolneviaMessage.ErrMessage(_CLASS_NAME & ": Commit")
                Finally
                    ' Runs even when Commit throws, so the class transaction always ends here and
                    ' ErrorCode takes the 0 or 4 result.
                    _tr.Dispose()

                    _transaction = False
                    _errorCode = Err
                End Try

            End If
        End Sub

        ''' <summary>
        ''' Uses a separate transaction from the class one. If Id is not a ViewportTableRecord, the
        ''' transaction still commits, but Err keeps its incoming value (1 by default).
        ''' </summary>
        Public Sub Edit(ByVal Id As ObjectId, Optional ByRef Err As Integer = 1)
            Dim viewportTR As ViewportTableRecord
            Dim tr As Transaction
            Dim obj As DBObject

            Try
                tr = _tm.StartTransaction()
                Using tr
                    ' The True argument lets an already erased object be opened too.
                    obj = tr.GetObject(Id, OpenMode.ForWrite, True)
                    If TypeOf obj Is ViewportTableRecord Then
                        viewportTR = obj
                        ' The data is copied into this object first and the source is erased
                        ' after, both before the commit. If the copy throws, nothing is erased.
                        CopyFrom(viewportTR)
                        obj.Erase()
                        Err = 0
                    End If

                    tr.Commit()
                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": Edit")
                Err = 4
            Catch
                SolneviaEditorInput.SolneviaMessage.ErrMessage(_CLASS_NAME & ": Edit")
                Err = 4
            End Try

        End Sub

        ''' <summary>
        ''' This record belongs to the class transaction, so use it before Commit or SolneviaDispose
        ''' ends that transaction.
        ''' </summary>
        Public Function GetCurrentViewportTableRecord() As ViewportTableRecord
            ' Nothing when no record matched or StartTransaction failed before the scan.
            Dim vtr As ViewportTableRecord = _vtr

            Return vtr
        End Function

        <Obsolete("This Function may not be supported in the future.")> _
        Public Shared Function _GetCurrentViewportTableRecord() As ViewportTableRecord
            ' The constructor opens the class transaction, which must be closed below.
            Dim vt As New SolneviaViewportTableRecord
            ' A copy is returned: the record itself closes with the class transaction.
            Dim vtr As ViewportTableRecord = vt.GetCurrentViewportTableRecord()?.Clone()

            ' Commit ends the transaction, so SolneviaDispose only resets fields and disposes the
            ' object.
            vt.Commit()
            vt.SolneviaDispose()

            Return vtr
        End Function

    End Class
End Namespace
