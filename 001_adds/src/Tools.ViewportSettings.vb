Option Compare Text

Imports System.Runtime.InteropServices.Marshal
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports IxveNia
Imports IxveNia.SolneviaEditorInput
Imports IxveNia.AeckTransactionGate

Partial Public Class Tools


#Region "Functions"

#Region "View"
    ''' <summary>
    ''' Sets the view port custom scale. Returns TRUE if sucessful FALSE on any other error.
    ''' </summary>
    ''' <param name="ViewPortOid">The view port oid.</param>
    ''' <param name="CustomScale">The custom scale.</param>
    ''' <returns></returns>
    Public Shared Function SetViewPortCustomScale(ByVal ViewPortOid As ObjectId, ByVal CustomScale As Double) As Boolean

        ' Every routine here works on the active document and opens its own transaction. Any
        ' exception inside the Try is reported and turned into a False return, so callers have no
        ' exception to handle.
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        Dim OK As Boolean = False

        Try
            ' The id must belong to the active document's database, and an object that is not a
            ' Viewport fails the cast here. Either way the error is reported and False is
            ' returned.
            Dim vp As Viewport = tr.GetObject(ViewPortOid, OpenMode.ForWrite)

            ' The value is paper units per model unit. At 0.02 a viewport 200 units wide shows
            ' 10,000 model units.
            vp.CustomScale = CustomScale

            OK = True

            tr.Commit()

        Catch ex As Exception
            ' Abort discards every change made in this transaction; Dispose in Finally runs on
            ' both the success and failure paths.
            tr.Abort()
            SolneviaMessage.ErrMessage(ex, "")

        Finally
            tr.Dispose()

        End Try

        Return OK

    End Function

    ''' <summary>
    ''' Sets the view port annotation scale. Returns TRUE if sucessful FALSE on any other error.
    ''' </summary>
    ''' <param name="ViewPortOid">The view port oid.</param>
    ''' <param name="AnnScale">The annotation scale.</param>
    ''' <returns></returns>
    Public Shared Function SetViewPortAnnotationScale(ByVal ViewPortOid As ObjectId, ByVal AnnScale As AnnotationScale) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        Dim OK As Boolean = False

        Try
            Dim vp As Viewport = tr.GetObject(ViewPortOid, OpenMode.ForWrite)

            ' CustomScale is taken from the annotation scale first, so the viewport shows the
            ' model at the ratio the annotations are sized for. A 1:50 scale has Scale 0.02, which
            ' is 1 paper unit over 50 drawing units.
            vp.CustomScale = AnnScale.Scale
            vp.AnnotationScale = AnnScale

            OK = True

            tr.Commit()

        Catch ex As Exception
            tr.Abort()
            SolneviaMessage.ErrMessage(ex, "")

        Finally
            tr.Dispose()

        End Try

        Return OK

    End Function

    ''' <summary>
    ''' sets the view port BackClipOn value. Returns TRUE if sucessful FALSE on any other error.
    ''' </summary>
    ''' <param name="ViewPortOid">The view port oid.</param>
    ''' <param name="BackClipOn">The back clip on.</param>
    ''' <returns></returns>
    Public Shared Function SetViewPortBackClipOn(ByVal ViewPortOid As ObjectId, ByVal BackClipOn As Boolean) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        Dim OK As Boolean = False

        Try
            Dim vp As Viewport = tr.GetObject(ViewPortOid, OpenMode.ForWrite)

            vp.BackClipOn = BackClipOn

            OK = True

            tr.Commit()

        Catch ex As Exception
            tr.Abort()
            SolneviaMessage.ErrMessage(ex, "")
        Finally
            tr.Dispose()
        End Try

        Return OK

    End Function

    ''' <summary>
    ''' sets the view port Locked boolean. Returns TRUE if sucessful FALSE on any other error.
    ''' </summary>
    ''' <param name="ViewPortOid">The view port oid.</param>
    ''' <param name="Locked">Boolean to lock the view port.</param>
    ''' <returns></returns>
    Public Shared Function SetViewPortLocked(ByVal ViewPortOid As ObjectId, ByVal Locked As Boolean) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        Dim OK As Boolean = False

        Try
            Dim vp As Viewport = tr.GetObject(ViewPortOid, OpenMode.ForWrite)

            vp.Locked = Locked

            OK = True

            tr.Commit()

        Catch ex As Exception
            tr.Abort()
            SolneviaMessage.ErrMessage(ex, "")

        Finally
            tr.Dispose()

        End Try

        Return OK

    End Function

    ''' <summary>
    ''' sets the view port Width. Returns TRUE if sucessful FALSE on any other error.
    ''' </summary>
    ''' <param name="ViewPortOid">The view port oid.</param>
    ''' <param name="Width">The width.</param>
    ''' <returns></returns>
    Public Shared Function SetViewPortWidth(ByVal ViewPortOid As ObjectId, ByVal Width As Double) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        Dim OK As Boolean = False

        Try
            Dim vp As Viewport = tr.GetObject(ViewPortOid, OpenMode.ForWrite)

            vp.Width = Width

            OK = True

            tr.Commit()

        Catch ex As Exception
            tr.Abort()
            SolneviaMessage.ErrMessage(ex, "")

        Finally
            tr.Dispose()

        End Try

        Return OK

    End Function

    ''' <summary>
    ''' sets the view port Height. Returns TRUE if sucessful FALSE on any other error.
    ''' </summary>
    ''' <param name="ViewPortOid">The view port oid.</param>
    ''' <param name="Height">The vew port height.</param>
    ''' <returns></returns>
    Public Shared Function SetViewPortHeight(ByVal ViewPortOid As ObjectId, ByVal Height As Double) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        Dim OK As Boolean = False

        Try
            Dim vp As Viewport = tr.GetObject(ViewPortOid, OpenMode.ForWrite)

            vp.Height = Height

            OK = True

            tr.Commit()

        Catch ex As Exception
            tr.Abort()
            SolneviaMessage.ErrMessage(ex, "")

        Finally
            tr.Dispose()

        End Try

        Return OK

    End Function

    ''' <summary>
    ''' sets the view port Center Point. Returns TRUE if sucessful FALSE on any other error.
    ''' </summary>
    ''' <param name="ViewPortOid">The view port oid.</param>
    ''' <param name="CenterPoint">The center point ot the view port.</param>
    ''' <returns></returns>
    Public Shared Function SetViewPortCenterPoint(ByVal ViewPortOid As ObjectId, ByVal CenterPoint As Point3d) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        Dim OK As Boolean = False

        Try
            Dim vp As Viewport = tr.GetObject(ViewPortOid, OpenMode.ForWrite)

            ' The centre is given in the layout's paper-space coordinates.
            vp.CenterPoint = CenterPoint

            OK = True

            tr.Commit()

        Catch ex As Exception
            tr.Abort()
            SolneviaMessage.ErrMessage(ex, "")

        Finally
            tr.Dispose()

        End Try

        Return OK

    End Function

    ''' <summary>
    ''' sets the view port visibility. Returns TRUE if sucessful FALSE on any other error.
    ''' </summary>
    ''' <param name="ViewPortOid">The view port oid.</param>
    ''' <param name="Visible">Boolean for viewport visibility.</param>
    ''' <returns></returns>
    Public Shared Function SetViewPortVisible(ByVal ViewPortOid As ObjectId, ByVal Visible As Boolean) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        Dim OK As Boolean = False

        Try
            Dim vp As Viewport = tr.GetObject(ViewPortOid, OpenMode.ForWrite)

            vp.Visible = Visible

            OK = True

            tr.Commit()

        Catch ex As Exception
            tr.Abort()
            SolneviaMessage.ErrMessage(ex, "")

        Finally
            tr.Dispose()

        End Try

        Return OK

    End Function

    ''' <summary>
    ''' Sets the view ports User Coordinate System to the desired active UCS in model space. Returns TRUE if sucessful FALSE on any other error.
    ''' </summary>
    ''' <param name="ViewPortOid">The view port oid.</param>
    ''' <param name="UCSid">The ucs id.</param>
    ''' <returns></returns>
    Public Shared Function SetViewPortUCS(ByVal ViewPortOid As ObjectId, ByVal UCSid As ObjectId) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim trn As Transaction = tm.StartTransaction()
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim OK As Boolean = False

        Try
            Dim vp As Viewport = trn.GetObject(ViewPortOid, OpenMode.ForWrite)

            'set viewport ucs
            vp.SetUcs(UCSid)


            ' Reading the UCS record in the same transaction means a bad UCSid also aborts the
            ' SetUcs change made above.
            Dim ucs As UcsTableRecord = trn.GetObject(UCSid, OpenMode.ForRead)
            ' Builds the UCS-to-WCS matrix the editor expects by mapping the world origin and axes
            ' onto the record's origin and axes. Z is taken as X cross Y so the frame stays
            ' right-handed; X (1,0,0) and Y (0,1,0) give Z (0,0,1).
            Dim matriks As Matrix3d = Matrix3d.AlignCoordinateSystem(Point3d.Origin, _
            Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis, ucs.Origin, _
            ucs.XAxis, ucs.YAxis, ucs.XAxis.CrossProduct(ucs.YAxis))

            'make viewport current
            ModelSpace()
            ' CVPORT has to point at this viewport before the editor UCS is set, otherwise the new
            ' UCS goes to whichever viewport was active before.
            SysVar.SysVarInteger("CVPORT") = vp.Number
            ed.CurrentUserCoordinateSystem = matriks
            ' UCSVP 1 makes the UCS saved with this viewport, so it keeps its own UCS instead of
            ' following the active viewport's.
            SysVar.SysVarInteger("UCSVP") = 1
            ZoomExtents()
            PaperSpace()

            OK = True

            trn.Commit()

        Catch ex As Exception
            trn.Abort()
            SolneviaMessage.ErrMessage(ex, "")

        Finally
            trn.Dispose()

        End Try

        Return OK

    End Function

    ''' <summary>
    ''' Sets the view ports User Coordinate System to the world coordinate system in model space. Returns TRUE if sucessful FALSE on any other error.
    ''' </summary>
    ''' <param name="ViewPortOid">The view port oid.</param>
    ''' <returns></returns>
    Public Shared Function SetViewPortUcsToWorld(ByVal ViewPortOid As ObjectId) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim trn As Transaction = tm.StartTransaction()
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim OK As Boolean = False

        Try
            Dim vp As Viewport = trn.GetObject(ViewPortOid, OpenMode.ForWrite)

            'set viewport ucs
            vp.SetUcsToWorld()

            'make viewport current
            ModelSpace()
            ' Same order as in SetViewPortUCS: the viewport becomes current before the editor UCS
            ' is set to world, so the identity matrix is applied to this viewport.
            SysVar.SysVarInteger("CVPORT") = vp.Number
            ed.CurrentUserCoordinateSystem = Matrix3d.Identity
            SysVar.SysVarInteger("UCSVP") = 1
            PaperSpace()

            OK = True

            trn.Commit()

        Catch ex As Exception
            trn.Abort()
            SolneviaMessage.ErrMessage(ex, "")

        Finally
            trn.Dispose()

        End Try

        Return OK

    End Function

    ''' <summary>
    ''' Sets the current ucs to world and updates the viewports in the database. Helps with modelspace updates that are not reflected in the drawing until the layout
    ''' is changed to active.
    ''' </summary>
    Public Shared Sub SetUCStoWorld()

        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        ed.CurrentUserCoordinateSystem = Matrix3d.Identity
        ' Writes the editor's current view and UCS back to the viewport records, so code reading
        ' the database sees the change without the layout being made active.
        ed.UpdateTiledViewportsInDatabase()

    End Sub

    ''' <summary>
    ''' sets the view port ViewTarget. Returns TRUE if sucessful FALSE on any other error.
    ''' </summary>
    ''' <param name="ViewPortOid">The view port oid.</param>
    ''' <param name="Target">The target point.</param>
    ''' <returns></returns>
    Public Shared Function SetViewPortViewTarget(ByVal ViewPortOid As ObjectId, ByVal Target As Point3d) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        Dim OK As Boolean = False

        Try
            Dim vp As Viewport = tr.GetObject(ViewPortOid, OpenMode.ForWrite)

            vp.ViewTarget = Target

            OK = True

            tr.Commit()

        Catch ex As Exception
            tr.Abort()
            SolneviaMessage.ErrMessage(ex, "")

        Finally
            tr.Dispose()

        End Try

        Return OK

    End Function

    ''' <summary>
    ''' sets the view port ViewDirection. Returns TRUE if sucessful FALSE on any other error.
    ''' </summary>
    ''' <param name="ViewPortOid">The view port oid.</param>
    ''' <param name="Direction">The direction vector.</param>
    ''' <returns></returns>
    Public Shared Function SetViewPortViewDirection(ByVal ViewPortOid As ObjectId, ByVal Direction As Vector3d) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        Dim OK As Boolean = False

        Try
            Dim vp As Viewport = tr.GetObject(ViewPortOid, OpenMode.ForWrite)

            ' The vector points from the target toward the viewer; (0,0,1) gives a plan view.
            vp.ViewDirection = Direction

            OK = True

            tr.Commit()

        Catch ex As Exception
            tr.Abort()
            SolneviaMessage.ErrMessage(ex, "")

        Finally
            tr.Dispose()

        End Try

        Return OK

    End Function

    ''' <summary>
    ''' sets the view port ViewTwistAngle. Returns TRUE if sucessful FALSE on any other error.
    ''' </summary>
    ''' <param name="ViewPortOid">The view port oid.</param>
    ''' <param name="TwistAngle">The twist angle</param>
    ''' <returns></returns>
    Public Shared Function SetViewPortViewTwistAngle(ByVal ViewPortOid As ObjectId, ByVal TwistAngle As Double) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        Dim OK As Boolean = False

        Try
            Dim vp As Viewport = tr.GetObject(ViewPortOid, OpenMode.ForWrite)

            ' The angle is in radians.
            vp.TwistAngle = TwistAngle

            OK = True

            tr.Commit()

        Catch ex As Exception
            tr.Abort()
            SolneviaMessage.ErrMessage(ex, "")

        Finally
            tr.Dispose()

        End Try

        Return OK

    End Function

    ''' <summary>
    ''' sets the view port On. Returns TRUE if sucessful FALSE on any other error.
    ''' </summary>
    ''' <param name="ViewPortOid">The view port oid.</param>
    ''' <param name="Switch">The on or off toggle.</param>
    ''' <returns></returns>
    Public Shared Function SetViewPortON(ByVal ViewPortOid As ObjectId, ByVal Switch As Boolean) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        Dim OK As Boolean = False

        Try
            Dim vp As Viewport = tr.GetObject(ViewPortOid, OpenMode.ForWrite)

            ' On controls whether the viewport displays its model-space contents, which is
            ' separate from the entity's Visible setting.
            vp.On = Switch

            OK = True

            tr.Commit()

        Catch ex As Exception
            tr.Abort()
            SolneviaMessage.ErrMessage(ex, "")

        Finally
            tr.Dispose()

        End Try

        Return OK

    End Function

    ''' <summary>
    ''' Turns Per viewport UCS off or on. Returns TRUE if sucessful FALSE on any other error.
    ''' </summary>
    ''' <param name="ViewPortOid">The view port oid.</param>
    ''' <param name="UcsPerViewport">The ucs per.</param>
    ''' <returns></returns>
    Public Shared Function SetViewPortUcsPerViewport(ByVal ViewPortOid As ObjectId, ByVal UcsPerViewport As Boolean) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        Dim OK As Boolean = False

        Try
            Dim vp As Viewport = tr.GetObject(ViewPortOid, OpenMode.ForWrite)

            vp.UcsPerViewport = UcsPerViewport

            If UcsPerViewport Then
                ' UCSVP applies to the viewport that is current when this is called; this routine
                ' does not change CVPORT.
                SysVar.SysVarInteger("UCSVP") = 1
            Else
                SysVar.SysVarInteger("UCSVP") = 0
            End If

            OK = True

            tr.Commit()

        Catch ex As Exception
            tr.Abort()
            SolneviaMessage.ErrMessage(ex, "")

        Finally
            tr.Dispose()

        End Try

        Return OK

    End Function

    ''' <summary>
    ''' Freezes the Layers in viewport.
    ''' </summary>
    ''' <param name="ViewPortOid">The view port oid.</param>
    ''' <param name="Layers">The layers.</param>
    ''' <returns></returns>
    Public Shared Function SetViewPortFreezeLayersInViewport(ByVal ViewPortOid As ObjectId, ByVal Layers() As String) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        Dim OK As Boolean = False

        Try
            Dim vp As Viewport = tr.GetObject(ViewPortOid, OpenMode.ForWrite)
            Dim LayoObj() As ObjectId = Nothing

            For i As Integer = 0 To Layers.Length - 1

                Dim LayoProp As Short
                Dim LayoObjId As ObjectId
                Dim LayoMsg As String = String.Empty

                'check the existance of the Layers and verify cleanness
                CheckLayerProp(Layers(i), LayoProp, LayoMsg, LayoObjId)

                ' The array grows by one per name and Preserve keeps the earlier ids, so
                ' LayoObj(i) lines up with Layers(i), duplicate names included.
                ReDim Preserve LayoObj(i)
                LayoObj(i) = LayoObjId

            Next

            ' An empty Layers array leaves LayoObj as Nothing, so this call throws, the error is
            ' reported and False is returned. A Nothing array fails earlier on Layers.Length in
            ' the same way.
            vp.FreezeLayersInViewport(LayoObj.GetEnumerator())

            OK = True

            tr.Commit()

        Catch ex As Exception
            tr.Abort()
            SolneviaMessage.ErrMessage(ex, "")

        Finally
            tr.Dispose()

        End Try

        Return OK

    End Function

    ''' <summary>
    ''' Returns Boolen value for frozen layer in borders viewport.
    ''' </summary>
    ''' <param name="ViewPortOid">The view port oid.</param>
    ''' <param name="LayerName">Name of the layer.</param>
    ''' <returns></returns>
    Public Shared Function IsLayerFrozenInViewport(ByVal ViewPortOid As ObjectId, ByVal LayerName As String) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        ' Starts as False, so after any reported failure the function returns False, the same
        ' answer as for a thawed layer.
        Dim isfrozen As Boolean
        Try
            Dim vp As Viewport = tr.GetObject(ViewPortOid, OpenMode.ForRead)

            Dim LayoProp As Short
            Dim LayoObjId As ObjectId
            Dim LayoMsg As String = String.Empty

            'check the existance of the Layer and verify cleanness
            CheckLayerProp(LayerName, LayoProp, LayoMsg, LayoObjId)

            isfrozen = vp.IsLayerFrozenInViewport(LayoObjId)

            tr.Commit()

        Catch ex As Exception
            tr.Abort()
            SolneviaMessage.ErrMessage(ex, "")

        Finally
            tr.Dispose()

        End Try
        Return isfrozen

    End Function

    ''' <summary>
    ''' Thaws all layers in viewport.
    ''' </summary>
    ''' <param name="ViewPortOid">The view port ooid.</param>
    ''' <returns></returns>
    Public Shared Function SetViewPortThawAllLayersInViewport(ByVal ViewPortOid As ObjectId) As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        Dim OK As Boolean = False

        Try
            Dim vp As Viewport = tr.GetObject(ViewPortOid, OpenMode.ForWrite)

            ' Clears only this viewport's freeze list; layers frozen for the whole drawing stay
            ' frozen.
            vp.ThawAllLayersInViewport()

            OK = True

            tr.Commit()

        Catch ex As Exception
            tr.Abort()
            SolneviaMessage.ErrMessage(ex, "")

        Finally
            tr.Dispose()

        End Try

        Return OK

    End Function

#End Region 'View

#End Region 'Functions

End Class
