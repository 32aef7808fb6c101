' Derives from the AutoCAD Viewport. A new viewport is handed to
' SolneviaTransactionManager.AddEntity and opened for write in a transaction kept in _tr, which
' stays open until Commit or SolneviaDispose. The sizing constructor checks width and height
' before anything is added. Every failure, from a bad size to any exception, reports the single
' code 4. ErrorCode therefore only separates 0 (success), 1 (no outcome yet or disposed) and 4.
Option Compare Text
Option Explicit On
Option Infer Off
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports IxveNia.SolneviaEditorInput.SolneviaMessage
Imports IxveNia.SolneviaDatabasServicesNonGraphical
Namespace SolneviaDatabasServicesGraphical
    Public Class SolneviaViewport
        Inherits Viewport

        Const _CLASS_NAME As String = "SolneviaViewport"
        '
        'Current Database
        Dim _db As Database = HostApplicationServices.WorkingDatabase
        Dim _tm As TransactionManager = _db.TransactionManager
        '
        'Transaction Manager elements
        Dim _tr As Transaction = Nothing
        Dim _id As ObjectId = Nothing
        ''' <summary>
        ''' The viewport reopened for write through _tr; SolneviaDispose clears it.
        ''' </summary>
        Dim _ent As Entity = Nothing
        Dim _transaction As Boolean = False
        '
        'Error Codes
        Dim _errorCode As Integer = 1
        '
        'Constructors
        Public Sub New()
            _transaction = False
            Dim iErr As Integer
            ' StartTransaction takes no space argument and always passes False as the paper-space
            ' flag to AddEntity.
            StartTransaction(iErr)
            If iErr = 0 Then
                _errorCode = 0
                AcadDebugMessage("SolneviaViewport: New")
            Else
                _errorCode = 4
                ErrMessage("SolneviaViewport: New")
            End If
        End Sub
        Public Sub New(ByVal Width As Double,
                       ByVal Height As Double,
                       ByVal CenterPoint As Point3d)
            _transaction = False
            Dim iErr As Integer
            ' Both sizes must be positive. For Width 0 and Height 5 nothing is added and ErrorCode
            ' is 4, and NaN fails both comparisons. And evaluates both sides, which does no harm
            ' here.
            If Width > 0 And Height > 0 Then
                StartTransaction(iErr)
                If iErr = 0 Then
                    ' Size and centre are set only after the viewport has been added and opened.
                    Me.Width = Width
                    Me.Height = Height
                    Me.CenterPoint = CenterPoint
                    _errorCode = 0
                    AcadDebugMessage("SolneviaViewport: New")
                Else
                    _errorCode = 4
                    ErrMessage("SolneviaViewport: New")
                End If
            Else
                _errorCode = 4
                ErrMessage("SolneviaViewport: New")
            End If
        End Sub
        '
        'Methods
        '
        Public Sub SolneviaDispose()
            ' Ignores errors so every step runs; disposing _tr without Commit aborts it and drops
            ' pending changes.
            On Error Resume Next
            If _transaction Then _tr.Dispose()
            _id = Nothing
            _ent = Nothing
            _transaction = False
            _errorCode = 1
            Me.Dispose()
        End Sub
        Public ReadOnly Property ErrorCode() As Integer
            Get
                Return _errorCode
            End Get
        End Property
        '
        'Transaction Manager Methods
        Private Sub StartTransaction(Optional ByRef Err As Integer = 1)
            ' Starts _tr before adding the entity. If the add fails or anything throws, Err is 4
            ' and Finally disposes, and so aborts, the unfinished transaction.
            Try
                _tr = _tm.StartTransaction()
                Dim iErr As Integer
                _id = SolneviaTransactionManager.AddEntity(Me, False, iErr)
                If iErr = 0 Then
                    _ent = _tr.GetObject(_id, OpenMode.ForWrite, True)
                    _transaction = True
                    Err = 0
                Else
                    Err = 4
                    ErrMessage("SolneviaViewport: StartTransaction")
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Err = 4
                ErrMessage(ex, "SolneviaViewport: StartTransaction")
            Catch
                Err = 4
                ErrMessage("SolneviaViewport: StartTransaction")
            Finally
                If Not _transaction AndAlso _tr IsNot Nothing Then _tr.Dispose()
            End Try
        End Sub
        ''' <summary>
        ''' Finally disposes _tr and copies Err into ErrorCode whether or not the commit succeeded,
        ''' so the transaction ends at most once. With no live transaction, Err and ErrorCode stay
        ''' unchanged.
        ''' </summary>
        Public Sub Commit(Optional ByRef Err As Integer = 1)
            If _transaction Then
                Try
                    _tr.Commit()
                    Err = 0
                    AcadDebugMessage("SolneviaViewport: Commit")
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = 4
                    ErrMessage(ex, "SolneviaViewport: Commit")
                Catch
                    Err = 4
                    ErrMessage("SolneviaViewport: Commit")
                Finally
                    _tr.Dispose()
                    _transaction = False
                    _errorCode = Err
                End Try
            End If
        End Sub
        ''' <summary>
        ''' Works through a throwaway SolneviaLayerTableRecord by ObjectId; its outcome is not
        ''' stored in ErrorCode.
        ''' </summary>
        Public WriteOnly Property UseLayer() As String
            Set(ByVal Value As String)
                Using lr As New SolneviaLayerTableRecord
                    lr.SetLayer(Me.ObjectId, Value)
                    lr.Commit()
                End Using
            End Set
        End Property
        Public WriteOnly Property UseLinetype() As String
            Set(ByVal Value As String)
                Using lt As New SolneviaLinetypeTableRecord
                    lt.SetLinetype(Me.ObjectId, Value)
                    lt.Commit()
                End Using
            End Set
        End Property
        Public WriteOnly Property UseACIColor() As Short
            Set(ByVal Value As Short)
                ' Called through its namespace because SolneviaColor is not imported in this file;
                ' the outcome goes into ErrorCode.
                SolneviaColors.SolneviaColor.SetACIColor(Me.ObjectId, Value, _errorCode)
            End Set
        End Property
        Public WriteOnly Property UseRGBColor() As String
            Set(ByVal Value As String)
                SolneviaColors.SolneviaColor.SetRGBColor(Me.ObjectId, Value, _errorCode)
            End Set
        End Property
        ''' <summary>
        ''' Copies from the object only when it is a Viewport, then erases that object. For any other
        ''' type Err is left unchanged and the transaction still commits.
        ''' </summary>
        Public Overloads Sub Edit(ByVal Id As ObjectId, Optional ByRef Err As Integer = 1)
            Try
                Dim tr As Transaction = _tm.StartTransaction()
                Using tr
                    Dim obj As DBObject = tr.GetObject(Id, OpenMode.ForWrite, True)
                    If TypeOf obj Is Viewport Then
                        Dim ent As Viewport
                        ent = obj
                        Me.CopyFrom(ent)
                        ' The source is erased only after CopyFrom has read its values. If
                        ' anything throws before tr.Commit, Using disposes and so aborts the
                        ' transaction, and the source viewport stays.
                        obj.Erase()
                        Err = 0
                    End If
                    tr.Commit()
                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMessage(ex, "SolneviaViewport: Edit")
                ' Every exception gives Err 4, the same code a failed constructor reports.
                Err = 4
            Catch
                ErrMessage("SolneviaViewport: Edit")
                Err = 4
            End Try
        End Sub
    End Class
End Namespace
