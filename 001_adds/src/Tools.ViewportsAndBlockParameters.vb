' Reads and edits the active drawing's block definitions, dynamic block properties, layouts and
' paper-space viewports through the AutoCAD .NET API. Most methods start their own transaction on
' the active document's database, read or write objects, and commit. On an AutoCAD runtime
' exception they abort and report through SolneviaMessage, and they always dispose the transaction
' in Finally. Results come back either as return values or through ByRef arguments, with Nothing,
' False or a null ObjectId meaning nothing was found or an error occurred. Option Compare Text
' makes every string "=" here case-insensitive, so dynamic property names match regardless of
' case.
Option Compare Text

Imports System.Collections.Specialized
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports IxveNia
Imports IxveNia.SolneviaEditorInput

Partial Public Class Tools

    ''' <summary>
    ''' Collects the names of all block table records whose name is non-empty and does not start
    ''' with "*". This drops *Model_Space, *Paper_Space and anonymous blocks. It returns Nothing
    ''' rather than an empty list when no name qualifies, so callers must test for Nothing before
    ''' using the result.
    ''' </summary>
    Public Shared Function GetBlockNames() As System.Collections.ArrayList
        Dim oDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = oDb.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()
        Dim result As System.Collections.ArrayList = Nothing
        Try
            Dim olyList As New System.Collections.ArrayList
            Dim oBt As BlockTable
            oBt = CType(myT.GetObject(oDb.BlockTableId, OpenMode.ForRead, True), BlockTable)
            For Each oId As ObjectId In oBt
                Dim oBtr As BlockTableRecord
                oBtr = CType(tm.GetObject(oId, OpenMode.ForRead), BlockTableRecord)
                Dim lyName As String = oBtr.Name
                ' The Then branch is intentionally empty, so only the Else adds names; a name such
                ' as "*U12" is skipped and "Door" is kept.
                If lyName = String.Empty Or lyName.Substring(0, 1) = "*" Then
                Else
                    olyList.Add(lyName)
                End If
            Next
            If olyList.Count > 0 Then
                result = olyList
            End If
            ' Commit is reached only on success; on a non-AutoCAD exception the transaction is not
            ' aborted explicitly, and the Dispose in Finally ends it uncommitted.
            myT.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Catch ex As Exception
            SolneviaMessage.ErrMessage("")
        Finally
            myT.Dispose()
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Expects the ObjectId of a BlockTableRecord (a definition, not an insert) and copies its
    ''' PreviewIcon into a new Bitmap owned by the caller. Returns Nothing if anything throws,
    ''' including a record with no preview image, which makes the Bitmap constructor fail inside the
    ''' general Catch.
    ''' </summary>
    Public Shared Function GetBlockPreviewIcon(ByVal BlockoId As ObjectId) As System.Drawing.Bitmap
        Dim oDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = oDb.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()
        Dim bmp As System.Drawing.Bitmap = Nothing
        Try
            Dim oBt As BlockTable
            oBt = CType(myT.GetObject(oDb.BlockTableId, OpenMode.ForRead, True), BlockTable)
            Dim oBtr As BlockTableRecord
            oBtr = CType(tm.GetObject(BlockoId, OpenMode.ForRead), BlockTableRecord)
            Dim ICON As New System.Drawing.Bitmap(oBtr.PreviewIcon)
            If Not IsNothing(ICON) Then
                bmp = ICON
            End If
            myT.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Catch ex As Exception
            SolneviaMessage.ErrMessage("")
        Finally
            myT.Dispose()
        End Try
        Return bmp
    End Function
    ''' <summary>
    ''' Fills ParaList with the names of the dynamic properties of a block reference, keeping only
    ''' those whose Show flag is True. BlockoId must be a BlockReference; any other object makes the
    ''' cast throw and the method return False. ParaList is replaced only when at least one visible
    ''' property exists; otherwise the caller's list is left untouched and the result is False.
    ''' </summary>
    Public Shared Function GetParaNames(ByVal BlockoId As ObjectId, ByRef ParaList As ArrayList) As Boolean
        Dim oDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = oDb.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()
        Dim result As Boolean
        Try
            Dim oBlockRef As BlockReference = CType(tm.GetObject(BlockoId, OpenMode.ForRead), BlockReference)
            If Not oBlockRef.IsDynamicBlock Then
                result = False
                ' Exit Try still runs Finally, so the transaction is disposed without Commit;
                ' nothing was changed, so this only discards a read.
                Exit Try
            End If
            Dim oDBRProp As DynamicBlockReferenceProperty
            Dim oPropCollection As DynamicBlockReferencePropertyCollection = CType(Nothing, Autodesk.AutoCAD.DatabaseServices.DynamicBlockReferencePropertyCollection)
            oDBRProp = Nothing
            Dim oDBRPropAry As New ArrayList
            oPropCollection = oBlockRef.DynamicBlockReferencePropertyCollection
            For Each oDBRProp In oPropCollection
                Dim ParaName As String = oDBRProp.PropertyName 'プロパティ名
                If oDBRProp.Show Then
                    oDBRPropAry.Add(ParaName)
                End If
            Next
            ' Result keeps its default False unless at least one name was collected.
            If oDBRPropAry.Count > 0 Then
                ParaList = oDBRPropAry
                result = True
            End If
            oBlockRef = Nothing
            myT.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Catch ex As Exception
            SolneviaMessage.ErrMessage("")
        Finally
            myT.Dispose()
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Returns the Value of the first dynamic property whose name equals ParaName, ignoring case.
    ''' The return is mixed: Boolean False for a non-dynamic reference, Nothing for a null id or no
    ''' matching name, and otherwise the value boxed in its own type. Callers comparing against
    ''' False should check the type first.
    ''' </summary>
    Public Shared Function GetPara(ByVal BlockOid As ObjectId, ByVal ParaName As String) As Object
        Dim oDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = oDb.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()
        Dim result As Object = Nothing
        Try
            If Not BlockOid.IsNull Then
                Dim oBlockRef As BlockReference = CType(tm.GetObject(BlockOid, OpenMode.ForRead), BlockReference)
                If Not oBlockRef.IsDynamicBlock Then
                    result = False
                    Exit Try
                End If
                Dim oDBRProp As DynamicBlockReferenceProperty
                Dim oPropCollection As DynamicBlockReferencePropertyCollection = CType(Nothing, Autodesk.AutoCAD.DatabaseServices.DynamicBlockReferencePropertyCollection)
                oDBRProp = Nothing
                oPropCollection = oBlockRef.DynamicBlockReferencePropertyCollection
                ' Stops at the first match, so if two properties share a name only the earlier one
                ' in the collection is read.
                For Each oDBRProp In oPropCollection
                    Dim oPara As String = oDBRProp.PropertyName 'プロパティ名
                    If oPara = ParaName Then
                        result = oDBRProp.Value
                        Exit For
                    End If
                Next
                oBlockRef = Nothing
            End If
            myT.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Catch ex As Exception
            SolneviaMessage.ErrMessage("")
        Finally
            myT.Dispose()
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Writes ParaValue to the named dynamic property of a block reference opened for write. Before
    ''' assigning, it converts ParaValue to the runtime type of the property's current value. For
    ''' example, Integer 1 becomes Short 1 for an Int16 property, and "25.5" becomes 25.5 for a
    ''' Double property. Returns True only when a property was found and assigned.
    ''' </summary>
    Public Shared Function SetPara(ByVal BlockOid As ObjectId, ByVal ParaName As String, ByVal ParaValue As Object) As Boolean
        Dim oDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = oDb.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()
        Dim result As Boolean = False
        Try
            If Not BlockOid.IsNull Then
                Dim oBlockRef As BlockReference = CType(tm.GetObject(BlockOid, OpenMode.ForWrite), BlockReference)
                If Not oBlockRef.IsDynamicBlock Then
                    SolneviaMessage.AcadMessage("ダイナミックブロックではありません")
                    ' A non-dynamic reference skips Commit via Exit Try; result stays False.
                    Exit Try
                End If
                Dim oDBRProp As DynamicBlockReferenceProperty
                Dim oPropCollection As DynamicBlockReferencePropertyCollection = CType(Nothing, Autodesk.AutoCAD.DatabaseServices.DynamicBlockReferencePropertyCollection)
                oDBRProp = Nothing
                oPropCollection = oBlockRef.DynamicBlockReferencePropertyCollection
                For Each oDBRProp In oPropCollection
                    Dim oPara As String = oDBRProp.PropertyName 'プロパティ名
                    If oPara = ParaName Then
                        ' The current value's type decides the conversion, so a property whose
                        ' value is Nothing would throw here and end in the general Catch.
                        Dim [type] As System.Type = oDBRProp.Value.GetType
                        Dim typeName As String = [type].Name
                        If typeName = "Int16" Then
                            ' CShort of a non-numeric string throws before result is set True, and
                            ' the uncommitted edit is discarded when the transaction is disposed.
                            oDBRProp.Value = CShort(ParaValue)
                        ElseIf typeName = "String" Then
                            oDBRProp.Value = CStr(ParaValue)
                        ElseIf typeName = "Double" Then
                            oDBRProp.Value = CDbl(ParaValue)
                        ElseIf typeName = "Point3d" Then
                            oDBRProp.Value = CType(ParaValue, Point3d)
                        Else
                            ' Any other type is passed through unchanged, so ParaValue must
                            ' already have exactly that type.
                            oDBRProp.Value = ParaValue
                        End If
                        result = True
                        Exit For
                    End If
                Next
            Else
                SolneviaMessage.AcadMessage("ブロックではありません")
            End If
            ' Commit also runs when no property matched; nothing was modified, and the method
            ' returns False.
            myT.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Catch ex As Exception
            SolneviaMessage.ErrMessage("")
        Finally
            myT.Dispose()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Lists the LayoutName of every entry in the layout dictionary, including the model layout.
    ''' The list follows dictionary enumeration order rather than tab order. Returns Nothing when
    ''' the dictionary is empty or an AutoCAD exception occurs; other exceptions propagate after
    ''' Finally disposes the transaction.
    ''' </summary>
    Public Shared Function GetLayoutNames() As System.Collections.Specialized.StringCollection
        Dim oDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = oDb.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()
        Dim result As StringCollection = Nothing
        Try
            Dim oSc As New StringCollection()
            Dim oLDic As DBDictionary = CType(myT.GetObject(oDb.LayoutDictionaryId, OpenMode.ForRead, True), DBDictionary)
            For Each oDid As DictionaryEntry In oLDic
                Dim oLayId As ObjectId = CType(oDid.Value, ObjectId)
                Dim oLayout As Layout = CType(myT.GetObject(oLayId, OpenMode.ForRead), Layout)
                oSc.Add(oLayout.LayoutName)
            Next
            If oSc.Count > 0 Then
                result = oSc
            End If
            myT.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
            result = Nothing
        Finally
            myT.Dispose()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns the viewport ids of the current layout, skipping the first entry of GetViewports. In
    ''' a paper-space layout, that first entry is the paper-space viewport itself, so only floating
    ''' viewports remain. The method returns Nothing when there are none.
    ''' </summary>
    Public Shared Function GetViewPorts() As System.Collections.ArrayList
        Dim PtIds As New System.Collections.ArrayList
        Dim oDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = oDb.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()
        Dim result As System.Collections.ArrayList = Nothing
        Try
            Dim lm As LayoutManager = LayoutManager.Current
            Dim lName As String = lm.CurrentLayout
            Dim lId As ObjectId = lm.GetLayoutId(lName)
            Dim lo As Layout = CType(myT.GetObject(lId, OpenMode.ForRead), Layout)
            Dim ptIdc As ObjectIdCollection = lo.GetViewports
            Dim i As Integer = 0
            For Each ptid As ObjectId In ptIdc
                ' The counter i lets the loop skip index 0 while keeping the rest in their
                ' original order.
                If i > 0 Then
                    PtIds.Add(ptid)
                End If
                i += 1
            Next
            If PtIds.Count > 0 Then
                result = PtIds
            End If
            myT.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Finally
            myT.Dispose()
        End Try
        Return result
    End Function
    ''' <summary>
    ''' ByRef overload that stores the editor's current viewport id in ViewPortOid and returns True.
    ''' On an AutoCAD exception ViewPortOid keeps its incoming value and the result is False; other
    ''' exceptions propagate.
    ''' </summary>
    Public Shared Function GetCurrentViewPort(ByRef ViewPortOid As ObjectId) As Boolean
        Dim result As Boolean = False
        Try
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            ViewPortOid = ed.CurrentViewportObjectId
            result = True
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Same lookup as the ByRef overload, but a null ObjectId signals failure instead of False.
    ''' </summary>
    Public Shared Function GetCurrentViewPort() As ObjectId
        Dim result As New ObjectId
        Try
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            result = ed.CurrentViewportObjectId
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Packs nine viewport values into ViewPortProps by position. The order is: 0 StandardScale, 1
    ''' CustomScale, 2 BackClipOn, 3 Locked, 4 Width, 5 Height, 6 center X, 7 center Y, 8 layer
    ''' name. Callers read by index, so new values must be appended at the end. The center's Z is
    ''' not included.
    ''' </summary>
    Public Shared Function ViewPortProperties(ByVal ViewPortOid As ObjectId, ByRef ViewPortProps As ArrayList) As Boolean
        Dim oDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = oDb.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()
        Dim result As Boolean = False
        Try
            Dim ptprops As New ArrayList
            Dim oViewport As Viewport = CType(myT.GetObject(ViewPortOid, OpenMode.ForRead), Viewport)
            ptprops.Add(oViewport.StandardScale)
            ptprops.Add(oViewport.CustomScale)
            ptprops.Add(oViewport.BackClipOn)
            ptprops.Add(oViewport.Locked)
            ptprops.Add(oViewport.Width)
            ptprops.Add(oViewport.Height)
            ptprops.Add(oViewport.CenterPoint.X)
            ptprops.Add(oViewport.CenterPoint.Y)
            ptprops.Add(oViewport.Layer)
            ' The list always holds nine items once the viewport opens, so this test passes
            ' whenever no exception was thrown.
            If ptprops.Count > 0 Then
                ViewPortProps = ptprops
                result = True
            End If
            myT.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Finally
            myT.Dispose()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Builds a new Viewport in memory, sets its scale, clipping, lock, size and center, and
    ''' applies the optional appearance settings. It then hands the viewport to AddEntityOnP, whose
    ''' returned id becomes the result. Only AutoCAD exceptions are caught; in that case a null
    ''' ObjectId is returned.
    ''' </summary>
    Public Shared Function CreateViewPort(ByVal CustomScale As Double, _
                                           ByVal BackClipOn As Boolean, _
                                           ByVal Locked As Boolean, _
                                           ByVal Width As Double, _
                                           ByVal Height As Double, _
                                           ByVal CenterPoint As Point3d, _
                                  Optional ByVal LyrName As String = "", _
                                  Optional ByVal Color As Color = Nothing, _
                                  Optional ByVal LineTypeName As String = "", _
                                  Optional ByVal LinetypeScale As Double = 1, _
                                  Optional ByVal LineWeight As LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.ByLayer) As ObjectId
        Dim result As New ObjectId
        Try
            ' The Using block disposes the in-memory Viewport after AddEntityOnP has been called,
            ' whether or not that call succeeded.
            Using oPt As New Viewport
                'プロパティ設定
                oPt.CustomScale = CustomScale
                oPt.BackClipOn = BackClipOn
                oPt.Locked = Locked
                oPt.Width = Width
                oPt.Height = Height
                oPt.CenterPoint = CenterPoint

                ' GetLayer is called even when LyrName is empty; the layer is applied only when a
                ' name was given.
                Dim lyId As ObjectId = GetLayer(LyrName, 7) 'レイヤーID取得
                If Not LyrName = String.Empty And Not IsNothing(lyId) Then
                    oPt.LayerId = lyId 'レイヤー設定
                End If
                ' Color is a class, so the default Nothing leaves the viewport's own default color
                ' in place.
                If Not IsNothing(Color) Then
                    oPt.Color = Color 'カラー設定
                End If
                Dim ltId As ObjectId = GetLineType(LineTypeName) '線種ID取得
                If Not LineTypeName = String.Empty And Not IsNothing(ltId) Then
                    oPt.LinetypeId = ltId
                End If
                oPt.LinetypeScale = LinetypeScale '線種尺度設定
                ' LineWeight is an enum value, so this check always passes and the viewport gets
                ' ByLayer unless another weight is passed.
                If Not IsNothing(LineWeight) Then
                    oPt.LineWeight = LineWeight
                End If

                result = AddEntityOnP(oPt)
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "")
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Copies the height, target and center point of the named view found by Views.GetView into the
    ''' viewport. View direction and twist are not copied. The viewport is unlocked first and stays
    ''' unlocked afterwards. An id that cannot be opened raises an AutoCAD exception, which aborts
    ''' the transaction and returns False.
    ''' </summary>
    Public Shared Function SetViewPortView(ByVal ViewPortoId As ObjectId, ByVal ViewName As String) As Boolean
        Dim result As Boolean = False
        Dim oDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = oDb.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()
        Try
            Dim ViewOid As ObjectId = Views.GetView(ViewName)
            Dim View As ViewTableRecord = CType(myT.GetObject(ViewOid, OpenMode.ForRead), ViewTableRecord)
            Dim ViPort As Viewport = CType(myT.GetObject(ViewPortoId, OpenMode.ForWrite), Viewport)
            ViPort.Locked = False
            ViPort.ViewHeight = View.Height
            ViPort.ViewTarget = View.Target
            ViPort.ViewCenter = View.CenterPoint
            result = True
            ViPort = Nothing
            myT.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Finally
            myT.Dispose()
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Opens the viewport for write and assigns the standard scale type. Returns True after Commit,
    ''' or False when an AutoCAD exception aborts the change; other exceptions propagate after
    ''' Finally disposes the transaction.
    ''' </summary>
    Public Shared Function SetViewPortStandardScale(ByVal ViewPortOid As ObjectId, ByVal StandardScl As StandardScaleType) As Boolean
        Dim result As Boolean = False
        Dim oDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = oDb.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()
        Try
            Dim pt As Viewport = CType(myT.GetObject(ViewPortOid, OpenMode.ForWrite), Viewport)
            pt.StandardScale = StandardScl
            result = True
            myT.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Finally
            myT.Dispose()
        End Try
        Return result
    End Function

End Class
