' Wraps an AutoCAD 3D polyline in the same pattern as the 2D wrapper: each constructor calls
' StartTransaction to add the new entity to model or paper space and keep it open for write in the
' transaction held in _tr. Vertices are appended inside that transaction, Commit finalises it, and
' SolneviaDispose abandons it if still open. Status is reported through ErrorCode and ByRef Err
' codes, and Edit copies an existing 3D polyline into this one.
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
    ''' class: SolneviaPolyline3d
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SolneviaPolyline3d
        Inherits Autodesk.AutoCAD.DatabaseServices.Polyline3d

        'class variable
        Private Const _CLASS_NAME As String = "SolneviaPolyline3d"
        ''' <summary>
        ''' Taken from the drawing that is current when the object is built; _tm below depends on
        ''' it.
        ''' </summary>
        Private _db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Private _tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = _db.TransactionManager
        Private _tr As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
        Private _id As Autodesk.AutoCAD.DatabaseServices.ObjectId = New Autodesk.AutoCAD.DatabaseServices.ObjectId
        Private _ent As Autodesk.AutoCAD.DatabaseServices.Entity = Nothing
        Private _transaction As Boolean = False
        ''' <summary>
        ''' 0 success, 1 initial or reset, 4 construction failed, 32 AutoCAD runtime exception, 64
        ''' other exception.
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
            ' Any failure code from StartTransaction, whether 4, 32 or 64, becomes 4 in ErrorCode.
            StartTransaction(IsPaperSpace, Err)
            If Err = 0 Then
                _errorCode = 0
                SolneviaMessage.AcadDebugMessage("SolneviaPolyline3d: New.scc001")
            Else
                _errorCode = 4
                SolneviaMessage.ErrMessage("SolneviaPolyline3d: New.err001")
            End If
        End Sub

        ''' <summary>
        ''' Constructor <BR/>
        ''' Point3dCollection を使って Object を作ります. <BR/>
        ''' </summary>
        ''' <param name="Point3ds"></param>
        ''' <param name="IsClosed"></param>
        ''' <param name="IsPaperSpace">(default: False)</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal Point3ds As Autodesk.AutoCAD.Geometry.Point3dCollection, _
                       ByVal IsClosed As Boolean, _
                       Optional ByVal IsPaperSpace As Boolean = False)

            _transaction = False
            Dim Err As Integer
            StartTransaction(IsPaperSpace, Err)

            If Err = 0 Then
                Dim I As Integer = 0
                ' Each point keeps its own Z, unlike the 2D wrapper where height comes from
                ' Elevation; an empty collection still succeeds with no vertices.
                For Each P As Autodesk.AutoCAD.Geometry.Point3d In Point3ds
                    Dim V As Autodesk.AutoCAD.Geometry.Point3d = P
                    Dim p3d As New Autodesk.AutoCAD.Geometry.Point3d(V.X, V.Y, V.Z)
                    ' A 3D polyline vertex is built from its position only, with no bulge or
                    ' width.
                    Dim V3d As New Autodesk.AutoCAD.DatabaseServices.PolylineVertex3d(p3d)
                    AppendVertex(V3d)
                    ' Appending works because StartTransaction already added the polyline to the
                    ' database; each vertex is registered with _tr so it commits or aborts with
                    ' it.
                    _tr.AddNewlyCreatedDBObject(V3d, True)
                    I += 1
                Next
                Me.Closed = IsClosed
                _errorCode = 0
                SolneviaMessage.AcadDebugMessage("SolneviaPolyline3d: New.scc001")
            Else
                _errorCode = 4
                SolneviaMessage.ErrMessage("SolneviaPolyline3d: New.err001")
            End If
        End Sub

        ''' <summary>
        ''' Object for dispose
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub SolneviaDispose()
            ' Errors are ignored so every reset below runs.
            On Error Resume Next
            If _transaction = True Then
                ' Disposing an uncommitted transaction aborts it.
                _tr.Dispose()
            End If
            _id = Nothing
            _ent = Nothing
            _transaction = False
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
                ' Me is added with no vertices yet; its id is then opened for write in _tr, erased
                ' objects included.
                _id = SolneviaTransactionManager.AddEntity(Me, IsPaperSpace, Err)
                If Err = 0 Then
                    ' Left open after return, holding the entity for write until Commit or
                    ' SolneviaDispose.
                    _tr = _tm.StartTransaction
                    _ent = _tr.GetObject(_id, OpenMode.ForWrite, True)
                    _transaction = True
                    Err = 0
                Else
                    Err = 4
                    SolneviaMessage.ErrMessage("SolneviaPolyline3d: StartTransaction.err001")
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Err = 32
                SolneviaMessage.ErrMessage(ex, "SolneviaPolyline3d: StartTransaction.err002")
            Catch ex As System.Exception
                Err = 64
                SolneviaMessage.ErrMessage("SolneviaPolyline3d: StartTransaction.err003")
            Finally

            End Try
        End Sub

        Public Sub Commit(Optional ByRef Err As Integer = 1)
            ' A no-op once the transaction is gone, leaving Err and ErrorCode as they were.
            If _transaction = True Then
                Try
                    _tr.Commit()
                    Err = 0
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = 32
                    SolneviaMessage.ErrMessage(ex, "SolneviaPolyline3d: Commit.err001")
                Catch ex As System.Exception
                    Err = 64
                    SolneviaMessage.ErrMessage("SolneviaPolyline3d: Commit.err002")
                Finally
                    ' Disposed whatever the outcome, so a failed commit still ends the transaction
                    ' and clears the flag.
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
                ' Unlike the 2D wrapper, the layer result is not copied into ErrorCode; the local
                ' Err is dropped.
                Using L As New SolneviaLayerTableRecord
                    Dim Err As Integer = 1
                    L.SetLayer(Me.ObjectId, value, Err)
                    L.Commit()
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
                ' The colour setters pass _errorCode, so ErrorCode reflects the colour result.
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
                Dim p3dly As Autodesk.AutoCAD.DatabaseServices.Polyline3d
                ' Nests inside _tr if that is still open, so the change is final only when the
                ' outer transaction commits.
                Dim tr As Transaction = _tm.StartTransaction
                Dim ent As DBObject
                Try
                    ent = tr.GetObject(Id, OpenMode.ForWrite, True)
                    ' A source that is not a Polyline3d leaves Err as passed, and the commit below
                    ' changes nothing.
                    If TypeOf ent Is Autodesk.AutoCAD.DatabaseServices.Polyline3d Then
                        p3dly = ent
                        ' The source's data is copied into this object and the source is erased,
                        ' so this polyline takes its place.
                        Me.CopyFrom(p3dly)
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
                SolneviaMessage.ErrMessage(ex, "SolneviaPolyline3d: Edit.err001")
                Err = 32
            Catch ex As System.Exception
                SolneviaMessage.ErrMessage("SolneviaPolyline3d: Edit.err002")
                Err = 64
            End Try
        End Sub

    End Class

End Namespace
