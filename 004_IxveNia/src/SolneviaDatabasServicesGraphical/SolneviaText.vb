' Derives from DBText. A new text object takes the current text style and its annotative flag, is
' handed to SolneviaTransactionManager.AddEntity, and is opened for write in a transaction kept in
' _tr until Commit or SolneviaDispose. StartTransaction disposes _tr itself on every failure path,
' so a constructor that reports ErrorCode 4 holds no open transaction. The layer, linetype and
' colour setters each act by ObjectId through helper objects. Edit copies another text object into
' this one and erases the original.
Option Compare Text
Option Explicit On
Option Infer Off
#Const Debug = True
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports IxveNia.SolneviaEditorInput.SolneviaMessage
Imports IxveNia.SolneviaEditorInput.SolneviaEditor
Imports IxveNia.SolneviaExceptionHandler.SolneviaException
Imports IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaLayerTableRecord
Imports IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaLinetypeTableRecord
Imports IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaTransactionManager
Imports IxveNia.SolneviaColors.SolneviaColor
Imports IxveNia.SolneviaDatabasServicesNonGraphical
Namespace SolneviaDatabasServicesGraphical
    ''' <summary>
    ''' Wraps a DBText that adds itself to the drawing when constructed. It picks up the current
    ''' text style and keeps its transaction open until Commit or SolneviaDispose. Error codes match
    ''' the other wrappers: 0 success, 4 start failure, 32 or 64 after exceptions.
    ''' </summary>
    Public Class SolneviaText
        Inherits DBText
        Const _CLASS_NAME As String = "SolneviaText"
        '
        'Current Database
        Dim _db As Database = HostApplicationServices.WorkingDatabase
        Dim _tm As TransactionManager = _db.TransactionManager
        '
        'Transaction Manager elements
        Dim _tr As Transaction = Nothing
        Dim _id As ObjectId = Nothing
        ''' <summary>
        ''' Holds the same object reopened for write through _tr; SolneviaDispose clears it.
        ''' </summary>
        Dim _ent As Entity = Nothing
        Dim _transaction As Boolean = False
        '
        'Error Codes
        Dim _errorCode As Integer = 1
        '
        'Constructors
        Public Sub New(Optional ByVal IsPaperSpace As Boolean = False)
            _transaction = False
            Dim iErr As Integer
            ' Any nonzero result (4, 32 or 64) is reported as 4.
            StartTransaction(IsPaperSpace, iErr)
            If iErr = 0 Then
                _errorCode = 0
                AcadDebugMessage("SolneviaText: New.scc001")
            Else
                _errorCode = 4
                ErrMessage("SolneviaText: New.err001")
            End If
        End Sub
        Public Sub New(ByVal Position As Point3d,
                       ByVal TextString As String,
                       Optional ByVal IsPaperSpace As Boolean = False)
            _transaction = False
            Dim iErr As Integer
            StartTransaction(IsPaperSpace, iErr)
            If iErr = 0 Then
                ' Position and text are applied only after a successful start; on failure the
                ' object keeps its defaults and ErrorCode is 4.
                Me.Position = Position
                Me.TextString = TextString
                _errorCode = 0
                AcadDebugMessage("SolneviaText: New.scc101")
            Else
                _errorCode = 4
                ErrMessage("SolneviaText: New.err102")
            End If
        End Sub
        '
        'Methods
        '
        Public Sub SolneviaDispose()
            ' Errors are ignored so every step runs; disposing _tr without Commit aborts it and so
            ' discards pending changes.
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
        Private Sub StartTransaction(Optional ByVal IsPaperSpace As Boolean = False,
                                     Optional ByRef Err As Integer = 1)
            ' The style has to be set before AddEntity so the text enters the drawing already
            ' using the current style. Err defaults to 1 and ends as 0, 4 (add failed), 32
            ' (AutoCAD exception) or 64 (any other).
            Try
                ' Here the transaction starts before the entity is added, the reverse of the order
                ' SolneviaSun uses.
                _tr = _tm.StartTransaction()
                Dim sn As New SolneviaTextStyleTableRecord
                Dim Style As TextStyleTableRecord = sn.GetCurrentTextStyleTableRecord
                ' The helper's own transaction is committed at once; only the style's ObjectId and
                ' Annotative flag are used afterwards.
                sn.Commit()
                TextStyleId = Style.ObjectId
                Me.Annotative = Style.Annotative
                Dim iErr As Integer
                _id = SolneviaTransactionManager.AddEntity(Me, IsPaperSpace, iErr)
                If iErr = 0 Then
                    _ent = _tr.GetObject(_id, OpenMode.ForWrite, True)
                    _transaction = True
                    Err = 0
                Else
                    Err = 4
                    ErrMessage("SolneviaText: StartTransaction.err001")
                End If
                ' The Return still runs Finally; by then _transaction is True only if both the add
                ' and the open succeeded.
                Return
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Err = 32
                ErrMessage(ex, "SolneviaText: StartTransaction.err002")
            Catch
                Err = 64
                ErrMessage("SolneviaText: StartTransaction.err003")
            Finally
                ' Disposes, and so aborts, the unfinished transaction whenever setup did not
                ' complete, for example when AddEntity gives iErr 4 or GetObject throws. On
                ' success _tr stays open for Commit.
                If Not _transaction AndAlso _tr IsNot Nothing Then _tr.Dispose()
            End Try
        End Sub
        ''' <summary>
        ''' With no live transaction nothing happens, and Err and ErrorCode stay as they were.
        ''' Otherwise Finally always disposes _tr and records Err in ErrorCode, so a second call
        ''' does nothing.
        ''' </summary>
        Public Sub Commit(Optional ByRef Err As Integer = 1)
            If _transaction Then
                Try
                    _tr.Commit()
                    Err = 0
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = 32
                    ErrMessage(ex, "SolneviaText: Commit.err001")
                Catch
                    Err = 64
                    ErrMessage("SolneviaText: Commit.err002")
                Finally
                    _tr.Dispose()
                    _transaction = False
                    _errorCode = Err
                End Try
            End If
        End Sub
        ''' <summary>
        ''' Works through a throwaway SolneviaLayerTableRecord by ObjectId; unlike the colour
        ''' setters, no result reaches ErrorCode.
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
        ''' <summary>
        ''' SetACIColor writes its outcome into ErrorCode, overwriting earlier results.
        ''' </summary>
        Public WriteOnly Property UseACIColor() As Short
            Set(ByVal Value As Short)
                SetACIColor(Me.ObjectId, Value, _errorCode)
            End Set
        End Property
        Public WriteOnly Property UseRGBColor() As String
            Set(ByVal Value As String)
                SetRGBColor(Me.ObjectId, Value, _errorCode)
            End Set
        End Property
        Public Overloads Sub Edit(ByVal Id As ObjectId, Optional ByRef Err As Integer = 1)
            Try
                Dim tr As Transaction = _tm.StartTransaction()
                Using tr
                    Dim obj As DBObject = tr.GetObject(Id, OpenMode.ForWrite, True)
                    ' TypeOf also matches types derived from DBText, such as attribute definitions
                    ' and references, so those are copied and erased as well. For other types Err
                    ' keeps its incoming value and the transaction still commits. An exception
                    ' before Commit lets Using abort the transaction, leaving the source in place.
                    If TypeOf obj Is DBText Then
                        Dim ent As DBText
                        ent = obj
                        Me.CopyFrom(ent)
                        obj.Erase()
                        Err = 0
                    End If
                    tr.Commit()
                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMessage(ex, "SolneviaText: Edit.err001")
                Err = 32
            Catch
                ErrMessage("SolneviaText: Edit.err002")
                Err = 64
            End Try
        End Sub

    End Class
End Namespace
