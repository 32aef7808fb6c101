' Adds entities and sun objects to the working drawing, reads back entities, their owning space
' and the sun settings, and sets layer, colour, linetype, text, dimension, leader and point
' properties on existing entities. Each low-level helper opens and commits its own transaction:
' AddEntity, GetEntity, EraseEntity, GetObjectSpaceName, AddSunObject and GetSunObject. Every
' Set... method first fetches the entity through GetEntity. It then passes layer and colour to
' SetCommonProperty and linetype data to SetLineTypeProperty, and each of those fetches the entity
' again by id. Exceptions are caught in each method and reported through Err. A failing inner call
' usually stops the outer method at that step.
Option Compare Text
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports System.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports IxveNia.SolneviaRuntime
Imports IxveNia.SolneviaEditorInput
Imports IxveNia.SolneviaAutoCAD_COM
Imports IxveNia.SolneviaLibrary
Imports IxveNia.SolneviaApplicationServices
Imports IxveNia.SolneviaDatabasServicesNonGraphical

Namespace SolneviaDatabasServicesGraphical
''' <summary>
''' Shared helpers that each open their own transaction on HostApplicationServices.WorkingDatabase.
''' Err reports the outcome: 0 is success and 1 is a failed check or a failed helper call. 2 ^ 5 =
''' 32 means an AutoCAD runtime exception was caught, and 2 ^ 6 = 64 means any other exception.
''' Every failure is also reported through SolneviaMessage.
''' </summary>
Public Class SolneviaTransactionManager

    '=========================================================================================================================================================================================================================

    'Class Name
    Private Const _CLASS_NAME As String = "SolneviaTransactionManager"

    '=========================================================================================================================================================================================================================

#Region "Generic Transactions - AddEntity Function"

    ''' <summary>
    ''' Add entity
    ''' </summary>
    ''' <param name="Ent"></param>
    ''' <param name="IsPaperSpace"></param>
    ''' <param name="Err"></param>
    ''' <returns>ObjectID</returns>
    ''' <remarks></remarks>
    Friend Shared Function AddEntity(ByVal Ent As Entity, Optional ByVal IsPaperSpace As Boolean = False, Optional ByRef Err As Integer = 1) As ObjectId

        '=====================================================================================
        Dim RC As ObjectId = Nothing
        ' ObjID stays the null ObjectId until the commit has succeeded. The Finally block copies
        ' it into RC, so any failure returns the null id.
        Dim ObjID As New ObjectId
        ' Err is set to 1 at the start and is cleared only after the commit returns. A caller that
        ' reads Err therefore never sees 0 for an entity that was not committed.
        Err = 1
        ' Every helper here works on HostApplicationServices.WorkingDatabase. That can differ from
        ' the drawing in the active editor window when another database has been made the working
        ' one.
        Dim ThisDrawing As Database = HostApplicationServices.WorkingDatabase
        Dim ThisTransactionManager As Autodesk.AutoCAD.DatabaseServices.TransactionManager = ThisDrawing.TransactionManager

        Try

            ' Disposing a transaction without a commit aborts it. An exception thrown anywhere
            ' before Commit therefore leaves the chosen space exactly as it was, and the entity is
            ' not appended.
            Using ThisTransaction As Transaction = ThisTransactionManager.StartTransaction()

                ' The block table's string indexer below turns the reserved space names into the
                ' ids of the model space or paper space records. The entity goes into one of those
                ' records, not into the table itself.
                Dim BlockTable As BlockTable = CType(ThisTransaction.GetObject(ThisDrawing.BlockTableId, OpenMode.ForWrite, False),  _
                                                   BlockTable)

                Dim BtrSpace As BlockTableRecord = Nothing
                ' IsPaperSpace chooses the target. True appends to the record named
                ' BlockTableRecord.PaperSpace. False, the default, appends to model space.
                If IsPaperSpace Then
                    BtrSpace = CType(ThisTransaction.GetObject _
                                   (BlockTable(BlockTableRecord.PaperSpace), OpenMode.ForWrite, False),  _
                                     BlockTableRecord)
                Else
                    BtrSpace = CType(ThisTransaction.GetObject _
                                   (BlockTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite, False),  _
                                    BlockTableRecord)
                End If

                'Append the Entity to the BlockTableRecord
                RC = BtrSpace.AppendEntity(Ent)

                'Add the new object to the transaction
                ThisTransaction.AddNewlyCreatedDBObject(Ent, True)

                ' The entity is registered with the transaction before Commit. Only after Commit
                ' returns is the id kept and Err cleared, so a failing commit reports 32 or 64 and
                ' returns the null id.
                ThisTransaction.Commit()

                ObjID = RC

                Err = 0
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' The AutoCAD exception type must be caught before the untyped Catch that follows,
            ' because the untyped Catch takes every exception. 2 ^ 5 gives the Double 32, which is
            ' stored in the Integer Err.
            SolneviaMessage.ErrMessage(ex, "SolneviaTransactionManager: AddEntity.err001")
            Err = 2 ^ 5
        Catch
            SolneviaMessage.ErrMessage("SolneviaTransactionManager: AddEntity.err002")
            Err = 2 ^ 6
        Finally
            ' Finally runs on success and on failure. RC therefore ends as either the committed id
            ' or the null ObjectId still held in ObjID.
            RC = ObjID
        End Try

        Return RC

    End Function

#End Region

#Region "Generic Transactions - AddEntities Function"

    ''' <summary>
    ''' Add a list of entities to the database
    ''' </summary>
    ''' <param name="Entities"></param>
    ''' <param name="IsPaperSpace"></param>
    ''' <param name="Err"></param>
    ''' <returns>List OF OBJECT ID</returns>
    ''' <remarks></remarks>
    Public Shared Function AddEntities(ByVal Entities As List(Of Entity), _
                                              Optional ByVal IsPaperSpace As Boolean = False, _
                                              Optional ByRef Err As Integer = 1) As List(Of ObjectId)

        '=====================================================================================

        Dim RC As List(Of ObjectId) = Nothing
        ' Only ids whose AddEntity call reported 0 are collected. The list is handed back only if
        ' no entity failed.
        Dim ListOfObjects As New List(Of ObjectId)
        Dim EntityId As ObjectId
        ' lngResult receives each AddEntity code separately. Err is changed only when a call
        ' fails, so a success never clears an earlier failure.
        Dim lngResult As Integer
        Dim Status As Boolean

        Err = 1

        Try
            ' Status turns True on the first failure and stays True. It decides at the end whether
            ' the collected ids are returned at all.
            Status = False

            ' Items are taken as Object and checked with TypeOf, so Nothing entries in the list
            ' are skipped silently. A Nothing list throws on enumeration, lands in the outer
            ' untyped Catch and gives Err 64 and a Nothing result.
            For Each Item As Object In Entities
                If TypeOf Item Is Entity Then

                    ' Using disposes each entity when its iteration ends, whether it was added or
                    ' not. Every item of the caller's list has therefore been disposed when this
                    ' method returns.
                    Using ThisEntity As Entity = CType(Item, Entity)
                        Try
                            ' Each entity goes through AddEntity and gets its own transaction.
                            ' Entities added before a later failure stay committed in the drawing.
                            EntityId = AddEntity(ThisEntity, IsPaperSpace, lngResult)
                            If lngResult = 0 Then
                                ListOfObjects.Add(EntityId)
                            Else
                                SolneviaMessage.ErrMessage("SolneviaTransactionManager: AddEntities.erro001 (AddEntity Failure)")
                                ' Err takes the failing call's code and is overwritten by any
                                ' later failure. After the loop it holds the code of the last
                                ' failure, not the first.
                                Err = lngResult
                                ' Setting Status does not stop the loop. The remaining entities
                                ' are still added.
                                Status = True
                            End If
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            SolneviaMessage.ErrMessage(ex, "SolneviaTransactionManager: AddEntities.err002")
                            Err = 2 ^ 5
                            Status = True
                        Catch
                            SolneviaMessage.ErrMessage("SolneviaTransactionManager: AddEntities.err003")
                            Err = 2 ^ 6
                            Status = True
                        End Try
                    End Using
                End If
            Next

            ' Example: three entities, the second fails with 32. The first and third are
            ' committed, Err is 32 and the method returns Nothing, so their ids are not handed
            ' back. An empty list returns an empty list with Err 0.
            If Status = False Then
                RC = ListOfObjects
                Err = 0
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "SolneviaTransactionManager: AddEntities.err004")
            Err = 2 ^ 5
        Catch
            SolneviaMessage.ErrMessage("SolneviaTransactionManager: AddEntities.err005")
            Err = 2 ^ 6
        End Try

        ' RC is Nothing on every failure path, including the outer catches. A non-Nothing result
        ' always comes with Err 0.
        Return RC

    End Function

#End Region

#Region "Generic Transactions - GetEntity Function"

    ''' <summary>
    ''' Get entity by id
    ''' </summary>
    ''' <param name="Id"></param>
    ''' <param name="Err"></param>
    ''' <returns>Entity</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetEntity(ByVal Id As ObjectId, _
                                           Optional ByRef Err As Integer = 1) As Entity

        '=====================================================================================

        Dim RC As Entity = Nothing
        ' Err is not preset here. Every path sets it, to 0 on success or to 32 or 64 in the
        ' catches.
        Dim ThisDrawing As Database = HostApplicationServices.WorkingDatabase
        Dim ThisTransactionManager As Autodesk.AutoCAD.DatabaseServices.TransactionManager = ThisDrawing.TransactionManager

        Try
            ' The entity is opened for write, and its transaction is committed and disposed before
            ' the object is returned. The Set... methods below then assign properties to that
            ' returned object directly.
            Using ThisTransaction As Transaction = ThisTransactionManager.StartTransaction()

                ' CType throws InvalidCastException when the id names a non-entity object such as
                ' a table record, which ends in the untyped Catch with Err 64. Failures raised by
                ' GetObject itself are AutoCAD runtime exceptions and give 32.
                Dim Ent As Entity = CType(ThisTransaction.GetObject(Id, OpenMode.ForWrite), Entity)
                '=====================================================================================

                RC = Ent
                ' Err is cleared before Commit. If Commit throws, the catch overwrites it with 32
                ' or 64, but RC has already been assigned and is still returned.
                Err = 0

                ThisTransaction.Commit()

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "SolneviaTransactionManager: GetEntity.err001")
            Err = 2 ^ 5
        Catch
            SolneviaMessage.ErrMessage("SolneviaTransactionManager: GetEntity.err002")
            Err = 2 ^ 6
        End Try

        ' A caller must check Err, not only the result. RC can be non-Nothing even when Commit
        ' failed.
        Return RC

    End Function

#End Region

#Region "Generic Transactions - EraseEntity Function"

    ''' <summary>
    ''' Erase a specific entity
    ''' </summary>
    ''' <param name="Id"></param>
    ''' <param name="Err"></param>
    ''' <remarks></remarks>
    Friend Shared Sub EraseEntity(ByVal Id As ObjectId, Optional ByRef Err As Integer = 1)

        '=====================================================================================

        Err = 1
        Dim ThisDrawing As Database = HostApplicationServices.WorkingDatabase
        Dim ThisTransactionManager As Autodesk.AutoCAD.DatabaseServices.TransactionManager = ThisDrawing.TransactionManager

        Try
            Using ThisTransaction As Transaction = ThisTransactionManager.StartTransaction()

                ' The third argument opens the object even if it is already erased. The result is
                ' not cast, so any DBObject can be erased here, not only entities.
                Dim ThisObject As DBObject = ThisTransaction.GetObject(Id, OpenMode.ForWrite, True)
                ' Erase only takes effect through the Commit that follows. An exception between
                ' the two aborts the transaction and leaves the object as it was.
                ThisObject.Erase()
                ThisTransaction.Commit()
                ' Err is cleared after Commit. A failing commit is reported as 32 or 64 through
                ' the catches.
                Err = 0

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "SolneviaTransactionManager: EraseEntity.err001")
            Err = 2 ^ 5
        Catch
            SolneviaMessage.ErrMessage("SolneviaTransactionManager: EraseEntity.err002")
            Err = 2 ^ 6
        Finally
        End Try

    End Sub

#End Region

#Region "Common Transactions - GetObjectSpaceName (string)"

    ''' <summary>
    ''' Get the object space name
    ''' </summary>
    ''' <param name="Id"></param>
    ''' <param name="Err"></param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetObjectSpaceName(ByVal Id As ObjectId, _
                                               Optional ByRef Err As Integer = 1) As String

        '=====================================================================================

        Dim RC As String = Nothing
        Dim ThisDrawing As Database = HostApplicationServices.WorkingDatabase
        Dim ThisTransactionManager As Autodesk.AutoCAD.DatabaseServices.TransactionManager = ThisDrawing.TransactionManager

        Try
            Using ThisTransaction As Transaction = ThisTransactionManager.StartTransaction()

                ' The entity is opened for read only. The commit below runs on both branches and
                ' writes nothing.
                Dim Ent As Entity = CType(ThisTransaction.GetObject(Id, OpenMode.ForRead), Entity)
                ' BlockName is the name of the block table record that owns the entity.
                Dim BlockName As String = Ent.BlockName
                ' Only the two reserved space names pass. Under Option Compare Text the comparison
                ' ignores case. An entity owned by any other record, such as a block definition,
                ' gives Nothing and Err 1.
                If BlockName = BlockTableRecord.ModelSpace Or BlockName = BlockTableRecord.PaperSpace Then

                    '=====================================================================================
                    RC = Ent.BlockName
                    ' The name is returned as the database stores it, not in the casing of the
                    ' constant it matched.
                    Err = 0
                Else
                    SolneviaMessage.ErrMessage("SolneviaTransactionManager: GetObjectSpaceName.err001")
                    Err = 1
                End If
                ' Commit also runs on the failure branch. Err has already been set to 1 there, and
                ' the catches overwrite it only if Commit throws.
                ThisTransaction.Commit()
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "SolneviaTransactionManager: GetObjectSpaceName.err002")
            Err = 2 ^ 5
        Catch
            SolneviaMessage.ErrMessage("SolneviaTransactionManager: GetObjectSpaceName.err003")
            Err = 2 ^ 6
        End Try

        Return RC

    End Function

#End Region

#Region "Generic Transactions - AddSunObject Function"

    ''' <summary>
    ''' Add a Sun object
    ''' </summary>
    ''' <param name="Ent"></param>
    ''' <param name="IsPaperSpace"></param>
    ''' <param name="Err"></param>
    ''' <returns>ObjectID</returns>
    ''' <remarks></remarks>
    Friend Shared Function AddSunObject(ByVal Ent As Sun, _
                               Optional ByVal IsPaperSpace As Boolean = False, _
                               Optional ByRef Err As Integer = 1) As ObjectId

        '=========================================================================================================================================================================================================================

        Dim RC As ObjectId = Nothing
        ' ObjId is the null ObjectId until the sun has been committed, and the Finally block
        ' returns it on every failure.
        Dim ObjId As New ObjectId
        Err = 1

        Dim ThisDrawing As Database = HostApplicationServices.WorkingDatabase
        Dim ThisTransactionManager As Autodesk.AutoCAD.DatabaseServices.TransactionManager = ThisDrawing.TransactionManager

        Dim CurrentViewportId As ObjectId
        Dim CurrentViewportIndex As Integer
        ' Result is filled by the viewport lookup. Only 0 lets the sun be attached.
        Dim Result As Integer = 0

        Try

            'Start a transaction
            Using ThisTransaction As Transaction = ThisTransactionManager.StartTransaction()

                ' The viewport id comes from the SolneviaTransactionManager of the non-graphical
                ' namespace, which is a separate class of the same name. It is called inside this
                ' transaction, before any object is opened.
                CurrentViewportId = SolneviaDatabasServicesNonGraphical.SolneviaTransactionManager.GetCurrentViewportId(CurrentViewportIndex, Result)

                If Result = 0 Then

                    Dim SunId As ObjectId

                    ' IsPaperSpace decides how the id is read: as a paper space Viewport entity or
                    ' as a model space ViewportTableRecord. If the object behind the id is of the
                    ' other type, the CType cast throws and Err becomes 64.
                    If IsPaperSpace Then

                        Dim Current2DViewport As Viewport = CType(ThisTransaction.GetObject _
                                                   (CurrentViewportId, OpenMode.ForWrite, False), Viewport)

                        ' SetSun attaches the Sun to the viewport. The Sun is new in both
                        ' branches, so it is registered with the transaction right after the If
                        ' block.
                        SunId = Current2DViewport.SetSun(Ent)

                    Else

                        Dim Current3DViewport As ViewportTableRecord = CType(ThisTransaction.GetObject _
                                             (CurrentViewportId, OpenMode.ForWrite, False), ViewportTableRecord)

                        SunId = Current3DViewport.SetSun(Ent)

                    End If

                    'Add the new object to the transaction
                    ThisTransaction.AddNewlyCreatedDBObject(Ent, True)

                    ' The Sun's ObjectId is read after Commit and becomes the result. The id
                    ' returned by SetSun into SunId is not used for the result.
                    ThisTransaction.Commit()
                    ObjId = Ent.ObjectId
                    Err = 0
                Else
                    SolneviaMessage.ErrMessage("SolneviaTransactionManager: AddSunObject.err001")
                    Err = 1
                End If

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "SolneviaTransactionManager: AddSunObject.err002")
            Err = 2 ^ 5
        Catch
            SolneviaMessage.ErrMessage("SolneviaTransactionManager: AddSunObject.err003")
            Err = 2 ^ 6
        Finally
            RC = ObjId
        End Try

        Return RC

    End Function

#End Region

#Region "Common Transactions - GetSunObject Function"

    ''' <summary>
    ''' Get Sun object
    ''' </summary>
    ''' <param name="Latitude"></param>
    ''' <param name="Longitude"></param>
    ''' <param name="NorthDirection"></param>
    ''' <param name="DateAndTime"></param>
    ''' <param name="Azimuth"></param>
    ''' <param name="Altitude"></param>
    ''' <param name="SunDirection"></param>
    ''' <param name="IsPaperSpace"></param>
    ''' <param name="Err"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function GetSunObject(ByRef Latitude As Double, ByRef Longitude As Double, ByRef NorthDirection As Double, ByRef DateAndTime As System.DateTime, ByRef Azimuth As Double, ByRef Altitude As Double, ByRef SunDirection As Vector3d, Optional ByVal IsPaperSpace As Boolean = False, Optional ByRef Err As Integer = 1) As Sun

        '=====================================================================================

        Dim RC As Sun = Nothing
        Dim ThisDrawing As Database = HostApplicationServices.WorkingDatabase
        Dim ThisTransactionManager As Autodesk.AutoCAD.DatabaseServices.TransactionManager = ThisDrawing.TransactionManager
        ' Result starts at 0 and is overwritten by the viewport lookup below.
        Dim Result As Integer = 0

        Try

            'Start a transaction
            Using ThisTransaction As Transaction = ThisTransactionManager.StartTransaction()

                Dim CurrentViewportId As ObjectId
                Dim CurrentViewportIndex As Integer
                Dim SunId As ObjectId

                ' This is the same lookup as in AddSunObject. Its index output is not read
                ' afterwards.
                CurrentViewportId = SolneviaDatabasServicesNonGraphical.SolneviaTransactionManager.GetCurrentViewportId(CurrentViewportIndex, Result)

                ' Nothing stops the method when Result is not 0. SunId then stays the default
                ' ObjectId and is still passed to GetObject below.
                If Result = 0 Then
                    If IsPaperSpace Then
                        Dim Current2DViewport As Viewport = CType(ThisTransaction.GetObject _
                                                   (CurrentViewportId, OpenMode.ForRead, False), Viewport)
                        ' Opening for read is enough here, because only the SunId property is read
                        ' from the viewport or the viewport table record.
                        SunId = Current2DViewport.SunId
                    Else
                        Dim Current3DViewport As ViewportTableRecord = CType(ThisTransaction.GetObject _
                                             (CurrentViewportId, OpenMode.ForRead, False), ViewportTableRecord)
                        SunId = Current3DViewport.SunId
                    End If

                End If

                ' The sun is opened for write and is itself the object returned. The values below
                ' are copied out of it before the commit.
                Dim ThisSun As Sun = CType(ThisTransaction.GetObject(SunId, OpenMode.ForWrite), Sun)

                RC = ThisSun
                ' Latitude, longitude and north direction come from the database the sun belongs
                ' to. Date and time, azimuth, altitude and direction come from the sun itself.
                Latitude = ThisSun.Database.Latitude
                Longitude = ThisSun.Database.Longitude
                NorthDirection = ThisSun.Database.NorthDirection
                DateAndTime = ThisSun.DateTime
                Azimuth = ThisSun.Azimuth
                Altitude = ThisSun.Altitude
                SunDirection = ThisSun.SunDirection
                ' The ByRef outputs are written only on the path that reaches this point. An
                ' exception thrown before them leaves the caller's values unchanged and returns
                ' Nothing.
                Err = 0

                ThisTransaction.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "SolneviaTransactionManager: GetSunObject.err001")
            Err = 2 ^ 5
        Catch
            SolneviaMessage.ErrMessage("SolneviaTransactionManager: GetSunObject.err002")
            Err = 2 ^ 6
        End Try

        Return RC

    End Function

#End Region

#Region "Common Transactions - GetEntityProperty Function"

    ''' <summary>
    ''' Get common entity property
    ''' </summary>
    ''' <param name="Id"></param>
    ''' <param name="Err"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetEntityProperty(ByVal Id As ObjectId, _
                                            Optional ByRef Err As Integer = 1) As SolneviaDefine.EntityProperty

        '=====================================================================================
        Dim RC As New SolneviaDefine.EntityProperty
        ' Finally copies retValue into RC, so the method always returns the object built here. On
        ' failure, ObjectID and ObjectType keep their default values, and only Err shows that the
        ' call failed.
        Dim retValue As New SolneviaDefine.EntityProperty
        Dim lngResult As Integer
        Try
            ' GetEntity opens the entity for write in its own transaction, although only its
            ' runtime class is read here.
            Dim ThisEnt As Entity = GetEntity(Id, lngResult)

            If lngResult = 0 Then
                retValue.ObjectID = Id
                ' ObjectType receives the runtime class descriptor from GetRXClass. For example, a
                ' Line entity gives the descriptor of the line class.
                retValue.ObjectType = (ThisEnt.GetRXClass)
                Err = 0
            Else
                ' GetEntity's own code is passed through unchanged, so the caller sees 32 or 64
                ' here rather than 1.
                Err = lngResult
                SolneviaMessage.ErrMessage("SolneviaTransactionManager: GetEntityProperty.err001 (GetEntity failure)")
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = 2 ^ 5
            SolneviaMessage.ErrMessage(ex, "SolneviaTransactionManager: GetEntityProperty.err002")
        Catch
            Err = 2 ^ 6
            SolneviaMessage.ErrMessage("SolneviaTransactionManager: GetEntityProperty.err003")
        Finally
            RC = retValue
        End Try

        Return RC

    End Function

#End Region

#Region "Common Transactions - SetCommonProperty Function"

    ''' <summary>
    ''' Set properties common for all entities
    ''' </summary>
    ''' <param name="Id"></param>
    ''' <param name="LayerName"></param>
    ''' <param name="Color"></param>
    ''' <param name="Err"></param>
    ''' <remarks>Database is opened for write</remarks>
    Public Shared Sub SetCommonProperty(ByVal Id As ObjectId, _
                                Optional ByVal LayerName As String = "", _
                                Optional ByVal Color As Color = Nothing, _
                                Optional ByRef Err As Integer = 1)

        '=====================================================================================

        Dim lngResult As Integer
        Try
            ' The entity returned by GetEntity has already had its transaction committed. The
            ' layer and colour below are assigned to that returned object.
            Dim Ent As Entity = GetEntity(Id, lngResult)

            If lngResult = 0 Then
                'Set the new value
                If LayerName <> String.Empty Then
                    ' SetLayerObjectID is given the layer name and the value 7, and the id it
                    ' returns becomes the entity's layer. An empty LayerName skips this step
                    ' entirely.
                    Dim NewLayerId As ObjectId = SolneviaLayerTableRecord.SetLayerObjectID(LayerName, 7, lngResult)
                    If lngResult = 0 Then
                        Ent.LayerId = NewLayerId
                    Else
                        SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetCommonProperty.err001 (GetLayerObjectID failure)")
                        Err = 1
                        ' Exiting here leaves the colour unchanged, because colour is applied only
                        ' after the layer step succeeds.
                        Exit Sub
                    End If
                End If

                ' Color defaults to Nothing, which keeps the current colour. Any Color object
                ' passed in is assigned as it is.
                If Not IsNothing(Color) Then
                    Ent.Color = Color
                End If

                Err = 0
            Else
                SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetCommonProperty.err002 (GetEntity failure)")
                ' A failed GetEntity is reported here as 1, and its own code of 32 or 64 is
                ' dropped.
                Err = 1
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = 2 ^ 5
            SolneviaMessage.ErrMessage(ex, "SolneviaTransactionManager: SetCommonProperty.err003")
        Catch
            Err = 2 ^ 6
            SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetCommonProperty.err004")
        End Try
    End Sub

#End Region

#Region "Common Transactions - SetCurveProperty Function"

    ''' <summary>
    ''' Set curve properties
    ''' </summary>
    ''' <param name="Id"></param>
    ''' <param name="LayerName"></param>
    ''' <param name="Color"></param>
    ''' <param name="LineTypeName"></param>
    ''' <param name="LinetypeScale"></param>
    ''' <param name="LineWeight"></param>
    ''' <param name="Err"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetCurveProperty(ByVal Id As ObjectId, _
                              Optional ByVal LayerName As String = "", _
                              Optional ByVal Color As Color = Nothing, _
                              Optional ByVal LineTypeName As String = "", _
                              Optional ByVal LinetypeScale As Double = 1.0R, _
                              Optional ByVal LineWeight As LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer, _
                              Optional ByRef Err As Integer = 1)

        '=====================================================================================

        Dim lngResult As Integer

        Try

            ' The entity is fetched only to confirm that the id opens as an entity. Both helpers
            ' below fetch it again by id, so any entity type is accepted.
            Dim Ent As Entity = GetEntity(Id, lngResult)

            If lngResult = 0 Then

                Dim intResult As Integer = 0
                ' Layer and colour are applied before linetype, linetype scale and lineweight. If
                ' this first step fails, nothing from the second step is applied.
                SetCommonProperty(Id, LayerName, Color, intResult)
                If intResult <> 0 Then
                    SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetCurveProperty.err001 (SetCommonProperty failure)")
                    ' Every inner failure is mapped to 1 here, so an inner 32 or 64 is not passed
                    ' up.
                    Err = 1
                    Exit Sub
                End If

                ' SetLineTypeProperty always writes LinetypeScale and LineWeight. Leaving them out
                ' of this call resets the curve to scale 1.0 and ByLayer.
                SetLineTypeProperty(Id, LineTypeName, LinetypeScale, LineWeight, intResult)
                If intResult <> 0 Then
                    SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetCurveProperty.err002 (SetLineTypeProperty failure)")
                    Err = 1
                    Exit Sub
                End If

                Err = 0
            Else
                SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetCurveProperty.err003 (GetEntity failure)")
                Err = 1
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = 2 ^ 5
            SolneviaMessage.ErrMessage(ex, "SolneviaTransactionManager: SetCurveProperty.err004")
        Catch
            Err = 2 ^ 6
            SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetCurveProperty.err005")
        End Try
    End Sub

#End Region

#Region "Common Transactions - SetDBTextProperty Function"

    ''' <summary>
    ''' Set DB Text properties
    ''' </summary>
    ''' <param name="Id"></param>
    ''' <param name="LayerName"></param>
    ''' <param name="Color"></param>
    ''' <param name="Height"></param>
    ''' <param name="Rotation"></param>
    ''' <param name="StyleName"></param>
    ''' <param name="VerticalMode"></param>
    ''' <param name="HorizontalMode"></param>
    ''' <param name="AlignmentPoint"></param>
    ''' <param name="IsAnnotative"></param>
    ''' <param name="Err"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetDBTextProperty(ByVal Id As ObjectId, _
                              Optional ByVal LayerName As String = "", _
                              Optional ByVal Color As Color = Nothing, _
                              Optional ByVal Height As Double = 0.0R, _
                              Optional ByVal Rotation As Double = 0.0R, _
                              Optional ByVal StyleName As String = "", _
                              Optional ByVal VerticalMode As TextVerticalMode? = Nothing, _
                              Optional ByVal HorizontalMode As TextHorizontalMode? = Nothing, _
                              Optional ByVal AlignmentPoint() As Double = Nothing, _
                              Optional ByVal IsAnnotative As AnnotativeStates = CType(-1, AnnotativeStates), _
                              Optional ByRef Err As Integer = 1)

        '=====================================================================================

        Dim lngResult As Integer

        Try

            Dim Ent As Entity = GetEntity(Id, lngResult)

            If lngResult = 0 Then

                ' Only DBText entities are changed. Any other entity gets Err 1 and is left
                ' untouched.
                If TypeOf (Ent) Is DBText Then

                    Dim objDBText As DBText = CType(Ent, DBText)

                    Dim lngResult1 As Integer = 0
                    ' Layer and colour go through SetCommonProperty, which fetches the text again
                    ' by id. A failure there stops the method before any text-specific value is
                    ' written.
                    SetCommonProperty(Id, LayerName, Color, lngResult1)
                    If lngResult1 <> 0 Then
                        SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetDBTextProperty.err001 (SetCommonProperty failure)")
                        Err = 1
                        Exit Sub
                    End If

                    'Set the new value
                    If Height > 0.0R Then objDBText.Height = Height
                    ' Height and Rotation are written only when they are strictly positive, so the
                    ' default 0 leaves them unchanged. Example: Rotation 0.5 is written, while 0
                    ' or -0.5 leaves the current angle.
                    If Rotation > 0.0R Then objDBText.Rotation = Rotation
                    ' A mode that is omitted arrives as Nothing and leaves the text's alignment
                    ' as it is.
                    If Not IsNothing(VerticalMode) Then objDBText.VerticalMode = VerticalMode
                    If Not IsNothing(HorizontalMode) Then objDBText.HorizontalMode = HorizontalMode
                    ' AlignmentPoint is read as X, Y and Z from indexes 0 to 2. An array shorter
                    ' than three throws IndexOutOfRangeException and ends in the untyped Catch
                    ' with Err 64.
                    If Not IsNothing(AlignmentPoint) Then
                        Dim ActualPoint As New Point3d(AlignmentPoint(0), AlignmentPoint(1), AlignmentPoint(2))
                        objDBText.AlignmentPoint = ActualPoint
                    End If
                    If StyleName <> String.Empty Then
                        ' Commit(1) is called on the style helper before lngResult is checked, so
                        ' it runs whether the lookup succeeded or not. Using then disposes the
                        ' helper, also on the Exit Sub path.
                        Using objTextStyleTableRecord As New SolneviaTextStyleTableRecord
                            Dim TextStyleID As ObjectId
                            ' lngResult is reused for the style lookup. Its earlier GetEntity
                            ' value is no longer needed at this point.
                            TextStyleID = objTextStyleTableRecord.GetTextStyleObjectID(StyleName, lngResult)
                            objTextStyleTableRecord.Commit(1)
                            If lngResult = 0 Then
                                objDBText.TextStyleId = TextStyleID
                            Else
                                SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetDBTextProperty.err002 (GetTextStyleObjectID failure)")
                                Err = 1
                                Exit Sub
                            End If
                        End Using
                    End If

                    ' IsAnnotative defaults to CType(-1, AnnotativeStates), which equals neither
                    ' True nor False. By default the annotative state is left alone; only an
                    ' explicit True or False is written.
                    If IsAnnotative = AnnotativeStates.[False] Then
                        objDBText.Annotative = AnnotativeStates.[False]
                    ElseIf IsAnnotative = AnnotativeStates.[True] Then
                        objDBText.Annotative = AnnotativeStates.[True]
                    End If

                    Err = 0
                Else
                    SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetDBTextProperty.err003 (Entity type is not Mtext)")
                    Err = 1
                End If
            Else
                SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetDBTextProperty.err004 (GetEntity failure)")
                Err = 1
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = 2 ^ 5
            SolneviaMessage.ErrMessage(ex, "SolneviaTransactionManager: SetDBTextProperty.err005")
        Catch
            Err = 2 ^ 6
            SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetDBTextProperty.err006")
        End Try
    End Sub

#End Region

#Region "Common Transactions - SetDimensionProperty Function"

    ''' <summary>
    ''' Set dimension properties
    ''' </summary>
    ''' <param name="Id"></param>
    ''' <param name="LayerName"></param>
    ''' <param name="Color"></param>
    ''' <param name="LineTypeName"></param>
    ''' <param name="LinetypeScale"></param>
    ''' <param name="LineWeight"></param>
    ''' <param name="DimScale"></param>
    ''' <param name="DimStyle"></param>
    ''' <param name="DimensionText"></param>
    ''' <param name="IsAnnotative"></param>
    ''' <param name="Err"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetDimensionProperty(ByVal Id As ObjectId, _
                             Optional ByVal LayerName As String = "", _
                             Optional ByVal Color As Color = Nothing, _
                             Optional ByVal LineTypeName As String = "", _
                             Optional ByVal LinetypeScale As Double = 1.0R, _
                             Optional ByVal LineWeight As LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer, _
                             Optional ByVal DimScale As Double = -1.0R, _
                             Optional ByVal DimStyle As String = "", _
                             Optional ByVal DimensionText As String = "", _
                             Optional ByVal IsAnnotative As AnnotativeStates = CType(-1, AnnotativeStates), _
                             Optional ByRef Err As Integer = 1)

        '=====================================================================================

        Dim lngResult As Integer
        Try

            Dim Ent As Entity = GetEntity(Id, lngResult)

            If lngResult = 0 Then

                ' TypeOf also matches every class derived from Dimension, so any dimension kind is
                ' accepted.
                If TypeOf (Ent) Is Dimension Then

                    Dim objDimension As Dimension = CType(Ent, Dimension)

                    Dim lngResult1 As Integer = 0
                    ' Common properties come first, then linetype data. Each step exits with Err 1
                    ' before anything after it is written.
                    SetCommonProperty(Id, LayerName, Color, lngResult1)
                    If lngResult1 <> 0 Then
                        SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetDimensionProperty.err001 (SetCommonProperty failure)")
                        Err = 1
                        Exit Sub
                    End If

                    SetLineTypeProperty(Id, LineTypeName, LinetypeScale, LineWeight, lngResult1)
                    If lngResult1 <> 0 Then
                        SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetDimensionProperty.err002 (SetLineTypeProperty failure)")
                        Err = 1
                        Exit Sub
                    End If

                    ' Annotative is set before the check below reads it. An explicit True or False
                    ' passed in therefore decides whether Dimscale is written.
                    If IsAnnotative = AnnotativeStates.[False] Then
                        objDimension.Annotative = AnnotativeStates.[False]
                    ElseIf IsAnnotative = AnnotativeStates.[True] Then
                        objDimension.Annotative = AnnotativeStates.[True]
                    End If

                    ' Dimscale is written unless the dimension ends up explicitly non-annotative.
                    ' DimScale -1.0, the default, means read DIMSCALE: with DIMSCALE 48 the
                    ' dimension gets 48, while DimScale 2.5 is written as 2.5.
                    If objDimension.Annotative <> AnnotativeStates.[False] Then
                        If DimScale = -1.0R Then
                            objDimension.Dimscale = SolneviaSystemVariable.GetSystemVariableDouble("DIMSCALE", lngResult1)
                            If lngResult1 <> 0 Then
                                SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetDimensionProperty.err003 (GetSystemVariableDouble failure)")
                                Err = 1
                                Exit Sub
                            End If
                        Else
                            objDimension.Dimscale = DimScale
                        End If
                    End If

                    ' bwDimStyleID ends up True on every path that reaches the assignment below,
                    ' because each failing branch exits first.
                    Dim bwDimStyleID As Boolean = False
                    Dim DimStyleID As New ObjectId
                    ' A style name given by the caller must resolve. There is no fallback for it,
                    ' and a failed lookup ends with Err 1.
                    If DimStyle.Length > 0 Then
                        DimStyleID = SolneviaLibrary.SolneviaLibrary.SolneviaGetDimStyleTableRecordID(DimStyle, lngResult1)
                        If lngResult1 = 0 Then
                            bwDimStyleID = True
                        Else
                            SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetDimensionProperty.err005 (SolneviaGetDimStyleTableRecordID failure)")
                            Err = 1
                            Exit Sub
                        End If
                    Else
                        ' With no name given, the current DIMSTYLE value is read and is looked up
                        ' with "$0" appended.
                        Dim strDimStyle As String = SolneviaSystemVariable.GetSystemVariableString("DIMSTYLE", lngResult1)
                        If lngResult1 <> 0 Then
                            SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetDimensionProperty.err006 (GetSystemVariableString failure)")
                            Err = 1
                            Exit Sub
                        Else
                            ' Example: a DIMSTYLE of MyStyle is looked up as MyStyle$0.
                            DimStyleID = SolneviaLibrary.SolneviaLibrary.SolneviaGetDimStyleTableRecordID(strDimStyle & "$0", lngResult1)

                            If lngResult1 = 0 Then
                                bwDimStyleID = True
                            Else
                                Dim intReturn As Integer = 0
                                ' If the suffixed record is not found, the record returned by
                                ' SolneviaGetCurrentDimStyleTableRecordID is used instead. Only
                                ' when that call also fails does the method stop with Err 1.
                                DimStyleID = SolneviaLibrary.SolneviaLibrary.SolneviaGetCurrentDimStyleTableRecordID(intReturn)
                                If intReturn = 0 Then
                                    bwDimStyleID = True
                                Else
                                    SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetDimensionProperty.err007 (SolneviaGetCurrentDimStyleTableRecordID failure)")
                                    Err = 1
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If

                    If bwDimStyleID Then
                        objDimension.DimensionStyle = DimStyleID
                    End If

                    If DimensionText.Length > 0 Then
                        ' The text override is applied by id through the library, not on
                        ' objDimension. An empty DimensionText leaves the text as it is.
                        SolneviaLibrary.SolneviaLibrary.SolneviaSetDimensionText(Id, DimensionText, lngResult1)
                        If lngResult1 <> 0 Then
                            SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetDimensionProperty.err008 (SetDimensionText failure)")
                            Err = 1
                            Exit Sub
                        End If
                    End If

                    Err = 0
                Else
                    SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetDimensionProperty.err009 (Entity type is not Dimension)")
                    Err = 1
                End If
            Else
                SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetDimensionProperty.err010 (GetEntity failure)")
                Err = 1
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = 2 ^ 5
            SolneviaMessage.ErrMessage(ex, "SolneviaTransactionManager: SetDimensionProperty.err011")
        Catch
            Err = 2 ^ 6
            SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetDimensionProperty.err012")
        End Try
    End Sub


#End Region

#Region "Common Transactions - SetHatchProperty Function"

    ''' <summary>
    ''' Set hatch
    ''' </summary>
    ''' <param name="ObjHatch"></param>
    ''' <param name="LayerName"></param>
    ''' <param name="Color"></param>
    ''' <param name="LineTypeName"></param>
    ''' <param name="LinetypeScale"></param>
    ''' <param name="LineWeight"></param>
    ''' <param name="Err"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetHatchProperty(ByVal ObjHatch As SolneviaHatch, _
                               Optional ByVal LayerName As String = "", _
                               Optional ByVal Color As Color = Nothing, _
                               Optional ByVal LineTypeName As String = "", _
                               Optional ByVal LinetypeScale As Double = 1.0R, _
                               Optional ByVal LineWeight As LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer, _
                               Optional ByRef Err As Integer = 1)
        '=====================================================================================

        Try
            ' A Nothing ObjHatch throws on this read and ends in the untyped Catch with Err 64.
            Dim RegionID As ObjectId = ObjHatch.RegionID

            Dim lngResult As Integer = 0

            ' Comparing with Nothing tests for the null ObjectId. A hatch without a region id goes
            ' straight to the hatch itself.
            If RegionID <> Nothing Then

                ' The region id gets the same layer, colour and linetype values as the hatch, and
                ' it gets them first. If it fails, the hatch is left unchanged.
                SetCurveProperty(RegionID, LayerName, Color, LineTypeName, LinetypeScale, LineWeight, lngResult)
                If lngResult <> 0 Then
                    SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetHatchProperty.err001 (Set Region Property failure)")
                    Err = 1
                    Exit Sub
                End If

            End If

            ' The hatch itself is reached through ObjHatch.ObjectId and goes through the same
            ' SetCurveProperty path.
            SetCurveProperty(ObjHatch.ObjectId, LayerName, Color, LineTypeName, LinetypeScale, LineWeight, lngResult)
            If lngResult <> 0 Then
                SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetHatchProperty.err002 (SetCommonProperty failure)")
                Err = 1
                Exit Sub
            End If

            Err = 0

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = 2 ^ 5
            SolneviaMessage.ErrMessage(ex, "SolneviaTransactionManager: SetHatchProperty.err003")
        Catch
            Err = 2 ^ 6
            SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetHatchProperty.err004")
        End Try
    End Sub

#End Region

#Region "Common Transactions - SetLeaderProperty Function"

    ''' <summary>
    ''' Set leader
    ''' </summary>
    ''' <param name="Id"></param>
    ''' <param name="TextPosition"></param>
    ''' <param name="TextAttachPoint"></param>
    ''' <param name="LayerName"></param>
    ''' <param name="Color"></param>
    ''' <param name="LineTypeName"></param>
    ''' <param name="LinetypeScale"></param>
    ''' <param name="LineWeight"></param>
    ''' <param name="DimStyle"></param>
    ''' <param name="Rotation"></param>
    ''' <param name="LeaderText"></param>
    ''' <param name="IsAnnotative"></param>
    ''' <param name="IsPaperSpace"></param>
    ''' <param name="Err"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetLeaderProperty(ByVal Id As ObjectId, _
                                       ByVal TextPosition As Point3d, _
                                       ByVal TextAttachPoint As AttachmentPoint, _
                              Optional ByVal LayerName As String = "", _
                              Optional ByVal Color As Autodesk.AutoCAD.Colors.Color = Nothing, _
                              Optional ByVal LineTypeName As String = "", _
                              Optional ByVal LinetypeScale As Double = 1.0R, _
                              Optional ByVal LineWeight As Autodesk.AutoCAD.DatabaseServices.LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer, _
                              Optional ByVal DimStyle As String = "", _
                              Optional ByVal Rotation As Double = 0.0R, _
                              Optional ByVal LeaderText As String = "", _
                              Optional ByVal IsAnnotative As AnnotativeStates = CType(-1, AnnotativeStates), _
                              Optional ByVal IsPaperSpace As Boolean = False, _
                              Optional ByRef Err As Integer = 1)

        '=====================================================================================

        Dim lngResult As Integer
        Try

            Dim Ent As Entity = GetEntity(Id, lngResult)

            If lngResult = 0 Then

                ' Only Leader entities are changed. Any other type gets Err 1 before anything is
                ' written.
                If TypeOf (Ent) Is Leader Then

                    Dim objLeader As Leader = CType(Ent, Leader)
                    ' The drawing's defaults come first, so the layer, colour and linetype set
                    ' below stay.
                    objLeader.SetDatabaseDefaults()

                    Dim lngResult1 As Integer = 0
                    ' Layer and colour, then linetype data, are applied through the shared
                    ' helpers. Each of them opens the leader again by id.
                    SetCommonProperty(Id, LayerName, Color, lngResult1)
                    If lngResult1 <> 0 Then
                        SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetLeaderProperty.err001 (SetCommonProperty failure)")
                        Err = 1
                        Exit Sub
                    End If
                    SetLineTypeProperty(Id, LineTypeName, LinetypeScale, LineWeight, lngResult1)
                    If lngResult1 <> 0 Then
                        SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetLeaderProperty.err002 (SetLineTypeProperty failure)")
                        Err = 1
                        Exit Sub
                    End If

                    ' The annotative flag is applied before the scale logic, and that logic
                    ' depends on the same IsAnnotative argument.
                    If IsAnnotative = AnnotativeStates.[False] Then
                        objLeader.Annotative = AnnotativeStates.[False]
                    ElseIf IsAnnotative = AnnotativeStates.[True] Then
                        objLeader.Annotative = AnnotativeStates.[True]
                    End If

                    'Set the new value
                    Dim DimScale As Double = 0.0R
                    ' DimTextScale starts as DIMSCALE and becomes the factor that turns DIMTXT
                    ' into the height passed for the new MText.
                    Dim DimTextScale As Double = SolneviaSystemVariable.GetSystemVariableDouble("DIMSCALE", lngResult)

                    If lngResult <> 0 Then
                        Err = 1
                        SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetLeaderProperty.err003 (GetSystemVariableDouble(DIMSCALE) failure)")
                        Exit Sub
                    End If

                    If IsAnnotative = AnnotativeStates.[False] Then
                        ' For an explicitly non-annotative leader, the factor becomes the
                        ' reciprocal of CANNOSCALEVALUE. Example: 0.02 gives 50. A value of 0
                        ' would give Double infinity rather than an exception.
                        DimTextScale = 1.0 / SolneviaSystemVariable.GetSystemVariableDouble("CANNOSCALEVALUE", lngResult)

                        If lngResult <> 0 Then
                            Err = 1
                            SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetLeaderProperty.err004 (GetSystemVariableDouble(CANNOSCALEVALUE) failure)")
                            Exit Sub
                        End If
                    End If

                    ' Only an explicitly annotative leader gets Dimscale, set to the DIMSCALE
                    ' value read above. With the default -1, Dimscale keeps what
                    ' SetDatabaseDefaults gave it.
                    If IsAnnotative = AnnotativeStates.[True] Then
                        objLeader.Dimscale = DimTextScale
                    End If

                    ' Dimtad is written as 0 on every leader that reaches this point, whatever the
                    ' inputs are.
                    objLeader.Dimtad = 0

                    Dim TextHeight As Double = SolneviaSystemVariable.GetSystemVariableDouble("DIMTXT", lngResult)

                    If lngResult <> 0 Then
                        Err = 1
                        SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetLeaderProperty.err005 (GetSystemVariableDouble(DIMTXT) failure)")
                        Exit Sub
                    End If

                    ' Example: DIMTXT 2.5 with DIMSCALE 1 and a default or annotative leader gives
                    ' 2.5. With an explicit False and CANNOSCALEVALUE 0.02 it gives 2.5 × 50 =
                    ' 125.
                    DimScale = TextHeight * DimTextScale

                    ' SolneviaAddMText receives the text position, LeaderText, the computed height
                    ' DimScale, the rotation, layer, annotative state, space flag, attachment
                    ' point, lineweight and colour. It returns the MText's id through TextID.
                    Dim TextID As ObjectId = SolneviaLibrary.SolneviaLibrary.SolneviaAddMText(TextPosition, LeaderText, False, DimScale, Rotation, LayerName, "", IsAnnotative, IsPaperSpace, TextAttachPoint, LineWeight, Color, lngResult1)

                    If lngResult1 <> 0 Then
                        SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetLeaderProperty.err006 (SolneviaAddMText failure)")
                        Err = 1
                        Exit Sub
                    End If

                    ' The MText whose id SolneviaAddMText returned becomes the leader's annotation.
                    objLeader.Annotation = TextID

                    ' By this point the MText has been added and set as the annotation. A failed
                    ' style lookup below returns Err 1 but does not remove either of them.
                    Dim bwDimStyleID As Boolean = False
                    Dim DimStyleID As ObjectId

                    ' Style handling runs only for a non-empty DimStyle. With no name given, the
                    ' leader keeps the style it already has.
                    If DimStyle.Length > 0 Then
                        DimStyleID = SolneviaLibrary.SolneviaLibrary.SolneviaGetDimStyleTableRecordID(DimStyle, lngResult1)
                        If lngResult1 = 0 Then
                            bwDimStyleID = True
                        Else
                            Dim intResult2 As Integer
                            ' If the named style is not found, the fallback is DIMSTYLE with "$7"
                            ' appended, then the current dimension style record.
                            ' SetDimensionProperty instead uses "$0" and falls back only when no
                            ' name is given.
                            Dim strDimStyle As String = SolneviaSystemVariable.GetSystemVariableString("DIMSTYLE", intResult2)

                            If intResult2 = 0 Then

                                Dim intResult3 As Integer
                                DimStyleID = SolneviaLibrary.SolneviaLibrary.SolneviaGetDimStyleTableRecordID(strDimStyle & "$7", intResult3)

                                If intResult3 = 0 Then
                                    bwDimStyleID = True
                                Else
                                    Dim intReturn As Integer
                                    DimStyleID = SolneviaLibrary.SolneviaLibrary.SolneviaGetCurrentDimStyleTableRecordID(intReturn)
                                    If intReturn = 0 Then
                                        bwDimStyleID = True
                                    Else
                                        SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetLeaderProperty.err007 (SolneviaGetDimStyleTableRecordID failure)")
                                        Err = 1
                                        Exit Sub
                                    End If
                                End If
                            Else
                                SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetLeaderProperty.err008 (SolneviaGetDimStyleTableRecordID failure)")
                                Err = 1
                                Exit Sub
                            End If
                        End If

                        ' bwDimStyleID is True on every path that reaches this check, because each
                        ' failed fallback exits first.
                        If bwDimStyleID Then
                            objLeader.DimensionStyle = DimStyleID
                        End If
                    End If

                    Err = 0
                Else
                    SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetLeaderProperty.err007 (Entity type is not Leader)")
                    Err = 1
                End If
            Else
                SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetLeaderProperty.err008 (GetEntity failure)")
                Err = 1
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = 2 ^ 5
            SolneviaMessage.ErrMessage(ex, "SolneviaTransactionManager: SetLeaderProperty.err009")
        Catch
            Err = 2 ^ 6
            SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetLeaderProperty.err010")
        End Try
    End Sub

#End Region

#Region "Common Transactions - SetMLeaderProperty Function"

    ''' <summary>
    ''' Set MLeader
    ''' </summary>
    ''' <param name="Id"></param>
    ''' <param name="TextPosition"></param>
    ''' <param name="TextAttachPoint"></param>
    ''' <param name="LayerName"></param>
    ''' <param name="Color"></param>
    ''' <param name="LineTypeName"></param>
    ''' <param name="LinetypeScale"></param>
    ''' <param name="LineWeight"></param>
    ''' <param name="MLeaderStyle"></param>
    ''' <param name="Rotation"></param>
    ''' <param name="Contents"></param>
    ''' <param name="IsAnnotative"></param>
    ''' <param name="IsPaperSpace"></param>
    ''' <param name="Err"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetMLeaderProperty(ByVal Id As ObjectId, _
                                       ByVal TextPosition As Point3d, _
                                       ByVal TextAttachPoint As AttachmentPoint, _
                              Optional ByVal LayerName As String = "", _
                              Optional ByVal Color As Autodesk.AutoCAD.Colors.Color = Nothing, _
                              Optional ByVal LineTypeName As String = "", _
                              Optional ByVal LinetypeScale As Double = 1.0R, _
                              Optional ByVal LineWeight As Autodesk.AutoCAD.DatabaseServices.LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer, _
                              Optional ByVal MLeaderStyle As MLeaderStyle = Nothing, _
                              Optional ByVal Rotation As Double = 0.0R, _
                              Optional ByVal Contents As String = "", _
                              Optional ByVal IsAnnotative As AnnotativeStates = CType(-1, AnnotativeStates), _
                              Optional ByVal IsPaperSpace As Boolean = False, _
                              Optional ByRef Err As Integer = 1)

        '=====================================================================================

        Dim lngResult As Integer

        Try

            Dim Ent As Entity = GetEntity(Id, lngResult)

            If lngResult = 0 Then

                ' Only MLeader entities are changed. Any other type gets Err 1 before anything is
                ' written.
                If TypeOf (Ent) Is MLeader Then

                    Dim objMLeader As MLeader = CType(Ent, MLeader)
                    ' The drawing's defaults come first, so the layer, colour and linetype set
                    ' below stay.
                    objMLeader.SetDatabaseDefaults()

                    Dim lngResult1 As Integer = 0
                    ' Common properties and linetype data are applied as in SetLeaderProperty.
                    ' Each step exits with Err 1 before the next one runs.
                    SetCommonProperty(Id, LayerName, Color, lngResult1)
                    If lngResult1 <> 0 Then
                        SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetMLeaderProperty.err001 (SetCommonProperty failure)")
                        Err = 1
                        Exit Sub
                    End If
                    SetLineTypeProperty(Id, LineTypeName, LinetypeScale, LineWeight, lngResult1)
                    If lngResult1 <> 0 Then
                        SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetMLeaderProperty.err002 (SetLineTypeProperty failure)")
                        Err = 1
                        Exit Sub
                    End If

                    If IsAnnotative = AnnotativeStates.[False] Then
                        objMLeader.Annotative = AnnotativeStates.[False]
                    ElseIf IsAnnotative = AnnotativeStates.[True] Then
                        objMLeader.Annotative = AnnotativeStates.[True]
                    End If

                    'Set the new value
                    Dim DimScale As Double = 0.0R
                    ' The scale factor follows the same rule as for leaders: DIMSCALE, or the
                    ' reciprocal of CANNOSCALEVALUE when IsAnnotative is explicitly False. Here
                    ' nothing is written to the MLeader's Dimscale or Dimtad.
                    Dim DimTextScale As Double = SolneviaSystemVariable.GetSystemVariableDouble("DIMSCALE", lngResult)

                    If lngResult <> 0 Then
                        Err = 1
                        SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetMLeaderProperty.err003 (GetSystemVariableDouble(DIMSCALE) failure)")
                        Exit Sub
                    End If

                    If IsAnnotative = AnnotativeStates.[False] Then
                        DimTextScale = 1.0 / SolneviaSystemVariable.GetSystemVariableDouble("CANNOSCALEVALUE", lngResult)

                        If lngResult <> 0 Then
                            Err = 1
                            SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetMLeaderProperty.err004 (GetSystemVariableDouble(CANNOSCALEVALUE) failure)")
                            Exit Sub
                        End If
                    End If


                    ' DIMTXT is the base text height. Multiplied by the factor, it gives the
                    ' height passed for the MText.
                    Dim TextHeight As Double = SolneviaSystemVariable.GetSystemVariableDouble("DIMTXT", lngResult)

                    If lngResult <> 0 Then
                        Err = 1
                        SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetMLeaderProperty.err005 (GetSystemVariableDouble(DIMTXT) failure)")
                        Exit Sub
                    End If

                    ' Example: DIMTXT 2.5 and CANNOSCALEVALUE 0.04 with IsAnnotative False give
                    ' 2.5 × 25 = 62.5.
                    DimScale = TextHeight * DimTextScale
                    ' Contents becomes the text of the MText that is added here and handed to the
                    ' MLeader below.
                    Dim TextID As ObjectId = SolneviaLibrary.SolneviaLibrary.SolneviaAddMText(TextPosition, Contents, False, DimScale, Rotation, LayerName, "", IsAnnotative, IsPaperSpace, TextAttachPoint, LineWeight, Color, lngResult1)

                    If lngResult1 <> 0 Then
                        SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetMLeaderProperty.err006 (SolneviaAddMText failure)")
                        Err = 1
                        Exit Sub
                    End If

                    Dim intResult2 As Integer = 0
                    ' The MText is fetched back by its id so it can be assigned to the MLeader. If
                    ' the object is not an MText, the CType throws and Err becomes 64.
                    Dim objMtext As MText = CType(GetEntity(TextID, intResult2), MText)

                    If intResult2 <> 0 Then
                        SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetMLeaderProperty.err007 (GetEntity failure)")
                        Err = 1
                        Exit Sub
                    End If

                    ' The assignment comes before the erase, so the MLeader takes the text while
                    ' the added object is still intact.
                    objMLeader.MText = objMtext
                    ' The leader holds its own copy of the text, so the one added above is erased.
                    objMtext.Erase()
                    Err = 0
                Else
                    SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetMLeaderProperty.err007 (Entity type is not MLeader)")
                    Err = 1
                End If
            Else
                SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetMLeaderProperty.err008 (GetEntity failure)")
                Err = 1
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = 2 ^ 5
            SolneviaMessage.ErrMessage(ex, "SolneviaTransactionManager: SetMLeaderProperty.err009")
        Catch
            Err = 2 ^ 6
            SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetMLeaderProperty.err010")
        End Try
    End Sub

#End Region

#Region "Common Transactions - SetLineTypeProperty Function"

    ''' <summary>
    ''' Set linetype properties
    ''' </summary>
    ''' <param name="Id"></param>
    ''' <param name="LineTypeName"></param>
    ''' <param name="LinetypeScale"></param>
    ''' <param name="LineWeight"></param>
    ''' <param name="Err"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetLineTypeProperty(ByVal Id As ObjectId, _
                              Optional ByVal LineTypeName As String = "", _
                              Optional ByVal LinetypeScale As Double = 1.0R, _
                              Optional ByVal LineWeight As Autodesk.AutoCAD.DatabaseServices.LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer, _
                              Optional ByRef Err As Integer = 1)

        '=====================================================================================

        Dim lngResult As Integer

        Try

            ' The entity is fetched so that the scale and weight can be assigned to it after the
            ' linetype call.
            Dim Ent As Entity = GetEntity(Id, lngResult)

            If lngResult = 0 Then

                Dim lngResult1 As Integer

                'Set the new value
                If LineTypeName.Length > 0 Then
                    ' The linetype is applied through the library by id, not on Ent. An empty name
                    ' leaves the current linetype.
                    SolneviaLibrary.SolneviaLibrary.SolneviaSetLinetype(Id, LineTypeName, lngResult1)
                    If lngResult1 <> 0 Then
                        SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetLineTypeProperty.err001 (SolneviaSetLinetype failure)")
                        Err = 1
                        Exit Sub
                    End If
                End If

                ' LinetypeScale is written on every successful call, so the default of 1.0
                ' replaces any existing scale.
                Ent.LinetypeScale = LinetypeScale
                ' LineWeight is an enum value, so IsNothing returns False for it and the weight is
                ' always written. The default ByLayer resets the entity to ByLayer.
                If Not IsNothing(LineWeight) Then Ent.LineWeight = LineWeight

                Err = 0
            Else
                SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetLineTypeProperty.err002 (GetEntity failure)")
                Err = 1
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = 2 ^ 5
            SolneviaMessage.ErrMessage(ex, "SolneviaTransactionManager: SetLineTypeProperty.err003")
        Catch
            Err = 2 ^ 6
            SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetLineTypeProperty.err004")
        End Try
    End Sub

#End Region

#Region "Common Transactions - SetMTextProperty Function"

    ''' <summary>
    ''' Set MText properties
    ''' </summary>
    ''' <param name="Id"></param>
    ''' <param name="LayerName"></param>
    ''' <param name="Color"></param>
    ''' <param name="TextHeight"></param>
    ''' <param name="Rotation"></param>
    ''' <param name="StyleName"></param>
    ''' <param name="IsAnnotative"></param>
    ''' <param name="AttachPoint"></param>
    ''' <param name="Err"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetMTextProperty(ByVal Id As ObjectId, _
                             Optional ByVal LayerName As String = "", _
                             Optional ByVal Color As Color = Nothing, _
                             Optional ByVal TextHeight As Double = 0.0R, _
                             Optional ByVal Rotation As Double = 0.0R, _
                             Optional ByVal StyleName As String = "", _
                             Optional ByVal IsAnnotative As AnnotativeStates = CType(-1, AnnotativeStates), _
                             Optional ByVal AttachPoint As AttachmentPoint = Nothing, _
                             Optional ByRef Err As Integer = 1)

        '=====================================================================================

        Dim lngResult As Integer

        Try

            Dim Ent As Entity = GetEntity(Id, lngResult)

            If lngResult = 0 Then

                ' Only MText entities are changed. Any other type gets Err 1 and is left
                ' untouched.
                If TypeOf (Ent) Is MText Then
                    Dim objMText As MText = CType(Ent, MText)

                    Dim lngResult1 As Integer = 0
                    ' Layer and colour are applied first through SetCommonProperty. A failure
                    ' there stops the method before the attachment, height or rotation change.
                    SetCommonProperty(Id, LayerName, Color, lngResult1)
                    If lngResult1 <> 0 Then
                        SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetMTextProperty.err001 (SetCommonProperty failure)")
                        Err = 1
                        Exit Sub
                    End If

                    ' Comparing with Nothing tests for the enum's default value. That value,
                    ' including an omitted argument, is replaced by TopLeft, so every call sets an
                    ' attachment point.
                    If AttachPoint = Nothing Then
                        objMText.SetAttachmentMovingLocation(AttachmentPoint.TopLeft)
                    Else
                        objMText.SetAttachmentMovingLocation(AttachPoint)
                    End If

                    'Set the new value
                    If TextHeight > 0.0R Then objMText.TextHeight = TextHeight

                    ' Rotation is always written, so the default 0 resets it. TextHeight, by
                    ' contrast, changes only when it is positive.
                    objMText.Rotation = Rotation

                    If StyleName <> String.Empty Then
                        ' As for DBText, Commit(1) runs on the style helper before the lookup
                        ' result is checked. Using disposes the helper on every path.
                        Using objTextStyleTableRecord As New SolneviaTextStyleTableRecord
                            Dim TextStyleID As ObjectId
                            TextStyleID = objTextStyleTableRecord.GetTextStyleObjectID(StyleName, lngResult)
                            objTextStyleTableRecord.Commit(1)
                            If lngResult = 0 Then
                                objMText.TextStyleId = TextStyleID
                            Else
                                SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetMTextProperty.err002 (GetTextStyleObjectID failure)")
                                Err = 1
                                Exit Sub
                            End If
                        End Using
                    End If

                    ' Only an explicit True or False changes the annotative state. The default -1
                    ' leaves it.
                    If IsAnnotative = AnnotativeStates.[False] Then
                        objMText.Annotative = AnnotativeStates.[False]
                    ElseIf IsAnnotative = AnnotativeStates.[True] Then
                        objMText.Annotative = AnnotativeStates.[True]
                    End If

                    Err = 0
                Else
                    SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetMTextProperty.err003 (Entity type is not Mtext)")
                    Err = 1
                End If
            Else
                SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetMTextProperty.err004 (GetEntity failure)")
                Err = 1
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = 2 ^ 5
            SolneviaMessage.ErrMessage(ex, "SolneviaTransactionManager: SetMTextProperty.err005")
        Catch
            Err = 2 ^ 6
            SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetMTextProperty.err006")
        End Try
    End Sub

#End Region

#Region "Common Transactions - SetPointProperty Function"

    ''' <summary>
    ''' Set point properties
    ''' </summary>
    ''' <param name="Id"></param>
    ''' <param name="LayerName"></param>
    ''' <param name="Color"></param>
    ''' <param name="Err"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetPointProperty(ByVal Id As ObjectId, _
                              Optional ByVal LayerName As String = "", _
                              Optional ByVal Color As Color = Nothing, _
                              Optional ByRef Err As Integer = 1)

        '=====================================================================================

        Dim lngResult As Integer

        Try

            Dim Ent As Entity = GetEntity(Id, lngResult)
            If lngResult = 0 Then

                ' Only DBPoint entities pass, and the change is limited to layer and colour
                ' through SetCommonProperty.
                If TypeOf (Ent) Is DBPoint Then
                    Dim intResult As Integer = 0
                    SetCommonProperty(Id, LayerName, Color, intResult)
                    If intResult <> 0 Then
                        SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetPointProperty.err001 (SetCommonProperty failure)")
                        Err = 1
                        Exit Sub
                    End If
                    Err = 0
                Else
                    SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetPointProperty.err002 (Entity type is not DBPoint)")
                    Err = 1
                End If
            Else
                ' A failed GetEntity is reported as 1 here, and its own code is dropped.
                SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetPointProperty.err003 (GetEntity failure)")
                Err = 1
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Err = 2 ^ 5
            SolneviaMessage.ErrMessage(ex, "SolneviaTransactionManager: SetPointProperty.err004")
        Catch
            Err = 2 ^ 6
            SolneviaMessage.ErrMessage("SolneviaTransactionManager: SetPointProperty.err005")
        End Try
    End Sub

#End Region

End Class
End Namespace
