Imports System.Collections
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports IxveNia.SolneviaEditorInput

''' <summary>
''' The host's COM side (AcadApplication and its active AcadDocument) for Tools, PlotTools, Xdata and
''' MLeaderJig. Callers create one with Using for a single call, so no COM wrapper is held between calls:
''' Dispose lets go of the application and document references.
''' Errors of the COM side come back as COMException; a bad ObjectId is an AutoCAD runtime exception.
''' </summary>
Public Class ComTools
    Implements IDisposable

    Private m_App As AcadApplication
    Private m_Doc As AcadDocument
    Private disposedValue As Boolean

    Public Sub New()
        m_App = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, AcadApplication)
        ' Nothing while no drawing is open: the host members still work, the drawing members do not.
        m_Doc = m_App.ActiveDocument
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                m_Doc = Nothing
                m_App = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#Region "Objects of the drawing"

    ''' <summary>
    ''' The COM object of an entity or other object of the active drawing. A null or erased id throws an
    ''' AutoCAD runtime exception, which the callers report.
    ''' </summary>
    Private Function GetAcadObject(ByVal Oid As ObjectId) As AcadObject
        If Oid.IsNull Then Throw New Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.NullObjectId)
        If Oid.IsErased Then Throw New Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.WasErased)
        Return m_Doc.ObjectIdToObject(Oid.OldIdPtr.ToInt64())
    End Function

    ''' <summary>
    ''' The ObjectId of a COM object of the active drawing, found through its handle.
    ''' </summary>
    Private Function GetObjectId(ByVal AcadObj As AcadObject) As ObjectId
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim hnd As New Handle(Convert.ToInt64(AcadObj.Handle, 16))
        Return db.GetObjectId(False, hnd, 0)
    End Function

    ''' <summary>
    ''' The id of the multileader style of that name, or ObjectId.Null when there is none. Tools.getMLeaderStyle
    ''' does the work on the managed side.
    ''' </summary>
    Public Function GetMLeaderStyleoId(ByVal MLeaderStyleName As String) As ObjectId
        Return Tools.getMLeaderStyle(MLeaderStyleName)
    End Function

    ''' <summary>
    ''' Rectangular array of the entity: rows along Y, columns along X, levels along Z; the entity itself is the
    ''' first element.
    ''' </summary>
    Public Sub ArrayRect(ByVal Oid As ObjectId, ByVal NumberOfRows As Integer, ByVal NumberOfColumns As Integer, ByVal NumberOfLevels As Integer, ByVal DistBetweenRows As Double, ByVal DistBetweenCols As Double, ByVal DistBetweenLevels As Double)
        Dim ent As AcadEntity = GetAcadObject(Oid)
        ent.ArrayRectangular(NumberOfRows, NumberOfColumns, NumberOfLevels, DistBetweenRows, DistBetweenCols, DistBetweenLevels)
    End Sub

    ''' <summary>
    ''' Polar array of the entity round CenterPoint. NumberOfObjects counts the entity itself; AngleToFill is in
    ''' radians, counterclockwise when positive.
    ''' </summary>
    Public Sub ArrayPolar(ByVal Oid As ObjectId, ByVal NumberOfObjects As Integer, ByVal AngleToFill As Double, ByVal CenterPoint As Point3d)
        Dim ent As AcadEntity = GetAcadObject(Oid)
        Dim cen() As Double = {CenterPoint.X, CenterPoint.Y, CenterPoint.Z}
        ent.ArrayPolar(NumberOfObjects, AngleToFill, cen)
    End Sub

    ''' <summary>
    ''' Redraws the entity. The caller may hold it open for write in its own transaction.
    ''' </summary>
    Public Sub UpDateEnt(ByVal Oid As ObjectId)
        Dim ent As AcadEntity = GetAcadObject(Oid)
        ent.Update()
    End Sub

    ''' <summary>
    ''' Inserts a block into model space. Name is a block of the drawing or a drawing file (full path); an empty
    ''' layer name keeps the current layer. Returns the id of the new block reference.
    ''' </summary>
    Public Function InsertMS(ByVal Pnt As Point3d, ByVal Name As String, ByVal LayerName As String, ByVal XScale As Double, ByVal YScale As Double, ByVal ZScale As Double, ByVal Rotation As Double) As ObjectId
        Return InsertBlock(m_Doc.ModelSpace, Pnt, Name, LayerName, XScale, YScale, ZScale, Rotation)
    End Function

    ''' <summary>
    ''' Inserts a block into the paper space of the current layout. Same arguments as InsertMS.
    ''' </summary>
    Public Function InsertPS(ByVal Pnt As Point3d, ByVal Name As String, ByVal LayerName As String, ByVal XScale As Double, ByVal YScale As Double, ByVal ZScale As Double, ByVal Rotation As Double) As ObjectId
        Return InsertBlock(m_Doc.PaperSpace, Pnt, Name, LayerName, XScale, YScale, ZScale, Rotation)
    End Function

    Private Function InsertBlock(ByVal Space As AcadBlock, ByVal Pnt As Point3d, ByVal Name As String, ByVal LayerName As String, ByVal XScale As Double, ByVal YScale As Double, ByVal ZScale As Double, ByVal Rotation As Double) As ObjectId
        Dim insPnt() As Double = {Pnt.X, Pnt.Y, Pnt.Z}
        Dim blkRef As AcadBlockReference = Space.InsertBlock(insPnt, Name, XScale, YScale, ZScale, Rotation)
        If LayerName <> String.Empty Then
            ' A layer the drawing does not have yet is made first (colour 7), so the reference can go on it.
            Tools.GetLayer(LayerName, 7)
            blkRef.Layer = LayerName
        End If
        Return GetObjectId(blkRef)
    End Function

    ''' <summary>
    ''' Makes the floating viewport current with model space active in it (VPACTIVE). The drawing must be on a
    ''' layout and the viewport one of its own.
    ''' </summary>
    Public Sub ActivePViewport(ByVal ViewPortOid As ObjectId)
        Dim vp As AcadPViewport = TryCast(GetAcadObject(ViewPortOid), AcadPViewport)
        If vp Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.WrongObjectType)
        m_Doc.ActivePViewport = vp
    End Sub

#End Region

#Region "Page setups (PlotConfigurations) by name"

    ''' <summary>
    ''' The page setup of that name, or Nothing when the drawing has none of that name.
    ''' </summary>
    Private Function FindPlotConfiguration(ByVal PageSetupName As String) As AcadPlotConfiguration
        For Each pc As AcadPlotConfiguration In m_Doc.PlotConfigurations
            If String.Compare(pc.Name, PageSetupName, True) = 0 Then Return pc
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The page setup of that name; it is made (with the default settings) the first time one is set.
    ''' </summary>
    Private Function GetPlotConfiguration(ByVal PageSetupName As String) As AcadPlotConfiguration
        Dim pc As AcadPlotConfiguration = FindPlotConfiguration(PageSetupName)
        If pc Is Nothing Then pc = m_Doc.PlotConfigurations.Add(PageSetupName)
        Return pc
    End Function

    ''' <summary>
    ''' The name of the page setup ("" when there is none of that name). Setting it renames the page setup, or
    ''' makes one of the new name when there is none yet.
    ''' </summary>
    Default Public Property Item(ByVal PageSetupName As String) As String
        Get
            Dim pc As AcadPlotConfiguration = FindPlotConfiguration(PageSetupName)
            If pc Is Nothing Then Return ""
            Return pc.Name
        End Get
        Set(ByVal value As String)
            Dim pc As AcadPlotConfiguration = FindPlotConfiguration(PageSetupName)
            If pc Is Nothing Then
                m_Doc.PlotConfigurations.Add(value)
            Else
                pc.Name = value
            End If
        End Set
    End Property

    ' The getters below give the default value when the drawing has no page setup of that name; the setters
    ' make the page setup first.

    Public Property PltConfg_ConfigName(ByVal PageSetupName As String) As String
        Get
            Dim pc As AcadPlotConfiguration = FindPlotConfiguration(PageSetupName)
            If pc Is Nothing Then Return ""
            Return pc.ConfigName
        End Get
        Set(ByVal value As String)
            GetPlotConfiguration(PageSetupName).ConfigName = value
        End Set
    End Property

    Public Property PltConfg_CanonicalMediaName(ByVal PageSetupName As String) As String
        Get
            Dim pc As AcadPlotConfiguration = FindPlotConfiguration(PageSetupName)
            If pc Is Nothing Then Return ""
            Return pc.CanonicalMediaName
        End Get
        Set(ByVal value As String)
            GetPlotConfiguration(PageSetupName).CanonicalMediaName = value
        End Set
    End Property

    ''' <summary>
    ''' The plot offset as {x, y}. Only the first two elements of a set value are used.
    ''' </summary>
    Public Property PltConfg_PlotOrigin(ByVal PageSetupName As String) As Double()
        Get
            Dim pc As AcadPlotConfiguration = FindPlotConfiguration(PageSetupName)
            If pc Is Nothing Then Return New Double() {0.0, 0.0}
            Return pc.PlotOrigin
        End Get
        Set(ByVal value As Double())
            GetPlotConfiguration(PageSetupName).PlotOrigin = value
        End Set
    End Property

    ' PlotRotation, PlotType and PlotPaperUnit have the same values as the COM AcPlotRotation, AcPlotType and
    ' AcPlotPaperUnits.

    Public Property PltConfg_PlotRotation(ByVal PageSetupName As String) As PlotRotation
        Get
            Dim pc As AcadPlotConfiguration = FindPlotConfiguration(PageSetupName)
            If pc Is Nothing Then Return PlotRotation.Degrees000
            Return CType(pc.PlotRotation, PlotRotation)
        End Get
        Set(ByVal value As PlotRotation)
            GetPlotConfiguration(PageSetupName).PlotRotation = CType(value, AcPlotRotation)
        End Set
    End Property

    Public Property PltConfg_PlotType(ByVal PageSetupName As String) As PlotType
        Get
            Dim pc As AcadPlotConfiguration = FindPlotConfiguration(PageSetupName)
            If pc Is Nothing Then Return PlotType.Layout
            Return CType(pc.PlotType, PlotType)
        End Get
        Set(ByVal value As PlotType)
            GetPlotConfiguration(PageSetupName).PlotType = CType(value, AcPlotType)
        End Set
    End Property

    Public Property PltConfg_CenterPlot(ByVal PageSetupName As String) As Boolean
        Get
            Dim pc As AcadPlotConfiguration = FindPlotConfiguration(PageSetupName)
            If pc Is Nothing Then Return False
            Return pc.CenterPlot
        End Get
        Set(ByVal value As Boolean)
            GetPlotConfiguration(PageSetupName).CenterPlot = value
        End Set
    End Property

    Public Property PltConfg_PlotWithPlotStyles(ByVal PageSetupName As String) As Boolean
        Get
            Dim pc As AcadPlotConfiguration = FindPlotConfiguration(PageSetupName)
            If pc Is Nothing Then Return False
            Return pc.PlotWithPlotStyles
        End Get
        Set(ByVal value As Boolean)
            GetPlotConfiguration(PageSetupName).PlotWithPlotStyles = value
        End Set
    End Property

    Public Property PltConfg_ShowPlotStyles(ByVal PageSetupName As String) As Boolean
        Get
            Dim pc As AcadPlotConfiguration = FindPlotConfiguration(PageSetupName)
            If pc Is Nothing Then Return False
            Return pc.ShowPlotStyles
        End Get
        Set(ByVal value As Boolean)
            GetPlotConfiguration(PageSetupName).ShowPlotStyles = value
        End Set
    End Property

    Public Property PltConfg_StyleSheet(ByVal PageSetupName As String) As String
        Get
            Dim pc As AcadPlotConfiguration = FindPlotConfiguration(PageSetupName)
            If pc Is Nothing Then Return ""
            Return pc.StyleSheet
        End Get
        Set(ByVal value As String)
            GetPlotConfiguration(PageSetupName).StyleSheet = value
        End Set
    End Property

    Public Property PltConfg_PaperUnits(ByVal PageSetupName As String) As PlotPaperUnit
        Get
            Dim pc As AcadPlotConfiguration = FindPlotConfiguration(PageSetupName)
            If pc Is Nothing Then Return PlotPaperUnit.Millimeters
            Return CType(pc.PaperUnits, PlotPaperUnit)
        End Get
        Set(ByVal value As PlotPaperUnit)
            GetPlotConfiguration(PageSetupName).PaperUnits = CType(value, AcPlotPaperUnits)
        End Set
    End Property

    Public Property PltConfg_PlotHidden(ByVal PageSetupName As String) As Boolean
        Get
            Dim pc As AcadPlotConfiguration = FindPlotConfiguration(PageSetupName)
            If pc Is Nothing Then Return False
            Return pc.PlotHidden
        End Get
        Set(ByVal value As Boolean)
            GetPlotConfiguration(PageSetupName).PlotHidden = value
        End Set
    End Property

    Public Property PltConfg_PlotViewportBorders(ByVal PageSetupName As String) As Boolean
        Get
            Dim pc As AcadPlotConfiguration = FindPlotConfiguration(PageSetupName)
            If pc Is Nothing Then Return False
            Return pc.PlotViewportBorders
        End Get
        Set(ByVal value As Boolean)
            GetPlotConfiguration(PageSetupName).PlotViewportBorders = value
        End Set
    End Property

    Public Property PltConfg_PlotViewportsFirst(ByVal PageSetupName As String) As Boolean
        Get
            Dim pc As AcadPlotConfiguration = FindPlotConfiguration(PageSetupName)
            If pc Is Nothing Then Return True
            Return pc.PlotViewportsFirst
        End Get
        Set(ByVal value As Boolean)
            GetPlotConfiguration(PageSetupName).PlotViewportsFirst = value
        End Set
    End Property

    Public Property PltConfg_PlotWithLineweights(ByVal PageSetupName As String) As Boolean
        Get
            Dim pc As AcadPlotConfiguration = FindPlotConfiguration(PageSetupName)
            If pc Is Nothing Then Return True
            Return pc.PlotWithLineweights
        End Get
        Set(ByVal value As Boolean)
            GetPlotConfiguration(PageSetupName).PlotWithLineweights = value
        End Set
    End Property

    Public Property PltConfg_ScaleLineweights(ByVal PageSetupName As String) As Boolean
        Get
            Dim pc As AcadPlotConfiguration = FindPlotConfiguration(PageSetupName)
            If pc Is Nothing Then Return False
            Return pc.ScaleLineweights
        End Get
        Set(ByVal value As Boolean)
            GetPlotConfiguration(PageSetupName).ScaleLineweights = value
        End Set
    End Property

    ''' <summary>
    ''' The standard scale as the COM AcPlotScale value (0 = scale to fit, 16 = 1:1). Setting it makes the page
    ''' setup use a standard scale; PltConfg_SetCustomScale switches it to a custom one.
    ''' </summary>
    Public Property PltConfg_StandardScale(ByVal PageSetupName As String) As Double
        Get
            Dim pc As AcadPlotConfiguration = FindPlotConfiguration(PageSetupName)
            If pc Is Nothing Then Return CDbl(AcPlotScale.ac1_1)
            Return CDbl(pc.StandardScale)
        End Get
        Set(ByVal value As Double)
            GetPlotConfiguration(PageSetupName).StandardScale = CType(CInt(value), AcPlotScale)
        End Set
    End Property

    Public Sub PltConfg_SetCustomScale(ByVal PageSetupName As String, ByVal Numerator As Double, ByVal Denominator As Double)
        GetPlotConfiguration(PageSetupName).SetCustomScale(Numerator, Denominator)
    End Sub

    ''' <summary>
    ''' The page setups of the active drawing, one ArrayList each; with none, an array of one Nothing element.
    ''' </summary>
    ''' <remarks>
    ''' Items: 0 name, 1 plotter, 2 canonical media name, 3 CenterPlot, 4/5 plot origin X/Y, 6 rotation ("0",
    ''' "90", "180", "270"), 7 plot type as its COM name ("acLayout", "acExtents", ...), 8 PlotWithPlotStyles,
    ''' 9 ShowPlotStyles, 10 style sheet, 11 paper units (0 inches, 1 millimetres), 12 PlotHidden,
    ''' 13 PlotViewportBorders, 14 PlotViewportsFirst, 15 PlotWithLineweights, 16 ScaleLineweights (Booleans:
    ''' True converts to -1), 17 standard scale (0 = scale to fit), 18/19 custom scale numerator/denominator.
    ''' </remarks>
    Public Function GetPageSetup() As ArrayList()
        Dim PageSetups As New List(Of ArrayList)
        For Each pc As AcadPlotConfiguration In m_Doc.PlotConfigurations
            PageSetups.Add(PageSetupItems(pc))
        Next
        ' FrmSetDwg_Layout takes an empty first element to mean there are no page setups.
        If PageSetups.Count = 0 Then Return New ArrayList(0) {}
        Return PageSetups.ToArray()
    End Function

    ''' <summary>
    ''' The page setups of a drawing file (DWG/DXF/DWT), read through ObjectDBX without opening the file in the
    ''' editor. Same items as GetPageSetup; a file without page setups, or one that cannot be read, gives an
    ''' empty array.
    ''' </summary>
    Public Function GetPageSetupDBX(ByVal FileName As String) As ArrayList()
        Dim PageSetups As New List(Of ArrayList)
        Dim dbxDoc As AxDbDocument = Nothing
        Try
            dbxDoc = CType(m_App.GetInterfaceObject("ObjectDBX.AxDbDocument.18"), AxDbDocument)
            dbxDoc.Open(FileName)
            For Each pc As AcadPlotConfiguration In dbxDoc.PlotConfigurations
                PageSetups.Add(PageSetupItems(pc))
            Next
        Catch ex As System.Runtime.InteropServices.COMException
            SolneviaMessage.ErrMessage(ex, "ページ設定を読み込めません: " & FileName)
        Finally
            dbxDoc = Nothing
        End Try
        Return PageSetups.ToArray()
    End Function

    Private Function PageSetupItems(ByVal pc As AcadPlotConfiguration) As ArrayList
        Dim Items As New ArrayList
        Dim Origin() As Double = pc.PlotOrigin
        Dim Numerator As Double, Denominator As Double
        pc.GetCustomScale(Numerator, Denominator)
        Items.Add(pc.Name)                          ' 0
        Items.Add(pc.ConfigName)                    ' 1
        Items.Add(pc.CanonicalMediaName)            ' 2
        Items.Add(pc.CenterPlot)                    ' 3
        Items.Add(Origin(0))                        ' 4
        Items.Add(Origin(1))                        ' 5
        Select Case pc.PlotRotation                 ' 6
            Case AcPlotRotation.ac90degrees : Items.Add("90")
            Case AcPlotRotation.ac180degrees : Items.Add("180")
            Case AcPlotRotation.ac270degrees : Items.Add("270")
            Case Else : Items.Add("0")
        End Select
        Items.Add(pc.PlotType.ToString())           ' 7
        Items.Add(pc.PlotWithPlotStyles)            ' 8
        Items.Add(pc.ShowPlotStyles)                ' 9
        Items.Add(pc.StyleSheet)                    ' 10
        Items.Add(CInt(pc.PaperUnits))              ' 11
        Items.Add(pc.PlotHidden)                    ' 12
        Items.Add(pc.PlotViewportBorders)           ' 13
        Items.Add(pc.PlotViewportsFirst)            ' 14
        Items.Add(pc.PlotWithLineweights)           ' 15
        Items.Add(pc.ScaleLineweights)              ' 16
        Items.Add(CDbl(pc.StandardScale))           ' 17
        Items.Add(Numerator)                        ' 18
        Items.Add(Denominator)                      ' 19
        Return Items
    End Function

#End Region

#Region "View and undo"

    ''' <summary>
    ''' Starts a new line on the command line, for work done outside a command (a status bar click).
    ''' </summary>
    Public Sub UpdateCommandPrompt()
        m_Doc.Utility.Prompt(vbLf)
    End Sub

    Public Sub ZoomWindow(ByVal LowerLeft() As Double, ByVal UpperRight() As Double)
        m_App.ZoomWindow(LowerLeft, UpperRight)
    End Sub
    Public Sub ZoomWindow(ByVal LowerLeft As Point3d, ByVal UpperRight As Point3d)
        Dim p1() As Double = {LowerLeft.X, LowerLeft.Y, LowerLeft.Z}
        Dim p2() As Double = {UpperRight.X, UpperRight.Y, UpperRight.Z}
        m_App.ZoomWindow(p1, p2)
    End Sub
    Public Sub ZoomWindow(ByVal LowerLeft As Point2d, ByVal UpperRight As Point2d)
        Dim p1() As Double = {LowerLeft.X, LowerLeft.Y, 0.0}
        Dim p2() As Double = {UpperRight.X, UpperRight.Y, 0.0}
        m_App.ZoomWindow(p1, p2)
    End Sub
    Public Sub ZoomAll()
        m_App.ZoomAll()
    End Sub
    Public Sub ZoomExtents()
        m_App.ZoomExtents()
    End Sub
    Public Sub ZoomPrevious()
        m_App.ZoomPrevious()
    End Sub
    ''' <summary>Zoom by a factor of the current view (nX).</summary>
    Public Sub ZoomScaled_Relative(ByVal ZoomScale As Double)
        m_App.ZoomScaled(ZoomScale, AcZoomScaleType.acZoomScaledRelative)
    End Sub
    ''' <summary>Zoom by a factor of the drawing limits (n).</summary>
    Public Sub ZoomScaled_Absolute(ByVal ZoomScale As Double)
        m_App.ZoomScaled(ZoomScale, AcZoomScaleType.acZoomScaledAbsolute)
    End Sub
    ''' <summary>Zoom by a factor of paper space units (nXP), for a floating viewport.</summary>
    Public Sub ZoomScaled_PSpace(ByVal ZoomScale As Double)
        m_App.ZoomScaled(ZoomScale, AcZoomScaleType.acZoomScaledRelativePSpace)
    End Sub

    Public Sub StartUndoMark()
        m_Doc.StartUndoMark()
    End Sub
    Public Sub EndUndoMark()
        m_Doc.EndUndoMark()
    End Sub

#End Region

#Region "Host application"

    Public ReadOnly Property MainHWND() As Integer
        Get
            Return m_App.HWND
        End Get
    End Property
    Public ReadOnly Property AcadCaption() As String
        Get
            Return m_App.Caption
        End Get
    End Property
    ''' <summary>The name of the active profile.</summary>
    Public ReadOnly Property AcadProfile() As String
        Get
            Return m_App.Preferences.Profiles.ActiveProfile
        End Get
    End Property
    Public ReadOnly Property AcadApplicationName() As String
        Get
            Return m_App.Name
        End Get
    End Property
    Public ReadOnly Property AcadVersion() As String
        Get
            Return m_App.Version
        End Get
    End Property
    ''' <summary>The locale of the host (1041 Japanese, 1033 English).</summary>
    Public ReadOnly Property AcadLocaleId() As Integer
        Get
            Return m_App.LocaleId
        End Get
    End Property
    ''' <summary>The install folder.</summary>
    Public ReadOnly Property AcadPath() As String
        Get
            Return m_App.Path
        End Get
    End Property
    Public ReadOnly Property AcadTemplateDwgPath() As String
        Get
            Return m_App.Preferences.Files.TemplateDwgPath
        End Get
    End Property
    ''' <summary>The support file search path, folders separated by ";".</summary>
    Public ReadOnly Property AcadSupportPath() As String
        Get
            Return m_App.Preferences.Files.SupportPath
        End Get
    End Property

    ''' <summary>
    ''' Adds the folder at the end of the support file search path, unless it is there already.
    ''' </summary>
    Public Sub AddAcadSupportPath(ByVal PathName As String)
        If PathName Is Nothing OrElse PathName.Trim() = String.Empty Then Exit Sub
        Dim current As String = m_App.Preferences.Files.SupportPath
        Dim newPath As String = PathName.Trim().TrimEnd("\"c, "/"c)
        For Each s As String In current.Split(";"c)
            If String.Compare(s.Trim().TrimEnd("\"c, "/"c), newPath, True) = 0 Then Exit Sub
        Next
        If current = String.Empty Then
            m_App.Preferences.Files.SupportPath = newPath
        Else
            m_App.Preferences.Files.SupportPath = current & ";" & newPath
        End If
    End Sub

    Public ReadOnly Property AcadPrinterStyleSheetPath() As String
        Get
            Return m_App.Preferences.Files.PrinterStyleSheetPath
        End Get
    End Property
    ''' <summary>The template QNEW uses ("" when none is set).</summary>
    Public ReadOnly Property AcadQNewTemplateFile() As String
        Get
            Return m_App.Preferences.Files.QNewTemplateFile
        End Get
    End Property
    Public Sub SetAcadQNewTemplateFile(ByVal FileName As String)
        m_App.Preferences.Files.QNewTemplateFile = FileName
    End Sub
    Public Sub SetAcadHelpFilePath(ByVal PathName As String)
        m_App.Preferences.Files.HelpFilePath = PathName
    End Sub

    ' Window colours are OLE colours (&H00BBGGRR): 0 black, 16777215 white.

    Public Property ModelBackgrndColor() As UInt32
        Get
            Return m_App.Preferences.Display.GraphicsWinModelBackgrndColor
        End Get
        Set(ByVal value As UInt32)
            m_App.Preferences.Display.GraphicsWinModelBackgrndColor = value
        End Set
    End Property
    Public Property ModelCrosshairColor() As UInt32
        Get
            Return m_App.Preferences.Display.ModelCrosshairColor
        End Get
        Set(ByVal value As UInt32)
            m_App.Preferences.Display.ModelCrosshairColor = value
        End Set
    End Property
    Public Property LayoutBackgrndColor() As UInt32
        Get
            Return m_App.Preferences.Display.GraphicsWinLayoutBackgrndColor
        End Get
        Set(ByVal value As UInt32)
            m_App.Preferences.Display.GraphicsWinLayoutBackgrndColor = value
        End Set
    End Property
    Public Property LayoutCrosshairColor() As UInt32
        Get
            Return m_App.Preferences.Display.LayoutCrosshairColor
        End Get
        Set(ByVal value As UInt32)
            m_App.Preferences.Display.LayoutCrosshairColor = value
        End Set
    End Property

#End Region

#Region "XData"

    ''' <summary>
    ''' Writes extended data under AppName (registered in the drawing first), replacing what the object held under
    ''' that name. Data is one value or an array of values: Doubles are kept as 1040, Shorts as 1070, Integers as
    ''' 1071, Point3d as 1010 and anything else as text (1000).
    ''' </summary>
    Public Function SetXdata(ByVal Oid As ObjectId, ByVal AppName As String, ByVal Data As Object) As Boolean
        Dim obj As AcadObject = GetAcadObject(Oid)
        m_Doc.RegisteredApplications.Add(AppName)
        Dim Values As New List(Of Object)
        If TypeOf Data Is Array Then
            For Each v As Object In CType(Data, Array)
                Values.Add(v)
            Next
        ElseIf Data IsNot Nothing Then
            Values.Add(Data)
        End If
        Dim xType(Values.Count) As Short
        Dim xValue(Values.Count) As Object
        xType(0) = 1001 : xValue(0) = AppName
        For i As Integer = 0 To Values.Count - 1
            Dim v As Object = Values(i)
            If TypeOf v Is Point3d Then
                Dim p As Point3d = CType(v, Point3d)
                xType(i + 1) = 1010
                v = New Double() {p.X, p.Y, p.Z}
            ElseIf TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal Then
                xType(i + 1) = 1040
            ElseIf TypeOf v Is Short OrElse TypeOf v Is Byte OrElse TypeOf v Is Boolean Then
                xType(i + 1) = 1070
                If TypeOf v Is Boolean Then v = CShort(If(CBool(v), 1, 0))
            ElseIf TypeOf v Is Integer OrElse TypeOf v Is Long Then
                xType(i + 1) = 1071
            Else
                xType(i + 1) = 1000
                v = CStr(v)
            End If
            xValue(i + 1) = v
        Next
        obj.SetXData(xType, xValue)
        Return True
    End Function

    ''' <summary>
    ''' Writes extended data given as matching arrays of group codes and values; the first pair is 1001 and the
    ''' application name, which is registered in the drawing first.
    ''' </summary>
    Public Function SetXdata(ByVal Oid As ObjectId, ByVal XDataType As Object, ByVal XDataValue As Object) As Boolean
        Dim obj As AcadObject = GetAcadObject(Oid)
        If TypeOf XDataType Is Array AndAlso TypeOf XDataValue Is Array Then
            Dim types As Array = CType(XDataType, Array)
            Dim values As Array = CType(XDataValue, Array)
            If types.Length > 0 AndAlso values.Length > 0 AndAlso Convert.ToInt32(types.GetValue(types.GetLowerBound(0))) = 1001 Then
                m_Doc.RegisteredApplications.Add(CStr(values.GetValue(values.GetLowerBound(0))))
            End If
        End If
        obj.SetXData(XDataType, XDataValue)
        Return True
    End Function

    ''' <summary>
    ''' The values held under AppName, as text (points as "x,y,z"), without the application name; Nothing when
    ''' there are none.
    ''' </summary>
    Public Function GetXdata(ByVal Oid As ObjectId, ByVal AppName As String) As String()
        Dim obj As AcadObject = GetAcadObject(Oid)
        Dim xType As Object = Nothing, xValue As Object = Nothing
        obj.GetXData(AppName, xType, xValue)
        If xValue Is Nothing Then Return Nothing
        Dim types() As Short = CType(xType, Short())
        Dim values() As Object = CType(xValue, Object())
        Dim result As New List(Of String)
        For i As Integer = 0 To values.Length - 1
            If types(i) = 1001 Then Continue For
            If TypeOf values(i) Is Double() Then
                Dim p() As Double = CType(values(i), Double())
                result.Add(String.Join(",", p.Select(Function(d) d.ToString(Globalization.CultureInfo.InvariantCulture))))
            Else
                result.Add(Convert.ToString(values(i), Globalization.CultureInfo.InvariantCulture))
            End If
        Next
        Return result.ToArray()
    End Function

    ''' <summary>
    ''' The extended data held under AppName ("" for all) as group codes (Short()) and values (Object()); False
    ''' when there is none.
    ''' </summary>
    Public Function GetXdata(ByVal Oid As ObjectId, ByVal AppName As String, ByRef XDataType As Object, ByRef XDataValue As Object) As Boolean
        Dim obj As AcadObject = GetAcadObject(Oid)
        obj.GetXData(AppName, XDataType, XDataValue)
        Return XDataValue IsNot Nothing
    End Function

#End Region

End Class
