' Stand-in for AutoCAD's managed API: Autodesk.AutoCAD.Customization (customization files: menu group, macros,
' toolbars). The stand-in keeps a customization file as a plain XML file of its own:
'   <CustomizationSection>
'     <MenuGroup Name="...">
'       <MacroGroup Name="..."><MenuMacro ElementID="..." Name="..." Command="..." HelpString="..." SmallImage="..."
'                                         LargeImage="..." Type="Any"/></MacroGroup>
'       <Toolbar Name="..." ElementID="..." Orient="Floating" Visible="Show">
'         <ToolbarButton Name="..." MacroID="..."/>
'         <ToolbarFlyout Name="..." FlyoutName="..." ToolbarReference="..." SmallImage="..." LargeImage="..."
'                        UseOwnIcon="True" Description="..."/>
'       </Toolbar>
'     </MenuGroup>
'   </CustomizationSection>
Imports System.IO
Imports System.Xml
Imports System.Collections.ObjectModel

Namespace Autodesk.AutoCAD.Customization

    ''' <summary>
    ''' Holds a customization as a tree: one section, its single menu group, that group's macro
    ''' groups with their macros, and its toolbars with their buttons and flyouts. Each child's
    ''' constructor adds the child to its parent's collection, so creating an object is what places
    ''' it in the tree. The section fills the tree from its XML file on construction when that file
    ''' exists, and writes the whole tree back on Save or SaveAs. Every path goes through
    ''' CuixFiles.Resolve, so Windows-style names find files regardless of case. A new MenuMacro
    ''' asks the section for existing ElementIDs and adds a numeric suffix when its ID clashes.
    ''' </summary>
    Public Enum MacroType
        Any = 0
        Toolbar = 1
        Menu = 2
    End Enum

    Public Enum ToolbarOrient
        Top = 0
        Bottom = 1
        Left = 2
        Right = 3
        Floating = 4
    End Enum

    Public Enum ToolbarVisible
        Show = 0
        Hide = 1
    End Enum

    ''' <summary>A customization file: its menu group with the macros and toolbars in it.</summary>
    Public Class CustomizationSection
        Private _fileName As String
        Public ReadOnly Property MenuGroup As MenuGroup

        ''' <summary>An empty customization, not yet tied to a file (SaveAs gives it one).</summary>
        Public Sub New()
            MenuGroup = New MenuGroup(Me, "")
        End Sub

        ''' <summary>Reads the customization file; when there is none yet, starts an empty one, whose menu group takes the file's name.</summary>
        Public Sub New(fileName As String)
            If String.IsNullOrEmpty(fileName) Then Throw New ArgumentException("fileName")
            _fileName = Path.GetFullPath(CuixFiles.Resolve(fileName))
            MenuGroup = New MenuGroup(Me, Path.GetFileNameWithoutExtension(_fileName))
            If File.Exists(_fileName) Then Read(_fileName)
        End Sub

        ''' <summary>The full path of the file (empty before SaveAs for a new customization).</summary>
        Public ReadOnly Property CUIFileName As String
            Get
                Return If(_fileName, "")
            End Get
        End Property

        Public ReadOnly Property CUIFileBaseName As String
            Get
                Return If(_fileName Is Nothing, "", Path.GetFileNameWithoutExtension(_fileName))
            End Get
        End Property

        Public Function Save() As Boolean
            If String.IsNullOrEmpty(_fileName) Then Return False
            Write(_fileName)
            Return True
        End Function

        Public Function SaveAs(fileName As String) As Boolean
            If String.IsNullOrEmpty(fileName) Then Return False
            _fileName = Path.GetFullPath(CuixFiles.Resolve(fileName))
            If MenuGroup.Name = "" Then MenuGroup.Name = Path.GetFileNameWithoutExtension(_fileName)
            Write(_fileName)
            Return True
        End Function

        ''' <summary>The macro of this ElementID anywhere in the menu group, or Nothing.</summary>
        Friend Function FindMacro(elementId As String) As MenuMacro
            For Each g In MenuGroup.MacroGroups
                For Each m In g.MenuMacros
                    If String.Equals(m.ElementID, elementId, StringComparison.OrdinalIgnoreCase) Then Return m
                Next
            Next
            Return Nothing
        End Function

        Private Sub Write(fileName As String)
            Dim dir = Path.GetDirectoryName(fileName)
            If dir <> "" Then Directory.CreateDirectory(dir)
            Dim settings As New XmlWriterSettings With {.Indent = True, .Encoding = New Text.UTF8Encoding(False), .NewLineHandling = NewLineHandling.Entitize}
            Using w = XmlWriter.Create(fileName, settings)
                w.WriteStartDocument()
                w.WriteStartElement("CustomizationSection")
                w.WriteStartElement("MenuGroup")
                w.WriteAttributeString("Name", MenuGroup.Name)
                For Each g In MenuGroup.MacroGroups
                    w.WriteStartElement("MacroGroup")
                    w.WriteAttributeString("Name", g.Name)
                    For Each m In g.MenuMacros
                        w.WriteStartElement("MenuMacro")
                        w.WriteAttributeString("ElementID", m.ElementID)
                        w.WriteAttributeString("Name", m.macro.Name)
                        w.WriteAttributeString("Command", m.macro.Command)
                        w.WriteAttributeString("HelpString", m.macro.HelpString)
                        w.WriteAttributeString("SmallImage", m.macro.SmallImage)
                        w.WriteAttributeString("LargeImage", m.macro.LargeImage)
                        w.WriteAttributeString("Type", m.macro.Type.ToString())
                        w.WriteEndElement()
                    Next
                    w.WriteEndElement()
                Next
                For Each t In MenuGroup.Toolbars
                    w.WriteStartElement("Toolbar")
                    w.WriteAttributeString("Name", t.Name)
                    w.WriteAttributeString("ElementID", t.ElementID)
                    w.WriteAttributeString("Orient", t.ToolbarOrient.ToString())
                    w.WriteAttributeString("Visible", t.ToolbarVisible.ToString())
                    For Each item In t.ToolbarItems
                        Dim b = TryCast(item, ToolbarButton)
                        Dim f = TryCast(item, ToolbarFlyout)
                        If b IsNot Nothing Then
                            w.WriteStartElement("ToolbarButton")
                            w.WriteAttributeString("Name", b.Name)
                            w.WriteAttributeString("MacroID", b.MacroID)
                        Else
                            w.WriteStartElement("ToolbarFlyout")
                            w.WriteAttributeString("Name", f.Name)
                            w.WriteAttributeString("FlyoutName", f.FlyoutName)
                            w.WriteAttributeString("ToolbarReference", f.ToolbarReference)
                            w.WriteAttributeString("SmallImage", f.SmallImage)
                            w.WriteAttributeString("LargeImage", f.LargeImage)
                            w.WriteAttributeString("UseOwnIcon", f.UseOwnIcon.ToString())
                        End If
                        w.WriteAttributeString("Description", item.Description)
                        w.WriteEndElement()
                    Next
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
                w.WriteEndElement()
                w.WriteEndDocument()
            End Using
        End Sub

        Private Sub Read(fileName As String)
            Dim doc As New XmlDocument()
            Try
                doc.Load(fileName)
            Catch ex As XmlException
                Throw New InvalidDataException("Not a customization file: " & fileName, ex)
            End Try
            Dim root = doc.DocumentElement
            Dim mg = TryCast(root?.SelectSingleNode("MenuGroup"), XmlElement)
            If root Is Nothing OrElse root.Name <> "CustomizationSection" OrElse mg Is Nothing Then
                Throw New InvalidDataException("Not a customization file: " & fileName)
            End If
            If mg.GetAttribute("Name") <> "" Then MenuGroup.Name = mg.GetAttribute("Name")
            For Each ge As XmlElement In mg.SelectNodes("MacroGroup")
                Dim g As New MacroGroup(ge.GetAttribute("Name"), MenuGroup)
                For Each me_ As XmlElement In ge.SelectNodes("MenuMacro")
                    Dim m As New MenuMacro(g, me_.GetAttribute("Name"), me_.GetAttribute("Command"), me_.GetAttribute("ElementID"))
                    m.macro.HelpString = me_.GetAttribute("HelpString")
                    m.macro.SmallImage = me_.GetAttribute("SmallImage")
                    m.macro.LargeImage = me_.GetAttribute("LargeImage")
                    m.macro.Type = ParseEnum(me_.GetAttribute("Type"), MacroType.Any)
                Next
            Next
            For Each te As XmlElement In mg.SelectNodes("Toolbar")
                Dim t As New Toolbar(te.GetAttribute("Name"), MenuGroup)
                If te.GetAttribute("ElementID") <> "" Then t.ElementID = te.GetAttribute("ElementID")
                t.ToolbarOrient = ParseEnum(te.GetAttribute("Orient"), ToolbarOrient.Floating)
                t.ToolbarVisible = ParseEnum(te.GetAttribute("Visible"), ToolbarVisible.Show)
                For Each ie As XmlElement In te.ChildNodes.OfType(Of XmlElement)()
                    Select Case ie.Name
                        Case "ToolbarButton"
                            Dim b As New ToolbarButton(t, -1)
                            b.Name = ie.GetAttribute("Name")
                            b.MacroID = ie.GetAttribute("MacroID")
                            b.Description = ie.GetAttribute("Description")
                        Case "ToolbarFlyout"
                            Dim f As New ToolbarFlyout(t, -1)
                            f.Name = ie.GetAttribute("Name")
                            f.FlyoutName = ie.GetAttribute("FlyoutName")
                            f.ToolbarReference = ie.GetAttribute("ToolbarReference")
                            f.SmallImage = ie.GetAttribute("SmallImage")
                            f.LargeImage = ie.GetAttribute("LargeImage")
                            f.UseOwnIcon = String.Equals(ie.GetAttribute("UseOwnIcon"), "True", StringComparison.OrdinalIgnoreCase)
                            f.Description = ie.GetAttribute("Description")
                    End Select
                Next
            Next
        End Sub

        Private Shared Function ParseEnum(Of T As Structure)(text As String, fallback As T) As T
            Dim v As T
            Return If([Enum].TryParse(text, True, v), v, fallback)
        End Function
    End Class

    Public Class MenuGroup
        Public Property Name As String
        Public ReadOnly Property CustomizationSection As CustomizationSection
        Public ReadOnly Property MacroGroups As New MacroGroupCollection()
        Public ReadOnly Property Toolbars As New ToolbarCollection()

        Friend Sub New(section As CustomizationSection, name As String)
            CustomizationSection = section : Me.Name = name
        End Sub
    End Class

    Public Class MacroGroupCollection
        Inherits Collection(Of MacroGroup)
    End Class

    Public Class ToolbarCollection
        Inherits Collection(Of Toolbar)
    End Class

    Public Class MacroCollection
        Inherits Collection(Of MenuMacro)
    End Class

    Public Class ToolbarItemCollection
        Inherits Collection(Of ToolbarItem)
    End Class

    ''' <summary>A named group of macros; made with its menu group, it joins that group's MacroGroups.</summary>
    Public Class MacroGroup
        Public Property Name As String
        Public ReadOnly Property Parent As MenuGroup
        Public ReadOnly Property MenuMacros As New MacroCollection()

        Public Sub New(name As String, parent As MenuGroup)
            Me.Name = name : Me.Parent = parent
            If parent IsNot Nothing Then parent.MacroGroups.Add(Me)
        End Sub
    End Class

    ''' <summary>The command a menu item or button runs, with its help text and images.</summary>
    Public Class Macro
        Public Property Name As String = ""
        Public Property Command As String = ""
        Public Property HelpString As String = ""
        Public Property SmallImage As String = ""
        Public Property LargeImage As String = ""
        Public Property Type As MacroType = MacroType.Any
    End Class

    ''' <summary>A macro in a macro group. Its ElementID is the tag given, made unique within the customization file.</summary>
    Public Class MenuMacro
        Public ReadOnly Property Parent As MacroGroup
        Public ReadOnly Property macro As New Macro()
        Public ReadOnly Property ElementID As String

        Public Sub New(parentGroup As MacroGroup, name As String, command As String, tag As String)
            Parent = parentGroup
            macro.Name = If(name, "") : macro.Command = If(command, "")
            Dim section = parentGroup?.Parent?.CustomizationSection
            Dim id = If(String.IsNullOrEmpty(tag), "MMU_" & macro.Name, tag)
            If section IsNot Nothing AndAlso section.FindMacro(id) IsNot Nothing Then
                Dim n = 1
                Do While section.FindMacro(id & "_" & n) IsNot Nothing
                    n += 1
                Loop
                id = id & "_" & n
            End If
            ElementID = id
            If parentGroup IsNot Nothing Then parentGroup.MenuMacros.Add(Me)
        End Sub
    End Class

    ''' <summary>A toolbar of a menu group; made with its menu group, it joins that group's Toolbars.</summary>
    Public Class Toolbar
        Public Property Name As String
        Public Property ElementID As String
        Public ReadOnly Property Parent As MenuGroup
        Public Property ToolbarOrient As ToolbarOrient = ToolbarOrient.Floating
        Public Property ToolbarVisible As ToolbarVisible = ToolbarVisible.Show
        Public ReadOnly Property ToolbarItems As New ToolbarItemCollection()

        Public Sub New(name As String, parent As MenuGroup)
            Me.Name = name : Me.Parent = parent
            ElementID = "TB_" & name
            If parent IsNot Nothing Then parent.Toolbars.Add(Me)
        End Sub
    End Class

    ''' <summary>An item of a toolbar; index -1 (or past the end) appends it, otherwise it goes in at that index.</summary>
    Public MustInherit Class ToolbarItem
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public ReadOnly Property Parent As Toolbar

        Protected Sub New(owner As Toolbar, index As Integer)
            Parent = owner
            If owner Is Nothing Then Return
            If index < 0 OrElse index >= owner.ToolbarItems.Count Then
                owner.ToolbarItems.Add(Me)
            Else
                owner.ToolbarItems.Insert(index, Me)
            End If
        End Sub
    End Class

    ''' <summary>A button that runs the macro whose ElementID is MacroID.</summary>
    Public Class ToolbarButton
        Inherits ToolbarItem
        Public Property MacroID As String = ""
        Public Sub New(owner As Toolbar, index As Integer)
            MyBase.New(owner, index)
        End Sub
    End Class

    ''' <summary>A flyout: a button that opens the toolbar named by ToolbarReference.</summary>
    Public Class ToolbarFlyout
        Inherits ToolbarItem
        Public Property ToolbarReference As String = ""
        Public Property FlyoutName As String = ""
        Public Property SmallImage As String = ""
        Public Property LargeImage As String = ""
        Public Property UseOwnIcon As Boolean
        Public Sub New(owner As Toolbar, index As Integer)
            MyBase.New(owner, index)
        End Sub
    End Class

    ''' <summary>File paths as the code writes them (Windows separators, any case) found on this file system.</summary>
    Friend Module CuixFiles
        Friend Function Resolve(fileName As String) As String
            Dim p = fileName.Replace("\"c, Path.DirectorySeparatorChar)
            If File.Exists(p) OrElse Directory.Exists(p) Then Return p
            ' Walk the path a part at a time, taking the first entry that matches a part without regard to case.
            Dim full = Path.GetFullPath(p)
            Dim root = Path.GetPathRoot(full)
            Dim current = root
            For Each part In full.Substring(root.Length).Split({Path.DirectorySeparatorChar}, StringSplitOptions.RemoveEmptyEntries)
                Dim exact = Path.Combine(current, part)
                If Directory.Exists(current) AndAlso Not File.Exists(exact) AndAlso Not Directory.Exists(exact) Then
                    Dim match = Directory.GetFileSystemEntries(current).FirstOrDefault(Function(e) String.Equals(Path.GetFileName(e), part, StringComparison.OrdinalIgnoreCase))
                    If match IsNot Nothing Then exact = match
                End If
                current = exact
            Next
            Return current
        End Function
    End Module

End Namespace
