' Stand-in for AutoCAD: system variables with AutoCAD's defaults (metric drawing) and their value types.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    Friend Module SystemVariables
        ''' <summary>Variables saved in the drawing (kept per Database).</summary>
        Friend ReadOnly DatabaseDefaults As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
            {"CLAYER", "0"}, {"TEXTSTYLE", "Standard"}, {"DIMSTYLE", "Standard"}, {"CMLEADERSTYLE", "Standard"}, {"CTABLESTYLE", "Standard"},
            {"CELTYPE", "ByLayer"}, {"CECOLOR", "BYLAYER"}, {"CELTSCALE", 1.0}, {"CELWEIGHT", -1}, {"LTSCALE", 1.0}, {"PSLTSCALE", CShort(1)},
            {"MSLTSCALE", CShort(1)}, {"TEXTSIZE", 2.5}, {"TILEMODE", CShort(1)}, {"LIMMIN", New Point2d(0, 0)}, {"LIMMAX", New Point2d(420, 297)},
            {"LIMCHECK", CShort(0)}, {"INSUNITS", CShort(4)}, {"MEASUREMENT", CShort(1)}, {"LUNITS", CShort(2)}, {"LUPREC", CShort(4)},
            {"AUNITS", CShort(0)}, {"AUPREC", CShort(0)}, {"CANNOSCALE", "1:1"}, {"CTAB", "Model"}, {"INSBASE", Point3d.Origin},
            {"PDMODE", 0}, {"PDSIZE", 0.0}, {"HPSCALE", 1.0}, {"HPANG", 0.0}, {"HPNAME", "ANSI31"}, {"MIRRTEXT", CShort(0)},
            {"DIMSCALE", 1.0}, {"DIMASZ", 2.5}, {"DIMTXT", 2.5}, {"DIMDLI", 3.75}, {"DIMEXE", 1.25}, {"DIMEXO", 0.625}, {"DIMGAP", 0.625},
            {"DIMBLK", ""}, {"DIMBLK1", ""}, {"DIMBLK2", ""}, {"DIMLDRBLK", ""}, {"DIMSAH", CShort(0)}, {"DIMSE1", CShort(0)}, {"DIMSE2", CShort(0)},
            {"DIMSD1", CShort(0)}, {"DIMSD2", CShort(0)}, {"DIMTAD", CShort(1)}, {"DIMTMOVE", CShort(0)}, {"DIMTOFL", CShort(1)},
            {"DIMLUNIT", CShort(2)}, {"DIMFXLEN", 1.0}, {"DIMFXLON", CShort(0)}, {"DIMTVP", 0.0}, {"DIMLFAC", 1.0}, {"DIMDEC", CShort(2)},
            {"DIMPOST", ""}, {"DIMDSEP", "."}, {"DIMTIH", CShort(0)}, {"DIMTOH", CShort(0)}, {"DIMATFIT", CShort(3)}, {"DIMASSOC", CShort(2)},
            {"DIMTXSTY", "Standard"}, {"DIMCLRD", CShort(0)}, {"DIMCLRE", CShort(0)}, {"DIMCLRT", CShort(0)}, {"DIMZIN", CShort(8)},
            {"USERR1", 0.0}, {"USERR2", 0.0}, {"USERR3", 0.0}, {"USERR4", 0.0}, {"USERR5", 0.0},
            {"USERI1", CShort(0)}, {"USERI2", CShort(0)}, {"USERI3", CShort(0)}, {"USERI4", CShort(0)}, {"USERI5", CShort(0)},
            {"USERS1", ""}, {"USERS2", ""}, {"USERS3", ""}, {"USERS4", ""}, {"USERS5", ""},
            {"ANNOALLVISIBLE", CShort(1)}, {"ANNOAUTOSCALE", CShort(-4)}, {"MSOLESCALE", 1.0}, {"PSTYLEMODE", CShort(1)},
            {"ORTHOMODE", CShort(0)}, {"SNAPMODE", CShort(0)}, {"GRIDMODE", CShort(0)}, {"FILLMODE", CShort(1)}, {"ELEVATION", 0.0},
            {"THICKNESS", 0.0}, {"ANGBASE", 0.0}, {"ANGDIR", CShort(0)}, {"LWDISPLAY", CShort(0)}, {"INDEXCTL", CShort(0)}
        }

        ''' <summary>Variables of the program or the user's profile.</summary>
        Friend ReadOnly AppDefaults As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
            {"WSCURRENT", "製図と注釈"}, {"MENUBAR", CShort(0)}, {"SAVEFIDELITY", CShort(1)}, {"PLOTOFFSET", CShort(0)},
            {"OSNAPCOORD", CShort(2)}, {"FILEDIA", CShort(1)}, {"CMDDIA", CShort(1)}, {"CMDECHO", CShort(1)}, {"SECURELOAD", CShort(1)},
            {"ACADVER", "24.1s (LMS Tech)"}, {"PRODUCT", "AutoCAD"}, {"PROGRAM", "acad"}, {"LOCALE", "JPN"}, {"SDI", CShort(0)},
            {"PICKFIRST", CShort(1)}, {"PICKADD", CShort(2)}, {"NOMUTT", CShort(0)}, {"OSMODE", CShort(4133)}, {"CVPORT", CShort(2)},
            {"UCSVP", CShort(1)}, {"UCSFOLLOW", CShort(0)}, {"UCSICON", CShort(3)}, {"HIGHLIGHT", CShort(1)}, {"EXPERT", CShort(0)},
            {"TRUSTEDPATHS", ""}, {"TRUSTEDDOMAINS", ""}, {"QAFLAGS", CShort(0)}, {"DATE", 0.0}, {"CDATE", 0.0},
            {"VIEWSIZE", 300.0}, {"VIEWCTR", New Point3d(200, 150, 0)}, {"SCREENSIZE", New Point2d(1200, 800)},
            {"XREFNOTIFY", CShort(2)}, {"DEMANDLOAD", CShort(3)}, {"PROXYNOTICE", CShort(1)}, {"STARTUP", CShort(0)},
            {"LISPSYS", CShort(1)}, {"RIBBONSTATE", CShort(1)}, {"STATUSBAR", CShort(1)}, {"TOOLTIPS", CShort(1)},
            {"DWGCHECK", CShort(0)}, {"OPMSTATE", CShort(0)}, {"LAYLOCKFADECTL", CShort(50)}, {"ISAVEBAK", CShort(1)}
        }

        Friend Sub InitDatabaseVars(vars As Dictionary(Of String, Object))
            For Each kv In DatabaseDefaults : vars(kv.Key) = kv.Value : Next
        End Sub

        Friend Function DefaultOf(name As String) As Object
            Dim v As Object = Nothing
            If DatabaseDefaults.TryGetValue(name, v) Then Return v
            Return Nothing
        End Function
    End Module

End Namespace

Namespace Autodesk.AutoCAD.LayerManager
    ''' <summary>Stand-in for AutoCAD's layer filters: a tree of named filters.</summary>
    Public Class LayerFilter
        Public Property Name As String = ""
        ''' <summary>
        ''' This is a plain string that is never parsed, so any text is accepted. AutoCAD's
        ''' LayerFilter checks the expression when it is set and rejects one it cannot parse.
        ''' </summary>
        Public Property FilterExpression As String = ""
        Public Property Parent As LayerFilter
        Public ReadOnly Property NestedFilters As New LayerFilterCollection()
        Public Overridable ReadOnly Property AllowDelete As Boolean
            Get
                Return Parent IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property AllowNested As Boolean
            Get
                Return True
            End Get
        End Property
        Public ReadOnly Property IsIdFilter As Boolean
            Get
                Return TypeOf Me Is LayerGroup
            End Get
        End Property
    End Class

    Public Class LayerGroup
        Inherits LayerFilter
        Public ReadOnly Property LayerIds As New LayerCollection()
    End Class

    ''' <summary>The layers of a layer group, by ObjectId.</summary>
    Public Class LayerCollection
        Inherits DatabaseServices.ObjectIdCollection
    End Class

    Public Class LayerFilterCollection
        Inherits List(Of LayerFilter)
    End Class

    Public Class LayerFilterTree
        Public Property Root As LayerFilter
        Public Property Current As LayerFilter
        Public Sub New()
            Root = New LayerFilter() With {.Name = "すべて"}
            Current = Root
        End Sub
        Public Sub New(root As LayerFilter, current As LayerFilter)
            Me.Root = root : Me.Current = If(current, root)
        End Sub
    End Class
End Namespace
