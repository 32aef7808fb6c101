' Wraps an AutoCAD 2D polyline so that building the object also adds it to model or paper space
' and keeps it open for write until the caller finishes. Each constructor calls StartTransaction,
' which passes Me to SolneviaTransactionManager.AddEntity and then opens a transaction on the
' returned id. Vertex appends and later changes ride on that transaction until Commit ends it or
' SolneviaDispose drops it. Status is reported as integer codes in ErrorCode and in ByRef Err
' arguments. Edit and Offset run their own short transactions to copy another polyline's data into
' this one.
Option Compare Text
Imports IxveNia.SolneviaTransactionManager
Imports IxveNia.SolneviaEditorInput
Imports IxveNia.SolneviaColors
Imports IxveNia.SolneviaDatabasServicesNonGraphical
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application

Namespace SolneviaDatabasServicesGraphical

    ''' <summary>
    ''' namespace: IxveNia.SolneviaDatabasServicesGraphical
    ''' class: SolneviaPolyline2d
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SolneviaPolyline2d
        Inherits Autodesk.AutoCAD.DatabaseServices.Polyline2d

        'class variable
        Private Const _CLASS_NAME As String = "SolneviaPolyline2d"
        ''' <summary>
        ''' Captured once, when the object is built, so the database is whichever drawing is current
        ''' then; _tm below is derived from it and must stay declared after it.
        ''' </summary>
        Private _db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Private _tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = _db.TransactionManager
        Private _tr As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
        Private _id As Autodesk.AutoCAD.DatabaseServices.ObjectId = New Autodesk.AutoCAD.DatabaseServices.ObjectId
        Private _ent As Autodesk.AutoCAD.DatabaseServices.Entity = Nothing
        Private _transaction As Boolean = False
        ''' <summary>
        ''' Codes used across the class: 0 success, 1 initial or reset state, 4 construction failed,
        ''' 32 an AutoCAD runtime exception, 64 any other exception; a Commit overwrites it with its
        ''' own result.
        ''' </summary>
        Private _errorCode As Integer = 1

        '****************************
        '*** Constructor / Destructor
        '****************************
        ''' <summary>
        ''' Constructor (No Parameters)
        ''' </summary>
        ''' <param name="IsPaperSpace"></param>
        ''' <remarks></remarks>
        Public Sub New(Optional ByVal IsPaperSpace As Boolean = False)
            _transaction = False
            Dim Err As Integer
            ' StartTransaction leaves Err at 0 only on success; a failed AddEntity (4) or a caught
            ' exception (32 or 64) all collapse to 4 in ErrorCode here.
            StartTransaction(IsPaperSpace, Err)
            If Err = 0 Then
                _errorCode = 0
                SolneviaMessage.AcadDebugMessage("SolneviaPolyline2d: New.scc001")
            Else
                _errorCode = 4
                SolneviaMessage.ErrMessage("SolneviaPolyline2d: New.err001")
            End If
        End Sub

        ''' <summary>
        ''' Constructor <BR/>
        ''' BaseObjectID と同じ Space に Object を作ります.
        ''' </summary>
        ''' <param name="BaseObjectID"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal BaseObjectID As Autodesk.AutoCAD.DatabaseServices.ObjectId)

            _transaction = False
            Dim Err As Integer = 0
            Dim ObjectSpaceIsPaperSpace As Boolean = False
            ' The new polyline goes into the same space as BaseObjectID; if the lookup fails, no
            ' transaction is opened and ErrorCode stays 1.
            Dim ObjectSpaceName As String = SolneviaTransactionManager.GetObjectSpaceName(BaseObjectID, Err)
            If Err = 0 Then
                ' Option Compare Text makes these name comparisons case-insensitive; a name
                ' matching neither constant leaves the flag False, so the object goes to model
                ' space.
                If ObjectSpaceName = BlockTableRecord.ModelSpace Then
                    ObjectSpaceIsPaperSpace = False
                ElseIf ObjectSpaceName = BlockTableRecord.PaperSpace Then
                    ObjectSpaceIsPaperSpace = True
                Else
                    ' noop
                End If
                StartTransaction(ObjectSpaceIsPaperSpace, Err)
                If Err = 0 Then
                    _errorCode = 0
                    SolneviaMessage.AcadDebugMessage("SolneviaPolyline2d: New.scc001")
                Else
                    _errorCode = 4
                    SolneviaMessage.ErrMessage("SolneviaPolyline2d: New.err001")
                End If
            Else
                _errorCode = 1
                SolneviaMessage.ErrMessage("SolneviaPolyline2d: New.err002 spaceName not find")
            End If
        End Sub

        ''' <summary>
        ''' Constructor <BR/>
        ''' Point2dCollection を使って Object を作ります. <BR/>
        ''' </summary>
        ''' <param name="Point2ds"></param>
        ''' <param name="IsClosed"></param>
        ''' <param name="IsPaperSpace">(default: False)</param>
        ''' <param name="Elevation">(default: 0)</param>
        ''' <param name="Bulges">(default: Nothing)</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal Point2ds As Autodesk.AutoCAD.Geometry.Point2dCollection, _
                       ByVal IsClosed As Boolean, _
                       Optional ByVal IsPaperSpace As Boolean = False, _
                       Optional ByVal Elevation As Double = 0, _
                       Optional ByVal Bulges As Autodesk.AutoCAD.Geometry.DoubleCollection = Nothing)

            _transaction = False
            Dim Err As Integer
            StartTransaction(IsPaperSpace, Err)

            If Err = 0 Then
                Dim I As Integer = 0
                Dim Bulge As Double
                ' Bulges pairs with points by index: with 4 points and 2 bulges, vertices 0 and 1
                ' get Bulges(0) and Bulges(1) and vertices 2 and 3 get 0. An empty Point2ds still
                ' succeeds with a polyline that has no vertices.
                For Each P As Autodesk.AutoCAD.Geometry.Point2d In Point2ds
                    Bulge = 0
                    If Bulges IsNot Nothing Then
                        If Bulges.Count > I Then
                            Bulge = Bulges.Item(I)
                        End If
                    End If
                    ' Z is forced to 0 because the polyline's height comes from Elevation, set
                    ' after the loop.
                    Dim P3d As New Autodesk.AutoCAD.Geometry.Point3d(P.X, P.Y, 0)
                    ' Start width, end width and tangent are all 0.
                    Dim V2d As New Vertex2d(P3d, Bulge, 0, 0, 0)
                    AppendVertex(V2d)
                    ' AppendVertex works here because StartTransaction already made the polyline
                    ' database-resident; registering each vertex with _tr ties it to that
                    ' transaction's commit or abort.
                    _tr.AddNewlyCreatedDBObject(V2d, True)
                    I += 1
                Next
                Me.Closed = IsClosed
                Me.Elevation = Elevation
                _errorCode = 0
                SolneviaMessage.AcadDebugMessage("SolneviaPolyline2d: New.scc001")
            Else
                _errorCode = 4
                SolneviaMessage.ErrMessage("SolneviaPolyline2d: New.err001")
            End If
        End Sub

        ''' <summary>
        ''' Object for dispose
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub SolneviaDispose()
            ' Errors are ignored so every reset below runs even if disposing the transaction or
            ' the base object fails.
            On Error Resume Next
            If _transaction = True Then
                ' Disposing a transaction that was never committed aborts it, discarding the
                ' changes it held.
                _tr.Dispose()
            End If
            _id = Nothing
            _ent = Nothing
            _transaction = False
            ' Back to the initial code, so a disposed object no longer reads as successful.
            _errorCode = 1
            MyBase.Dispose()
        End Sub

        '******************
        '*** Class property
        '******************
        Public ReadOnly Property ErrorCode() As Integer
            Get
                ErrorCode = _errorCode
            End Get
        End Property

        '***************
        '*** Operations
        '***************
        Private Sub StartTransaction(Optional ByVal IsPaperSpace As Boolean = False, _
                             Optional ByRef Err As Integer = 1)
            Try
                ' Me is added before any vertex exists; the returned id is then reopened through a
                ' fresh transaction.
                _id = SolneviaTransactionManager.AddEntity(Me, IsPaperSpace, Err)
                If Err = 0 Then
                    ' Left open after return, holding the entity for write until Commit or
                    ' SolneviaDispose.
                    _tr = _tm.StartTransaction
                    ' The last argument lets GetObject open the object even if it is erased.
                    _ent = _tr.GetObject(_id, OpenMode.ForWrite, True)
                    _transaction = True
                    Err = 0
                Else
                    ' A nonzero AddEntity result is replaced with 4, so its own code is not passed
                    ' on.
                    Err = 4
                    SolneviaMessage.ErrMessage("SolneviaPolyline2d: StartTransaction.err001")
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Err = 32
                SolneviaMessage.ErrMessage(ex, "SolneviaPolyline2d: StartTransaction.err002")
            Catch ex As System.Exception
                Err = 64
                SolneviaMessage.ErrMessage("SolneviaPolyline2d: StartTransaction.err003")
            Finally

            End Try
        End Sub

        Public Sub Commit(Optional ByRef Err As Integer = 1)
            ' With no open transaction (never started, already committed or disposed) nothing
            ' happens: Err and ErrorCode keep their values.
            If _transaction = True Then
                Try
                    _tr.Commit()
                    Err = 0
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = 32
                    SolneviaMessage.ErrMessage(ex, "SolneviaPolyline2d: Commit.err001")
                Catch ex As System.Exception
                    Err = 64
                    SolneviaMessage.ErrMessage("SolneviaPolyline2d: Commit.err002")
                Finally
                    ' Runs on success and failure alike, so after any Commit the transaction is
                    ' gone and a second Commit is a no-op; the result is then copied into
                    ' ErrorCode.
                    _tr.Dispose()
                    _transaction = False
                    _errorCode = Err
                End Try
            End If
        End Sub

        '*********************
        '*** set Layer etc...
        '*********************
        ''' <summary>
        ''' Property
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public WriteOnly Property UseLayer() As String
            Set(ByVal value As String)
                ' Runs through its own object and Commit, and ErrorCode reflects the layer result.
                Using L As New SolneviaLayerTableRecord
                    Dim Err As Integer = 1
                    L.SetLayer(Me.ObjectId, value, Err)
                    L.Commit()
                    _errorCode = Err
                End Using
            End Set
        End Property

        ''' <summary>
        ''' Property
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public WriteOnly Property UseLinetype() As String
            Set(ByVal value As String)
                ' The local Err is dropped after the helper's Commit, so ErrorCode is not changed
                ' by a linetype set.
                Using LT As New SolneviaLinetypeTableRecord
                    Dim Err As Integer = 1
                    LT.SetLinetype(Me.ObjectId, value, Err)
                    LT.Commit()
                End Using
            End Set
        End Property

        ''' <summary>
        ''' Property
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public WriteOnly Property UseACIColor() As Short
            Set(ByVal value As Short)
                ' Unlike UseLinetype, the colour setters hand _errorCode to the call,
                ' so ErrorCode reflects the colour result.
                SolneviaColor.SetACIColor(Me.ObjectId, value, _errorCode)
            End Set
        End Property

        ''' <summary>
        ''' Property
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public WriteOnly Property UseRGBColor() As String
            Set(ByVal value As String)
                SolneviaColor.SetRGBColor(Me.ObjectId, value, _errorCode)
            End Set
        End Property

        Public Sub Edit(ByVal Id As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                        Optional ByRef Err As Integer = 1)
            Try
                Dim p2dly As Autodesk.AutoCAD.DatabaseServices.Polyline2d
                ' Separate from _tr; started while _tr is still open, it nests inside it, so its
                ' work becomes final only when the outer transaction commits.
                Dim tr As Transaction = _tm.StartTransaction
                Dim ent As DBObject
                Try
                    ent = tr.GetObject(Id, OpenMode.ForWrite, True)
                    ' Only a Polyline2d source is used; otherwise Err keeps what the caller passed
                    ' (1 by default) and the commit below changes nothing.
                    If TypeOf ent Is Autodesk.AutoCAD.DatabaseServices.Polyline2d Then
                        p2dly = ent
                        ' The source's data is copied into this object and the source is then
                        ' erased, so this polyline takes its place.
                        Me.CopyFrom(p2dly)
                        ent.Erase()
                        Err = 0
                    End If
                    tr.Commit()
                Finally
                    If Not (tr Is Nothing) Then
                        tr.Dispose()
                    End If
                End Try
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' Exceptions from GetObject, CopyFrom or Erase arrive here after the inner Finally
                ' has disposed tr.
                SolneviaMessage.ErrMessage(ex, "SolneviaPolyline2d: Edit.err001")
                Err = 32
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("SolneviaPolyline2d: Edit.err002")
                Err = 64
            End Try
        End Sub

        ''' <summary>
        ''' Method
        ''' </summary>
        ''' <param name="BaseObjectId"></param>
        ''' <param name="OffsetDist"></param>
        ''' <param name="Err"></param>
        ''' <remarks></remarks>
        Public Sub Offset(ByVal BaseObjectId As Autodesk.AutoCAD.DatabaseServices.ObjectId, _
                          ByVal OffsetDist As Double, _
                          Optional ByRef Err As Integer = 1)
            Try
                Dim p2dly As Autodesk.AutoCAD.DatabaseServices.Polyline2d
                Dim p2dlyNew As Autodesk.AutoCAD.DatabaseServices.Polyline2d
                Dim tr As Transaction = _tm.StartTransaction
                Dim ent As DBObject
                Try
                    ent = tr.GetObject(BaseObjectId, OpenMode.ForWrite, True)
                    If TypeOf ent Is Autodesk.AutoCAD.DatabaseServices.Polyline2d Then
                        p2dly = ent
                        ' Only the first offset curve is used; indexing an empty collection
                        ' throws, which lands in the outer handlers with 32 or 64.
                        Dim dbOc As DBObjectCollection = p2dly.GetOffsetCurves(OffsetDist)
                        Dim entNew As Autodesk.AutoCAD.DatabaseServices.Entity = dbOc.Item(0)
                        Dim I As Integer = 0
                        Dim sName As String = SolneviaTransactionManager.GetObjectSpaceName(BaseObjectId, I)
                        Dim IsPaperSpece As Boolean = False
                        Dim Id As New Autodesk.AutoCAD.DatabaseServices.ObjectId
                        If I = 0 Then
                            If sName = Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace Then
                                IsPaperSpece = False
                            ElseIf sName = Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.PaperSpace Then
                                IsPaperSpece = True
                            Else
                                ' NOOP
                            End If
                            Dim I2 As Integer = 0
                            ' The offset curve is added to the database first, then its data is
                            ' copied into Me and it is erased; the base curve itself stays in
                            ' place.
                            Id = SolneviaTransactionManager.AddEntity(entNew, IsPaperSpece, I2)
                            If I2 = 0 Then
                                ' The assignment converts the first offset curve to Polyline2d;
                                ' any other entity type throws here into the outer handlers.
                                p2dlyNew = entNew
                                Me.CopyFrom(p2dlyNew)
                                entNew.Erase()
                                Err = 0
                            Else
                                Call SolneviaMessage.ErrMessage("SolneviaPolyline2d: Offset.err001 Space is not found.")
                                Err = 1
                            End If
                        End If
                    Else
                        Call SolneviaMessage.ErrMessage("SolneviaPolyline2d: Offset.err002 Entity is not Polyline2d.")
                        Err = 1
                    End If
                    ' Committed on every path inside the block, including the not-a-Polyline2d
                    ' branch.
                    tr.Commit()
                Finally
                    If Not (tr Is Nothing) Then
                        tr.Dispose()
                    End If
                End Try
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                SolneviaMessage.ErrMessage(ex, "SolneviaPolyline2d: Offset.err003")
                Err = 32
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("SolneviaPolyline2d: Offset.err004")
                Err = 64
            End Try
        End Sub
    End Class
End Namespace
