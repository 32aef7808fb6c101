Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports IxveNia.SolneviaEditorInput.SolneviaMessage
Imports IxveNia.SolneviaDatabasServicesNonGraphical
Imports IxveNia.SolneviaColors


Namespace SolneviaDatabasServicesGraphical

    ''' <summary>
    ''' A Solid3d that adds itself to model or paper space when constructed and keeps a write
    ''' transaction open on itself until Commit or SolneviaDispose. ErrorCode reports the result of
    ''' the last step.
    ''' </summary>
    Public Class SolneviaSolid3D

        Inherits Solid3d

#Region "Variables"

        Const _CLASS_NAME As String = "SolneviaSolid3D"

        ''' <summary>
        ''' The working database is captured when the object is created, so later calls keep using
        ''' it even if another drawing becomes current.
        ''' </summary>
        Private _db As Database = HostApplicationServices.WorkingDatabase
        Private _tm As TransactionManager = _db.TransactionManager
        Private _tr As Transaction = Nothing
        Private _id As ObjectId = Nothing
        Private _ent As Entity = Nothing

        Private _transaction As Boolean = False
        ''' <summary>
        ''' Starts at 1 (unknown) and stays there until a constructor or Commit sets it.
        ''' </summary>
        Private _errorCode As Integer = 1

#End Region

#Region "Constructor and Dispose"

        ''' <summary>
        ''' ErrorCode is 0 on success and 4 on any failure, because the 4, 32 and 64 codes from
        ''' StartTransaction all become 4 here.
        ''' </summary>
        Public Sub New(Optional ByVal IsPaperSpace As Boolean = False)
            MyBase.New()

            _transaction = False

            Dim err As Integer

            StartTransaction(IsPaperSpace, err)

            If err = 0 Then
                _errorCode = 0
                AcadDebugMessage("SolneviaSolid3D: New.scc001")
            Else
                _errorCode = 4
                ErrMessage("SolneviaSolid3D: New.err001")
            End If

        End Sub

        Public Sub New(ByVal BaseObjectID As ObjectId)
            MyBase.New()

            _transaction = False

            Dim spaceName As String
            Dim errSpace As Integer = 0
            Dim paperSpace As Boolean

            paperSpace = False
            ' The new solid goes into the same space as the given object. A space name matching
            ' neither constant leaves paperSpace False, so the solid goes to model space.
            spaceName = SolneviaTransactionManager.GetObjectSpaceName(BaseObjectID, errSpace)
            If errSpace = 0 Then

                If spaceName = BlockTableRecord.ModelSpace Then
                    paperSpace = False
                ElseIf spaceName = BlockTableRecord.PaperSpace Then
                    paperSpace = True
                End If

                Dim err As Integer

                StartTransaction(paperSpace, err)

                If err = 0 Then
                    _errorCode = 0
                    AcadDebugMessage("SolneviaSolid3D: New.scc001")
                Else
                    _errorCode = 4
                    ErrMessage("SolneviaSolid3D: New.err001")
                End If

            Else
                ' No entity is added and no transaction is started on this path.
                _errorCode = 1
                ErrMessage("SolneviaSolid3D: New.err002 spaceName not find")
            End If

        End Sub

        Public Sub New(ByVal BaseRegion As Region, ByVal Height As Double, ByVal TaperAngle As Double, Optional ByVal IsPaperSpace As Boolean = False)
            MyBase.New()

            _transaction = False

            Dim err As Integer

            StartTransaction(IsPaperSpace, err)

            If err = 0 Then

                ' The entity is already added and its transaction is open when Height is checked,
                ' so after a rejected height the caller still has to Commit or SolneviaDispose.
                If Height <= 0.0 Then
                    _errorCode = 4
                    ErrMessage("SolneviaSolid3D: " & My.Resources.SOLNEVIA_MSG_EXTRUDE_LESS_ZERO)
                    Exit Sub
                End If

                ' Extrude runs only after the entity is in the database and opened for write.
                Try
                    Call MyBase.Extrude(BaseRegion, Height, TaperAngle)
                Catch
                    _tr.Dispose()
                    _transaction = False
                    Throw
                End Try

                _errorCode = 0
                AcadDebugMessage("SolneviaSolid3D: New.scc001")
            Else
                _errorCode = 4
                ErrMessage("SolneviaSolid3D: New.err001")
            End If

        End Sub

        ''' <summary>
        ''' Disposing the open transaction without committing aborts it, so changes made through it
        ''' are dropped.
        ''' </summary>
        Public Sub SolneviaDispose()

            ' make sure we call dispose (conserve memory)
            On Error Resume Next

            If _transaction Then _tr.Dispose()

            _id = Nothing
            _ent = Nothing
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
        ''' On success _tr stays open and this object owns it until Commit or SolneviaDispose. On
        ''' failure _transaction stays False, so Commit does nothing.
        ''' </summary>
        Private Sub StartTransaction(Optional ByVal IsPaperSpace As Boolean = False, Optional ByRef Err As Integer = 1)

            '   ErrorCode: This method has the following ErrorCodes 
            '   0 = no Error 
            '   1 = unknown Error 
            '   4 = entity not added to the database 
            '   32 = Autodesk.Autocad.Runtime.Exception (unexpected Error) 
            '   64 = general, unexpected System.Exception (unexpected Error) 
            Dim addErr As Integer

            Try

                ' add this entity to the DrawingDatabase
                ' during adding the TransactionManager will
                ' start an internal transaction on it to commit
                ' these changes
                _id = SolneviaTransactionManager.AddEntity(Me, IsPaperSpace, addErr)

                If addErr = 0 Then

                    ' start the user transaction
                    ' this is a valeable transaction to store
                    ' fillup coordinates and properties
                    ' and final commit by the user
                    _tr = _tm.StartTransaction
                    ' The third argument opens the entity even if it is erased.
                    _ent = _tr.GetObject(_id, OpenMode.ForWrite, True)

                    _transaction = True

                    Err = 0

                Else
                    Err = 4
                    ErrMessage("SolneviaSolid3D: StartTransaction.err001")
                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Err = 32
                ErrMessage(ex, "SolneviaSolid3D: StartTransaction.err002")
            Catch ex As System.Exception
                Err = 64
                ErrMessage("SolneviaSolid3D: StartTransaction.err003")
            Finally
            End Try

        End Sub

        ''' <summary>
        ''' Does nothing when no transaction is open, so Err keeps the caller's value, which
        ''' defaults to 1.
        ''' </summary>
        Public Sub Commit(Optional ByRef Err As Integer = 1)

            If _transaction Then
                Try
                    _tr.Commit()
                    Err = 0
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Err = 32
                    ErrMessage(ex, "SolneviaSolid3D: Commit.err001")
                Catch ex As System.Exception
                    Err = 64
                    ErrMessage("SolneviaSolid3D: Commit.err002")
                Finally
                    ' The transaction is disposed even if Commit throws, so each instance can
                    ' commit only once.
                    _tr.Dispose()
                    _transaction = False
                    _errorCode = Err
                End Try

            End If

        End Sub

        ''' <summary>
        ''' Uses its own layer helper and transaction with a fixed error code, so the outcome does
        ''' not reach ErrorCode.
        ''' </summary>
        Public WriteOnly Property UseLayer() As String
            Set(ByVal Value As String)
                Using ltr As New SolneviaLayerTableRecord

                    ltr.SetLayer(Me.ObjectId, Value, 1)
                    ltr.Commit(1)

                End Using
            End Set
        End Property

        Public WriteOnly Property UseLinetype() As String
            Set(ByVal Value As String)

                Using ltr As New SolneviaLinetypeTableRecord

                    ltr.SetLinetype(Me.ObjectId, Value, 1)
                    ltr.Commit(1)

                End Using
            End Set
        End Property

        ''' <summary>Set the ACI color of for this Object.</summary>
        ''' <remarks>
        ''' </remarks>
        Public WriteOnly Property UseACIColor() As Short
            Set(ByVal Value As Short)
                ' The color helper writes its result into _errorCode, replacing the previous
                ' value.
                SolneviaColor.SetACIColor(Me.ObjectId, Value, Me._errorCode)
            End Set
        End Property

        ''' <summary>Set the RGB color of for this Object.</summary>
        ''' <remarks>
        ''' RGB-Value as String, Delemie with ":"
        ''' Example: "255:255:255"
        ''' </remarks>
        Public WriteOnly Property UseRGBColor() As String
            Set(ByVal Value As String)
                SolneviaColor.SetRGBColor(Me.ObjectId, Value, Me._errorCode)
            End Set
        End Property

        ''' <summary>
        ''' Copies the Solid3d at Id into this object, then erases the source. If Id is not a
        ''' Solid3d, Err is left unchanged. The transaction comes from this object's manager, so it
        ''' nests inside _tr while _tr is open.
        ''' </summary>
        Public Sub Edit(ByVal Id As ObjectId, Optional ByRef Err As Integer = 1)
            ' NOTE: DO NOT USE OTHER TRANSACTION MANGER 
            Try
                Using tr As Transaction = _tm.StartTransaction()
                    Dim ent As DBObject = tr.GetObject(Id, OpenMode.ForWrite, True)
                    If TypeOf ent Is Solid3d Then
                        Dim ent3d As Solid3d = ent
                        Me.CopyFrom(ent3d)
                        ent.Erase()
                        Err = 0
                    End If
                    tr.Commit()
                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMessage(ex, "SolneviaSolid3D: Edit.err001")
                Err = 32
            Catch ex As System.Exception
                ErrMessage("SolneviaSolid3D: Edit.err002")
                Err = 64
            End Try
        End Sub


        ''' <summary>Returned the Grid Point Collection.</summary>
        ''' <remarks>
        ''' This methode erase the Solid. 
        ''' </remarks>
        Public Function GetGridPointCollection(ByVal Id As ObjectId, Optional ByRef Err As Integer = 1) As Point3dCollection
            ' Returns Nothing on failure. This object is erased afterwards on every path,
            ' including exceptions.
            Dim grips As Point3dCollection = Nothing
            Err = 1

            Try
                Using tr As Transaction = _tm.StartTransaction()
                    Dim ent As DBObject = tr.GetObject(Id, OpenMode.ForRead, True)
                    If TypeOf ent Is Solid3d Then
                        Dim acSolid As Solid3d = DirectCast(ent, Solid3d)
                        Dim col As New Point3dCollection
                        Dim osCol As New IntegerCollection
                        Dim snapCol As New IntegerCollection
                        ' Only the grip points are returned. The osnap and snap mode lists are
                        ' discarded.
                        acSolid.GetGripPoints(col, osCol, snapCol)
                        If Not col Is Nothing Then
                            grips = col
                            Err = 0
                        Else
                            ErrMessage("SolneviaSolid3D: GetGridPointCollection.err001 Grid Point not fonund..")
                            Err = 1
                        End If
                    Else
                        ErrMessage("SolneviaSolid3D: GetGridPointCollection.err002 Entity is not Solid3D.")
                        Err = 1
                    End If
                    tr.Commit()
                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ErrMessage(ex, "SolneviaSolid3D: Offset.err003")
                Err = 32
            Catch ex As System.Exception
                ErrMessage("SolneviaSolid3D: Offset.err004")
                Err = 64
            End Try

            ' delete this entity
            MyBase.Erase()

            Return grips

        End Function

#End Region

    End Class

End Namespace
