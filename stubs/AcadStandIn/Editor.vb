' Stand-in for AutoCAD's managed API: Autodesk.AutoCAD.EditorInput.Editor, the command line of a document.
' Prompts read their answers from the host's input (AcadStandIn.CommandLine): a point "x,y[,z]" in the current UCS
' ("@dx,dy" relative, "d<a" polar, "*x,y" in WCS), a number, a keyword, a text; an empty line is Enter; ESC cancels.
' An entity pick is a handle or "handle@x,y"; a selection is "all", "last", "previous", handles separated by spaces,
' or a mode with its points ("w p1 p2", "c p1 p2", "f p1 p2 ...", "wp p1 p2 p3 ...", "cp p1 p2 p3 ...").
Imports System.Globalization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.EditorInput

    ''' <summary>
    ''' Nearly every prompt loops on CommandLine.Ask and returns Cancel when Ask gives Nothing,
    ''' where AutoCAD waits on the drawing window, mouse and keyboard. Bad input draws a complaint
    ''' and another ask, except that GetEntity and GetNestedEntity give Error on an empty line and
    ''' GetString accepts any line. Typed points go through TryParsePoint in the current UCS and are
    ''' stored as LastPoint, kept in WCS, so that later relative input builds on them. Selections
    ''' are worked out from entity geometry by SelectGeometry rather than from what a screen shows.
    ''' The view lives in fields of this class once EnsureView has first read it from VIEWCTR,
    ''' VIEWSIZE and SCREENSIZE.
    ''' </summary>
    Public NotInheritable Class Editor
        Private ReadOnly _doc As Document
        Private _implied As New List(Of ObjectId)
        Private _previous As New List(Of ObjectId)
        Private _lastPointWcs As Point3d
        ' the current view (center in DCS, height and width in drawing units)
        Private _viewKnown As Boolean
        Private _viewCenter As Point2d
        Private _viewHeight, _viewWidth, _viewTwist As Double
        Private _viewTarget As Point3d
        Private _viewDirection As Vector3d = Vector3d.ZAxis

        Friend Sub New(doc As Document)
            _doc = doc
        End Sub

        Public ReadOnly Property Document As Document
            Get
                Return _doc
            End Get
        End Property

        Private ReadOnly Property Db As Database
            Get
                Return _doc.Database
            End Get
        End Property

        Public ReadOnly Property IsQuiescent As Boolean
            Get
                Return Not AcadStandIn.CommandRegistry.IsRunning
            End Get
        End Property
        Public ReadOnly Property IsDragging As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property MouseHasMoved As Boolean
            Get
                ' Always False here, whereas in AutoCAD it reports real mouse movement.
                Return False
            End Get
        End Property

        ' ================================================================== messages

        Public Sub WriteMessage(message As String, ParamArray parameter As Object())
            Dim text = If(message, "")
            If parameter IsNot Nothing AndAlso parameter.Length > 0 Then text = String.Format(text, parameter)
            AcadStandIn.CommandLine.Write(text)
        End Sub

        Friend Shared Sub Complain(message As String)
            AcadStandIn.CommandLine.EnsureNewLine()
            AcadStandIn.CommandLine.Write(message.TrimStart(ControlChars.Cr, ControlChars.Lf))
        End Sub

        ' ================================================================== coordinates

        Private ReadOnly Property InPaperSpace As Boolean
            Get
                Try
                    Return Not Db.TileMode AndAlso CvPort() = 1
                Catch
                    Return False
                End Try
            End Get
        End Property

        Private Shared Function CvPort() As Integer
            Try
                Return Convert.ToInt32(Application.GetSystemVariable("CVPORT"))
            Catch
                Return 2
            End Try
        End Function

        ''' <summary>The current UCS as a matrix from UCS to WCS (the drawing's UCSORG/UCSXDIR/UCSYDIR, or the
        ''' paper-space ones while paper space is current).</summary>
        Public Property CurrentUserCoordinateSystem As Matrix3d
            Get
                Dim o As Point3d, x As Vector3d, y As Vector3d
                If InPaperSpace Then
                    o = Db.Pucsorg : x = Db.Pucsxdir : y = Db.Pucsydir
                Else
                    o = Db.Ucsorg : x = Db.Ucsxdir : y = Db.Ucsydir
                End If
                x = x.GetNormal() : y = y.GetNormal()
                Return Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis, o, x, y, x.CrossProduct(y))
            End Get
            Set(value As Matrix3d)
                ' VIEWCTR is a point of the UCS: the same point of the drawing, given in the new UCS.
                EnsureView()
                Dim viewCtr = UcsToWcs(CType(Application.GetSystemVariable("VIEWCTR"), Point3d))
                Dim cs = value.CoordinateSystem3d
                Dim x = cs.Xaxis.GetNormal(), y = cs.Yaxis.GetNormal()
                If InPaperSpace Then
                    Db.Pucsorg = cs.Origin : Db.Pucsxdir = x : Db.Pucsydir = y
                Else
                    Db.Ucsorg = cs.Origin : Db.Ucsxdir = x : Db.Ucsydir = y
                End If
                Application.SetCurrentView(WcsToUcs(viewCtr), Convert.ToDouble(Application.GetSystemVariable("VIEWSIZE")))
            End Set
        End Property

        Friend Function UcsToWcs(p As Point3d) As Point3d
            Return p.TransformBy(CurrentUserCoordinateSystem)
        End Function
        Friend Function WcsToUcs(p As Point3d) As Point3d
            Return p.TransformBy(CurrentUserCoordinateSystem.Inverse())
        End Function

        Private Property LastPoint As Point3d
            Get
                Return WcsToUcs(_lastPointWcs)
            End Get
            Set(value As Point3d)
                _lastPointWcs = UcsToWcs(value)
            End Set
        End Property

        Friend Shared Function ParseNumber(s As String, ByRef v As Double) As Boolean
            ' Only plain decimal numbers (with an optional exponent) are read here; AutoCAD also
            ' accepts other input formats, such as feet and inches under architectural units.
            Return Double.TryParse(s.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, v)
        End Function

        ''' <summary>A typed point in the current UCS: "x,y[,z]", "@dx,dy[,dz]" (from the base or last
        ''' point), "[@]dist&lt;angle" (degrees), "*x,y[,z]" (WCS), "#x,y" (absolute).</summary>
        Friend Function TryParsePoint(text As String, basePoint As Point3d?, ByRef result As Point3d) As Boolean
            Dim t = text.Trim().Replace(" ", "")
            If t = "" Then Return False
            Dim relative = False, world = False
            If t.StartsWith("@") Then relative = True : t = t.Substring(1)
            If t.StartsWith("*") Then world = True : t = t.Substring(1)
            If t.StartsWith("#") Then t = t.Substring(1)
            Dim origin = If(relative, If(basePoint, LastPoint), Point3d.Origin)
            If relative AndAlso t = "" Then result = origin : Return True
            Dim p As Point3d
            If t.Contains("<") Then
                Dim parts = t.Split("<"c)
                Dim d, a As Double
                If parts.Length <> 2 OrElse Not ParseNumber(parts(0), d) OrElse Not ParseNumber(parts(1), a) Then Return False
                a = a * Math.PI / 180
                p = New Point3d(origin.X + d * Math.Cos(a), origin.Y + d * Math.Sin(a), origin.Z)
            Else
                Dim parts = t.Split(","c)
                If parts.Length < 2 OrElse parts.Length > 3 Then Return False
                Dim x, y, z As Double
                If Not ParseNumber(parts(0), x) OrElse Not ParseNumber(parts(1), y) Then Return False
                If parts.Length = 3 AndAlso Not ParseNumber(parts(2), z) Then Return False
                p = If(relative, New Point3d(origin.X + x, origin.Y + y, origin.Z + z), New Point3d(x, y, z))
            End If
            If world Then p = WcsToUcs(p)
            result = p
            Return True
        End Function

        ' ================================================================== points

        Public Function GetPoint(message As String) As PromptPointResult
            Return GetPoint(New PromptPointOptions(message))
        End Function

        Public Function GetPoint(options As PromptPointOptions) As PromptPointResult
            Dim b As Point3d? = If(options.UseBasePoint, options.BasePoint, CType(Nothing, Point3d?))
            Return AcquirePointUcs(options.PromptText(), options.Keywords, options.AllowNone, b, options.AllowArbitraryInput)
        End Function

        Public Function GetCorner(message As String, basePoint As Point3d) As PromptPointResult
            Return GetCorner(New PromptCornerOptions(message, basePoint))
        End Function

        Public Function GetCorner(options As PromptCornerOptions) As PromptPointResult
            Return AcquirePointUcs(options.PromptText(), options.Keywords, options.AllowNone, options.BasePoint, options.AllowArbitraryInput)
        End Function

        ''' <summary>Reads a point (UCS) or a keyword.</summary>
        Friend Function AcquirePointUcs(prompt As String, keywords As KeywordCollection, allowNone As Boolean, basePoint As Point3d?, arbitrary As Boolean) As PromptPointResult
            Do
                Dim line = AcadStandIn.CommandLine.Ask(prompt)
                If line Is Nothing Then Return New PromptPointResult(PromptStatus.Cancel)
                Dim t = line.Trim()
                If t = "" Then
                    If Not String.IsNullOrEmpty(keywords.Default) Then Return New PromptPointResult(PromptStatus.Keyword, keywords.Default)
                    If allowNone Then Return New PromptPointResult(PromptStatus.None)
                    Complain("Point or option keyword required.")
                    Continue Do
                End If
                Dim p As Point3d
                If TryParsePoint(t, basePoint, p) Then
                    LastPoint = p
                    Return New PromptPointResult(p)
                End If
                Dim k = keywords.Match(t)
                If k IsNot Nothing Then Return New PromptPointResult(PromptStatus.Keyword, k.GlobalName)
                ' An object snap override ("_NOD", "END", ...) asks for its point again; a typed point is taken as typed.
                If IsOsnapOverride(t) Then prompt = "of " : Continue Do
                If arbitrary Then Return New PromptPointResult(PromptStatus.Other, t)
                Complain("Point or option keyword required.")
            Loop
        End Function

        Private Shared Function IsOsnapOverride(t As String) As Boolean
            Dim n = t.TrimStart("_"c).ToUpperInvariant()
            Return n.Length >= 3 AndAlso {"ENDPOINT", "MIDPOINT", "CENTER", "NODE", "QUADRANT", "INTERSECTION", "INSERTION", "PERPENDICULAR", "TANGENT", "NEAREST", "NONE", "APPINT", "EXTENSION", "PARALLEL", "GCENTER"}.Any(Function(o) o.StartsWith(n))
        End Function

        ' ================================================================== numbers, texts, keywords

        Public Function GetInteger(message As String) As PromptIntegerResult
            Return GetInteger(New PromptIntegerOptions(message))
        End Function

        Public Function GetInteger(options As PromptIntegerOptions) As PromptIntegerResult
            Do
                Dim line = AcadStandIn.CommandLine.Ask(options.PromptText())
                If line Is Nothing Then Return New PromptIntegerResult(PromptStatus.Cancel)
                Dim t = line.Trim()
                If t = "" Then
                    If options.UseDefaultValue Then Return New PromptIntegerResult(options.DefaultValue)
                    If Not String.IsNullOrEmpty(options.Keywords.Default) Then Return New PromptIntegerResult(PromptStatus.Keyword, options.Keywords.Default)
                    If options.AllowNone Then Return New PromptIntegerResult(PromptStatus.None)
                    Complain("Requires an integer value.")
                    Continue Do
                End If
                Dim v As Integer
                If Integer.TryParse(t, NumberStyles.Integer, CultureInfo.InvariantCulture, v) Then
                    Dim why = CheckNumber(v, options.AllowZero, options.AllowNegative)
                    If why Is Nothing AndAlso (v < options.LowerLimit OrElse v > options.UpperLimit) Then
                        why = "Requires an integer between " & options.LowerLimit & " and " & options.UpperLimit & "."
                    End If
                    If why Is Nothing Then Return New PromptIntegerResult(v)
                    Complain(why)
                    Continue Do
                End If
                Dim k = options.Keywords.Match(t)
                If k IsNot Nothing Then Return New PromptIntegerResult(PromptStatus.Keyword, k.GlobalName)
                If options.AllowArbitraryInput Then Return New PromptIntegerResult(PromptStatus.Other, t)
                Complain("Requires an integer value.")
            Loop
        End Function

        Friend Shared Function CheckNumber(v As Double, allowZero As Boolean, allowNegative As Boolean) As String
            If Not allowZero AndAlso v = 0 Then Return If(allowNegative, "Value must be nonzero.", "Value must be positive and nonzero.")
            If Not allowNegative AndAlso v < 0 Then Return If(allowZero, "Value must be positive.", "Value must be positive and nonzero.")
            Return Nothing
        End Function

        Public Function GetDouble(message As String) As PromptDoubleResult
            Return GetDouble(New PromptDoubleOptions(message))
        End Function

        Public Function GetDouble(options As PromptDoubleOptions) As PromptDoubleResult
            Return ReadDouble(options, "Requires numeric value.", Nothing)
        End Function

        ''' <summary>The number prompts: a number, Enter, a keyword, or (for distances and angles) points.</summary>
        Private Function ReadDouble(options As PromptDoubleOptions, complaint As String, fromPoint As Func(Of Point3d, PromptDoubleResult)) As PromptDoubleResult
            Do
                Dim line = AcadStandIn.CommandLine.Ask(options.PromptText())
                If line Is Nothing Then Return New PromptDoubleResult(PromptStatus.Cancel)
                Dim t = line.Trim()
                If t = "" Then
                    If options.UseDefaultValue Then Return New PromptDoubleResult(options.DefaultValue)
                    If Not String.IsNullOrEmpty(options.Keywords.Default) Then Return New PromptDoubleResult(PromptStatus.Keyword, options.Keywords.Default)
                    If options.AllowNone Then Return New PromptDoubleResult(PromptStatus.None)
                    Complain(complaint)
                    Continue Do
                End If
                Dim v As Double
                Dim r As PromptDoubleResult = Nothing
                If ParseNumber(t, v) Then
                    ' A typed angle is always read as decimal degrees here, e.g. "90" gives π/2;
                    ' AutoCAD reads it in the angular units AUNITS sets.
                    If TypeOf options Is PromptAngleOptions Then v = v * Math.PI / 180
                    r = New PromptDoubleResult(v)
                ElseIf fromPoint IsNot Nothing Then
                    Dim p As Point3d
                    Dim bp = BaseOf(options)
                    If TryParsePoint(t, bp, p) Then
                        LastPoint = p
                        r = fromPoint(p)
                        If r.Status <> PromptStatus.OK Then Return r
                    End If
                End If
                If r IsNot Nothing Then
                    Dim why = If(TypeOf options Is PromptAngleOptions, Nothing, CheckNumber(r.Value, options.AllowZero, options.AllowNegative))
                    If why Is Nothing Then Return r
                    Complain(why)
                    Continue Do
                End If
                Dim k = options.Keywords.Match(t)
                If k IsNot Nothing Then Return New PromptDoubleResult(PromptStatus.Keyword, k.GlobalName)
                If options.AllowArbitraryInput Then Return New PromptDoubleResult(PromptStatus.Other, t)
                Complain(complaint)
            Loop
        End Function

        Private Shared Function BaseOf(options As PromptDoubleOptions) As Point3d?
            Dim d = TryCast(options, PromptDistanceOptions)
            If d IsNot Nothing AndAlso d.UseBasePoint Then Return d.BasePoint
            Dim a = TryCast(options, PromptAngleOptions)
            If a IsNot Nothing AndAlso a.UseBasePoint Then Return a.BasePoint
            Return Nothing
        End Function

        Public Function GetDistance(message As String) As PromptDoubleResult
            Return GetDistance(New PromptDistanceOptions(message))
        End Function

        Public Function GetDistance(options As PromptDistanceOptions) As PromptDoubleResult
            Return ReadDouble(options, "Requires numeric distance or two points.",
                Function(p As Point3d) As PromptDoubleResult
                    Dim a As Point3d, b As Point3d
                    If options.UseBasePoint Then
                        a = options.BasePoint : b = p
                    Else
                        Dim second = AcquirePointUcs("Specify second point: ", New KeywordCollection(), False, p, False)
                        If second.Status <> PromptStatus.OK Then Return New PromptDoubleResult(second.Status, second.StringResult)
                        a = p : b = second.Value
                    End If
                    If options.Only2d Then Return New PromptDoubleResult(Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2))
                    Return New PromptDoubleResult(a.DistanceTo(b))
                End Function)
        End Function

        Public Function GetAngle(message As String) As PromptDoubleResult
            Return GetAngle(New PromptAngleOptions(message))
        End Function

        Public Function GetAngle(options As PromptAngleOptions) As PromptDoubleResult
            Return ReadDouble(options, "Requires valid numeric angle or second point.",
                Function(p As Point3d) As PromptDoubleResult
                    Dim a As Point3d, b As Point3d
                    If options.UseBasePoint Then
                        a = options.BasePoint : b = p
                    Else
                        Dim second = AcquirePointUcs("Specify second point: ", New KeywordCollection(), False, p, False)
                        If second.Status <> PromptStatus.OK Then Return New PromptDoubleResult(second.Status, second.StringResult)
                        a = p : b = second.Value
                    End If
                    ' Measured counterclockwise from the UCS X axis without ANGBASE, and
                    ' normalised into 0 to 2π (e.g. a second point straight below the first gives
                    ' 3π/2); AutoCAD's GetAngle measures from the ANGBASE direction.
                    Dim ang = Math.Atan2(b.Y - a.Y, b.X - a.X)
                    If ang < 0 Then ang += 2 * Math.PI
                    Return New PromptDoubleResult(ang)
                End Function)
        End Function

        Public Function GetString(message As String) As PromptResult
            Return GetString(New PromptStringOptions(message))
        End Function

        Public Function GetString(options As PromptStringOptions) As PromptResult
            Dim line = AcadStandIn.CommandLine.Ask(options.PromptText())
            If line Is Nothing Then Return New PromptResult(PromptStatus.Cancel)
            ' Without AllowSpaces the whole line is still taken, inner spaces included, so "a b"
            ' returns "a b"; in AutoCAD a space ends the input there and would return "a".
            Dim t = If(options.AllowSpaces, line, line.Trim())
            If t.Trim() = "" Then
                If options.UseDefaultValue Then Return New PromptResult(PromptStatus.OK, options.DefaultValue)
                Return New PromptResult(PromptStatus.OK, "")
            End If
            Return New PromptResult(PromptStatus.OK, t)
        End Function

        Public Function GetKeywords(message As String, ParamArray globalKeywords As String()) As PromptResult
            Dim o As New PromptKeywordOptions(message)
            For Each k In globalKeywords
                o.Keywords.Add(k)
            Next
            Return GetKeywords(o)
        End Function

        Public Function GetKeywords(options As PromptKeywordOptions) As PromptResult
            Do
                Dim line = AcadStandIn.CommandLine.Ask(options.PromptText())
                If line Is Nothing Then Return New PromptResult(PromptStatus.Cancel)
                Dim t = line.Trim()
                If t = "" Then
                    If Not String.IsNullOrEmpty(options.Keywords.Default) Then Return New PromptResult(PromptStatus.OK, options.Keywords.Default)
                    If options.AllowNone Then Return New PromptResult(PromptStatus.None)
                    Complain("Invalid option keyword.")
                    Continue Do
                End If
                Dim k = options.Keywords.Match(t)
                If k IsNot Nothing Then Return New PromptResult(PromptStatus.OK, k.GlobalName)
                If options.AllowArbitraryInput Then Return New PromptResult(PromptStatus.OK, t)
                Complain("Invalid option keyword.")
            Loop
        End Function

        ' ================================================================== entities

        ''' <summary>An object of this drawing by its handle (as Handle.ToString prints it), else Null.</summary>
        Friend Function IdFromHandle(hex As String) As ObjectId
            Dim h As Long
            If String.IsNullOrEmpty(hex) OrElse Not Long.TryParse(hex.Trim(), NumberStyles.AllowHexSpecifier, CultureInfo.InvariantCulture, h) Then Return ObjectId.Null
            Try
                Dim id = Db.GetObjectId(False, New Handle(h), 0)
                If id.IsNull OrElse id.IsErased Then Return ObjectId.Null
                Return id
            Catch
                Return ObjectId.Null
            End Try
        End Function

        ''' <summary>Splits "handle@x,y" into the object and the picked point (UCS).</summary>
        Private Function ParsePick(text As String, ByRef id As ObjectId, ByRef picked As Point3d?) As Boolean
            Dim t = text.Trim()
            picked = Nothing
            Dim at = t.IndexOf("@"c)
            Dim hex = If(at >= 0, t.Substring(0, at), t)
            If at >= 0 Then
                Dim p As Point3d
                If Not TryParsePoint(t.Substring(at + 1), Nothing, p) Then Return False
                picked = p
            End If
            id = IdFromHandle(hex)
            Return Not id.IsNull
        End Function

        ''' <summary>Whether the object is an entity of model space or of a layout (what a pick can reach).</summary>
        Private Shared Function IsSpaceEntity(id As ObjectId) As Boolean
            Dim e = TryCast(id.Obj, Entity)
            If e Is Nothing Then Return False
            Dim owner = TryCast(e.OwnerId.Obj, BlockTableRecord)
            Return owner IsNot Nothing AndAlso owner.IsLayout
        End Function

        ''' <summary>A point on the entity for a pick without a point: mid-length of a curve, else the middle
        ''' of its extents, else its position (UCS).</summary>
        Private Function PointOn(e As Entity) As Point3d
            Dim w As Point3d? = Nothing
            Try
                Dim pieces = e.Pieces()
                If pieces IsNot Nothing AndAlso pieces.Count > 0 Then
                    Dim half = pieces.Sum(Function(p) p.Length) / 2
                    For Each pc In pieces
                        If half <= pc.Length + 0.000000001 Then w = pc.PointAt(Math.Min(half, pc.Length)) : Exit For
                        half -= pc.Length
                    Next
                End If
            Catch
            End Try
            If Not w.HasValue Then
                Try
                    Dim ext = e.GeometricExtents
                    w = New Point3d((ext.MinPoint.X + ext.MaxPoint.X) / 2, (ext.MinPoint.Y + ext.MaxPoint.Y) / 2, (ext.MinPoint.Z + ext.MaxPoint.Z) / 2)
                Catch
                End Try
            End If
            If Not w.HasValue Then
                For Each name In {"Position", "StartPoint", "Center", "Location"}
                    Try
                        Dim pi = e.GetType().GetProperty(name)
                        If pi IsNot Nothing AndAlso pi.PropertyType Is GetType(Point3d) Then w = CType(pi.GetValue(e, Nothing), Point3d) : Exit For
                    Catch
                    End Try
                Next
            End If
            Return WcsToUcs(If(w, Point3d.Origin))
        End Function

        Private Function OnLockedLayer(e As Entity) As Boolean
            Try
                Dim lt = DirectCast(Db.LayerTableId.Obj, LayerTable)
                If Not lt.Has(e.Layer) Then Return False
                Return DirectCast(lt(e.Layer).Obj, LayerTableRecord).IsLocked
            Catch
                Return False
            End Try
        End Function

        Public Function GetEntity(message As String) As PromptEntityResult
            Return GetEntity(New PromptEntityOptions(message))
        End Function

        Public Function GetEntity(options As PromptEntityOptions) As PromptEntityResult
            Dim prompt = options.PromptText()
            If prompt = "" Then prompt = "Select object: "
            Do
                Dim line = AcadStandIn.CommandLine.Ask(prompt)
                If line Is Nothing Then Return New PromptEntityResult(PromptStatus.Cancel)
                Dim t = line.Trim()
                If t = "" Then
                    If Not String.IsNullOrEmpty(options.Keywords.Default) Then Return New PromptEntityResult(PromptStatus.Keyword, options.Keywords.Default)
                    If options.AllowNone Then Return New PromptEntityResult(PromptStatus.None)
                    Return New PromptEntityResult(PromptStatus.Error)
                End If
                Dim k = options.Keywords.Match(t)
                If k IsNot Nothing Then Return New PromptEntityResult(PromptStatus.Keyword, k.GlobalName)
                Dim id As ObjectId, picked As Point3d?
                If Not ParsePick(t, id, picked) OrElse Not IsSpaceEntity(id) Then
                    Complain("*Invalid selection*")
                    Continue Do
                End If
                Dim e = DirectCast(id.Obj, Entity)
                If Not options.IsAllowed(e) Then
                    Complain(If(options.RejectMessage = "", "*Invalid selection*", options.RejectMessage))
                    Continue Do
                End If
                If Not options.AllowObjectOnLockedLayer AndAlso OnLockedLayer(e) Then
                    Complain("1 was on a locked layer.")
                    Continue Do
                End If
                Dim pt = If(picked, PointOn(e))
                LastPoint = pt
                Return New PromptEntityResult(id, pt)
            Loop
        End Function

        Public Function GetNestedEntity(message As String) As PromptNestedEntityResult
            Return GetNestedEntity(New PromptNestedEntityOptions(message))
        End Function

        ''' <summary>A nested pick: the handle of an entity of a space or of a block definition; for the
        ''' latter the first reference to the block in a space is the container.</summary>
        Public Function GetNestedEntity(options As PromptNestedEntityOptions) As PromptNestedEntityResult
            Dim prompt = options.PromptText()
            If prompt = "" Then prompt = "Select nested object: "
            Do
                Dim line = AcadStandIn.CommandLine.Ask(prompt)
                If line Is Nothing Then Return New PromptNestedEntityResult(PromptStatus.Cancel)
                Dim t = line.Trim()
                If t = "" Then
                    If options.AllowNone Then Return New PromptNestedEntityResult(PromptStatus.None)
                    Return New PromptNestedEntityResult(PromptStatus.Error)
                End If
                Dim k = options.Keywords.Match(t)
                If k IsNot Nothing Then Return New PromptNestedEntityResult(PromptStatus.Keyword, k.GlobalName)
                Dim id As ObjectId, picked As Point3d?
                If Not ParsePick(t, id, picked) OrElse TypeOf id.Obj IsNot Entity Then
                    Complain("*Invalid selection*")
                    Continue Do
                End If
                Dim e = DirectCast(id.Obj, Entity)
                Dim xform = Matrix3d.Identity
                Dim containers As New List(Of ObjectId)
                Dim owner = TryCast(e.OwnerId.Obj, BlockTableRecord)
                Dim guard = 0
                While owner IsNot Nothing AndAlso Not owner.IsLayout AndAlso guard < 16
                    guard += 1
                    Dim refs = owner.GetBlockReferenceIds(True, False)
                    If refs.Count = 0 Then Exit While
                    ' The first reference found stands for the container, whatever the user meant;
                    ' in AutoCAD the containers are the references actually picked through on
                    ' screen.
                    Dim br = DirectCast(refs(0).Obj, BlockReference)
                    containers.Add(br.ObjectId)
                    xform = br.BlockTransform * xform
                    owner = TryCast(br.OwnerId.Obj, BlockTableRecord)
                End While
                Dim pt As Point3d
                If picked.HasValue Then
                    pt = picked.Value
                Else
                    pt = PointOn(e)
                    pt = WcsToUcs(UcsToWcs(pt).TransformBy(xform))
                End If
                Return New PromptNestedEntityResult(id, pt, xform, containers.ToArray())
            Loop
        End Function

        ' ================================================================== selection

        ''' <summary>Entities of model space and of every layout.</summary>
        Private Function AllSpaceEntities() As List(Of ObjectId)
            Dim res As New List(Of ObjectId)
            Dim bt = DirectCast(Db.BlockTableId.Obj, BlockTable)
            Dim ms = DirectCast(bt(BlockTableRecord.ModelSpace).Obj, BlockTableRecord)
            res.AddRange(ms)
            For Each btrId As ObjectId In bt
                Dim btr = TryCast(btrId.Obj, BlockTableRecord)
                If btr Is Nothing OrElse btr Is ms OrElse Not btr.IsLayout OrElse btrId.IsErased Then Continue For
                res.AddRange(btr)
            Next
            Return res
        End Function

        ''' <summary>The space the user works in now: model space, or the current layout's paper space.</summary>
        Private Function CurrentSpace() As BlockTableRecord
            Dim bt = DirectCast(Db.BlockTableId.Obj, BlockTable)
            If InPaperSpace Then
                Try
                    Return DirectCast(Db.CurrentSpaceId.Obj, BlockTableRecord)
                Catch
                End Try
            End If
            Return DirectCast(bt(BlockTableRecord.ModelSpace).Obj, BlockTableRecord)
        End Function

        Private Function CurrentSpaceEntities() As List(Of ObjectId)
            Return CurrentSpace().Cast(Of ObjectId)().ToList()
        End Function

        Private Shared Function Filtered(ids As IEnumerable(Of ObjectId), filter As SelectionFilter) As List(Of ObjectId)
            Dim res As New List(Of ObjectId)
            For Each id In ids
                If id.IsNull OrElse id.IsErased Then Continue For
                Dim e = TryCast(id.Obj, Entity)
                If e Is Nothing Then Continue For
                If filter IsNot Nothing AndAlso Not filter.Accepts(e) Then Continue For
                If Not res.Contains(id) Then res.Add(id)
            Next
            Return res
        End Function

        Private Shared Function ResultOf(ids As List(Of ObjectId), method As SelectionMethod) As PromptSelectionResult
            If ids Is Nothing OrElse ids.Count = 0 Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Return New PromptSelectionResult(PromptStatus.OK, New SelectionSet(ids.Select(Function(i) New SelectedObject(i, method, IntPtr.Zero))))
        End Function

        Public Function SelectAll() As PromptSelectionResult
            Return SelectAll(Nothing)
        End Function

        Public Function SelectAll(filter As SelectionFilter) As PromptSelectionResult
            Return ResultOf(Filtered(AllSpaceEntities(), filter), SelectionMethod.NonGraphical)
        End Function

        Public Function SelectImplied() As PromptSelectionResult
            Dim ids = Filtered(_implied, Nothing)
            Return ResultOf(ids, SelectionMethod.PickPoint)
        End Function

        Public Sub SetImpliedSelection(selectedObjects As ObjectId())
            _implied = New List(Of ObjectId)(If(selectedObjects, {}))
        End Sub

        Public Sub SetImpliedSelection(selectionSet As SelectionSet)
            SetImpliedSelection(If(selectionSet Is Nothing, {}, selectionSet.GetObjectIds()))
        End Sub

        Friend Sub ClearImpliedSelection()
            _implied = New List(Of ObjectId)
        End Sub

        Public Function SelectLast() As PromptSelectionResult
            Dim last = LastEntity()
            If last.IsNull Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Return ResultOf(New List(Of ObjectId) From {last}, SelectionMethod.NonGraphical)
        End Function

        Private Function LastEntity() As ObjectId
            Dim ids = CurrentSpaceEntities()
            Return If(ids.Count = 0, ObjectId.Null, ids(ids.Count - 1))
        End Function

        Public Function SelectPrevious() As PromptSelectionResult
            Return ResultOf(Filtered(_previous, Nothing), SelectionMethod.NonGraphical)
        End Function

        Public Function SelectWindow(pt1 As Point3d, pt2 As Point3d) As PromptSelectionResult
            Return SelectWindow(pt1, pt2, Nothing)
        End Function
        Public Function SelectWindow(pt1 As Point3d, pt2 As Point3d, filter As SelectionFilter) As PromptSelectionResult
            Return ResultOf(Filtered(InArea(Rect(pt1, pt2), False), filter), SelectionMethod.Window)
        End Function
        Public Function SelectCrossingWindow(pt1 As Point3d, pt2 As Point3d) As PromptSelectionResult
            Return SelectCrossingWindow(pt1, pt2, Nothing)
        End Function
        Public Function SelectCrossingWindow(pt1 As Point3d, pt2 As Point3d, filter As SelectionFilter) As PromptSelectionResult
            Return ResultOf(Filtered(InArea(Rect(pt1, pt2), True), filter), SelectionMethod.Crossing)
        End Function
        Public Function SelectCrossingWindow(pt1 As Point3d, pt2 As Point3d, filter As SelectionFilter, forceSubEntitySelection As Boolean) As PromptSelectionResult
            ' forceSubEntitySelection is ignored here, while AutoCAD uses it to force subentity
            ' selection.
            Return SelectCrossingWindow(pt1, pt2, filter)
        End Function
        Public Function SelectWindowPolygon(polygon As Point3dCollection) As PromptSelectionResult
            Return SelectWindowPolygon(polygon, Nothing)
        End Function
        Public Function SelectWindowPolygon(polygon As Point3dCollection, filter As SelectionFilter) As PromptSelectionResult
            Return ResultOf(Filtered(InArea(Flat(polygon), False), filter), SelectionMethod.Window)
        End Function
        Public Function SelectCrossingPolygon(polygon As Point3dCollection) As PromptSelectionResult
            Return SelectCrossingPolygon(polygon, Nothing)
        End Function
        Public Function SelectCrossingPolygon(polygon As Point3dCollection, filter As SelectionFilter) As PromptSelectionResult
            Return ResultOf(Filtered(InArea(Flat(polygon), True), filter), SelectionMethod.Crossing)
        End Function
        Public Function SelectFence(fence As Point3dCollection) As PromptSelectionResult
            Return SelectFence(fence, Nothing)
        End Function
        Public Function SelectFence(fence As Point3dCollection, filter As SelectionFilter) As PromptSelectionResult
            Return ResultOf(Filtered(OnFence(Flat(fence)), filter), SelectionMethod.Fence)
        End Function
        Public Function SelectAtPoint(point As Point3d) As PromptSelectionResult
            Return SelectAtPoint(point, Nothing)
        End Function
        Public Function SelectAtPoint(point As Point3d, filter As SelectionFilter) As PromptSelectionResult
            ' The pick box here is a square 1% of the view height wide (view height 300 gives d =
            ' 1.5, a 3-unit square), not sized by PICKBOX as in AutoCAD; only the first entity it
            ' crosses is kept.
            Dim d = 0.005 * ViewHeight()
            Dim r = Rect(New Point3d(point.X - d, point.Y - d, 0), New Point3d(point.X + d, point.Y + d, 0))
            Dim hit = InArea(r, True)
            If hit.Count > 1 Then hit = hit.Take(1).ToList()
            Return ResultOf(Filtered(hit, filter), SelectionMethod.PickPoint)
        End Function

        Private Shared Function Rect(a As Point3d, b As Point3d) As List(Of Point2d)
            Return SelectGeometry.Rect(New Point2d(a.X, a.Y), New Point2d(b.X, b.Y))
        End Function

        Private Shared Function Flat(pts As Point3dCollection) As List(Of Point2d)
            Dim res As New List(Of Point2d)
            For Each p As Point3d In pts
                res.Add(New Point2d(p.X, p.Y))
            Next
            Return res
        End Function

        ''' <summary>Entities of the current space inside (window) or touching (crossing) a UCS area.</summary>
        Private Function InArea(area As List(Of Point2d), crossing As Boolean) As List(Of ObjectId)
            Dim toUcs = CurrentUserCoordinateSystem.Inverse()
            Dim res As New List(Of ObjectId)
            If area.Count < 3 Then Return res
            For Each id In CurrentSpaceEntities()
                Dim e = TryCast(id.Obj, Entity)
                If e IsNot Nothing AndAlso SelectGeometry.InArea(e, toUcs, area, crossing) Then res.Add(id)
            Next
            Return res
        End Function

        Private Function OnFence(fence As List(Of Point2d)) As List(Of ObjectId)
            Dim toUcs = CurrentUserCoordinateSystem.Inverse()
            Dim res As New List(Of ObjectId)
            If fence.Count < 2 Then Return res
            For Each id In CurrentSpaceEntities()
                Dim e = TryCast(id.Obj, Entity)
                If e IsNot Nothing AndAlso SelectGeometry.CrossesFence(e, toUcs, fence) Then res.Add(id)
            Next
            Return res
        End Function

        Public Function GetSelection() As PromptSelectionResult
            Return GetSelection(New PromptSelectionOptions(), Nothing)
        End Function
        Public Function GetSelection(filter As SelectionFilter) As PromptSelectionResult
            Return GetSelection(New PromptSelectionOptions(), filter)
        End Function
        Public Function GetSelection(options As PromptSelectionOptions) As PromptSelectionResult
            Return GetSelection(options, Nothing)
        End Function

        ''' <summary>Asks for objects: one input line gives the whole selection (see the top of this file).
        ''' A command with UsePickSet takes the pickfirst set instead, without asking.</summary>
        Public Function GetSelection(options As PromptSelectionOptions, filter As SelectionFilter) As PromptSelectionResult
            If options Is Nothing Then options = New PromptSelectionOptions()
            If _implied.Count > 0 AndAlso AcadStandIn.CommandRegistry.CurrentUsesPickSet Then
                Dim pre = Filtered(_implied, filter)
                ClearImpliedSelection()
                If pre.Count > 0 Then
                    _previous = pre
                    Return ResultOf(pre, SelectionMethod.PickPoint)
                End If
            End If
            Dim prompt = If(String.IsNullOrEmpty(options.MessageForAdding), "Select objects: ", options.MessageForAdding)
            If options.Keywords.Count > 0 AndAlso Not prompt.Contains("[") Then
                prompt = prompt.TrimEnd(" "c, ":"c, "："c) & " " & options.Keywords.GetDisplayString(True) & ": "
            End If
            Do
                Dim line = AcadStandIn.CommandLine.Ask(prompt)
                If line Is Nothing Then Return New PromptSelectionResult(PromptStatus.Cancel, Nothing)
                Dim t = line.Trim()
                If t = "" Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
                Dim kw = options.Keywords.Match(t)
                Dim picked As List(Of ObjectId) = Nothing
                Dim method = SelectionMethod.PickPoint
                If kw IsNot Nothing Then
                    Dim e = options.RaiseKeyword(options, kw.GlobalName)
                    If e Is Nothing Then Return New PromptSelectionResult(PromptStatus.Keyword, Nothing)
                    picked = e.Added
                Else
                    picked = ParseSelection(t, method)
                End If
                If picked Is Nothing Then
                    Complain("*Invalid selection*")
                    Continue Do
                End If
                Dim found = Filtered(picked, Nothing)
                Dim accepted = Filtered(found, filter)
                If options.RejectObjectsOnLockedLayers Then accepted = accepted.Where(Function(i) Not OnLockedLayer(DirectCast(i.Obj, Entity))).ToList()
                If options.RejectPaperspaceViewport Then accepted = accepted.Where(Function(i) Not IsPaperVport(i)).ToList()
                Dim msg = found.Count & " found"
                If found.Count > accepted.Count Then msg &= ", " & (found.Count - accepted.Count) & If(found.Count - accepted.Count = 1, " was", " were") & " filtered out"
                Complain(msg)
                If accepted.Count = 0 Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
                _previous = accepted
                Return ResultOf(accepted, method)
            Loop
        End Function

        Private Function IsPaperVport(id As ObjectId) As Boolean
            Return TypeOf id.Obj Is Viewport AndAlso id = Db.PaperSpaceVportId
        End Function

        ''' <summary>The objects a selection line names, or Nothing when the line is not a selection.</summary>
        Private Function ParseSelection(text As String, ByRef method As SelectionMethod) As List(Of ObjectId)
            Dim tokens = text.Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            Dim res As New List(Of ObjectId)
            Dim i = 0
            While i < tokens.Length
                Dim tok = tokens(i).ToUpperInvariant()
                i += 1
                Select Case tok
                    Case "ALL"
                        res.AddRange(CurrentSpaceEntities()) : method = SelectionMethod.NonGraphical
                    Case "LAST", "L"
                        Dim l = LastEntity()
                        If Not l.IsNull Then res.Add(l)
                        method = SelectionMethod.NonGraphical
                    Case "PREVIOUS", "P"
                        res.AddRange(_previous) : method = SelectionMethod.NonGraphical
                    Case "W", "WINDOW", "C", "CROSSING", "F", "FENCE", "WP", "WPOLYGON", "CP", "CPOLYGON"
                        Dim pts As New List(Of Point2d)
                        While i < tokens.Length
                            Dim p As Point3d
                            If Not TryParsePoint(tokens(i), If(pts.Count = 0, CType(Nothing, Point3d?), New Point3d(pts.Last().X, pts.Last().Y, 0)), p) Then Exit While
                            pts.Add(New Point2d(p.X, p.Y))
                            i += 1
                        End While
                        Select Case tok
                            Case "W", "WINDOW", "C", "CROSSING"
                                If pts.Count <> 2 Then Return Nothing
                                Dim crossing = tok.StartsWith("C")
                                res.AddRange(InArea(SelectGeometry.Rect(pts(0), pts(1)), crossing))
                                method = If(crossing, SelectionMethod.Crossing, SelectionMethod.Window)
                            Case "F", "FENCE"
                                If pts.Count < 2 Then Return Nothing
                                res.AddRange(OnFence(pts)) : method = SelectionMethod.Fence
                            Case Else
                                If pts.Count < 3 Then Return Nothing
                                Dim crossing = tok.StartsWith("C")
                                res.AddRange(InArea(pts, crossing))
                                method = If(crossing, SelectionMethod.Crossing, SelectionMethod.Window)
                        End Select
                    Case Else
                        Dim id As ObjectId, picked As Point3d?
                        If Not ParsePick(tokens(i - 1), id, picked) OrElse Not IsSpaceEntity(id) Then Return Nothing
                        res.Add(id)
                End Select
            End While
            Return res
        End Function

        ' ================================================================== jigs

        ''' <summary>Drags a jig: its sampler reads one answer; Update follows when the sample changed it.</summary>
        Public Function Drag(jig As Jig) As PromptResult
            Dim prompts As New JigPrompts(Me)
            ' The sampler runs once on one line of input, and that ends the drag; AutoCAD keeps
            ' sampling and updating as the cursor moves until the user enters a point or cancels.
            Dim status = jig.CallSampler(prompts)
            Dim r = prompts.LastResult
            If r Is Nothing Then Return New PromptResult(If(status = SamplerStatus.Cancel, PromptStatus.Cancel, PromptStatus.OK))
            If r.Status <> PromptStatus.OK Then Return New PromptResult(r.Status, r.StringResult)
            If status = SamplerStatus.Cancel Then Return New PromptResult(PromptStatus.Cancel)
            If status = SamplerStatus.OK Then jig.CallUpdate()
            Return New PromptResult(PromptStatus.OK, r.StringResult)
        End Function

        Friend Sub NotePoint(p As Point3d)
            LastPoint = p
        End Sub

        ' ================================================================== view and display

        Public Sub Regen()
        End Sub
        Public Sub UpdateScreen()
        End Sub
        Public Sub PostCommandPrompt()
        End Sub
        Public Sub TurnForcedPickOn()
        End Sub
        Public Sub TurnForcedPickOff()
        End Sub

        Private Sub EnsureView()
            If _viewKnown Then Return
            _viewKnown = True
            Try
                Dim c = CType(Application.GetSystemVariable("VIEWCTR"), Point3d)
                _viewCenter = New Point2d(c.X, c.Y)
            Catch
                _viewCenter = New Point2d(200, 150)
            End Try
            Try
                _viewHeight = Convert.ToDouble(Application.GetSystemVariable("VIEWSIZE"))
            Catch
                _viewHeight = 300
            End Try
            Dim aspect = 1.5
            Try
                Dim s = CType(Application.GetSystemVariable("SCREENSIZE"), Point2d)
                If s.Y > 0 Then aspect = s.X / s.Y
            Catch
            End Try
            _viewWidth = _viewHeight * aspect
        End Sub

        Private Function ViewHeight() As Double
            EnsureView()
            Return _viewHeight
        End Function

        Public Function GetCurrentView() As ViewTableRecord
            Dim vp = CurrentFloatingViewport()
            If vp IsNot Nothing Then
                Return New ViewTableRecord() With {.CenterPoint = vp.ViewCenter, .Height = vp.ViewHeight, .Width = vp.ViewHeight * If(vp.Height > 0, vp.Width / vp.Height, 1.0),
                    .Target = vp.ViewTarget, .ViewDirection = vp.ViewDirection, .ViewTwist = vp.TwistAngle}
            End If
            EnsureView()
            Dim v As New ViewTableRecord()
            v.CenterPoint = _viewCenter
            v.Height = _viewHeight
            v.Width = _viewWidth
            v.Target = _viewTarget
            v.ViewDirection = _viewDirection
            v.ViewTwist = _viewTwist
            v.IsPaperspaceView = InPaperSpace
            Return v
        End Function

        Public Sub SetCurrentView(value As ViewTableRecord)
            If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
            ' With model space active in a floating viewport, the view is that viewport's own.
            Dim floating = CurrentFloatingViewport()
            If floating IsNot Nothing Then
                Using tr = Db.TransactionManager.StartTransaction()
                    Dim vp = DirectCast(tr.GetObject(floating.ObjectId, OpenMode.ForWrite), Viewport)
                    vp.ViewCenter = value.CenterPoint : vp.ViewTarget = value.Target : vp.TwistAngle = value.ViewTwist
                    If value.Height > 0 Then vp.ViewHeight = value.Height
                    If value.ViewDirection.Length > 0 Then vp.ViewDirection = value.ViewDirection
                    tr.Commit()
                End Using
                Return
            End If
            EnsureView()
            _viewCenter = value.CenterPoint
            If value.Height > 0 Then _viewHeight = value.Height
            If value.Width > 0 Then _viewWidth = value.Width
            _viewTarget = value.Target
            If value.ViewDirection.Length > 0 Then _viewDirection = value.ViewDirection
            _viewTwist = value.ViewTwist
            ' VIEWCTR (in the UCS) and VIEWSIZE follow: the centre is given in display coordinates, whose origin is the
            ' target, Z axis the view direction, and X axis turned by minus the twist.
            Dim eyeToWorld = Matrix3d.Rotation(-_viewTwist, _viewDirection, _viewTarget) * Matrix3d.Displacement(_viewTarget - Point3d.Origin) * Matrix3d.PlaneToWorld(_viewDirection)
            Application.SetCurrentView(WcsToUcs(New Point3d(_viewCenter.X, _viewCenter.Y, 0).TransformBy(eyeToWorld)), _viewHeight)
        End Sub

        ''' <summary>The floating viewport of the current layout whose number is CVPORT, if model space is active in one.</summary>
        Private Function CurrentFloatingViewport() As Viewport
            If Db.TileMode OrElse CvPort() < 2 Then Return Nothing
            Return LayoutViewports().Where(Function(kv) kv.Key = CvPort()).Select(Function(kv) DirectCast(kv.Value.Obj, Viewport)).FirstOrDefault()
        End Function

        ''' <summary>Writes the current view and UCS into the drawing's active viewport record.</summary>
        Public Sub UpdateTiledViewportsInDatabase()
            Try
                Dim vt = DirectCast(Db.ViewportTableId.Obj, ViewportTable)
                If Not vt.Has("*Active") Then Return
                Dim r = DirectCast(vt("*Active").Obj, ViewportTableRecord)
                EnsureView()
                r.CenterPoint = _viewCenter : r.Height = _viewHeight : r.Width = _viewWidth
                r.Target = _viewTarget : r.ViewDirection = _viewDirection : r.ViewTwist = _viewTwist
                r.SetUcs(Db.Ucsorg, Db.Ucsxdir, Db.Ucsydir)
            Catch
            End Try
        End Sub

        Public Sub UpdateTiledViewportsFromDatabase()
            Try
                Dim vt = DirectCast(Db.ViewportTableId.Obj, ViewportTable)
                If Not vt.Has("*Active") Then Return
                Dim r = DirectCast(vt("*Active").Obj, ViewportTableRecord)
                _viewKnown = True
                _viewCenter = r.CenterPoint : _viewHeight = r.Height : _viewWidth = r.Width
                _viewTarget = r.Target : _viewDirection = r.ViewDirection : _viewTwist = r.ViewTwist
            Catch
            End Try
        End Sub

        ' ================================================================== spaces and viewports

        ''' <summary>Floating viewports of the current layout, each with its number (the paper-space one is 1).</summary>
        Private Function LayoutViewports() As List(Of KeyValuePair(Of Integer, ObjectId))
            Dim res As New List(Of KeyValuePair(Of Integer, ObjectId))
            Dim space As BlockTableRecord
            Try
                space = DirectCast(Db.CurrentSpaceId.Obj, BlockTableRecord)
            Catch
                Return res
            End Try
            Dim n = 1
            For Each id As ObjectId In space
                Dim vp = TryCast(id.Obj, Viewport)
                If vp Is Nothing Then Continue For
                Dim num = If(vp.Number > 0, vp.Number, n)
                res.Add(New KeyValuePair(Of Integer, ObjectId)(num, id))
                n = Math.Max(n, num) + 1
            Next
            Return res
        End Function

        Public ReadOnly Property CurrentViewportObjectId As ObjectId
            Get
                If Db.TileMode Then
                    Try
                        Dim vt = DirectCast(Db.ViewportTableId.Obj, ViewportTable)
                        If vt.Has("*Active") Then Return vt("*Active")
                    Catch
                    End Try
                    Return ObjectId.Null
                End If
                Dim cv = CvPort()
                If cv = 1 Then Return Db.PaperSpaceVportId
                For Each kv In LayoutViewports()
                    If kv.Key = cv Then Return kv.Value
                Next
                Return Db.PaperSpaceVportId
            End Get
        End Property

        Public Sub SwitchToModelSpace()
            If Db.TileMode Then Return
            Dim vps = LayoutViewports().Where(Function(kv) kv.Key > 1).ToList()
            If vps.Count = 0 Then
                Complain("There are no active model space viewports.")
                Return
            End If
            Application.SetSystemVariable("CVPORT", vps(0).Key)
        End Sub

        Public Sub SwitchToPaperSpace()
            If Db.TileMode Then Return
            Application.SetSystemVariable("CVPORT", 1)
        End Sub

    End Class

End Namespace
