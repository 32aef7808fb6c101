' Stand-in for AutoCAD's managed API: Autodesk.AutoCAD.Windows (palette sets and the colour dialog).
' A palette set is a modeless WinForms window holding the user controls added to it; the colour dialog is a WinForms
' dialog shown through Application.ShowModalDialog, so the host drives it as it drives the add-in's own dialogs.
Imports AcadColor = Autodesk.AutoCAD.Colors.Color
Imports AcadColorMethod = Autodesk.AutoCAD.Colors.ColorMethod

Namespace Autodesk.AutoCAD.Windows

#Region "PaletteSet"

    <Flags>
    Public Enum PaletteSetStyles
        ShowPropertiesMenu = 2
        ShowAutoHideButton = 4
        ShowCloseButton = 8
        ShowTabForSingle = 64
    End Enum

    Public Enum DockSides
        None = 0
        Left = &H1000
        Right = &H2000
        Top = &H4000
        Bottom = &H8000
    End Enum

    ''' <summary>One palette of a palette set: the user control added under a name.</summary>
    Public Class Palette
        Private _name As String
        Public ReadOnly Property PaletteSet As PaletteSet
        Friend ReadOnly Control As Control

        Friend Sub New(owner As PaletteSet, name As String, control As Control)
            PaletteSet = owner : _name = name : Me.Control = control
        End Sub

        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
                PaletteSet.Relayout()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A modeless palette window: one palette shows on its own (or on a tab with ShowTabForSingle), more palettes show
    ''' on tabs. Closing the window hides it; Visible = True shows it again with its palettes as they were.
    ''' </summary>
    Public Class PaletteSet
        Private _form As PaletteForm
        Private ReadOnly _palettes As New List(Of Palette)
        Private _name As String
        Private _style As PaletteSetStyles = PaletteSetStyles.ShowPropertiesMenu Or PaletteSetStyles.ShowAutoHideButton Or PaletteSetStyles.ShowCloseButton
        Private _size As New Size(300, 500)
        Private _minimumSize As Size = Size.Empty
        Private _dock As DockSides = DockSides.None

        Public Sub New(name As String)
            _name = name
        End Sub

        ''' <summary>The palette set's title.</summary>
        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
                If _form IsNot Nothing Then _form.Text = value
            End Set
        End Property

        Public Property Style As PaletteSetStyles
            Get
                Return _style
            End Get
            Set(value As PaletteSetStyles)
                _style = value
                Relayout()
            End Set
        End Property

        ''' <summary>When True the palette takes the focus when shown; otherwise the focus stays where it was.</summary>
        Public Property KeepFocus As Boolean

        Public Property Size As Size
            Get
                If _form IsNot Nothing Then Return _form.Size
                Return _size
            End Get
            Set(value As Size)
                _size = value
                If _form IsNot Nothing Then _form.Size = value : ApplyDock()
            End Set
        End Property

        Public Property MinimumSize As Size
            Get
                Return _minimumSize
            End Get
            Set(value As Size)
                _minimumSize = value
                If _form IsNot Nothing Then _form.MinimumSize = value
            End Set
        End Property

        Public Property Dock As DockSides
            Get
                Return _dock
            End Get
            Set(value As DockSides)
                _dock = value
                ApplyDock()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _form IsNot Nothing AndAlso _form.Visible
            End Get
            Set(value As Boolean)
                If value Then
                    EnsureForm()
                    If Not _form.Visible Then _form.Show()
                    ApplyDock()
                    If KeepFocus Then _form.Activate()
                ElseIf _form IsNot Nothing Then
                    _form.Hide()
                End If
            End Set
        End Property

        ''' <summary>Adds a palette showing <paramref name="control"/> under the tab <paramref name="name"/>.</summary>
        Public Function Add(name As String, control As Control) As Palette
            If control Is Nothing Then Throw New ArgumentNullException(NameOf(control))
            Dim p As New Palette(Me, name, control)
            _palettes.Add(p)
            Relayout()
            Return p
        End Function

        Private Sub EnsureForm()
            If _form IsNot Nothing AndAlso Not _form.IsDisposed Then Return
            _form = New PaletteForm(Me) With {
                .Name = "PaletteSet",
                .Text = _name,
                .FormBorderStyle = FormBorderStyle.SizableToolWindow,
                .ShowInTaskbar = False,
                .MaximizeBox = False,
                .MinimizeBox = False,
                .StartPosition = FormStartPosition.Manual,
                .MinimumSize = _minimumSize,
                .Size = _size
            }
            Relayout()
        End Sub

        ''' <summary>Puts the palettes' controls into the window: alone, or on tabs.</summary>
        Friend Sub Relayout()
            If _form Is Nothing Then Return
            ' Only ShowCloseButton and ShowTabForSingle change this window in this stub;
            ' ShowPropertiesMenu and ShowAutoHideButton are stored but have no effect here,
            ' whereas AutoCAD gives the palette set a properties menu button and an auto-hide
            ' button for those flags.
            _form.ControlBox = (_style And PaletteSetStyles.ShowCloseButton) <> 0
            _form.SuspendLayout()
            For Each old In _form.Controls.OfType(Of TabControl)().ToList()
                For Each page As TabPage In old.TabPages
                    page.Controls.Clear()
                Next
                _form.Controls.Remove(old)
                old.Dispose()
            Next
            _form.Controls.Clear()
            If _palettes.Count = 1 AndAlso (_style And PaletteSetStyles.ShowTabForSingle) = 0 Then
                Dim c = _palettes(0).Control
                c.Dock = DockStyle.Fill
                _form.Controls.Add(c)
            ElseIf _palettes.Count > 0 Then
                Dim tabs As New TabControl With {.Name = "PaletteTabs", .Dock = DockStyle.Fill}
                For Each p In _palettes
                    Dim page As New TabPage(p.Name) With {.Name = p.Name}
                    p.Control.Dock = DockStyle.Fill
                    page.Controls.Add(p.Control)
                    tabs.TabPages.Add(page)
                Next
                _form.Controls.Add(tabs)
            End If
            _form.ResumeLayout(True)
        End Sub

        ''' <summary>A docked palette set runs the full height (Left, Right) or width (Top, Bottom) of the screen's working area on that side.</summary>
        Private Sub ApplyDock()
            ' Docking here moves and stretches the floating window against an edge of the screen's
            ' working area, unlike AutoCAD, which docks a palette set inside its own main
            ' application window.
            If _form Is Nothing OrElse _dock = DockSides.None Then Return
            Dim area = Screen.FromControl(_form).WorkingArea
            Select Case _dock
                Case DockSides.Left
                    _form.SetBounds(area.Left, area.Top, _form.Width, area.Height)
                Case DockSides.Right
                    _form.SetBounds(area.Right - _form.Width, area.Top, _form.Width, area.Height)
                Case DockSides.Top
                    _form.SetBounds(area.Left, area.Top, area.Width, _form.Height)
                Case DockSides.Bottom
                    _form.SetBounds(area.Left, area.Bottom - _form.Height, area.Width, _form.Height)
            End Select
        End Sub

        Private Class PaletteForm
            Inherits Form
            Private ReadOnly _owner As PaletteSet
            Public Sub New(owner As PaletteSet)
                _owner = owner
            End Sub
            Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
                Get
                    Return Not _owner.KeepFocus
                End Get
            End Property
            ' The close button hides the palette set; it stays, with its palettes, for the next Visible = True.
            Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
                If e.CloseReason = CloseReason.UserClosing Then
                    e.Cancel = True
                    Hide()
                End If
                MyBase.OnFormClosing(e)
            End Sub
        End Class
    End Class

#End Region

#Region "ColorDialog"

    ''' <summary>
    ''' AutoCAD's colour dialog: picks an index colour (1-255), ByLayer/ByBlock when IncludeByBlockByLayer, or a true
    ''' colour typed as r,g,b. Its controls: the swatch grids, TextBoxColor (index, ByLayer, ByBlock, a colour name
    ''' or r,g,b), ButtonByLayer, ButtonByBlock, ButtonOK, ButtonCancel.
    ''' </summary>
    Public NotInheritable Class ColorDialog
        Inherits CommonDialog

        Public Property Color As AcadColor = AcadColor.FromColorIndex(AcadColorMethod.ByAci, 7)
        Public Property IncludeByBlockByLayer As Boolean

        Public Overrides Sub Reset()
            Color = AcadColor.FromColorIndex(AcadColorMethod.ByAci, 7)
            IncludeByBlockByLayer = False
        End Sub

        ''' <summary>
        ''' The form shown here offers only the index swatches, ByLayer/ByBlock and a typed entry,
        ''' unlike AutoCAD's colour dialog, which also has True Color and Color Books tabs.
        ''' </summary>
        Protected Overrides Function RunDialog(hwndOwner As IntPtr) As Boolean
            Using f As New ColorDialogForm(Color, IncludeByBlockByLayer)
                If ApplicationServices.Application.ShowModalDialog(f) <> DialogResult.OK Then Return False
                Color = f.Result
                Return True
            End Using
        End Function
    End Class

    Friend Class ColorDialogForm
        Inherits Form

        Friend Property Result As AcadColor
        Private ReadOnly _allowByLayerBlock As Boolean
        Private ReadOnly _grids As New List(Of AciGrid)
        Private ReadOnly _text As New TextBox With {.Name = "TextBoxColor", .Width = 150}
        Private ReadOnly _preview As New Panel With {.Name = "PanelPreview", .Size = New Size(60, 40), .BorderStyle = BorderStyle.FixedSingle}
        Private ReadOnly _old As New Panel With {.Name = "PanelOld", .Size = New Size(60, 40), .BorderStyle = BorderStyle.FixedSingle}
        Private ReadOnly _info As New Label With {.Name = "LabelColor", .AutoSize = True}
        Private ReadOnly _error As New Label With {.Name = "LabelError", .AutoSize = True, .ForeColor = System.Drawing.Color.Red}
        Private _updating As Boolean

        Friend Sub New(initial As AcadColor, allowByLayerBlock As Boolean)
            _allowByLayerBlock = allowByLayerBlock
            Result = initial
            Name = "ColorDialog"
            Text = "色選択"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False : MinimizeBox = False : ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(420, 330)

            ' Index colours 10-249: a column per hue, a row per shade; then 1-9 and the greys 250-255.
            Dim main = Enumerable.Range(0, 240).Select(Function(i) (i Mod 24 + 1) * 10 + i \ 24).ToArray()
            AddGrid("GridAci", main, 24, 14, New Point(12, 12))
            AddGrid("GridStandard", Enumerable.Range(1, 9).ToArray(), 9, 24, New Point(12, 160))
            AddGrid("GridGray", Enumerable.Range(250, 6).ToArray(), 6, 24, New Point(12 + 9 * 24 + 12, 160))

            Dim byLayer As New Button With {.Name = "ButtonByLayer", .Text = "ByLayer(&L)", .Location = New Point(12, 196), .Width = 100, .Enabled = allowByLayerBlock}
            Dim byBlock As New Button With {.Name = "ButtonByBlock", .Text = "ByBlock(&K)", .Location = New Point(120, 196), .Width = 100, .Enabled = allowByLayerBlock}
            AddHandler byLayer.Click, Sub() _text.Text = "ByLayer"
            AddHandler byBlock.Click, Sub() _text.Text = "ByBlock"

            Dim caption As New Label With {.Text = "カラー(&C):", .AutoSize = True, .Location = New Point(12, 236)}
            _text.Location = New Point(90, 233)
            _info.Location = New Point(250, 236)
            _old.Location = New Point(350, 12) : _preview.Location = New Point(350, 56)
            _error.Location = New Point(12, 264)
            AddHandler _text.TextChanged, AddressOf OnColorText

            Dim ok As New Button With {.Name = "ButtonOK", .Text = "OK", .Location = New Point(240, 292), .Width = 80}
            Dim cancel As New Button With {.Name = "ButtonCancel", .Text = "キャンセル", .Location = New Point(328, 292), .Width = 80, .DialogResult = DialogResult.Cancel}
            AddHandler ok.Click, AddressOf OnOk
            AcceptButton = ok : CancelButton = cancel

            Controls.AddRange(New Control() {byLayer, byBlock, caption, _text, _info, _old, _preview, _error, ok, cancel})
            If initial IsNot Nothing Then
                _old.BackColor = Swatch(initial)
                _text.Text = initial.ColorNameForDisplay
            End If
        End Sub

        Private Sub AddGrid(name As String, indices As Integer(), columns As Integer, cell As Integer, at As Point)
            Dim g As New AciGrid(indices, columns, cell) With {.Name = name, .Location = at}
            AddHandler g.Picked, Sub(index) _text.Text = index.ToString()
            AddHandler g.DoublePicked, Sub(index)
                                           _text.Text = index.ToString()
                                           OnOk(Me, EventArgs.Empty)
                                       End Sub
            _grids.Add(g)
            Controls.Add(g)
        End Sub

        Private Shared Function Swatch(c As AcadColor) As System.Drawing.Color
            If c.IsByLayer OrElse c.IsByBlock Then Return SystemColors.Control
            Return c.ColorValue
        End Function

        Private Sub OnColorText(sender As Object, e As EventArgs)
            If _updating Then Return
            Dim c As AcadColor = Nothing, message As String = Nothing
            If ParseColor(_text.Text, _allowByLayerBlock, c, message) Then
                _error.Text = ""
                _preview.BackColor = Swatch(c)
                _info.Text = If(c.ColorMethod = AcadColorMethod.ByColor, "RGB " & c.ColorNameForDisplay,
                                If(c.IsByLayer OrElse c.IsByBlock, c.ColorNameForDisplay, "インデックス カラー: " & c.ColorIndex))
                Dim index = If(c.ColorMethod = AcadColorMethod.ByAci, CInt(c.ColorIndex), -1)
                For Each g In _grids
                    g.Selected = index
                Next
            Else
                _info.Text = ""
            End If
        End Sub

        Private Sub OnOk(sender As Object, e As EventArgs)
            Dim c As AcadColor = Nothing, message As String = Nothing
            If Not ParseColor(_text.Text, _allowByLayerBlock, c, message) Then
                _error.Text = message
                _text.Focus()
                Return
            End If
            Result = c
            DialogResult = DialogResult.OK
        End Sub

        ''' <summary>Reads a colour as AutoCAD's colour box takes it: 1-255, ByLayer (256), ByBlock (0), a standard colour's name, or r,g,b.</summary>
        Friend Shared Function ParseColor(text As String, allowByLayerBlock As Boolean, ByRef result As AcadColor, ByRef message As String) As Boolean
            Dim s = If(text, "").Trim()
            If s = "" Then message = "カラーを指定してください。" : Return False
            Dim names As New Dictionary(Of String, Short)(StringComparer.OrdinalIgnoreCase) From {
                {"red", 1}, {"赤", 1}, {"yellow", 2}, {"黄", 2}, {"green", 3}, {"緑", 3}, {"cyan", 4}, {"シアン", 4},
                {"blue", 5}, {"青", 5}, {"magenta", 6}, {"マゼンタ", 6}, {"white", 7}, {"白", 7}}
            Dim index As Integer
            If String.Equals(s, "ByLayer", StringComparison.OrdinalIgnoreCase) Then
                index = 256
            ElseIf String.Equals(s, "ByBlock", StringComparison.OrdinalIgnoreCase) Then
                index = 0
            ElseIf names.ContainsKey(s) Then
                index = names(s)
            ElseIf s.Contains(",") Then
                Dim parts = s.Split(","c)
                Dim rgb(2) As Integer
                If parts.Length <> 3 OrElse Not Enumerable.Range(0, 3).All(Function(i) Integer.TryParse(parts(i).Trim(), rgb(i)) AndAlso rgb(i) >= 0 AndAlso rgb(i) <= 255) Then
                    message = "RGB の値は 0 から 255 の整数 3 つで指定してください。" : Return False
                End If
                result = AcadColor.FromRgb(CByte(rgb(0)), CByte(rgb(1)), CByte(rgb(2)))
                Return True
            ElseIf Not Integer.TryParse(s, index) OrElse index < 0 OrElse index > 256 Then
                message = "カラーは 1 から 255 の番号、ByLayer、ByBlock、色名、または r,g,b で指定してください。" : Return False
            End If
            If (index = 0 OrElse index = 256) AndAlso Not allowByLayerBlock Then
                message = "ByLayer と ByBlock はここでは選択できません。" : Return False
            End If
            result = AcadColor.FromColorIndex(If(index = 256, AcadColorMethod.ByLayer, If(index = 0, AcadColorMethod.ByBlock, AcadColorMethod.ByAci)), CShort(index))
            Return True
        End Function
    End Class

    ''' <summary>A grid of index-colour swatches; a click picks one, a double click picks it and closes the dialog.</summary>
    Friend Class AciGrid
        Inherits Control

        Friend Event Picked(index As Integer)
        Friend Event DoublePicked(index As Integer)
        Private ReadOnly _indices As Integer()
        Private ReadOnly _columns As Integer
        Private ReadOnly _cell As Integer
        Private _selected As Integer = -1

        Friend Sub New(indices As Integer(), columns As Integer, cell As Integer)
            _indices = indices : _columns = columns : _cell = cell
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)
            Size = New Size(columns * cell + 1, CInt(Math.Ceiling(indices.Length / columns)) * cell + 1)
        End Sub

        Friend Property Selected As Integer
            Get
                Return _selected
            End Get
            Set(value As Integer)
                _selected = value
                Invalidate()
            End Set
        End Property

        Private Function IndexAt(p As Point) As Integer
            Dim col = p.X \ _cell, row = p.Y \ _cell
            Dim i = row * _columns + col
            If col < 0 OrElse col >= _columns OrElse row < 0 OrElse i >= _indices.Length Then Return -1
            Return _indices(i)
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            For i = 0 To _indices.Length - 1
                Dim r As New Rectangle((i Mod _columns) * _cell, (i \ _columns) * _cell, _cell, _cell)
                Dim rgb = Colors.EntityColor.LookUpRgb(CByte(_indices(i)))
                Using b As New SolidBrush(System.Drawing.Color.FromArgb((rgb >> 16) And 255, (rgb >> 8) And 255, rgb And 255))
                    e.Graphics.FillRectangle(b, r)
                End Using
                e.Graphics.DrawRectangle(Pens.Gray, r)
                If _indices(i) = _selected Then
                    e.Graphics.DrawRectangle(Pens.Black, Rectangle.Inflate(r, -1, -1))
                    e.Graphics.DrawRectangle(Pens.White, Rectangle.Inflate(r, -2, -2))
                End If
            Next
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            Dim i = IndexAt(e.Location)
            If i >= 0 Then RaiseEvent Picked(i)
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim i = IndexAt(e.Location)
            If i >= 0 Then RaiseEvent DoublePicked(i)
        End Sub
    End Class

#End Region

End Namespace
