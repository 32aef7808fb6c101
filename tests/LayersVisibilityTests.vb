Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Customization
Imports System.IO
Imports System.Xml.Linq
Imports AcadStandIn
Imports valdaria

''' <summary>Purge, scale list, annotative conversion, layer change, layer toolbars, view by object type and
''' isolate/hide, from what their commands run after the licence gate.</summary>
Public Class LayersVisibilityTests

    ''' <summary>Appends an entity to model space or to the named block definition (made when missing).</summary>
    Private Shared Function Add(e As Entity, Optional owner As String = BlockTableRecord.ModelSpace) As ObjectId
        Using tr = TestHost.Db.TransactionManager.StartTransaction()
            ' The block table is opened for write because a missing owner block is added to it
            ' before the entity is appended.
            Dim bt = DirectCast(tr.GetObject(TestHost.Db.BlockTableId, OpenMode.ForWrite), BlockTable)
            If Not bt.Has(owner) Then
                Dim b As New BlockTableRecord() With {.Name = owner}
                bt.Add(b)
                tr.AddNewlyCreatedDBObject(b, True)
            End If
            Dim id = DirectCast(tr.GetObject(bt(owner), OpenMode.ForWrite), BlockTableRecord).AppendEntity(e)
            tr.AddNewlyCreatedDBObject(e, True)
            tr.Commit()
            Return id
        End Using
    End Function

    Private Shared Function NewLine(y As Double, Optional layer As String = "0") As Line
        ' Each line is 100 long along x at height y, on layer 0 unless another layer is named.
        Return New Line(New Point3d(0, y, 0), New Point3d(100, y, 0)) With {.Layer = layer}
    End Function

    Private Shared Sub Show(frm As System.Windows.Forms.Form, ParamArray input As String())
        ' The lines become the host's input, joined by line feeds, so the modal dialog reads them
        ' one per control action. Using disposes the form once the dialog returns.
        HostIO.Input = New StringReader(String.Join(vbLf, input))
        Using frm
            Application.ShowModalDialog(frm)
        End Using
    End Sub

    Private Shared Function Obj(Of T As DBObject)(id As ObjectId) As T
        Return DirectCast(id.GetObject(OpenMode.ForRead), T)
    End Function

    ' ---------------------------------------------------------------- ADDS_PURGEA

    <Fact>
    Public Sub PurgeAllRemovesUnusedBlocksEmptyGroupsAndLayerFiltersAndReportsTheCounts()
        Dim output = TestHost.Start()
        ' B1 and B2 each hold one line, and only B2 gets a reference below, so only B1 is unused.
        Add(NewLine(0), "B1")
        Add(NewLine(0), "B2")
        Dim used = Add(New BlockReference(Point3d.Origin, DirectCast(TestHost.Db.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)("B2")))
        ' G1 has no members while G2 holds the used reference, so only G1 counts as empty.
        adds.Tools.CreateGroup(New ObjectId() {}, "G1")
        adds.Tools.CreateGroup({used}, "G2")
        Dim filters = TestHost.Db.LayerFilters
        filters.Root.NestedFilters.Add(New Autodesk.AutoCAD.LayerManager.LayerFilter() With {.Name = "F1", .Parent = filters.Root})
        ' The filter tree is assigned back to the database so that the added filter is held by the
        ' drawing.
        TestHost.Db.LayerFilters = filters

        ' The three ticks choose the purge kinds. The test expects unused blocks, empty groups and
        ' layer filters to be removed, with a report line for each.
        Show(New FrmPurgeA, "@CheckBox1=1", "@CheckBox2=1", "@CheckBox3=1", "@CommandButtonOK", "@OK")

        Dim bt = Obj(Of BlockTable)(TestHost.Db.BlockTableId)
        Assert.False(bt.Has("B1"))
        Assert.True(bt.Has("B2"))
        Dim groups = Obj(Of DBDictionary)(TestHost.Db.GroupDictionaryId)
        Assert.False(groups.Contains("G1"))
        Assert.True(groups.Contains("G2"))
        Assert.Empty(TestHost.Db.LayerFilters.Root.NestedFilters)
        Assert.Contains("を削除しました。", output.ToString())
        ' The reported counts are one empty group and one layer filter out of one.
        Assert.Contains("空のグループ 1 個を削除しました。", output.ToString())
        Assert.Contains("画層フィルタ 1 個のうち 1 個を削除しました。", output.ToString())
    End Sub

    <Fact>
    Public Sub PurgeWithEveryBoxUntickedTouchesNothingAndSaysNothingWasFound()
        Dim output = TestHost.Start()
        adds.Tools.CreateGroup(New ObjectId() {}, "G1")
        ' With all three boxes unticked, the empty group survives and the report says nothing was
        ' found.
        Show(New FrmPurgeA, "@CheckBox1=0", "@CheckBox2=0", "@CheckBox3=0", "@CommandButtonOK", "@OK")
        Assert.Contains("処理対象のオブジェクトは見つかりませんでした。", output.ToString())
        Assert.True(Obj(Of DBDictionary)(TestHost.Db.GroupDictionaryId).Contains("G1"))
    End Sub

    ' ---------------------------------------------------------------- ADDS_ScaleList

    Private Const ScaleListKey As String = "SOFTWARE\TalvaTec\AddMenu21\ver10\Scale List"

    Private Shared Function DrawingScales() As List(Of String)
        ' Both lists are sorted by name, so they can be compared directly.
        Return adds.Annotation.ListAnnoScales.Select(Function(s) s.Name).OrderBy(Function(n) n).ToList()
    End Function

    Private Shared Function Favourites() As List(Of String)
        Return adds.Annotation.GetRegistAnnoScaleS().Select(Function(s) s.Name).OrderBy(Function(n) n).ToList()
    End Function

    <Fact>
    Public Sub ScaleListAddsAndDeletesOnBothSidesImportsFavouritesAndExportsTheDrawingList()
        TestHost.Start()
        ' Passing False makes the delete silent when the key is absent, so the favourites list
        ' starts without stored entries.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(ScaleListKey, False)
        ' Controls ending in 2 act on the drawing list, as the next test shows; the others act on
        ' the favourites list. Import and export each answer a confirmation, and the test expects
        ' the two lists to end up equal.
        Show(New FrmAnnotationScale,
             "@TextBoxSName1=1:7", "@TextBoxPU1=1", "@TextBoxDU1=7", "@ButtonAdd1",
             "@TextBoxSName1=1:3", "@ButtonDelete1",
             "@ButtonImport", "@はい",
             "@TextBoxSName2=1:25", "@TextBoxPU2=1", "@TextBoxDU2=25", "@ButtonAdd2",
             "@TextBoxSName2=1:2", "@ButtonDelete2",
             "@ButtonExport", "@はい", "@ButtonClose")

        Dim names = DrawingScales()
        Assert.Contains("1:7", names)
        Assert.Contains("1:25", names)
        Assert.DoesNotContain("1:2", names)
        Assert.DoesNotContain("1:3", names)
        Assert.DoesNotContain("1:1000", names)
        Assert.Equal(names, Favourites())
        ' 1:25 is one paper unit to 25 drawing units, a scale of 1/25 = 0.04.
        Assert.Equal(1.0 / 25, adds.Annotation.ListAnnoScales.Single(Function(s) s.Name = "1:25").Scale, 9)
        ' The current annotation scale stays at 1:1 through all the edits.
        Assert.Equal("1:1", TestHost.Db.Cannoscale.Name)
    End Sub

    <Fact>
    Public Sub DeletingEveryDrawingScaleKeepsTheCurrentOneWhichCannotBeDeletedByName()
        Dim output = TestHost.Start()
        ' The drawing side's delete-all is confirmed. Deleting 1:1 by name is then refused, and
        ' adding with an empty name asks for a name; each @OK closes the message shown.
        Show(New FrmAnnotationScale, "@ButtonADel2", "@はい", "@TextBoxSName2=1:1", "@ButtonDelete2", "@OK",
             "@TextBoxSName2=", "@ButtonAdd2", "@OK", "@ButtonClose")
        ' The current scale survives the delete-all and is left as the only drawing scale.
        Assert.Equal({"1:1"}, DrawingScales())
        Assert.Contains("1:1 は使用中などの理由で削除できません", output.ToString())
        Assert.Contains("尺度名を入力してください", output.ToString())
    End Sub

    ' ---------------------------------------------------------------- Adds_ChangeAnno

    <Fact>
    Public Sub ChangeAnnoMakesEveryStyleAndItsDimensionsLeadersAndTextsAnnotative()
        Dim output = TestHost.Start()
        ' One of each annotation kind is added with the drawing's current styles, so the
        ' conversion of styles and entities can be checked together.
        Dim dimId = Add(New RotatedDimension(0, New Point3d(0, 0, 0), New Point3d(100, 0, 0), New Point3d(0, 20, 0), "", TestHost.Db.Dimstyle))
        Dim ml As New MLeader()
        ml.MText = New MText() With {.Contents = "注記"}
        Dim mlId = Add(ml)
        Dim textId = Add(New DBText() With {.TextString = "ABC", .Height = 2.5})
        Dim mtextId = Add(New MText() With {.Contents = "DEF"})

        ChangeAnno.AddsChangeAnno()

        ' The current dimension, multileader and text styles must become annotative, and so must
        ' each of the four entities.
        Assert.Equal(AnnotativeStates.True, Obj(Of DimStyleTableRecord)(TestHost.Db.Dimstyle).Annotative)
        Assert.Equal(AnnotativeStates.True, Obj(Of MLeaderStyle)(TestHost.Db.MLeaderstyle).Annotative)
        Assert.Equal(AnnotativeStates.True, Obj(Of TextStyleTableRecord)(TestHost.Db.Textstyle).Annotative)
        For Each id In {dimId, mlId, textId, mtextId}
            Assert.Equal(AnnotativeStates.True, Obj(Of Entity)(id).Annotative)
        Next
        Assert.Contains("寸法の異尺度対応への変更が完了しました", output.ToString())
        Assert.Contains("マルチ引出線の異尺度対応への変更が完了しました", output.ToString())
        Assert.Contains("文字の異尺度対応への変更が完了しました", output.ToString())
    End Sub

    ' ---------------------------------------------------------------- ADDS_LayerChange

    <Fact>
    Public Sub LayerChangePutsThePickedObjectsOnTheChosenLayerAndAsksForALayerFirst()
        Dim output = TestHost.Start()
        ' A-DOOR is obtained with colour 3 beforehand so the dialog's layer list has it to offer.
        adds.Tools.GetLayer("A-DOOR", 3)
        Dim a = Add(NewLine(0)), b = Add(NewLine(10)), c = Add(New Circle(Point3d.Origin, Vector3d.ZAxis, 5))
        ' The first OK, with no layer chosen, draws a prompt that @OK dismisses. After A-DOOR is
        ' picked, the last line selects a and c by handle.
        Show(New FrmLayerChange, "@ListBoxLayers=", "@ButtonOK", "@OK", "@ListBoxLayers=A-DOOR", "@ButtonOK", a.Handle.ToString() & " " & c.Handle.ToString())
        Assert.Contains("画層を選択してください", output.ToString())
        ' b was not selected and stays on layer 0, so two objects are reported changed.
        Assert.Equal({"A-DOOR", "0", "A-DOOR"}, {a, b, c}.Select(Function(id) Obj(Of Entity)(id).Layer))
        Assert.Contains("2 個のオブジェクトを画層 A-DOOR に変更しました", output.ToString())
    End Sub

    ' ---------------------------------------------------------------- ADDS_SETTOOLBARS

    ''' <summary>A user folder for the add-in's data, holding the shipped user filters file (as the install copies it).</summary>
    Private Shared Function UserFolder(filtersXml As String) As String
        ' A GUID-named folder under the temp path keeps each test's files apart. The trailing
        ' separator lets the path serve as a folder prefix.
        Dim dir = Path.Combine(Path.GetTempPath(), "h6b-addlayers-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(dir)
        ' Nothing means copying the shipped filter file; any other string is written as the file's
        ' content.
        File.WriteAllText(Path.Combine(dir, "AddLayers.xml"), If(filtersXml, File.ReadAllText(Path.Combine(TestHost.SupportFolder, "UserDataCache", "AddLayers.xml"))))
        Return dir
    End Function

    Private Shared Sub ShowLayerToolbar(folder As String, ParamArray input As String())
        ' The add-in data folder is pointed at the test folder for the dialog and restored in
        ' Finally, so later tests see the original even if the dialog throws.
        Dim reg = adds.AcadRegistry.GetInstance()
        Dim saved = reg.AddsAppData
        reg.AddsAppData = folder
        Try
            Show(New FrmSetlyrTB, input)
        Finally
            reg.AddsAppData = saved
        End Try
    End Sub

    <Fact>
    Public Sub LayerToolbarGetsAFlyoutPerTickedLayerIsLoadedAndItsSettingSaved()
        Dim output = TestHost.Start()
        adds.Tools.GetLayer("A-WALL", 1)
        adds.Tools.GetLayer("A-DOOR", 3)
        Dim folder = UserFolder(Nothing)
        ' The inputs choose the zero option, tick A-WALL (colour 1), ask for the filter to be
        ' saved and give it a name before OK.
        ShowLayerToolbar(folder, "@OK", "@OptionButtonZero=1", "@ListView1=A-WALL=1", "@CheckBoxSave=1", "@TextBoxFName=壁", "@CommandButtonOK")

        Dim cuix = Path.Combine(folder, "AddLayers.cuix")
        ' The toolbar must be loaded into the running application's menu group as well as written
        ' to the cuix file.
        Dim group = CType(Application.AcadApplication, Autodesk.AutoCAD.Interop.AcadApplication).MenuGroups.Cast(Of Autodesk.AutoCAD.Interop.AcadMenuGroup)().Single(Function(g) g.Name = "AddLayers")
        Assert.Contains("Add_Layers", group.Toolbars.Cast(Of Autodesk.AutoCAD.Interop.AcadToolbar)().Select(Function(t) t.Name))
        Dim cs As New CustomizationSection(cuix)
        Dim bar = cs.MenuGroup.Toolbars.Cast(Of Toolbar)().Single(Function(t) t.Name = "Add_Layers")
        ' Exactly one flyout exists, for the one ticked layer. It is named from the layer plus
        ' _ADDLAYERS and uses the red image that matches colour 1.
        Dim fly = Assert.IsType(Of ToolbarFlyout)(Assert.Single(bar.ToolbarItems))
        Assert.Equal("A-WALL_ADDLAYERS", fly.ToolbarReference)
        Assert.Equal("Add_N_Red", fly.SmallImage)
        ' The freeze/thaw macro for A-WALL is looked up across every macro group, and its command
        ' must pass the layer name to -LAYER F.
        Dim freeze = cs.MenuGroup.MacroGroups.Cast(Of MacroGroup)().SelectMany(Function(m) m.MenuMacros.Cast(Of MenuMacro)()).Single(Function(m) m.macro.Name = "A-WALL_フリーズ/解除")
        Assert.Contains("""-LAYER"" ""F"" ""A-WALL""", freeze.macro.Command)
        Assert.DoesNotContain("1C1", freeze.macro.Command)
        Dim saved = XDocument.Load(Path.Combine(folder, "AddLayers.xml")).Root
        ' The root's first element holds the current filter name. The second element holds a
        ' single FNAME whose children read the filter name and then A-WALL.
        Assert.Equal("壁", saved.Elements().First().Value)
        Assert.Equal({"壁", "A-WALL"}, saved.Elements().ElementAt(1).Elements("FNAME").Single().Elements().Select(Function(x) x.Value))
        Assert.DoesNotContain("dialog input failed", output.ToString())
    End Sub

    <Fact>
    Public Sub ASavedUserFilterIsChosenAtLoadAndTicksOnlyItsLayers()
        TestHost.Start()
        adds.Tools.GetLayer("A-WALL", 1)
        adds.Tools.GetLayer("A-DOOR", 3)
        ' The saved file marks 壁 as the current filter, listing A-WALL and 0 for it; A-DOOR
        ' appears only in another filter.
        Dim folder = UserFolder("<ADDLAYERS><NOW>壁</NOW><FILTERS><FNAME><NAME>壁</NAME><LAYER>A-WALL</LAYER><LAYER>0</LAYER></FNAME>" &
                                "<FNAME><NAME>扉</NAME><LAYER>A-DOOR</LAYER></FNAME></FILTERS></ADDLAYERS>")
        ShowLayerToolbar(folder, "@OK", "@CommandButtonOK")
        Dim bar = New CustomizationSection(Path.Combine(folder, "AddLayers.cuix")).MenuGroup.Toolbars.Cast(Of Toolbar)().Single(Function(t) t.Name = "Add_Layers")
        ' Only the current filter's layers get flyouts, so A-DOOR is left out; they come back
        ' ordered 0, then A-WALL.
        Assert.Equal({"0", "A-WALL"}, bar.ToolbarItems.Cast(Of ToolbarFlyout)().Select(Function(f) f.FlyoutName))
    End Sub

    ' ---------------------------------------------------------------- ADDS_OBJVIEW

    <Fact>
    Public Sub ViewByObjectTypeCountsEachKindHidesAnUntickedKindAndRecountsOnTheNextRun()
        TestHost.Start()
        Dim lines = {Add(NewLine(0)), Add(NewLine(10)), Add(NewLine(20))}
        Dim circle = Add(New Circle(Point3d.Origin, Vector3d.ZAxis, 5))
        ' The control is hosted in a visible palette before it reads the drawing.
        Dim palette As New Autodesk.AutoCAD.Windows.PaletteSet("図形の種類ごとに表示")
        Dim view As New ControlViewByObj
        palette.Add("種類ごとに表示", view)
        palette.Visible = True
        ' ReadDwg counts the entities of each kind and writes the counts into the check-box
        ' labels; the arc box is expected to be disabled with no arcs present.
        view.ReadDwg()
        Assert.Equal("線分 (3)", view.CheckBoxLine.Text)
        Assert.Equal("円 (1)", view.CheckBoxCircle.Text)
        Assert.False(view.CheckBoxArc.Enabled)

        ' Unticking is expected to hide every line and leave the circle visible; ticking again
        ' shows the lines.
        view.CheckBoxLine.Checked = False
        Assert.All(lines, Sub(id) Assert.False(Obj(Of Entity)(id).Visible))
        Assert.True(Obj(Of Entity)(circle).Visible)
        view.CheckBoxLine.Checked = True
        Assert.All(lines, Sub(id) Assert.True(Obj(Of Entity)(id).Visible))

        Add(NewLine(30))
        ' The fourth line is counted once ReadDwg runs again, so the label moves from 3 to 4.
        view.ReadDwg()
        Assert.Equal("線分 (4)", view.CheckBoxLine.Text)
        palette.Visible = False
    End Sub

    <Fact>
    Public Sub UntickingTextsAndDimensionsHidesDimensionsTextsAndLeadersOnly()
        TestHost.Start()
        Dim dimId = Add(New RotatedDimension(0, New Point3d(0, 0, 0), New Point3d(100, 0, 0), New Point3d(0, 20, 0), "", TestHost.Db.Dimstyle))
        Dim textId = Add(New DBText() With {.TextString = "ABC"})
        Dim plId = Add(New Polyline())
        Dim view As New ControlViewByObj
        view.ReadDwg()
        ' The annotation box covers dimensions, texts and leaders, so the polyline stays visible
        ' and keeps its own count.
        view.CheckBoxAno.Checked = False
        Assert.False(Obj(Of Entity)(dimId).Visible)
        Assert.False(Obj(Of Entity)(textId).Visible)
        Assert.True(Obj(Of Entity)(plId).Visible)
        Assert.Equal("ポリライン (1)", view.CheckBoxPline.Text)
    End Sub

    ' ---------------------------------------------------------------- ADDS_IsolateObjects, ADDS_HideObjects, ADDS_UnIsolateObjects

    Private Shared Function PaneText() As String
        ' The pane is refreshed first so its text matches the current visibility, and it is found
        ' by the text that both states share.
        AppPane.GetInstance().Refresh()
        Return Application.StatusBar.Panes.Single(Function(p) p.Text.Contains("表示中")).Text.Trim()
    End Function

    <Fact>
    Public Sub IsolateShowsOnlyThePickedObjectsHideHidesThemAndUnisolateShowsAllWithThePaneFollowing()
        TestHost.Start()
        Dim ids = {Add(NewLine(0)), Add(NewLine(10)), Add(NewLine(20))}
        ' Reads the three visibility flags in id order on each call.
        Dim visible = Function() ids.Select(Function(id) Obj(Of Entity)(id).Visible).ToArray()

        HostIO.Input = New StringReader(ids(0).Handle.ToString())
        ' Isolating the first line hides the other two, and the pane switches to its isolated
        ' text.
        Assert.True(IsolateView.AddsIsolateObjects())
        Assert.Equal({True, False, False}, visible())
        Assert.Equal("隔離表示中", PaneText())

        ' Unisolating shows all three lines again and returns the pane to its show-all text.
        Assert.True(IsolateView.AddsUnIsolateObjects())
        Assert.Equal({True, True, True}, visible())
        Assert.Equal("全表示中", PaneText())

        HostIO.Input = New StringReader(ids(1).Handle.ToString())
        ' Hiding takes out only the picked second line, and the pane reports the isolated state
        ' again.
        Assert.True(IsolateView.AddsHideObjects())
        Assert.Equal({True, False, True}, visible())
        Assert.Equal("隔離表示中", PaneText())
    End Sub

    <Fact>
    Public Sub ACancelledPickChangesNothingAndAClickOnThePushedPaneUnisolates()
        TestHost.Start("アドメニュー", "ESC")
        Dim ids = {Add(NewLine(0)), Add(NewLine(10))}
        ' The ESC fed at start cancels the pick, so isolate returns False and every line stays
        ' visible.
        Assert.False(IsolateView.AddsIsolateObjects())
        Assert.True(ids.All(Function(id) Obj(Of Entity)(id).Visible))

        HostIO.Input = New StringReader(ids(0).Handle.ToString())
        IsolateView.AddsHideObjects()
        Assert.Equal("隔離表示中", PaneText())
        ' A click on the pane while it shows the isolated state unisolates, so both lines are
        ' visible again.
        Application.StatusBar.Panes.Single(Function(p) p.Text.Contains("表示中")).Click()
        Assert.True(ids.All(Function(id) Obj(Of Entity)(id).Visible))
        Assert.Equal("全表示中", PaneText())
    End Sub

End Class
