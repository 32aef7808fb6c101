Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports IxveNia.SolneviaLibrary.SolneviaLibrary
Imports IxveNia.SolneviaEditorInput

''' <summary>IxveNia as the add-in calls it: entity creation into the drawing, prompts on fed input, the pickfirst set.</summary>
Public Class IxveNiaTests

    <Fact>
    Public Sub AddLineCircleAndPolylinePutTheirGeometryOnTheGivenLayer()
        TestHost.Start()
        ' err starts at 1, so a 0 afterwards shows that the call set it; the other tests follow
        ' the same pattern.
        Dim err As Integer = 1
        Dim lineId = SolneviaAddLine(New Point3d(0, 0, 0), New Point3d(100, 0, 0), "0", Nothing, "", 1, LineWeight.ByLayer, False, err)
        Assert.Equal(0, err)
        Dim circleId = SolneviaAddCircle(New Point3d(5, 5, 0), 2.5, "0", Nothing, "", 1, LineWeight.ByLayer, False, err)
        Assert.Equal(0, err)
        ' The three vertices (0,0), (10,0) and (10,5), with the closed flag, form a right
        ' triangle.
        Dim pts As New Point2dCollection({New Point2d(0, 0), New Point2d(10, 0), New Point2d(10, 5)})
        Dim plId = SolneviaAddPolyline(pts, True, "0", Nothing, "", 1, LineWeight.ByLayer, False, 0.0, err)
        Assert.Equal(0, err)

        Dim ents = TestHost.ModelEntities()
        Assert.Equal(3, ents.Count)
        Dim l = Assert.IsType(Of Line)(ents.Single(Function(e) e.ObjectId = lineId))
        Assert.Equal(New Point3d(100, 0, 0), l.EndPoint)
        Assert.Equal("0", l.Layer)
        Dim c = Assert.IsType(Of Circle)(ents.Single(Function(e) e.ObjectId = circleId))
        Assert.Equal(2.5, c.Radius, 9)
        Assert.Equal(New Point3d(5, 5, 0), c.Center)
        Dim pl = Assert.IsType(Of Polyline)(ents.Single(Function(e) e.ObjectId = plId))
        Assert.True(pl.Closed)
        Assert.Equal(3, pl.NumberOfVertices)
        ' The closed length is 10 + 5 + √(10² + 5²) = 15 + √125, so the closing segment must be
        ' counted.
        Assert.Equal(15 + Math.Sqrt(125), pl.Length, 9)
        ' A zero radius is expected to fail with a nonzero error code.
        SolneviaAddArc(New Point3d(0, 0, 0), 0, 0, Math.PI, "0", Nothing, "", 1, LineWeight.ByLayer, False, err)
        Assert.NotEqual(0, err)
    End Sub

    <Fact>
    Public Sub AnInsertedBlockReferenceTakesTheRotationScaleAndAnnotativeFlagSetOnIt()
        TestHost.Start()
        Dim err As Integer = 1
        ' The block is inserted from a drawing found on the support path, at (10,20) on layer 0.
        Dim id = SolneviaInsertBlockReferenceFromDWG(adds.Tools.FindFile("kobai.DWG"), New Point3d(10, 20, 0), False, "0", 1, 0, err)
        Assert.Equal(0, err)
        ' The three setters act on the stored reference by id, so reading it back shows whether
        ' each change reached the drawing.
        SolneviaSetBlockReferenceRotation(id, 0.5, err)
        SolneviaSetBlockReferenceScaleFactors(id, New Scale3d(2), err)
        SolneviaSetBlockReferenceAnnotativeStates(id, True, err)
        Dim br = SolneviaGetBlockReference(id, err)
        Assert.Equal(0.5, br.Rotation, 9)
        Assert.Equal(2.0, br.ScaleFactors.X, 9)
        Assert.Equal(AnnotativeStates.True, br.Annotative)
    End Sub

    <Fact>
    Public Sub AddSunPlacesTheSunForTheGivenLocationsOwnTime()
        TestHost.Start()
        Dim err As Integer = 1
        ' At latitude 51.5 on the June solstice, the noon altitude is about 90 − 51.5 + 23.4 ≈
        ' 62°, and the 60–64° window is built around that value.
        Dim id = SolneviaAddSun(51.5, 0, 0, New DateTime(2026, 6, 21, 13, 0, 0), False, err)
        Assert.Equal(0, err)
        Using tr = TestHost.Db.TransactionManager.StartTransaction()
            ' Altitude is stored in radians and is converted to degrees for the range check.
            Assert.InRange(DirectCast(tr.GetObject(id, OpenMode.ForRead), Sun).Altitude * 180 / Math.PI, 60, 64)
        End Using
    End Sub

    <Fact>
    Public Sub AMissingLayerIsCreatedAMissingTextStyleGivesItsErrorCode()
        TestHost.Start()
        Dim err As Integer = 1
        ' The layer name is new to the drawing, so the call has to create the layer before the
        ' line can go on it.
        Dim id = SolneviaAddLine(New Point3d(0, 0, 0), New Point3d(1, 0, 0), "壁", Nothing, "", 1, LineWeight.ByLayer, False, err)
        Assert.Equal(0, err)
        Assert.Equal("壁", TestHost.ModelEntities().Single(Function(e) e.ObjectId = id).Layer)
        ' err is reset to 0 so that a 1 afterwards comes from the call. An unknown text style
        ' yields code 1 and a null id.
        err = 0
        id = SolneviaAddText(New Point3d(0, 0, 0), "abc", 2.5, 0, "0", "NO_SUCH_STYLE", TextVerticalMode.TextBase, TextHorizontalMode.TextLeft, Nothing, AnnotativeStates.False, False, LineWeight.ByLayer, Nothing, err)
        Assert.Equal(1, err)
        Assert.True(id.IsNull)
    End Sub

    <Fact>
    Public Sub AddTextAndRotatedDimensionTakeTheirStyle()
        TestHost.Start()
        Dim err As Integer = 1
        Dim tId = SolneviaAddText(New Point3d(1, 2, 0), "平面図", 3.5, 0, "0", "Standard", TextVerticalMode.TextBase, TextHorizontalMode.TextLeft, Nothing, AnnotativeStates.False, False, LineWeight.ByLayer, Nothing, err)
        Assert.Equal(0, err)
        ' Extension points 300 apart along x give the expected 300 measurement, and (150,50)
        ' places the dimension line above them.
        Dim dId = SolneviaAddRotateDimension(New Point3d(0, 0, 0), New Point3d(300, 0, 0), New Point3d(150, 50, 0), 1, "Standard", "", 0, "0", Nothing, "", 1, LineWeight.ByLayer, AnnotativeStates.False, False, False, err)
        Assert.Equal(0, err)

        Dim ents = TestHost.ModelEntities()
        Dim t = Assert.IsType(Of DBText)(ents.Single(Function(e) e.ObjectId = tId))
        Assert.Equal("平面図", t.TextString)
        Assert.Equal(3.5, t.Height, 9)
        Assert.Equal("Standard", t.TextStyleName)
        Dim d = Assert.IsType(Of RotatedDimension)(ents.Single(Function(e) e.ObjectId = dId))
        Assert.Equal(300.0, d.Measurement, 9)
        Assert.Equal("Standard", d.DimensionStyleName)
    End Sub

    <Fact>
    Public Sub LeadersKeepTheGivenLayerAndATextKeepsItsAlignmentWhenOnlyItsLayerIsSet()
        TestHost.Start()
        Dim err As Integer = 1
        ' Both leaders go on the new layer; their text arguments A and B supply the annotations
        ' checked below.
        Dim lId = SolneviaAddLeader(New Point3d(0, 0, 0), New Point3d(10, 10, 0), New Point3d(12, 10, 0), "A", "", 0, "壁", Nothing, "", 1, LineWeight.ByLayer, AnnotativeStates.NotApplicable, False, False, 0, err)
        Assert.Equal(0, err)
        Dim mId = SolneviaAddMLeader(New Point3d(0, 0, 0), New Point3d(10, 20, 0), New Point3d(12, 20, 0), "B", "", 0, "壁", Nothing, "", 1, LineWeight.ByLayer, AnnotativeStates.NotApplicable, False, 0, err)
        Assert.Equal(0, err)
        ' The text is given middle/centre modes and an alignment point of (5,5,0). The test checks
        ' that these modes survive the separate layer change that follows.
        Dim tId = SolneviaAddText(New Point3d(0, 0, 0), "C", 2.5, 0, "0", "Standard", TextVerticalMode.TextVerticalMid, TextHorizontalMode.TextCenter, {5.0, 5.0, 0.0}, AnnotativeStates.False, False, LineWeight.ByLayer, Nothing, err)
        ' As SolneviaAddText calls it: inside an open transaction.
        Using tr = TestHost.Db.TransactionManager.StartTransaction()
            IxveNia.SolneviaDatabasServicesGraphical.SolneviaTransactionManager.SetDBTextProperty(tId, "壁", Err:=err)
            tr.Commit()
        End Using
        Assert.Equal(0, err)
        Dim ents = TestHost.ModelEntities()
        Assert.Equal({"壁", "壁", "壁"}, {lId, mId, tId}.Select(Function(id) ents.Single(Function(e) e.ObjectId = id).Layer))
        ' The leader's text is its annotation; the multileader holds a copy of its own.
        Assert.Equal({"A"}, ents.OfType(Of MText)().Select(Function(t) t.Contents))
        Dim txt = ents.OfType(Of DBText)().Single()
        ' Comparing tuples checks both alignment modes in one assertion.
        Assert.Equal((TextVerticalMode.TextVerticalMid, TextHorizontalMode.TextCenter), (txt.VerticalMode, txt.HorizontalMode))
    End Sub

    <Fact>
    Public Sub EditTakesOverAViewportOrAnXrecordOfItsOwnKindAndErasesIt()
        TestHost.Start()
        Dim err As Integer = 1
        Dim vpId As ObjectId, xId As ObjectId
        ' The first viewport is committed on its own, so it exists in the drawing as the source to
        ' take over.
        Using src As New IxveNia.SolneviaDatabasServicesGraphical.SolneviaViewport(30, 20, New Point3d(200, 100, 0))
            vpId = src.ObjectId
            src.Commit()
        End Using
        Using vp As New IxveNia.SolneviaDatabasServicesGraphical.SolneviaViewport(100, 50, New Point3d(10, 10, 0))
            ' After Edit, the object built as 100 wide reports the source's width of 30, and the
            ' source is expected to be erased.
            vp.Edit(vpId, err)
            Assert.Equal(0, err)
            Assert.Equal(30.0, vp.Width)
            vp.Commit()
        End Using
        Using tr = TestHost.Db.TransactionManager.StartTransaction()
            Dim nod = DirectCast(tr.GetObject(TestHost.Db.NamedObjectsDictionaryId, OpenMode.ForWrite), DBDictionary)
            ' Group code 1 carries a string, so the record holds one text value.
            Dim xr As New Xrecord With {.Data = New ResultBuffer(New TypedValue(1, "abc"))}
            ' SetAt stores the record in the named-objects dictionary under the key X and returns
            ' its id.
            xId = nod.SetAt("X", xr)
            tr.AddNewlyCreatedDBObject(xr, True)
            tr.Commit()
        End Using
        Using x As New IxveNia.SolneviaDatabasServicesNonGraphical.SolneviaXRecord
            err = 1
            x.Edit(xId, err)
            Assert.Equal(0, err)
            Assert.Equal("abc", x.Data.AsArray()(0).Value)
            x.Commit()
        End Using
        ' Both source ids were taken over by Edit and are expected to be erased.
        Assert.True(vpId.IsErased And xId.IsErased)
    End Sub

    <Fact>
    Public Sub PromptsReturnTheFedInputAndEscGivesFalse()
        TestHost.Start("アドメニュー", "10,20", "ESC", "abc", "ESC")
        Dim pt As Point3d
        Assert.True(SolneviaPrompt.GetPoint("点を指定", pt))
        Assert.Equal(New Point3d(10, 20, 0), pt)
        ' This point prompt reads the fed ESC, so GetPoint returns False; the string prompt below
        ' behaves the same way.
        Assert.False(SolneviaPrompt.GetPoint("点を指定", pt))
        Dim s As String = ""
        Assert.True(SolneviaPrompt.GetString("番号", s, ""))
        Assert.Equal("abc", s)
        Assert.False(SolneviaPrompt.GetString("番号", s, ""))
    End Sub

    <Fact>
    Public Sub GetSelectedSSetReturnsThePickfirstSet()
        TestHost.Start()
        Dim a = SolneviaAddLine(New Point3d(0, 0, 0), New Point3d(1, 0, 0))
        SolneviaAddLine(New Point3d(0, 1, 0), New Point3d(1, 1, 0))
        Dim c = SolneviaAddCircle(New Point3d(0, 0, 0), 1)
        ' SELECT with two handles fills the pickfirst set and leaves the second line out.
        AcadStandIn.CommandRegistry.ExecuteLine("SELECT " & a.Handle.ToString() & " " & c.Handle.ToString())
        Dim ids As ObjectId() = Nothing
        Dim err As Integer = 1
        Dim n = SolneviaGetSelectedSSet(ids, err)
        Assert.Equal(0, err)
        ' Both sides are sorted by handle value because the order of the returned set is not part
        ' of the check.
        Assert.Equal({a, c}.OrderBy(Function(i) i.Handle.Value), ids.OrderBy(Function(i) i.Handle.Value))
    End Sub

End Class
