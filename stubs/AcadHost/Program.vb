' The stand-in host program: it does AutoCAD's part. Start:
'   mono AcadHost.exe [/p profile] [/s support;paths] path/to/addin.dll [drawing]
' It opens a new or the given drawing, loads the add-in, calls each Initialize, registers every <CommandMethod>,
' then reads standard input line by line (commands, prompt answers, dialog lines: see the stand-in's CommandLine,
' Editor and DialogDriver) and at the end of input prints the drawing and exits 0.
Imports System.IO
Imports System.Reflection
Imports AcadStandIn
Imports Autodesk.AutoCAD.Runtime

Public Module Program

    <STAThread>
    Public Function Main(args As String()) As Integer
        Dim profile As String = Nothing, support As String = Nothing
        Dim rest As New List(Of String)
        Dim i = 0
        While i < args.Length
            Dim a = args(i)
            If (a = "/p" OrElse a = "-p" OrElse a.Equals("/P")) AndAlso i + 1 < args.Length Then
                profile = args(i + 1) : i += 2 : Continue While
            End If
            If (a = "/s" OrElse a = "-s" OrElse a.Equals("/S")) AndAlso i + 1 < args.Length Then
                support = args(i + 1) : i += 2 : Continue While
            End If
            rest.Add(a)
            i += 1
        End While
        If rest.Count = 0 Then
            Console.Error.WriteLine("usage: AcadHost.exe [/p profile] [/s support;paths] path/to/addin.dll [drawing]")
            Return 2
        End If
        Dim addinPath = Path.GetFullPath(rest(0))
        Dim drawing = If(rest.Count > 1, rest(1), Nothing)
        If Not File.Exists(addinPath) Then
            Console.Error.WriteLine("AcadHost: no add-in at " & addinPath)
            Return 2
        End If

        Autodesk.AutoCAD.ApplicationServices.Application.StartHost(profile, support, drawing)

        ' The add-in's neighbours (its other assemblies) load from its own folder.
        Dim addinDir = Path.GetDirectoryName(addinPath)
        AddHandler AppDomain.CurrentDomain.AssemblyResolve,
            Function(sender As Object, e As ResolveEventArgs) As Assembly
                Dim simple = New AssemblyName(e.Name).Name
                For Each ext In {".dll", ".exe"}
                    Dim f = Path.Combine(addinDir, simple & ext)
                    If File.Exists(f) Then Return Assembly.LoadFrom(f)
                Next
                Return Nothing
            End Function

        Dim asm = Assembly.LoadFrom(addinPath)
        Dim apps = StartExtensionApplications(asm)
        CommandRegistry.Register(asm)

        CommandRegistry.RunInput()

        For Each app In apps
            Try
                app.Terminate()
            Catch ex As System.Exception
                Console.Error.WriteLine("AcadHost: Terminate: " & ex.ToString())
            End Try
        Next
        CommandLine.EnsureNewLine()
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        If doc IsNot Nothing Then doc.Database.PrintDrawing(HostIO.Output)
        HostIO.Output.Flush()
        Return 0
    End Function

    ''' <summary>Creates each IExtensionApplication of the add-in (the one its ExtensionApplicationAttribute
    ''' names, else every class implementing it) and calls Initialize.</summary>
    Private Function StartExtensionApplications(asm As Assembly) As List(Of IExtensionApplication)
        Dim res As New List(Of IExtensionApplication)
        Dim types As Type()
        Dim named = asm.GetCustomAttributes(GetType(ExtensionApplicationAttribute), False).Cast(Of ExtensionApplicationAttribute)().Select(Function(a) a.Type).Where(Function(t) t IsNot Nothing).ToArray()
        If named.Length > 0 Then
            types = named
        Else
            Try
                types = asm.GetTypes()
            Catch ex As ReflectionTypeLoadException
                types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
            End Try
        End If
        For Each t In types
            If t.IsAbstract OrElse t.IsInterface OrElse Not GetType(IExtensionApplication).IsAssignableFrom(t) Then Continue For
            Try
                Dim app = DirectCast(Activator.CreateInstance(t, True), IExtensionApplication)
                res.Add(app)
                app.Initialize()
            Catch ex As System.Exception
                Dim inner = If(TypeOf ex Is TargetInvocationException AndAlso ex.InnerException IsNot Nothing, ex.InnerException, ex)
                CommandLine.EnsureNewLine()
                CommandLine.Write("Exception in " & t.FullName & ".Initialize: " & inner.GetType().FullName & ": " & inner.Message)
                Console.Error.WriteLine("AcadHost: Initialize: " & inner.ToString())
            End Try
        Next
        Return res
    End Function

End Module

