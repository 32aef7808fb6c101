' Stand-in for AutoCAD's COM interface (Autodesk.AutoCAD.Interop): plain classes of the stand-in, there is no COM here.
' The application, its documents, preferences and the command-line utility; the drawing's own objects are in
' InteropCommon.vb. Everything works on the managed stand-in (the active Document and its in-memory Database).
' Errors come back as COMException, as they do from AutoCAD's COM interface.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common
Imports Microsoft.Win32

Namespace Autodesk.AutoCAD.Interop

    Partial Public Class AcadApplication
        Public Shared ReadOnly Property Instance As New AcadApplication()
        Private ReadOnly Docs As New Dictionary(Of Document, AcadDocument)
        Private ReadOnly _preferences As New AcadPreferences()

        Friend Function DocumentFor(doc As Document) As AcadDocument
            If doc Is Nothing Then Return Nothing
            Dim d As AcadDocument = Nothing
            If Not Docs.TryGetValue(doc, d) Then d = New AcadDocument(doc) : Docs(doc) = d
            Return d
        End Function
        ''' <summary>The active drawing (Nothing while no drawing is open).</summary>
        Public ReadOnly Property ActiveDocument As AcadDocument
            Get
                Return DocumentFor(ApplicationServices.Application.DocumentManager.MdiActiveDocument)
            End Get
        End Property
        Private Function RequireDocument() As AcadDocument
            Dim d = ActiveDocument
            If d Is Nothing Then Throw New COMException("No document is open.", ComSupport.E_FAIL)
            Return d
        End Function
        Public ReadOnly Property Caption As String
            Get
                Return ApplicationServices.Application.Caption
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return "AutoCAD"
            End Get
        End Property
        Public ReadOnly Property Version As String
            Get
                Return "18.0s (LMS Tech)"
            End Get
        End Property
        ''' <summary>The stand-in is the Japanese release (product code ...:411).</summary>
        Public ReadOnly Property LocaleId As Integer
            Get
                Return 1041
            End Get
        End Property
        ''' <summary>The install folder, without a trailing separator (the host's AcadLocation).</summary>
        Public ReadOnly Property Path As String
            Get
                Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c, "/"c)
            End Get
        End Property
        Public ReadOnly Property HWND As Integer
            Get
                Return ApplicationServices.Application.MainWindow.Handle.ToInt32()
            End Get
        End Property
        Public ReadOnly Property Preferences As AcadPreferences
            Get
                Return _preferences
            End Get
        End Property

        ''' <summary>Only the ObjectDBX document is served: a drawing read without opening it in the editor.</summary>
        Public Function GetInterfaceObject(ProgID As String) As Object
            If ProgID IsNot Nothing AndAlso ProgID.StartsWith("ObjectDBX.AxDbDocument", StringComparison.OrdinalIgnoreCase) Then Return New AxDbDocument()
            Throw New COMException("Problem in loading application " & ProgID, ComSupport.E_FAIL)
        End Function

        ' ---- views of the active drawing (its current viewport) ----
        Public Sub ZoomAll()
            RequireDocument().View.ZoomAll()
        End Sub
        Public Sub ZoomExtents()
            RequireDocument().View.ZoomExtents()
        End Sub
        Public Sub ZoomWindow(LowerLeft As Object, UpperRight As Object)
            RequireDocument().View.ZoomWindow(ComSupport.ToPoint3d(LowerLeft), ComSupport.ToPoint3d(UpperRight))
        End Sub
        Public Sub ZoomPrevious()
            RequireDocument().View.ZoomPrevious()
        End Sub
        Public Sub ZoomScaled(scale As Double, ScaleType As AcZoomScaleType)
            RequireDocument().View.ZoomScaled(scale, ScaleType)
        End Sub
        Public Sub Update()
        End Sub
    End Class

    Partial Public Class AcadDocument
        Friend ReadOnly Doc As Document
        Friend ReadOnly View As DocumentView
        ''' <summary>Depth of StartUndoMark/EndUndoMark pairs (the stand-in keeps no undo file).</summary>
        Friend UndoMarkDepth As Integer
        Private _utility As AcadUtility
        Friend Sub New(doc As Document)
            Me.Doc = doc
            View = New DocumentView(doc)
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileName(Doc.Name)
            End Get
        End Property
        Public ReadOnly Property FullName As String
            Get
                Return Doc.Name
            End Get
        End Property
        Public ReadOnly Property Application As AcadApplication
            Get
                Return AcadApplication.Instance
            End Get
        End Property
        Public ReadOnly Property Utility As AcadUtility
            Get
                If _utility Is Nothing Then _utility = New AcadUtility()
                Return _utility
            End Get
        End Property

        Public ReadOnly Property ModelSpace As AcadModelSpace
            Get
                Dim bt = DirectCast(Doc.Database.BlockTableId.Obj, BlockTable)
                Return New AcadModelSpace(bt(BlockTableRecord.ModelSpace))
            End Get
        End Property
        ''' <summary>The paper space of the current layout (of the last one used while the Model tab is current).</summary>
        Public ReadOnly Property PaperSpace As AcadPaperSpace
            Get
                Dim db = Doc.Database
                If Not db.TileMode Then Return New AcadPaperSpace(db.CurrentSpaceId)
                Dim bt = DirectCast(db.BlockTableId.Obj, BlockTable)
                Return New AcadPaperSpace(bt(BlockTableRecord.PaperSpace))
            End Get
        End Property
        Public ReadOnly Property PlotConfigurations As AcadPlotConfigurations
            Get
                Return New AcadPlotConfigurations(Doc.Database)
            End Get
        End Property
        Public ReadOnly Property RegisteredApplications As AcadRegisteredApplications
            Get
                Return New AcadRegisteredApplications(Doc.Database)
            End Get
        End Property

        ''' <summary>The object of the drawing whose id is given (the ObjectId's OldIdPtr, or its ToString without the parentheses).</summary>
        Public Function ObjectIdToObject(ObjectID As Long) As AcadObject
            Dim id As ObjectId
            If Not Doc.Database.TryGetObjectId(New Handle(ObjectID), id) OrElse id.IsErased Then
                Throw New COMException("Invalid object id " & ObjectID, ComSupport.E_INVALIDARG)
            End If
            Return ComSupport.Wrap(id)
        End Function

        ''' <summary>
        ''' The floating viewport that is current in the layout. Setting it makes that viewport current with
        ''' model space active inside it (CVPORT = its number), as VPACTIVE does.
        ''' </summary>
        Public Property ActivePViewport As AcadPViewport
            Get
                Dim vp = View.CurrentFloatingViewport()
                Return If(vp Is Nothing, Nothing, New AcadPViewport(vp.ObjectId))
            End Get
            Set(value As AcadPViewport)
                If value Is Nothing Then Throw New COMException("Invalid argument", ComSupport.E_INVALIDARG)
                View.Activate(value.Id)
            End Set
        End Property

        Public Sub StartUndoMark()
            UndoMarkDepth += 1
        End Sub
        Public Sub EndUndoMark()
            If UndoMarkDepth > 0 Then UndoMarkDepth -= 1
        End Sub
    End Class

    ''' <summary>The command line of the document.</summary>
    Public Class AcadUtility
        Friend Sub New()
        End Sub
        ''' <summary>Writes the text on the command line (a line break at a line start makes no empty line).</summary>
        Public Sub Prompt(Message As String)
            AcadStandIn.CommandLine.Write(Message)
        End Sub
    End Class

    ' ---------------- preferences ----------------

    Public Class AcadPreferences
        Public ReadOnly Property Files As New AcadPreferencesFiles()
        Public ReadOnly Property Display As New AcadPreferencesDisplay()
        Public ReadOnly Property Profiles As New AcadPreferencesProfiles()
        Friend Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' The Files tab. The support path is the stand-in's own list (Application.SupportPaths); the other folders and
    ''' files are kept in the profile's General key, as AutoCAD keeps them, with AutoCAD's default folders.
    ''' </summary>
    Public Class AcadPreferencesFiles
        Friend Sub New()
        End Sub
        Private Shared ReadOnly Property UserFolder As String
            Get
                Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Autodesk", "AutoCAD 2010", "R18.0", "jpn")
            End Get
        End Property
        Private Shared ReadOnly Property LocalUserFolder As String
            Get
                Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Autodesk", "AutoCAD 2010", "R18.0", "jpn")
            End Get
        End Property

        ''' <summary>The support file search path, entries separated by ";". Setting it replaces every entry.</summary>
        Public Property SupportPath As String
            Get
                Return String.Join(";", Application.SupportPaths)
            End Get
            Set(value As String)
                Dim entries = If(value, "").Split({";"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) s.Trim()).Where(Function(s) s <> "").ToList()
                Application.SupportPaths.Clear()
                Application.SupportPaths.AddRange(entries)
                ComSupport.SetProfileValue("General", "ACAD", String.Join(";", entries))
            End Set
        End Property
        Public Property TemplateDwgPath As String
            Get
                Return ComSupport.GetProfileValue("General", "TemplatePath", IO.Path.Combine(LocalUserFolder, "Template"))
            End Get
            Set(value As String)
                ComSupport.SetProfileValue("General", "TemplatePath", value)
            End Set
        End Property
        ''' <summary>The template QNEW uses; "" when none is set.</summary>
        Public Property QNewTemplateFile As String
            Get
                Return ComSupport.GetProfileValue("General", "QnewTemplate", "")
            End Get
            Set(value As String)
                ComSupport.SetProfileValue("General", "QnewTemplate", value)
            End Set
        End Property
        Public Property PrinterStyleSheetPath As String
            Get
                Return ComSupport.GetProfileValue("General", "PrinterStyleSheetDir", IO.Path.Combine(UserFolder, "Plot Styles"))
            End Get
            Set(value As String)
                ComSupport.SetProfileValue("General", "PrinterStyleSheetDir", value)
            End Set
        End Property
        Public Property HelpFilePath As String
            Get
                Return ComSupport.GetProfileValue("General", "HelpFile", IO.Path.Combine(AcadApplication.Instance.Path, "Help", "acad180.chm"))
            End Get
            Set(value As String)
                ComSupport.SetProfileValue("General", "HelpFile", value)
            End Set
        End Property
    End Class

    ''' <summary>The Display tab's window colours (OLE colours, 0x00BBGGRR), kept in the profile like the others.</summary>
    Public Class AcadPreferencesDisplay
        Friend Sub New()
        End Sub
        Private Shared Function GetColor(name As String, dflt As UInt32) As UInt32
            Return Convert.ToUInt32(ComSupport.GetProfileValue("Drawing Window", name, dflt.ToString(Globalization.CultureInfo.InvariantCulture)), Globalization.CultureInfo.InvariantCulture)
        End Function
        Private Shared Sub SetColor(name As String, value As UInt32)
            ComSupport.SetProfileValue("Drawing Window", name, value.ToString(Globalization.CultureInfo.InvariantCulture))
        End Sub
        ''' <summary>Model space background: black by default.</summary>
        Public Property GraphicsWinModelBackgrndColor As UInt32
            Get
                Return GetColor("Background", 0UI)
            End Get
            Set(value As UInt32)
                SetColor("Background", value)
            End Set
        End Property
        ''' <summary>Model space crosshairs: white by default.</summary>
        Public Property ModelCrosshairColor As UInt32
            Get
                Return GetColor("XhairPickboxEtc", &HFFFFFFUI)
            End Get
            Set(value As UInt32)
                SetColor("XhairPickboxEtc", value)
            End Set
        End Property
        ''' <summary>Layout background: white by default.</summary>
        Public Property GraphicsWinLayoutBackgrndColor As UInt32
            Get
                Return GetColor("Layout background", &HFFFFFFUI)
            End Get
            Set(value As UInt32)
                SetColor("Layout background", value)
            End Set
        End Property
        ''' <summary>Layout crosshairs: black by default.</summary>
        Public Property LayoutCrosshairColor As UInt32
            Get
                Return GetColor("LayoutXhairPickboxEtc", 0UI)
            End Get
            Set(value As UInt32)
                SetColor("LayoutXhairPickboxEtc", value)
            End Set
        End Property
    End Class

    Public Class AcadPreferencesProfiles
        Friend Sub New()
        End Sub
        Public Property ActiveProfile As String
            Get
                Return Application.Profile
            End Get
            Set(value As String)
                Application.Profile = value
            End Set
        End Property
    End Class

    ' ---------------- the current view ----------------

    ''' <summary>
    ''' The view of a document's current viewport: the Model tab and paper space show the editor's current view
    ''' (VIEWCTR/VIEWSIZE follow it), a floating viewport (CVPORT 2 or more in a layout) its own view centre and
    ''' height. Zooms keep the views before them for ZoomPrevious.
    ''' </summary>
    Friend Class DocumentView
        Private ReadOnly Doc As Document
        Private ReadOnly Previous As New List(Of Tuple(Of Point3d, Double))
        Private Const MaxPrevious As Integer = 10
        Friend Sub New(doc As Document)
            Me.Doc = doc
        End Sub

        ''' <summary>
        ''' The viewports of the current layout with their numbers, numbered as the editor numbers them: a viewport's
        ''' own number when it has one, else the next free one; the first (paper space's own) is 1.
        ''' </summary>
        Private Function NumberedViewports() As List(Of KeyValuePair(Of Integer, Viewport))
            Dim res As New List(Of KeyValuePair(Of Integer, Viewport))
            Dim n = 1
            For Each id In DirectCast(Doc.Database.CurrentSpaceId.Obj, BlockTableRecord)
                Dim vp = TryCast(id.Obj, Viewport)
                If vp Is Nothing Then Continue For
                Dim num = If(vp.Number > 0, vp.Number, n)
                res.Add(New KeyValuePair(Of Integer, Viewport)(num, vp))
                n = Math.Max(n, num) + 1
            Next
            Return res
        End Function

        ''' <summary>The floating viewport of the current layout whose number is CVPORT, if model space is active in one.</summary>
        Friend Function CurrentFloatingViewport() As Viewport
            If Doc.Database.TileMode Then Return Nothing
            Dim cv = Convert.ToInt32(Application.GetSystemVariable("CVPORT"))
            If cv < 2 Then Return Nothing
            Return NumberedViewports().Where(Function(kv) kv.Key = cv).Select(Function(kv) kv.Value).FirstOrDefault()
        End Function

        ''' <summary>Makes a floating viewport of the current layout current, model space active in it (VPACTIVE).</summary>
        Friend Sub Activate(vpId As ObjectId)
            If Doc.Database.TileMode Then Throw New COMException("Invalid in model space (TILEMODE = 1)", ComSupport.E_FAIL)
            If vpId.IsNull OrElse vpId.IsErased OrElse Not TypeOf vpId.Obj Is Viewport Then Throw New COMException("Not a viewport", ComSupport.E_INVALIDARG)
            Dim found = NumberedViewports().Where(Function(kv) kv.Value Is vpId.Obj).ToList()
            If found.Count = 0 Then Throw New COMException("The viewport is not in the current layout", ComSupport.E_INVALIDARG)
            If found(0).Key < 2 Then Throw New COMException("Paper space's own viewport cannot be made active", ComSupport.E_INVALIDARG)
            Application.SetSystemVariable("CVPORT", CShort(found(0).Key))
        End Sub

        Private Function UcsMatrix() As Matrix3d
            Dim db = Doc.Database
            Dim org = If(db.TileMode, db.Ucsorg, db.Pucsorg)
            Dim x = If(db.TileMode, db.Ucsxdir, db.Pucsxdir)
            Dim y = If(db.TileMode, db.Ucsydir, db.Pucsydir)
            Return Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis, org, x, y, x.CrossProduct(y))
        End Function

        ''' <summary>Centre (WCS), height and width/height ratio of the current view.</summary>
        Private Function Current(ByRef center As Point3d, ByRef height As Double) As Double
            Dim vp = CurrentFloatingViewport()
            If vp IsNot Nothing Then
                center = New Point3d(vp.ViewCenter.X + vp.ViewTarget.X, vp.ViewCenter.Y + vp.ViewTarget.Y, vp.ViewTarget.Z)
                height = vp.ViewHeight
                Return If(vp.Height > 0, vp.Width / vp.Height, 1.0)
            End If
            Dim v = Doc.Editor.GetCurrentView()
            center = New Point3d(v.CenterPoint.X + v.Target.X, v.CenterPoint.Y + v.Target.Y, v.Target.Z)
            height = v.Height
            Return If(v.Height > 0 AndAlso v.Width > 0, v.Width / v.Height, 1.5)
        End Function

        ''' <summary>Sets the current view: a floating viewport's own, else the editor's (and VIEWCTR/VIEWSIZE with it).</summary>
        Private Sub SetView(center As Point3d, height As Double, Optional remember As Boolean = True)
            If height <= 0 OrElse Double.IsNaN(height) OrElse Double.IsInfinity(height) Then Return
            If remember Then
                Dim c As Point3d, h As Double
                Current(c, h)
                Previous.Add(Tuple.Create(c, h))
                If Previous.Count > MaxPrevious Then Previous.RemoveAt(0)
            End If
            Dim vp = CurrentFloatingViewport()
            If vp IsNot Nothing Then
                Dim db = Doc.Database
                Using tr = db.TransactionManager.StartTransaction()
                    Dim w = DirectCast(tr.GetObject(vp.ObjectId, OpenMode.ForWrite, False, True), Viewport)
                    w.ViewCenter = New Point2d(center.X - w.ViewTarget.X, center.Y - w.ViewTarget.Y)
                    w.ViewHeight = height
                    tr.Commit()
                End Using
            Else
                Dim v = Doc.Editor.GetCurrentView()
                Dim aspect = If(v.Height > 0 AndAlso v.Width > 0, v.Width / v.Height, 1.5)
                v.CenterPoint = New Point2d(center.X - v.Target.X, center.Y - v.Target.Y)
                v.Height = height
                v.Width = height * aspect
                Doc.Editor.SetCurrentView(v)
                Application.SetCurrentView(center.TransformBy(UcsMatrix().Inverse()), height)
            End If
        End Sub

        ''' <summary>Shows the window (WCS corners) whole in the current view.</summary>
        Friend Sub ZoomWindow(p1 As Point3d, p2 As Point3d, Optional remember As Boolean = True)
            Dim c As Point3d, h As Double
            Dim aspect = Current(c, h)
            Dim w = Math.Abs(p2.X - p1.X), hh = Math.Abs(p2.Y - p1.Y)
            Dim height = Math.Max(hh, w / aspect)
            If height <= 0 Then height = h
            SetView(New Point3d((p1.X + p2.X) / 2, (p1.Y + p2.Y) / 2, (p1.Z + p2.Z) / 2), height, remember)
        End Sub

        ''' <summary>The space the current view shows: model space on the Model tab or in a floating viewport, else the layout.</summary>
        Private Function ShownSpace() As BlockTableRecord
            Dim db = Doc.Database
            If db.TileMode OrElse CurrentFloatingViewport() IsNot Nothing Then
                Return DirectCast(DirectCast(db.BlockTableId.Obj, BlockTable)(BlockTableRecord.ModelSpace).Obj, BlockTableRecord)
            End If
            Return DirectCast(db.CurrentSpaceId.Obj, BlockTableRecord)
        End Function

        Private Function Extents(ByRef ext As Extents3d) As Boolean
            Dim found = False
            For Each id In ShownSpace().EntityIds
                If id.IsErased Then Continue For
                Dim e = DirectCast(id.Obj, Entity)
                If Not e.Visible Then Continue For
                ' A layout's own paper-space viewport (number 1) is its sheet, not an object drawn on it.
                If TypeOf e Is Viewport AndAlso DirectCast(e, Viewport).Number = 1 Then Continue For
                Dim b = e.Bounds
                If Not b.HasValue Then Continue For
                If found Then ext.AddExtents(b.Value) Else ext = b.Value : found = True
            Next
            Return found
        End Function

        Private Function Limits() As Extents3d
            Dim db = Doc.Database
            Dim space = ShownSpace()
            If Not space.IsLayout OrElse space.Name.Equals(BlockTableRecord.ModelSpace, StringComparison.OrdinalIgnoreCase) Then
                Return New Extents3d(New Point3d(db.Limmin.X, db.Limmin.Y, 0), New Point3d(db.Limmax.X, db.Limmax.Y, 0))
            End If
            ' A layout's limits are its sheet of paper, turned with the plot rotation.
            Dim lay = DirectCast(space.LayoutId.Obj, Layout)
            Dim size = lay.PlotPaperSize
            Dim turned = lay.PlotRotation = PlotRotation.Degrees090 OrElse lay.PlotRotation = PlotRotation.Degrees270
            Return New Extents3d(Point3d.Origin, If(turned, New Point3d(size.Y, size.X, 0), New Point3d(size.X, size.Y, 0)))
        End Function

        Friend Sub ZoomExtents()
            Dim ext As Extents3d
            If Not Extents(ext) Then ext = Limits()
            ZoomWindow(ext.MinPoint, ext.MaxPoint)
        End Sub

        Friend Sub ZoomAll()
            Dim ext As Extents3d
            Dim lim = Limits()
            If Extents(ext) Then ext.AddExtents(lim) Else ext = lim
            ZoomWindow(ext.MinPoint, ext.MaxPoint)
        End Sub

        Friend Sub ZoomPrevious()
            If Previous.Count = 0 Then Return
            Dim v = Previous(Previous.Count - 1)
            Previous.RemoveAt(Previous.Count - 1)
            SetView(v.Item1, v.Item2, False)
        End Sub

        ''' <summary>
        ''' Zooms by a scale about the current centre: relative to the current view, absolute (relative to the
        ''' drawing limits) or relative to paper space units (a floating viewport's scale; absolute elsewhere).
        ''' </summary>
        Friend Sub ZoomScaled(scale As Double, type As AcZoomScaleType)
            If scale <= 0 Then Throw New COMException("Invalid scale", ComSupport.E_INVALIDARG)
            Dim c As Point3d, h As Double
            Current(c, h)
            Dim vp = CurrentFloatingViewport()
            Select Case type
                Case AcZoomScaleType.acZoomScaledRelative
                    SetView(c, h / scale)
                Case AcZoomScaleType.acZoomScaledRelativePSpace
                    If vp IsNot Nothing Then
                        SetView(c, vp.Height / scale)
                    Else
                        ZoomScaled(scale, AcZoomScaleType.acZoomScaledAbsolute)
                    End If
                Case Else
                    Dim lim = Limits()
                    SetView(c, (lim.MaxPoint.Y - lim.MinPoint.Y) / scale)
            End Select
        End Sub
    End Class

End Namespace
