' Wraps an AutoCAD Hatch that adds itself to the working database as it is built and stays open
' for write in its own transaction until Commit or SolneviaDispose ends it. The point-based
' constructor first builds and commits a SolneviaPolyline boundary. It then starts the hatch's
' transaction, sets the pattern, appends the boundary as the loop and evaluates the fill, and
' erases the boundary when the hatch is not associative. _errorCode records each step's outcome: 0
' for success, 4 when the hatch could not be added, 32 for AutoCAD or boundary failures, 64 for
' other exceptions and 1 before setup or after disposal. The layer, linetype and color setters and
' Edit all act on objects already in the database.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk
Imports IxveNia.SolneviaEditorInput
Imports IxveNia.SolneviaColors
Imports IxveNia.SolneviaDatabasServicesNonGraphical

Namespace SolneviaDatabasServicesGraphical

  ''' <summary>
  ''' SolneviaHatch
  ''' </summary>
  Public Class SolneviaHatch
    Inherits Hatch

#Region "Member variables"

    Const _CLASS_NAME As String = "SolneviaHatch"

    ''' <summary>
    ''' _db and _tm are captured when the object is created, so every transaction this instance
    ''' starts belongs to that database.
    ''' </summary>
    Dim _db As Database = HostApplicationServices.WorkingDatabase
    Dim _tm As TransactionManager = _db.TransactionManager
    ''' <summary>
    ''' _tr, _id, _ent and _transaction are shared by StartTransaction, Commit and SolneviaDispose;
    ''' _transaction is True only while _tr is open and not yet disposed.
    ''' </summary>
    Dim _tr As Transaction = Nothing
    Dim _id As ObjectId = Nothing
    Dim _id_region As ObjectId = Nothing
    Dim _ent As Entity = Nothing
    Dim _transaction As Boolean = False
    ''' <summary>
    ''' Starts at 1, the value SolneviaDispose also restores, so 1 means no completed setup.
    ''' </summary>
    Dim _errorCode As Integer = 1

#End Region

#Region "New"

    ''' <summary>
    ''' New
    ''' </summary>
    Public Sub New(Optional ByVal IsPaperSpace As Boolean = False)
      _transaction = False
      Dim Err As Integer
      ' On success the hatch is already in model or paper space and open for write in _tr, so the
      ' caller must end it with Commit or SolneviaDispose.
      StartTransaction(IsPaperSpace, Err)

      If Not Err = 0 Then
        _errorCode = 4
        SolneviaMessage.ErrMessage("SolneviaHatch: New.err001")
      Else
        _errorCode = 0
        SolneviaMessage.AcadDebugMessage("SolneviaHatch: New.scc001")
      End If
    End Sub

    ''' <summary>
    ''' New
    ''' </summary>
    Public Sub New(ByVal Point2ds As Point2dCollection, _
                   ByVal PatternName As String, _
                   ByVal PatternScale As Double, _
                   ByVal PatternAngle As Double, _
                   ByVal IsAssociative As Boolean, _
                   Optional ByVal IsPaperSpace As Boolean = False, _
                   Optional ByVal Elevation As Double = 0.0)

      _transaction = False
      Dim Err As Integer
      Try
        ' The boundary is built from the caller's points in the same space and at the same
        ' elevation as the hatch.
        Dim Pline As New SolneviaPolyline(Point2ds, True, IsPaperSpace, Elevation, Nothing)
        If Pline.ErrorCode = 0 Then
          ' _id_region is exposed by RegionID and keeps its value even when the boundary is erased
          ' further down.
          _id_region = Pline.ObjectId

          'create boundary
          Pline.Commit()
          Dim Ids As New ObjectIdCollection
          Ids.Add(_id_region)

          'create hatch
          StartTransaction(IsPaperSpace, Err)
          If Err = 0 Then
            With Me
              ' SetDatabaseDefaults runs first so the explicit settings after it are not replaced
              ' by defaults.
              .SetDatabaseDefaults()
              .Normal = New Vector3d(0.0, 0.0, 1.0)
              .Elevation = Elevation
              .PatternAngle = PatternAngle
              .PatternScale = PatternScale
              ' Scale and angle are assigned before SetHatchPattern so the pattern is generated
              ' with them.
              .SetHatchPattern(HatchPatternType.PreDefined, PatternName)
              ' Associative is set before AppendLoop so the loop is linked to the boundary object
              ' when it is added.
              .Associative = IsAssociative
              .AppendLoop(HatchLoopTypes.Default, Ids)
              ' The fill geometry is computed only now, after the pattern and loop exist.
              .EvaluateHatch(True)
            End With
          Else
            _errorCode = 4
            SolneviaMessage.ErrMessage("SolneviaHatch: New.err001 (StartTransaction failure)")
            ' No transaction was opened, so there is nothing for the caller to commit.
            Return
          End If

          ' The hatch's transaction is still open here, so the hatch keeps the loop it already
          ' evaluated while the boundary is erased through SolneviaTransactionManager.
          If Not IsAssociative Then
            'erase boundary if hatch not associative
            SolneviaTransactionManager.EraseEntity(Pline.ObjectId, Err)
            If Not Err = 0 Then
              _errorCode = 32
              SolneviaMessage.ErrMessage("SolneviaHatch: New.err002 (EraseEntity failure)")
              ' This return leaves the hatch's transaction open with _errorCode 32, so Commit or
              ' SolneviaDispose is still needed.
              Return
            End If
          End If

          _errorCode = 0
          SolneviaMessage.AcadDebugMessage("SolneviaHatch: New.scc001")

        Else
          ' A boundary failure means the hatch was never added to the database and no transaction
          ' exists.
          _errorCode = 32
          SolneviaMessage.ErrMessage("SolneviaHatch: New.err003 (SolneviaPolyline2d failure)")
        End If


      Catch ex As Autodesk.AutoCAD.Runtime.Exception
        _errorCode = 32
        SolneviaMessage.ErrMessage(ex, "SolneviaHatch: New.err004")

      Catch
        _errorCode = 64
        SolneviaMessage.ErrMessage("SolneviaHatch: New.err005")

      End Try
    End Sub

#End Region

#Region "SolneviaDispose"

    ''' <summary>
    ''' SolneviaDispose
    ''' </summary>
    Public Sub SolneviaDispose()
      'prevent double transaction dispose
      On Error Resume Next
      If _transaction Then
        _tr.Dispose()
      End If
      _id = Nothing
      _ent = Nothing
      _transaction = False
      _errorCode = 1
      Me.Dispose()
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' ErrorCode
    ''' </summary>
    Public ReadOnly Property ErrorCode() As Integer
      Get
        Return _errorCode
      End Get
    End Property

    ''' <summary>
    ''' Holds a null ObjectId when the optional-argument-only constructor was used.
    ''' </summary>
    Public ReadOnly Property RegionID() As ObjectId
      Get
        Return _id_region
      End Get
    End Property


#End Region

#Region "StartTransaction"

    ''' <summary>
    ''' StartTransaction
    ''' </summary>
    Private Sub StartTransaction( _
              Optional ByVal IsPaperSpace As Boolean = False, _
              Optional ByRef Err As Integer = 1)

      Dim err2 As Integer
      Try
        ' AddEntity places Me in model or paper space before any transaction exists; only on
        ' success is the object reopened by id.
        _id = SolneviaTransactionManager.AddEntity(Me, IsPaperSpace, err2)

        If err2 = 0 Then
          _tr = _tm.StartTransaction
          ' Passing True lets GetObject open the object even if it is marked erased.
          _ent = _tr.GetObject(_id, OpenMode.ForWrite, True)
          _transaction = True
          Err = 0
        Else
          Err = 4
          SolneviaMessage.ErrMessage("SolneviaHatch: StartTransaction.err001")
        End If

      Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Err = 32
        SolneviaMessage.ErrMessage(ex, "SolneviaHatch: StartTransaction.err002")

      Catch
        Err = 64
        SolneviaMessage.ErrMessage("SolneviaHatch: StartTransaction.err003")

      Finally

      End Try
    End Sub

#End Region

#Region "Commit"

    ''' <summary>
    ''' Commit
    ''' </summary>
    Public Sub Commit( _
              Optional ByRef Err As Integer = 1)

      ' Without an open transaction Commit returns at once and leaves both Err and _errorCode
      ' unchanged.
      If Not _transaction Then Exit Sub
      Try
        _tr.Commit()
        Err = 0

      Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Err = 32
        SolneviaMessage.ErrMessage(ex, "SolneviaHatch: Commit.err001")

      Catch
        Err = 64
        SolneviaMessage.ErrMessage("SolneviaHatch: Commit.err002")

      Finally
        ' The transaction is disposed and the flag cleared in every case, so a second Commit or
        ' SolneviaDispose will not touch it again.
        _tr.Dispose()
        _transaction = False
        _errorCode = Err

      End Try
    End Sub

#End Region

#Region "UseLayer"

    ''' <summary>
    ''' Set layer
    ''' </summary>
    Public WriteOnly Property UseLayer() As String
      Set(ByVal value As String)
        ' The setter uses Me.ObjectId, so the hatch must already be in the database; the helper
        ' commits its own change and Using disposes it.
        Using _lr As New SolneviaLayerTableRecord
          'set layer
          _lr.SetLayer(Me.ObjectId, value)
          _lr.Commit()
        End Using
      End Set
    End Property

#End Region

#Region "UseLinetype"

    ''' <summary>
    ''' Set Linetype
    ''' </summary>
    Public WriteOnly Property UseLinetype() As String
      Set(ByVal value As String)
        Using _ltr As New SolneviaLinetypeTableRecord
          'set linetype
          _ltr.SetLinetype(Me.ObjectId, value)
          _ltr.Commit()
        End Using
      End Set
    End Property

#End Region

#Region "UseACIColor"

    ''' <summary>
    ''' Set Color
    ''' </summary>
    Public WriteOnly Property UseACIColor() As Short
      Set(ByVal value As Short)
        ' The helper writes its result into _errorCode by reference, replacing whatever code the
        ' constructor or Commit left there.
        SolneviaColor.SetACIColor(Me.ObjectId, value, _errorCode)
      End Set
    End Property

#End Region

#Region "UseRGBColor"

    ''' <summary>
    ''' Set RGB Color
    ''' </summary>
    Public WriteOnly Property UseRGBColor() As String
      Set(ByVal value As String)
        SolneviaColor.SetRGBColor(Me.ObjectId, value, _errorCode)
      End Set
    End Property

#End Region

#Region "Edit"

    ''' <summary>
    ''' Edit
    ''' </summary>
    Public Sub Edit(ByVal Id As ObjectId, _
              Optional ByRef Err As Integer = 1)
      Try
        Using tr As Transaction = _tm.StartTransaction
          ' The source object is opened for write in a separate, short transaction, apart from
          ' _tr.
          Dim ent As DBObject = tr.GetObject(Id, OpenMode.ForWrite, True)

          ' For any object that is not a Hatch nothing is copied or erased, and Err keeps the
          ' caller's value (1 by default).
          If TypeOf (ent) Is Hatch Then
            Dim _hatch As Hatch = CType(ent, Hatch)
            ' The source's properties are copied onto this instance before the source is erased,
            ' so this object takes its place.
            Me.CopyFrom(_hatch)
            ent.Erase()
            Err = 0
          End If

          tr.Commit()
        End Using

      Catch ex As Autodesk.AutoCAD.Runtime.Exception
        SolneviaMessage.ErrMessage(ex, "SolneviaHatch: Edit.err001")
        Err = 32

      Catch
        SolneviaMessage.ErrMessage("SolneviaHatch: Edit.err002")
        Err = 64

      End Try
    End Sub

#End Region
  End Class
End Namespace
