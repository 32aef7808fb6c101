' Wraps an AutoCAD Leader in the same way as SolneviaHatch: it adds itself to model or paper space
' on construction and stays open for write in _tr until Commit or SolneviaDispose. Before being
' added, it takes the current dimension style and that style's annotative flag. The point-based
' constructor then appends three vertices while the leader is open. Commit reports 0 or 4, and
' that result replaces _errorCode. The layer, linetype and color setters and Edit work on objects
' already in the database.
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
  ''' SolneviaLeader
  ''' </summary>
  Public Class SolneviaLeader
    Inherits Leader

#Region "Member variables"

    Const _CLASS_NAME As String = "SolneviaLeader"

    ''' <summary>
    ''' Captured once per instance, so all transactions here run against the database that was
    ''' current when the leader was created.
    ''' </summary>
    Dim _db As Database = HostApplicationServices.WorkingDatabase
    Dim _tm As TransactionManager = _db.TransactionManager
    Dim _tr As Transaction = Nothing
    Dim _id As ObjectId = Nothing
    Dim _ent As Entity = Nothing
    ''' <summary>
    ''' True only between a successful StartTransaction and the Commit or SolneviaDispose that
    ''' disposes _tr.
    ''' </summary>
    Dim _transaction As Boolean = False
    ''' <summary>
    ''' Stays 1 until a constructor finishes; afterwards 0 means success, 4 a failed
    ''' StartTransaction, and Commit or the color setters may overwrite it.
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
      StartTransaction(IsPaperSpace, Err)
      If Err = 0 Then
        _errorCode = 0
        SolneviaMessage.AcadDebugMessage("SolneviaLeader: New")
      Else
        _errorCode = 4
        SolneviaMessage.ErrMessage("SolneviaLeader: New")
      End If
    End Sub

    ''' <summary>
    ''' New
    ''' </summary>
    Public Sub New(ByVal StartPoint As Point3d, _
                   ByVal EndPoint As Point3d, _
                   ByVal TextPosition As Point3d, _
         Optional ByVal IsPaperSpace As Boolean = False)

      _transaction = False
      Dim Err As Integer
      ' On success the leader is in the database and open for write in _tr, so the caller must end
      ' it with Commit or SolneviaDispose.
      StartTransaction(IsPaperSpace, Err)
      If Err = 0 Then
        ' Vertices are appended in the order start, end, text position while the leader is open
        ' for write; they are saved only when Commit succeeds.
        Me.AppendVertex(StartPoint)
        Me.AppendVertex(EndPoint)
        Me.AppendVertex(TextPosition)
        _errorCode = 0
        SolneviaMessage.AcadDebugMessage("SolneviaLeader: New")
      Else
        _errorCode = 4
        SolneviaMessage.ErrMessage("SolneviaLeader: New")
      End If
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
        'take DimStyle annotative property
        Dim _dimstyletr As New SolneviaDimStyleTableRecord
        Dim _dimstyle As DimStyleTableRecord = _dimstyletr.GetCurrentDimStyleTableRecord()
        _dimstyletr.Commit()
        Me.DimensionStyle = _dimstyle.ObjectId
        Me.Annotative = _dimstyle.Annotative

        ' Only after AddEntity succeeds is the leader reopened by id for write, with erased
        ' objects allowed.
        _id = SolneviaTransactionManager.AddEntity(Me, IsPaperSpace, err2)

        If err2 = 0 Then
          _tr = _tm.StartTransaction
          _ent = _tr.GetObject(_id, OpenMode.ForWrite, True)
          _transaction = True
          Err = 0
        Else
          Err = 4
          SolneviaMessage.ErrMessage("SolneviaLeader: StartTransaction.err001")
        End If

      Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Err = 32
        SolneviaMessage.ErrMessage(ex, "SolneviaLeader: StartTransaction")

      Catch
        Err = 64
        SolneviaMessage.ErrMessage("SolneviaLeader: StartTransaction")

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

      ' With no open transaction Commit does nothing, and Err and _errorCode keep their values.
      If Not _transaction Then Exit Sub
      Try
        _tr.Commit()
        Err = 0
        SolneviaMessage.AcadDebugMessage("SolneviaLeader: Commit")

      Catch ex As Autodesk.AutoCAD.Runtime.Exception
        ' Both kinds of failure report 4 here, unlike StartTransaction, which separates 32 and 64.
        Err = 4
        SolneviaMessage.ErrMessage(ex, "SolneviaLeader: Commit")

      Catch
        Err = 4
        SolneviaMessage.ErrMessage("SolneviaLeader: Commit")

      Finally
        ' The transaction is disposed and the flag cleared on every path, so SolneviaDispose will
        ' not dispose it again.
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
        ' Both setters act through Me.ObjectId, so the leader must already be in the database;
        ' each helper commits its change and is disposed by Using.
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
        ' The color helpers write their result into _errorCode by reference, replacing the value
        ' left by the constructor or Commit.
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
      Dim _leader As Leader = Nothing
      Try
        Using tr As Transaction = _tm.StartTransaction
          ' The source is opened for write in its own short transaction, separate from _tr.
          Dim ent As DBObject = tr.GetObject(Id, OpenMode.ForWrite, True)

          ' For objects that are not a Leader nothing changes and Err keeps the caller's value.
          If TypeOf (ent) Is Leader Then
            _leader = CType(ent, Leader)
            ' The source's properties are copied onto this instance before the source is erased,
            ' so this leader takes its place.
            Me.CopyFrom(_leader)
            ent.Erase()
            Err = 0
          End If

          tr.Commit()
        End Using

      Catch ex As Autodesk.AutoCAD.Runtime.Exception
        SolneviaMessage.ErrMessage(ex, "SolneviaLeader: Edit")
        Err = 32

      Catch
        SolneviaMessage.ErrMessage("SolneviaLeader: Edit")
        Err = 64

      End Try
    End Sub

#End Region

  End Class
End Namespace
