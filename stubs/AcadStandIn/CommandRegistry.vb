' Stand-in for AutoCAD: its command table and command line. Registers the add-in's <CommandMethod> commands by their
' global names (case-insensitive; one instance of the class per document for instance methods), runs command lines,
' queues the strings sent with SendStringToExecute to run after the current command, and holds the few AutoCAD
' commands of its own that the host offers (SETVAR, SELECT, OPTIONS, and what the code sends: QSAVE, CLOSE, -VIEW,
' TEXTSCR, GRAPHSCR, REGEN, REDRAW). System variable names typed as commands work as in AutoCAD.
Imports System.Globalization
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace AcadStandIn

    ''' <summary>
    ''' Keeps the command table as a case-insensitive name-to-method map filled by Register, and
    ''' sends each command line through Run. A registered method is invoked between CommandWillStart
    ''' and CommandEnded, with one object per document for instance methods; anything else is tried
    ''' as a host command, then as a system variable name. Words after the command, and strings
    ''' passed to Queue, are fed to CommandLine so that the running command's prompts read them
    ''' first. RunQueued drains that feed only when no command is running. The Running stack tells
    ''' whether a command is active and whether it takes the pickfirst set.
    ''' </summary>
    Public Module CommandRegistry

        Private Class CommandInfo
            Public Name As String
            Public GroupName As String
            Public Method As MethodInfo
            Public Flags As CommandFlags
        End Class

        Private ReadOnly Registered As New Dictionary(Of String, CommandInfo)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly Instances As New Dictionary(Of Document, Dictionary(Of Type, Object))
        Private ReadOnly Queued As New List(Of String)
        Private ReadOnly Running As New Stack(Of CommandInfo)
        Private _runningQueue As Boolean

        ''' <summary>The host's own commands (they are not in Commands).</summary>
        Private ReadOnly HostCommands As String() = {"SETVAR", "SELECT", "OPTIONS", "QSAVE", "CLOSE", "-VIEW", "TEXTSCR", "GRAPHSCR", "REGEN", "REGENALL", "REDRAW", "REDRAWALL", "DIMLINEAR"}

        ' ================================================================== registration

        ''' <summary>Registers every method of the assembly that carries CommandMethodAttribute.</summary>
        Public Sub Register(asm As Assembly)
            Dim types As Type()
            Try
                types = asm.GetTypes()
            Catch ex As ReflectionTypeLoadException
                types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
                For Each le In ex.LoaderExceptions.Take(5)
                    Console.Error.WriteLine("AcadHost: " & le.Message)
                Next
            End Try
            ' An assembly that names its command classes has only those scanned, as in AutoCAD.
            Dim named = asm.GetCustomAttributes(GetType(CommandClassAttribute), False).Cast(Of CommandClassAttribute)().Select(Function(a) a.Type).ToList()
            If named.Count > 0 Then types = named.ToArray()
            For Each t In types
                Dim methods As MethodInfo()
                Try
                    methods = t.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.DeclaredOnly)
                Catch
                    Continue For
                End Try
                For Each m In methods
                    Dim attrs As Object()
                    Try
                        attrs = m.GetCustomAttributes(GetType(CommandMethodAttribute), False)
                    Catch
                        Continue For
                    End Try
                    For Each a As CommandMethodAttribute In attrs
                        If String.IsNullOrEmpty(a.GlobalName) Then Continue For
                        Registered(a.GlobalName) = New CommandInfo With {.Name = a.GlobalName, .GroupName = a.GroupName, .Method = m, .Flags = a.Flags}
                    Next
                Next
            Next
        End Sub

        ''' <summary>The registered command names.</summary>
        Public ReadOnly Property Commands As IEnumerable(Of String)
            Get
                Return Registered.Keys.ToList()
            End Get
        End Property

        Public Function IsRegistered(name As String) As Boolean
            Return Registered.ContainsKey(StripPrefix(name))
        End Function

        ''' <summary>Whether a command runs now.</summary>
        Public ReadOnly Property IsRunning As Boolean
            Get
                Return Running.Count > 0
            End Get
        End Property

        ''' <summary>Whether the command running now takes the pickfirst set (CommandFlags.UsePickSet).</summary>
        Public ReadOnly Property CurrentUsesPickSet As Boolean
            Get
                Return Running.Count > 0 AndAlso (Running.Peek().Flags And CommandFlags.UsePickSet) = CommandFlags.UsePickSet
            End Get
        End Property

        ''' <summary>
        ''' Every leading "_", "." or "+" is dropped the same way, so "_X", ".X" and "+X" all find
        ''' command X. In AutoCAD, "_" asks for the English command name and "." asks for the
        ''' built-in command even when it has been redefined; this host does not tell them apart.
        ''' </summary>
        Private Function StripPrefix(name As String) As String
            Dim n = If(name, "").Trim()
            While n.Length > 1 AndAlso (n(0) = "_"c OrElse n(0) = "."c OrElse n(0) = "+"c)
                n = n.Substring(1)
            End While
            Return n
        End Function

        ' ================================================================== running

        ''' <summary>Runs a command by name: a registered one, or one of the host's own. Prints
        ''' Unknown command "X". and gives False for anything else.</summary>
        Public Function Run(name As String) As Boolean
            DialogDriver.Start()
            Dim raw = If(name, "").Trim()
            If raw = "" Then Return True
            If CommandLine.IsEscape(raw) Then
                CommandLine.EnsureNewLine()
                CommandLine.Write("*Cancel*")
                Return True
            End If
            Dim n = StripPrefix(raw)
            Dim info As CommandInfo = Nothing
            If Registered.TryGetValue(n, info) Then
                Invoke(info)
                Return True
            End If
            If RunHostCommand(n, raw.StartsWith("+")) Then Return True
            CommandLine.EnsureNewLine()
            CommandLine.Write("Unknown command """ & raw.ToUpperInvariant() & """.")
            Return False
        End Function

        Private Sub Invoke(info As CommandInfo)
            Dim doc = Application.DocumentManager.MdiActiveDocument
            Dim ed = doc?.Editor
            If ed IsNot Nothing AndAlso (info.Flags And CommandFlags.UsePickSet) <> CommandFlags.UsePickSet Then ed.ClearImpliedSelection()
            Running.Push(info)
            Try
                doc?.RaiseCommandWillStart(info.Name)
            Catch
            End Try
            Try
                Dim target As Object = Nothing
                If Not info.Method.IsStatic Then target = InstanceFor(doc, info.Method.DeclaringType)
                info.Method.Invoke(target, Nothing)
            Catch ex As TargetInvocationException
                Report(info.Name, If(ex.InnerException, ex))
            Catch ex As System.Exception
                Report(info.Name, ex)
            Finally
                Running.Pop()
                Try
                    doc?.RaiseCommandEnded(info.Name)
                Catch
                End Try
                If ed IsNot Nothing AndAlso (info.Flags And CommandFlags.Redraw) <> CommandFlags.Redraw Then ed.ClearImpliedSelection()
            End Try
        End Sub

        Private Function InstanceFor(doc As Document, t As Type) As Object
            Dim key = If(doc, DirectCast(Nothing, Document))
            Dim perDoc As Dictionary(Of Type, Object) = Nothing
            If key Is Nothing Then Return Activator.CreateInstance(t, True)
            If Not Instances.TryGetValue(key, perDoc) Then
                perDoc = New Dictionary(Of Type, Object)
                Instances(key) = perDoc
            End If
            Dim o As Object = Nothing
            If Not perDoc.TryGetValue(t, o) Then
                o = Activator.CreateInstance(t, True)
                perDoc(t) = o
            End If
            Return o
        End Function

        ''' <summary>An exception that leaves a command: printed, not fatal (the full trace goes to stderr).</summary>
        Private Sub Report(name As String, ex As System.Exception)
            CommandLine.EnsureNewLine()
            CommandLine.Write("Exception in command " & name & ": " & ex.GetType().FullName & ": " & ex.Message)
            Console.Error.WriteLine("Exception in command " & name & ": " & ex.ToString())
        End Sub

        ' ================================================================== command lines and queued strings

        ''' <summary>Splits a command string as the command line reads it: each space or line end ends a
        ''' token (so two in a row give an empty token, an Enter); a last unended token counts too.</summary>
        Friend Function Tokens(text As String) As List(Of String)
            Dim res As New List(Of String)
            Dim sb As New Text.StringBuilder()
            Dim s = If(text, "").Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
            For Each c In s
                If c = " "c OrElse c = ControlChars.Lf Then
                    res.Add(sb.ToString()) : sb.Clear()
                Else
                    sb.Append(c)
                End If
            Next
            If sb.Length > 0 Then res.Add(sb.ToString())
            Return res
        End Function

        ''' <summary>Queues a command string (SendStringToExecute): it runs after the current command.</summary>
        Public Sub Queue(text As String)
            Queued.AddRange(Tokens(text))
        End Sub

        ''' <summary>Number of queued tokens waiting for the current command to end.</summary>
        Public ReadOnly Property QueuedCount As Integer
            Get
                Return Queued.Count
            End Get
        End Property

        ''' <summary>Runs what was queued: each token at the command prompt is a command, whose prompts read
        ''' the tokens after it first.</summary>
        Public Sub RunQueued()
            If _runningQueue OrElse IsRunning Then Return
            _runningQueue = True
            Try
                While Queued.Count > 0 OrElse CommandLine.FeedCount > 0
                    If Queued.Count > 0 Then
                        Dim toFeed = Queued.ToList()
                        Queued.Clear()
                        CommandLine.FeedLines(toFeed)
                    End If
                    While CommandLine.FeedCount > 0
                        Dim token = CommandLine.ReadLine()
                        If token Is Nothing Then Exit While
                        If token.Trim() = "" OrElse token.Trim() = ChrW(27) Then Continue While
                        CommandLine.EnsureNewLine()
                        CommandLine.Write("Command: " & token)
                        Run(token)
                    End While
                End While
            Finally
                _runningQueue = False
            End Try
        End Sub

        ''' <summary>A line typed at the command prompt: the first word is the command, the words after it
        ''' answer its prompts (a space is Enter, as on AutoCAD's command line).</summary>
        Public Function ExecuteLine(line As String) As Boolean
            Dim t = If(line, "").Trim()
            If t = "" Then Return True
            If DialogDriver.ApplyToPalette(t) Then Return True
            If DialogDriver.ClickPane(t) Then Return True
            Dim toks = Tokens(t).Where(Function(x) x <> "").ToList()
            If toks.Count > 1 Then CommandLine.FeedLines(toks.Skip(1))
            Dim ok = Run(toks(0))
            RunQueued()
            Return ok
        End Function

        ''' <summary>The command loop: reads command lines until the end of input.</summary>
        Public Sub RunInput()
            DialogDriver.Start()
            Do
                DialogDriver.ShowChanges()
                CommandLine.EnsureNewLine()
                CommandLine.Write("Command: ")
                Dim fromFeed As Boolean
                Dim line = CommandLine.ReadLine(fromFeed)
                If line Is Nothing Then Exit Do
                line = line.TrimEnd(ChrW(13))
                If HostIO.Scripted OrElse fromFeed Then CommandLine.Write(line) Else CommandLine.EnsureNewLine()
                Try
                    ExecuteLine(line)
                Catch ex As System.Exception
                    Report(line, ex)
                End Try
            Loop
            CommandLine.EnsureNewLine()
        End Sub

        ' ================================================================== the host's own commands

        Private Function RunHostCommand(name As String, plus As Boolean) As Boolean
            Select Case name.ToUpperInvariant()
                Case "SETVAR" : SetVar(Nothing)
                Case "SELECT" : SelectCommand()
                Case "OPTIONS" : Options(plus)
                Case "QSAVE" : QSave()
                Case "CLOSE" : CloseDrawing()
                Case "-VIEW" : ViewCommand()
                Case "DIMLINEAR" : DimLinearCommand()
                ' These commands are accepted and do nothing here. In AutoCAD, TEXTSCR and
                ' GRAPHSCR switch between the text window and the drawing area, and REGEN,
                ' REGENALL, REDRAW and REDRAWALL regenerate or repaint the display.
                Case "TEXTSCR", "GRAPHSCR", "REGEN", "REGENALL", "REDRAW", "REDRAWALL"
                Case Else
                    ' a system variable typed as a command
                    If IsSystemVariable(name) Then SetVar(name) : Return True
                    Return False
            End Select
            Return True
        End Function

        Private Function IsSystemVariable(name As String) As Boolean
            If Application.DocumentManager.MdiActiveDocument Is Nothing Then Return False
            Try
                Application.GetSystemVariable(name)
                Return True
            Catch
                Return False
            End Try
        End Function

        Private Function Ed() As Editor
            Return Application.DocumentManager.MdiActiveDocument.Editor
        End Function

        Private Function Show(v As Object) As String
            If v Is Nothing Then Return ""
            If TypeOf v Is Point3d Then
                Dim p = DirectCast(v, Point3d)
                Return EditorText.Num(p.X) & "," & EditorText.Num(p.Y) & "," & EditorText.Num(p.Z)
            End If
            If TypeOf v Is Point2d Then
                Dim p = DirectCast(v, Point2d)
                Return EditorText.Num(p.X) & "," & EditorText.Num(p.Y)
            End If
            If TypeOf v Is String Then Return """" & CStr(v) & """"
            If TypeOf v Is Double Then Return EditorText.Num(CDbl(v))
            Return Convert.ToString(v, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>SETVAR: the value is converted to the type the variable has now.</summary>
        Private Sub SetVar(name As String)
            If name Is Nothing Then
                Dim r = Ed().GetString(New PromptStringOptions("Enter variable name: "))
                If r.Status <> PromptStatus.OK OrElse r.StringResult.Trim() = "" Then Return
                name = r.StringResult.Trim()
            End If
            Dim current As Object
            Try
                current = Application.GetSystemVariable(name)
            Catch
                Complain("Unknown variable name.  Type SETVAR ? for a list of variables.")
                Return
            End Try
            Dim answer = Ed().GetString(New PromptStringOptions("Enter new value for " & name.ToUpperInvariant() & " <" & Show(current) & ">: ") With {.AllowSpaces = TypeOf current Is String})
            If answer.Status <> PromptStatus.OK OrElse answer.StringResult = "" Then Return
            Dim text = answer.StringResult
            Dim value As Object
            Try
                value = ConvertTo(text, current)
            Catch
                Complain("Invalid value.")
                Return
            End Try
            Try
                Application.SetSystemVariable(name, value)
            Catch ex As System.Exception
                Complain(If(TypeOf ex Is Autodesk.AutoCAD.Runtime.Exception, "Invalid value: " & ex.Message, ex.Message))
            End Try
        End Sub

        Private Function ConvertTo(text As String, current As Object) As Object
            Dim t = text.Trim()
            If current Is Nothing OrElse TypeOf current Is String Then Return text
            If TypeOf current Is Short Then Return Short.Parse(t, CultureInfo.InvariantCulture)
            If TypeOf current Is Integer Then Return Integer.Parse(t, CultureInfo.InvariantCulture)
            If TypeOf current Is Double Then Return Double.Parse(t, NumberStyles.Float, CultureInfo.InvariantCulture)
            If TypeOf current Is Boolean Then Return t = "1" OrElse t.Equals("true", StringComparison.OrdinalIgnoreCase)
            If TypeOf current Is Point3d OrElse TypeOf current Is Point2d Then
                Dim parts = t.Split(","c).Select(Function(s) Double.Parse(s, NumberStyles.Float, CultureInfo.InvariantCulture)).ToArray()
                If TypeOf current Is Point2d Then Return New Point2d(parts(0), parts(1))
                Return New Point3d(parts(0), parts(1), If(parts.Length > 2, parts(2), 0))
            End If
            Return Convert.ChangeType(t, current.GetType(), CultureInfo.InvariantCulture)
        End Function

        Private Sub Complain(text As String)
            CommandLine.EnsureNewLine()
            CommandLine.Write(text)
        End Sub

        ''' <summary>SELECT: sets the pickfirst set that the next command with UsePickSet takes. The handles may
        ''' follow on the command line ("SELECT 1F 2A") or answer the prompt.</summary>
        Private Sub SelectCommand()
            Dim line As String
            If CommandLine.FeedCount > 0 Then
                Dim parts As New List(Of String)
                While CommandLine.FeedCount > 0
                    Dim tok = CommandLine.ReadLine()
                    If tok Is Nothing OrElse tok = "" Then Exit While
                    parts.Add(tok)
                End While
                line = String.Join(" ", parts)
                CommandLine.FeedLines({line})
            End If
            Dim r = Ed().GetSelection(New PromptSelectionOptions())
            If r.Status = PromptStatus.OK Then Ed().SetImpliedSelection(r.Value.GetObjectIds())
        End Sub

        ''' <summary>OPTIONS: AutoCAD's tabs (empty here) and the tabs add-ins add through
        ''' Application.DisplayingOptionDialog; OK and Cancel call their actions. "+OPTIONS" asks for the tab.</summary>
        Private Sub Options(plus As Boolean)
            Dim tabIndex = 0
            If plus Then
                Dim r = Ed().GetInteger(New PromptIntegerOptions("Tab index") With {.UseDefaultValue = True, .DefaultValue = 0, .AllowNegative = False})
                If r.Status <> PromptStatus.OK Then Return
                tabIndex = r.Value
            End If
            Dim e As New TabbedDialogEventArgs()
            Application.RaiseDisplayingOptionDialog(e)
            Using f As New Form()
                f.Name = "Options"
                f.Text = "Options"
                f.Size = New Size(720, 560)
                f.StartPosition = FormStartPosition.CenterScreen
                f.FormBorderStyle = FormBorderStyle.FixedDialog
                f.MinimizeBox = False : f.MaximizeBox = False : f.ShowInTaskbar = False
                Dim tabs As New TabControl() With {.Name = "TabControl", .Dock = DockStyle.Fill}
                For Each builtIn In {"Files", "Display", "Open and Save", "Plot and Publish", "System", "User Preferences", "Drafting", "3D Modeling", "Selection", "Profiles"}
                    tabs.TabPages.Add(New TabPage(builtIn) With {.Name = builtIn.Replace(" ", "")})
                Next
                For Each kv In e.Tabs
                    Dim page As New TabPage(kv.Key) With {.Name = kv.Key}
                    Dim c = kv.Value.Control
                    If c IsNot Nothing Then
                        c.Dock = DockStyle.Fill
                        page.Controls.Add(c)
                    End If
                    tabs.TabPages.Add(page)
                Next
                Dim buttons As New FlowLayoutPanel() With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
                Dim help As New Button() With {.Name = "Help", .Text = "Help"}
                Dim apply As New Button() With {.Name = "Apply", .Text = "Apply"}
                Dim cancel As New Button() With {.Name = "Cancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel}
                Dim ok As New Button() With {.Name = "OK", .Text = "OK"}
                AddHandler ok.Click, Sub()
                                         CallAll(e, Function(x) x.OnOK)
                                         f.DialogResult = DialogResult.OK
                                     End Sub
                AddHandler apply.Click, Sub() CallAll(e, Function(x) x.OnApply)
                AddHandler help.Click, Sub() CallAll(e, Function(x) x.OnHelp)
                buttons.Controls.AddRange({help, apply, cancel, ok})
                f.Controls.Add(tabs)
                f.Controls.Add(buttons)
                f.AcceptButton = ok
                f.CancelButton = cancel
                tabs.SelectedIndex = Math.Max(0, Math.Min(tabIndex, tabs.TabPages.Count - 1))
                Dim result = DialogDriver.ShowModal(f)
                If result <> DialogResult.OK Then CallAll(e, Function(x) x.OnCancel)
                For Each kv In e.Tabs
                    If kv.Value.Control IsNot Nothing Then kv.Value.Control.Parent = Nothing
                Next
            End Using
        End Sub

        Private Sub CallAll(e As TabbedDialogEventArgs, pick As Func(Of TabbedDialogExtension, TabbedDialogAction))
            For Each kv In e.Tabs
                Dim a = pick(kv.Value)
                If a Is Nothing Then Continue For
                Try
                    a()
                Catch ex As System.Exception
                    Report("OPTIONS (" & kv.Key & ")", ex)
                End Try
            Next
        End Sub

        ''' <summary>QSAVE: saves a drawing that has a file name (the stand-in's text drawing form).</summary>
        Private Sub QSave()
            Dim doc = Application.DocumentManager.MdiActiveDocument
            Dim file = doc.Database.Filename
            If String.IsNullOrEmpty(file) Then
                Dim n = doc.Name
                If Not String.IsNullOrEmpty(n) AndAlso IO.Path.IsPathRooted(n) Then file = n
            End If
            ' A drawing that has never been named only gets this message and stays unsaved,
            ' whereas AutoCAD's QSAVE asks for a file name as SAVEAS does.
            If String.IsNullOrEmpty(file) Then
                Complain("Drawing not saved: it has no file name.")
                Return
            End If
            doc.Database.SaveAs(file, DwgVersion.Current)
        End Sub

        ''' <summary>CLOSE: closes the active drawing (not the last one: the host keeps a drawing to print).</summary>
        Private Sub CloseDrawing()
            Dim dm = Application.DocumentManager
            If dm.Count <= 1 Then
                Complain("The last drawing stays open in the host.")
                Return
            End If
            dm.MdiActiveDocument.CloseAndDiscard()
        End Sub

        ''' <summary>-VIEW: Restore, Save and Delete of named views.</summary>
        Private Sub ViewCommand()
            Dim opts As New PromptKeywordOptions("Enter an option [?/Delete/Orthographic/Restore/Save/sEttings/Window]: ", "? Delete Orthographic Restore Save sEttings Window")
            Dim kw = Ed().GetKeywords(opts)
            If kw.Status <> PromptStatus.OK Then Return
            Dim op = kw.StringResult
            ' The options ?, Orthographic, sEttings and Window end the command here without doing
            ' anything. AutoCAD's -VIEW lists the saved views, sets a preset orthographic view,
            ' changes view settings or saves a window as a view.
            If op <> "Restore" AndAlso op <> "Save" AndAlso op <> "Delete" Then Return
            Dim nameRes = Ed().GetString(New PromptStringOptions("Enter view name to " & op.ToLowerInvariant() & ": ") With {.AllowSpaces = True})
            If nameRes.Status <> PromptStatus.OK OrElse nameRes.StringResult.Trim() = "" Then Return
            Dim name = nameRes.StringResult.Trim()
            Dim db = Application.DocumentManager.MdiActiveDocument.Database
            Using tr = db.TransactionManager.StartTransaction()
                Dim vt = DirectCast(tr.GetObject(db.ViewTableId, OpenMode.ForRead), ViewTable)
                Select Case op
                    Case "Restore"
                        If Not vt.Has(name) Then
                            Complain("Cannot find view """ & name & """.")
                        Else
                            Ed().SetCurrentView(DirectCast(tr.GetObject(vt(name), OpenMode.ForRead), ViewTableRecord))
                        End If
                    Case "Save"
                        Dim cur = Ed().GetCurrentView()
                        If vt.Has(name) Then
                            Dim rec = DirectCast(tr.GetObject(vt(name), OpenMode.ForWrite), ViewTableRecord)
                            rec.CenterPoint = cur.CenterPoint : rec.Height = cur.Height : rec.Width = cur.Width
                            rec.Target = cur.Target : rec.ViewDirection = cur.ViewDirection : rec.ViewTwist = cur.ViewTwist
                        Else
                            cur.Name = name
                            vt.UpgradeOpen()
                            vt.Add(cur)
                            tr.AddNewlyCreatedDBObject(cur, True)
                        End If
                    Case "Delete"
                        If vt.Has(name) Then tr.GetObject(vt(name), OpenMode.ForWrite).Erase()
                End Select
                tr.Commit()
            End Using
        End Sub

    End Module

End Namespace
