Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcadStandIn

''' <summary>The add-in's load (Initialize, its pane and its Options tab) and the licence dialog's own rules.</summary>
Public Class StartupTests

    ''' <summary>A host whose profile's main customization is the install folder's adds.cuix: ADDS is the base group.</summary>
    Private Shared Function StartWithAddsMenu(profile As String, ParamArray input As String()) As StringWriter
        Dim output = TestHost.Start(profile, input)
        Application.LoadedMenuGroups(0) = Path.Combine(TestHost.SupportFolder, "adds.cuix")
        Return output
    End Function

    ''' <summary>Runs the fed commands with the add-in's Options tab added, and removes it after.</summary>
    Private Shared Sub RunWithOptionsTab()
        valdaria.ControlOptions.AddTabDialog()
        Try
            CommandRegistry.RunInput()
        Finally
            valdaria.ControlOptions.RemoveTabDialog()
        End Try
    End Sub

    Private Shared Function OptionTabs() As List(Of String)
        Dim e As New TabbedDialogEventArgs()
        Application.RaiseDisplayingOptionDialog(e)
        Return e.Tabs.Select(Function(t) t.Key).ToList()
    End Function

    <Fact>
    Public Sub InitializeFindsTheInstallFolderAddsItsPathsTheOptionsTabAndAPaneThatToggles()
        Dim output = StartWithAddsMenu("アドメニュー", "last")
        IxveNia.SolneviaLibrary.SolneviaLibrary.SolneviaAddLine(New Point3d(0, 0, 0), New Point3d(10, 0, 0), "0", Nothing, "", 1, LineWeight.ByLayer, False, 0)
        IxveNia.SolneviaLibrary.SolneviaLibrary.SolneviaAddLine(New Point3d(0, 5, 0), New Point3d(10, 5, 0), "0", Nothing, "", 1, LineWeight.ByLayer, False, 0)
        Dim tabs = OptionTabs().Count
        Try
            Call New valdaria.Valdaria.ExtensionApplication().Initialize()
            Dim text = output.ToString()
            Assert.Contains("アドメニュー のシステムディレクトリは " & TestHost.SupportFolder, text)
            Assert.Contains("初期化しました", text)
            Assert.Equal("AutoCAD 2010", adds.AcadRegistry.GetInstance().AcadProductName)
            Assert.True(File.Exists(Path.Combine(adds.AcadRegistry.GetInstance().AddsLocation.TrimEnd("\"c), "add.ver")))
            Assert.Contains(Path.Combine(TestHost.SupportFolder, "LISP"), Application.SupportPaths)
            Assert.Equal(tabs + 1, OptionTabs().Count)
            Assert.Equal("アドメニュー", OptionTabs().Last())

            ' The pane shows the drawing's state; a click isolates the picked entity, the next shows all again.
            Dim pane = Application.StatusBar.Panes.Single(Function(p) p.Text.Trim() = "全表示中")
            pane.Click()
            Assert.Equal("隔離表示中", pane.Text.Trim())
            Assert.Equal({False, True}, TestHost.ModelEntities().Select(Function(e) e.Visible).ToArray())
            pane.Click()
            Assert.Equal("全表示中", pane.Text.Trim())
            Assert.All(TestHost.ModelEntities(), Sub(e) Assert.True(e.Visible))
        Finally
            valdaria.ControlOptions.RemoveTabDialog()
        End Try
    End Sub

    <Fact>
    Public Sub TheUsersDataFilesAreCopiedOnceSoTheirLayerToolbarStays()
        Dim reg = adds.AcadRegistry.GetInstance()
        StartWithAddsMenu("アドメニュー")
        valdaria.Module1.CheckAddMenu()
        valdaria.Module1.CheckAddMenu()
        Dim userMenu = Path.Combine(reg.AddsAppData, "AddLayers.cuix")
        File.AppendAllText(userMenu, "<!-- layer flyout -->")
        valdaria.Module1.CheckAddMenu()
        Assert.EndsWith("<!-- layer flyout -->", File.ReadAllText(userMenu))
    End Sub

    <Fact>
    Public Sub InitializeUnderAnotherProfileDoesNothing()
        ' The add-in reads its registry paths once a process: under the profile the other tests use.
        TestHost.Start()
        adds.AcadRegistry.GetInstance()
        Dim output = StartWithAddsMenu("テスト")
        Dim panes = Application.StatusBar.Panes.Count
        Dim tabs = OptionTabs().Count
        Call New valdaria.Valdaria.ExtensionApplication().Initialize()
        Assert.Equal("", output.ToString())
        Assert.Equal(panes, Application.StatusBar.Panes.Count)
        Assert.Equal(tabs, OptionTabs().Count)
    End Sub

    <Fact>
    Public Sub TheOptionsTabLoadsItsValuesAndItsOKWritesThem()
        Dim reg = adds.AcadRegistry.GetInstance()
        StartWithAddsMenu("アドメニュー", "+OPTIONS", "10", "@CheckBoxOK=1", "@CheckBoxRibbon=1", "@CheckBoxToolbar=1", "@CheckBoxMenubar=0",
                          "@RadioButtonLayout=1", "@CheckBoxUseAddmenu=0", "@OK")
        reg.SetEnvA("adds_UseAddmenu", "1")
        ' Loaded into the box the designer ticks, then left alone: OK writes it back and asks nothing.
        reg.SetEnvA("adds_UseAnno", "0")
        reg.SetEnvA("adds_UseRibbon", "0")
        RunWithOptionsTab()
        Assert.Equal("2", reg.GetEnvA("adds_UseAddmenu"))
        Assert.Equal("0", reg.GetEnvA("adds_UseAnno"))
        Assert.Equal("1", reg.GetEnvA("adds_UseToolbar"))
        Assert.Equal("0", reg.GetEnvA("adds_UseMenubar"))
        Assert.Equal("1", reg.GetEnvA("adds_UseRibbon"))
        Assert.Equal(1, CInt(Application.GetSystemVariable("SAVEFIDELITY")))
        Assert.Equal("アドメニュー", CStr(Application.GetSystemVariable("WSCURRENT")))
        Dim group = DirectCast(Application.AcadApplication, Autodesk.AutoCAD.Interop.AcadApplication).MenuGroups.Item("ADDS")
        Assert.True(group.Toolbars.Item("Adds_作図").Visible)
    End Sub

    <Fact>
    Public Sub ACancelledTemplateBrowseKeepsTheTemplateThatOKWrites()
        Dim template = Path.Combine(TestHost.SupportFolder, "add.ver")
        StartWithAddsMenu("アドメニュー", "+OPTIONS", "10", "@CheckBoxOK=1", "@CheckBoxUseAddmenu=1", "@Button1", "ESC", "@OK")
        adds.Tools.AcadQNewTemplateFile = template
        RunWithOptionsTab()
        Assert.Equal(template, adds.Tools.AcadQNewTemplateFile)
    End Sub

    <Fact>
    Public Sub TheTrialShowsItsDaysLeftAndRequestCodeAndAWrongACodeIsRefused()
        Const wrongCode As String = "001002003004005006"
        Using gate As New valdaria.LorreLio
            ' A code that cannot be decoded never equals a request code, even the zeros of a machine whose adapters cannot be read.
            Assert.NotEqual(gate.Byte2Str(gate.GetEnumNetworkAdaptersSUM()), gate.Byte2Str(gate.GetSource(gate.Str2Byte(wrongCode))))
            Dim output = TestHost.Start("アドメニュー", "@TextBoxAcode=" & wrongCode, "@CommandButtonCancel", "@OK")
            Assert.True(gate.ProtectCheck())
            Dim text = output.ToString()
            Assert.Matches("使用期限はあと ([0-9]|[12][0-9]|30) 日です。", text)
            Assert.Matches("\| D[0-9]{18}", text)
            Assert.Contains("A コードは正しくありませんが、期限まで使用できます。", text)

            ' Outside the trial (the label ProtectCheck gives a start date that does not decode) the same code is refused.
            output = TestHost.Start("アドメニュー", "@TextBoxAcode=" & wrongCode, "@CommandButtonCancel", "@OK")
            Using f As New valdaria.FrmRequestAcode
                f.Label1.Text = "体験版としての使用期限が終了しました。使い続けるためには A コードを入力してください。"
                Application.ShowModalDialog(f)
                Assert.Equal("NG", f.TextBoxRet.Text)
            End Using
            Assert.Contains("誤った A コードです。", output.ToString())
        End Using
    End Sub

End Class
