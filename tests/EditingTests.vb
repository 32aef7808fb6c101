Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcadStandIn
Imports adds
Imports valdaria

''' <summary>The editing and dimension tools behind the licence gate: EntEdit (ADDS_ALIGN, ADDS_MATCH), AeckDimension
''' (ADDS_DIM_*), FrmChgDim (ADDS_ChgDim), FandR (ADDS_FandR, ADDS_FandR2), AECK_LINE and AECK_RTDIM.</summary>
Public Class EditingTests

    Private Shared Function P(x As Double, y As Double) As Point3d
        Return New Point3d(x, y, 0)
    End Function

    ''' <summary>
    ''' Appends the entity to model space in its own committed transaction, so the entity is
    ''' readable by later helpers and by the command under test. AddNewlyCreatedDBObject must follow
    ''' AppendEntity so the transaction takes in the new object.
    ''' </summary>
    Private Shared Function Add(e As Entity) As ObjectId
        Using tr = TestHost.Db.TransactionManager.StartTransaction()
            Dim bt = DirectCast(tr.GetObject(TestHost.Db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim ms = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim id = ms.AppendEntity(e)
            tr.AddNewlyCreatedDBObject(e, True)
            tr.Commit()
            Return id
        End Using
    End Function

    ''' <summary>A horizontal dimension from (x1,0) to (x2,0), its line at y.</summary>
    Private Shared Function AddDim(x1 As Double, x2 As Double, y As Double, Optional text As String = "") As ObjectId
        ' Rotation 0 makes the dimension horizontal, and the dimension-line point (x1, y) places
        ' its line. The measurement is x2 − x1: AddDim(0, 300, -20) measures 300 with its line at
        ' y = −20.
        Return Add(New RotatedDimension(0, P(x1, 0), P(x2, 0), P(x1, y), text, TestHost.Db.Dimstyle))
    End Function

    Private Shared Function Ent(Of T As Entity)(id As ObjectId) As T
        ' Single throws when the id is not found among the model entities, so an entity that a
        ' command erased fails here instead of returning stale data.
        Return DirectCast(TestHost.ModelEntities().Single(Function(e) e.ObjectId = id), T)
    End Function

    Private Shared Function Model(Of T As Entity)() As List(Of T)
        Return TestHost.ModelEntities().OfType(Of T)().ToList()
    End Function

    ''' <summary>Handles as a selection line.</summary>
    Private Shared Function Hs(ParamArray ids As ObjectId()) As String
        ' Builds the space-separated handle line that a fed selection prompt reads, so two objects
        ' become one line, "h1 h2".
        Return String.Join(" ", ids.Select(Function(i) i.Handle.ToString()))
    End Function

    Private Shared Sub Feed(ParamArray lines As String())
        ' The fed lines go to the command's prompts, which take them in call order, one whole line
        ' per prompt.
        CommandLine.FeedLines(lines)
    End Sub

    ' ---- EntEdit: ADDS_ALIGN, ADDS_MATCH

    <Fact>
    Public Sub AlignMovesEachObjectByItsAnchorOntoTheBaseCurve()
        TestHost.Start()
        ' The first fed line picks the base line on y = 0; the second picks the four objects to
        ' move onto it.
        Dim baseLine = Add(New Line(P(0, 0), P(100, 0)))
        Dim c = Add(New Circle(P(50, 20), Vector3d.ZAxis, 5))
        Dim t = Add(New DBText() With {.Position = P(10, 30), .TextString = "A"})
        Dim l = Add(New Line(P(20, 10), P(20, 40)))
        Dim m = Add(New MText() With {.Location = P(60, 30), .Contents = "B"})
        Feed(Hs(baseLine), Hs(c, t, l, m))
        EntEdit.SOLNEVIA_AlignToCurve()
        ' Each object keeps its x and drops onto y = 0. The circle moves by its centre and the
        ' texts by their insertion points. The line (20,10)-(20,40) shifts by −10, so its lower
        ' end lands on the base line and it ends at (20,30).
        Assert.Equal(P(50, 0), Ent(Of Circle)(c).Center)
        Assert.Equal(P(10, 0), Ent(Of DBText)(t).Position)
        Assert.Equal({P(20, 0), P(20, 30)}, {Ent(Of Line)(l).StartPoint, Ent(Of Line)(l).EndPoint})
        Assert.Equal(P(60, 0), Ent(Of MText)(m).Location)
    End Sub

    <Fact>
    Public Sub MatchCopiesTheSourceTextToADimensionAnMTextAMultileaderAndTheFirstAttribute()
        TestHost.Start()
        Dim src = Add(New DBText() With {.TextString = "ABC"})
        Dim d = AddDim(0, 300, -20)
        Dim m = Add(New MText() With {.Contents = "Y"})
        Dim ml = Add(New MLeader() With {.MText = New MText() With {.Contents = "ML"}})
        Dim blk = Tools.InsertBlk(Tools.FindFile("kobai.DWG"), P(0, 50))
        Feed(Hs(src), Hs(d, m, ml, blk))
        EntEdit.SOLNEVIA_TextCopyPaste()
        Assert.Equal("ABC", Ent(Of RotatedDimension)(d).DimensionText)
        Assert.Equal("ABC", Ent(Of MText)(m).Contents)
        Assert.Equal("ABC", Ent(Of MLeader)(ml).MText.Contents)
        Using tr = TestHost.Db.TransactionManager.StartTransaction()
            Dim atts = Ent(Of BlockReference)(blk).AttributeCollection.Cast(Of ObjectId)().Select(Function(a) DirectCast(tr.GetObject(a, OpenMode.ForRead), AttributeReference).TextString)
            ' Only the first attribute is expected to take the copied text; the second stays
            ' empty.
            Assert.Equal({"ABC", ""}, atts)
        End Using
    End Sub

    <Fact>
    Public Sub MatchFromADimensionShowingItsMeasurementChangesNothing()
        Dim out = TestHost.Start()
        ' A dimension with no override text shows its measurement, so it offers no text to copy.
        Dim src = AddDim(0, 300, -20)
        Dim t = Add(New DBText() With {.TextString = "X"})
        Feed(Hs(src))
        EntEdit.SOLNEVIA_TextCopyPaste()
        ' Only the source line is fed. The target text could change only if the command took text
        ' from the dimension, so it is expected to stay X.
        Assert.Contains("文字列を含むブロック、テキスト、マルチテキスト、引出線、寸法を選択してください", out.ToString())
        Assert.Equal("X", Ent(Of DBText)(t).TextString)
    End Sub

    ' ---- AeckDimension: ADDS_DIM_*

    <Fact>
    Public Sub DimBreakSplitsADimensionAtThePickedPointOnItsLine()
        TestHost.Start()
        Dim d = AddDim(0, 300, -20)
        ' The second fed line is the break point: x = 120 lies between the extension points at 0
        ' and 300.
        Feed(Hs(d), "120,0")
        AeckDimension.AECK_Dim_Break()
        Dim dims = Model(Of RotatedDimension)().OrderBy(Function(x) x.XLine1Point.X).ToList()
        ' Splitting 300 at x = 120 yields 120 and 180. Rounding to nine places absorbs floating
        ' error, and sorting by the first extension point fixes the order.
        Assert.Equal({120.0, 180.0}, dims.Select(Function(x) Math.Round(x.Measurement, 9)))
        Assert.Equal({P(0, 0), P(120, 0)}, dims.Select(Function(x) x.XLine1Point))
        Assert.All(dims, Sub(x) Assert.Equal(P(0, -20), x.DimLinePoint))
        Assert.All(dims, Sub(x) Assert.Equal(AnnotativeStates.False, x.Annotative))
    End Sub

    <Fact>
    Public Sub DimCompoJoinsThePickfirstDimensionsIntoOneWithTheArrowsOfTheLast()
        Dim out = TestHost.Start()
        Dim a = AddDim(0, 100, -20)
        Dim b = AddDim(100, 250, -30)
        Using tr = TestHost.Db.TransactionManager.StartTransaction()
            ' Only the second dimension gets a distinct arrow size, which shows whose arrows the
            ' joined dimension takes.
            DirectCast(tr.GetObject(b, OpenMode.ForWrite), RotatedDimension).Dimasz = 0.7
            tr.Commit()
        End Using
        ' SELECT fills the pickfirst set, which this command reads instead of prompting.
        CommandRegistry.ExecuteLine("SELECT " & Hs(a, b))
        AeckDimension.AECK_Dim_Compo()
        Dim d = Assert.Single(Model(Of RotatedDimension)())
        ' The joined dimension spans 0 to 250 (100 + 150). It keeps the first dimension's line at
        ' y = −20 and takes the last one's arrow size of 0.7.
        Assert.Equal(250.0, d.Measurement, 9)
        Assert.Equal(P(0, -20), d.DimLinePoint)
        Assert.Equal(0.7, d.Dimasz, 9)
        Assert.Equal(AnnotativeStates.False, d.Annotative)
        Assert.DoesNotContain("(Error)", out.ToString())
    End Sub

    <Fact>
    Public Sub DimSumSendsDimlinearFromTheOutermostExtensionPoints()
        TestHost.Start()
        Dim a = AddDim(100, 250, -20)
        Dim b = AddDim(0, 100, -20)
        ' The handles are fed with a (starting at 100) first, so the outermost points must be
        ' found by value rather than by order. The point 0,-40 places the new dimension line.
        Feed(Hs(a, b), "0,-40")
        AeckDimension.AECK_Dim_Sum()
        ' The command only queues a DIMLINEAR call, so the queue must run before the new dimension
        ' exists.
        CommandRegistry.RunQueued()
        ' The line point at y = −40 singles out the new dimension from the two inputs at y = −20.
        Dim d = Model(Of RotatedDimension)().Single(Function(x) x.DimLinePoint = P(0, -40))
        Assert.Equal({P(0, 0), P(250, 0)}, {d.XLine1Point, d.XLine2Point})
        Assert.Equal(0.0, d.Rotation, 9)
    End Sub

    <Fact>
    Public Sub AddPrefixAndAddBottomWrapTheMeasuredValue()
        TestHost.Start()
        Dim d = AddDim(0, 100, -20)
        Feed(Hs(d), "W=")
        ' True puts the text before the <> measurement placeholder. False adds it after a \X
        ' break. The second call builds on the first call's result.
        AeckDimension.AECK_Dim_AddText(True)
        Assert.Equal("W=<>", Ent(Of RotatedDimension)(d).DimensionText)
        Feed(Hs(d), "(W1)")
        AeckDimension.AECK_Dim_AddText(False)
        Assert.Equal("W=<>\X(W1)", Ent(Of RotatedDimension)(d).DimensionText)
    End Sub

    <Fact>
    Public Sub AddCommaSetsDesktopUnitsAndTheWindowsSeparatorRemoveCommaDecimal()
        TestHost.Start()
        Dim d = AddDim(0, 12345, 1000)
        ' Starting from a blank separator makes the switch to "," observable.
        FrmChgDim.SetThousandSep(" ")
        CommandRegistry.ExecuteLine("SELECT " & Hs(d))
        AeckDimension.AECK_Dim_Comma(True)
        ' Dimlunit 6 is the Windows-desktop unit format and 2 is decimal, one for each direction
        ' of the command.
        Assert.Equal(6, Ent(Of RotatedDimension)(d).Dimlunit)
        Assert.Equal(",", FrmChgDim.GetThousandSep())
        AeckDimension.AECK_Dim_Comma(False)
        Assert.Equal(2, Ent(Of RotatedDimension)(d).Dimlunit)
    End Sub

    <Fact>
    Public Sub DimExtChgFixesTheExtensionLinesAtThePickedDistanceOverDimscale()
        TestHost.Start()
        Dim d = AddDim(0, 12345, 1000)
        Using tr = TestHost.Db.TransactionManager.StartTransaction()
            DirectCast(tr.GetObject(d, OpenMode.ForWrite), RotatedDimension).Dimscale = 100
            tr.Commit()
        End Using
        ' The pick lies 500 from the dimension line at y = 1000. With Dimscale 100, the fixed
        ' extension length becomes 500 / 100 = 5.
        Feed(Hs(d), "3000,500")
        AeckDimension.AECK_DimExt_Chg()
        Dim r = Ent(Of RotatedDimension)(d)
        Assert.True(r.DimfxlenOn)
        Assert.Equal(5.0, r.Dimfxlen, 9)
    End Sub

    <Fact>
    Public Sub DimAlignPutsThePickfirstDimensionLinesOnTheReferences()
        TestHost.Start()
        Dim a = AddDim(0, 12345, 1000)
        Dim b = Add(New RotatedDimension(0, P(0, 2000), P(5000, 2000), P(0, 3000), "", TestHost.Db.Dimstyle))
        CommandRegistry.ExecuteLine("SELECT " & Hs(a, b))
        ' The fed handle names a as the reference, so b, also in the pickfirst set, is the one
        ' that moves.
        Feed(Hs(a))
        AeckDimension.AECK_Dim_Align()
        ' b's line drops from y = 3000 to a's y = 1000 while its extension points stay put, so the
        ' measurement remains 5000.
        Assert.Equal(P(0, 1000), Ent(Of RotatedDimension)(b).DimLinePoint)
        Assert.Equal(5000.0, Ent(Of RotatedDimension)(b).Measurement, 9)
    End Sub

    <Fact>
    Public Sub DimArrangeRightMovesTheTextHalfTheMeasurementAlongTheLine()
        TestHost.Start()
        Dim d = AddDim(0, 1000, -20)
        ' R places the text to the right. From the midpoint x = 500, half of the 1000 measurement
        ' further along gives x = 1000 on the line at y = −20.
        Feed(Hs(d), "R")
        AeckDimension.AECK_Dim_Arrange()
        Dim r = Ent(Of RotatedDimension)(d)
        Assert.Equal(P(1000, -20), r.TextPosition)
        Assert.Equal(AttachmentPoint.MiddleLeft, r.TextAttachment)
        Assert.Equal({1, 2}, {r.Dimtad, r.Dimtmove})
    End Sub

    ' ---- FrmChgDim: ADDS_ChgDim

    <Fact>
    Public Sub ChgDimAppliesArrowsBracketsAndSeparatorAndComesBackUntilClosed()
        TestHost.Start()
        FrmChgDim.SetThousandSep(",")
        Dim a = AddDim(0, 100, -20)
        Dim b = AddDim(0, 200, -40)
        ' Each "@name=value" line sets a dialog control and each "@Button…" line presses one.
        ' After OK, the handle line answers the selection and the dialog opens again. The second
        ' pass changes only the bracket, and Cancel ends the loop.
        Feed("@NoneButtonL=1", "@ComboBox1=]", "@RadioButton13=1", "@ButtonOK", Hs(a), "@ComboBox1=)", "@ButtonOK", Hs(b), "@ButtonCancel")
        Using f As New FrmChgDim
            Application.ShowModalDialog(f)
        End Using
        Dim ra = Ent(Of RotatedDimension)(a)
        ' The left arrow is expected to be none and the right a small dot, both resolved through
        ' the block table at arrow size 0.7. The "]" chosen in the combo wraps the placeholder as
        ' "[<>]", and the radio choice sets Dimlunit 6.
        Assert.Equal(Tools.GetBlockId("_None"), ra.Dimblk1)
        Assert.Equal(Tools.GetBlockId("_DotSmall"), ra.Dimblk2)
        Assert.False(ra.Dimblk1.IsNull)
        Assert.Equal(0.7, ra.Dimasz, 9)
        Assert.Equal("[<>]", ra.DimensionText)
        Assert.Equal(6, ra.Dimlunit)
        Assert.Equal("(<>)", Ent(Of RotatedDimension)(b).DimensionText)
        ' The drawing's own arrow setting, used while the arrows were applied, is given back.
        Assert.Equal("", Application.GetSystemVariable("DIMBLK"))
    End Sub

    ' ---- FandR: ADDS_FandR, ADDS_FandR2

    <Fact>
    Public Sub FandRReplacesInTextsMTextsDimensionsAttributesAndCellsAndCountsThem()
        TestHost.Start()
        Dim t = Add(New DBText() With {.TextString = "ABC-1"})
        Dim m = Add(New MText() With {.Contents = "abc-2"})
        Dim d = AddDim(0, 100, -20, "ABC <>")
        Dim blk = Tools.InsertBlk(Tools.FindFile("kobai.DWG"), P(0, 50))
        Tools.ChangeAttVal2(blk, "高さ", "ABC")
        Dim tb As New Table()
        tb.SetSize(1, 2)
        tb.Cells(0, 0).TextString = "ABC"
        Dim tbl = Add(tb)
        ' The fed lines are the search string and then its replacement.
        Feed("ABC", "XYZ")
        ' Five hits are counted: the text, the MText (matched regardless of case), the dimension
        ' override, one attribute and one table cell. The <> placeholder in the dimension text
        ' survives.
        Assert.Equal(5L, FandR.ReplaceText(FandR.EntityTypes.AllEntities))
        Assert.Equal("XYZ-1", Ent(Of DBText)(t).TextString)
        Assert.Equal("XYZ-2", Ent(Of MText)(m).Contents)
        Assert.Equal("XYZ <>", Ent(Of RotatedDimension)(d).DimensionText)
        Assert.Equal("XYZ", Ent(Of Table)(tbl).Cells(0, 0).TextString)
    End Sub

    <Fact>
    Public Sub FandR2AsksTheTypeFirstAndReplacesOnlyThatType()
        TestHost.Start()
        Dim t = Add(New DBText() With {.TextString = "ABC-1"})
        Dim m = Add(New MText() With {.Contents = "ABC-2"})
        ' TE chooses the text type before the search and replacement, so the MText holding the
        ' same string is left alone and one hit is counted.
        Feed("TE", "ABC", "Q")
        Assert.Equal(1L, FandR.ReplaceText())
        Assert.Equal("Q-1", Ent(Of DBText)(t).TextString)
        Assert.Equal("ABC-2", Ent(Of MText)(m).Contents)
    End Sub

    <Fact>
    Public Sub FandREmptyingATextErasesItAndACancelGivesMinusOne()
        TestHost.Start()
        Add(New DBText() With {.TextString = "ABC"})
        ' The lowercase search still matches "ABC". The empty replacement erases the text rather
        ' than leaving an empty one.
        Feed("abc", "")
        Assert.Equal(1L, FandR.ReplaceText(FandR.EntityTypes.TEXT))
        Assert.Empty(Model(Of DBText)())
        Feed("ESC")
        ' ESC at the first prompt cancels, and −1 reports that to the caller.
        Assert.Equal(-1L, FandR.ReplaceText(FandR.EntityTypes.TEXT))
    End Sub

    ' ---- AECK_LINE, AECK_RTDIM (no gate)

    <Fact>
    Public Sub AeckLineAndRtdimDrawTheirSampleLineAndSevenDimensions()
        Dim out = TestHost.Start()
        ' The commands are called on a fresh command-class instance with no licence check before
        ' them.
        Dim cc As New valdaria.Valdaria.CommandClass()
        cc.AECK_LINE()
        cc.AECK_RTDIM()
        Dim l = Assert.Single(Model(Of Line)())
        Assert.Equal({P(0, 0), P(100, 0)}, {l.StartPoint, l.EndPoint})
        ' The seven measurements, sorted ascending, are two of 500 and five of 1500.
        Assert.Equal({500.0, 500, 1500, 1500, 1500, 1500, 1500}, Model(Of RotatedDimension)().Select(Function(x) Math.Round(x.Measurement, 9)).OrderBy(Function(x) x))
        Assert.Contains("AECK_LINE: add AeckLine.", out.ToString())
        Assert.Contains("AECK_RTDIM: add RotateDimension.", out.ToString())
    End Sub

End Class
