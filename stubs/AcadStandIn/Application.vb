' Stand-in for AutoCAD's managed API: Autodesk.AutoCAD.ApplicationServices (the application, its documents, system
' variables, dialogs) and the host's start (registry keys AutoCAD keeps for itself, support path, first drawing).
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Microsoft.Win32

Namespace Autodesk.AutoCAD.ApplicationServices

    Public NotInheritable Class Application
        Private Shared ReadOnly AppVars As New Dictionary(Of String, Object)(SystemVariables.AppDefaults, StringComparer.OrdinalIgnoreCase)
        Public Shared ReadOnly Property DocumentManager As New DocumentCollection()
        ''' <summary>
        ''' This stub always reports 18.0, while AutoCAD reports the version of the running product.
        ''' </summary>
        Public Shared ReadOnly Property Version As New Version(18, 0)
        Public Shared ReadOnly Property StatusBar As New Windows.StatusBar()
        Public Shared ReadOnly Property UserConfigurationManager As New UserConfigurationManager()
        Public Shared Property MainWindow As Windows.Window = New Windows.Window()
        Public Shared Event DisplayingOptionDialog As TabbedDialogEventHandler
        Public Shared Event SystemVariableChanged As SystemVariableChangedEventHandler
        Public Shared Event Idle As EventHandler
        Public Shared Event QuitWillStart As EventHandler
        Public Shared Event BeginQuit As EventHandler

        ''' <summary>The stand-in's product registry key (AutoCAD 2010, Japanese).</summary>
        Friend Const CurVer As String = "ACAD-8001:411"
        Friend Shared ReadOnly Property ProductRootKey As String
            Get
                Return "Software\Autodesk\AutoCAD\R18.0\" & CurVer
            End Get
        End Property
        Public Shared Property Profile As String = "<<名前のないプロファイル>>"
        Public Shared ReadOnly Property SupportPaths As New List(Of String)
        Public Shared Property Caption As String = "AutoCAD 2010"
        Public Shared ReadOnly Property LoadedMenuGroups As New List(Of String)

        Private Sub New()
        End Sub

        ''' <summary>Starts the stand-in as AutoCAD would: its profile in the registry, the support path, a drawing.</summary>
        Public Shared Sub StartHost(profileName As String, supportPath As String, drawingPath As String)
            If Not String.IsNullOrEmpty(profileName) Then Profile = profileName
            Dim installDir = AppDomain.CurrentDomain.BaseDirectory
            Dim support = If(supportPath, "").Split({";"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(p) Path.GetFullPath(p)).ToList()
            support.Add(Path.Combine(installDir, "Support"))
            SupportPaths.Clear()
            SupportPaths.AddRange(support)
            Using k = Registry.CurrentUser.CreateSubKey("Software\Autodesk\AutoCAD\R18.0")
                k.SetValue("CurVer", CurVer)
            End Using
            Using k = Registry.CurrentUser.CreateSubKey(ProductRootKey)
                k.SetValue("AcadLocation", installDir.TrimEnd("\"c, "/"c))
                k.SetValue("ProductName", Caption)
                k.SetValue("Language", "日本語")
                k.SetValue("LocaleId", 1041)
            End Using
            Using k = Registry.CurrentUser.CreateSubKey(ProductRootKey & "\Profiles")
                k.SetValue("", Profile)
            End Using
            Dim menuFile As String
            Using k = Registry.CurrentUser.CreateSubKey(ProductRootKey & "\Profiles\" & Profile & "\General")
                k.SetValue("ACAD", String.Join(";", SupportPaths))
                If k.GetValue("QnewTemplate") Is Nothing Then k.SetValue("QnewTemplate", "")
                ' A new profile's main customization file: the one shipped on the support path, as an install sets it.
                If k.GetValue("MenuFile") Is Nothing Then
                    Dim cuix = SupportPaths.Where(Function(d) Directory.Exists(d)).SelectMany(Function(d) Directory.GetFiles(d, "*.cuix").OrderBy(Function(f) f, StringComparer.Ordinal)).FirstOrDefault()
                    k.SetValue("MenuFile", If(cuix Is Nothing, "acad", Path.GetFileNameWithoutExtension(cuix)))
                End If
                menuFile = CStr(k.GetValue("MenuFile"))
            End Using
            ' The main customization file is the base menu group.
            LoadedMenuGroups.Clear()
            LoadedMenuGroups.Add(If(FindSupportFile(menuFile & ".cuix"), "ACAD"))
            Using k = Registry.CurrentUser.CreateSubKey(ProductRootKey & "\FixedProfile\General")
                If k.GetValue("LastDirectory") Is Nothing Then k.SetValue("LastDirectory", Environment.CurrentDirectory)
            End Using
            ' Windows' own regional settings of the user, which every Windows machine has (here its Japanese defaults).
            Using k = Registry.CurrentUser.CreateSubKey("Control Panel\International")
                If k.GetValue("sThousand") Is Nothing Then k.SetValue("sThousand", ",")
            End Using
            If String.IsNullOrEmpty(drawingPath) Then
                DocumentManager.Add("Drawing1.dwg")
            Else
                DocumentManager.Open(drawingPath, False)
            End If
        End Sub

        ''' <summary>The first file of this name on the support path (or the given path itself), else Nothing.</summary>
        Friend Shared Function FindSupportFile(name As String) As String
            If String.IsNullOrEmpty(name) Then Return Nothing
            name = name.Replace("\"c, Path.DirectorySeparatorChar)
            If File.Exists(name) Then Return Path.GetFullPath(name)
            For Each d In SupportPaths
                Dim f = Path.Combine(d, Path.GetFileName(name))
                If File.Exists(f) Then Return f
                ' Case-insensitive match, as on Windows.
                If Directory.Exists(d) Then
                    Dim m = Directory.GetFiles(d).FirstOrDefault(Function(x) String.Equals(Path.GetFileName(x), Path.GetFileName(name), StringComparison.OrdinalIgnoreCase))
                    If m IsNot Nothing Then Return m
                End If
            Next
            Return Nothing
        End Function

        Public Shared Function GetSystemVariable(name As String) As Object
            Dim db = DocumentManager.MdiActiveDocument?.Database
            Select Case name.ToUpperInvariant()
                Case "CANNOSCALEVALUE" : Return db.Cannoscale.Scale
                Case "DWGNAME" : Return Path.GetFileName(DocumentManager.MdiActiveDocument.Name)
                Case "DWGPREFIX" : Return Path.GetDirectoryName(Path.GetFullPath(DocumentManager.MdiActiveDocument.Name)) & Path.DirectorySeparatorChar
                Case "DIMANNO" : Return CShort(If(DirectCast(db.Dimstyle.Obj, DBObject).Annotative = AnnotativeStates.True, 1, 0))
                ' In this stub both names give the same yyyyMMdd.HHmmss number. In AutoCAD only
                ' CDATE has that form, and DATE holds a Julian date.
                Case "CDATE", "DATE" : Return CDbl(Now.ToString("yyyyMMdd.HHmmss"))
                Case "ACADPREFIX" : Return String.Join(";", SupportPaths)
                Case "UCSORG", "UCSXDIR", "UCSYDIR"
                    ' The current space's UCS: its origin and the ends of its unit axes from the origin.
                    Dim cs = DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d
                    If name.ToUpperInvariant() = "UCSORG" Then Return cs.Origin
                    Return Geometry.Point3d.Origin + If(name.ToUpperInvariant() = "UCSXDIR", cs.Xaxis, cs.Yaxis)
            End Select
            If db IsNot Nothing AndAlso db.Vars.ContainsKey(name) Then Return db.Vars(name)
            If AppVars.ContainsKey(name) Then Return AppVars(name)
            Throw New Runtime.Exception(ErrorStatus.InvalidInput, "Unknown system variable " & name)
        End Function

        Public Shared Sub SetSystemVariable(name As String, value As Object)
            Dim db = DocumentManager.MdiActiveDocument?.Database
            Dim current = GetSystemVariable(name)
            If {"CANNOSCALEVALUE", "DIMANNO", "DWGNAME", "DWGPREFIX", "ACADVER", "PRODUCT", "CDATE", "DATE", "VIEWSIZE", "PSTYLEMODE", "UCSORG", "UCSXDIR", "UCSYDIR"}.Contains(name.ToUpperInvariant()) Then
                Throw New Runtime.Exception(ErrorStatus.InvalidInput, name & " is read-only")
            End If
            ' The value keeps the variable's own type, as AutoCAD's does.
            Dim v As Object = value
            If current IsNot Nothing AndAlso value IsNot Nothing AndAlso current.GetType() IsNot value.GetType() Then
                Try
                    v = Convert.ChangeType(value, current.GetType(), Globalization.CultureInfo.InvariantCulture)
                Catch ex As System.Exception
                    Throw New Runtime.Exception(ErrorStatus.InvalidInput, name)
                End Try
            End If
            Select Case name.ToUpperInvariant()
                Case "CLAYER" : If Not DirectCast(db.LayerTableId.Obj, LayerTable).Has(CStr(v)) Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, CStr(v))
                Case "TEXTSTYLE" : If Not DirectCast(db.TextStyleTableId.Obj, TextStyleTable).Has(CStr(v)) Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, CStr(v))
                Case "DIMSTYLE" : Throw New Runtime.Exception(ErrorStatus.InvalidInput, "DIMSTYLE is read-only")
                Case "DIMBLK", "DIMBLK1", "DIMBLK2", "DIMLDRBLK" : ArrowBlocks.Load(db, CStr(v))
                Case "CANNOSCALE"
                    If db.ObjectContextManager.GetContextCollection("ACDB_ANNOTATIONSCALES").GetContext(CStr(v)) Is Nothing Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, CStr(v))
                Case "CTAB"
                    Dim ld = DirectCast(db.LayoutDictionaryId.Obj, DBDictionary)
                    If Not ld.Contains(CStr(v)) Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, CStr(v))
                    db.Vars("TILEMODE") = CShort(If(CStr(v) = "Model", 1, 0))
                Case "TILEMODE"
                    If CInt(v) = 0 AndAlso db.VarStr("CTAB") = "Model" Then
                        db.Vars("CTAB") = DirectCast(DirectCast(db.LayoutDictionaryId.Obj, DBDictionary).Select(Function(e) e.Value.Obj).OfType(Of Layout)().Where(Function(l) l.LayoutName <> "Model").OrderBy(Function(l) l.TabOrder).First(), Layout).LayoutName
                    ElseIf CInt(v) = 1 Then
                        db.Vars("CTAB") = "Model"
                    End If
            End Select
            ' The current viewport: the paper space (1) on a layout, the model viewport (2) on Model.
            Select Case name.ToUpperInvariant()
                Case "TILEMODE" : AppVars("CVPORT") = CShort(If(CInt(v) = 0, 1, 2))
                Case "CTAB" : AppVars("CVPORT") = CShort(If(CStr(v) = "Model", 2, 1))
            End Select
            If db IsNot Nothing AndAlso db.Vars.ContainsKey(name) Then db.Vars(name) = v Else AppVars(name) = v
            If db IsNot Nothing AndAlso {"CTAB", "TILEMODE"}.Contains(name.ToUpperInvariant()) Then db.MakePaperSpaceCurrent()
            RaiseEvent SystemVariableChanged(Nothing, New SystemVariableChangedEventArgs(name, True))
        End Sub

        ''' <summary>
        ''' This stub hands the form to DialogDriver and ignores the owner, and the persist argument
        ''' in the overloads below. AutoCAD parents the dialog to the given window.
        ''' </summary>
        Public Shared Function ShowModalDialog(formToShow As Form) As DialogResult
            Return AcadStandIn.DialogDriver.ShowModal(formToShow)
        End Function
        Public Shared Function ShowModalDialog(owner As IWin32Window, formToShow As Form) As DialogResult
            Return AcadStandIn.DialogDriver.ShowModal(formToShow)
        End Function
        Public Shared Function ShowModalDialog(owner As IWin32Window, formToShow As Form, persist As Boolean) As DialogResult
            Return AcadStandIn.DialogDriver.ShowModal(formToShow)
        End Function
        Public Shared Sub ShowModelessDialog(formToShow As Form)
            formToShow.Show()
        End Sub
        Public Shared Sub ShowModelessDialog(owner As IWin32Window, formToShow As Form)
            formToShow.Show()
        End Sub
        ''' <summary>
        ''' This stub writes the message to the command line, while AutoCAD shows it in a modal
        ''' alert box.
        ''' </summary>
        Public Shared Sub ShowAlertDialog(message As String)
            AcadStandIn.CommandLine.WriteLine(message)
        End Sub
        ''' <summary>
        ''' UpdateScreen, Update and Quit do nothing in this stub. In AutoCAD, Quit closes the
        ''' application.
        ''' </summary>
        Public Shared Sub UpdateScreen()
        End Sub
        Public Shared Sub Update()
        End Sub
        Public Shared Sub Quit()
        End Sub

        ''' <summary>Sets VIEWCTR (UCS) and VIEWSIZE, which SETVAR cannot, after a zoom.</summary>
        Friend Shared Sub SetCurrentView(center As Geometry.Point3d, height As Double)
            AppVars("VIEWCTR") = center
            AppVars("VIEWSIZE") = height
        End Sub

        ''' <summary>The COM application object (a plain class of the stand-in: there is no COM here).</summary>
        Public Shared ReadOnly Property AcadApplication As Object
            Get
                Return Interop.AcadApplication.Instance
            End Get
        End Property

        ''' <summary>Raised by the host's OPTIONS command: collects the tabs add-ins add.</summary>
        Public Shared Sub RaiseDisplayingOptionDialog(e As TabbedDialogEventArgs)
            RaiseEvent DisplayingOptionDialog(Nothing, e)
        End Sub
        Public Shared Sub RaiseIdle()
            RaiseEvent Idle(Nothing, EventArgs.Empty)
        End Sub
    End Class

    Public Delegate Sub SystemVariableChangedEventHandler(sender As Object, e As SystemVariableChangedEventArgs)
    Public Class SystemVariableChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Name As String
        Public ReadOnly Property Changed As Boolean
        Public Sub New(name As String, changed As Boolean)
            Me.Name = name : Me.Changed = changed
        End Sub
    End Class

    Public Class UserConfigurationManager
    End Class

    Public Delegate Sub TabbedDialogEventHandler(sender As Object, e As TabbedDialogEventArgs)
    Public Delegate Sub TabbedDialogAction()

    Public Class TabbedDialogExtension
        Public ReadOnly Property Control As Control
        Public ReadOnly Property OnOK As TabbedDialogAction
        Public ReadOnly Property OnCancel As TabbedDialogAction
        Public ReadOnly Property OnHelp As TabbedDialogAction
        Public ReadOnly Property OnApply As TabbedDialogAction
        Public Sub New(control As Control, onOK As TabbedDialogAction)
            Me.New(control, onOK, Nothing, Nothing, Nothing)
        End Sub
        Public Sub New(control As Control, onOK As TabbedDialogAction, onCancel As TabbedDialogAction, onHelp As TabbedDialogAction)
            Me.New(control, onOK, onCancel, onHelp, Nothing)
        End Sub
        Public Sub New(control As Control, onOK As TabbedDialogAction, onCancel As TabbedDialogAction, onHelp As TabbedDialogAction, onApply As TabbedDialogAction)
            Me.Control = control : Me.OnOK = onOK : Me.OnCancel = onCancel : Me.OnHelp = onHelp : Me.OnApply = onApply
        End Sub
    End Class

    Public Class TabbedDialogEventArgs
        Inherits EventArgs
        Public ReadOnly Property Tabs As New List(Of KeyValuePair(Of String, TabbedDialogExtension))
        Public Sub AddTab(name As String, tabDialog As TabbedDialogExtension)
            Tabs.Add(New KeyValuePair(Of String, TabbedDialogExtension)(name, tabDialog))
        End Sub
    End Class

    Public Enum DocumentLockMode
        NotLocked = 0
        AutoWrite = 1
        NotLockedProtectedAutoWrite = 2
        ProtectedAutoWrite = 4
        Read = 8
        Write = 16
        ExclusiveWrite = 32
    End Enum

    Public Class DocumentLock
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Document
        Inherits Runtime.DisposableWrapper
        Public ReadOnly Property Database As Database
        Public ReadOnly Property Editor As Editor
        Public Property Name As String
        Public ReadOnly Property UserData As New Hashtable()
        Public Property CommandInProgress As String = ""
        Public Event CommandWillStart As CommandEventHandler
        Public Event CommandEnded As CommandEventHandler
        Public Event BeginDocumentClose As EventHandler
        Friend Sub New(db As Database, name As String)
            Me.Database = db
            Me.Name = name
            Editor = New Editor(Me)
        End Sub
        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return Database.TransactionManager
            End Get
        End Property
        ''' <summary>
        ''' Always False in this stub, even for a drawing opened with forReadOnly set, because Open
        ''' ignores that flag. In AutoCAD this property reports whether the drawing is read-only.
        ''' </summary>
        Public ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property IsActive As Boolean
            Get
                Return Application.DocumentManager.MdiActiveDocument Is Me
            End Get
        End Property
        ''' <summary>
        ''' In this stub the lock's Dispose does nothing, so no lock is taken and the mode is
        ''' ignored. AutoCAD locks the document until the lock is disposed.
        ''' </summary>
        Public Function LockDocument() As DocumentLock
            Return New DocumentLock()
        End Function
        Public Function LockDocument(mode As DocumentLockMode, globalCommandName As String, localCommandName As String, promptIfFails As Boolean) As DocumentLock
            Return New DocumentLock()
        End Function
        ''' <summary>Queues the string to run after the current command, as AutoCAD's command line does.</summary>
        Public Sub SendStringToExecute(command As String, activate As Boolean, wrapUpInactiveDoc As Boolean, echoCommand As Boolean)
            ' This stub ignores the activate, wrapUpInactiveDoc and echoCommand flags and only
            ' queues the string for the command registry.
            AcadStandIn.CommandRegistry.Queue(command)
        End Sub
        Public Sub CloseAndDiscard()
            Application.DocumentManager.Remove(Me)
        End Sub
        Public Sub CloseAndSave(fileName As String)
            Database.SaveAs(fileName, DwgVersion.Current)
            Application.DocumentManager.Remove(Me)
        End Sub
        ''' <summary>The COM document of this drawing.</summary>
        Public ReadOnly Property AcadDocument As Object
            Get
                Return Interop.AcadApplication.Instance.DocumentFor(Me)
            End Get
        End Property
        Public ReadOnly Property StatusBar As Windows.StatusBar
            Get
                Return Application.StatusBar
            End Get
        End Property
        Friend Sub RaiseCommandWillStart(name As String)
            RaiseEvent CommandWillStart(Me, New CommandEventArgs(name))
        End Sub
        Friend Sub RaiseCommandEnded(name As String)
            RaiseEvent CommandEnded(Me, New CommandEventArgs(name))
        End Sub
    End Class

    Public Delegate Sub CommandEventHandler(sender As Object, e As CommandEventArgs)
    Public Class CommandEventArgs
        Inherits EventArgs
        Public ReadOnly Property GlobalCommandName As String
        Public Sub New(name As String)
            GlobalCommandName = name
        End Sub
    End Class

    Public Delegate Sub DocumentCollectionEventHandler(sender As Object, e As DocumentCollectionEventArgs)
    Public Class DocumentCollectionEventArgs
        Inherits EventArgs
        Public ReadOnly Property Document As Document
        Public Sub New(doc As Document)
            Document = doc
        End Sub
    End Class

    Public Class DocumentCollection
        Implements IEnumerable
        Private ReadOnly Docs As New List(Of Document)
        Private _active As Document
        Public Event DocumentActivated As DocumentCollectionEventHandler
        Public Event DocumentCreated As DocumentCollectionEventHandler
        Public Event DocumentToBeDestroyed As DocumentCollectionEventHandler
        Public Event DocumentBecameCurrent As DocumentCollectionEventHandler
        Public Property MdiActiveDocument As Document
            Get
                Return _active
            End Get
            Set(value As Document)
                If value Is _active Then Return
                _active = value
                HostApplicationServices.WorkingDatabase = value?.Database
                If value IsNot Nothing Then
                    RaiseEvent DocumentBecameCurrent(Me, New DocumentCollectionEventArgs(value))
                    RaiseEvent DocumentActivated(Me, New DocumentCollectionEventArgs(value))
                End If
            End Set
        End Property
        Public ReadOnly Property CurrentDocument As Document
            Get
                Return _active
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return Docs.Count
            End Get
        End Property
        ''' <summary>
        ''' This value is stored, but Add, Open and the MdiActiveDocument setter never read it. So,
        ''' unlike in AutoCAD, it does not stop a document from being activated.
        ''' </summary>
        Public Property DocumentActivationEnabled As Boolean = True
        ''' <summary>A new drawing (from a template drawing file when one is given).</summary>
        Public Function Add(templateFileName As String) As Document
            Dim db As New Database(True, False)
            Dim t = Application.FindSupportFile(templateFileName)
            If t IsNot Nothing AndAlso Not templateFileName.EndsWith("Drawing1.dwg") Then db.ReadDwgFile(t, FileShare.Read, True, "")
            Dim doc As New Document(db, "Drawing" & (Docs.Count + 1) & ".dwg")
            Docs.Add(doc)
            RaiseEvent DocumentCreated(Me, New DocumentCollectionEventArgs(doc))
            MdiActiveDocument = doc
            Return doc
        End Function
        Public Function Open(fileName As String, forReadOnly As Boolean) As Document
            Dim db As New Database(True, False)
            ' In this stub a file that does not exist gives an empty new drawing under that name,
            ' where AutoCAD's Open fails.
            If File.Exists(fileName) Then db.ReadDwgFile(fileName, FileShare.Read, True, "")
            Dim doc As New Document(db, fileName)
            Docs.Add(doc)
            RaiseEvent DocumentCreated(Me, New DocumentCollectionEventArgs(doc))
            MdiActiveDocument = doc
            Return doc
        End Function
        Public Function Open(fileName As String) As Document
            Return Open(fileName, False)
        End Function
        Friend Sub Remove(doc As Document)
            RaiseEvent DocumentToBeDestroyed(Me, New DocumentCollectionEventArgs(doc))
            Docs.Remove(doc)
            If _active Is doc Then MdiActiveDocument = Docs.LastOrDefault()
        End Sub
        Public Function GetDocument(db As Database) As Document
            Return Docs.FirstOrDefault(Function(d) d.Database Is db)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Docs.ToList().GetEnumerator()
        End Function
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Windows
    Public Class Window
        Public Property Text As String = "AutoCAD 2010"
        Public ReadOnly Property Handle As IntPtr
            Get
                ' Always IntPtr.Zero in this stub, while in AutoCAD this is the handle of the main
                ' window.
                Return IntPtr.Zero
            End Get
        End Property
    End Class
End Namespace
