' Stand-in for AutoCAD: shows the add-in's modal dialogs (Application.ShowModalDialog) and, when the host's input is
' scripted, drives every dialog shown by input lines:
'   @Name=value   sets the control of that Name (searched through the whole control tree: TextBox/ComboBox text or
'                 item, CheckBox/RadioButton 1 or 0, NumericUpDown, ListBox/ListView/TreeView item by text, TabControl
'                 page; "item=1"/"item=0" checks a list item of a checked list)
'   @Name         clicks it (button, radio button, check box, menu item); a button may also be named by its text
'   @OK @はい @いいえ @キャンセル (also Yes, No, Cancel, 中止, 再試行, 無視)   click that button of a message box, whose
'                 text the host prints first
'   ESC           cancels the dialog; an empty line presses its accept button
' Any other line is an answer for a prompt: it is put back, and the waiting dialog is cancelled. The end of input
' closes a waiting dialog with Cancel. A WinForms timer does this from inside the dialog's own message loop: whenever
' the topmost shown dialog waits and no line is being applied to it, it reads one line and applies it.
' At the command prompt, @ lines go to a shown palette set, or @text clicks the status bar pane showing that text; before
' each prompt the host prints a palette or status bar pane whose text has changed.
Imports System.Reflection

Namespace AcadStandIn

    Public Module DialogDriver
        ' WinForms timers tick in the message loops of the thread that made them: one timer per thread.
        <ThreadStatic> Private _timer As Timer
        Private ReadOnly Busy As New HashSet(Of Form)
        Private ReadOnly Announced As New HashSet(Of Form)
        Private ReadOnly ShownModal As New HashSet(Of Form)

        ''' <summary>Forces driving on or off (Nothing: drive when HostIO.Scripted).</summary>
        Public Property Driven As Boolean?

        Public ReadOnly Property IsDriven As Boolean
            Get
                Return If(Driven.HasValue, Driven.Value, HostIO.Scripted)
            End Get
        End Property

        ''' <summary>Shows a form modally (AutoCAD's Application.ShowModalDialog).</summary>
        Public Function ShowModal(form As Form) As DialogResult
            If form Is Nothing Then Throw New ArgumentNullException(NameOf(form))
            Start()
            ShownModal.Add(form)
            Try
                If form.Visible Then form.Hide()
                If form.StartPosition = FormStartPosition.WindowsDefaultLocation Then form.StartPosition = FormStartPosition.CenterScreen
                Return form.ShowDialog()
            Finally
                ShownModal.Remove(form)
                Announced.Remove(form)
            End Try
        End Function

        ''' <summary>Starts the timer that drives dialogs on this thread (the one that shows them). Message boxes
        ''' the code shows by itself are driven once this has run on its thread (CommandRegistry.Run does).</summary>
        Public Sub Start()
            If Not _catching Then AddHandler Application.ThreadException, AddressOf OnThreadException : _catching = True
            If _timer IsNot Nothing Then Return
            _timer = New Timer() With {.Interval = 15}
            AddHandler _timer.Tick, AddressOf OnTick
            _timer.Start()
        End Sub

        Private _catching As Boolean

        ''' <summary>An exception from a dialog's event handler in its message loop: as AutoCAD's unhandled-exception
        ''' box, it is shown and the dialog goes on.</summary>
        Private Sub OnThreadException(sender As Object, e As Threading.ThreadExceptionEventArgs)
            CommandLine.EnsureNewLine()
            CommandLine.WriteLine("(unhandled exception: " & e.Exception.GetType().Name & ": " & e.Exception.Message & ")")
            Console.Error.WriteLine(e.Exception.ToString())
        End Sub

        ' ------------------------------------------------------------------ the loop

        Private Function TopDialog() As Form
            Dim forms = Application.OpenForms.Cast(Of Form)().ToList()
            For i = forms.Count - 1 To 0 Step -1
                Dim f = forms(i)
                If f.IsDisposed OrElse Not f.Visible Then Continue For
                If f.Modal OrElse ShownModal.Contains(f) OrElse IsMessageBox(f) Then Return f
            Next
            Return Nothing
        End Function

        Private Sub OnTick(sender As Object, e As EventArgs)
            If Not IsDriven Then Return
            Dim top = TopDialog()
            If top Is Nothing OrElse Busy.Contains(top) Then Return
            If Announced.Add(top) Then
                CommandLine.EnsureNewLine()
                CommandLine.WriteLine(If(IsMessageBox(top), MessageBoxText(top), DialogText(top)))
            End If
            Dim fromFeed As Boolean
            Dim line = CommandLine.ReadLine(fromFeed)
            If line Is Nothing Then
                CloseWith(top, DialogResult.Cancel)
                Return
            End If
            line = line.TrimEnd(ChrW(13))
            ' The line is applied from the dialog's message loop, not from inside this tick: the timer does not
            ' tick again while its handler runs, and a click may open a nested dialog that needs the ticks.
            Busy.Add(top)
            Dim work As Action = Sub() ApplyGuarded(top, line)
            Try
                If top.IsHandleCreated AndAlso Not top.IsDisposed Then
                    top.BeginInvoke(work)
                Else
                    work()
                End If
            Catch
                work()
            End Try
        End Sub

        Private Sub ApplyGuarded(top As Form, line As String)
            Try
                Apply(top, line)
            Catch ex As Exception
                CommandLine.EnsureNewLine()
                CommandLine.WriteLine("(dialog input failed: " & ex.GetType().Name & ": " & ex.Message & ")")
                Console.Error.WriteLine(ex.ToString())
            Finally
                Busy.Remove(top)
                If top.IsDisposed OrElse Not top.Visible Then Announced.Remove(top)
            End Try
        End Sub

        Private Sub Echo(line As String)
            CommandLine.EnsureNewLine()
            CommandLine.Write(line)
        End Sub

        ''' <summary>Applies one input line to the dialog shown now.</summary>
        Public Sub Apply(form As Form, line As String)
            Dim t = If(line, "").Trim()
            If t.StartsWith("@") Then
                Echo(t)
                Dim body = t.Substring(1)
                Dim eq = body.IndexOf("="c)
                If eq > 0 Then
                    SetValue(form, body.Substring(0, eq).Trim(), body.Substring(eq + 1))
                Else
                    Click(form, body.Trim())
                End If
            ElseIf CommandLine.IsEscape(t) Then
                Echo(t)
                If form.CancelButton IsNot Nothing AndAlso TypeOf form.CancelButton Is Control AndAlso DirectCast(form.CancelButton, Control).Enabled Then
                    form.CancelButton.PerformClick()
                    If form.Visible Then CloseWith(form, DialogResult.Cancel)
                Else
                    CloseWith(form, DialogResult.Cancel)
                End If
            ElseIf t = "" Then
                If IsMessageBox(form) Then
                    Dim b = DefaultMessageBoxButton(form)
                    If b IsNot Nothing Then b.PerformClick()
                ElseIf form.AcceptButton IsNot Nothing Then
                    form.AcceptButton.PerformClick()
                End If
            Else
                ' An answer for a prompt while the dialog still waits: the dialog is cancelled, the line stays.
                CommandLine.FeedLines({line})
                CommandLine.EnsureNewLine()
                CommandLine.WriteLine("(" & DialogName(form) & " cancelled: """ & t & """ is not an @ line)")
                CloseWith(form, DialogResult.Cancel)
            End If
        End Sub

        ''' <summary>What a person sees of a dialog at a glance: its title, its labels and read-only boxes.</summary>
        Private Function DialogText(form As Form) As String
            Dim parts = AllControls(form).Where(Function(c) c.Visible AndAlso (TypeOf c Is Label OrElse (TypeOf c Is TextBoxBase AndAlso DirectCast(c, TextBoxBase).ReadOnly AndAlso Not TypeOf c Is RichTextBox))).
                Select(Function(c) NormalizeText(c.Text).Replace(vbCrLf, " ").Replace(vbLf, " ")).Where(Function(t) t <> "")
            Return "[" & form.Text & "] " & String.Join(" | ", parts)
        End Function

        Private Function DialogName(form As Form) As String
            If IsMessageBox(form) Then Return "message box"
            Return "dialog " & If(String.IsNullOrEmpty(form.Name), form.GetType().Name, form.Name)
        End Function

        Private Sub CloseWith(form As Form, result As DialogResult)
            If form.IsDisposed Then Return
            form.DialogResult = result
            If form.Visible AndAlso Not form.Modal Then form.Close()
        End Sub

        Private Sub Note(text As String)
            CommandLine.EnsureNewLine()
            CommandLine.Write("(" & text & ")")
        End Sub

        ' ------------------------------------------------------------------ palettes and the status bar

        Private ReadOnly Shown As New Dictionary(Of Object, String)

        ''' <summary>The palette window shown now (a modeless palette set), else Nothing.</summary>
        Private Function TopPalette() As Form
            Return Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) Not f.IsDisposed AndAlso f.Visible AndAlso f.Name = "PaletteSet")
        End Function

        ''' <summary>An @ line typed at the command prompt while a palette is shown: applied to the palette.</summary>
        Public Function ApplyToPalette(line As String) As Boolean
            Dim p = TopPalette()
            Dim t = If(line, "").Trim()
            If p Is Nothing OrElse Not t.StartsWith("@") Then Return False
            Dim eq = t.IndexOf("="c)
            If eq > 0 Then SetValue(p, t.Substring(1, eq - 1).Trim(), t.Substring(eq + 1)) Else Click(p, t.Substring(1).Trim())
            Return True
        End Function

        ''' <summary>An @ line typed at the command prompt that is the text of a shown status bar pane: clicks that pane.</summary>
        Public Function ClickPane(line As String) As Boolean
            Dim t = If(line, "").Trim()
            If Not t.StartsWith("@") Then Return False
            Dim pane = Autodesk.AutoCAD.ApplicationServices.Application.StatusBar.Panes.LastOrDefault(Function(x) x.Visible AndAlso x.Text.Trim() = t.Substring(1).Trim())
            If pane Is Nothing Then Return False
            pane.Click()
            Return True
        End Function

        ''' <summary>Prints what changed on screen since the last command prompt: a shown palette (its title,
        ''' labels and enabled check boxes, top to bottom) and the status bar panes' texts.</summary>
        Public Sub ShowChanges()
            Dim p = TopPalette()
            If p IsNot Nothing Then
                Dim parts = AllControls(p).Where(Function(c) c.Visible AndAlso (TypeOf c Is Label OrElse (TypeOf c Is CheckBox AndAlso c.Enabled))).
                    OrderBy(Function(c) c.PointToScreen(Point.Empty).Y).ThenBy(Function(c) c.PointToScreen(Point.Empty).X).
                    Select(Function(c) If(TypeOf c Is CheckBox, If(DirectCast(c, CheckBox).Checked, "[x] ", "[ ] "), "") & NormalizeText(c.Text))
                ShowIfChanged(p, "[" & p.Text & "] " & String.Join(" | ", parts))
            End If
            Dim panes = Autodesk.AutoCAD.ApplicationServices.Application.StatusBar.Panes.Where(Function(x) x.Visible AndAlso x.Text.Trim() <> "").Select(Function(x) x.Text.Trim())
            If panes.Any() Then ShowIfChanged(Autodesk.AutoCAD.ApplicationServices.Application.StatusBar, "[status bar] " & String.Join(" | ", panes))
        End Sub

        Private Sub ShowIfChanged(key As Object, text As String)
            Dim last As String = Nothing
            If Shown.TryGetValue(key, last) AndAlso last = text Then Return
            Shown(key) = text
            CommandLine.EnsureNewLine()
            CommandLine.WriteLine(text)
        End Sub

        ' ------------------------------------------------------------------ finding controls

        Private Function NormalizeText(s As String) As String
            s = If(s, "")
            s = Text.RegularExpressions.Regex.Replace(s, "\(&.\)", "")
            s = s.Replace("&&", ChrW(1)).Replace("&", "").Replace(ChrW(1), "&")
            Return s.Trim()
        End Function

        Private Function AllControls(root As Control) As IEnumerable(Of Control)
            Dim res As New List(Of Control)
            For Each c As Control In root.Controls
                res.Add(c)
                res.AddRange(AllControls(c))
            Next
            Return res
        End Function

        ''' <summary>The control of that Name (any depth), else a button-like control showing that text.</summary>
        Friend Function FindControl(form As Form, name As String) As Control
            Dim found = form.Controls.Find(name, True)
            If found.Length > 0 Then Return If(found.FirstOrDefault(Function(c) c.Visible AndAlso c.Enabled), found(0))
            Dim all = AllControls(form).ToList()
            Dim byName = all.FirstOrDefault(Function(c) String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase))
            If byName IsNot Nothing Then Return byName
            Dim wanted = NormalizeText(name)
            Dim byText = all.FirstOrDefault(Function(c) (TypeOf c Is ButtonBase OrElse TypeOf c Is TabPage) AndAlso
                                          String.Equals(NormalizeText(c.Text), wanted, StringComparison.OrdinalIgnoreCase))
            If byText IsNot Nothing Then Return byText
            ' unnamed controls (InputBox, ...): the first visible control of that type
            Return all.FirstOrDefault(Function(c) c.Visible AndAlso String.IsNullOrEmpty(c.Name) AndAlso TypeNameIs(c.GetType(), name))
        End Function

        Private Function TypeNameIs(t As Type, name As String) As Boolean
            While t IsNot Nothing AndAlso t IsNot GetType(Control)
                If String.Equals(t.Name, name, StringComparison.OrdinalIgnoreCase) Then Return True
                t = t.BaseType
            End While
            Return False
        End Function

        ''' <summary>Mono's file and folder dialogs are forms too: "@FileName=path" types the file name and
        ''' presses Open/Save; "@SelectedPath=path" picks a folder.</summary>
        Private Function SetCommonDialog(form As Form, name As String, value As String) As Boolean
            If Not form.GetType().FullName.StartsWith("System.Windows.Forms.CommonDialog", StringComparison.Ordinal) Then Return False
            Dim owner = FieldOf(form, "owner")
            If owner Is Nothing Then Return False
            If String.Equals(name, "FileName", StringComparison.OrdinalIgnoreCase) AndAlso TypeOf owner Is FileDialog Then
                Dim box = TryCast(FieldOfObject(owner, "fileNameComboBox"), ComboBox)
                Dim ok = TryCast(FieldOfObject(owner, "openSaveButton"), Button)
                If box Is Nothing OrElse ok Is Nothing Then Return False
                box.Text = IO.Path.GetFullPath(value.Trim().Replace("\"c, IO.Path.DirectorySeparatorChar))
                ok.PerformClick()
                Return True
            End If
            If String.Equals(name, "SelectedPath", StringComparison.OrdinalIgnoreCase) AndAlso TypeOf owner Is FolderBrowserDialog Then
                DirectCast(owner, FolderBrowserDialog).SelectedPath = IO.Path.GetFullPath(value.Trim().Replace("\"c, IO.Path.DirectorySeparatorChar))
                Dim tv = AllControls(form).OfType(Of TreeView)().FirstOrDefault()
                Dim okButton = AllControls(form).OfType(Of Button)().FirstOrDefault(Function(b) NormalizeText(b.Text) = "OK")
                If okButton IsNot Nothing Then okButton.PerformClick() Else form.DialogResult = DialogResult.OK
                Return True
            End If
            Return False
        End Function

        Private Function FieldOfObject(o As Object, name As String) As Object
            Dim t = o.GetType()
            While t IsNot Nothing
                Dim fi = t.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
                If fi IsNot Nothing Then Return fi.GetValue(o)
                t = t.BaseType
            End While
            Return Nothing
        End Function

        Private Function FindToolItem(form As Form, name As String) As ToolStripItem
            For Each ts In AllControls(form).OfType(Of ToolStrip)()
                Dim items = ts.Items.Find(name, True)
                If items.Length > 0 Then Return items(0)
            Next
            Return Nothing
        End Function

        ''' <summary>Makes the control the active one of its container (Enter/Leave/Validating run as for a user).</summary>
        Private Sub Activate(c As Control)
            Try
                Dim cc = c.GetContainerControl()
                If cc IsNot Nothing AndAlso c.CanSelect Then cc.ActiveControl = c
            Catch
            End Try
        End Sub

        ' ------------------------------------------------------------------ clicking

        Private Sub Click(form As Form, name As String)
            If IsMessageBox(form) Then
                ClickMessageBox(form, name)
                Return
            End If
            Dim c = FindControl(form, name)
            If c Is Nothing Then
                Dim item = FindToolItem(form, name)
                If item IsNot Nothing Then item.PerformClick() : Return
                ' the standard answers of a dialog
                Dim r = StandardResult(name)
                If r.HasValue Then
                    Dim b = AllControls(form).OfType(Of Button)().FirstOrDefault(Function(x) x.DialogResult = r.Value)
                    If b IsNot Nothing Then Activate(b) : b.PerformClick() : Return
                End If
                Note("no control """ & name & """ on " & DialogName(form))
                Return
            End If
            If Not c.Enabled OrElse Not c.Visible Then
                Note("""" & name & """ is " & If(c.Enabled, "hidden", "disabled"))
                Return
            End If
            Activate(c)
            If TypeOf c Is Button Then
                DirectCast(c, Button).PerformClick()
            ElseIf TypeOf c Is RadioButton Then
                DirectCast(c, RadioButton).PerformClick()
            ElseIf TypeOf c Is CheckBox Then
                Dim cb = DirectCast(c, CheckBox)
                cb.Checked = Not cb.Checked
                InvokeOnClick(cb)
            ElseIf TypeOf c Is TabPage Then
                Dim tc = TryCast(c.Parent, TabControl)
                If tc IsNot Nothing Then tc.SelectedTab = DirectCast(c, TabPage)
            Else
                InvokeOnClick(c)
            End If
        End Sub

        Private Sub InvokeOnClick(c As Control)
            Dim m = GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic)
            m.Invoke(c, {EventArgs.Empty})
        End Sub

        Private Function StandardResult(label As String) As DialogResult?
            Select Case NormalizeText(label).ToUpperInvariant()
                Case "OK" : Return DialogResult.OK
                Case "はい", "YES" : Return DialogResult.Yes
                Case "いいえ", "NO" : Return DialogResult.No
                Case "キャンセル", "CANCEL" : Return DialogResult.Cancel
                Case "中止", "ABORT" : Return DialogResult.Abort
                Case "再試行", "RETRY" : Return DialogResult.Retry
                Case "無視", "IGNORE" : Return DialogResult.Ignore
            End Select
            Return Nothing
        End Function

        ' ------------------------------------------------------------------ setting values

        Private Function ParseFlag(value As String) As Boolean?
            Select Case value.Trim().ToUpperInvariant()
                Case "1", "TRUE", "ON", "YES", "CHECKED" : Return True
                Case "0", "FALSE", "OFF", "NO", "UNCHECKED" : Return False
            End Select
            Return Nothing
        End Function

        Private Function IndexOfText(texts As IList(Of String), value As String) As Integer
            For i = 0 To texts.Count - 1
                If texts(i) = value Then Return i
            Next
            For i = 0 To texts.Count - 1
                If String.Equals(texts(i), value, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            For i = 0 To texts.Count - 1
                If String.Equals(If(texts(i), "").Trim(), value.Trim(), StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Dim n As Integer
            If value.StartsWith("#") AndAlso Integer.TryParse(value.Substring(1), n) AndAlso n >= 0 AndAlso n < texts.Count Then Return n
            Return -1
        End Function

        ''' <summary>"text=1" / "text=0" for checked lists: the item text and the check.</summary>
        Private Function SplitCheck(value As String, ByRef itemText As String, ByRef check As Boolean) As Boolean
            Dim eq = value.LastIndexOf("="c)
            If eq <= 0 Then Return False
            Dim f = ParseFlag(value.Substring(eq + 1))
            If Not f.HasValue Then Return False
            itemText = value.Substring(0, eq)
            check = f.Value
            Return True
        End Function

        Private Sub SetValue(form As Form, name As String, value As String)
            If SetCommonDialog(form, name, value) Then Return
            Dim c = FindControl(form, name)
            If c Is Nothing Then
                Note("no control """ & name & """ on " & DialogName(form))
                Return
            End If
            Activate(c)
            If TypeOf c Is CheckBox Then
                Dim f = ParseFlag(value)
                If f.HasValue Then DirectCast(c, CheckBox).Checked = f.Value Else Note("a check box takes 1 or 0")
            ElseIf TypeOf c Is RadioButton Then
                Dim f = ParseFlag(value)
                Dim rb = DirectCast(c, RadioButton)
                If Not f.HasValue Then
                    Note("a radio button takes 1 or 0")
                ElseIf f.Value AndAlso Not rb.Checked Then
                    rb.PerformClick()
                    If Not rb.Checked Then rb.Checked = True
                ElseIf Not f.Value Then
                    rb.Checked = False
                End If
            ElseIf TypeOf c Is NumericUpDown Then
                Dim n = DirectCast(c, NumericUpDown)
                Dim d As Decimal
                If Decimal.TryParse(value.Trim(), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then
                    n.Value = Math.Max(n.Minimum, Math.Min(n.Maximum, d))
                Else
                    Note("not a number: " & value)
                End If
            ElseIf TypeOf c Is ComboBox Then
                Dim cb = DirectCast(c, ComboBox)
                Dim texts = cb.Items.Cast(Of Object)().Select(Function(o) cb.GetItemText(o)).ToList()
                Dim i = IndexOfText(texts, value)
                If i >= 0 Then
                    ' Picking the item already selected after typing other text puts the item's text back in the box.
                    If cb.SelectedIndex = i AndAlso cb.Text <> texts(i) Then cb.Text = texts(i) Else cb.SelectedIndex = i
                ElseIf cb.DropDownStyle <> ComboBoxStyle.DropDownList Then
                    cb.Text = value
                Else
                    Note("no item """ & value & """ in " & name)
                End If
            ElseIf TypeOf c Is CheckedListBox Then
                Dim lb = DirectCast(c, CheckedListBox)
                Dim texts = lb.Items.Cast(Of Object)().Select(Function(o) lb.GetItemText(o)).ToList()
                Dim itemText As String = Nothing, check As Boolean
                Dim i = IndexOfText(texts, value)
                If i < 0 AndAlso SplitCheck(value, itemText, check) Then
                    i = IndexOfText(texts, itemText)
                    If i >= 0 Then lb.SelectedIndex = i : lb.SetItemChecked(i, check) : Return
                End If
                If i >= 0 Then lb.SelectedIndex = i Else Note("no item """ & value & """ in " & name)
            ElseIf TypeOf c Is ListBox Then
                Dim lb = DirectCast(c, ListBox)
                Dim texts = lb.Items.Cast(Of Object)().Select(Function(o) lb.GetItemText(o)).ToList()
                If value = "" Then lb.ClearSelected() : Return
                Dim i = IndexOfText(texts, value)
                If i >= 0 Then
                    If lb.SelectionMode = SelectionMode.One Then lb.SelectedIndex = i Else lb.SetSelected(i, True)
                ElseIf lb.SelectionMode <> SelectionMode.One AndAlso value.Contains("|") Then
                    lb.ClearSelected()
                    For Each part In value.Split("|"c)
                        Dim j = IndexOfText(texts, part)
                        If j >= 0 Then lb.SetSelected(j, True) Else Note("no item """ & part & """ in " & name)
                    Next
                Else
                    Note("no item """ & value & """ in " & name)
                End If
            ElseIf TypeOf c Is ListView Then
                SetListView(DirectCast(c, ListView), name, value)
            ElseIf TypeOf c Is TreeView Then
                Dim tv = DirectCast(c, TreeView)
                Dim node = FindNode(tv.Nodes, value)
                If node IsNot Nothing Then tv.SelectedNode = node Else Note("no node """ & value & """ in " & name)
            ElseIf TypeOf c Is TabControl Then
                Dim tc = DirectCast(c, TabControl)
                Dim page = tc.TabPages.Cast(Of TabPage)().FirstOrDefault(Function(p) p.Name = value OrElse NormalizeText(p.Text) = NormalizeText(value))
                If page IsNot Nothing Then tc.SelectedTab = page Else Note("no page """ & value & """ in " & name)
            ElseIf TypeOf c Is TrackBar Then
                Dim tb = DirectCast(c, TrackBar)
                Dim n As Integer
                If Integer.TryParse(value.Trim(), n) Then tb.Value = Math.Max(tb.Minimum, Math.Min(tb.Maximum, n))
            ElseIf TypeOf c Is DateTimePicker Then
                Dim d As Date
                If Date.TryParse(value, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then DirectCast(c, DateTimePicker).Value = d
            Else
                c.Text = value
            End If
        End Sub

        Private Sub SetListView(lv As ListView, name As String, value As String)
            Dim texts = lv.Items.Cast(Of ListViewItem)().Select(Function(it) it.Text).ToList()
            Dim itemText As String = Nothing, check As Boolean
            Dim i = IndexOfText(texts, value)
            Dim setCheck = False
            If i < 0 AndAlso lv.CheckBoxes AndAlso SplitCheck(value, itemText, check) Then
                i = IndexOfText(texts, itemText)
                ' a checked list whose rows name themselves in a sub-item (the first column holding only the box)
                If i < 0 Then
                    For k = 0 To lv.Items.Count - 1
                        If lv.Items(k).SubItems.Cast(Of ListViewItem.ListViewSubItem)().Any(Function(s) s.Text = itemText) Then i = k : Exit For
                    Next
                End If
                setCheck = True
            End If
            If i < 0 Then
                ' any sub-item's text
                For k = 0 To lv.Items.Count - 1
                    If lv.Items(k).SubItems.Cast(Of ListViewItem.ListViewSubItem)().Any(Function(s) s.Text = value) Then i = k : Exit For
                Next
            End If
            If i < 0 Then
                Note("no item """ & value & """ in " & name)
                Return
            End If
            Dim item = lv.Items(i)
            If setCheck Then
                item.Checked = check
            Else
                If Not lv.MultiSelect Then
                    For Each other As ListViewItem In lv.SelectedItems.Cast(Of ListViewItem)().ToList()
                        If other IsNot item Then other.Selected = False
                    Next
                End If
                item.Selected = True
                item.Focused = True
                Try
                    item.EnsureVisible()
                Catch
                End Try
            End If
        End Sub

        Private Function FindNode(nodes As TreeNodeCollection, value As String) As TreeNode
            For Each n As TreeNode In nodes
                If n.Text = value OrElse n.Name = value OrElse n.FullPath = value Then Return n
                Dim inner = FindNode(n.Nodes, value)
                If inner IsNot Nothing Then Return inner
            Next
            Return Nothing
        End Function

        ' ------------------------------------------------------------------ message boxes (Mono's message box is a Form)

        Friend Function IsMessageBox(f As Form) As Boolean
            Return f IsNot Nothing AndAlso f.GetType().FullName.StartsWith("System.Windows.Forms.MessageBox", StringComparison.Ordinal)
        End Function

        Private Function FieldOf(f As Form, name As String) As Object
            Dim t = f.GetType()
            While t IsNot Nothing
                Dim fi = t.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
                If fi IsNot Nothing Then Return fi.GetValue(f)
                t = t.BaseType
            End While
            Return Nothing
        End Function

        Friend Function MessageBoxText(f As Form) As String
            Dim s = TryCast(FieldOf(f, "msgbox_text"), String)
            Return If(s, f.Text)
        End Function

        Private Function MessageBoxButtons(f As Form) As List(Of Button)
            Dim arr = TryCast(FieldOf(f, "buttons"), Button())
            Dim res As New List(Of Button)
            If arr IsNot Nothing Then res.AddRange(arr.Where(Function(b) b IsNot Nothing))
            If res.Count = 0 Then res.AddRange(AllControls(f).OfType(Of Button)())
            Return res
        End Function

        Private Function DefaultMessageBoxButton(f As Form) As Button
            Dim buttons = MessageBoxButtons(f)
            If buttons.Count = 0 Then Return Nothing
            Dim d = FieldOf(f, "msgbox_default")
            Dim idx = If(d Is Nothing, 0, CInt(d))
            Return buttons(Math.Min(idx, buttons.Count - 1))
        End Function

        Private Function ResultOfButtonText(text As String) As DialogResult?
            Return StandardResult(text)
        End Function

        Private Sub ClickMessageBox(f As Form, label As String)
            Dim wanted = StandardResult(label)
            Dim buttons = MessageBoxButtons(f)
            Dim b = buttons.FirstOrDefault(Function(x) String.Equals(NormalizeText(x.Text), NormalizeText(label), StringComparison.OrdinalIgnoreCase))
            If b Is Nothing AndAlso wanted.HasValue Then
                b = buttons.FirstOrDefault(Function(x) x.DialogResult = wanted.Value OrElse ResultOfButtonText(x.Text) = wanted.Value)
            End If
            If b IsNot Nothing Then
                b.PerformClick()
                If f.Visible AndAlso wanted.HasValue Then f.DialogResult = wanted.Value
                Return
            End If
            Note("the message box has no button """ & label & """ (" & String.Join("/", buttons.Select(Function(x) NormalizeText(x.Text))) & ")")
        End Sub
    End Module

End Namespace
