Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports valdaria

''' <summary>Symbols, stamps and steel sections, from what their commands run after the licence gate.</summary>
Public Class SymbolsTests

    ''' <summary>
    ''' Filters model-space block references by block name and keeps the order that ModelEntities
    ''' returns them in, which the position assertions below depend on.
    ''' </summary>
    Private Shared Function Refs(name As String) As List(Of BlockReference)
        Return TestHost.ModelEntities().OfType(Of BlockReference)().Where(Function(b) b.Name = name).ToList()
    End Function

    ''' <summary>
    ''' Walks the reference's attribute ids and returns the text of the first attribute whose tag
    ''' matches. It returns Nothing when no tag matches, so an assertion on a missing attribute
    ''' fails by comparison instead of throwing.
    ''' </summary>
    Private Shared Function AttText(br As BlockReference, tag As String) As String
        For Each id As ObjectId In br.AttributeCollection
            Dim a = DirectCast(id.GetObject(OpenMode.ForRead), AttributeReference)
            If a.Tag = tag Then Return a.TextString
        Next
        Return Nothing
    End Function

    ''' <summary>The add-in's load puts the install folder (the one holding add.ver) in AddsLocation; no catalog
    ''' chosen before, so each tab reads its catalog there.</summary>
    Private Shared Function ShowSteel(tab As Integer, rotate As String, ParamArray input As String()) As StringWriter
        ' The host is started with the fed lines first; the registry settings below are then
        ' written into that run.
        Dim output = TestHost.Start("アドメニュー", input)
        Dim reg = adds.AcadRegistry.GetInstance()
        ' The support folder path from GetFullPath has no trailing separator, so one is added
        ' here.
        reg.AddsLocation = TestHost.SupportFolder & "\"
        ' Empties SteelDname1 to SteelDname4, one entry for each of the four steel tabs used below
        ' (indices 0 to 3).
        For i = 1 To 4
            reg.SetEnvA("SteelDname" & i, "")
        Next
        Using frm As New FrmSteel
            ' A negative tab leaves whichever tab the form opens on; the no-preset test passes -1.
            If tab >= 0 Then frm.TabControl1.SelectTab(tab)
            ' Nothing leaves the rotation box as the form fills it.
            If rotate IsNot Nothing Then frm.TextBoxRotate.Text = rotate
            Application.ShowModalDialog(frm)
        End Using
        ' Returned so callers can count or search the messages the dialog wrote.
        Return output
    End Function

    ''' <summary>
    ''' Returns the vertices in index order and ignores bulges, so min/max bounds taken from it
    ''' cover vertices only, not the bulged arcs between them.
    ''' </summary>
    Private Shared Function Vertices(pl As Polyline) As List(Of Point2d)
        Return Enumerable.Range(0, pl.NumberOfVertices).Select(Function(i) pl.GetPoint2dAt(i)).ToList()
    End Function

    ' ---------------------------------------------------------------- section and slope marks

    <Fact>
    Public Sub SectionMarkPutsYsecAtBothPicksWithLetterDimscaleAndChosenLayer()
        ' Fed lines: letter B and layer 記号, OK, two picks (each gets one Ysec reference), then
        ' Cancel closes the dialog.
        TestHost.Start("アドメニュー", "@TextBoxKigo=B", "@ComboBoxLyr=記号", "@ButtonOK", "0,0", "0,1000", "@ButtonCancel")
        ' Makes sure layer 記号 exists with colour 7 before the dialog fills its layer list.
        adds.Tools.GetLayer("記号", 7)
        ' DIMSCALE 50 is the scale factor every mark is expected to carry.
        Application.SetSystemVariable("DIMSCALE", 50.0)
        Using frm As New FrmDanmenKigo
            Application.ShowModalDialog(frm)
        End Using
        Dim marks = Refs("Ysec")
        Assert.Equal({New Point3d(0, 0, 0), New Point3d(0, 1000, 0)}, marks.Select(Function(b) b.Position))
        Assert.All(marks, Sub(b)
                              Assert.Equal(50.0, b.ScaleFactors.X, 9)
                              Assert.Equal("B", AttText(b, "記号"))
                              Assert.Equal("記号", b.Layer)
                          End Sub)
    End Sub

    <Fact>
    Public Sub SlopeMarkBelowDropsTwentyTimesDimscaleAndAZeroRiseIsRefused()
        ' Three attempts: a rise of 0 and then "a" are each refused and their message is dismissed
        ' with @OK; rise 3 is then accepted and placed at 500,0 before Cancel.
        Dim output = TestHost.Start("アドメニュー", "@RadioButtonBR", "@TextBoxRise=0", "@ButtonOK", "@OK", "@TextBoxRise=a", "@ButtonOK", "@OK",
                                    "@TextBoxRise=3", "@ComboBoxLyr=記号", "@ButtonOK", "500,0", "@ButtonCancel")
        adds.Tools.GetLayer("記号", 7)
        Application.SetSystemVariable("DIMSCALE", 100.0)
        Using frm As New FrmKoubai
            Application.ShowModalDialog(frm)
        End Using
        Dim mark = Assert.Single(Refs("kobai"))
        ' Worked number: 20 × DIMSCALE 100 = 2000, so the pick at 500,0 gives a mark at 500,-2000.
        ' Only the rise was typed, so 底辺 keeps its value of 10.
        Assert.Equal(New Point3d(500, -2000, 0), mark.Position)
        Assert.Equal(100.0, mark.ScaleFactors.X, 9)
        Assert.Equal("10", AttText(mark, "底辺"))
        Assert.Equal("3", AttText(mark, "高さ"))
        Assert.Equal("記号", mark.Layer)
        ' A rise that is no number is refused with the same message as a zero rise.
        Assert.Equal(2, output.ToString().Split({"高さ、底辺は 0 より大きな値を入力してください"}, StringSplitOptions.None).Length - 1)
    End Sub

    <Fact>
    Public Sub BalloonOffersTheNextNumberAndEnterEnds()
        ' First balloon: centre 0,0, second point 20,20, number 7 typed. Second balloon: 100,0 and
        ' 120,20, and Enter takes the offered 8. The last Enter ends the command.
        TestHost.Start("アドメニュー", "0,0", "20,20", "7", "100,0", "120,20", "", "")
        Baloon.AECK_Baloon()
        Dim balloons = Refs("BALOON")
        Assert.Equal({New Point3d(0, 0, 0), New Point3d(100, 0, 0)}, balloons.Select(Function(b) b.Position))
        Assert.Equal({"7", "8"}, balloons.Select(Function(b) AttText(b, "番号")))
        ' Cancelling at the number inserts no balloon.
        AcadStandIn.HostIO.Input = New StringReader(String.Join(vbLf, "200,0", "220,20", "ESC"))
        ' The input is replaced without restarting the host, so the drawing keeps its two
        ' balloons; ESC at the number prompt must add none.
        Baloon.AECK_Baloon()
        Assert.Equal(2, Refs("BALOON").Count)
    End Sub

    ' ---------------------------------------------------------------- stamps

    <Fact>
    Public Sub StampPutsThePhraseAtEachPickAtHeightTimesDimscale()
        ' The empty height plus @OK are for the first dialog. The remaining lines set phrase 検図済,
        ' height 5, BL, line off and layer 0, then give picks 0,0 and 1000,0, and ESC ends the
        ' picking.
        Dim output = TestHost.Start("アドメニュー", "@TextBoxH=", "@ButtonOK", "@OK",
                                    "@ComboBoxText=検図済", "@TextBoxH=5", "@RadioButtonBL", "@CheckBoxLine=0", "@ComboBoxLyr=0",
                                    "@ButtonOK", "0,0", "1000,0", "ESC")
        ' Worked number: height 5 × DIMSCALE 100 = 500, the text height asserted below.
        Application.SetSystemVariable("DIMSCALE", 100.0)
        ' An empty height is refused with the height message.
        Using frm As New FrmStamp
            Application.ShowModalDialog(frm)
        End Using
        Assert.Contains("文字高さは 0 より大きい数字を入れてください", output.ToString())
        Using frm As New FrmStamp
            ' The stamp type is set in code before the form is shown, because the fed lines do not
            ' choose it.
            frm.TypeDrawing.Checked = True
            Application.ShowModalDialog(frm)
        End Using
        Dim texts = TestHost.ModelEntities().OfType(Of DBText)().ToList()
        Assert.Equal({New Point3d(0, 0, 0), New Point3d(1000, 0, 0)}, texts.Select(Function(t) t.Position))
        Assert.All(texts, Sub(t)
                              Assert.Equal("検図済", t.TextString)
                              Assert.Equal(500.0, t.Height, 9)
                          End Sub)
    End Sub

    <Fact>
    Public Sub StampRegisterAppendsToTheDataFileAndDeleteRewritesItWithout()
        ' A unique folder for each run, so the test never reads a USER.DAT left by another run.
        Dim dir = Path.Combine(Path.GetTempPath(), "stamp" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        ' The file starts with one phrase. After B案 is saved and 要確認 is deleted, exactly one line,
        ' B案, must remain.
        File.WriteAllText(Path.Combine(dir, "USER.DAT"), "要確認" & vbLf)
        Dim cwd = Environment.CurrentDirectory
        Environment.CurrentDirectory = dir   ' FindFile looks in the current folder first
        Try
            ' Names the data file, saves B案, deletes 要確認, then cancels.
            TestHost.Start("アドメニュー", "@TextBoxDfile=USER.DAT", "@ComboBoxText=B案", "@ButtonSave",
                           "@ComboBoxText=要確認", "@ButtonDel", "@ButtonCancel")
            Using frm As New FrmStamp
                ' The user type makes the dialog work on the data file named in TextBoxDfile.
                frm.TypeUser.Checked = True
                Application.ShowModalDialog(frm)
            End Using
            Assert.Equal({"B案"}, File.ReadAllLines(Path.Combine(dir, "USER.DAT")))
        Finally
            ' The working folder is restored before the folder is deleted, because Windows will
            ' not delete a directory that is still the process's current one.
            Environment.CurrentDirectory = cwd
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub StampLeaderRunsFromArrowToTextInTheChosenColour()
        ' Fed lines: phrase, colour red, layer and style, OK, then arrow at 0,0 and text point at
        ' 1000,1000. Enter ends the leader vertices and ESC ends the command.
        TestHost.Start("アドメニュー", "@ComboBoxText=A案", "@ComboBoxColor=red", "@ComboBoxLyr=0", "@ComboBoxStyle=Standard",
                       "@ButtonOK", "0,0", "1000,1000", "", "ESC")
        Using frm As New FrmStampML
            frm.TypeUser.Checked = True
            Application.ShowModalDialog(frm)
        End Using
        Dim ml = Assert.Single(TestHost.ModelEntities().OfType(Of MLeader)())
        Assert.Equal(New Point3d(0, 0, 0), ml.GetFirstVertex(0))
        ' Worked number: the text sits 10 units right of the picked 1000,1000, giving 1010,1000.
        Assert.Equal(New Point3d(1010, 1000, 0), ml.TextLocation)
        Assert.Equal("A案", ml.MText.Contents)
        ' "red" is colour index 1.
        Assert.Equal(1, CInt(ml.MText.Color.ColorIndex))
    End Sub

    ' ---------------------------------------------------------------- steel sections

    Private Shared ReadOnly SecH As String() = {"@ComboBoxName=H-200x100x5.5x8", "@TypeSec", "@RadioButtonBL", "@ComboBoxLyr=0", "@ButtonOK", "0,0", "ESC", "@ButtonCancel"}

    <Fact>
    Public Sub SteelHIsAFilletedOutlineGroupedWithItsMidPointOnDefpoints()
        ' Tab 0 with rotation 0, driven by the shared SecH lines: section view, BL point at 0,0.
        ShowSteel(0, "0", SecH)
        Dim ents = TestHost.ModelEntities()
        Dim pl = Assert.Single(ents.OfType(Of Polyline)())
        Dim v = Vertices(pl)
        Assert.True(pl.Closed)
        ' H-200x100 gives a 100 wide by 200 high outline, and BL puts its lower-left corner on the
        ' pick at 0,0.
        Assert.Equal({0.0, 0.0, 100.0, 200.0}, {v.Min(Function(p) p.X), v.Min(Function(p) p.Y), v.Max(Function(p) p.X), v.Max(Function(p) p.Y)})
        ' A bulge of tan(π/8) is a quarter-circle arc (bulge = tan(sweep/4), 90°/4). Exactly four
        ' vertices carry it: the fillets.
        Assert.Equal(4, Enumerable.Range(0, pl.NumberOfVertices).Count(Function(i) Math.Abs(pl.GetBulgeAt(i) - Math.Tan(Math.PI / 8)) < 0.000001))
        Dim pt = Assert.Single(ents.OfType(Of DBPoint)())
        ' The mid point is half the width and half the height: 50,100.
        Assert.Equal(New Point3d(50, 100, 0), pt.Position)
        Assert.Equal("Defpoints", pt.Layer)
        Dim groups = DirectCast(TestHost.Db.GroupDictionaryId.GetObject(OpenMode.ForRead), DBDictionary)
        Dim g = DirectCast(groups.Cast(Of DBDictionaryEntry)().Single().Value.GetObject(OpenMode.ForRead), Group)
        ' The group holds the outline and then the point, in that order.
        Assert.Equal({pl.ObjectId, pt.ObjectId}, g.GetAllEntityIds())
    End Sub

    <Fact>
    Public Sub SteelHBTurnsTheOutlineNinetyDegreesAboutThePick()
        ' Worked number: the 0..100 × 0..200 box turned +90° about 0,0 spans x −200..0 and y
        ' 0..100. Rounding to 9 places removes the cosine residue.
        ShowSteel(0, "90", SecH)
        Dim v = Vertices(Assert.Single(TestHost.ModelEntities().OfType(Of Polyline)()))
        Assert.Equal({-200.0, 0.0, 0.0, 100.0}, {v.Min(Function(p) Math.Round(p.X, 9)), v.Min(Function(p) Math.Round(p.Y, 9)), v.Max(Function(p) Math.Round(p.X, 9)), v.Max(Function(p) Math.Round(p.Y, 9))})
    End Sub

    <Fact>
    Public Sub SteelPipeIsTwoCirclesAndItsPlanHiddenLinesLieInsideTheBand()
        ' Tab 1 (pipe): a centred section at 0,0, then a plan with BR between 0,500 and 1000,500.
        ShowSteel(1, Nothing, "@ComboBoxName=P-60.5x2.3", "@TypeSec", "@RadioButtonMC", "@ComboBoxLyr=0", "@ButtonOK", "0,0", "ESC",
                  "@TypePlan", "@RadioButtonBR", "@ComboBoxLyr2=0", "@ButtonOK", "0,500", "1000,500", "ESC", "@ButtonCancel")
        Dim ents = TestHost.ModelEntities()
        ' Worked number: outer radius 60.5/2 = 30.25; inner radius 30.25 − 2.3 = 27.95.
        Assert.Equal({30.25, 27.95}, ents.OfType(Of Circle)().Select(Function(c) Math.Round(c.Radius, 9)))
        Assert.All(ents.OfType(Of Circle)(), Sub(c) Assert.Equal(New Point3d(0, 0, 0), c.Center))
        Dim ys = ents.OfType(Of Line)().Select(Function(l) Math.Round(l.StartPoint.Y, 9)).OrderBy(Function(y) y)
        ' Worked number: the band runs from 500 to 500 + 60.5 = 560.5, and the hidden lines sit
        ' one wall of 2.3 inside each edge, at 502.3 and 558.2.
        Assert.Equal({500.0, 502.3, 558.2, 560.5}, ys)
    End Sub

    <Fact>
    Public Sub SteelAngleStartsAtItsHeelWithRootAndToeRoundings()
        ' Tab 2 (angle), type L1, L-40x40x3 placed BL at 500,0.
        ShowSteel(2, "0", "@RadioButtonL1", "@ComboBoxName=L-40x40x3", "@TypeSec", "@RadioButtonBL", "@ComboBoxLyr=0", "@ButtonOK", "500,0", "ESC", "@ButtonCancel")
        Dim pl = Assert.Single(TestHost.ModelEntities().OfType(Of Polyline)())
        Assert.Equal(New Point2d(500, 0), pl.GetPoint2dAt(0))
        ' The outline starts at the heel on the pick, runs 40 along x to 540,0, and ends 40 up at
        ' 500,40. Three bulged vertices give the root and the two toe roundings.
        Assert.Equal({New Point2d(540, 0), New Point2d(500, 40)}, {pl.GetPoint2dAt(1), pl.GetPoint2dAt(pl.NumberOfVertices - 1)})
        Assert.Equal(3, Enumerable.Range(0, pl.NumberOfVertices).Count(Function(i) pl.GetBulgeAt(i) <> 0))
    End Sub

    <Fact>
    Public Sub SteelParametersOrARotationThatAreNoNumbersAreRefusedWithTheParameterMessage()
        ' Four refusals, each dismissed with @OK: P1 "abc", an empty P5 and an empty rotation on
        ' the H tab, then an empty P1 on the angle tab. Each bad field is fixed before the next
        ' one is emptied.
        Dim text = ShowSteel(0, "0", "@ComboBoxName=H-200x100x5.5x8", "@TextBoxP1=abc", "@ButtonOK", "@OK", "@TextBoxP1=200", "@TextBoxP5=", "@ButtonOK", "@OK",
                             "@TextBoxP5=8", "@TextBoxRotate=", "@ButtonOK", "@OK", "@ButtonCancel").ToString() &
                   ShowSteel(2, "0", "@ComboBoxName=L-40x40x3", "@TextBoxP1=", "@ButtonOK", "@OK", "@ButtonCancel").ToString()
        Assert.Equal(4, text.Split({"パラメータは 0 より大きい数字を入れてください"}, StringSplitOptions.None).Length - 1)
        Assert.DoesNotContain("InvalidCastException", text)
        ' No refused input may leave any entity behind.
        Assert.Empty(TestHost.ModelEntities())
    End Sub

    <Fact>
    Public Sub SteelDeleteSavesTheCatalogWithoutTheNameAndPassesOverANameThatIsNotThere()
        ' A temporary copy keeps the installed catalog unchanged.
        Dim catalog = Path.GetTempFileName()
        File.Copy(Path.Combine(TestHost.SupportFolder, "LISP", "Catalog", "H形鋼.xml"), catalog, True)
        ' Deletes XYZ (not in the catalog), saves and later deletes H-1'2, a name with a quote
        ' mark, and deletes H-200x100x5.5x8. Every deletion is confirmed with @Yes.
        Dim text = TestHost.Start("アドメニュー", "@ComboBoxName=XYZ", "@ButtonDel1", "@Yes", "@ComboBoxName=H-1'2", "@ButtonSave1",
                                  "@ComboBoxName=H-200x100x5.5x8", "@ButtonDel1", "@Yes", "@ComboBoxName=H-1'2", "@ButtonDel1", "@Yes", "@ButtonCancel")
        ' Points the first catalog entry at the copy, so the opening tab loads and saves that
        ' file.
        adds.AcadRegistry.GetInstance().SetEnvA("SteelDname1", catalog)
        Using frm As New FrmSteel
            Application.ShowModalDialog(frm)
            ' Read after the dialog closes but while the form still exists: the list and the file
            ' must agree on six names.
            Assert.Equal(6, frm.ComboBoxName.Items.Count)
        End Using
        Dim doc As New Xml.XmlDocument()
        doc.Load(catalog)
        Dim names = doc.SelectNodes("Sections/Section/Name").Cast(Of Xml.XmlNode)().Select(Function(n) n.InnerText).ToList()
        Assert.Equal(6, names.Count)
        Assert.DoesNotContain("H-200x100x5.5x8", names)
        Assert.DoesNotContain("Exception", text.ToString())
    End Sub

    <Fact>
    Public Sub SteelChannelIsFiftyWideAndAHundredHighFromThePick()
        ' Worked number: C-100x50 placed BL at 1000,0 spans x 1000..1050 and y 0..100. The four
        ' bulges are two root roundings and two toe roundings.
        ShowSteel(3, "0", "@ComboBoxName=C-100x50x5x7.5", "@TypeSec", "@RadioButtonBL", "@ComboBoxLyr=0", "@ButtonOK", "1000,0", "ESC", "@ButtonCancel")
        Dim pl = Assert.Single(TestHost.ModelEntities().OfType(Of Polyline)())
        Dim v = Vertices(pl)
        Assert.Equal({1000.0, 0.0, 1050.0, 100.0}, {v.Min(Function(p) p.X), v.Min(Function(p) p.Y), v.Max(Function(p) p.X), v.Max(Function(p) p.Y)})
        Assert.Equal(4, Enumerable.Range(0, pl.NumberOfVertices).Count(Function(i) pl.GetBulgeAt(i) <> 0))
    End Sub

    <Fact>
    Public Sub SteelHSideLinesFollowThePickedDirection()
        ' Worked number: the picks run from 0,0 up to 0,1000. The side lines lie 200 (depth) and 8
        ' (flange) to the left of that direction, and each is as long as the 1000 between the
        ' picks.
        ShowSteel(0, "0", "@ComboBoxName=H-200x100x5.5x8", "@TypeSide", "@RadioButtonBL", "@ComboBoxLyr=0", "@ButtonOK", "0,0", "0,1000", "ESC", "@ButtonCancel")
        Dim lines = TestHost.ModelEntities().OfType(Of Line)().ToList()
        Assert.Equal({-200.0, -192.0, -8.0, 0.0}, lines.Select(Function(l) Math.Round(l.StartPoint.X, 9)).OrderBy(Function(x) x))
        Assert.All(lines, Sub(l) Assert.Equal(1000.0, l.Length, 9))
    End Sub

    <Fact>
    Public Sub SteelWithNoPresetWritesTheNameAsTextAndAsALeader()
        ' Tab -1 and no rotation: the name is written as text along 0,0 to 0,100, then as a leader
        ' from 300,0 to 500,200 that Enter and ESC end.
        ShowSteel(-1, Nothing, "@ComboBoxName=H-200x100x5.5x8", "@ComboBoxLyr=0", "@TypeText", "@ButtonOK", "0,0", "0,100", "ESC",
                  "@TypeLeader", "@ButtonOK", "300,0", "500,200", "", "ESC", "@ButtonCancel")
        Dim ents = TestHost.ModelEntities()
        Dim t = Assert.Single(ents.OfType(Of DBText)())
        Assert.Equal("H-200x100x5.5x8", t.TextString)
        ' Rotation π/2 comes from the upward direction between the two text picks.
        Assert.Equal(Math.PI / 2, t.Rotation, 9)
        Dim ml = Assert.Single(ents.OfType(Of MLeader)())
        Assert.Equal(New Point3d(300, 0, 0), ml.GetFirstVertex(0))
        Assert.Equal("H-200x100x5.5x8", ml.MText.Contents)
    End Sub

End Class
