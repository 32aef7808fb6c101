' Wraps AutoCAD plot configuration and system variable access in shared helpers that report
' success as a Boolean or fall back to a default value instead of throwing. PlotTools reads
' device, style sheet and media lists from the plot settings validator, using a scratch
' paper-space PlotSettings object where a device must be selected first. To change one plot
' setting, PlotTools opens the layout for write in a transaction on the active document, refreshes
' the validator lists, applies the setting and commits. SysVar reads and writes system variables
' by name through typed properties and routes DIMSTYLE to the drawing's dimension style table. The
' text comparison chosen here makes the DIMSTYLE name test and the style name match ignore case.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Every member is Shared, so the class is used without an instance; page setup reads are handed to
''' ComTools, which is created and disposed on each call.
''' </summary>
Public Class PlotTools

    ''' <summary>Get Stylesheet List</summary>
    Public Shared Function GetStyleSheetList() As System.Collections.Specialized.StringCollection

        Dim col As System.Collections.Specialized.StringCollection = Nothing


        Using plotSettings As PlotSettings = New Autodesk.AutoCAD.DatabaseServices.PlotSettings(False)

            Dim ValidatorObj As PlotSettingsValidator = PlotSettingsValidator.Current

            ' Names come from the validator's lists at call time; nothing is caught here, so a
            ' failure reaches the caller.
            col = ValidatorObj.GetPlotStyleSheetList

        End Using

        Return col

    End Function


    ''' <summary>
    ''' Get plotter list installed in AutoCAD
    ''' </summary>
    Public Shared Function GetPlotDeviceList() As System.Collections.Specialized.StringCollection

        Dim col As System.Collections.Specialized.StringCollection = Nothing


        Using plotSettings As PlotSettings = New Autodesk.AutoCAD.DatabaseServices.PlotSettings(False)

            Dim ValidatorObj As PlotSettingsValidator = PlotSettingsValidator.Current

            ' Names are returned as the validator lists them, ready to pass as DeviceName to
            ' GetMediaNames, GetMediaSize or SetLayoutPlotConfigurationName.
            col = ValidatorObj.GetPlotDeviceList

        End Using

        Return col

    End Function


    ''' <summary>
    ''' Retrieve both the Canonical and Locale versions of the media names. 
    ''' </summary>
    Public Shared Function GetMediaNames(ByVal DeviceName As String, _
                                                   ByRef CanonicalMediaNameList As System.Collections.Specialized.StringCollection, _
                                                   ByRef LocaleMediaNameList As System.Collections.Specialized.StringCollection) _
    As Boolean


        ' Becomes True only after both lists are filled; on the early return the ByRef lists keep
        ' whatever the caller passed in.
        Dim Status As Boolean = False
        ' Locale names are collected here and handed out only on success.
        Dim col As System.Collections.Specialized.StringCollection = New System.Collections.Specialized.StringCollection
        ' A fresh paper-space settings object acts as scratch space: the device is set on it so
        ' the validator can list that device's media, and it is disposed when the block ends, so
        ' no layout in the drawing changes.
        Using plotSettings As PlotSettings = New Autodesk.AutoCAD.DatabaseServices.PlotSettings(False)

            Dim ValidatorObj As PlotSettingsValidator = PlotSettingsValidator.Current

            Try
                ' No media is named, so the device's own media list is read. A rejected device
                ' returns False with no lists.
                ValidatorObj.SetPlotConfigurationName(plotSettings, DeviceName, Nothing)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Return Status
            End Try

            ' Canonical names are the device's internal media identifiers, the form that
            ' GetMediaSize and SetLayoutCanonicalMediaName take.
            CanonicalMediaNameList = ValidatorObj.GetCanonicalMediaNameList(plotSettings)

            ' The lists are parallel: entry i of LocaleMediaNameList is the display name of entry
            ' i of CanonicalMediaNameList. For example, a user who picks the third locale name
            ' maps back to CanonicalMediaNameList(2).
            For Each str As String In CanonicalMediaNameList
                col.Add(ValidatorObj.GetLocaleMediaName(plotSettings, str))
            Next
            LocaleMediaNameList = col

            Status = True


        End Using

        Return Status

    End Function


    ''' <summary>
    ''' Get Media (paper, film) Size by device name and media name
    ''' </summary>
    Public Shared Function GetMediaSize(ByVal DeviceName As String, _
                                        ByVal CanonicalMediaName As String) _
    As Autodesk.AutoCAD.Geometry.Point2d

        ' Starts at the origin and is replaced by the paper size read below.
        Dim pSize As New Autodesk.AutoCAD.Geometry.Point2d
        Using plotSettings As PlotSettings = New Autodesk.AutoCAD.DatabaseServices.PlotSettings(False)

            Dim ValidatorObj As PlotSettingsValidator = PlotSettingsValidator.Current

            ' Errors from an unknown device or media name are not passed on, and the size below is
            ' read either way, so the caller receives whatever paper size the settings hold after
            ' this call.
            Try
                ValidatorObj.SetPlotConfigurationName(plotSettings, DeviceName, CanonicalMediaName)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try

            pSize = plotSettings.PlotPaperSize

        End Using

        Return pSize

    End Function

    ''' <summary>
    ''' Get all page setup from Current drawing
    ''' </summary>
    ''' <remarks>Value(0) : layout name
    ''' Value(1) : layout Tab Order
    ''' Value(2) : layout plotter name
    ''' Value(3) : layout media size paper,film
    ''' Value(4) : layout plot area
    ''' </remarks>
    Public Shared Function GetPageSetup() As System.Collections.ArrayList()
        ' The array of ArrayLists comes straight from ComTools; Using disposes the helper after
        ' the return value is taken, so callers never hold it.
        Using CT As New ComTools
            Return CT.GetPageSetup()
        End Using
    End Function

    ''' <summary>
    ''' Get all Page setup from DWG/DXF/DWT file
    ''' </summary>
    ''' <remarks>Value(0) : layout name
    ''' Value(1) : layout Tab Order
    ''' Value(2) : layout plotter name
    ''' Value(3) : layout media size paper,film
    ''' Value(4) : layout plot area
    ''' </remarks>
    Public Shared Function GetPageSetupDBX(ByVal FileName As String) As System.Collections.ArrayList()
        ' Same value layout as GetPageSetup, but read from the named drawing file rather than the
        ' open drawing; the path is passed on unchanged.
        Using CT As New ComTools
            Return CT.GetPageSetupDBX(FileName)
        End Using
    End Function


    ''' <summary>
    ''' Set Layout's plot device
    ''' </summary>
    Public Shared Function SetLayoutPlotConfigurationName(ByVal LayoutId As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal ConfigName As String, ByVal MediaName As String) As Boolean
        ' Only the active document is used, so LayoutId must belong to its database; with no
        ' document open this line throws before any transaction starts.
        Dim Database As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim TransMan As Autodesk.AutoCAD.DatabaseServices.TransactionManager = Database.TransactionManager
        ' The transaction is started outside Try, so the Finally below always has one to dispose.
        Dim Trans As Transaction = TransMan.StartTransaction

        Dim Status As Boolean = False

        ' Inside Try the layout is opened for write, because the validator changes its plot
        ' settings in place; a bad LayoutId throws an AutoCAD error here and the method returns
        ' False.
        Try

            'Get required Layout
            Dim Layout As Layout = Trans.GetObject(LayoutId, OpenMode.ForWrite)

            Dim ValidatorObj As PlotSettingsValidator = PlotSettingsValidator.Current
            ' Refreshes the validator's device and media lists for this layout, so the name checks
            ' in the next call run against current data.
            ValidatorObj.RefreshLists(Layout)
            ValidatorObj.SetPlotConfigurationName(Layout, ConfigName, MediaName)
            ' Status is set only after the validator accepts the names; an unknown device or media
            ' throws first, which leads to the abort and a False result.
            Status = True
            Trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime errors reach this abort and become False. Any other exception
            ' skips it, but the Finally still disposes the uncommitted transaction, which discards
            ' the change, before the exception reaches the caller.
            Trans.Abort()
        Finally
            Trans.Dispose()
        End Try

        Return Status

    End Function


    ''' <summary>
    ''' Set Layout's paper size
    ''' </summary>
    Public Shared Function SetLayoutCanonicalMediaName(ByVal LayoutId As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal MediaName As String) As Boolean
        Dim Database As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim TransMan As Autodesk.AutoCAD.DatabaseServices.TransactionManager = Database.TransactionManager
        Dim Trans As Transaction = TransMan.StartTransaction

        Dim Status As Boolean = False

        Try

            'Get required Layout
            Dim Layout As Layout = Trans.GetObject(LayoutId, OpenMode.ForWrite)

            Dim ValidatorObj As PlotSettingsValidator = PlotSettingsValidator.Current
            ValidatorObj.RefreshLists(Layout)
            ' The name must be a canonical media name that the layout's current device supports,
            ' such as one returned by GetMediaNames for that device; otherwise the validator
            ' throws and the layout keeps its old paper.
            ValidatorObj.SetCanonicalMediaName(Layout, MediaName)
            Status = True
            Trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Trans.Abort()
        Finally
            Trans.Dispose()
        End Try

        Return Status

    End Function

    ''' <summary>
    ''' Set Layout's plot rotation
    ''' </summary>
    Public Shared Function SetLayoutPlotRotation(ByVal LayoutId As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal PRotation As Autodesk.AutoCAD.DatabaseServices.PlotRotation) As Boolean
        Dim Database As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim TransMan As Autodesk.AutoCAD.DatabaseServices.TransactionManager = Database.TransactionManager
        Dim Trans As Transaction = TransMan.StartTransaction

        Dim Status As Boolean = False

        Try

            'Get required Layout
            Dim Layout As Layout = Trans.GetObject(LayoutId, OpenMode.ForWrite)

            Dim ValidatorObj As PlotSettingsValidator = PlotSettingsValidator.Current
            ValidatorObj.RefreshLists(Layout)
            ' The PlotRotation enum limits the value to the four right-angle orientations; the
            ' setting follows the same transaction pattern as the other setters.
            ValidatorObj.SetPlotRotation(Layout, PRotation)

            Status = True
            Trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Trans.Abort()
        Finally
            Trans.Dispose()
        End Try

        Return Status

    End Function

    ''' <summary>
    ''' Set Layout's stylsheet
    ''' </summary>
    Public Shared Function SetLayoutCurrentStyleSheet(ByVal LayoutId As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal StyleName As String) As Boolean
        Dim Database As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim TransMan As Autodesk.AutoCAD.DatabaseServices.TransactionManager = Database.TransactionManager
        Dim Trans As Transaction = TransMan.StartTransaction

        Dim Status As Boolean = False

        Try

            'Get required Layout
            Dim Layout As Layout = Trans.GetObject(LayoutId, OpenMode.ForWrite)

            Dim ValidatorObj As PlotSettingsValidator = PlotSettingsValidator.Current
            ValidatorObj.RefreshLists(Layout)
            ' The name should be one of the GetStyleSheetList entries; an unlisted name makes the
            ' validator throw, so the method returns False with the layout unchanged.
            ValidatorObj.SetCurrentStyleSheet(Layout, StyleName)

            Status = True
            Trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Trans.Abort()
        Finally
            Trans.Dispose()
        End Try

        Return Status

    End Function


    ''' <summary>
    ''' Set Layout's plot type
    ''' </summary>
    Public Shared Function SetLayoutPlotType(ByVal LayoutId As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal PlotType As Autodesk.AutoCAD.DatabaseServices.PlotType) As Boolean
        Dim Database As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim TransMan As Autodesk.AutoCAD.DatabaseServices.TransactionManager = Database.TransactionManager
        Dim Trans As Transaction = TransMan.StartTransaction

        Dim Status As Boolean = False

        Try

            'Get required Layout
            Dim Layout As Layout = Trans.GetObject(LayoutId, OpenMode.ForWrite)

            Dim ValidatorObj As PlotSettingsValidator = PlotSettingsValidator.Current
            ValidatorObj.RefreshLists(Layout)
            ' Only the plot type changes; the rest of the layout's plot settings stay as they
            ' were.
            ValidatorObj.SetPlotType(Layout, PlotType)

            Status = True
            Trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Trans.Abort()
        Finally
            Trans.Dispose()
        End Try

        Return Status

    End Function

    ''' <summary>
    ''' Set Plot Centered on Paper feature
    ''' </summary>
    Public Shared Function SetLayoutPlotCentered(ByVal LayoutId As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal IsCentered As Boolean) As Boolean
        Dim Database As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim TransMan As Autodesk.AutoCAD.DatabaseServices.TransactionManager = Database.TransactionManager
        Dim Trans As Transaction = TransMan.StartTransaction

        Dim Status As Boolean = False

        Try

            'Get required Layout
            Dim Layout As Layout = Trans.GetObject(LayoutId, OpenMode.ForWrite)

            Dim ValidatorObj As PlotSettingsValidator = PlotSettingsValidator.Current
            ValidatorObj.RefreshLists(Layout)
            ' When centering is on, the plot is placed in the middle of the paper, and the offset
            ' from SetLayoutPlotOrigin applies only when centering is off.
            ValidatorObj.SetPlotCentered(Layout, IsCentered)

            Status = True
            Trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Trans.Abort()
        Finally
            Trans.Dispose()
        End Try

        Return Status

    End Function

    ''' <summary>
    ''' Set Layout's Origin on Plot
    ''' </summary>
    Public Shared Function SetLayoutPlotOrigin(ByVal LayoutId As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal Pnt2D As Autodesk.AutoCAD.Geometry.Point2d) As Boolean
        Dim Database As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim TransMan As Autodesk.AutoCAD.DatabaseServices.TransactionManager = Database.TransactionManager
        Dim Trans As Transaction = TransMan.StartTransaction

        Dim Status As Boolean = False

        Try

            'Get required Layout
            Dim Layout As Layout = Trans.GetObject(LayoutId, OpenMode.ForWrite)

            Dim ValidatorObj As PlotSettingsValidator = PlotSettingsValidator.Current
            ValidatorObj.RefreshLists(Layout)
            ' The Point2d holds the X and Y offset of the plot from the paper's origin.
            ValidatorObj.SetPlotOrigin(Layout, Pnt2D)

            Status = True
            Trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Trans.Abort()
        Finally
            Trans.Dispose()
        End Try

        Return Status

    End Function

    ''' <summary>
    ''' Enable/Disable "Plot with Plot Styles" feature
    ''' </summary>
    Public Shared Function SetLayoutPlotPlotStyles(ByVal LayoutId As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal Value As Boolean) As Boolean
        Dim Database As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim TransMan As Autodesk.AutoCAD.DatabaseServices.TransactionManager = Database.TransactionManager
        Dim Trans As Transaction = TransMan.StartTransaction

        Dim Status As Boolean = False

        Try

            'Get required Layout
            Dim Layout As Layout = Trans.GetObject(LayoutId, OpenMode.ForWrite)

            Dim ValidatorObj As PlotSettingsValidator = PlotSettingsValidator.Current
            ' This flag is a plain Layout property, so it is written directly rather than through
            ' the validator, and no list refresh is needed.
            Layout.PlotPlotStyles = Value

            Status = True
            Trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Trans.Abort()
        Finally
            Trans.Dispose()
        End Try

        Return Status

    End Function

    ''' <summary>
    ''' Enable/Disable "Show Plot Styles" feature
    ''' </summary>
    Public Shared Function SetLayoutShowPlotStyles(ByVal LayoutId As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal Value As Boolean) As Boolean
        Dim Database As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim TransMan As Autodesk.AutoCAD.DatabaseServices.TransactionManager = Database.TransactionManager
        Dim Trans As Transaction = TransMan.StartTransaction

        Dim Status As Boolean = False

        Try

            'Get required Layout
            Dim Layout As Layout = Trans.GetObject(LayoutId, OpenMode.ForWrite)

            Dim ValidatorObj As PlotSettingsValidator = PlotSettingsValidator.Current
            ' This is also a direct Layout property, written in the same transaction pattern as
            ' the other setters.
            Layout.ShowPlotStyles = Value

            Status = True
            Trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Trans.Abort()
        Finally
            Trans.Dispose()
        End Try

        Return Status

    End Function


End Class

''' <summary>
''' Gives typed access to system variables by name; each typed getter returns a default value when
''' the stored value has another type.
''' </summary>
Public Class SysVar
    Public Shared Property SysVarString(ByVal VarName As String) As String
        Set(ByVal Value As String)

            ' With text comparison and no wildcards in the pattern, this is a case-insensitive
            ' equality test, so "dimstyle" or "DimStyle" also take this branch.
            If VarName Like "DIMSTYLE" Then

                Dim Database As Database = Application.DocumentManager.MdiActiveDocument.Database
                Dim TransMan As Autodesk.AutoCAD.DatabaseServices.TransactionManager = Database.TransactionManager
                Dim Trans As Transaction = TransMan.StartTransaction

                Try
                    ' The table is fetched through the manager and its records through the
                    ' transaction, and both run under the same top transaction started above. Read
                    ' access is enough because only the database's current style id is changed.
                    Dim DimStyleTable As DimStyleTable = TransMan.GetObject(Database.DimStyleTableId, OpenMode.ForRead)
                    For Each DimStyleTableId As ObjectId In DimStyleTable
                        Dim DimStyleTableRec As DimStyleTableRecord = Trans.GetObject(DimStyleTableId, OpenMode.ForRead)
                        ' This match also ignores case. If no style name matches, the loop ends
                        ' with nothing changed and the commit still runs, so an unknown name is
                        ' ignored without an error.
                        If Value = DimStyleTableRec.Name Then
                            ' Sets the current dimension style by its record id on the active
                            ' database, which is the same database whose table is being read.
                            Application.DocumentManager.MdiActiveDocument.Database.Dimstyle = DimStyleTableId
                            Exit For
                        End If
                    Next

                    Trans.Commit()
                Catch ex As Exception
                    ' The catch above is for System.Exception, so any failure during the lookup
                    ' aborts and leaves the current style as it was.
                    Trans.Abort()
                Finally
                    Trans.Dispose()
                End Try

            Else

                ' Every other name is passed to the host as a string; a variable that needs
                ' another type, or an unknown name, raises the host's error to the caller.
                Application.SetSystemVariable(VarName, Value)

            End If

        End Set
        Get

            Dim oSysVar = Application.GetSystemVariable(VarName)

            ' Returns Nothing for variables whose value is not a string, so callers must check for
            ' Nothing before use.
            If VarType(oSysVar) = VariantType.String Then
                Return oSysVar
            Else
                Return Nothing
            End If

        End Get
    End Property

    Public Shared Property SysVarInteger(ByVal VarName As String) As Integer
        Set(ByVal Value As Integer)
            Application.SetSystemVariable(VarName, Value)
        End Set
        Get

            Dim oSysVar = Application.GetSystemVariable(VarName)

            ' Integer system variables can come back as 16-bit values, which is why Short is also
            ' accepted; both widen to Integer on return.
            If VarType(oSysVar) = VariantType.Integer Or VarType(oSysVar) = VariantType.Short Then
                Return oSysVar
            Else
                ' Nothing in an Integer-returning property becomes 0, so a variable that does not
                ' hold an integer reads the same as one holding 0.
                Return Nothing
            End If

        End Get
    End Property

    Public Shared Property SysVarDouble(ByVal VarName As String) As Double
        Set(ByVal Value As Double)
            Application.SetSystemVariable(VarName, Value)
        End Set
        Get

            Dim oSysVar = Application.GetSystemVariable(VarName)

            If VarType(oSysVar) = VariantType.Double Then
                Return oSysVar
            Else
                ' In the same way this returns 0.0 for a variable that does not hold a Double.
                Return Nothing
            End If

        End Get
    End Property

    Public Shared Property SysVarPoint2d(ByVal VarName As String) As Autodesk.AutoCAD.Geometry.Point2d
        Set(ByVal Value As Autodesk.AutoCAD.Geometry.Point2d)
            Application.SetSystemVariable(VarName, Value)
        End Set
        Get

            Dim oSysVar = Application.GetSystemVariable(VarName)

            Dim Result As New Autodesk.AutoCAD.Geometry.Point2d

            ' VarType reports a boxed structure such as a point as UserDefinedType, which is the
            ' case this test looks for.
            If VarType(oSysVar) = VariantType.UserDefinedType Then
                Return oSysVar
            Else
                ' Any other kind of value returns a point at the origin, which cannot be told
                ' apart from a variable that really holds (0,0).
                Return Result
            End If

        End Get
    End Property

    Public Shared Property SysVarPoint3d(ByVal VarName As String) As Autodesk.AutoCAD.Geometry.Point3d
        Set(ByVal Value As Autodesk.AutoCAD.Geometry.Point3d)
            Application.SetSystemVariable(VarName, Value)
        End Set
        Get

            Dim oSysVar = Application.GetSystemVariable(VarName)

            Dim Result As New Autodesk.AutoCAD.Geometry.Point3d

            ' Same test as SysVarPoint2d; a value that is not a structure returns the 3D origin.
            If VarType(oSysVar) = VariantType.UserDefinedType Then
                Return oSysVar
            Else
                Return Result
            End If

        End Get
    End Property
End Class
