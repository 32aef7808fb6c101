Imports System.Collections
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports adds
Imports valdaria
Imports AcadStandIn

''' <summary>Drawing setup, viewports and named views, from what their commands run after the licence gate.</summary>
Public Class DrawingSetupTests

    ''' <summary>
    ''' Wraps each dialog in Using, so the form is disposed as soon as its modal run ends. Each test
    ''' therefore builds a new form for every run.
    ''' </summary>
    Private Shared Function Show(frm As System.Windows.Forms.Form) As System.Windows.Forms.DialogResult
        Using frm
            Return Application.ShowModalDialog(frm)
        End Using
    End Function

    ''' <summary>
    ''' Opens the named layout, then its block table record, and returns the entities of type T
    ''' found in that space. Reading one layout's record keeps entities on other layouts and in
    ''' model space out of the result.
    ''' </summary>
    Private Shared Function SpaceEntities(Of T As Entity)(layoutName As String) As List(Of T)
        Using tr = TestHost.Db.TransactionManager.StartTransaction()
            Dim lay = DirectCast(tr.GetObject(LayoutManager.Current.GetLayoutId(layoutName), OpenMode.ForRead), Layout)
            Dim btr = DirectCast(tr.GetObject(lay.BlockTableRecordId, OpenMode.ForRead), BlockTableRecord)
            Dim r = btr.Cast(Of ObjectId)().Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of T)().ToList()
            tr.Commit()
            Return r
        End Using
    End Function

    ''' <summary>The layout's floating viewports (its own paper-space viewport left out).</summary>
    Private Shared Function Floating(layoutName As String) As List(Of Viewport)
        Return SpaceEntities(Of Viewport)(layoutName).Where(Function(v) v.Number <> 1).ToList()
    End Function

    Private Shared Function Vertices(pl As Polyline) As List(Of Point2d)
        ' Returns the vertices in stored order, so comparisons against Rect depend on where the
        ' outline starts and which way it turns.
        Return Enumerable.Range(0, pl.NumberOfVertices).Select(Function(i) pl.GetPoint2dAt(i)).ToList()
    End Function

    Private Shared Function Rect(x0 As Double, y0 As Double, x1 As Double, y1 As Double) As Point2d()
        ' Corners run anticlockwise from (x0,y0): lower-left, lower-right, upper-right,
        ' upper-left.
        Return {New Point2d(x0, y0), New Point2d(x1, y0), New Point2d(x1, y1), New Point2d(x0, y1)}
    End Function

    ' ---------------------------------------------------------------- ADDS_SetDwg

    <Fact>
    Public Sub SetDwgOnModelSetsLimitsAndDimscaleAndDrawsPaperAndInnerFrame()
        ' Each "@Control=value" token is scripted input for one dialog control, read in order.
        ' "@TextBoxTextsize=" followed by "@TextBoxTextsize=3" clears the box and then retypes it.
        Dim output = TestHost.Start("アドメニュー", "@ComboSize=A3  420×297 mm", "@OptionButtonH=1", "@ComboScale=1:50",
                                    "@CheckBoxDIM2=1", "@CheckBoxTXT2=1", "@OptBtn2=1", "@CheckBoxLyr=1", "@TextBoxTextsize=", "@TextBoxTextsize=3", "@CommandButtonOK")
        Show(New FrmSetDwg_Model)
        ' A3 is 420 by 297 at 1:50. The limits become 420×50 = 21000 by 297×50 = 14850.
        Assert.Equal(New Point2d(21000, 14850), CType(Application.GetSystemVariable("LIMMAX"), Point2d))
        Assert.Equal(50.0, CDbl(Application.GetSystemVariable("DIMSCALE")), 9)
        Dim frames = TestHost.ModelEntities().OfType(Of Polyline)().ToList()
        Assert.All(frames, Sub(p) Assert.True(p.Closed))
        ' There are exactly two polylines: the paper outline and an inner frame. The inner frame
        ' is inset 850 on x and 600 on y, which is 17 mm and 12 mm at 1:50.
        Assert.Equal({Rect(0, 0, 21000, 14850), Rect(850, 600, 20150, 14250)}, frames.Select(Function(p) Vertices(p).ToArray()))
        ' The current layer for dimensions and text is saved without an error for each colour value.
        Assert.DoesNotContain("を設定できません", output.ToString())
        ' A text height box left empty while it is retyped.
        Assert.DoesNotContain("InvalidCastException", output.ToString())
        ' A drawing set up upright opens upright and keeps its limits.
        Application.SetSystemVariable("LIMMAX", New Point2d(14850, 21000))
        ' The second run sets no size or orientation. Only the DIM, TXT and layer boxes are ticked
        ' before OK, so the upright limits set just above are what the dialog starts from.
        HostIO.Input = New StringReader(String.Join(vbLf, "@CheckBoxDIM2=1", "@CheckBoxTXT2=1", "@CheckBoxLyr=1", "@CommandButtonOK"))
        Show(New FrmSetDwg_Model)
        Assert.Equal(New Point2d(14850, 21000), CType(Application.GetSystemVariable("LIMMAX"), Point2d))
    End Sub

    <Fact>
    Public Sub SetDwgOnALayoutRenamesItSetsItsPageDrawsItsFrameAndGoesOnToViewports()
        ' There are two "@CommandButtonOK" tokens. The first closes the setup dialog, and the
        ' second closes the viewport dialog that CheckBoxVP=1 opens after it.
        TestHost.Start("アドメニュー", "@TextBoxLayout=A3横", "@ComboPlot=DWG To PDF.pc3", "@ComboSize=ISO A3 (420.00 x 297.00 MM)",
                       "@OptionButtonH=1", "@OptBtn2=1", "@CheckBoxVP=1", "@CommandButtonOK",
                       "@CommandButtonOK")
        ' The "枠" layer is created and made current before the dialog opens, so the frame check
        ' below can compare against it.
        Tools.GetLayer("枠", 2)
        Application.SetSystemVariable("CLAYER", "枠")
        ' TILEMODE 0 switches to paper space, which the layout form works on.
        Application.SetSystemVariable("TILEMODE", 0)
        Show(New FrmSetDwg_Layout)
        Dim names = Tools.GetLayoutNames().Cast(Of String)().ToList()
        Assert.Contains("A3横", names)
        Assert.DoesNotContain("Layout1", names)
        Using tr = TestHost.Db.TransactionManager.StartTransaction()
            Dim lay = DirectCast(tr.GetObject(LayoutManager.Current.GetLayoutId("A3横"), OpenMode.ForRead), Layout)
            Assert.Equal("DWG To PDF.pc3", lay.PlotConfigurationName)
            ' The canonical media name is checked in its underscored form rather than the display
            ' text chosen in ComboSize.
            Assert.Equal("ISO_A3_(420.00_x_297.00_MM)", lay.CanonicalMediaName)
            Assert.Equal(PlotRotation.Degrees000, lay.PlotRotation)
            tr.Commit()
        End Using
        Dim frame = Assert.Single(SpaceEntities(Of Polyline)("A3横"))
        Assert.Equal(Rect(0, 0, 420, 297), Vertices(frame))
        ' The frame layer list starts at the current layer.
        Assert.Equal("枠", frame.Layer)
        ' The viewport dialog that follows makes one viewport over the whole printable area.
        Dim vp = Assert.Single(Floating("A3横"))
        ' The centre is half the sheet, (420/2, 297/2) = (210, 148.5). Together with the full
        ' width and height, this means the viewport covers the whole 420 by 297 area.
        Assert.Equal(New Point3d(210, 148.5, 0), vp.CenterPoint)
        Assert.Equal(420.0, vp.Width, 9)
        Assert.Equal(297.0, vp.Height, 9)

        ' A new layout is made current, and its frame goes into its own paper space.
        ' A paper the device gives upright stays upright, so it is plotted unturned.
        HostIO.Input = New StringReader(String.Join(vbLf, "@CheckBoxLayout=1", "@TextBoxLayout=A4縦", "@ComboSize=ISO A4 (210.00 x 297.00 MM)", "@OptBtn2=1", "@CheckBoxVP=0", "@CommandButtonOK"))
        ' CheckBoxVP=0 means no viewport dialog follows, so this run needs only one OK.
        Show(New FrmSetDwg_Layout)
        Assert.Equal("A4縦", LayoutManager.Current.CurrentLayout)
        Using tr = TestHost.Db.TransactionManager.StartTransaction()
            Assert.Equal(PlotRotation.Degrees000, DirectCast(tr.GetObject(LayoutManager.Current.GetLayoutId("A4縦"), OpenMode.ForRead), Layout).PlotRotation)
        End Using
        ' Each layout holding exactly one polyline shows the A4 frame went into the new layout's
        ' own paper space, not into A3横.
        Assert.Single(SpaceEntities(Of Polyline)("A4縦"))
        Assert.Single(SpaceEntities(Of Polyline)("A3横"))
    End Sub

    ' ---------------------------------------------------------------- ADDS_SETVIEWPORTS

    <Fact>
    Public Sub ViewportsAreMadeWithTheirScalesFrozenLayersAndLockThenDeleted()
        ' The first dialog run stops at the model-tab message, and "@OK" dismisses it. The second
        ' run creates the viewports. The third run uses "@CommandButtonDVP" and then Cancel.
        Dim output = TestHost.Start("アドメニュー", "@OK", "@CheckBoxV2=1", "@ComboScale1=1:100", "@ComboScale2=1:50", "@CheckBoxVL1=1",
                       "@CommandButtonVL2", "@ListView1=DIM=1", "@CommandButtonOK", "@CommandButtonOK",
                       "@CommandButtonDVP", "@CommandButtonCancel")
        ' The DIM layer must exist so the layer list can offer it for "@ListView1=DIM=1".
        Tools.GetLayer("DIM", 1)
        Show(New FrmSet_ViewPorts)
        Assert.Contains("｢ビューポート設定｣はモデルタブでは使えません", output.ToString())
        Application.SetSystemVariable("TILEMODE", 0)
        ' Layout1 starts with no floating viewports, so every viewport checked below comes from
        ' the second dialog run.
        Assert.Empty(Floating("Layout1"))
        Show(New FrmSet_ViewPorts)
        ' A4 landscape (297 x 210): two thirds on the left, one third on the right.
        Dim vps = Floating("Layout1")
        ' The sheet is 297 by 210. The left viewport is 297×2/3 = 198 wide, centred at x = 99. The
        ' right one is 99 wide, centred at 198 + 49.5 = 247.5. Both are centred at y = 210/2 =
        ' 105.
        Assert.Equal({New Point3d(99, 105, 0), New Point3d(247.5, 105, 0)}, vps.Select(Function(v) v.CenterPoint))
        Assert.Equal({198.0, 99.0}, vps.Select(Function(v) v.Width))
        ' CustomScale is paper units per model unit. 1:100 gives 0.01 and 1:50 gives 0.02.
        Assert.Equal({0.01, 0.02}, vps.Select(Function(v) Math.Round(v.CustomScale, 9)))
        Assert.Equal({True, False}, vps.Select(Function(v) v.Locked))
        ' The DIM layer choice made through "@CommandButtonVL2" freezes DIM only in the second
        ' viewport.
        Assert.Equal({False, True}, vps.Select(Function(v) Tools.IsLayerFrozenInViewport(v.ObjectId, "DIM")))
        ' Each viewport also carries its scale as text in "AddMenu" xdata, with the scale as the
        ' first string.
        Assert.Equal({"0.01", "0.02"}, vps.Select(Function(v)
                                                      Dim scale As String() = Nothing
                                                      Xdata.GetXdata(v.ObjectId, "AddMenu", scale)
                                                      Return scale(0)
                                                  End Function))

        ' This run uses the remaining delete-then-cancel tokens and leaves Layout1 with no
        ' floating viewports.
        Show(New FrmSet_ViewPorts)
        Assert.Empty(Floating("Layout1"))
    End Sub

    ' ---------------------------------------------------------------- ADDS_SETSCALE_VIEWPORTS and ADDS_SETVPLOCKED

    <Fact>
    Public Sub ScaleOfAPickedViewportIsSetAndLockedButNotFromPaperSpace()
        ' Start is called with no scripted input, so each dialog run here feeds its own tokens
        ' through HostIO.Input.
        Dim output = TestHost.Start()
        LayoutManager.Current.CurrentLayout = "Layout1"
        Dim vp = Tools.CreateViewPort(1, False, False, 200, 150, New Point3d(150, 100, 0), "0")
        ' The first OK comes before any viewport is picked and yields the message checked below.
        ' After that, the viewport is picked by handle, given 1:50, has its lock box ticked, and
        ' OK is pressed again.
        HostIO.Input = New StringReader(String.Join(vbLf, "@ComboBoxScl=1:50", "@ButtonOK",
                                                    "@ButtonSelect", vp.Handle.ToString(), "@ComboBoxScl=1:50", "@CheckBox2=1", "@ButtonOK"))
        Show(New FrmSetScaleViewports)
        Assert.Contains("ビューポート内のモデル空間に移動してから", output.ToString())
        Dim v = Assert.Single(Floating("Layout1"))
        ' A scale of 1:50 gives CustomScale 1/50 = 0.02.
        Assert.Equal(0.02, v.CustomScale, 9)
        Assert.True(v.Locked)
        ' Picking the locked viewport and then an unlocked one clears the lock box again.
        Dim w = Tools.CreateViewPort(1, False, False, 100, 100, New Point3d(350, 100, 0), "0")
        ' Only the last picked viewport, w, is scaled. Because the lock box was cleared when w was
        ' picked, w stays unlocked while vp keeps its lock.
        HostIO.Input = New StringReader(String.Join(vbLf, "@ButtonSelect", vp.Handle.ToString(), "@ButtonSelect", w.Handle.ToString(), "@ComboBoxScl=1:50", "@ButtonOK"))
        Show(New FrmSetScaleViewports)
        Assert.Equal({True, False}, Floating("Layout1").Select(Function(x) x.Locked))
    End Sub

    <Fact>
    Public Sub VPLockedTogglesEachPickedViewportAndSaysWhenThereIsNone()
        Dim output = TestHost.Start()
        LayoutManager.Current.CurrentLayout = "Layout1"
        ' Called on a layout with no floating viewports, the command only reports that there are
        ' none.
        SetScaleViewports.AECK_ChangeVPLocked()
        Assert.Contains("このレイアウトにはビューポートがありません", output.ToString())
        Dim a = Tools.CreateViewPort(1, False, False, 100, 100, New Point3d(60, 60, 0), "0")
        ' b differs from a only in the third argument. After one toggle the two viewports end up
        ' in opposite lock states, which shows each one was flipped.
        Dim b = Tools.CreateViewPort(1, False, True, 100, 100, New Point3d(200, 60, 0), "0")
        ' Both handles are given in one space-separated line, so both viewports are picked in a
        ' single pass, in order a then b.
        HostIO.Input = New StringReader(a.Handle.ToString() & " " & b.Handle.ToString())
        SetScaleViewports.AECK_ChangeVPLocked()
        Assert.Equal({True, False}, Floating("Layout1").Select(Function(v) v.Locked))
        Assert.Contains("1 番目のビューポートをロックしました", output.ToString())
        Assert.Contains("2 番目のビューポートのロックを解除しました", output.ToString())
    End Sub

    ' ---------------------------------------------------------------- ADDS_CreateView and ADDS_SetView

    <Fact>
    Public Sub ViewsFromThreePointsGetTheirUcsAndAreRestored()
        ' Each view takes three points: an origin, a point along its x direction, and a point
        ' setting its height side.
        TestHost.Start("アドメニュー", "@ComboBoxView=V1", "@ButtonOK", "0,0", "100,0", "0,50",
                       "@ComboBoxView=V2", "@ButtonOK", "10,10", "10,110", "-40,10", "@ButtonCancel",
                       "@ListBoxView=V2", "@ButtonOK")
        Show(New FrmCreateView)
        ' A UCS named after the view is stored alongside it.
        Assert.False(Tools.GetUCS("V1").IsNull)
        Show(New FrmSetView)
        ' V2 runs up from (10,10): its UCS turns a quarter, and its window is 100 by 50 in that UCS.
        For Each kv In {("UCSORG", New Point3d(10, 10, 0)), ("UCSXDIR", New Point3d(0, 1, 0)), ("VIEWCTR", New Point3d(50, 25, 0))}
            ' V2's x axis runs from (10,10) to (10,110), direction (0,1), with length 100. The
            ' third point lies 50 to the side. The centre in that UCS is therefore (100/2, 50/2) =
            ' (50, 25), and VIEWSIZE is the 50 height.
            Assert.True(kv.Item2.DistanceTo(CType(Application.GetSystemVariable(kv.Item1), Point3d)) < 0.000000001, kv.Item1)
        Next
        Assert.Equal(50.0, CDbl(Application.GetSystemVariable("VIEWSIZE")), 9)
    End Sub

    <Fact>
    Public Sub AnExistingViewIsKeptWhenOverwriteIsDeclinedAndNoViewsAreSaid()
        ' "@OK" dismisses the no-views message from the first FrmSetView run. "@いいえ" declines the
        ' overwrite prompt for the duplicate name V1.
        Dim output = TestHost.Start("アドメニュー", "@OK", "@ComboBoxView=V1", "@ButtonOK", "@いいえ", "@ButtonCancel")
        Show(New FrmSetView)
        Assert.Contains("ビューが登録されていません", output.ToString())
        Views.CreateView("V1", New Point3d(0, 0, 0), New Point3d(30, 0, 0), New Point3d(0, 20, 0))
        Show(New FrmCreateView)
        Assert.Contains("ビュー名が重複しています", output.ToString())
        Using tr = TestHost.Db.TransactionManager.StartTransaction()
            ' A width still of 30 shows the view created directly at the start was kept and not
            ' replaced.
            Assert.Equal(30.0, DirectCast(tr.GetObject(Views.GetView("V1"), OpenMode.ForRead), ViewTableRecord).Width, 9)
            tr.Commit()
        End Using
    End Sub

End Class
