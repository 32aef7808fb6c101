Imports System.Collections
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports IxveNia.SolneviaLibrary.SolneviaLibrary
Imports adds

''' <summary>adds (the Tools library) as the add-in calls it, one purpose group of adds.md §1 (A to R) after another.</summary>
Public Class AddsTests

    ''' <summary>
    ''' Wraps SolneviaAddLine with fixed style arguments so a test passes only the two end points
    ''' and, if needed, a layer; the error code written into err is dropped, so callers judge
    ''' success only by the returned id.
    ''' </summary>
    Private Shared Function AddLine(p1 As Point3d, p2 As Point3d, Optional layer As String = "0") As ObjectId
        Dim err As Integer
        Return SolneviaAddLine(p1, p2, layer, Nothing, "", 1, LineWeight.ByLayer, False, err)
    End Function

    ''' <summary>
    ''' Puts the text at the world origin; the mtext flag picks SolneviaAddMText over
    ''' SolneviaAddText, which lets the replace test build one entity of each kind.
    ''' </summary>
    Private Shared Function AddText(text As String, Optional mtext As Boolean = False) As ObjectId
        Return If(mtext, SolneviaAddMText(Point3d.Origin, text, False, 2.5), SolneviaAddText(Point3d.Origin, text, 2.5))
    End Function

    ''' <summary>
    ''' Keeps the order of TestHost.ModelEntities, so tests that index into the result, or compare
    ''' whole sequences, depend on entities coming back in creation order.
    ''' </summary>
    Private Shared Function Model(Of T As Entity)() As List(Of T)
        Return TestHost.ModelEntities().OfType(Of T)().ToList()
    End Function

    <Fact>
    Public Sub A_InsertBlkInsertsABlockDrawingFromTheSupportPathWithItsAttributes()
        TestHost.Start()
        ' The block must be absent first, so the later GetBlockId check shows that InsertBlk
        ' itself loaded the definition from the file.
        Assert.True(Tools.GetBlockId("kobai").IsNull)
        Dim path = Tools.FindFile("kobai.DWG")
        ' Model space is current here, so IsPaperSpace passes False; the reference goes on layer
        ' "勾配" with scale 100 and rotation 0, which the asserts below read back.
        Dim id = Tools.InsertBlk(path, New Point3d(10, 20, 0), Tools.IsPaperSpace, "勾配", 100, 0)
        Assert.False(id.IsNull)
        Assert.False(Tools.GetBlockId("kobai").IsNull)
        Dim br = Assert.Single(Model(Of BlockReference)())
        Assert.Equal(New Point3d(10, 20, 0), br.Position)
        Assert.Equal(100.0, br.ScaleFactors.X, 9)
        Assert.Equal("勾配", br.Layer)
        ' ChangeAttVal2 finds the attribute by its tag "高さ" rather than by its position.
        Assert.True(Tools.ChangeAttVal2(id, "高さ", "1.5"))
        Dim tags As ArrayList = Nothing
        Assert.True(Tools.GetAttNames(id, tags))
        ' The tags come back in the order the block stores its attributes, "底辺" before "高さ".
        Assert.Equal({"底辺", "高さ"}, tags.Cast(Of String)())
        LayoutManager.Current.CurrentLayout = "Layout1"
        ' After the switch to Layout1, IsPaperSpace is evaluated again and gives True, and a bare
        ' block name reuses the definition already loaded instead of reading the file again.
        Dim psId = Tools.InsertBlk("kobai", New Point3d(5, 5, 0), Tools.IsPaperSpace, "", 1, 0)
        Assert.Equal("kobai", Tools.GetBlockName(psId))
        ' Model space still holds only the first reference, so the second insert cannot have gone
        ' there.
        Assert.Single(Model(Of BlockReference)())
        Using tr = TestHost.Db.TransactionManager.StartTransaction()
            Dim lay = DirectCast(tr.GetObject(LayoutManager.Current.GetLayoutId("Layout1"), OpenMode.ForRead), Layout)
            ' The new reference must be owned by Layout1's block table record, which proves it
            ' landed in that layout's paper space.
            Assert.Equal(lay.BlockTableRecordId, tr.GetObject(psId, OpenMode.ForRead).OwnerId)
        End Using
    End Sub

    <Fact>
    Public Sub A_CreateMLeaderJigDrawsALeaderThroughThePickedPointsAndNothingOnEsc()
        ' The queued answers give the leader three points, (0,0), (50,30) and (80,30), and then
        ' ESC.
        TestHost.Start("アドメニュー", "0,0", "50,30", "80,30", "ESC")
        Dim id = Tools.CreateMLeaderJig("平面図", "", 0, "引出線")
        Dim ml = Assert.Single(Model(Of MLeader)())
        Assert.Equal(id, ml.ObjectId)
        Assert.Equal("引出線", ml.Layer)
        Assert.Equal("平面図", ml.MText.Contents)
        ' The picks become the leader's first and last vertices, so (50,30) can only be an inner
        ' vertex.
        Assert.Equal(New Point3d(0, 0, 0), ml.GetFirstVertex(0))
        Assert.Equal(New Point3d(80, 30, 0), ml.GetLastVertex(0))
        ' The text sits past the last pick at X 80, on the right-hand side.
        Assert.True(ml.TextLocation.X > 80)
        ' The second call gets no usable points, returns a null id and adds no leader, which the
        ' single-leader check after it confirms.
        Assert.True(Tools.CreateMLeaderJig("立面図").IsNull)
        Assert.Single(Model(Of MLeader)())
    End Sub

    <Fact>
    Public Sub A_CreateGroupHoldsTheEntitiesUnderAGeneratedName()
        TestHost.Start()
        Dim ids = {AddLine(New Point3d(0, 0, 0), New Point3d(1, 0, 0)), AddLine(New Point3d(0, 0, 0), New Point3d(0, 1, 0))}
        ' An empty name asks CreateGroup to make up a name for the group.
        Dim gid = Tools.CreateGroup(ids, "", True)
        Assert.False(gid.IsNull)
        Using tr = TestHost.Db.TransactionManager.StartTransaction()
            Dim g = DirectCast(tr.GetObject(gid, OpenMode.ForRead), Group)
            Assert.Equal(ids, g.GetAllEntityIds())
            Dim nod = DirectCast(tr.GetObject(TestHost.Db.NamedObjectsDictionaryId, OpenMode.ForRead), DBDictionary)
            Dim groups = DirectCast(tr.GetObject(nod.GetAt("ACAD_GROUP"), OpenMode.ForRead), DBDictionary)
            ' The generated name is the first entity's ObjectId string, and that string is the key
            ' under which the group is filed in ACAD_GROUP.
            Assert.True(groups.Contains(ids(0).ToString()))
        End Using
    End Sub

    <Fact>
    Public Sub B_EntMoveEntCopyAndEntArrayRectMoveAndCopyRealEntities()
        TestHost.Start()
        Dim id = AddLine(New Point3d(0, 0, 0), New Point3d(10, 0, 0))
        ' Moving from (1,2) to (4,6) shifts the line by (3,4), so it now starts at (3,4).
        Assert.True(Tools.EntMove(id, New Point3d(1, 2, 0), New Point3d(4, 6, 0)))
        ' The copy is displaced by (0,100) from the moved line, so it starts at (3,104).
        Dim copyId = Tools.EntCopy(id, New Point3d(0, 0, 0), New Point3d(0, 100, 0))
        ' Arrays the moved line in three rows 50 apart in Y and two columns 20 apart in X, giving
        ' starts (3,4), (23,4), (3,54), (23,54), (3,104) and (23,104); the original counts as one
        ' of them, so five lines are added.
        Tools.EntArrayRect(id, 3, 2, 1, 50, 20, 0)
        Dim starts = Model(Of Line)().Select(Function(l) l.StartPoint).ToList()
        ' One moved line, one copy and five array lines make 7; the start (3,104) occurs twice,
        ' once for the copy and once for the array.
        Assert.Equal(7, starts.Count)
        Assert.Contains(New Point3d(3, 4, 0), starts)
        Assert.Contains(New Point3d(3, 104, 0), starts)
        Assert.Contains(New Point3d(23, 104, 0), starts)
        Assert.Contains(New Point3d(23, 54, 0), starts)
        ' Deleting the copy leaves the original and its five array lines, which is 6.
        Assert.True(Tools.EntDel(copyId))
        Assert.Equal(6, Model(Of Line)().Count)
    End Sub

    <Fact>
    Public Sub B_EntRotateEntArrayPolarAndEntOffsetWorkAboutTheirPoints()
        TestHost.Start()
        Dim id = AddLine(New Point3d(10, 0, 0), New Point3d(20, 0, 0))
        ' A quarter turn about the origin carries the start (10,0) to (0,10).
        Assert.True(Tools.EntRotate(id, Point3d.Origin, Math.PI / 2))
        Dim l = Model(Of Line)().Single()
        Assert.True(l.StartPoint.IsEqualTo(New Point3d(0, 10, 0)))
        ' Four items spread over a full circle sit 90 degrees apart, so the rotated line is joined
        ' by copies starting at (-10,0), (0,-10) and (10,0): four lines in all.
        Tools.EntArrayPolar(id, 4, 2 * Math.PI, Point3d.Origin)
        Dim starts = Model(Of Line)().Select(Function(x) x.StartPoint).ToList()
        Assert.Equal(4, starts.Count)
        Assert.Contains(starts, Function(p) p.IsEqualTo(New Point3d(-10, 0, 0)))
        Assert.Contains(starts, Function(p) p.IsEqualTo(New Point3d(0, -10, 0)))
        ' The offset adds one parallel line, bringing the count from 4 to 5.
        Assert.True(Tools.EntOffset(id, 5))
        Assert.Equal(5, Model(Of Line)().Count)
    End Sub

    <Fact>
    Public Sub C_SelectAllWithAFilterReturnsOnlyTheMatchingEntitiesAndNothingWhenNoneMatch()
        TestHost.Start()
        AddLine(New Point3d(0, 0, 0), New Point3d(1, 0, 0), "壁")
        AddLine(New Point3d(0, 0, 0), New Point3d(2, 0, 0), "壁")
        AddLine(New Point3d(0, 0, 0), New Point3d(3, 0, 0), "0")
        Dim t = AddText("abc")
        Dim filter = {New TypedValue(DxfCode.Start, "LINE"), New TypedValue(DxfCode.LayerName, "壁")}
        ' Both filter entries must match, so only the two lines on "壁" are selected, not the line
        ' on "0" or the text.
        Assert.Equal(2, Tools.SelectAll(filter).Length)
        ' An "<or" … "or>" group around INSERT matches nothing in this drawing, and SelectAll then
        ' returns Nothing rather than an empty array.
        Assert.Null(Tools.SelectAll({New TypedValue(-4, "<or"), New TypedValue(DxfCode.Start, "INSERT"), New TypedValue(-4, "or>")}))
        ' SelectLast gives the entity added most recently, which is the text.
        Assert.Equal(t, Tools.SelectLast())
    End Sub

    <Fact>
    Public Sub C_SelectOnScreenTakesThePickedEntitiesThroughItsFilter()
        TestHost.Start()
        Dim a = AddLine(New Point3d(0, 0, 0), New Point3d(1, 0, 0))
        Dim t = AddText("abc")
        ' Entity handles typed as input stand for picking those entities; the line and the text
        ' are both offered.
        CommandLineFeed(a.Handle.ToString() & " " & t.Handle.ToString())
        ' The TEXT filter drops the picked line, so only the text id comes back.
        Dim ids = Tools.SelectOnScreen({New TypedValue(DxfCode.Start, "TEXT")}, "文字を選択")
        Assert.Equal({t}, ids)
        ' ESC cancels the single pick, which then returns a null id; the empty lines answer the
        ' prompts after it.
        CommandLineFeed("ESC", "", "")
        Assert.True(Tools.SelectOnScreenSingle({New TypedValue(DxfCode.Start, "LINE")}, "線分を選択").IsNull)
        ' With no picks given, SelectOnScreen returns Nothing instead of an empty array.
        Assert.Null(Tools.SelectOnScreen(Nothing, "オブジェクトを選択"))
        ' kw starts as "x", so the check below proves that GetKeywords wrote the default "D" back
        ' when no keyword was typed.
        Dim kw As String = "x"
        Assert.True(Tools.GetKeywords(New PromptKeywordOptions("位置 [上(U)/下(D)]", "U D"), kw, "D"))
        Assert.Equal("D", kw)
    End Sub

    <Fact>
    Public Sub D_GetIntegerGetDoubleGetDistanceAndGetAngleReadTheFedInput()
        ' The queued answers, in order: 12 for the integer, 2.5 for the double, the points 0,0 and
        ' 3,4 for the distance, 90 for the angle, and ESC for the last prompt.
        TestHost.Start("アドメニュー", "12", "2.5", "0,0", "3,4", "90", "ESC")
        Dim i As Integer, d As Double, dist As Double, ang As Double
        Assert.True(Tools.GetInteger("個数", i))
        Assert.Equal(12, i)
        Assert.True(Tools.GetDouble("倍率", d))
        Assert.Equal(2.5, d)
        Assert.True(Tools.GetDistance("距離", dist))
        ' The two points form a 3-4-5 triangle, so the distance is 5.
        Assert.Equal(5.0, dist, 9)
        Assert.True(Tools.GetAngle("角度", ang))
        ' An angle of 90 typed at the prompt comes back in radians, π/2.
        Assert.Equal(Math.PI / 2, ang, 9)
        ang = 1
        ' ESC makes GetAngle return False and leave ang at its previous value of 1.
        Assert.False(Tools.GetAngle("角度", ang))
        Assert.Equal(1.0, ang)
    End Sub

    <Fact>
    Public Sub E_CreateLayerAddsALayerThatGetLayerNamesAndCheckLayerPropSee()
        TestHost.Start()
        ' Creates the layer with ACI colour 1 and the Continuous linetype; CheckLayerProp reads
        ' back colour, linetype and layer id.
        Assert.True(Tools.CreateLayer("通り芯", CShort(1), "Continuous"))
        Dim names As ArrayList = Nothing
        Assert.True(Tools.getLayerNames(names))
        Assert.Contains("通り芯", names.Cast(Of String)())
        Dim color As Autodesk.AutoCAD.Colors.Color = Nothing, lt As String = Nothing, lid As ObjectId
        Assert.True(Tools.CheckLayerProp("通り芯", color, lt, lid))
        Assert.Equal(CShort(1), color.ColorIndex)
        Assert.Equal(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, color.ColorMethod)
        Assert.Equal("Continuous", lt)
        ' A missing layer gives False.
        Assert.False(Tools.CheckLayerProp("無い画層", color, lt, lid))
    End Sub

    <Fact>
    Public Sub E_ALayerStateIsListedAndRestored()
        TestHost.Start()
        ' GetLayer creates "壁" with colour 3 when it does not exist; later calls return its id.
        Tools.GetLayer("壁", 3)
        ' The list starts with one entry, so the False result shows no saved state names were
        ' found.
        Dim names As New ArrayList From {"x"}
        Assert.False(Tools.getLayerStateManagerNames(names))
        ' The saved state records the On and Color properties of every layer, including "壁" while
        ' it is still on.
        TestHost.Db.LayerStateManager.SaveLayerState("平面", LayerStateMasks.On Or LayerStateMasks.Color, ObjectId.Null)
        Assert.True(Tools.getLayerStateManagerNames(names))
        Assert.Equal({"平面"}, names.Cast(Of String)())
        Using tr = TestHost.Db.TransactionManager.StartTransaction()
            Dim ltr = DirectCast(tr.GetObject(Tools.GetLayer("壁", 3), OpenMode.ForWrite), LayerTableRecord)
            ' Turning the layer off after saving gives the restore something to undo.
            ltr.IsOff = True
            tr.Commit()
        End Using
        Assert.True(Tools.RestoreLayerStateManager("平面"))
        ' An unknown state name returns False and changes nothing.
        Assert.False(Tools.RestoreLayerStateManager("無い状態"))
        Using tr = TestHost.Db.TransactionManager.StartTransaction()
            ' After the restore, "壁" is on again, as it was when the state was saved.
            Assert.False(DirectCast(tr.GetObject(Tools.GetLayer("壁", 3), OpenMode.ForRead), LayerTableRecord).IsOff)
        End Using
    End Sub

    <Fact>
    Public Sub F_StylesOfEachKindAreListedAndTakeTheAnnotativeFlag()
        TestHost.Start()
        Dim dims As ArrayList = Nothing, texts As ArrayList = Nothing, leaders As ArrayList = Nothing
        ' VB's And does not short-circuit, so all three lists are filled even if one call returns
        ' False.
        Assert.True(Tools.getDimStyleNames(dims) And Tools.getTextStyleNames(texts) And Tools.getMLeaderStyleNames(leaders))
        Assert.All({dims, texts, leaders}, Sub(l) Assert.Contains("Standard", l.Cast(Of String)()))
        Assert.False(Tools.getDimStyleAnno("Standard"))
        ' And is used again so that all three styles are made annotative before the result is
        ' checked.
        Assert.True(Tools.SetDimStyleAnno("Standard", True) And Tools.SetTextStyleAnno("Standard", True) And Tools.SetMLeaderStyleAnno("Standard", True))
        Assert.True(Tools.getDimStyleAnno("Standard") And Tools.getTextStyleAnno("Standard") And Tools.getMLeaderStyleAnno("Standard"))
        ' After SetDimStyleAnno, Annotation.DimAnno reports the dimension style as annotative.
        Assert.Equal(AnnotativeStates.True, Annotation.DimAnno)
        Assert.False(Tools.SetDimStyleAnno("無いスタイル", True))
        ' An unknown multileader style gives a null id instead of raising an error.
        Assert.True(Tools.getMLeaderStyle("無いスタイル").IsNull)
        ' GetDimStyleOid returns the drawing's current dimension style, the one held by
        ' Db.Dimstyle.
        Assert.Equal(TestHost.Db.Dimstyle, Tools.GetDimStyleOid())
    End Sub

    <Fact>
    Public Sub F_TextJustifyCodesGiveTheirModesWhateverTheirCase()
        ' No drawing is started: GetTextJustify only maps a code to a pair of modes.
        Dim modes = Function(code As String)
                        Dim v As TextVerticalMode, h As TextHorizontalMode
                        Assert.True(Tools.GetTextJustify(code, v, h))
                        Return (v, h)
                    End Function
        ' In a two-letter code the first letter picks the vertical mode (T, M, B) and the second
        ' the horizontal one (L, C, R); "mc" shows that case is ignored.
        Assert.Equal((TextVerticalMode.TextTop, TextHorizontalMode.TextRight), modes("TR"))
        Assert.Equal((TextVerticalMode.TextVerticalMid, TextHorizontalMode.TextCenter), modes("mc"))
        Assert.Equal((TextVerticalMode.TextBottom, TextHorizontalMode.TextLeft), modes("BL"))
        ' A single letter sets only the horizontal mode and keeps the baseline, so "L" gives
        ' base-left and "C" gives base-centre.
        Assert.Equal((TextVerticalMode.TextBase, TextHorizontalMode.TextLeft), modes("L"))
        Assert.Equal((TextVerticalMode.TextBase, TextHorizontalMode.TextCenter), modes("C"))
    End Sub

    <Fact>
    Public Sub G_AnnotationScalesAreAddedListedAndDeleted()
        TestHost.Start()
        Dim before = Annotation.ListAnnoScales.Count
        ' 1 paper unit to 250 drawing units gives a scale of 1/250 = 0.004.
        Annotation.AddAnnoScale("1:250", 1, 250, False)
        Dim list = Annotation.ListAnnoScales
        Assert.Equal(before + 1, list.Count)
        Assert.Equal(0.004, Annotation.GetAnnoScale("1:250", list).Scale, 9)
        ' Each neighbouring pair must be in ascending Scale order, so the list comes back sorted
        ' by scale.
        Assert.True(list.Zip(list.Skip(1), Function(a, b) a.Scale <= b.Scale).All(Function(x) x))
        ' Adding an existing name keeps its old ratio (still 0.004, not 1/999); the True argument
        ' only makes it the current scale.
        Annotation.AddAnnoScale("1:250", 1, 999, True)
        Assert.Equal("1:250", Annotation.CannoScale.Name)
        Assert.Equal(0.004, Annotation.CannoScaleValue, 9)
        ' 1:1 is made current first, so 1:250 is no longer the current scale when it is deleted.
        Annotation.AddAnnoScale("1:1", 1, 1, True)
        Annotation.DeleteAnnoScales("1:250")
        Assert.Equal(before, Annotation.ListAnnoScales.Count)
    End Sub

    <Fact>
    Public Sub G_TheFavouriteScaleListIsKeptInTheRegistrySortedByScale()
        TestHost.Start()
        ' The user's favourite list lives in the registry, so it is saved here and written back in
        ' Finally whatever the asserts do.
        Dim saved = Annotation.GetRegistAnnoScaleS()
        Try
            Annotation.DeleteRegScales()
            Assert.Empty(Annotation.GetRegistAnnoScaleS())
            Annotation.AddRegScale("1:50", 1, 50)
            Annotation.AddRegScale("1:100", 1, 100)
            ' A second "1:50" is ignored: the stored entry keeps 50 drawing units, not 999.
            Annotation.AddRegScale("1:50", 1, 999)
            Dim list = Annotation.GetRegistAnnoScaleS()
            ' Sorting by scale puts 1:100 (0.01) before 1:50 (0.02).
            Assert.Equal({"1:100", "1:50"}, list.Select(Function(x) x.Name))
            Assert.Equal(50.0, list(1).DrawingUnits, 9)
            Annotation.DeleteRegScales("1:50")
            Assert.Equal({"1:100"}, Annotation.GetRegistAnnoScaleS().Select(Function(x) x.Name))
        Finally
            Annotation.RegistAnnoScaleS(saved)
        End Try
    End Sub

    <Fact>
    Public Sub H_BlockReferencesAreToldApartAndTheirFirstAttributeChanged()
        TestHost.Start()
        Dim line = AddLine(New Point3d(0, 0, 0), New Point3d(1, 0, 0))
        ' Inserting from the file defines "kobai" and places it at the origin in model space.
        Dim id = Tools.InsertBlk(Tools.FindFile("kobai.DWG"), New Point3d(0, 0, 0), False, "", 1, 0)
        Assert.True(Tools.IsBlockref(id))
        Assert.False(Tools.IsBlockref(line))
        Assert.True(Tools.IsBlkWithAtt(id))
        Assert.False(Tools.IsBlkWithAtt(line))
        Assert.Equal("kobai", Tools.GetBlockName(id))
        ' For an entity that is no block reference, GetBlockName returns Nothing.
        Assert.Null(Tools.GetBlockName(line))
        ' ChangeAttVal sets the first attribute, whatever its tag.
        Tools.ChangeAttVal(id, "3")
        Using tr = TestHost.Db.TransactionManager.StartTransaction()
            Dim br = DirectCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
            Dim first = DirectCast(tr.GetObject(br.AttributeCollection(0), OpenMode.ForRead), AttributeReference)
            ' The first attribute in the collection is "底辺", so that is the one that was changed
            ' to "3".
            Assert.Equal("底辺", first.Tag)
            Assert.Equal("3", first.TextString)
        End Using
    End Sub

    <Fact>
    Public Sub H_ABlockDrawingIsMadeByBlockAndWrittenBackByWBlock()
        TestHost.Start()
        ' The copy in the temp folder gives the block its file name as block name, and WBlock can
        ' then overwrite that file without touching the support copy.
        Dim file = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "adds_h_kobai.dwg")
        System.IO.File.Copy(Tools.FindFile("kobai.DWG"), file, True)
        Dim id = Tools.InsertBlk(file, Point3d.Origin, False, "", 1, 0)
        Assert.True(Tools.BlockExplodable("adds_h_kobai", False))
        ' Sets the definition's explode and by-layer options so that WBlock has changed entities
        ' to write back.
        Assert.True(Tools.BlockEntityBylayer("adds_h_kobai", False, True, True))
        Assert.True(Tools.WBlock("adds_h_kobai", file))
        ' WBlock of a block name not in the drawing returns False.
        Assert.False(Tools.WBlock("無いブロック", file))
        Assert.True(Tools.EntDel(id))
        ' CreateBlock with an erased entity returns a null id instead of making an empty block.
        Assert.True(Tools.CreateBlock({id}, "消えた参照", Point3d.Origin, True).IsNull)
        ' Starting again gives an empty drawing, so the next insert has to read the rewritten
        ' file.
        TestHost.Start()
        Tools.InsertBlk(file, Point3d.Origin, False, "", 1, 0)
        Using tr = TestHost.Db.TransactionManager.StartTransaction()
            Dim btr = DirectCast(tr.GetObject(Tools.GetBlockId("adds_h_kobai"), OpenMode.ForRead), BlockTableRecord)
            Dim colors = btr.Cast(Of ObjectId)().Select(Function(e) DirectCast(tr.GetObject(e, OpenMode.ForRead), Entity).ColorIndex).ToList()
            Assert.Equal(3, colors.Count)
            ' All three entities of the rewritten definition carry colour index 0, which shows
            ' that the change reached the file.
            Assert.All(colors, Sub(c) Assert.Equal(0, c))
        End Using
    End Sub

    <Fact>
    Public Sub I_UcsToWcsAndBackFollowTheCurrentUcs()
        TestHost.Start()
        Dim ed = Application.DocumentManager.MdiActiveDocument.Editor
        ' The new UCS has its origin at world (100,0,0), its X axis along world Y and its Y axis
        ' along world -X.
        ed.CurrentUserCoordinateSystem = Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis,
                                                                         New Point3d(100, 0, 0), Vector3d.YAxis, -Vector3d.XAxis, Vector3d.ZAxis)
        ' UCS (10,0,0) is the origin plus 10 along world Y, which is world (100,10,0).
        Assert.True(Tools.UcsToWcs(New Point3d(10, 0, 0)).IsEqualTo(New Point3d(100, 10, 0)))
        Assert.True(Tools.WcsToUcs(New Point3d(100, 10, 0)).IsEqualTo(New Point3d(10, 0, 0)))
        ' A vector keeps no origin, so the UCS X unit vector becomes world Y.
        Assert.True(Tools.UcsToWcs(New Vector3d(1, 0, 0)).IsEqualTo(Vector3d.YAxis))
        ' The origin (1,1) and the axis point (1,5) point the X axis along world Y, so the point 1
        ' along X lands at (1,1)+(0,1) = (1,2,0).
        Assert.True(Tools.UcsToWcs(New Point3d(1, 0, 0), New Point2d(1, 1), New Point2d(1, 5)).IsEqualTo(New Point3d(1, 2, 0)))
        ' Equal origin and axis points keep the world axes and only move the origin.
        Assert.True(Tools.WcsToUcs(New Point3d(3, 4, 0), New Point2d(1, 1), New Point2d(1, 1)).IsEqualTo(New Point3d(2, 3, 0)))
        ' Creates a named UCS at (5,5,0) with the world axes; GetUCS and getUcsName look it up by
        ' name and by id.
        Dim ucsId = Tools.CreateUcs("通り", New Point3d(5, 5, 0), Vector3d.XAxis, Vector3d.YAxis)
        Assert.Equal(ucsId, Tools.GetUCS("通り"))
        Assert.Equal("通り", Tools.getUcsName(ucsId))
        Assert.True(Tools.DelUcs("通り"))
        Assert.True(Tools.GetUCS("通り").IsNull)
    End Sub

    <Fact>
    Public Sub I_OnALayoutAViewportIsCreatedAndListed()
        TestHost.Start()
        Assert.Contains("Layout1", Tools.GetLayoutNames().Cast(Of String)())
        ' The drawing starts in model space; only the layout switch makes IsPaperSpace True.
        Assert.False(Tools.IsPaperSpace())
        LayoutManager.Current.CurrentLayout = "Layout1"
        Assert.True(Tools.IsPaperSpace())
        ' Before any viewport has been created, GetViewPorts returns Nothing.
        Assert.Null(Tools.GetViewPorts())
        Dim vp = Tools.CreateViewPort(1, False, False, 200, 150, New Point3d(150, 100, 0), "VP")
        Assert.Equal({vp}, Tools.GetViewPorts().Cast(Of ObjectId)())
        Dim props As ArrayList = Nothing
        Assert.True(Tools.ViewPortProperties(vp, props))
        ' In the properties list, entry 4 holds the width (200), entry 7 the centre Y (100) and
        ' entry 8 the name.
        Assert.Equal(200.0, CDbl(props(4)), 9)
        Assert.Equal(100.0, CDbl(props(7)), 9)
        Assert.Equal("VP", props(8))
        Assert.True(Tools.SetViewPortLocked(vp, True))
        ' A custom scale of 1/50 shows up as 0.02 in entry 1, and the lock shows up as True in
        ' entry 3.
        Assert.True(Tools.SetViewPortCustomScale(vp, 1 / 50.0))
        Assert.True(Tools.ViewPortProperties(vp, props))
        Assert.True(CBool(props(3)))
        Assert.Equal(0.02, CDbl(props(1)), 9)
    End Sub

    <Fact>
    Public Sub I_IsolateObjectsHidesTheOthersAndUnIsolateObjectsShowsThemAgain()
        TestHost.Start()
        Dim a = AddLine(New Point3d(0, 0, 0), New Point3d(1, 0, 0))
        Dim b = AddLine(New Point3d(0, 0, 0), New Point3d(0, 1, 0))
        ' Finds the entity again in model space each time, so the check reads its current Visible
        ' flag.
        Dim visible = Function(id As ObjectId) TestHost.ModelEntities().Single(Function(e) e.ObjectId = id).Visible
        Assert.True(Tools.IsNotIsolated())
        ' True keeps the given entities visible and hides every other one.
        Assert.True(Tools.IsolateObjects(True, {a}))
        Assert.True(visible(a))
        Assert.False(visible(b))
        Assert.False(Tools.IsNotIsolated())
        Assert.True(Tools.UnIsolateObjects())
        Assert.True(Tools.IsNotIsolated())
        ' False turns the choice round and hides only the given entities.
        Assert.True(Tools.IsolateObjects(False, {a}))
        Assert.False(visible(a))
        Assert.True(visible(b))
    End Sub

    <Fact>
    Public Sub I_ANamedViewIsCreatedListedAndDeleted()
        TestHost.Start()
        ' The view is defined by two corner points.
        Dim vid = Views.CreateView("北", New Point3d(0, 0, 0), New Point3d(100, 50, 0))
        Assert.False(vid.IsNull)
        Assert.True(Views.CheckView("北"))
        Dim names As ArrayList = Nothing
        Assert.True(Views.getViewNames(names))
        Assert.Contains("北", names.Cast(Of String)())
        Assert.True(Views.SetView("北"))
        Assert.True(Views.DelView("北"))
        Assert.False(Views.CheckView("北"))
    End Sub

    <Fact>
    Public Sub J_PageSetupsWrittenThroughPltConfgAreReadBackByGetPageSetup()
        TestHost.Start()
        ' With no page setups, the first element of the result is Nothing.
        Assert.Null(PlotTools.GetPageSetup()(0))
        ' Each PltConfg_ property is keyed by the page setup name, so the first assignment creates
        ' "A3横" and the rest add to it.
        Tools.PltConfg_ConfigName("A3横") = "DWG To PDF.pc3"
        Tools.PltConfg_CanonicalMediaName("A3横") = "ISO_full_bleed_A3_(420.00_x_297.00_MM)"
        Tools.PltConfg_PlotRotation("A3横") = PlotRotation.Degrees090
        Tools.PltConfg_PlotType("A3横") = PlotType.Extents
        Tools.PltConfg_CenterPlot("A3横") = True
        Tools.PltConfg_StyleSheet("A3横") = "A3.ctb"
        Tools.PltConfg_PlotOrigin("A3横") = {5.0, 7.0}
        Tools.PltConfg_PlotViewportBorders("A3横") = True
        Tools.PltConfg_SetCustomScale("A3横", 1, 100)
        Dim setups = PlotTools.GetPageSetup()
        Dim ps = Assert.Single(setups)
        ' A page setup comes back as a list of 20 values.
        Assert.Equal(20, ps.Count)
        Assert.Equal("A3横", ps(0))
        Assert.Equal("DWG To PDF.pc3", ps(1))
        Assert.True(CBool(ps(3)))
        Assert.Equal(5.0, CDbl(ps(4)))
        Assert.Equal(7.0, CDbl(ps(5)))
        ' The rotation is returned as the text "90" and the plot type as the name "acExtents".
        Assert.Equal("90", ps(6))
        Assert.Equal("acExtents", ps(7))
        Assert.Equal("A3.ctb", ps(10))
        ' The True set for viewport borders reads back as -1, which is what CInt gives for True in
        ' VB.
        Assert.Equal(-1, CInt(ps(13)))
        ' Entry 19 divided by entry 18 gives the drawing units per paper unit of the 1:100 scale,
        ' which is 100.
        Assert.Equal(100.0, CDbl(ps(19)) / CDbl(ps(18)), 9)
        Assert.Equal("A3横", Tools.PltConfg_Name("A3横"))
        ' An unknown name yields an empty string rather than Nothing.
        Assert.Equal("", Tools.PltConfg_Name("無い設定"))
    End Sub

    <Fact>
    Public Sub J_TheLayoutDialogSavesAPageSetupInADrawingWithNoneAndOffersItNextTime()
        ' The first dialog ticks "save" and names the page setup "A3保存"; the second dialog picks
        ' that name from ComboBoxPS, and its last answer cancels.
        Dim output = TestHost.Start("アドメニュー", "@CheckBoxPSsave=1", "@TextBoxPSsave=A3保存", "@CommandButtonOK",
                                    "@ComboBoxPS=A3保存", "@OK", "@CommandButtonCancel")
        ' TILEMODE 0 switches to a layout before the dialogs open.
        Application.SetSystemVariable("TILEMODE", 0)
        ' Showing the dialog twice checks that a setup saved in the first run is offered in the
        ' second.
        For i = 1 To 2
            Using frm As New valdaria.FrmSetDwg_Layout
                Application.ShowModalDialog(frm)
            End Using
        Next
        Assert.Equal("A3保存", Assert.Single(PlotTools.GetPageSetup())(0))
        Assert.Contains("○ 印刷の尺度：--------------------1/1", output.ToString())
    End Sub

    <Fact>
    Public Sub J_PlotToolsSetTheLayoutsPlotterAndPaperAndRefuseAnUnknownPlotter()
        TestHost.Start()
        Assert.Contains("DWG To PDF.pc3", PlotTools.GetPlotDeviceList().Cast(Of String)())
        Dim canon As System.Collections.Specialized.StringCollection = Nothing, local As System.Collections.Specialized.StringCollection = Nothing
        Assert.True(PlotTools.GetMediaNames("DWG To PDF.pc3", canon, local))
        ' The canonical and local media name lists run in parallel, one local name per canonical
        ' name.
        Assert.Equal(canon.Count, local.Count)
        Assert.False(PlotTools.GetMediaNames("無いプロッタ.pc3", canon, local))
        Dim a3 = canon.Cast(Of String)().First(Function(m) m.Contains("A3"))
        ' The first A3 media of this plotter measures 420 × 297.
        Assert.Equal(New Point2d(420, 297), PlotTools.GetMediaSize("DWG To PDF.pc3", a3))
        Dim layoutId = LayoutManager.Current.GetLayoutId("Layout1")
        Assert.True(PlotTools.SetLayoutPlotConfigurationName(layoutId, "DWG To PDF.pc3", a3))
        Assert.True(PlotTools.SetLayoutPlotRotation(layoutId, PlotRotation.Degrees090))
        Assert.True(PlotTools.SetLayoutPlotType(layoutId, PlotType.Extents))
        ' An unknown plotter is refused, and the layout keeps the settings made before, as the
        ' checks that follow show.
        Assert.False(PlotTools.SetLayoutPlotConfigurationName(layoutId, "無いプロッタ.pc3", a3))
        Using tr = TestHost.Db.TransactionManager.StartTransaction()
            Dim lay = DirectCast(tr.GetObject(layoutId, OpenMode.ForRead), Layout)
            Assert.Equal("DWG To PDF.pc3", lay.PlotConfigurationName)
            Assert.Equal(a3, lay.CanonicalMediaName)
            Assert.Equal(PlotRotation.Degrees090, lay.PlotRotation)
            Assert.Equal(PlotType.Extents, lay.PlotType)
        End Using
    End Sub

    <Fact>
    Public Sub J_GetPageSetupDBXReadsThePageSetupsOfADrawingFileAndNoneOfAMissingOne()
        TestHost.Start()
        Dim file = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "adds_j_pagesetups.dwg")
        ' The file's lines describe one page setup, "A1" at scale 1:50, and one line;
        ' GetPageSetupDBX reads that setup without opening the file as the current drawing.
        System.IO.File.WriteAllLines(file, {"# pagesetup=""A1"" device=""DWG To PDF.pc3"" media=""ISO_full_bleed_A1_(841.00_x_594.00_MM)"" rotation=90 type=Extents scale=1:50",
                                            "1 Line ""0"" start=0,0 end=10,0"})
        Dim ps = Assert.Single(PlotTools.GetPageSetupDBX(file))
        Assert.Equal({"A1", "DWG To PDF.pc3", "ISO_full_bleed_A1_(841.00_x_594.00_MM)"}, ps.GetRange(0, 3).Cast(Of String)())
        Assert.Equal("90", ps(6))
        Assert.Equal("acExtents", ps(7))
        ' For 1:50, entry 19 divided by entry 18 is 50.
        Assert.Equal(50.0, CDbl(ps(19)) / CDbl(ps(18)), 9)
        ' Reading the file put nothing into the current drawing's model space.
        Assert.Empty(TestHost.ModelEntities())
        AcadStandIn.DialogDriver.Start()
        ' For a file that does not exist, the result is an empty list rather than Nothing.
        Assert.Empty(PlotTools.GetPageSetupDBX(System.IO.Path.Combine(System.IO.Path.GetTempPath(), "no-such-drawing.dwg")))
    End Sub

    <Fact>
    Public Sub K_TheHostTellsItsVersionProfileAndPathsAndZoomsToAWindow()
        TestHost.Start()
        ' The version text has four characters and starts with "18".
        Assert.Equal(4, Tools.AcadVersion().Length)
        Assert.StartsWith("18", Tools.AcadVersion())
        Assert.Equal("アドメニュー", Tools.AcadActiveProfileName())
        Assert.Equal(1041, Tools.AcadLocaleId())
        Assert.Contains(TestHost.SupportFolder, Tools.AcadSupportPath().Split(";"c))
        Dim extra = System.IO.Path.GetTempPath().TrimEnd(System.IO.Path.DirectorySeparatorChar)
        ' Adding the same folder twice leaves one entry, so AcadSupportPathAdd skips folders
        ' already in the path.
        Tools.AcadSupportPathAdd(extra)
        Tools.AcadSupportPathAdd(extra)
        Assert.Equal(1, Tools.AcadSupportPath().Split(";"c).Count(Function(p) p = extra))
        Tools.StartUndoMark()
        Tools.ZoomWindow(New Point3d(0, 0, 0), New Point3d(100, 50, 0))
        Tools.EndUndoMark()
        ' The window from (0,0) to (100,50) has its centre at (50,25), and the view centre ends up
        ' there.
        Assert.Equal(New Point3d(50, 25, 0), CType(Application.GetSystemVariable("VIEWCTR"), Point3d))
    End Sub

    <Fact>
    Public Sub L_SysVarRoundTripsEachTypeAndGivesTheDefaultOnAnotherType()
        TestHost.Start()
        ' CLAYER must name an existing layer, so "壁" is created before it is made current.
        Tools.GetLayer("壁", 7)
        SysVar.SysVarString("CLAYER") = "壁"
        Assert.Equal("壁", SysVar.SysVarString("CLAYER"))
        SysVar.SysVarInteger("OSMODE") = 33
        Assert.Equal(33, SysVar.SysVarInteger("OSMODE"))
        SysVar.SysVarDouble("DIMSCALE") = 50
        Assert.Equal(50.0, SysVar.SysVarDouble("DIMSCALE"))
        ' Reading a variable through the wrong type gives that type's default: 0.0 for a double,
        ' Nothing for a string.
        Assert.Equal(0.0, SysVar.SysVarDouble("CLAYER"))
        Assert.Null(SysVar.SysVarString("DIMSCALE"))
        SysVar.SysVarPoint3d("INSBASE") = New Point3d(1, 2, 3)
        Assert.Equal(New Point3d(1, 2, 3), SysVar.SysVarPoint3d("INSBASE"))
        SysVar.SysVarPoint2d("LIMMAX") = New Point2d(841, 594)
        Assert.Equal(New Point2d(841, 594), SysVar.SysVarPoint2d("LIMMAX"))
        SysVar.SysVarString("DIMSTYLE") = "Standard"
        Assert.Equal("Standard", SysVar.SysVarString("DIMSTYLE"))
    End Sub

    <Fact>
    Public Sub M_AcadRegistrySetEnvAAndGetEnvARoundTripUnderTheProfile()
        TestHost.Start()
        Dim reg = AcadRegistry.GetInstance()
        ' SetEnvA returns the value it wrote.
        Assert.Equal("455", reg.SetEnvA("AddsTest_Pitch", "455"))
        Assert.Equal("455", reg.GetEnvA("AddsTest_Pitch"))
        ' A name that was never set reads back as Nothing.
        Assert.Null(reg.GetEnvA("AddsTest_NoSuchName"))
        Assert.Equal("1", reg.SetEnv("AddsTest_Fixed", "1"))
        Assert.Equal("1", reg.GetEnv("AddsTest_Fixed"))
    End Sub

    <Fact>
    Public Sub N_FindFileSearchesTheSupportPathAndReadTxtFileReadsItsLines()
        TestHost.Start()
        ' The directory part "nowhere" is ignored, and the file is found by name in the support
        ' folder.
        Dim found = Tools.FindFile(System.IO.Path.Combine("nowhere", "DRAWING.DAT"))
        Assert.Equal(System.IO.Path.Combine(TestHost.SupportFolder, "DRAWING.DAT"), found)
        Assert.Null(Tools.FindFile("no-such-file.dat"))
        Dim lines As ArrayList = Nothing
        Assert.True(Tools.readTxtFile("DRAWING.DAT", lines))
        Assert.True(lines.Count > 0)
        ' CheckTextData finds a line that is in the file and returns False for text that is not in
        ' it or for a missing file.
        Assert.True(Tools.CheckTextData("DRAWING.DAT", CStr(lines(0))))
        Assert.False(Tools.CheckTextData("DRAWING.DAT", "無い語句"))
        Assert.False(Tools.readTxtFile("no-such-file.dat", lines))
        Assert.False(Tools.CheckTextData("no-such-file.dat", "x"))
        ' Bs2S turns each backslash into a forward slash.
        Assert.Equal("C:/a/b", Tools.Bs2S("C:\a\b"))
        ' ACI colour 1 maps to pure red.
        Assert.Equal(System.Drawing.Color.FromArgb(255, 0, 0), Tools.Aci2Rgb(1))
    End Sub

    <Fact>
    Public Sub O_PolarPointDistancesAndTheTwoCircleIntersections()
        ' The point moves 3 along π/2 from (1,1,5) to (1,4,5); Z stays as it was.
        Assert.True(Tools.PolarPoint(New Point3d(1, 1, 5), Math.PI / 2, 3).IsEqualTo(New Point3d(1, 4, 5)))
        Assert.True(Tools.PolarPoint(New Point2d(1, 1), Math.PI, 2).IsEqualTo(New Point2d(-1, 1)))
        ' The distance from (5,4) to the line through (0,0) and (1,0), the X axis, is its Y value,
        ' 4.
        Assert.Equal(4.0, Tools.GetDistance_3Point(New Point3d(5, 4, 0), New Point3d(0, 0, 0), New Point3d(1, 0, 0)), 9)
        ' A horizontal line through the origin and a vertical line through (5,5) cross at (5,0).
        Assert.True(Tools.IntersectWith_2PointAng(New Point3d(0, 0, 0), 0, 1, New Point3d(5, 5, 0), Math.PI / 2, 1, True).IsEqualTo(New Point3d(5, 0, 0)))
        Dim i1, i2 As Point2d
        ' Circles of radius 5 about (0,0) and radius √17 about (4,0) meet where x = (25 − 17 +
        ' 16)/8 = 3 and y = ±√(25 − 9) = ±4.
        Tools.GetTriangleC(New Point2d(0, 0), New Point2d(4, 0), 5, Math.Sqrt(17), i1, i2)
        ' The intersection above the line through the two centres comes first, the one below
        ' second.
        Assert.True(i1.IsEqualTo(New Point2d(3, 4)))
        Assert.True(i2.IsEqualTo(New Point2d(3, -4)))
    End Sub

    <Fact>
    Public Sub P_XDataAndXRecordsAreWrittenAndReadBack()
        TestHost.Start()
        Dim id = AddLine(New Point3d(0, 0, 0), New Point3d(1, 0, 0))
        Assert.True(Xdata.SetXData(id, "AddMenu", {"VP1"}))
        Dim data As String() = Nothing
        Assert.True(Xdata.GetXdata(id, "AddMenu", data))
        Assert.Equal({"VP1"}, data)
        ' A single number can be written as xdata; it reads back as the string "100".
        Assert.True(Xdata.SetXData(id, "AddMenu", CObj(100.0)))
        Assert.True(Xdata.GetXdata(id, "AddMenu", data))
        Assert.Equal({"100"}, data)
        ' Xdata is looked up by application name, so "Other" finds nothing.
        Assert.False(Xdata.GetXdata(id, "Other", data))
        ' The xrecord is stored on the entity under the key "鉄骨" and its strings come back in the
        ' order written.
        Assert.True(Xdata.SetXrecord(id, "鉄骨", {"H-100x100", "2"}))
        Dim rec As String() = Nothing
        Assert.True(Xdata.GetXrecord(id, "鉄骨", rec))
        Assert.Equal({"H-100x100", "2"}, rec)
        Assert.False(Xdata.GetXrecord(id, "無い", rec))
    End Sub

    <Fact>
    Public Sub Q_XMLaddsReadsASteelCatalogue()
        TestHost.Start()
        Dim xml = XMLadds.GetInstance()
        ' The catalogue is loaded from the LISP\Catalog folder under the support folder, and its
        ' root element is Sections.
        Assert.True(xml.LoadXMLfile(System.IO.Path.Combine(TestHost.SupportFolder, "LISP", "Catalog", "H形鋼.xml")))
        Assert.Equal("Sections", xml.RootXmlNode.Name)
        Dim first = xml.RootXmlNode.SelectSingleNode("Section")
        Assert.Equal("H-100x100x6x8", first.SelectSingleNode("Name").InnerText)
        Assert.Equal("100", first.SelectSingleNode("A").InnerText)
        Using x2 As New XMLadds2()
            Assert.True(x2.LoadXML("<Sections><Section><Name>L-50</Name></Section></Sections>"))
            ' AddChildElem appends a second Section after the one already in the document.
            Dim child = XMLadds2.AddChildElem(x2.XmlDoc, x2.RootXmlNode, "Section", "")
            Assert.Equal(2, x2.RootXmlNode.ChildNodes.Count)
            Dim sec As Xml.XmlNode = x2.RootXmlNode.FirstChild
            DirectCast(sec, Xml.XmlElement).SetAttribute("type", "1")
            ' CheckChildElem returns the same node it was given, and the "type" attribute set
            ' before the calls survives both of them.
            Assert.Same(sec, XMLadds2.CheckChildElem(x2.XmlDoc, sec, {"Name"}, "type"))
            Assert.Same(sec, XMLadds2.CheckChildElem(x2.XmlDoc, sec, {"Name", "A"}, "type"))
            Assert.Equal("1", DirectCast(sec, Xml.XmlElement).GetAttribute("type"))
        End Using
    End Sub

    <Fact>
    Public Sub R_ReplaceTextChangesTextAndMTextAndErasesWhatIsLeftEmpty()
        TestHost.Start()
        Dim t = AddText("1階平面図")
        Dim m = AddText("1階{\fMS;平面}", True)
        Dim gone = AddText("1階")
        AddLine(New Point3d(0, 0, 0), New Point3d(1, 0, 0))
        ' All three texts contain "1階"; the count is a Long, and the text left with nothing in it
        ' is erased.
        Assert.Equal(3L, FandR.ReplaceText("1階", "", FandR.EntityTypes.AllEntities))
        Assert.Equal("平面図", Model(Of DBText)().Single().TextString)
        ' Only the plain "1階" is taken out of the MText; its formatting codes stay in place.
        Assert.Equal("{\fMS;平面}", Model(Of MText)().Single().Contents)
        ' With the ids given, only those two entities are searched, and both contain "平面".
        Assert.Equal(2L, FandR.ReplaceText("平面", "立面", FandR.EntityTypes.TEXT Or FandR.EntityTypes.MTEXT, {t, m}))
        ' No dimensions exist, so the DIMENSION filter replaces nothing.
        Assert.Equal(0L, FandR.ReplaceText("平面", "立面", FandR.EntityTypes.DIMENSION))
    End Sub

    Private Shared Sub CommandLineFeed(ParamArray lines As String())
        ' Queues lines for the command-line prompts that follow.
        AcadStandIn.CommandLine.FeedLines(lines)
    End Sub

End Class
