' Static helpers that work on the active drawing. They refresh or activate a viewport, create,
' delete and look up named UCS records, and build matrices that convert between world coordinates
' and either the current UCS or a 2D frame set by two points. The region at the end reads and
' writes page setup plot settings through ComTools. Each database method starts its own
' transaction, commits on success, and on an AutoCAD exception aborts and reports through
' ErrMessage. It then disposes the transaction in Finally and returns a default value. The point
' and vector converters get their matrix from GetUcsMatrix, and WcsToUcs uses its inverse.
Option Compare Text
Option Explicit On
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Class Tools

    '/ <summary>
    '/ viewport にupdate displayの命令を出す
    '/ </summary>
    '/ <param name="ViewPortOid">viewport object id</param>
    '/ <returns>正常終了した場合 true</returns>
    '/ <remarks></remarks>
    Public Shared Function SetViewPortUpdateDisplay(ByVal ViewPortOid As ObjectId) As Boolean
        ' Works on whichever document is active at the moment of the call, not on one fixed
        ' document.
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        Dim b_CallSeted As Boolean = False

        Try
            ' If the id is not a Viewport, DirectCast throws InvalidCastException, which is not an
            ' AutoCAD runtime exception. It passes to the caller, and Finally still disposes the
            ' transaction.
            Dim vp As Viewport = DirectCast(tr.GetObject(ViewPortOid, OpenMode.ForWrite), Viewport)
            vp.UpdateDisplay()
            ' The flag is set only after UpdateDisplay returns, so False means opening the
            ' viewport or updating its display threw.
            b_CallSeted = True

            tr.Commit()


        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Abort discards anything opened for write. Finally disposes the transaction on both
            ' the success path and the failure path.
            tr.Abort()
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
        Finally
            tr.Dispose()
        End Try

        Return b_CallSeted
    End Function

    '/ <summary>
    '/ VPACTIVE を発行します
    '/ </summary>
    '/ <param name="ViewPortOid">viewport object id</param>
    '/ <returns>正常終了した場合 true</returns>
    '/ <remarks></remarks>
    Public Shared Function SetActivePViewport(ByVal ViewPortOid As ObjectId) As Boolean
        Dim bResult As Boolean = False
        Try
            ' A new ComTools is made for each call, and Using disposes it even when
            ' ActivePViewport throws. Exceptions that are not AutoCAD runtime exceptions are not
            ' caught and reach the caller.
            Using cmTool As New ComTools '初期化
                cmTool.ActivePViewport(ViewPortOid)

                ' The result is True only when ActivePViewport returned without throwing. The
                ' screen update below runs only on that path.
                bResult = True

                '変更をスクリーンに反映させる
                Application.UpdateScreen()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
        Finally
        End Try
        Return bResult
    End Function


    '/ <summary>
    '/ UCSの作成
    '/ </summary>
    '/ <param name="UcsName">登録するUCS名</param>
    '/ <param name="BPnt">UCS原点</param>
    '/ <param name="Vx">X軸方向</param>
    '/ <param name="Vy">Y軸方向</param>
    '/ <returns>Id</returns>
    '/ <remarks></remarks>
    Public Shared Function CreateUcs(ByVal UcsName As String, ByVal BPnt As Point3d, ByVal Vx As Vector3d, ByVal Vy As Vector3d) As ObjectId
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        ' A new ObjectId is the null id. It is returned when the name already exists or when the
        ' transaction fails, so a caller cannot tell these apart and should use GetUCS to fetch an
        ' existing record.
        Dim oId As New ObjectId

        Try
            ' The table is opened for write because Add changes it. The False argument refuses an
            ' erased table.
            Dim ucsTbl As UcsTable = DirectCast(tr.GetObject(db.UcsTableId, OpenMode.ForWrite, False), UcsTable)
            ' When the name is already present nothing is changed: the existing record keeps its
            ' origin and axes, and no message is shown.
            If ucsTbl.Has(UcsName) = False Then '未登録なら・・
                Dim NewUcs As New UcsTableRecord
                NewUcs.Name = UcsName
                NewUcs.Origin = BPnt
                ' The axes are stored exactly as given; nothing here normalizes them or checks
                ' that they are perpendicular.
                NewUcs.XAxis = Vx
                NewUcs.YAxis = Vy

                oId = ucsTbl.Add(NewUcs)
                ' The new record is registered with the running transaction, so it is committed or
                ' discarded together with the table change. This must follow Add.
                tm.AddNewlyCreatedDBObject(NewUcs, True)
                IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("UCS '" & UcsName & "' を作成しました")
            End If

            tr.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            tr.Abort()
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
        Finally
            tr.Dispose()
            ' The result is assigned in Finally, so the function returns oId on every path that
            ' does not throw out of the method.
            CreateUcs = oId
        End Try

    End Function

    '/ <summary>
    '/ UCSの削除
    '/ </summary>
    '/ <param name="UcsName">UCS名</param>
    '/ <returns>結果：True：削除成功、False：削除失敗</returns>
    '/ <remarks></remarks>
    Public Shared Function DelUcs(ByVal UcsName As String) As Boolean
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim bResult As Boolean = False

        Try
            Dim ucsTbl As UcsTable = DirectCast(tr.GetObject(db.UcsTableId, OpenMode.ForWrite, False), UcsTable)

            If ucsTbl.Has(UcsName) Then '登録なら・・
                ' GetUCS starts its own transaction, nested inside tr, only to resolve the name to
                ' an id.
                Dim oId As ObjectId = GetUCS(UcsName)
                Dim UcsTblRec As UcsTableRecord = DirectCast(tr.GetObject(oId, OpenMode.ForWrite), UcsTableRecord)

                'プロパティが変更可能になっている事を確認

                Dim lockedObj As DBObject = tm.GetObject(oId, OpenMode.ForWrite, True)

                ' Erase(True) marks the record erased inside this transaction. The erase is
                ' committed below whether or not the check that follows succeeds.
                lockedObj.Erase(True)

                ucsTbl = DirectCast(tr.GetObject(db.UcsTableId, OpenMode.ForRead, False), UcsTable)

                ' True is returned only if the table no longer reports the name after the erase.
                ' Otherwise the method returns False even though the commit still happens.
                If ucsTbl.Has(UcsName) = False Then
                    bResult = True
                    ucsTbl = Nothing
                    IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("UCS '" & UcsName & "' を削除しました")
                End If


            End If

            tr.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' On failure both the exception and a named failure message are shown, and False is
            ' returned.
            tr.Abort()
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
            IxveNia.SolneviaEditorInput.SolneviaMessage.AcadMessage("UCS '" & UcsName & "' の削除に失敗しました")
        Finally
            tr.Dispose()
        End Try
        Return bResult
    End Function

    '/ <summary>
    '/ UCSのX軸方向を取得します
    '/ </summary>
    '/ <param name="UCSid">ObjectId</param>
    '/ <returns>Vector3d</returns>
    '/ <remarks></remarks>
    Public Shared Function getUcsXaxis(ByVal UCSid As ObjectId) As Vector3d
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        ' A new Vector3d is the zero vector. It is what callers get when the id cannot be opened
        ' as a UcsTableRecord.
        Dim v3d As New Vector3d

        Try

            Dim UcsTblRec As UcsTableRecord = DirectCast(tr.GetObject(UCSid, OpenMode.ForRead), UcsTableRecord)
            v3d = UcsTblRec.XAxis


            tr.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            tr.Abort()
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
        Finally
            tr.Dispose()
            ' The result is assigned in Finally, so the method returns the zero vector after an
            ' abort.
            getUcsXaxis = v3d
        End Try
    End Function


    '/ <summary>
    '/ UCS名の一覧を取得します
    '/ </summary>
    '/ <returns>
    '/     True： UCS 名のコレクション
    '/      異常終了 : nothing
    '/ </returns>
    Public Shared Function getUcsNames() As ArrayList
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        ' Stays Nothing unless at least one name was collected. An empty table and a failed read
        ' both return Nothing, so callers must test for Nothing before using Count.
        Dim rArray As ArrayList = Nothing

        Try
            Dim arNames As New ArrayList
            Dim sTable As UcsTable = DirectCast(tr.GetObject(db.UcsTableId, OpenMode.ForRead), UcsTable)

            ' Each record is opened for read only to copy its name; names are added in the table's
            ' enumeration order.
            For Each sOId As ObjectId In sTable
                Dim sTblRec As UcsTableRecord = DirectCast(tr.GetObject(sOId, OpenMode.ForRead), UcsTableRecord)
                arNames.Add(sTblRec.Name)
            Next sOId

            If arNames.Count > 0 Then
                rArray = arNames
            End If

            tr.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            tr.Abort()
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
        Finally
            tr.Dispose()
        End Try

        Return rArray

    End Function

    '/ <summary>
    '/ UCSを取得する
    '/ </summary>
    '/ <param name="UCSname">UCS名</param>
    '/ <returns>ObjectId </returns>
    '/ <remarks></remarks>
    Public Shared Function GetUCS(ByVal UCSname As String) As ObjectId
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        Dim oId As New ObjectId

        Try
            Dim ucsTbl As UcsTable = DirectCast(tr.GetObject(db.UcsTableId, OpenMode.ForRead, False), UcsTable)

            ' Checking Has first keeps a missing name away from the indexer. A missing name
            ' returns the null ObjectId, the same value as a failure.
            If ucsTbl.Has(UCSname) Then '登録されてる？
                Dim ucs1 As ObjectId = ucsTbl(UCSname)
                oId = ucs1

            End If

            tr.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            tr.Abort()
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")
        Finally
            tr.Dispose()
        End Try
        Return oId
    End Function

    '/ <summary>
    '/ UCS名の取得（UCSid想定）
    '/ </summary>
    '/ <param name="UcsId">UCSのid</param>
    '/ <returns></returns>
    '/ <remarks></remarks>
    Public Shared Function getUcsName(ByVal UcsId As ObjectId) As String
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        Dim sName As String = String.Empty

        Try
            Dim ucsTbl As UcsTable = DirectCast(tr.GetObject(db.UcsTableId, OpenMode.ForRead), UcsTable)

            ' Has(ObjectId) checks that the id belongs to the UCS table. An id of any other object
            ' returns an empty string instead of reaching the cast below.
            If ucsTbl.Has(UcsId) Then '登録なら・・

                Dim UcsTblRec As UcsTableRecord = DirectCast(tr.GetObject(UcsId, OpenMode.ForRead), UcsTableRecord)
                sName = UcsTblRec.Name

            End If

            tr.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            tr.Abort()
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")

        Catch ex As System.Exception
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage("")

        Finally
            tr.Dispose()
        End Try

        Return sName

    End Function


    '/ <summary>
    '/ モデル空間のオブジェクトをGET
    '/ </summary>
    '/ <returns>ObjectId</returns>
    '/ <remarks></remarks>
    Public Shared Function GetoIdModelSpace() As ObjectId
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As TransactionManager = db.TransactionManager
        Dim tr As Transaction = tm.StartTransaction()
        ' Left as the null id if the lookup fails.
        Dim modelSpaceId As ObjectId

        Try
            Dim bt As BlockTable = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead, False), BlockTable)
            ' The model space record is found by the BlockTableRecord.ModelSpace name and opened
            ' for read only to read its ObjectId.
            Dim btr As BlockTableRecord = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead, False), BlockTableRecord)
            modelSpaceId = btr.ObjectId

            tr.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            tr.Abort()
            IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, "")

        Finally
            tr.Dispose()
        End Try

        Return modelSpaceId
    End Function

    '/ <summary>
    '/ 現在の空間がペーパー空間か否か？
    '/ </summary>
    '/ <returns>TrueFalse</returns>
    '/ <remarks></remarks>
    Public Shared Function IsPaperSpace() As Boolean
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim bPaper As Boolean = False

        ' TileMode on means the Model tab is current, so the answer is model space without
        ' checking viewports.
        If db.TileMode Then
            Return (False)
        End If

        ' On a layout, the editor's current viewport is the paper space viewport only when paper
        ' space itself is active. With a floating viewport active, the method falls through and
        ' returns False.
        If db.PaperSpaceVportId = ed.CurrentViewportObjectId Then
            Return (True)
        End If

        '判定出来ず
        Return (bPaper)

    End Function

    '/ <summary>
    '/ 現在のUCSから世界座標への変換マトリックス作成
    '/ </summary>
    '/ <returns></returns>
    '/ <remarks></remarks>
    Public Shared Function GetUcsMatrix() As Matrix3d
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim ucsOrg As Point3d
        Dim ucsXdir As Vector3d
        Dim ucsYdir As Vector3d

        ' Paper space keeps its own UCS in the PUCS system variables. Model space, including a
        ' floating viewport on a layout, uses the UCS variables.
        If IsPaperSpace() Then
            ucsOrg = db.Pucsorg
            ucsXdir = db.Pucsxdir
            ucsYdir = db.Pucsydir
        Else
            ucsOrg = db.Ucsorg
            ucsXdir = db.Ucsxdir
            ucsYdir = db.Ucsydir
        End If

        ' The Z axis is X cross Y: for X=(1,0,0) and Y=(0,1,0) it gives (0,0,1), which keeps the
        ' frame right-handed.
        Dim ucsZdir As Vector3d = ucsXdir.CrossProduct(ucsYdir)

        ' Maps the world frame onto the UCS frame, so applying the matrix to UCS coordinates gives
        ' world coordinates. For example, with origin (10,5,0) and world-aligned axes, (1,2,0)
        ' becomes (11,7,0).
        Return (Matrix3d.AlignCoordinateSystem(Point3d.Origin, _
                                               Vector3d.XAxis, _
                                               Vector3d.YAxis, _
                                               Vector3d.ZAxis, _
                                               ucsOrg, _
                                               ucsXdir, _
                                               ucsYdir, _
                                               ucsZdir))
    End Function

    '/ <summary>
    '/ 現在のUCSから世界座標への変換マトリックス作成
    '/ </summary>
    '/ <param name="Origin">新しい原点（2D少なくともX方向の決定に）</param>
    '/ <param name="PntOnAxis">現在のUCS上のX軸上の座標（2D少なくともX方向の決定に）</param>
    '/ <returns>Matrix3d</returns>
    '/ <remarks></remarks>
    Public Shared Function GetUcsMatrix(ByVal Origin As Point2d, ByVal PntOnAxis As Point2d) As Matrix3d
        Try
            ' When Origin equals PntOnAxis the X direction is undefined, so only the origin is
            ' moved and the world axes are kept. Matrix3d is a structure, so callers get its
            ' default value when an AutoCAD exception is caught below, and the two-point
            ' UcsToWcs and WcsToUcs overloads use whatever comes back.
            If Origin.Equals(PntOnAxis) Then Return (Matrix3d.Displacement(New Vector3d(Origin.X, Origin.Y, 0)))
            ' The X direction runs from Origin to PntOnAxis. For Origin (1,1) and PntOnAxis (4,5),
            ' vx is (3,4) with length 5, so vectorX is (0.6,0.8,0).
            Dim vx As New Vector2d(PntOnAxis.X - Origin.X, PntOnAxis.Y - Origin.Y)
            Dim l_v As Double = vx.Length
            Dim vectorX As New Vector3d(vx.X / l_v, vx.Y / l_v, 0)
            ' Rotating a quarter turn counter-clockwise gives the Y direction. Here (3,4) becomes
            ' (-4,3), normalized to (-0.8,0.6,0).
            Dim vy As Vector2d = vx.RotateBy(System.Math.PI / 2)
            l_v = vy.Length
            Dim vectorY As New Vector3d(vy.X / l_v, vy.Y / l_v, 0)
            ' For the example, Z is 0.6*0.6 - 0.8*(-0.8) = 1, so it is (0,0,1) and the frame stays
            ' in the XY plane.
            Dim vectorZ As Vector3d = vectorX.CrossProduct(vectorY)
            ' The frame lies at Z=0. With the example, the frame point (1,0,0) maps to world
            ' (1.6,1.8,0).
            Dim pt3d As New Point3d(Origin.X, Origin.Y, 0)
            Return (Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis, pt3d, vectorX, vectorY, vectorZ))
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Function

    '/ <summary>
    '/ Ucs座標をWorld座標に変換
    '/ </summary>
    '/ <param name="Pnt">Point3d:処理対象座標</param>
    '/ <returns>Point3d</returns>
    '/ <remarks></remarks>
    Public Shared Function UcsToWcs(ByVal Pnt As Point3d) As Point3d
        ' The current UCS is read again on each call, so the result follows UCS changes made
        ' between calls.
        Dim ucsToWcsMat As Matrix3d = GetUcsMatrix()
        UcsToWcs = Pnt.TransformBy(ucsToWcsMat)
    End Function

    '/ <summary>
    '/ Ucs座標をWorld座標に変換
    '/ </summary>
    '/ <param name="Pnt">Point3d:処理対象座標</param>
    '/ <param name="Origin">Point2d:新しい原点</param>
    '/ <param name="PntOnAxis">Point2d:Pntの存在するUCS上の座標（X軸の定義）</param>
    '/ <returns>Point3d</returns>
    '/ <remarks></remarks>
    Public Shared Function UcsToWcs(ByVal Pnt As Point3d, ByVal Origin As Point2d, ByVal PntOnAxis As Point2d) As Point3d
        ' When Origin equals PntOnAxis, the matrix from GetUcsMatrix only moves the origin and
        ' keeps the world axes.
        Dim ucsToWcsMat As Matrix3d = GetUcsMatrix(Origin, PntOnAxis)
        UcsToWcs = Pnt.TransformBy(ucsToWcsMat)
    End Function


    '/ <summary>
    '/ Ucs座標をWorld座標に変換
    '/ </summary>
    '/ <param name="Vec">Vector3d:処理対象ベクトル</param>
    '/ <returns>Vector3d</returns>
    '/ <remarks></remarks>
    Public Shared Function UcsToWcs(ByVal Vec As Vector3d) As Vector3d
        ' Transforming a vector ignores the translation part, so only the axes apply. A UCS vector
        ' (1,0,0) becomes the UCS X direction in world terms.
        Dim ucsToWcsMat As Matrix3d = GetUcsMatrix()
        UcsToWcs = Vec.TransformBy(ucsToWcsMat)
    End Function

    '/ <summary>
    '/ World座標をUcs座標に変換
    '/ </summary>
    '/ <param name="Pt">Point3d:処理対象座標</param>
    '/ <returns>Point3d</returns>
    '/ <remarks></remarks>
    Public Shared Function WcsToUcs(ByVal Pt As Point3d) As Point3d
        ' The inverse maps world to UCS. With UCS origin (10,5,0) and world-aligned axes, the
        ' world point (11,7,0) becomes (1,2,0).
        Return (Pt.TransformBy(GetUcsMatrix().Inverse()))
    End Function

    '/ <summary>
    '/ World座標をUcs座標に変換
    '/ </summary>
    '/ <param name="Pt">Point3d:処理対象座標</param>
    '/ <param name="Origin">Point2d:新しい原点</param>
    '/ <param name="PntOnAxis">Point2d:Pntの存在するUCS上の座標（X軸の定義）</param>
    '/ <returns>Point3d</returns>
    '/ <remarks></remarks>
    Public Shared Function WcsToUcs(ByVal Pt As Point3d, ByVal Origin As Point2d, ByVal PntOnAxis As Point2d) As Point3d
        ' Inherits the origin-only case from GetUcsMatrix when Origin equals PntOnAxis.
        Return (Pt.TransformBy(GetUcsMatrix(Origin, PntOnAxis).Inverse()))
    End Function

#Region "印刷レイアウトをName指定でAEProperty変更機能"

    '=====================================================================
    '2010/02/05 印刷レイアウト（Layout）の情報をあつかう
    '=====================================================================

    Public Shared Property PltConfg_Name(ByVal PageSetupName As String) As String

        Get
            ' Every property in this region follows one pattern. A fresh ComTools is created for
            ' each get or set with the page setup name, and Using disposes it even if the call
            ' throws. Nothing is cached between accesses, and exceptions are not caught here.
            Using cmTool As New ComTools '初期化
                Return cmTool(PageSetupName)
            End Using
        End Get

        Set(ByVal value As String)
            ' The setter does not read the value back, so a caller cannot tell from here whether
            ' ComTools kept it.
            Using cmTool As New ComTools '初期化
                cmTool(PageSetupName) = value
            End Using
        End Set

    End Property

    ''' <summary>
    ''' Reading and then writing the same setting creates two separate ComTools instances, one per
    ''' access.
    ''' </summary>
    Public Shared Property PltConfg_ConfigName(ByVal PageSetupName As String) As String

        Get
            Using cmTool As New ComTools '初期化
                Return (cmTool.PltConfg_ConfigName(PageSetupName))
            End Using
        End Get

        Set(ByVal value As String)
            Using cmTool As New ComTools '初期化
                cmTool.PltConfg_ConfigName(PageSetupName) = value
            End Using
        End Set

    End Property

    Public Shared Property PltConfg_CanonicalMediaName(ByVal PageSetupName As String) As String

        Get
            Using cmTool As New ComTools '初期化
                Return (cmTool.PltConfg_CanonicalMediaName(PageSetupName))
            End Using
        End Get

        Set(ByVal value As String)
            Using cmTool As New ComTools '初期化
                cmTool.PltConfg_CanonicalMediaName(PageSetupName) = value
            End Using
        End Set

    End Property

    ''' <summary>
    ''' The array returned by the getter is what ComTools hands back. Changing its elements does not
    ''' call the setter; a new array must be assigned to apply a change.
    ''' </summary>
    Public Shared Property PltConfg_PlotOrigin(ByVal PageSetupName As String) As Double()

        Get
            Using cmTool As New ComTools '初期化
                Return cmTool.PltConfg_PlotOrigin(PageSetupName)
            End Using
        End Get

        Set(ByVal value As Double())
            Using cmTool As New ComTools '初期化
                cmTool.PltConfg_PlotOrigin(PageSetupName) = value
            End Using
        End Set

    End Property

    ''' <summary>
    ''' Uses the AutoCAD PlotRotation enumeration on both get and set, passed straight to ComTools.
    ''' </summary>
    Public Shared Property PltConfg_PlotRotation(ByVal PageSetupName As String) As PlotRotation

        Get
            Using cmTool As New ComTools '初期化
                Return cmTool.PltConfg_PlotRotation(PageSetupName)
            End Using
        End Get

        Set(ByVal value As PlotRotation)
            Using cmTool As New ComTools '初期化
                cmTool.PltConfg_PlotRotation(PageSetupName) = value
            End Using
        End Set

    End Property

    ''' <summary>
    ''' Uses the AutoCAD PlotType enumeration. Changing several settings of one page setup takes one
    ''' ComTools round trip per assignment.
    ''' </summary>
    Public Shared Property PltConfg_PlotType(ByVal PageSetupName As String) As PlotType

        Get
            Using cmTool As New ComTools '初期化
                Return cmTool.PltConfg_PlotType(PageSetupName)
            End Using
        End Get

        Set(ByVal value As PlotType)
            Using cmTool As New ComTools '初期化
                cmTool.PltConfg_PlotType(PageSetupName) = value
            End Using
        End Set

    End Property

    ''' <summary>
    ''' Boolean settings such as this one are passed to and from ComTools unchanged.
    ''' </summary>
    Public Shared Property PltConfg_CenterPlot(ByVal PageSetupName As String) As Boolean

        Get
            Using cmTool As New ComTools '初期化
                Return cmTool.PltConfg_CenterPlot(PageSetupName)
            End Using
        End Get

        Set(ByVal value As Boolean)
            Using cmTool As New ComTools '初期化
                cmTool.PltConfg_CenterPlot(PageSetupName) = value
            End Using
        End Set

    End Property

    Public Shared Property PltConfg_PlotWithPlotStyles(ByVal PageSetupName As String) As Boolean

        Get
            Using cmTool As New ComTools '初期化
                Return cmTool.PltConfg_PlotWithPlotStyles(PageSetupName)
            End Using
        End Get

        Set(ByVal value As Boolean)
            Using cmTool As New ComTools '初期化
                cmTool.PltConfg_PlotWithPlotStyles(PageSetupName) = value
            End Using
        End Set

    End Property

    Public Shared Property PltConfg_ShowPlotStyles(ByVal PageSetupName As String) As Boolean

        Get
            Using cmTool As New ComTools '初期化
                Return cmTool.PltConfg_ShowPlotStyles(PageSetupName)
            End Using
        End Get

        Set(ByVal value As Boolean)
            Using cmTool As New ComTools '初期化
                cmTool.PltConfg_ShowPlotStyles(PageSetupName) = value
            End Using
        End Set

    End Property

    ''' <summary>
    ''' The style sheet value is a string passed through unchanged.
    ''' </summary>
    Public Shared Property PltConfg_StyleSheet(ByVal PageSetupName As String) As String

        Get
            Using cmTool As New ComTools '初期化
                Return cmTool.PltConfg_StyleSheet(PageSetupName)
            End Using
        End Get

        Set(ByVal value As String)
            Using cmTool As New ComTools '初期化
                cmTool.PltConfg_StyleSheet(PageSetupName) = value
            End Using
        End Set

    End Property

    ''' <summary>
    ''' Uses the AutoCAD PlotPaperUnit enumeration, passed straight through to ComTools.
    ''' </summary>
    Public Shared Property PltConfg_PaperUnits(ByVal PageSetupName As String) As PlotPaperUnit

        Get
            Using cmTool As New ComTools '初期化
                Return cmTool.PltConfg_PaperUnits(PageSetupName)
            End Using
        End Get

        Set(ByVal value As PlotPaperUnit)
            Using cmTool As New ComTools '初期化
                cmTool.PltConfg_PaperUnits(PageSetupName) = value
            End Using
        End Set

    End Property

    ''' <summary>
    ''' The last setting in the region; like the others it keeps no state in Tools between calls.
    ''' </summary>
    Public Shared Property PltConfg_PlotHidden(ByVal PageSetupName As String) As Boolean

        Get
            Using cmTool As New ComTools '初期化
                Return cmTool.PltConfg_PlotHidden(PageSetupName)
            End Using
        End Get

        Set(ByVal value As Boolean)
            Using cmTool As New ComTools '初期化
                cmTool.PltConfg_PlotHidden(PageSetupName) = value
            End Using
        End Set

    End Property

#End Region
End Class
