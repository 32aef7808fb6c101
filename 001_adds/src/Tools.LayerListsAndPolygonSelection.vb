Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Runtime
Imports IxveNia.SolneviaEditorInput
Imports IxveNia.aeck_BlockLibrary
Imports IxveNia.aeck_BlockOperation

Partial Public Class Tools

#Region "Fence selection on the database"

    ''' ENHANCED FENCE SELECTION ON DATABASE
    ''' 1. SelectFenceDB
    ''' selects entities with fence
    ''' the entities merely need to fall along the fence included
    ''' but filters by block names if provided.
    ''' <param name="Values">Block Names to be filtered for selection</param>
    ''' <param name="Point3dCol">Points for fencing</param>
    ''' wcs is always assumed 
    ''' <param name="IsOnUCS">Pass true if Points is on UCS</param>
    ''' <returns>ObjectId</returns>
    ''' <remarks></remarks>
    Public Shared Function SelectFenceDB(ByVal Values() As TypedValue, _
                                         ByVal Point3dCol As Point3dCollection, _
                                         Optional ByVal IsOnUCS As Boolean = False _
                                         ) As ObjectId()
        ' The result is Nothing rather than an empty array when nothing is selected, nothing
        ' matches, or an AutoCAD exception occurs. Callers must test for Nothing.
        Dim ObjID() As ObjectId = Nothing
        Try
            Dim ed As Editor = _
                Application.DocumentManager.MdiActiveDocument.Editor
            Dim pr As PromptSelectionResult = Nothing

            'At first check whether UCS is active and points are on UCS
            'If so , we need to convert all points to be on WCS

            If IsOnUCS Then
                Dim tmpPointCols As New _
                    Point3dCollection
                For Each pnt As Point3d In Point3dCol
                    tmpPointCols.Add(Tools.WcsToUcs(pnt))
                Next
                Point3dCol = tmpPointCols
            End If

            ' This filter keeps only block references (INSERT). The block names in Values are
            ' applied afterwards, one id at a time, not by the selection filter.
            Dim tvals() As TypedValue = _
                 {New TypedValue(DxfCode.Operator, _
                      "<or"), _
                  New TypedValue(DxfCode.Start, _
                        "INSERT"), _
                  New TypedValue(DxfCode.Operator, _
                        "or>")}
            'Then make selection on WCS

            Dim sf As SelectionFilter = New SelectionFilter(tvals)
            pr = ed.SelectFence(Point3dCol, sf)

            Try
                Dim ss As SelectionSet = _
                    pr.Value
                ' Value is Nothing when the fence prompt does not succeed, so the status needs no
                ' separate check.
                If Not IsNothing(ss) Then
                    If ss.Count > 0 Then

                        'at this point, the filter worked and we have 
                        'ossibly a selection set of objects that need
                        'to be further filtered by block name
                        'as follows
                        Dim BlkNames As New _
                            ArrayList
                        ' Values is always enumerated here, so it must not be Nothing. If it holds
                        ' no non-empty BlockName entries, nothing matches and the result stays
                        ' Nothing.
                        For Each val As TypedValue In Values
                            If val.TypeCode = _
                                     DxfCode.BlockName And val.Value.ToString <> _
                                                  String.Empty Then

                                'get the list of block names
                                BlkNames.Add(val.Value.ToString)
                            End If
                        Next
                        Dim i As Integer = 0
                        For Each selObjId As ObjectId In ss.GetObjectIds
                            Dim blkName As String = _
                                GetBlockName(selObjId)

                            For Each bName As String In BlkNames
                                If bName = blkName Then
                                    ' Option Compare Text makes this block name match
                                    ' case-insensitive. Exit For stops a selected block from being
                                    ' added twice when Values repeats a name.
                                    ReDim Preserve ObjID(i)
                                    ObjID(i) = selObjId
                                    i += 1
                                    Exit For
                                End If
                            Next
                        Next

                    End If
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Finally

            End Try
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "")
            ObjID = Nothing
        Finally
            ' Assigning the result in Finally returns the same variable on every path. The outer
            ' Catch clears it first.
            SelectFenceDB = ObjID
        End Try
    End Function

#End Region

#Region "Polygon selection"

#Region "Selection set and filtering with polygon related routines"
    ''' SELECTION SET AND FILTERING WITH POLYGON
    ''' 1. SelectPolygon
    ''' 2. SelectPolygonDB
    ''' SelectPolygon (selects entities with fence with filtering
    ''' automatically closes the polygone and takes the coordinates as WCS
    ''' else convert to WCS
    ''' SelectPolygonDB selects entities with fence under database level
    ''' ObjDbReader can be used to perform the operation
    ''' Points are assumed to be on WCS , if that is on UCS mark IsOnUCS as True
    ''' The points will be automatically converted to WCS using WcsToUcs routine
    ''' below prior to selection
    ''' it is used for selecting blocks faster and has exact functionality similar
    ''' to SelectAtPoint
    ''' <param name="Values"></param>
    ''' <param name="Point3dCol">Point3dCollection</param>
    ''' <param name="IsCrossing">True for Crossing Polygon</param>
    ''' <param name="IsOnUCS">True if Points are on UCS</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectPolygon(ByVal Values() As TypedValue, _
                                            ByVal Point3dCol As Point3dCollection, _
                                            Optional ByVal IsCrossing As Boolean = False, _
                                            Optional ByVal IsOnUCS As Boolean = False _
                                            ) As ObjectId()
        Dim ObjID() As ObjectId = Nothing
        Try
            Dim ed As Editor = _
                Application.DocumentManager.MdiActiveDocument.Editor
            Dim pr As PromptSelectionResult = Nothing

            'At first check whether UCS is active and points are on UCS
            'If so , we need to convert all points to be on WCS

            If IsOnUCS Then
                Dim tmpPointCols As New _
                    Point3dCollection
                For Each pnt As Point3d In Point3dCol
                    tmpPointCols.Add(Tools.WcsToUcs(pnt))
                Next
                Point3dCol = tmpPointCols
            End If

            ' When Values is Nothing, the polygon selects every entity type. Otherwise Values is
            ' passed unchanged as the selection filter.
            If Not IsNothing(Values) Then
                Dim sf As SelectionFilter = New SelectionFilter(Values)
                ' A crossing polygon also takes entities that touch the boundary. A window polygon
                ' takes only entities fully inside it.
                If IsCrossing Then
                    pr = ed.SelectCrossingPolygon(Point3dCol, sf)
                Else
                    pr = ed.SelectWindowPolygon(Point3dCol, sf)
                End If
            Else
                If IsCrossing Then
                    pr = ed.SelectCrossingPolygon(Point3dCol)
                Else
                    pr = ed.SelectWindowPolygon(Point3dCol)
                End If
            End If
            Try
                Dim ss As SelectionSet = _
                    pr.Value
                If Not IsNothing(ss) Then
                    If ss.Count > 0 Then
                        ' Every selected id is returned with no block name filtering. This differs
                        ' from SelectFenceDB and SelectPolygonDB.
                        ObjID = ss.GetObjectIds
                    End If
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Finally

            End Try
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "")
            ObjID = Nothing
        Finally
            SelectPolygon = ObjID
        End Try
    End Function

    ''' selects entities with fence under database level
    ''' ObjDbReader can be used to perform the operation
    ''' Points are assumed to be on WCS , if that is on UCS mark IsOnUCS as True
    ''' The points will be automatically converted to WCS using WcsToUcs routine
    ''' below prior to selection
    ''' it is used for selecting blocks faster and has exact functionality similar
    ''' to SelectAtPoint
    ''' <param name="Values"></param>
    ''' <param name="Point3dCol">Point3dCollection</param>
    ''' <param name="IsCrossing">True for Crossing Polygon</param>
    ''' <param name="IsOnUCS">True if Points are on UCS</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectPolygonDB(ByVal Values() As TypedValue, _
                                            ByVal Point3dCol As Point3dCollection, _
                                            Optional ByVal IsCrossing As Boolean = False, _
                                            Optional ByVal IsOnUCS As Boolean = False _
                                            ) As ObjectId()
        ' The result is Nothing when nothing is selected, nothing matches, or an AutoCAD exception
        ' occurs.
        Dim ObjID() As ObjectId = Nothing
        Try
            Dim ed As Editor = _
                Application.DocumentManager.MdiActiveDocument.Editor
            Dim pr As PromptSelectionResult = Nothing

            'At first check whether UCS is active and points are on UCS
            'If so , we need to convert all points to be on WCS

            If IsOnUCS Then
                Dim tmpPointCols As New _
                    Point3dCollection
                For Each pnt As Point3d In Point3dCol
                    tmpPointCols.Add(Tools.WcsToUcs(pnt))
                Next
                Point3dCol = tmpPointCols
            End If

            ' The selection is limited to block references. Matching by block name happens in the
            ' loop below.
            Dim tvals() As TypedValue = _
                 {New TypedValue(DxfCode.Operator, _
                      "<or"), _
                  New TypedValue(DxfCode.Start, _
                        "INSERT"), _
                  New TypedValue(DxfCode.Operator, _
                        "or>")}
            'Then make selection on WCS

            Dim sf As SelectionFilter = New SelectionFilter(tvals)

            If IsCrossing Then
                pr = ed.SelectCrossingPolygon(Point3dCol, sf)
            Else
                pr = ed.SelectWindowPolygon(Point3dCol, sf)
            End If
            Try
                Dim ss As SelectionSet = _
                    pr.Value
                If Not IsNothing(ss) Then
                    If ss.Count > 0 Then

                        'at this point, the filter worked and we have 
                        'ossibly a selection set of objects that need
                        'to be further filtered by block name
                        'as follows
                        Dim BlkNames As New _
                            ArrayList
                        ' As in SelectFenceDB, Values must not be Nothing. Only its non-empty
                        ' BlockName entries decide which block references are kept.
                        For Each val As TypedValue In Values
                            If val.TypeCode = _
                                     DxfCode.BlockName And val.Value.ToString <> _
                                                  String.Empty Then

                                'get the list of block names
                                BlkNames.Add(val.Value.ToString)
                            End If
                        Next
                        Dim i As Integer = 0
                        For Each selObjId As ObjectId In ss.GetObjectIds
                            Dim blkName As String = _
                                GetBlockName(selObjId)

                            For Each bName As String In BlkNames
                                ' The match is case-insensitive under Option Compare Text. Exit
                                ' For keeps each id to one entry.
                                If bName = blkName Then
                                    ReDim Preserve ObjID(i)
                                    ObjID(i) = selObjId
                                    i += 1
                                    Exit For
                                End If
                            Next
                        Next

                    End If
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Finally

            End Try
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "")
            ObjID = Nothing
        Finally
            SelectPolygonDB = ObjID
        End Try
    End Function

#End Region

#Region "Lowest and highest points"
    ''' returns minimum point in a Point3dCollection
    ''' <param name="PntCols"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetMinPointInCols(ByVal PntCols As Point3dCollection) As Point3d
        'assign the vertex values into the minimum point so that 
        'it can be compared during loop
        Dim minX As Double = PntCols.Item(0).X
        ' Seeding from Item(0) requires at least one point. Each axis is reduced on its own, so
        ' the result need not be one of the points. For example, (1,5,0) and (3,2,-1) give
        ' (1,2,-1).
        Dim minY As Double = PntCols.Item(0).Y
        Dim minZ As Double = PntCols.Item(0).Z
        Dim minPoint As New Point3d
        Dim tmpPnt As Point3d

        For Each Pnt As Point3d In PntCols

            tmpPnt = Pnt

            If tmpPnt.X < minX Then
                minX = tmpPnt.X
            End If
            If tmpPnt.Y < minY Then
                minY = tmpPnt.Y
            End If
            If tmpPnt.Z < minZ Then
                minZ = tmpPnt.Z
            End If
        Next
        minPoint = New Point3d(minX, minY, minZ)
        Return minPoint
    End Function
    ''' returns maximum point in a Point3dCollection
    ''' <param name="PntCols"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetMaxPointInCols(ByVal PntCols As Point3dCollection) As Point3d
        'assign the vertex values into the maximum point so that 
        'it can be compared during loop
        Dim maxX As Double = PntCols.Item(0).X
        ' Seeding from Item(0) requires at least one point. Axes are taken independently: (1,5,0)
        ' and (3,2,-1) give (3,5,0).
        Dim maxY As Double = PntCols.Item(0).Y
        Dim maxZ As Double = PntCols.Item(0).Z
        Dim maxPoint As New Point3d
        Dim tmpPnt As Point3d

        For Each Pnt As Point3d In PntCols

            tmpPnt = Pnt

            If tmpPnt.X > maxX Then
                maxX = tmpPnt.X
            End If
            If tmpPnt.Y > maxY Then
                maxY = tmpPnt.Y
            End If
            If tmpPnt.Z > maxZ Then
                maxZ = tmpPnt.Z
            End If
        Next
        maxPoint = New Point3d(maxX, maxY, maxZ)
        Return maxPoint
    End Function


#End Region

#Region "Layer lists"
    ''' Layer Related Filtering relating Functions
    ''' 1.  getLayerNames 
    ''' 2.  getLayerNameIds
    ''' 3.  getLayerNameVPDefaults
    ''' returns true if the Layer name is found , else false..passing the LayerName by Ref
    ''' gets layers in the drawing
    ''' <param name="LayerNames">Arraylist</param>
    ''' <returns>LayerNames as Arraylist</returns>
    ''' <remarks></remarks>
    Public Shared Function getLayerNames(ByRef LayerNames As ArrayList) As Boolean
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()

        Dim done As Boolean = False

        ' The ByRef list is cleared first, so the caller sees Nothing whenever False is returned.
        LayerNames = Nothing

        Try
            Dim tmpLayerNames As New ArrayList
            Dim layerTbl As LayerTable
            layerTbl = myT.GetObject(db.LayerTableId, _
                OpenMode.ForRead)

            Dim layerTblRcd As LayerTableRecord

            For Each layerId As ObjectId In layerTbl

                layerTblRcd = myT.GetObject(layerId, OpenMode.ForRead)
                tmpLayerNames.Add(layerTblRcd.Name)

            Next
            ' The list is handed back only when non-empty. An empty table leaves LayerNames as
            ' Nothing and returns False.
            If tmpLayerNames.Count > 0 Then
                LayerNames = tmpLayerNames
                done = True
            End If

            myT.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' An AutoCAD exception aborts the read-only transaction and reports False. LayerNames
            ' stays Nothing.
            myT.Abort()
            done = False
        Finally
            myT.Dispose()
        End Try

        Return done
    End Function
    ''' returns true if the Layer name is found , else false..passing the Layerid by Ref
    ''' gets layer ids
    ''' <param name="LayerNames">Arraylist</param>
    ''' <param name="LayerIds">Arraylist</param>
    ''' <returns>LayerIds As Arraylist</returns>
    ''' <remarks></remarks>
    Public Shared Function getLayerNameIds(ByRef LayerNames As ArrayList, ByRef LayerIds As ArrayList) As Boolean
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()

        ' Unlike getLayerNames, the ByRef lists are not cleared. On False, the caller's lists are
        ' left as they were.
        Dim done As Boolean = False

        Try
            Dim tmplayerNames As New ArrayList
            Dim tmpLayerIds As New ArrayList
            Dim layerTbl As LayerTable
            layerTbl = myT.GetObject(db.LayerTableId, _
                OpenMode.ForRead)

            Dim layerTblRcd As LayerTableRecord

            For Each layerId As ObjectId In layerTbl

                layerTblRcd = myT.GetObject(layerId, OpenMode.ForRead)
                tmplayerNames.Add(layerTblRcd.Name)
                ' Names and ids are added in the same order, so LayerNames(i) and LayerIds(i)
                ' describe the same layer.
                tmpLayerIds.Add(layerTblRcd.ObjectId)

            Next
            If tmplayerNames.Count > 0 And tmpLayerIds.Count > 0 Then
                LayerNames = tmplayerNames
                LayerIds = tmpLayerIds
                done = True
            End If


            myT.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            done = False
        Finally
            myT.Dispose()
        End Try

        Return done
    End Function

    ''' returns true if the Layer name is found , else false..passing the Layerid by Ref
    ''' gets layers that are VPDefault in the drawing
    ''' <param name="LayerNames">Arraylist</param>
    ''' <returns>LayerNames As Arraylist</returns>
    ''' <remarks></remarks>
    Public Shared Function getLayerNameVPDefaults(ByRef LayerNames As ArrayList) As Boolean
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()
        Dim done As Boolean = False

        Try
            Dim tmplayerNames As New ArrayList
            Dim tmpLayerIds As New ArrayList
            Dim layerTbl As LayerTable
            layerTbl = myT.GetObject(db.LayerTableId, _
                OpenMode.ForRead)

            Dim layerTblRcd As LayerTableRecord

            For Each layerId As ObjectId In layerTbl

                layerTblRcd = myT.GetObject(layerId, OpenMode.ForRead)

                ' Only layers with ViewportVisibilityDefault set are listed. When none have it,
                ' False is returned and LayerNames is left unchanged.
                If layerTblRcd.ViewportVisibilityDefault = True Then

                    tmplayerNames.Add(layerTblRcd.Name)

                End If
            Next

            If tmplayerNames.Count > 0 Then
                LayerNames = tmplayerNames
                done = True
            End If

            myT.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            done = False
        Finally
            myT.Dispose()
        End Try

        Return done
    End Function

    ''' <param name="LayerGroupNames">Arraylist</param>
    ''' <returns>LayerGroupNames as Arraylist</returns>
    ''' <remarks></remarks>
    Public Shared Function getLayerFilters(ByRef LayerGroupNames As List(Of String)) As Boolean
        'gets layer filters only (and not the contents of layers)


        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()

        Dim done As Boolean = False

        Try
            Dim layerTreeFilter As Autodesk.AutoCAD.LayerManager.LayerFilter
            Dim tmpLayerGroupNames As New List(Of String)
            Dim layerFilterTree As Autodesk.AutoCAD.LayerManager.LayerFilterTree
            Dim layerTreeFilters As Autodesk.AutoCAD.LayerManager.LayerFilterCollection


            ' The filters are read from HostApplicationServices.WorkingDatabase, not from db, and
            ' not through myT. The transaction only wraps the call.
            layerFilterTree = HostApplicationServices.WorkingDatabase.LayerFilters
            ' Only the direct children of the root filter are listed, by name. Nested filters
            ' below them are not visited.
            layerTreeFilters = layerFilterTree.Root().NestedFilters()
            For Each layerTreeFilter In layerTreeFilters
                tmpLayerGroupNames.Add(layerTreeFilter.Name)
            Next

            ' LayerGroupNames is replaced only when at least one filter exists. Otherwise the
            ' caller's list is untouched and False is returned.
            If tmpLayerGroupNames.Count > 0 Then
                LayerGroupNames = tmpLayerGroupNames
                done = True
            End If


            myT.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            done = False
        Finally
            myT.Dispose()
        End Try

        Return done
    End Function

    ''' <param name="LayerGroupNames">Arraylist</param>
    ''' <param name="LayersList">Arraylist</param>
    ''' <returns>LayersList as arraylist containing arraylists
    ''' of filtered layer names par name of  group names</returns>
    ''' <remarks></remarks>
    Public Shared Function getLayerGroups(ByRef LayerGroupNames As List(Of String), ByRef LayersList As List(Of Autodesk.AutoCAD.LayerManager.LayerCollection)) As Boolean
        'does NOT work for layer filters and wont work since access to Layer Control is not
        'possible through VL.NET https://discussion.autodesk.com/message/3697166#3697166
        'however LayerGrouping can be done using standard VB.NET with AutoCAD 2009
        'otherwise in AutoCAD 2008 , LayerGroup can be updated using SysVar.vb routine
        'with this routine it gets only groups and not the filters (layer tree)
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()

        Dim done As Boolean = False

        Try
            Dim groupLayerTreeFilter As Autodesk.AutoCAD.LayerManager.LayerFilter
            Dim layerNames As Autodesk.AutoCAD.LayerManager.LayerCollection
            Dim tmpLayerGroupNames As New List(Of String)
            Dim tmpLayersList As New List(Of Autodesk.AutoCAD.LayerManager.LayerCollection)
            Dim layerFilterTree As Autodesk.AutoCAD.LayerManager.LayerFilterTree
            Dim layerTreeFilters As Autodesk.AutoCAD.LayerManager.LayerFilterCollection
            Dim groupLayerTreeFilters As Autodesk.AutoCAD.LayerManager.LayerGroup

            ' As in getLayerFilters, this reads the working database and only the top level of the
            ' filter tree.
            layerFilterTree = HostApplicationServices.WorkingDatabase.LayerFilters
            layerTreeFilters = layerFilterTree.Root().NestedFilters()
            For Each groupLayerTreeFilter In layerTreeFilters
                ' Determine if the given LayerFilter object is of type LayerGroup
                If TypeOf groupLayerTreeFilter Is _
                    Autodesk.AutoCAD.LayerManager.LayerGroup Then
                    groupLayerTreeFilters = groupLayerTreeFilter
                    layerNames = groupLayerTreeFilters.LayerIds
                    tmpLayerGroupNames.Add(groupLayerTreeFilters.Name)
                    ' The two lists stay parallel: LayersList(i) holds the layer ids of the group
                    ' named LayerGroupNames(i).
                    tmpLayersList.Add(layerNames)
                End If
            Next

            ' Both ByRef lists are replaced only when at least one group exists. Otherwise they
            ' keep the caller's values.
            If tmpLayerGroupNames.Count > 0 Then
                LayerGroupNames = tmpLayerGroupNames
                LayersList = tmpLayersList
                done = True
            End If

            myT.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
        Finally
            myT.Dispose()
        End Try

        Return done
    End Function

    ''' Check existance of layer
    ''' returns the layer name that is already in the drawing or
    ''' if not found returns CLAYER as default
    ''' <param name="LayerName">String</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckLayer(ByVal LayerName As String) As String
        Dim LayerNameInDWG As String = String.Empty
        Dim LayerNames As ArrayList = Nothing
        Dim FoundLayer As Boolean = False
        Dim outLayer As String = ""

        Try
            getLayerNames(LayerNames)

            For Each item As String In LayerNames
                LayerNameInDWG = item
                ' Both names are upper-cased, so the comparison ignores case. The drawing's own
                ' spelling is returned, not the caller's.
                If UCase(LayerNameInDWG) = UCase(LayerName) Then
                    outLayer = LayerNameInDWG
                    FoundLayer = True
                    Exit For
                End If
            Next

            ' An unknown layer name falls back to the current layer, read from the CLAYER system
            ' variable.
            If FoundLayer = False Then
                LayerNameInDWG = _
                   SysVar.SysVarString("CLAYER")
                outLayer = LayerNameInDWG
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

        ' An AutoCAD exception caught above leaves outLayer as an empty string.
        Return outLayer

    End Function

#End Region

#End Region

End Class
