' Adds shared editing helpers to the Tools class that move, copy, array, rotate, scale, mirror,
' offset, erase and refresh entities in the drawing database. Almost every method follows the same
' path: start a transaction, open the entity for write, apply a Matrix3d transform or make a
' clone, commit, and return a success flag or the new id. On an exception the transaction is
' aborted and SolneviaMessage.ErrMessage reports it; EntDelOnLayer is the exception to this and
' stays silent. Copies get their ids from AddEntity, and EntArray calls EntRotate on each copy, so
' each rotation opens its own transaction inside the outer one. Rectangular and polar arrays and
' entity refresh are passed to a ComTools instance, which a Using block disposes.
Option Compare Text

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Data.OleDb
Imports IxveNia.SolneviaEditorInput

Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Class Tools

    '''<summary>
    ''' Move object 
    ''' </summary>
    ''' <param name="oId">
    ''' Object id to be moved
    ''' </param>
    ''' <param name="Bpnt">
    ''' Base point of move action
    ''' </param>
    ''' <param name="Tpnt">
    ''' Target point of move action
    ''' </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function EntMove(ByVal oId As ObjectId, ByVal Bpnt As Point3d, ByVal Tpnt As Point3d) As Boolean
        ' Works on the active document's database. The caller gets False whenever the transform or
        ' commit throws.
        Dim mydb As Database = DocumentManager.MdiActiveDocument.Database
        Dim acTrnMgr As TransactionManager = mydb.TransactionManager
        Dim myT As Transaction = acTrnMgr.StartTransaction
        Dim bRet As Boolean = False
        Try
            ' The third argument lets GetObject open an entity even if it has been erased.
            Dim ent As Entity = CType(myT.GetObject(oId, OpenMode.ForWrite, True), Entity)
            ' The displacement is the target point minus the base point. For example, Bpnt (1,2,0)
            ' and Tpnt (4,6,0) give a shift of (3,4,0).
            Dim AcVector As Vector3d = New Vector3d(Tpnt.X - Bpnt.X, Tpnt.Y - Bpnt.Y, Tpnt.Z - Bpnt.Z)
            ent.TransformBy(Matrix3d.Displacement(AcVector))
            myT.Commit()
            ' The flag is set only after Commit, so True means the move was saved.
            bRet = True

        Catch ex As Exception
            myT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Finally
            ' Dispose runs on both the commit path and the abort path.
            myT.Dispose()
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Перемещение Блока
    ''' </summary>
    ''' <param name="Bid">Блок</param>
    ''' <param name="Bpnt">Базовая точка</param>
    ''' <param name="Tpnt">Целевая точка</param>
    ''' <returns>Возвращаемое True если перемещение блока произошло</returns>
    ''' <remarks></remarks>
    Public Shared Function EntBlockMoveBody(ByVal Bid As ObjectId, ByVal Bpnt As Point3d, ByVal Tpnt As Point3d) As Boolean

        Dim mydb As Database = DocumentManager.MdiActiveDocument.Database
        Dim acTrnMgr As TransactionManager = mydb.TransactionManager
        Dim myT As Transaction = acTrnMgr.StartTransaction
        Dim bRet As Boolean = False

        Try
            ' A null (default) ObjectId skips the move, and the empty transaction still commits,
            ' so the method returns False without an error message.
            If Bid <> Nothing Then
                ' Unlike EntMove, this call does not open erased objects, so an erased reference
                ' throws and goes to the Catch block.
                Dim entBref As Entity = CType(myT.GetObject(Bid, OpenMode.ForWrite), Entity)

                'Сдвиг готовой копии блока на нужную величину
                Dim AcVector As Vector3d = New Vector3d(Tpnt.X - Bpnt.X, Tpnt.Y - Bpnt.Y, Tpnt.Z - Bpnt.Z)
                entBref.TransformBy(Matrix3d.Displacement(AcVector))

                bRet = True
            End If

            myT.Commit()
        Catch ex As Exception
            myT.Abort()
            SolneviaMessage.ErrMessage(ex, "")

        Finally
            myT.Dispose()
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Builds a grid of copies from one source entity, with intX copies along X, intY along Y and
    ''' intZ along Z, spaced by LenX, LenY and LenZ. It returns only the new ids, not the
    ''' original's. It returns Nothing if an exception occurs before the result is assigned.
    ''' </summary>
    Public Shared Function EntArray(ByVal oId As ObjectId, _
                                    ByVal intX As Integer, ByVal LenX As Double, _
                                    ByVal intY As Integer, ByVal LenY As Double, _
                                    Optional ByVal intZ As Integer = 1, Optional ByVal LenZ As Double = 0, _
                                    Optional ByVal RotateXY As Double = 0, _
                                    Optional ByVal BPnt() As Double = Nothing) As ObjectIdCollection
        Dim mydb As Database = DocumentManager.MdiActiveDocument.Database
        Dim acTrnMgr As TransactionManager = mydb.TransactionManager
        Dim myT As Transaction = acTrnMgr.StartTransaction
        Dim SS As ObjectIdCollection
        Dim CopyOId As ObjectIdCollection = Nothing
        Dim RowIds As ObjectIdCollection
        Dim incr As Double
        Dim i As Integer, ii As Integer
        Dim ObjF As ObjectIdCollection
        Dim ent As DBObject
        Dim Ent2 As Entity
        Try
            SS = New ObjectIdCollection

            ent = myT.GetObject(oId, OpenMode.ForWrite, True)
            RowIds = New ObjectIdCollection
            ' RowIds starts with the original, so index 0 of the X row is the source entity
            ' itself.
            RowIds.Add(oId)

            If intX > 1 Then
                incr = 0
                ' Makes intX-1 clones, each shifted by the running total of the spacing. For
                ' example, intX=3 and LenX=10 place copies at +10 and +20 along X.
                For i = 0 To intX - 2
                    Dim Ent1 As Entity
                    Ent1 = ent.Clone
                    incr = incr + LenX
                    Dim AcVector As Vector3d = New Vector3d(incr, 0, 0)
                    Ent1.TransformBy(Matrix3d.Displacement(AcVector))

                    Dim OIdNew As ObjectId
                    ' Clone gives an object that is not yet in the database; AddEntity adds it and
                    ' supplies its id.
                    OIdNew = AddEntity(Ent1)
                    RowIds.Add(OIdNew)
                    SS.Add(OIdNew)
                Next
            End If

            ' ObjF refers to the same collection as RowIds, not a copy. The Y loop below adds to
            ' both, but it reads only indices 0 to intX-1, which are the X row.
            ObjF = RowIds

            If intY > 1 Then

                For i = 0 To intX - 1

                    ' Each column starts from one X-row entity and gets intY-1 clones at LenY,
                    ' 2*LenY and so on up the Y axis.
                    ent = myT.GetObject(RowIds(i), OpenMode.ForWrite, True)
                    incr = 0
                    For ii = 0 To intY - 2
                        'Поэтому эталон оперделяем по существующим бу
                        Ent2 = ent.Clone
                        incr = incr + LenY
                        Dim AcVector As Vector3d = New Vector3d(0, incr, 0)
                        Ent2.TransformBy(Matrix3d.Displacement(AcVector))

                        Dim OIdNew2 As ObjectId
                        OIdNew2 = AddEntity(Ent2)
                        ObjF.Add(OIdNew2)
                        SS.Add(OIdNew2)
                    Next

                Next

            End If

            If intZ > 1 Then

                ' ObjF now holds the original, the X row and all the Y copies, so every cell of
                ' the flat grid is stacked. For intX=2, intY=3 and intZ=2, ObjF has 6 ids, SS ends
                ' with 1+4+6=11 ids, and the grid has 12 entities in total.
                For Each Oi As ObjectId In ObjF

                    ent = myT.GetObject(Oi, OpenMode.ForWrite, True)
                    incr = 0
                    For ii = 0 To intZ - 2
                        'Поэтому эталон оперделяем по существующим бу
                        Ent2 = ent.Clone
                        incr = incr + LenZ
                        Dim AcVector As Vector3d = New Vector3d(0, 0, incr)
                        Ent2.TransformBy(Matrix3d.Displacement(AcVector))

                        Dim OIdNew2 As ObjectId
                        OIdNew2 = AddEntity(Ent2)
                        SS.Add(OIdNew2)
                    Next

                Next

            End If
            ' Only the copies in SS are rotated, not the original. BPnt must hold at least three
            ' values whenever RotateXY is nonzero.
            If RotateXY <> 0.0 Then
                Dim BasePnt As Point3d
                BasePnt = New Point3d(BPnt(0), BPnt(1), BPnt(2))
                For Each B As ObjectId In SS
                    ' The angle is in radians about the Z axis through BasePnt. Each EntRotate
                    ' call commits its own transaction, nested inside this one.
                    EntRotate(B, BasePnt, RotateXY)
                Next
            End If

            CopyOId = SS

            myT.Commit()
        Catch ex As Exception
            myT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Finally
            myT.Dispose()
        End Try

        ' On failure this returns Nothing, not an empty collection.
        EntArray = CopyOId

    End Function
    ''' <summary>
    ''' Delegates to ComTools.ArrayRect, passing the arguments in the same order. The Using block
    ''' disposes ComTools when the call returns.
    ''' </summary>
    Public Shared Sub EntArrayRect(ByVal Oid As ObjectId, ByVal NumberOfRows As Integer, ByVal NumberOfColumns As Integer, ByVal NumberOfLevels As Integer, ByVal DistBetweenRows As Double, ByVal DistBetweenCols As Double, ByVal DistBetweenLevels As Double)
        Using A As New ComTools
            A.ArrayRect(Oid, NumberOfRows, NumberOfColumns, NumberOfLevels, DistBetweenRows, DistBetweenCols, DistBetweenLevels)
        End Using

    End Sub
    ''' <summary>
    ''' AngleToFill and CenterPoint go unchanged to ComTools.ArrayPolar, which fills that angle with
    ''' NumberOfObjects items.
    ''' </summary>
    Public Shared Sub EntArrayPolar(ByVal Oid As ObjectId, ByVal NumberOfObjects As Integer, ByVal AngleToFill As Double, ByVal CenterPoint As Point3d)

        Using A As New ComTools
            A.ArrayPolar(Oid, NumberOfObjects, AngleToFill, CenterPoint)
        End Using

    End Sub

    ''' <summary>
    ''' Копирование блока c перемещением на вектор Bpnt-Tpnt
    ''' </summary>
    ''' <param name="oId">Идентификатор объекта для копирования</param>
    ''' <returns>Возвращает идентификатор объекта, скопированного блока</returns>
    ''' <remarks></remarks>
    Public Shared Function EntCopy(ByVal oId As ObjectId, ByVal Bpnt As Point3d, ByVal Tpnt As Point3d) As ObjectId
        ' On failure oIdCopy stays the default (null) ObjectId, so callers can check it with
        ' IsNull.
        Dim mydb As Database = DocumentManager.MdiActiveDocument.Database
        Dim acTrnMgr As TransactionManager = mydb.TransactionManager
        Dim myT As Transaction = acTrnMgr.StartTransaction
        Dim oIdCopy As ObjectId = New ObjectId
        Try

            'Перемещаемый Вектор
            Dim AcVector As Vector3d = New Vector3d(Tpnt.X - Bpnt.X, Tpnt.Y - Bpnt.Y, Tpnt.Z - Bpnt.Z)

            ' получаем доступ к объекту для редактирования
            Dim ent As DBObject = myT.GetObject(oId, OpenMode.ForWrite, True)
            ' Block references take the deep-clone path into model space; other entities are
            ' cloned and then added through AddEntity.
            If IsBlockref(oId) Then
                'Метод симпле клон не работает для блоков
                Dim idMap As New IdMapping()
                Dim objIds As New ObjectIdCollection()

                objIds.Add(oId)

                ' With deferTranslation set to False, ids are translated now. idMap then pairs
                ' each source object with its clone, which can include owned objects such as
                ' attributes.
                mydb.DeepCloneObjects(objIds, GetoIdModelSpace(), idMap, False)

                ' Only entries that are BlockReference objects are moved and recorded. If more
                ' than one such entry exists, the last one in the map becomes the result.
                For Each ObjPair As IdPair In idMap
                    Dim objPairOId As ObjectId = ObjPair.Value
                    Dim entNew As DBObject = myT.GetObject(objPairOId, OpenMode.ForWrite, True)


                    If TypeOf entNew Is BlockReference Then

                        Dim BRef As Entity = CType(entNew, Entity)
                        BRef.TransformBy(Matrix3d.Displacement(AcVector))
                        oIdCopy = objPairOId
                    End If
                Next

            Else

                ' клонируем примитив
                Dim Ent2 As Entity = ent.Clone
                'Перемещаем примитив
                Ent2.TransformBy(Matrix3d.Displacement(AcVector))

                ' добавляем примитив в бд
                oIdCopy = AddEntity(Ent2)
            End If
            ' коммитим транзакцию
            myT.Commit()
        Catch ex As Exception
            myT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Finally
            myT.Dispose()
        End Try

        Return oIdCopy
    End Function

    ''' <summary>
    ''' Makes a copy in the same place as the source, with no displacement. It returns the null
    ''' ObjectId on failure.
    ''' </summary>
    Public Shared Function EntCopy(ByVal oId As ObjectId) As ObjectId
        Dim mydb As Database = DocumentManager.MdiActiveDocument.Database
        Dim acTrnMgr As TransactionManager = mydb.TransactionManager
        Dim myT As Transaction = acTrnMgr.StartTransaction
        Dim oIdCopy As ObjectId = New ObjectId
        Try

            ' получаем доступ к объекту для редактирования
            Dim ent As DBObject = myT.GetObject(oId, OpenMode.ForWrite, True)

            ' клонируем примитив
            Dim Ent2 As Entity = ent.Clone

            If IsBlockref(oId) Then
                ' Disposing this clone releases an object that was never added to the database.
                Ent2.Dispose()
                'Метод симпле клон не работает для блоков
                Dim idMap As New IdMapping()
                Dim objIds As New ObjectIdCollection()

                objIds.Add(oId)

                ' oIdCopy ends as the value of the BlockReference entry in the map.
                mydb.DeepCloneObjects(objIds, GetoIdModelSpace(), idMap, False)

                For Each ObjPair As IdPair In idMap
                    Dim objPairOId As ObjectId = ObjPair.Value
                    Dim entNew As DBObject = myT.GetObject(objPairOId, OpenMode.ForWrite, True)
                    If TypeOf entNew Is BlockReference Then
                        oIdCopy = objPairOId
                    End If
                Next

            Else

                ' добавляем примитив в бд
                oIdCopy = AddEntity(Ent2)

            End If
            ' коммитим транзакцию
            myT.Commit()
        Catch ex As Exception
            myT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Finally
            myT.Dispose()
        End Try

        Return oIdCopy
    End Function

    ''' <summary>
    ''' Returns True only after the erase has been committed.
    ''' </summary>
    Public Shared Function EntDel(ByVal oId As ObjectId) As Boolean

        Dim mydb As Database = DocumentManager.MdiActiveDocument.Database
        Dim acTrnMgr As TransactionManager = mydb.TransactionManager
        Dim myT As Transaction = acTrnMgr.StartTransaction
        Dim bRet As Boolean = False
        Try

            ' Открываем объекта
            Dim ent As DBObject = myT.GetObject(oId, OpenMode.ForWrite, True)

            'удаляем Ent
            ent.Erase()
            myT.Commit()
            bRet = True
        Catch ex As Exception
            myT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Finally
            myT.Dispose()
        End Try

        Return bRet
    End Function
    ''' <summary>
    ''' Selects every entity in the drawing whose layer name matches LyrName through a DXF
    ''' layer-name filter, then erases them all in one transaction. Errors are not reported.
    ''' </summary>
    Public Shared Function EntDelOnLayer(ByVal LyrName As String) As Boolean

        Dim mydb As Database = DocumentManager.MdiActiveDocument.Database
        Dim acTrnMgr As TransactionManager = mydb.TransactionManager
        Dim myT As Transaction = acTrnMgr.StartTransaction
        Dim bRet As Boolean = False
        Dim ed As Editor = DocumentManager.MdiActiveDocument.Editor
        Try
            Dim res As PromptSelectionResult
            Dim filType(0) As TypedValue
            filType(0) = New TypedValue(DxfCode.LayerName, LyrName)
            Dim sf As New SelectionFilter(filType)
            ' SelectAll searches the whole drawing without asking the user. If nothing matches,
            ' the status is not OK and the method returns False.
            res = ed.SelectAll(sf)
            ' This inner Try swallows erase errors, so the outer Commit still keeps the erasures
            ' that succeeded before the failure.
            Try
                Dim SelArr() As ObjectId
                If res.Status = PromptStatus.OK Then
                    SelArr = res.Value.GetObjectIds
                    ' An upper bound of -1 means the selection returned no ids.
                    If UBound(SelArr) > -1 Then
                        For Each FoundId In SelArr
                            ' TransactionManager.GetObject opens the object in the top
                            ' transaction, which here is myT.
                            Dim ent As DBObject = acTrnMgr.GetObject(FoundId, OpenMode.ForWrite, True)
                            ent.Erase(True)
                            ' The method returns True as soon as any one entity has been erased.
                            bRet = True
                        Next
                    End If
                End If
            Catch ex As Exception

            End Try
            myT.Commit()
        Catch ex As Exception
            ' Unlike the other methods, a failure here is rolled back without showing a message.
            myT.Abort()

        Finally
            myT.Dispose()
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Rotates by Ang radians about the Z axis through Pnt. For example, Math.PI/2 moves a point at
    ''' Pnt+(1,0,0) to Pnt+(0,1,0).
    ''' </summary>
    Public Shared Function EntRotate(ByVal oId As ObjectId, ByVal Pnt As Point3d, ByVal Ang As Double) As Boolean
        Dim mydb As Database = DocumentManager.MdiActiveDocument.Database
        Dim acTrnMgr As TransactionManager = mydb.TransactionManager
        Dim myT As Transaction = acTrnMgr.StartTransaction
        Dim bRet As Boolean = False


        Try
            Dim ent As Entity
            ' The inner Catch aborts the transaction and reports the error, and the outer Finally
            ' always disposes it.
            Try

                ent = myT.GetObject(oId, OpenMode.ForWrite, True)
                ent.TransformBy(Matrix3d.Rotation(Ang, New Vector3d(0, 0, 1), Pnt))
                myT.Commit()
                bRet = True
            Catch ex As Exception
                myT.Abort()
                SolneviaMessage.ErrMessage(ex, "")
            End Try

        Finally
            myT.Dispose()
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Scales uniformly about Pnt. With Factor 2 and Pnt at the origin, a point at (3,0,0) moves to
    ''' (6,0,0).
    ''' </summary>
    Public Shared Function EntScale(ByVal oId As ObjectId, ByVal Pnt As Point3d, ByVal Factor As Double) As Boolean
        Dim mydb As Database = DocumentManager.MdiActiveDocument.Database
        Dim acTrnMgr As TransactionManager = mydb.TransactionManager
        Dim myT As Transaction = acTrnMgr.StartTransaction
        Dim bRet As Boolean = False
        Try
            Dim ent As Entity = myT.GetObject(oId, OpenMode.ForWrite, True)
            ent.TransformBy(Matrix3d.Scaling(Factor, Pnt))
            myT.Commit()
            bRet = True
        Catch ex As Exception
            myT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Finally
            myT.Dispose()
        End Try

        Return bRet

    End Function
    ''' <summary>
    ''' Reflects the entity about the line through Pnt1 and Pnt2, so the two points must differ to
    ''' define that line.
    ''' </summary>
    Public Shared Function EntMirror(ByVal oId As ObjectId, ByVal Pnt1 As Point3d, ByVal Pnt2 As Point3d) As Boolean
        Dim mydb As Database = DocumentManager.MdiActiveDocument.Database
        Dim acTrnMgr As TransactionManager = mydb.TransactionManager
        Dim myT As Transaction = acTrnMgr.StartTransaction
        Dim bRet As Boolean = False
        Try
            Dim ent As Entity = myT.GetObject(oId, OpenMode.ForWrite, True)
            Dim MirrVector As New Line3d(Pnt1, Pnt2)
            ent.TransformBy(Matrix3d.Mirroring(MirrVector))
            MirrVector = Nothing
            myT.Commit()
            bRet = True
        Catch ex As Exception
            myT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Finally
            myT.Dispose()
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Works on the working database rather than the active document's. The Using block disposes
    ''' the transaction on every path.
    ''' </summary>
    Public Shared Function EntOffset(ByVal oId As ObjectId, ByVal Dist As Double) As Boolean
        Dim adb As Database = HostApplicationServices.WorkingDatabase
        Dim atm As TransactionManager = adb.TransactionManager

        Dim bRet As Boolean = False
        Using myT As Transaction = atm.StartTransaction
            Try
                If Not IsNothing(oId) Then
                    Dim bt As BlockTable, btr As BlockTableRecord

                    Dim Ent As Entity = myT.GetObject(oId, OpenMode.ForWrite)
                    Dim curveClone As DBObjectCollection = Nothing

                    ' Only Polyline and Line entities produce offset curves. For any other type
                    ' curveClone stays Nothing, indexing it throws, and the Catch block reports
                    ' the error. The sign of Dist picks which side the offset goes to.
                    If TypeOf Ent Is Polyline Then
                        curveClone = CType(Ent, Polyline).GetOffsetCurves(Dist)
                    End If

                    If TypeOf Ent Is Line Then
                        curveClone = CType(Ent, Line).GetOffsetCurves(Dist)
                    End If

                    bt = CType(myT.GetObject(adb.BlockTableId, OpenMode.ForWrite, False), BlockTable)
                    btr = CType(myT.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite, False), BlockTableRecord)
                    ' Only the first curve from GetOffsetCurves is appended to model space, even
                    ' if more are returned.
                    Dim Ent_id As ObjectId = btr.AppendEntity(curveClone(0))

                    ' Registering the new curve with the transaction makes the commit save it, and
                    ' makes an abort discard it.
                    atm.AddNewlyCreatedDBObject(curveClone(0), True)
                    myT.Commit()
                    bRet = True

                End If

            Catch ex As Exception
                myT.Abort()
                SolneviaMessage.ErrMessage(ex, "")
            End Try
        End Using


        Return bRet
    End Function

    ''' <summary>
    ''' Opens the entity for write inside a transaction, then asks ComTools to update that entity by
    ''' its id before committing.
    ''' </summary>
    Public Shared Function EntUpdate(ByVal oId As ObjectId) As Boolean
        Dim mydb As Database = DocumentManager.MdiActiveDocument.Database
        Dim acTrnMgr As TransactionManager = mydb.TransactionManager
        Dim myT As Transaction = acTrnMgr.StartTransaction
        Dim bRet As Boolean = False
        Try
            ' The open entity is not used again. If opening it fails, the ComTools update is
            ' skipped and False is returned.
            Dim Ent As Entity = myT.GetObject(oId, OpenMode.ForWrite, True)
            Using Ed As New ComTools
                Ed.UpDateEnt(oId)
            End Using
            myT.Commit()
            bRet = True
        Catch ex As Exception
            myT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Finally
            myT.Dispose()
        End Try

        Return bRet
    End Function

End Class
