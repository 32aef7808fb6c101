' Stand-in for AutoCAD's COM interface (Autodesk.AutoCAD.Interop.Common): plain classes of the stand-in, there is no COM here.
' Named page setups (PlotConfigurations: the PlotSettings of the drawing's ACAD_PLOTSETTINGS dictionary, set through
' the PlotSettingsValidator), the ObjectDBX document that reads a drawing file without opening it, and the COM enums.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.Interop.Common

    ''' <summary>The drawing's named page setups, in the order they were made.</summary>
    Public Class AcadPlotConfigurations
        Implements IEnumerable
        Private ReadOnly Db As Database
        Friend Sub New(db As Database)
            Me.Db = db
        End Sub
        Private ReadOnly Property Dict As DBDictionary
            Get
                Return DirectCast(Db.PlotSettingsDictionaryId.Obj, DBDictionary)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return Dict.Count
            End Get
        End Property
        ''' <summary>By position (from 0) or by name.</summary>
        Default Public ReadOnly Property Item(Index As Object) As AcadPlotConfiguration
            Get
                Dim entries = Dict.ToList()
                If TypeOf Index Is String Then
                    For Each e In entries
                        If String.Equals(e.Key, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return New AcadPlotConfiguration(e.Value)
                    Next
                    Throw New COMException("Key not found", ComSupport.E_INVALIDARG)
                End If
                Dim i = Convert.ToInt32(Index)
                If i < 0 OrElse i >= entries.Count Then Throw New COMException("Index out of range", ComSupport.E_INVALIDARG)
                Return New AcadPlotConfiguration(entries(i).Value)
            End Get
        End Property
        ''' <summary>A new page setup with the default settings; a name already used gives that page setup.</summary>
        Public Function Add(Name As String, Optional ModelType As Object = Nothing) As AcadPlotConfiguration
            If String.IsNullOrEmpty(Name) Then Throw New COMException("Invalid input", ComSupport.E_INVALIDARG)
            If Dict.Contains(Name) Then Return New AcadPlotConfiguration(Dict.GetAt(Name))
            Try
                Using tr = Db.TransactionManager.StartTransaction()
                    Dim d = DirectCast(tr.GetObject(Db.PlotSettingsDictionaryId, OpenMode.ForWrite), DBDictionary)
                    Dim ps As New PlotSettings(ModelType IsNot Nothing AndAlso Convert.ToBoolean(ModelType))
                    ps.PlotSettingsName = Name
                    d.SetAt(Name, ps)
                    tr.AddNewlyCreatedDBObject(ps, True)
                    tr.Commit()
                    Return New AcadPlotConfiguration(ps.ObjectId)
                End Using
            Catch ex As Runtime.Exception
                Throw ComSupport.ComError(ex)
            End Try
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Dict.Select(Function(e) New AcadPlotConfiguration(e.Value)).ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>One named page setup; each property set is its own change of the drawing.</summary>
    Public Class AcadPlotConfiguration
        Inherits AcadObject
        Friend Sub New(id As ObjectId)
            MyBase.New(id)
        End Sub
        Private ReadOnly Property Ps As PlotSettings
            Get
                Return DirectCast(Id.Obj, PlotSettings)
            End Get
        End Property
        Private Shared ReadOnly Property Validator As PlotSettingsValidator
            Get
                Return PlotSettingsValidator.Current
            End Get
        End Property
        Private Sub Change(work As Action(Of PlotSettings))
            ComSupport.Edit(Of PlotSettings)(Id, work)
        End Sub

        ''' <summary>The page setup's name; setting it renames the page setup.</summary>
        Public Property Name As String
            Get
                Return Ps.PlotSettingsName
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then Throw New COMException("Invalid input", ComSupport.E_INVALIDARG)
                Dim oldName = Ps.PlotSettingsName
                If String.Equals(oldName, value, StringComparison.Ordinal) Then Return
                Dim dictId = Ps.OwnerId
                If Not String.Equals(oldName, value, StringComparison.OrdinalIgnoreCase) AndAlso DirectCast(dictId.Obj, DBDictionary).Contains(value) Then
                    Throw New COMException("Duplicate record name " & value, ComSupport.E_INVALIDARG)
                End If
                Try
                    Using tr = Id.Database.TransactionManager.StartTransaction()
                        Dim d = DirectCast(tr.GetObject(dictId, OpenMode.ForWrite), DBDictionary)
                        Dim p = DirectCast(tr.GetObject(Id, OpenMode.ForWrite), PlotSettings)
                        d.SetName(oldName, value)
                        p.PlotSettingsName = value
                        tr.Commit()
                    End Using
                Catch ex As Runtime.Exception
                    Throw ComSupport.ComError(ex)
                End Try
            End Set
        End Property
        ''' <summary>The plotter (one of the stand-in's devices).</summary>
        Public Property ConfigName As String
            Get
                Return Ps.PlotConfigurationName
            End Get
            Set(value As String)
                Change(Sub(p) Validator.SetPlotConfigurationName(p, value, Nothing))
            End Set
        End Property
        ''' <summary>The paper, by its canonical name; it must be one the plotter has.</summary>
        Public Property CanonicalMediaName As String
            Get
                Return Ps.CanonicalMediaName
            End Get
            Set(value As String)
                Change(Sub(p) Validator.SetCanonicalMediaName(p, value))
            End Set
        End Property
        ''' <summary>The plot offset as a COM array of two doubles (x, y).</summary>
        Public Property PlotOrigin As Object
            Get
                Return New Double() {Ps.PlotOrigin.X, Ps.PlotOrigin.Y}
            End Get
            Set(value As Object)
                Dim pt = ComSupport.ToPoint3d(value)
                Change(Sub(p) Validator.SetPlotOrigin(p, New Point2d(pt.X, pt.Y)))
            End Set
        End Property
        Public Property PlotRotation As AcPlotRotation
            Get
                Return CType(Ps.PlotRotation, AcPlotRotation)
            End Get
            Set(value As AcPlotRotation)
                Change(Sub(p) Validator.SetPlotRotation(p, CType(value, DatabaseServices.PlotRotation)))
            End Set
        End Property
        Public Property PlotType As AcPlotType
            Get
                Return CType(Ps.PlotType, AcPlotType)
            End Get
            Set(value As AcPlotType)
                Change(Sub(p) Validator.SetPlotType(p, CType(value, DatabaseServices.PlotType)))
            End Set
        End Property
        Public Property CenterPlot As Boolean
            Get
                Return Ps.PlotCentered
            End Get
            Set(value As Boolean)
                Change(Sub(p) Validator.SetPlotCentered(p, value))
            End Set
        End Property
        Public Property PlotWithPlotStyles As Boolean
            Get
                Return Ps.PlotPlotStyles
            End Get
            Set(value As Boolean)
                Change(Sub(p) p.PlotPlotStyles = value)
            End Set
        End Property
        Public Property ShowPlotStyles As Boolean
            Get
                Return Ps.ShowPlotStyles
            End Get
            Set(value As Boolean)
                Change(Sub(p) p.ShowPlotStyles = value)
            End Set
        End Property
        ''' <summary>The plot style table (a .ctb/.stb file name).</summary>
        Public Property StyleSheet As String
            Get
                Return Ps.CurrentStyleSheet
            End Get
            Set(value As String)
                Change(Sub(p) Validator.SetCurrentStyleSheet(p, value))
            End Set
        End Property
        Public Property PaperUnits As AcPlotPaperUnits
            Get
                Return CType(Ps.PlotPaperUnits, AcPlotPaperUnits)
            End Get
            Set(value As AcPlotPaperUnits)
                Change(Sub(p) Validator.SetPlotPaperUnits(p, CType(value, PlotPaperUnit)))
            End Set
        End Property
        Public Property PlotHidden As Boolean
            Get
                Return Ps.PlotHidden
            End Get
            Set(value As Boolean)
                Change(Sub(p) p.PlotHidden = value)
            End Set
        End Property
        Public Property PlotViewportBorders As Boolean
            Get
                Return Ps.PlotViewportBorders
            End Get
            Set(value As Boolean)
                Change(Sub(p) p.PlotViewportBorders = value)
            End Set
        End Property
        ''' <summary>Plots paper space last (the viewports first).</summary>
        Public Property PlotViewportsFirst As Boolean
            Get
                Return Ps.DrawViewportsFirst
            End Get
            Set(value As Boolean)
                Change(Sub(p) p.DrawViewportsFirst = value)
            End Set
        End Property
        Public Property PlotWithLineweights As Boolean
            Get
                Return Ps.PrintLineweights
            End Get
            Set(value As Boolean)
                Change(Sub(p) p.PrintLineweights = value)
            End Set
        End Property
        Public Property ScaleLineweights As Boolean
            Get
                Return Ps.ScaleLineweights
            End Get
            Set(value As Boolean)
                Change(Sub(p) p.ScaleLineweights = value)
            End Set
        End Property
        ''' <summary>The standard scale; setting one makes the page setup use it (SetCustomScale switches to a custom one).</summary>
        Public Property StandardScale As AcPlotScale
            Get
                Return CType(Ps.StdScaleType, AcPlotScale)
            End Get
            Set(value As AcPlotScale)
                Change(Sub(p)
                           Validator.SetUseStandardScale(p, True)
                           Validator.SetStdScaleType(p, CType(value, StdScaleType))
                       End Sub)
            End Set
        End Property
        Public Sub SetCustomScale(Numerator As Double, Denominator As Double)
            If Numerator <= 0 OrElse Denominator <= 0 Then Throw New COMException("Invalid input", ComSupport.E_INVALIDARG)
            Change(Sub(p) Validator.SetCustomPrintScale(p, New CustomScale(Numerator, Denominator)))
        End Sub
        Public Sub GetCustomScale(ByRef Numerator As Double, ByRef Denominator As Double)
            Numerator = Ps.CustomPrintScale.Numerator
            Denominator = Ps.CustomPrintScale.Denominator
        End Sub
    End Class

    ''' <summary>
    ''' A drawing file read without opening it in the editor (ObjectDBX), got through
    ''' AcadApplication.GetInterfaceObject("ObjectDBX.AxDbDocument.18").
    ''' </summary>
    Public Class AxDbDocument
        Private _db As Database
        Private _name As String = ""
        ''' <summary>
        ''' Password is ignored, and the file is always read with an empty password, so a
        ''' password-protected drawing does not open here as it would through AutoCAD's ObjectDBX
        ''' document.
        ''' </summary>
        Public Sub Open(FileName As String, Optional Password As Object = Nothing)
            Dim file = Application.FindSupportFile(FileName)
            If file Is Nothing Then Throw New COMException("File not found: " & FileName, ComSupport.E_FAIL)
            Dim db As New Database(True, True)
            Try
                db.ReadDwgFile(file, FileShare.Read, True, "")
            Catch ex As Runtime.Exception
                Throw ComSupport.ComError(ex)
            End Try
            _db = db
            _name = file
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property
        Public ReadOnly Property PlotConfigurations As AcadPlotConfigurations
            Get
                If _db Is Nothing Then Throw New COMException("No drawing is open", ComSupport.E_FAIL)
                Return New AcadPlotConfigurations(_db)
            End Get
        End Property
    End Class

    Public Enum AcPlotRotation
        ac0degrees = 0
        ac90degrees = 1
        ac180degrees = 2
        ac270degrees = 3
    End Enum

    Public Enum AcPlotType
        acDisplay = 0
        acExtents = 1
        acLimits = 2
        acView = 3
        acWindow = 4
        acLayout = 5
    End Enum

    Public Enum AcPlotPaperUnits
        acInches = 0
        acMillimeters = 1
        acPixels = 2
    End Enum

    Public Enum AcPlotScale
        acScaleToFit = 0
        ac1_128in_1ft = 1
        ac1_64in_1ft = 2
        ac1_32in_1ft = 3
        ac1_16in_1ft = 4
        ac3_32in_1ft = 5
        ac1_8in_1ft = 6
        ac3_16in_1ft = 7
        ac1_4in_1ft = 8
        ac3_8in_1ft = 9
        ac1_2in_1ft = 10
        ac3_4in_1ft = 11
        ac1in_1ft = 12
        ac3in_1ft = 13
        ac6in_1ft = 14
        ac1ft_1ft = 15
        ac1_1 = 16
        ac1_2 = 17
        ac1_4 = 18
        ac1_8 = 19
        ac1_10 = 20
        ac1_16 = 21
        ac1_20 = 22
        ac1_30 = 23
        ac1_40 = 24
        ac1_50 = 25
        ac1_100 = 26
        ac2_1 = 27
        ac4_1 = 28
        ac8_1 = 29
        ac10_1 = 30
        ac100_1 = 31
        ac1000_1 = 32
    End Enum

    Public Enum AcZoomScaleType
        acZoomScaledAbsolute = 0
        acZoomScaledRelative = 1
        acZoomScaledRelativePSpace = 2
    End Enum

End Namespace
