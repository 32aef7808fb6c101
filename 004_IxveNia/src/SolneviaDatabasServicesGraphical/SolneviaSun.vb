' Derives from the AutoCAD Sun. On construction the object hands itself to
' SolneviaTransactionManager.AddSunObject, then opens the returned id for write in a transaction
' kept in _tr. Callers construct, set properties, then call Commit to keep the changes or
' SolneviaDispose to drop them. Both of these end the transaction and clear _transaction, so only
' the first one called disposes _tr. The location constructor also writes latitude, longitude,
' north direction and time zone to the owning database. Failures show up in ErrorCode and ByRef
' Err values, not as thrown exceptions.
Option Compare Text
Option Explicit On
Option Infer Off
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports IxveNia.SolneviaEditorInput.SolneviaMessage
Imports IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaTransactionManager
Imports IxveNia.SolneviaColors.SolneviaColor
Namespace SolneviaDatabasServicesGraphical
    ''' <summary>
    ''' Wraps a Sun that adds itself to the drawing when constructed and stays open for write until
    ''' Commit or SolneviaDispose. ErrorCode is 0 on success, 4 when the start step fails, and 32 or
    ''' 64 after a caught exception.
    ''' </summary>
    Public Class SolneviaSun
        Inherits Sun

        Const _CLASS_NAME As String = "SolneviaSun"

        ''' <summary>
        ''' Captured when the object is created, so every transaction this instance starts comes
        ''' from the database that was the working one at that moment, even if another drawing
        ''' becomes current later.
        ''' </summary>
        Dim _db As Database = HostApplicationServices.WorkingDatabase
        Dim _tm As TransactionManager = _db.TransactionManager
        Dim _tr As Transaction = Nothing
        Dim _id As ObjectId = Nothing
        Dim _ent As Sun = Nothing
        ''' <summary>
        ''' True only between a successful StartTransaction and the first Commit or SolneviaDispose;
        ''' every use of _tr is guarded by it.
        ''' </summary>
        Dim _transaction As Boolean = False
        ''' <summary>
        ''' 1 means no outcome yet; SolneviaDispose puts it back to 1.
        ''' </summary>
        Dim _errorCode As Integer = 1
        '
        'Constructors
        Public Sub New(Optional ByVal IsPaperSpace As Boolean = False)
            _transaction = False
            Dim iErr As Integer
            ' Any nonzero result from StartTransaction (4, 32 or 64) is reported here as 4.
            StartTransaction(IsPaperSpace, iErr)
            If iErr = 0 Then
                _errorCode = 0
                AcadDebugMessage("SolneviaSun: New.scc001")
            Else
                _errorCode = 4
                ErrMessage("SolneviaSun: New.err001")
            End If
        End Sub
        Public Sub New(ByVal Latitude As Double,
                       ByVal Longitude As Double,
                       ByVal NorthDirection As Double,
                       ByVal DateAndTime As Date,
                       Optional ByVal IsPaperSpace As Boolean = False)
            _transaction = False
            Dim iErr As Integer
            StartTransaction(IsPaperSpace, iErr)
            If iErr = 0 Then
                Try
                    ' Daylight savings and an intensity of 1000 are fixed values, not taken from
                    ' the arguments.
                    Me.DateTime = DateAndTime
                    Me.IsDaylightSavingsOn = True
                    Me.Intensity = 1000
                    Me.IsOn = True
                    ' The time zone is the whole-hour zone of Longitude (15 degrees an hour), so
                    ' 139.7 gives Tokyo.
                    Me.Database.TimeZone = CType(Math.Round(Longitude / 15) * 1000, Autodesk.AutoCAD.DatabaseServices.TimeZone)
                    ' Latitude, longitude and north direction are properties of the database, so
                    ' they set the geographic location of the whole drawing, not only of this sun.
                    Me.Database.Latitude = Latitude
                    Me.Database.Longitude = Longitude
                    Me.Database.NorthDirection = NorthDirection
                    _errorCode = 0
                    AcadDebugMessage("SolneviaSun: New.scc101")
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    _errorCode = 32
                    ErrMessage(ex, "SolneviaSun: New.err001")
                Catch
                    ' Both catch branches set 32, so in this constructor ErrorCode does not
                    ' separate a runtime exception from any other.
                    _errorCode = 32
                    ErrMessage("SolneviaSun: New.err002")
                Finally
                End Try
            Else
                _errorCode = 4
                ErrMessage("SolneviaSun: New.err101")
            End If
        End Sub
        Public Sub SolneviaDispose()
            ' Lets each clearing step run even if an earlier one throws. Disposing _tr without a
            ' Commit aborts it, which is how pending changes are dropped.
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
        ''' <summary>
        ''' Hands Me to AddSunObject first and starts _tr only when idErr is 0, so a failed add
        ''' leaves no transaction. Err defaults to 1 and ends as 0, 4 (add failed), 32 (AutoCAD
        ''' exception) or 64 (any other).
        ''' </summary>
        Private Sub StartTransaction(Optional ByVal IsPaperSpace As Boolean = False,
                                     Optional ByRef Err As Integer = 1)
            Try
                Dim idErr As Integer
                _id = SolneviaTransactionManager.AddSunObject(Me, IsPaperSpace, idErr)
                If idErr = 0 Then
                    _tr = _tm.StartTransaction()
                    _ent = _tr.GetObject(_id, OpenMode.ForWrite, True)
                    _transaction = True
                    Err = 0
                Else
                    Err = 4
                    ErrMessage("SolneviaSun: StartTransaction.err001")
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Err = 32
                ErrMessage(ex, "SolneviaSun: StartTransaction.err002")
            Catch
                Err = 64
                ErrMessage("SolneviaSun: StartTransaction.err003")
            Finally
            End Try
        End Sub
        ''' <summary>
        ''' With no live transaction nothing runs, and Err and ErrorCode keep their values.
        ''' Otherwise Finally disposes _tr and copies Err into ErrorCode whether or not the commit
        ''' threw, so a second call does nothing.
        ''' </summary>
        Public Sub Commit(Optional ByRef Err As Integer = 1)
            If _transaction Then
                Try
                    _tr.Commit()
                    Err = 0
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = 32
                    ErrMessage(ex, "SolneviaSun: Commit.err001")
                Catch
                    Err = 64
                    ErrMessage("SolneviaSun: Commit.err002")
                Finally
                    _tr.Dispose()
                    _transaction = False
                    _errorCode = Err
                End Try
            End If
        End Sub
        ''' <summary>
        ''' Colour is applied by ObjectId through SetACIColor, whose outcome replaces ErrorCode.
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
        ''' <summary>
        ''' Opens Id in its own short transaction. If the object is a Sun, its properties are copied
        ''' into Me and the source is erased. For any other type Err keeps its incoming value (1 if
        ''' omitted) and the transaction still commits. An exception before tr.Commit lets Using
        ''' dispose, and so abort, the transaction, leaving the source in place.
        ''' </summary>
        Public Overloads Sub Edit(ByVal Id As ObjectId, Optional ByRef Err As Integer = 1)
            Try
                Dim tr As Transaction = _tm.StartTransaction()
                Using tr
                    Dim obj As DBObject = tr.GetObject(Id, OpenMode.ForWrite, True)
                    If TypeOf obj Is Sun Then
                        Dim ent As Sun
                        ent = obj
                        Me.CopyFrom(ent)
                        obj.Erase()
                        Err = 0
                    End If
                    tr.Commit()
                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMessage(ex, "SolneviaSun: Edit.err001")
                Err = 32
            Catch
                ErrMessage("SolneviaSun: Edit.err002")
                Err = 64
            End Try
        End Sub

    End Class
End Namespace
