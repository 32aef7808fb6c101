Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports IxveNia.SolneviaLibrary.SolneviaLibrary
Imports valdaria

''' <summary>The construction tools, from what their commands run after the licence gate.</summary>
Public Class ConstructionTests

    ''' <summary>Feeds these lines to the prompts and dialogs that follow (after the test drew its own input).</summary>
    Private Shared Sub Feed(ParamArray lines As String())
        ' Replaces the input reader with one over the lines joined by line feeds, so any earlier
        ' input that has not been read is discarded.
        AcadStandIn.HostIO.Input = New IO.StringReader(String.Join(vbLf, lines))
    End Sub

    Private Shared Sub Show(frm As System.Windows.Forms.Form)
        ' Using disposes the form once the modal dialog returns.
        Using frm
            Application.ShowModalDialog(frm)
        End Using
    End Sub

    Private Shared Function H(id As ObjectId) As String
        ' A handle string typed as input selects that entity.
        Return id.Handle.ToString()
    End Function

    Private Shared Function Ents(Of T As Entity)() As List(Of T)
        Return TestHost.ModelEntities().OfType(Of T)().ToList()
    End Function

    Private Shared Function NewCircles(ParamArray given As ObjectId()) As List(Of Circle)
        ' Leaves out the circles passed in, so the result holds only circles the command drew.
        Return Ents(Of Circle)().Where(Function(c) Not given.Contains(c.ObjectId)).ToList()
    End Function

    Private Shared Function Vertices(pl As Polyline) As List(Of Point2d)
        ' Returns the vertices in polyline order, so whole-sequence asserts check the order of the
        ' corners as well.
        Return Enumerable.Range(0, pl.NumberOfVertices).Select(Function(i) pl.GetPoint2dAt(i)).ToList()
    End Function

    Private Shared Function Round(p As Point3d) As Point3d
        ' Rounding to six decimals lets computed points compare exactly with Assert.Equal.
        Return New Point3d(Math.Round(p.X, 6), Math.Round(p.Y, 6), Math.Round(p.Z, 6))
    End Function

    Private Shared Function AttText(br As BlockReference) As String
        ' Returns the text of the first attribute found, or Nothing when the reference has none.
        For Each id As ObjectId In br.AttributeCollection
            Return DirectCast(id.GetObject(OpenMode.ForRead), AttributeReference).TextString
        Next
        Return Nothing
    End Function

    ''' <summary>Defines a block of that name holding one attribute "NO".</summary>
    Private Shared Sub DefineBlock(name As String)
        Using tr = TestHost.Db.TransactionManager.StartTransaction()
            Dim bt = DirectCast(tr.GetObject(TestHost.Db.BlockTableId, OpenMode.ForWrite), BlockTable)
            Dim btr As New BlockTableRecord() With {.Name = name}
            bt.Add(btr)
            tr.AddNewlyCreatedDBObject(btr, True)
            ' The attribute definition sits at the origin with an empty default value and "NO" as
            ' both tag and prompt.
            Dim ad As New AttributeDefinition(Point3d.Origin, "", "NO", "NO", ObjectId.Null)
            btr.AppendEntity(ad)
            tr.AddNewlyCreatedDBObject(ad, True)
            tr.Commit()
        End Using
    End Sub

    ' ---------------------------------------------------------------- rectangle and square

    <Fact>
    Public Sub RectangleOfTheGivenSizeStartsAtTheLowerLeftPick()
        ' Area mode and the draw option are turned off, and the lower-left pick 0,0 with size 400
        ' × 200 is given.
        TestHost.Start("アドメニュー", "@CheckBoxArea=0", "@CheckBoxDraw=0", "@RadioButtonLB=1", "@TextBoxX=400", "@TextBoxY=200", "@ButtonOK", "0,0")
        Dim frm As New FrmRectan
        ' Setting RadioButtonRc before showing the form chooses rectangle mode; RadioButtonSq
        ' chooses square mode.
        frm.RadioButtonRc.Checked = True
        Show(frm)
        Dim pl = Assert.Single(Ents(Of Polyline)())
        Assert.True(pl.Closed)
        Assert.Equal({New Point2d(0, 0), New Point2d(400, 0), New Point2d(400, 200), New Point2d(0, 200)}, Vertices(pl))
    End Sub

    <Fact>
    Public Sub SquareTakesItsSideFromTheArea()
        ' An area of 90000 gives a side of 300, and the pick (500,500) becomes the upper-right
        ' corner, so the lower-left is (200,200).
        TestHost.Start("アドメニュー", "@CheckBoxDraw=0", "@CheckBoxArea=1", "@TextBoxArea=90000", "@RadioButtonRT=1", "@ButtonOK", "500,500")
        Dim frm As New FrmRectan
        frm.RadioButtonSq.Checked = True
        Show(frm)
        Dim pl = Assert.Single(Ents(Of Polyline)())
        Assert.Equal({New Point2d(200, 200), New Point2d(500, 200), New Point2d(500, 500), New Point2d(200, 500)}, Vertices(pl))
    End Sub

    <Fact>
    Public Sub RectangleKeepsItsSavedCentreOffsets()
        ' The first dialog takes centre offsets of 5 and 5; the second dialog is given no offsets.
        TestHost.Start("アドメニュー", "@CheckBoxArea=0", "@CheckBoxDraw=0", "@RadioButtonCM=1", "@TextBoxX=40", "@TextBoxY=20",
                       "@TextBoxX2=5", "@TextBoxY2=5", "@ButtonOK", "0,0", "@ButtonCancel", "@ButtonOK", "100,0")
        For i = 1 To 2
            Dim frm As New FrmRectan
            frm.RadioButtonRc.Checked = True
            Show(frm)
        Next
        ' Both first vertices sit 5 left of and 5 below their picks, (0,0) → (-5,-5) and (100,0) →
        ' (95,-5), so the second run reused the saved offsets.
        Assert.Equal({New Point2d(-5, -5), New Point2d(95, -5)}, Ents(Of Polyline)().Select(Function(p) p.GetPoint2dAt(0)))
    End Sub

    <Fact>
    Public Sub RectangleKeepsATypedCentreOffsetAcrossPointsAndTakesAWidthBeforeItsArea()
        ' Width mode with an area of 80000 and a width of 400 gives a height of 200; the empty
        ' area typed before area mode was switched on must not cause an InvalidCastException.
        Dim output = TestHost.Start("アドメニュー", "@CheckBoxArea=0", "@CheckBoxDraw=0", "@RadioButtonCM=1", "@TextBoxX2=100", "@TextBoxY2=50", "@RadioButtonCB=1",
                                    "@TextBoxArea=", "@CheckBoxArea=1", "@RadioButtonAW=1", "@TextBoxX=400", "@TextBoxArea=80000", "@ButtonOK", "1000,1000")
        Dim frm As New FrmRectan
        frm.RadioButtonRc.Checked = True
        Show(frm)
        ' The X offset of 100 puts the left edge at 1000 − 100 = 900, the bottom lies on the pick
        ' at Y 1000, and the top is 1000 + 200 = 1200.
        Assert.Equal({New Point2d(900, 1000), New Point2d(1300, 1000), New Point2d(1300, 1200), New Point2d(900, 1200)}, Vertices(Assert.Single(Ents(Of Polyline)())))
        Assert.DoesNotContain("InvalidCastException", output.ToString())
    End Sub

    <Fact>
    Public Sub TopCentreRectangleByAreaAndWidthNeedsNoYOffset()
        TestHost.Start("アドメニュー", "@CheckBoxDraw=0", "@RadioButtonCT=1", "@TextBoxArea=800", "@CheckBoxArea=1", "@RadioButtonAW=1", "@TextBoxX2=5",
                       "@TextBoxX=41", "@TextBoxX=40", "@ButtonOK", "0,100")
        Dim frm As New FrmRectan
        frm.RadioButtonRc.Checked = True
        Show(frm)
        Dim pl = Assert.Single(Ents(Of Polyline)())
        ' The top edge lies on the pick at Y 100 and the bottom 20 below it at Y 80, so no Y
        ' offset was needed.
        Assert.Equal({New Point2d(-5, 80), New Point2d(35, 80), New Point2d(35, 100), New Point2d(-5, 100)}, Vertices(pl))
    End Sub

    ' ---------------------------------------------------------------- column, beam, wall

    <Fact>
    Public Sub ColumnIsCentredOnThePickWithSplitAndOverallDimensions()
        ' An empty or non-numeric width box is refused by the dialog's own check.
        Dim output = TestHost.Start("アドメニュー", "@TextBoxX=", "@TextBoxY=600", "@ButtonOK", "@OK", "@TextBoxX=abc", "@ButtonOK", "@OK",
                       "@RadioButton1=1", "@TextBoxX=600", "@TextBoxY=600", "@TextBoxX1=300", "@TextBoxY1=300",
                       "@CheckDimU=1", "@CheckDimD=0", "@CheckDimL=0", "@CheckDimR=0", "@CheckBoxDraw=0", "@ButtonOK", "0,0")
        ' DIMSCALE 100 and DIMDLI 3.75 set the spacing between dimension rows to 375 drawing
        ' units.
        Application.SetSystemVariable("DIMSCALE", 100.0)
        Application.SetSystemVariable("DIMDLI", 3.75)
        Show(New FrmColumn)
        Dim pl = Assert.Single(Ents(Of Polyline)())
        ' The split of 300 and 300 centres the 600 × 600 column on the pick at 0,0.
        Assert.Equal({New Point2d(-300, -300), New Point2d(300, -300), New Point2d(300, 300), New Point2d(-300, 300)}, Vertices(pl))
        Dim dims = Ents(Of RotatedDimension)()
        Assert.Equal({300.0, 300.0, 600.0}, dims.Select(Function(d) Math.Round(d.Measurement, 6)))
        ' The upper dimensions stand 375 above the top edge (300 + 375 = 675), and the overall one
        ' stands another 375 higher, at 1050.
        Assert.Equal({675.0, 675.0, 1050.0}, dims.Select(Function(d) Math.Round(d.DimLinePoint.Y, 6)))
        Assert.Contains("柱の幅(X)を入力してください", output.ToString())
        ' Both refusals appear in the output: the empty width and the non-numeric width.
        Assert.Contains("柱の幅(X)には 0 より大きな値を入力してください", output.ToString())
        Assert.DoesNotContain("InvalidCastException", output.ToString())
    End Sub

    <Fact>
    Public Sub SideDimensionsOfAColumnStayAtItsEdgesInAMovedUcs()
        TestHost.Start("アドメニュー", "@RadioButton1=1", "@TextBoxX=600", "@TextBoxY=600", "@TextBoxX1=300", "@TextBoxY1=300",
                       "@CheckDimU=0", "@CheckDimD=0", "@CheckDimL=1", "@CheckDimR=1", "@CheckBoxDraw=0", "@ButtonOK", "0,0")
        Application.SetSystemVariable("DIMSCALE", 100.0)
        Application.SetSystemVariable("DIMDLI", 3.75)
        ' Moving the UCS 1000 along X puts the pick 0,0 at world (1000,0).
        Application.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem = Matrix3d.Displacement(New Vector3d(1000, 0, 0))
        Show(New FrmColumn)
        Dim dims = Ents(Of RotatedDimension)()
        ' The left dimensions start at 1000 − 300 = 700 and the right ones at 1000 + 300 = 1300.
        Assert.Equal({700.0, 700, 700, 1300, 1300, 1300}, dims.Select(Function(d) Math.Round(d.XLine1Point.X, 6)))
        ' Each row of dimensions is 375 further out: 700 − 375 = 325, then -50 on the left; 1300 +
        ' 375 = 1675, then 2050 on the right.
        Assert.Equal({325.0, 325, -50, 1675, 1675, 2050}, dims.Select(Function(d) Math.Round(d.DimLinePoint.X, 6)))
        Assert.Equal({300.0, 300, 600, 300, 300, 600}, dims.Select(Function(d) Math.Round(d.Measurement, 6)))
        ' The round-column tab takes a diameter of 500 with offsets of 150 and 250 from the pick.
        Feed("@TabControl1=TabPage2", "@RadioButton1=1", "@TextBoxX=500", "@TextBoxX1=150", "@TextBoxY1=250", "@CheckDimL=1", "@ButtonOK", "0,0")
        Show(New FrmColumn)
        ' A radius of 250 with a left offset of 150 puts the centre 100 right of the pick: 1000 +
        ' 100 = 1100.
        Assert.Equal(New Point3d(1100, 0, 0), Assert.Single(Ents(Of Circle)()).Center)
        ' The six square-column dimensions come first; the one after them runs from the centre at
        ' 1100 to the pick at 1000.
        Dim roundDim = Assert.Single(Ents(Of RotatedDimension)().Skip(6))
        Assert.Equal({1100.0, 1000, 575}, {roundDim.XLine1Point.X, roundDim.XLine2Point.X, roundDim.DimLinePoint.X})
    End Sub

    <Fact>
    Public Sub DashedColumnOutlineTakesEachSidesDistanceAndARoundColumnItsDiameterBothWays()
        TestHost.Start("アドメニュー", "@RadioButton2=1", "@TextBoxX=600", "@TextBoxY=400", "@TextBoxX1=300", "@TextBoxY1=200",
                       "@TextBoxXL=50", "@TextBoxXR=100", "@TextBoxYU=150", "@TextBoxYD=80",
                       "@CheckDimU=0", "@CheckDimD=0", "@CheckDimL=0", "@CheckDimR=0", "@CheckBoxDraw=0", "@ButtonOK", "0,3000",
                       "@TabControl1=TabPage2", "@RadioButton1=1", "@TextBoxX=500", "@TextBoxX1=250", "@TextBoxY1=250", "@ButtonOK", "2000,0")
        Show(New FrmColumn)
        Dim outline = Ents(Of Polyline)()(1)
        ' The second polyline is the outline: the 600 × 400 column spans X -300..300 and Y
        ' 2800..3200, widened by 50 on the left, 100 on the right, 150 on top and 80 below.
        Assert.Equal({New Point2d(-350, 2720), New Point2d(400, 2720), New Point2d(400, 3350), New Point2d(-350, 3350)}, Vertices(outline))
        Dim round = Assert.Single(Ents(Of Circle)())
        ' Offsets of 250 both ways equal the radius, so the round column is centred on the pick.
        Assert.Equal(New Point3d(2000, 0, 0), round.Center)
    End Sub

    <Fact>
    Public Sub BeamHangsFromThePickWithItsWidthDimensionsBelow()
        TestHost.Start("アドメニュー", "@RadioButton1=1", "@TextBoxW=300", "@TextBoxH=600", "@TextBoxXL=150", "@TextBoxXR=150", "@TextBoxSL=150",
                       "@CheckDimD=1", "@CheckDimL=0", "@CheckDimR=0", "@CheckBox1=0", "@ButtonOK", "0,0")
        Application.SetSystemVariable("DIMSCALE", 100.0)
        Application.SetSystemVariable("DIMDLI", 3.75)
        Show(New FrmBeam)
        Dim pl = Assert.Single(Ents(Of Polyline)())
        ' The beam section is open along its top edge.
        Assert.False(pl.Closed)
        ' The sides start 150 below the pick and run down to the beam depth of 600; the width of
        ' 300 is split 150 and 150 about the pick.
        Assert.Equal({New Point2d(-150, -150), New Point2d(-150, -600), New Point2d(150, -600), New Point2d(150, -150)}, Vertices(pl))
        Dim dims = Ents(Of RotatedDimension)()
        Assert.Equal({150.0, 150.0, 300.0}, dims.Select(Function(d) Math.Round(d.Measurement, 6)))
        ' The width dimensions stand 375 below the bottom edge (-600 − 375 = -975), and the
        ' overall one another 375 lower, at -1350.
        Assert.Equal({-975.0, -975.0, -1350.0}, dims.Select(Function(d) Math.Round(d.DimLinePoint.Y, 6)))
    End Sub

    <Fact>
    Public Sub WallFacesLieOnTheLabelledSideAndItsCoreLinesOnTheSecondLayer()
        ' The first width "abc" is refused with a message; after that the wall runs from 0,0 to
        ' 5000,0, ESC ends the picking and the last answer cancels the dialog.
        Dim output = TestHost.Start("アドメニュー", "@TextBoxW=abc", "@ButtonOK", "@OK",
                       "@ComboBoxLyr=壁", "@ComboBoxLyr2=壁芯", "@TextBoxW=200", "@TextBoxWU=100", "@TextBoxW1=20", "@TextBoxW2=10",
                       "@CheckBoxTxt=1", "@TextBoxKigo=W1", "@CheckBoxDim=0", "@RadioButton1=1", "@ButtonOK", "0,0", "5000,0", "ESC", "@ButtonCancel")
        ' Both layers exist before the dialog opens, so its layer combo boxes can select them.
        adds.Tools.GetLayer("壁", 7)
        adds.Tools.GetLayer("壁芯", 1)
        Show(New FrmWall)
        Dim lines = Ents(Of Line)()
        ' The faces lie 20 beyond the core line above (100 + 20 = 120) and 10 beyond it below
        ' (-100 − 10 = -110).
        Assert.Equal({120.0, -110.0}, lines.Where(Function(l) l.Layer = "壁").Select(Function(l) l.StartPoint.Y))
        Assert.Equal({100.0, -100.0}, lines.Where(Function(l) l.Layer = "壁芯").Select(Function(l) l.StartPoint.Y))
        Assert.All(lines, Sub(l) Assert.Equal(5000.0, l.Length, 9))
        Dim label = Assert.Single(Ents(Of DBText)())
        Assert.Equal("W1", label.TextString)
        ' The label sits over the middle of the wall, at X 2500.
        Assert.Equal(New Point3d(2500, 220, 0), label.AlignmentPoint)
        Assert.Contains("数値を入力してください", output.ToString())
    End Sub

    ' ---------------------------------------------------------------- triangle, arrays, division

    <Fact>
    Public Sub TriangleApexFromTwoSidesWithBaseAndHeightTextsAndNoMarkerLeft()
        TestHost.Start()
        Dim baseLine = SolneviaAddLine(New Point3d(0, 0, 0), New Point3d(5, 0, 0))
        ' The base line is picked first and the point 2,5 above it chooses the side; sides of 3
        ' and 4 are given with a text height of 2.5.
        Feed(H(baseLine), "2,5", "@TextBoxL1=3", "@TextBoxL2=4", "@CheckBox1=1", "@TextBox1=2.5", "@ButtonOK")
        Show(New FrmAreaTri)
        Dim lines = Ents(Of Line)().Where(Function(l) l.ObjectId <> baseLine).ToList()
        ' Circles of radius 3 about (0,0) and radius 4 about (5,0) meet at x = (9 − 16 + 25)/10 =
        ' 1.8 and y = √(9 − 3.24) = 2.4, and both new sides end there.
        Assert.Equal({New Point3d(1.8, 2.4, 0), New Point3d(1.8, 2.4, 0)}, lines.Select(Function(l) Round(l.EndPoint)))
        Assert.Equal({New Point3d(0, 0, 0), New Point3d(5, 0, 0)}, lines.Select(Function(l) l.StartPoint))
        Dim texts = Ents(Of DBText)()
        Assert.Equal({"5", "2.4"}, texts.Select(Function(t) t.TextString))
        ' The texts give the base length 5 and the height 2.4; the height text is turned by a
        ' quarter turn.
        Assert.Equal(Math.PI / 2, texts(1).Rotation, 9)
        Assert.Empty(Ents(Of Circle)())
    End Sub

    <Fact>
    Public Sub ArcArrayRotatesCopiesByTheSummedArcLengths()
        TestHost.Start()
        Dim baseCircle = SolneviaAddCircle(New Point3d(0, 0, 0), 1000)
        Dim item = SolneviaAddCircle(New Point3d(1000, 0, 0), 50)
        ' "1000*5,750" means five arc lengths of 1000 followed by one of 750, measured along the
        ' base circle.
        Feed("@ButtonBase", H(baseCircle), "@ButtonSelect", H(item), "@TextBox1=1000*5,750", "@ButtonOK")
        Show(New FrmArrayArc)
        ' On a radius of 1000, the summed arc lengths 1000…5000 and 5750 are the angles in
        ' radians: 1, 2, 3, 4, 5 and 5.75.
        Dim angles = {1.0, 2, 3, 4, 5, 5.75}
        Assert.Equal(angles.Select(Function(a) Round(New Point3d(1000 * Math.Cos(a), 1000 * Math.Sin(a), 0))), NewCircles(baseCircle, item).Select(Function(c) Round(c.Center)))
    End Sub

    <Fact>
    Public Sub EdgeArrayCopiesOnThePerimeterOfTheGrid()
        TestHost.Start()
        Dim item = SolneviaAddCircle(New Point3d(0, 0, 0), 50)
        ' A spacing that is no number is refused before anything is copied.
        Feed("@TextBoxX=abc", "@TextBoxY=910", "@TextBoxXN=5", "@TextBoxYN=3", "@ButtonOK", "@OK", "@OK",
             "@TextBoxX=455", "@ButtonOK", H(item))
        Show(New FrmArrayEdge)
        Dim centres = Ents(Of Circle)().Select(Function(c) New Point2d(c.Center.X, c.Center.Y)).ToList()
        ' Five columns 455 apart and three rows 910 apart have 12 places on the edge of the grid,
        ' counting the original; the middle row keeps only its two ends.
        Assert.Equal(12, centres.Count)
        Dim expected = {0.0, 455, 910, 1365, 1820}.SelectMany(Function(x) {New Point2d(x, 0), New Point2d(x, 1820)}).
                       Concat({New Point2d(0, 910), New Point2d(1820, 910)})
        ' Both sides are sorted by X and then Y, so the order of creation does not matter.
        Assert.Equal(expected.OrderBy(Function(p) p.X).ThenBy(Function(p) p.Y), centres.OrderBy(Function(p) p.X).ThenBy(Function(p) p.Y))
    End Sub

    <Fact>
    Public Sub CopyDivideStepsCentreAndDiameterBetweenTwoCircles()
        TestHost.Start()
        Dim c1 = SolneviaAddCircle(New Point3d(0, 0, 0), 5), c2 = SolneviaAddCircle(New Point3d(100, 0, 0), 10)
        ' Picks the two circles and asks for 5 divisions, so four copies go between them.
        Feed(H(c1), H(c2), "5")
        EntEdit.SOLNEVIA_CopyDev()
        Dim made = NewCircles(c1, c2)
        ' The centre moves in steps of 100 / 5 = 20, and the diameter in steps of (20 − 10) / 5 =
        ' 2, from 10 up to 20.
        Assert.Equal({20.0, 40, 60, 80}, made.Select(Function(c) Math.Round(c.Center.X, 6)))
        Assert.Equal({12.0, 14, 16, 18}, made.Select(Function(c) Math.Round(c.Diameter, 6)))
    End Sub

    <Fact>
    Public Sub CopyDivideKeepsACentreOrEndPointTheTwoObjectsShare()
        TestHost.Start()
        Dim c1 = SolneviaAddCircle(New Point3d(300, 300, 0), 10), c2 = SolneviaAddCircle(New Point3d(300, 300, 0), 20)
        Dim l1 = SolneviaAddLine(New Point3d(500, 0, 0), New Point3d(600, 0, 0)), l2 = SolneviaAddLine(New Point3d(500, 0, 0), New Point3d(500, 100, 0))
        ' Each call picks two objects and asks for 2 divisions, which gives a single copy halfway
        ' between them.
        Feed(H(c1), H(c2), "2", H(l1), H(l2), "2")
        EntEdit.SOLNEVIA_CopyDev()
        EntEdit.SOLNEVIA_CopyDev()
        Dim made = NewCircles(c1, c2).Single()
        ' The lines share their start point (500,0), which stays fixed, while the copy's end is
        ' halfway between (600,0) and (500,100), at (550,50).
        Assert.Equal({New Point3d(300, 300, 0), New Point3d(500, 0, 0), New Point3d(550, 50, 0)},
                     {made.Center, Ents(Of Line)().Last().StartPoint, Round(Ents(Of Line)().Last().EndPoint)})
        ' The concentric circles keep their common centre, and the copy's radius is halfway
        ' between 10 and 20, which is 15.
        Assert.Equal(15.0, made.Radius, 9)
        ' On a layout the arc copies go to its paper space, as the circle and line copies do.
        LayoutManager.Current.CurrentLayout = "Layout1"
        Dim a1 = SolneviaAddArc(New Point3d(0, 0, 0), 10, 0, Math.PI / 2, "0", Nothing, "", 1, LineWeight.ByLayer, True)
        Dim a2 = SolneviaAddArc(New Point3d(0, 0, 0), 20, 0, Math.PI / 2, "0", Nothing, "", 1, LineWeight.ByLayer, True)
        Feed(H(a1), H(a2), "2")
        EntEdit.SOLNEVIA_CopyDev()
        ' The arc copies went to the layout's paper space, so model space holds no arcs.
        Assert.Empty(Ents(Of Arc)())
    End Sub

    <Fact>
    Public Sub CancelledPicksEndWithTheCodesOwnMessageAndLeaveNothing()
        Dim output = TestHost.Start()
        Dim c1 = SolneviaAddCircle(New Point3d(0, 0, 0), 5)
        SolneviaAddLine(New Point3d(0, 0, 0), New Point3d(5, 0, 0))
        ' In order: ESC at the first pick of the first command, a circle and then ESC in the
        ' second command, ESC at both picks of the arc array form followed by Cancel, and ESC in
        ' the triangle form.
        Feed("ESC", H(c1), "ESC", "@ButtonSelect", "ESC", "@ButtonBase", "ESC", "@ButtonCancel", "ESC")
        EntEdit.SOLNEVIA_CopyDev()
        EntEdit.SOLNEVIA_CopyDev()
        Show(New FrmArrayArc)
        Show(New FrmAreaTri)
        Dim text = output.ToString()
        Assert.Contains("円、円弧または線分を選択してください", text)
        Assert.Contains("円を選択してください", text)
        Assert.Contains("円または円弧を選択してください", text)
        ' Each cancellation ends with the command's own prompt message and no error text.
        Assert.DoesNotContain("(Error)", text)
        ' Only the circle and the line drawn by the test are still there.
        Assert.Equal(2, TestHost.ModelEntities().Count)
    End Sub

    ' ---------------------------------------------------------------- grid and level lines

    <Fact>
    Public Sub GridLinesAreCentredOnThePickWithDimensionsAndLabels()
        ' "2000*2,3000,4000" means the spans 2000, 2000, 3000 and 4000, together 11000; the Y
        ' spans 3000, 5000 and 2000 add up to 10000.
        TestHost.Start("アドメニュー", "@TextBoxX=2000*2,3000,4000", "@TextBoxY=3000,5000,2000", "@ComboBoxX=X1", "@ComboBoxY=Y1",
                       "@TextBoxL1=50", "@TextBoxL2=10", "@TextBoxL3=7", "@TextBoxL4=3", "@CheckBoxTsin2=1",
                       "@CheckBoxST=1", "@CheckBoxSL=1", "@CheckBoxSB=0", "@CheckBoxSR=0",
                       "@CheckBoxKT=1", "@CheckBoxKL=1", "@CheckBoxKB=0", "@CheckBoxKR=0", "@ButtonOK", "50000,20000")
        Application.SetSystemVariable("DIMSCALE", 100.0)
        Show(New FrmTsin)
        Dim lines = Ents(Of Line)()
        ' The X grid is centred on the pick: it starts at 50000 − 11000/2 = 44500, and each span
        ' is added in turn.
        Assert.Equal({44500.0, 46500, 48500, 51500, 55500}, lines.Where(Function(l) l.StartPoint.X = l.EndPoint.X).Select(Function(l) l.StartPoint.X))
        ' Centred on Y 20000, the first line is at 20000 − 10000/2 = 15000, followed by 18000,
        ' 23000 and 25000.
        Assert.Equal({15000.0, 18000, 23000, 25000}, lines.Where(Function(l) l.StartPoint.Y = l.EndPoint.Y).Select(Function(l) l.StartPoint.Y))
        ' The overall dimension comes before the span dimensions, first for X and then for Y.
        Assert.Equal({11000.0, 2000, 2000, 3000, 4000, 10000, 3000, 5000, 2000}, Ents(Of RotatedDimension)().Select(Function(d) Math.Round(d.Measurement, 6)))
        ' The labels count on from X1 and Y1, one for each grid line.
        Assert.Equal({"X1", "X2", "X3", "X4", "X5", "Y1", "Y2", "Y3", "Y4"}, Ents(Of BlockReference)().Where(Function(b) b.Name = "TORISIN").Select(Function(b) AttText(b)))
    End Sub

    <Fact>
    Public Sub LevelLinesAtTheStoreyHeightsWithTheirLevelMarks()
        ' The Y spans 150, 3200, 2900 four times, 400 and 1000 add up to 16350; the labels count
        ' from 1 with the suffix FL.
        TestHost.Start("アドメニュー", "@TextBoxX=2000*2,3000,4000", "@TextBoxY=150,3200,2900*4,400,1000", "@ComboBoxX=X1", "@ComboBoxY=1", "@ComboBoxY2=FL",
                       "@CheckBoxTsin2=1", "@CheckBoxKR=1", "@CheckBoxSR=1", "@CheckBoxKL=0", "@CheckBoxSL=0", "@CheckBoxKB=1", "@CheckBoxSB=0",
                       "@CheckBoxKG=1", "@CheckBoxKP=1", "@CheckBoxKT=1", "@ButtonOK", "0,0")
        Application.SetSystemVariable("DIMSCALE", 100.0)
        Show(New FrmKsin)
        ' Adding half the total height, 16350 / 2 = 8175, turns the line positions into levels
        ' above the lowest line, because the picked Y 0 is the centre of the set.
        Dim levels = Ents(Of Line)().Where(Function(l) l.StartPoint.Y = l.EndPoint.Y).Select(Function(l) l.StartPoint.Y + 8175).ToList()
        Assert.Equal({0.0, 150, 3350, 6250, 9150, 12050, 14950, 15350, 16350}, levels)
        Assert.Equal({"GL", "1FL", "2FL", "3FL", "4FL", "5FL", "RFL", "パラペット天端", "最高高さ"},
                     Ents(Of BlockReference)().Where(Function(b) b.Name = "Level").Select(Function(b) AttText(b)))
        ' The four X spans give five vertical grid lines and so five grid labels.
        Assert.Equal(5, Ents(Of BlockReference)().Where(Function(b) b.Name = "TORISIN").Count())
    End Sub

    <Fact>
    Public Sub ALevelSpanRepeatedOnceIsKept()
        ' "3200*1" stays a single span of 3200.
        TestHost.Start("アドメニュー", "@TextBoxX=2000,3000", "@TextBoxY=150,3200*1,2900", "@CheckBoxTsin2=1", "@CheckBoxKR=0", "@CheckBoxSR=0",
                       "@CheckBoxKL=0", "@CheckBoxSL=0", "@CheckBoxKB=0", "@CheckBoxSB=0", "@CheckBoxKG=0", "@CheckBoxKP=0", "@CheckBoxKT=0", "@ButtonOK", "0,0")
        Show(New FrmKsin)
        ' The spans 150, 3200 and 2900 add up to 6250, and its half, 3125, shifts the lines back
        ' to levels measured from the lowest line.
        Dim levels = Ents(Of Line)().Where(Function(l) l.StartPoint.Y = l.EndPoint.Y).Select(Function(l) l.StartPoint.Y + 3125).ToList()
        Assert.Equal({0.0, 150, 3350, 6250}, levels)
    End Sub

    <Fact>
    Public Sub ANewGridLayerTakesTheTrueColourChosenForIt()
        ' Each dialog creates its own new layer and gives it the colour typed for it.
        TestHost.Start("アドメニュー", "@CheckBoxTsin=1", "@TextBoxTsin=通芯A", "@ButtonTsin", "@TextBoxColor=10,20,30", "@ButtonOK", "@ButtonOK", "0,0",
                       "@CheckBoxTsin=1", "@TextBoxTsin=通芯B", "@ButtonTsin", "@TextBoxColor=40,50,60", "@ButtonOK", "@ButtonOK", "0,0")
        Try
            Show(New FrmTsin)
            Show(New FrmKsin)
            Using tr = TestHost.Db.TransactionManager.StartTransaction()
                Dim lt = DirectCast(tr.GetObject(TestHost.Db.LayerTableId, OpenMode.ForRead), LayerTable)
                ' Compares ARGB values, so the red, green and blue components of each layer colour
                ' must match exactly.
                Assert.Equal({System.Drawing.Color.FromArgb(10, 20, 30).ToArgb(), System.Drawing.Color.FromArgb(40, 50, 60).ToArgb()},
                             {"通芯A", "通芯B"}.Select(Function(n) DirectCast(tr.GetObject(lt(n), OpenMode.ForRead), LayerTableRecord).Color.ColorValue.ToArgb()))
            End Using
        Finally
            ' Clears the stored entry so that later tests start from the default.
            adds.AcadRegistry.GetInstance().SetEnvA("KIJUN", "")
        End Try
    End Sub

    <Fact>
    Public Sub ANonNumericDetailOrACancelledPickEndsTheGridDialogsWithTheirUndoGroupClosed()
        ' Each dialog is given the non-numeric "abc" once, which it refuses with a message that is
        ' then dismissed.
        TestHost.Start("アドメニュー", "@TextBoxL1=abc", "@ButtonOK", "@OK", "@TextBoxL1=abc", "@ButtonOK", "@OK")
        ' The undo nesting depth is read by reflection from a non-public field of the active
        ' document.
        Dim doc = DirectCast(Application.AcadApplication, Autodesk.AutoCAD.Interop.AcadApplication).ActiveDocument
        Dim depth = doc.GetType().GetField("UndoMarkDepth", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Try
            Show(New FrmTsin)
            ' A depth of 0 after a dialog has closed means each undo mark it started was also
            ' ended.
            Assert.Equal(0, depth.GetValue(doc))
            Show(New FrmKsin)
            Assert.Equal(0, depth.GetValue(doc))
            Assert.Empty(Ents(Of Line)())
            ' A valid value followed by ESC at the insertion point cancels the grid after it has
            ' been accepted.
            Feed("@TextBoxL1=50", "@ButtonOK", "ESC")
            Show(New FrmTsin)
            Assert.Equal(0, depth.GetValue(doc))
            Assert.Empty(Ents(Of Line)())
        Finally
            ' The dialogs store what was typed; the next grid starts from the default again.
            adds.AcadRegistry.GetInstance().SetEnvA("TsinL1", "")
        End Try
    End Sub

    ' ---------------------------------------------------------------- blocks

    <Fact>
    Public Sub ReplaceBlocksPutsTheNewBlockWhereTheOldReferencesStood()
        TestHost.Start()
        DefineBlock("A") : DefineBlock("C")
        adds.Tools.InsertBlk("A", New Point3d(0, 0, 0))
        ' The second reference is placed with a scale of 2 and a rotation of π/6 on layer "0".
        adds.Tools.InsertBlk("A", New Point3d(100, 0, 0), False, "0", 2.0, Math.PI / 6)
        Feed("@ComboBox0=A", "@ComboBox10=C", "@CheckBoxSelect=0", "@ButtonOK")
        Show(New FrmReplaceBlocks)
        Dim refs = Ents(Of BlockReference)()
        Assert.All(refs, Sub(b) Assert.Equal("C", b.Name))
        ' The replacements stand at the old references' positions and in their order.
        Assert.Equal({New Point3d(0, 0, 0), New Point3d(100, 0, 0)}, refs.Select(Function(b) b.Position))
        Assert.Equal(Math.PI / 6, refs(1).Rotation, 9)
        Assert.Equal(2.0, refs(1).ScaleFactors.X, 9)
        ' A new name that is no block of the drawing replaces nothing and loses no reference.
        Feed("@ComboBox0=C", "@ComboBox10=NOPE", "@CheckBoxSelect=0", "@ButtonOK", "@OK")
        ' The unknown block name brings up a message that is dismissed, and both references stay
        ' as block C.
        Show(New FrmReplaceBlocks)
        Assert.Equal({"C", "C"}, Ents(Of BlockReference)().Select(Function(b) b.Name))
    End Sub

    <Fact>
    Public Sub BlockCountListsEachNameWithItsCount()
        Dim output = TestHost.Start()
        DefineBlock("A") : DefineBlock("B")
        For i = 0 To 2
            adds.Tools.InsertBlk("A", New Point3d(i * 10, 0, 0))
        Next
        adds.Tools.InsertBlk("B", New Point3d(0, 50, 0))
        ' "all" answers the selection prompt with every object in the drawing.
        Feed("all")
        DbCount.AddsDbcount()
        ' Carriage returns are removed, so the expected lines can be joined with a single line
        ' feed.
        Dim text = output.ToString().Replace(vbCr, "")
        Assert.Contains("● A" & vbLf & "   ---> 3 個", text)
        Assert.Contains("● B" & vbLf & "   ---> 1 個", text)
    End Sub

    <Fact>
    Public Sub NumberingWritesTheStartValueAndItsSuccessorsOnThePicks()
        TestHost.Start()
        DefineBlock("A")
        Dim ids = Enumerable.Range(0, 3).Select(Function(i) adds.Tools.InsertBlk("A", New Point3d(i * 10, 0, 0))).ToList()
        ' A1 goes to the first pick, ids(2), then A2 to ids(0) and A3 to ids(1); ESC ends the
        ' picking.
        Feed("@TextBox=A1", "@OK", H(ids(2)), H(ids(0)), H(ids(1)), "ESC")
        INumber.SOLNEVIA_INumber()
        ' Listed in insertion order, the references read A2, A3, A1.
        Assert.Equal({"A2", "A3", "A1"}, Ents(Of BlockReference)().Select(Function(b) AttText(b)))
        ' GetNextNumber increments the first run of digits and keeps the rest: "1FL" → "2FL",
        ' "1/15" → "2/15", and "A9" → "A10", where the carry adds a digit.
        Assert.Equal({"2FL", "2/15", "A10", "10"}, {"1FL", "1/15", "A9", "9"}.Select(Function(s) INumber.GetNextNumber(s)))
    End Sub

End Class
