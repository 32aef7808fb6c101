' Wraps an AutoCAD polyline that adds itself to the working database as soon as it is built, then
' keeps a write transaction open on it until Commit or SolneviaDispose ends it. Each constructor
' picks model or paper space, calls StartTransaction, and records the outcome in ErrorCode. The
' point-list constructor then fills in vertices, closure and elevation. The write-only Use
' properties set layer, linetype and color through the stored ObjectId. Edit and Offset take
' geometry from another polyline by copying it into this one and erasing the source or the
' temporary copy.
Option Compare Text
Option Explicit On
Option Strict On
Option Infer Off

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports IxveNia.SolneviaEditorInput

Namespace SolneviaDatabasServicesGraphical
    Public Class SolneviaPolyline
        Inherits Autodesk.AutoCAD.DatabaseServices.Polyline

        Private Const _CLASS_NAME As String = "SolneviaPolyline"

        ''' <summary>
        ''' _db and _tm are captured from whichever database is the working one when the instance is
        ''' created; every transaction here, including those in Edit and Offset, comes from that
        ''' manager.
        ''' </summary>
        Private _db As Database = HostApplicationServices.WorkingDatabase
        Private _tm As TransactionManager = _db.TransactionManager
        Private _tr As Transaction = Nothing
        Private _id As ObjectId = Nothing
        Private _ent As Entity = Nothing
        ''' <summary>
        ''' _transaction goes False again after Commit or SolneviaDispose, so a second Commit does
        ''' nothing.
        ''' </summary>
        Private _transaction As Boolean = False
#Region "ctor"

        Public Sub New(Optional ByVal IsPaperSpace As Boolean = False)
            _transaction = False
            Dim Err As Integer
            Call StartTransaction(IsPaperSpace, Err)

            ' On success _errorCode takes the status from StartTransaction; any failure is
            ' recorded as e_FunctionFatal, whatever code StartTransaction returned.
            If Err = e_FunctionOK Then

                _errorCode = Err
                Call SolneviaMessage.AcadDebugMessage(_CLASS_NAME & ": New.scc001")

            Else

                _errorCode = e_FunctionFatal
                Call SolneviaMessage.ErrMessage(_CLASS_NAME & ": New.err001")

            End If
        End Sub
        ''' <summary>
        ''' Places the new polyline in the same space as the object BaseObjectID; only that object's
        ''' space is read, not its geometry.
        ''' </summary>
        Public Sub New(ByVal BaseObjectID As ObjectId)
            _transaction = False

            Dim Err As Integer = e_FunctionOK

            Dim IsPaperSpace As Boolean = False
            Dim spaceName As String = SolneviaTransactionManager.GetObjectSpaceName(
                BaseObjectID, Err)

            If Err = 0 Then
                ' A space name matching neither model nor paper space, such as an object inside
                ' another block, leaves IsPaperSpace False, so the polyline goes to model space.
                If spaceName = BlockTableRecord.ModelSpace Then
                    IsPaperSpace = False
                ElseIf spaceName = BlockTableRecord.PaperSpace Then
                    IsPaperSpace = True
                End If

                Call StartTransaction(IsPaperSpace, Err)
                If Err = e_FunctionOK Then

                    _errorCode = Err
                    Call SolneviaMessage.AcadDebugMessage(_CLASS_NAME & ": New.scc001")

                Else

                    _errorCode = e_FunctionFatal
                    Call SolneviaMessage.ErrMessage(_CLASS_NAME & ": New.err001")

                End If
            Else
                ' Failing to read the space yields e_FunctionError, unlike the fatal code used
                ' when the transaction cannot start.
                _errorCode = e_FunctionError
                Call SolneviaMessage.ErrMessage(_CLASS_NAME & ": New.err002 spaceName not find")
            End If
        End Sub
        Public Sub New(ByVal Point2ds As Point2dCollection, _
                       ByVal IsClosed As Boolean, _
                       Optional ByVal IsPaperSpace As Boolean = False, _
                       Optional ByVal Elevation As Double = 0.0, _
                       Optional ByVal Bulges As DoubleCollection = Nothing)
            _transaction = False
            Dim Err As Integer
            Call StartTransaction(IsPaperSpace, Err)
            If Err = e_FunctionOK Then
                Dim inx As Integer = 0
                For Each pt2d As Point2d In Point2ds
                    Dim bulge As Double = 0
                    ' A missing bulge collection, or one shorter than the point list, leaves the
                    ' remaining bulges at zero, a straight segment; three points with Bulges {0.5}
                    ' give 0.5 on the first vertex and 0 on the other two, and extra bulges are
                    ' ignored.
                    If Not Bulges Is Nothing Then
                        If Bulges.Count > inx Then
                            bulge = Bulges.Item(inx)
                        End If
                    End If
                    ' Vertices are appended in order with zero start and end width; an empty
                    ' Point2ds leaves the polyline with no vertices.
                    Call AddVertexAt(inx, pt2d, bulge, 0.0, 0.0)
                    inx = inx + 1
                Next
                ' Closed and Elevation are set after the vertices exist; a closed polyline joins
                ' the last vertex back to the first, using the last vertex's bulge.
                Closed = IsClosed
                Me.Elevation = Elevation

                _errorCode = Err
                Call SolneviaMessage.AcadDebugMessage(_CLASS_NAME & ": New.scc001")

            Else

                _errorCode = e_FunctionFatal
                Call SolneviaMessage.ErrMessage(_CLASS_NAME & ": New.err001")

            End If
        End Sub
        ''' <summary>
        ''' Disposes any open transaction without committing it, clears cached state, marks
        ''' ErrorCode as e_FunctionError, then disposes the base polyline; On Error Resume Next lets
        ''' each step run even if an earlier one throws.
        ''' </summary>
        Public Sub SolneviaDispose()
            On Error Resume Next
            If _transaction Then _tr.Dispose()
            _id = Nothing
            _ent = Nothing
            _transaction = False
            _errorCode = e_FunctionError
            MyBase.Dispose()
        End Sub
#End Region

#Region "Object Managing Interface"
        ''' <summary>
        ''' Starts as e_FunctionError and is overwritten by the constructors, Commit and the color
        ''' setters; ErrorCode is how callers see a constructor failure.
        ''' </summary>
        Private _errorCode As Integer = e_FunctionError
        Public ReadOnly Property ErrorCode() As Integer
            Get
                Return _errorCode
            End Get
        End Property

        ''' <summary>
        ''' Adds this instance to model or paper space, then opens it for write in a new transaction
        ''' kept in _tr and _ent. Err returns e_FunctionOK, e_FunctionFatal if AddEntity fails, 32
        ''' for an AutoCAD runtime exception, or 64 for any other exception.
        ''' </summary>
        Private Sub StartTransaction(Optional ByVal IsPaperSpace As Boolean = False, _
                                     Optional ByRef Err As Integer = e_FunctionError)
            Try
                _id = SolneviaTransactionManager.AddEntity(Me, IsPaperSpace, Err)
                If Err = e_FunctionOK Then
                    _tr = _tm.StartTransaction()
                    ' The object is opened with openErased True, so an id that has already been
                    ' erased is still returned instead of failing. _transaction turns True only
                    ' after this open succeeds, so Commit and SolneviaDispose touch _tr only when a
                    ' transaction is really open.
                    _ent = CType(_tr.GetObject(_id, OpenMode.ForWrite, True), Entity)
                    _transaction = True

                    Err = e_FunctionOK
                Else
                    ' The code returned by AddEntity is replaced, so callers see only the fatal
                    ' code for any add failure.
                    Err = e_FunctionFatal

                    Call SolneviaMessage.ErrMessage(_CLASS_NAME & ": StartTransaction.err001")

                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception

                Err = 32

                Call SolneviaMessage.ErrMessage(ex, _CLASS_NAME & ": StartTransaction.err002")

            Catch

                Err = 64

                Call SolneviaMessage.ErrMessage(_CLASS_NAME & ": StartTransaction.err003")

            Finally
            End Try
        End Sub

        ''' <summary>
        ''' With no open transaction this does nothing, leaving Err and ErrorCode unchanged;
        ''' otherwise the Finally block always disposes the transaction and copies Err into
        ''' ErrorCode, so a failed commit cannot be retried.
        ''' </summary>
        Public Sub Commit(Optional ByRef Err As Integer = e_FunctionError)
            If _transaction Then
                Try
                    _tr.Commit() : Err = e_FunctionOK

                Catch Ex As Autodesk.AutoCAD.Runtime.Exception

                    Err = 32

                    Call SolneviaMessage.ErrMessage(Ex, _CLASS_NAME & ": Commit.err001")

                Catch

                    Err = 64

                    Call SolneviaMessage.ErrMessage(_CLASS_NAME & ": Commit.err002")

                Finally
                    _tr.Dispose()
                    _transaction = False
                    _errorCode = Err
                End Try
            End If
        End Sub
#End Region

#Region "Object Setting Interface"
        ''' <summary>
        ''' Layer and linetype go through helper objects that find the polyline by its ObjectId, so
        ''' the polyline must already be in the database, as the constructors arrange; each helper
        ''' commits its own change before it is disposed.
        ''' </summary>
        Public WriteOnly Property UseLayer() As String
            Set(ByVal layerName As String)
                Using lay As New IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaLayerTableRecord
                    Call lay.SetLayer(MyBase.ObjectId, layerName, e_FunctionError)
                    Call lay.Commit(e_FunctionError)
                End Using
            End Set
        End Property
        Public WriteOnly Property UseLinetype() As String
            Set(ByVal LinetypeName As String)
                Using lty As New IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaLinetypeTableRecord()
                    Call lty.SetLinetype(MyBase.ObjectId, LinetypeName, e_FunctionError)
                    Call lty.Commit(e_FunctionError)
                End Using
            End Set
        End Property
        ''' <summary>
        ''' The color setters write their status into _errorCode, so ErrorCode after one of them
        ''' reports the color change rather than construction.
        ''' </summary>
        Public WriteOnly Property UseACIColor() As Short
            Set(ByVal aciColorNumber As Short)
                Call SolneviaColors.SolneviaColor.SetACIColor(MyBase.ObjectId, aciColorNumber, _errorCode)
            End Set
        End Property
        Public WriteOnly Property UseRGBColor() As String
            Set(ByVal strRGB As String)
                Call SolneviaColors.SolneviaColor.SetRGBColor(MyBase.ObjectId, strRGB, _errorCode)
            End Set
        End Property
#End Region

#Region "Object Editing Interface"
        ''' <summary>
        ''' Copies the data of the polyline Id into this object, then erases the source; erased
        ''' objects can be opened too. If Id is not a polyline nothing changes, Err keeps its
        ''' incoming value, and the empty transaction is still committed.
        ''' </summary>
        Public Sub Edit(ByVal Id As ObjectId, Optional ByRef Err As Integer = e_FunctionError)
            Try
                Dim tr As Transaction = _tm.StartTransaction()
                Using tr
                    Dim ent As DBObject = tr.GetObject(Id, OpenMode.ForWrite, True)
                    If TypeOf ent Is Polyline Then
                        Dim plt As Polyline = CType(ent, Polyline)
                        Me.CopyFrom(plt)
                        ent.Erase()
                        Err = e_FunctionOK
                    End If
                    tr.Commit()
                End Using

            Catch et As Autodesk.AutoCAD.Runtime.Exception
                Call SolneviaMessage.ErrMessage(et, _CLASS_NAME & ": Edit.err001")
                Err = 32
            Catch
                Call SolneviaMessage.ErrMessage(_CLASS_NAME & ": Edit.err002")
                Err = 64
            End Try
        End Sub
#End Region

#Region "Object Editing Command Interface"
        ''' <summary>
        ''' Replaces this polyline's geometry with an offset of BaseObjectId by OffsetDist, leaving
        ''' the base object itself unchanged.
        ''' </summary>
        Public Sub Offset(ByVal BaseObjectId As ObjectId, ByVal OffsetDist As Double, Optional ByRef Err As Integer = e_FunctionError)
            Try
                Dim tr As Transaction = _tm.StartTransaction()
                Using tr
                    Dim ent As DBObject = tr.GetObject(BaseObjectId, OpenMode.ForWrite, True)
                    If TypeOf ent Is Polyline Then
                        Dim plt As Polyline = CType(ent, Polyline)
                        Dim pltc As DBObjectCollection = plt.GetOffsetCurves(OffsetDist)
                        Try
                        ' Only the first offset curve is used; if GetOffsetCurves returns none,
                        ' Item(0) throws and the outer Catch sets Err to 32 or 64.
                        Dim entoff As Entity = CType(pltc.Item(0), Entity)

                        Dim Err_Space As Integer = 0
                        Dim IsPaperSpace As Boolean = False
                        ' The offset curve is added to the same space as the base object, by the
                        ' same model or paper rule as the ObjectId constructor.
                        Dim spaceName As String = SolneviaTransactionManager.GetObjectSpaceName(
                            BaseObjectId, Err_Space)

                        ' If the space cannot be read, nothing is added and Err keeps the value it
                        ' came in with, with no message.
                        If Err_Space = e_FunctionOK Then
                            If spaceName = BlockTableRecord.ModelSpace Then
                                IsPaperSpace = False
                            ElseIf spaceName = BlockTableRecord.PaperSpace Then
                                IsPaperSpace = True
                            End If

                            Dim Err_AddEntry As Integer = 0
                            Dim newObjectId As ObjectId = SolneviaTransactionManager.AddEntity(
                                entoff, IsPaperSpace, Err_AddEntry)

                            If Err_AddEntry = e_FunctionOK Then
                                ' The added offset curve serves only as a source: its data is
                                ' copied into this object and the database copy is erased.
                                Dim oplt As Polyline = CType(entoff, Polyline)
                                Me.CopyFrom(oplt)
                                entoff.Erase()

                                Err = e_FunctionOK

                            Else
                                Call SolneviaMessage.ErrMessage(_CLASS_NAME & ": Offset.err001 Space is not found.")

                                Err = e_FunctionError

                            End If
                        End If
                        Finally
                            ' Offset curves that were not added to the database are disposed here.
                            For Each o As DBObject In pltc
                                ' A curve with a non-null ObjectId was added to the database and
                                ' is left there, erased; with two offset curves, for example, the
                                ' second is never added and is disposed here.
                                If o.ObjectId.IsNull Then o.Dispose()
                            Next
                        End Try
                    Else
                        Call SolneviaMessage.ErrMessage(_CLASS_NAME & ": Offset.err002 Entity is not Polyline.")

                        Err = e_FunctionError
                    End If
                    ' The commit also runs when the base is not a polyline, and the transaction
                    ' then holds no changes.
                    tr.Commit()
                End Using

            Catch et As Autodesk.AutoCAD.Runtime.Exception

                Call SolneviaMessage.ErrMessage(et, _CLASS_NAME & ": Offset.err003")

                Err = 32

            Catch

                Call SolneviaMessage.ErrMessage(_CLASS_NAME & ": Offset.err004")

                Err = 64

            End Try
        End Sub
#End Region

    End Class
End Namespace
