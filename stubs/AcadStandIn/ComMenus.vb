' Stand-in for AutoCAD's COM interface, menu side (Autodesk.AutoCAD.Interop: AcadApplication.MenuGroups, menu groups
' and their toolbars): plain classes of the stand-in, there is no COM here.
' The loaded menu groups are the entries of Application.LoadedMenuGroups: the path of a customization file (the
' stand-in's XML form, see Customization.vb) or a bare group name. Entry 0 is the main customization (the base menu
' group); when nothing is listed, AutoCAD's own group ACAD stands there. MenuGroups.Load adds an entry, Unload takes it
' away. A group's toolbars come from its file; their visibility and deletions live in memory while it stays loaded.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Interop.Common
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application

Namespace Autodesk.AutoCAD.Interop.Common
    Public Enum AcMenuGroupType
        acBaseMenuGroup = 0
        acPartialMenuGroup = 1
    End Enum
End Namespace

Namespace Autodesk.AutoCAD.Interop

    Partial Public Class AcadApplication
        Private ReadOnly _comMenuGroups As New AcadMenuGroups()

        Public ReadOnly Property MenuGroups As AcadMenuGroups
            Get
                Return _comMenuGroups
            End Get
        End Property
    End Class

    Friend Module ComErrors
        Friend Function InvalidArgument(what As String) As COMException
            Return New COMException("Invalid argument: " & what, &H80070057)
        End Function
    End Module

    Public Class AcadMenuGroups
        Implements IEnumerable(Of AcadMenuGroup)

        Private ReadOnly _groups As New Dictionary(Of String, AcadMenuGroup)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New()
        End Sub

        ''' <summary>The groups listed in Application.LoadedMenuGroups, in order, each kept while its entry stays listed.</summary>
        Private Function Current() As List(Of AcadMenuGroup)
            Dim entries = AcadApp.LoadedMenuGroups
            If entries.Count = 0 Then entries.Add("ACAD")
            For Each gone In _groups.Keys.Where(Function(k) Not entries.Contains(k, StringComparer.OrdinalIgnoreCase)).ToList()
                _groups.Remove(gone)
            Next
            Dim list As New List(Of AcadMenuGroup)
            For Each entry In entries
                Dim g As AcadMenuGroup = Nothing
                If Not _groups.TryGetValue(entry, g) Then
                    g = New AcadMenuGroup(Me, entry)
                    _groups(entry) = g
                End If
                list.Add(g)
            Next
            Return list
        End Function

        Friend Function GroupTypeOf(g As AcadMenuGroup) As AcMenuGroupType
            Return If(Current().IndexOf(g) = 0, AcMenuGroupType.acBaseMenuGroup, AcMenuGroupType.acPartialMenuGroup)
        End Function

        Friend Sub Remove(g As AcadMenuGroup)
            Dim entries = AcadApp.LoadedMenuGroups
            Dim i = entries.FindIndex(Function(e) String.Equals(e, g.Entry, StringComparison.OrdinalIgnoreCase))
            If i >= 0 Then entries.RemoveAt(i)
            _groups.Remove(g.Entry)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Current().Count
            End Get
        End Property

        ''' <summary>A group by its index (0-based) or its name (any case).</summary>
        Public Function Item(Index As Object) As AcadMenuGroup
            Dim list = Current()
            If TypeOf Index Is String Then
                Dim g = list.FirstOrDefault(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                If g Is Nothing Then Throw InvalidArgument(CStr(Index))
                Return g
            End If
            If Index IsNot Nothing AndAlso IsNumeric(Index) Then
                Dim i = CInt(Index)
                If i >= 0 AndAlso i < list.Count Then Return list(i)
            End If
            Throw InvalidArgument(If(Index, "").ToString())
        End Function

        ''' <summary>
        ''' Loads a customization file (a full path, or a name found on the support path). With BaseMenu True it becomes
        ''' the main customization in place of the current one; otherwise it is added as a partial group.
        ''' </summary>
        Public Function Load(MenuFileName As String, Optional BaseMenu As Object = Nothing) As AcadMenuGroup
            If String.IsNullOrEmpty(MenuFileName) Then Throw InvalidArgument("MenuFileName")
            Dim file = Customization.CuixFiles.Resolve(MenuFileName)
            If Not IO.File.Exists(file) Then
                file = AcadApp.FindSupportFile(MenuFileName)
                If file Is Nothing Then Throw New COMException("Menu file not found: " & MenuFileName, &H80004005)
            End If
            file = Path.GetFullPath(file)
            Dim section As New Customization.CustomizationSection(file)
            Dim list = Current()
            If list.Any(Function(x) String.Equals(x.Name, section.MenuGroup.Name, StringComparison.OrdinalIgnoreCase)) Then
                Throw New COMException("Menu group " & section.MenuGroup.Name & " is already loaded", &H80004005)
            End If
            Dim asBase = BaseMenu IsNot Nothing AndAlso TypeOf BaseMenu IsNot Reflection.Missing AndAlso CBool(BaseMenu)
            Dim entries = AcadApp.LoadedMenuGroups
            If asBase Then
                _groups.Remove(entries(0))
                entries(0) = file
            Else
                entries.Add(file)
            End If
            Return Current().First(Function(x) String.Equals(x.Entry, file, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function GetEnumerator() As IEnumerator(Of AcadMenuGroup) Implements IEnumerable(Of AcadMenuGroup).GetEnumerator
            Return Current().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class AcadMenuGroup
        Private ReadOnly _owner As AcadMenuGroups
        Friend ReadOnly Entry As String
        Public ReadOnly Property Name As String
        Public ReadOnly Property Toolbars As AcadToolbars

        Friend Sub New(owner As AcadMenuGroups, entry As String)
            _owner = owner : Me.Entry = entry
            Toolbars = New AcadToolbars()
            Dim file = If(entry.EndsWith(".cuix", StringComparison.OrdinalIgnoreCase) OrElse entry.IndexOfAny({"\"c, "/"c}) >= 0,
                          ResolveEntry(entry), Nothing)
            If file Is Nothing Then
                Name = If(entry.IndexOfAny({"\"c, "/"c, "."c}) >= 0, Path.GetFileNameWithoutExtension(entry.Replace("\"c, "/"c)), entry)
                Return
            End If
            Dim section As Customization.CustomizationSection
            Try
                section = New Customization.CustomizationSection(file)
            Catch ex As Exception
                ' A file that is not a customization file of the stand-in gives a group without toolbars.
                Name = Path.GetFileNameWithoutExtension(file)
                Return
            End Try
            Name = section.MenuGroup.Name
            For Each t In section.MenuGroup.Toolbars
                Toolbars.Items.Add(New AcadToolbar(Toolbars, t.Name, t.ToolbarVisible = Customization.ToolbarVisible.Show))
            Next
        End Sub

        Private Shared Function ResolveEntry(entry As String) As String
            Dim f = Customization.CuixFiles.Resolve(entry)
            If File.Exists(f) Then Return Path.GetFullPath(f)
            Return AcadApp.FindSupportFile(entry)
        End Function

        Public ReadOnly Property Type As AcMenuGroupType
            Get
                Return _owner.GroupTypeOf(Me)
            End Get
        End Property

        Public Sub Unload()
            _owner.Remove(Me)
        End Sub
    End Class

    Public Class AcadToolbars
        Implements IEnumerable(Of AcadToolbar)

        Friend ReadOnly Items As New List(Of AcadToolbar)

        Friend Sub New()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        ''' <summary>A toolbar by its index (0-based) or its name (any case).</summary>
        Public Function Item(Index As Object) As AcadToolbar
            If TypeOf Index Is String Then
                Dim t = Items.FirstOrDefault(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                If t Is Nothing Then Throw InvalidArgument(CStr(Index))
                Return t
            End If
            If Index IsNot Nothing AndAlso IsNumeric(Index) Then
                Dim i = CInt(Index)
                If i >= 0 AndAlso i < Items.Count Then Return Items(i)
            End If
            Throw InvalidArgument(If(Index, "").ToString())
        End Function

        ' Enumerates a snapshot, so a toolbar can be deleted while the loop runs (as through COM).
        Public Function GetEnumerator() As IEnumerator(Of AcadToolbar) Implements IEnumerable(Of AcadToolbar).GetEnumerator
            Return Items.ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class AcadToolbar
        Private ReadOnly _owner As AcadToolbars
        Public Property Name As String
        Public Property Visible As Boolean

        Friend Sub New(owner As AcadToolbars, name As String, visible As Boolean)
            _owner = owner : Me.Name = name : Me.Visible = visible
        End Sub

        ''' <summary>Takes the toolbar out of its menu group.</summary>
        Public Sub Delete()
            _owner.Items.Remove(Me)
        End Sub
    End Class

End Namespace
