Imports System.Reflection
Imports System.Windows.Forms
Imports AcadStandIn
Imports Autodesk.AutoCAD.Runtime

''' <summary>valdaria as the host loads it: its commands registered, its forms built from their resources.</summary>
Public Class ValdariaLoadTests

    ''' <summary>
    ''' Taking the assembly from one of its types means it is already loaded, so reflection sees
    ''' every type it contains.
    ''' </summary>
    Private Shared ReadOnly Valdaria As Assembly = GetType(valdaria.LorreLio).Assembly

    <Fact>
    Public Sub TheHostRegistersAll142Commands()
        TestHost.Start()
        CommandRegistry.Register(Valdaria)
        ' DeclaredOnly stops inherited methods from being listed once more under each derived
        ' type. The case-insensitive Distinct counts a global name declared on several methods
        ' only once.
        Dim names = Valdaria.GetTypes().SelectMany(Function(t) t.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.DeclaredOnly)) _
            .SelectMany(Function(m) m.GetCustomAttributes(Of CommandMethodAttribute)()) _
            .Select(Function(a) a.GlobalName).Distinct(StringComparer.OrdinalIgnoreCase).ToList()
        Assert.Equal(142, names.Count)
        ' Each command name is passed as the failure message, so a failing assertion names the
        ' unregistered command.
        Assert.All(names, Sub(n) Assert.True(CommandRegistry.IsRegistered(n), n))
    End Sub

    <Fact>
    Public Sub EveryFormAndItsBitmapsLoadFromTheResources()
        TestHost.Start()
        ' Abstract types are left out because Activator.CreateInstance cannot construct them.
        Dim controls = Valdaria.GetTypes().Where(Function(t) Not t.IsAbstract AndAlso (GetType(Form).IsAssignableFrom(t) OrElse GetType(UserControl).IsAssignableFrom(t))).ToList()
        Assert.Equal(33, controls.Count)
        ' Only these two picture boxes are left empty by their designer (the code fills FrmSteel's).
        Dim empty As New List(Of String)
        For Each t In controls
            Using c = DirectCast(Activator.CreateInstance(t), Control)
                Assert.True(c.Controls.Count > 0, t.Name)
                ' AllControls recurses, so picture boxes nested inside panels or group boxes are
                ' found too. Each entry is recorded as "TypeName.ControlName".
                empty.AddRange(AllControls(c).OfType(Of PictureBox)().Where(Function(p) p.Image Is Nothing).Select(Function(p) t.Name & "." & p.Name))
            End Using
        Next
        ' Ordinal sorting makes the comparison independent of the order GetTypes returns the types
        ' in.
        Assert.Equal({"FrmSet_ViewPorts.Image1", "FrmSteel.PictureBox1"}, empty.OrderBy(Function(n) n, StringComparer.Ordinal))
        ' Passing True makes GetType throw if the resources class is missing, instead of returning
        ' Nothing.
        Dim bitmaps = Valdaria.GetType("valdaria.My.Resources.Resources", True).GetProperties(BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public) _
            .Where(Function(p) p.PropertyType Is GetType(Drawing.Bitmap)).ToList()
        Assert.Equal(44, bitmaps.Count)
        ' GetValue(Nothing) reads each static property, which loads the bitmap from the resources.
        Assert.All(bitmaps, Sub(p) Assert.NotNull(p.GetValue(Nothing)))
    End Sub

    ''' <summary>
    ''' The walk is depth-first pre-order: each child is yielded before its own descendants.
    ''' </summary>
    Private Shared Iterator Function AllControls(c As Control) As IEnumerable(Of Control)
        For Each child As Control In c.Controls
            Yield child
            For Each d In AllControls(child)
                Yield d
            Next
        Next
    End Function

End Class
