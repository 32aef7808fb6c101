' Stand-in for AutoCAD's managed API: Autodesk.AutoCAD.EditorInput prompt options, results, keywords and statuses.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.EditorInput

    Public Enum PromptStatus
        [Error] = -5001
        Cancel = -5002
        Keyword = -5005
        None = 5000
        Modeless = 5027
        Other = 5028
        OK = 5100
    End Enum

    <Flags>
    Public Enum UserInputControls
        GovernedByOrthoMode = 1
        NullResponseAccepted = 2
        DontEchoCancelForCtrlC = 4
        DontUpdateLastPoint = 8
        NoDwgLimitsChecking = 16
        NoZeroResponseAccepted = 32
        NoNegativeResponseAccepted = 64
        Accept3dCoordinates = 128
        AcceptMouseUpAsPoint = 256
        AnyBlankTerminatesInput = 512
        InitialBlankTerminatesInput = 1024
        AcceptOtherInputString = 2048
        GovernedByUCSDetect = 4096
        NoZDirectionOrtho = 8192
        UseBasePointElevation = 32768
    End Enum

    Public Enum CursorType
        NotSet = 0
        Crosshair = 1
        RectangularCursor = 2
        RubberBand = 3
        NoSpecialCursor = 4
        CrosshairNoRotate = 5
        Invisible = 6
        EntitySelect = 7
        Parallelogram = 8
        EntitySelectNoPersp = 9
        PkfirstOrGrips = 10
        CrosshairDashed = 11
    End Enum

    ' ------------------------------------------------------------------ keywords

    Public Class Keyword
        Public Property GlobalName As String
        Public Property LocalName As String
        Public Property DisplayName As String
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        Public ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        Friend Sub New(globalName As String, localName As String, displayName As String)
            Me.GlobalName = globalName
            Me.LocalName = If(localName, globalName)
            Me.DisplayName = If(displayName, Me.LocalName)
        End Sub
    End Class

    Public Class KeywordCollection
        Implements IEnumerable
        Private ReadOnly _list As New List(Of Keyword)
        Public Property [Default] As String = ""

        Public Sub Add(globalName As String)
            Add(globalName, globalName, globalName, True, True)
        End Sub
        Public Sub Add(globalName As String, localName As String)
            Add(globalName, localName, localName, True, True)
        End Sub
        Public Sub Add(globalName As String, localName As String, displayName As String)
            Add(globalName, localName, displayName, True, True)
        End Sub
        Public Sub Add(globalName As String, localName As String, displayName As String, visible As Boolean, enabled As Boolean)
            _list.Add(New Keyword(globalName, localName, displayName) With {.Visible = visible, .Enabled = enabled})
        End Sub
        Public Sub Clear()
            _list.Clear()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Keyword
            Get
                Return _list(index)
            End Get
        End Property
        Public ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        Public Sub CopyTo(array As Keyword(), index As Integer)
            _list.CopyTo(array, index)
        End Sub
        Public Function GetDisplayString(showNoDefault As Boolean) As String
            Dim shown = _list.Where(Function(k) k.Visible).Select(Function(k) k.DisplayName).ToArray()
            If shown.Length = 0 Then Return ""
            Dim s = "[" & String.Join("/", shown) & "]"
            If Not showNoDefault AndAlso Not String.IsNullOrEmpty([Default]) Then s &= " <" & DisplayOf([Default]) & ">"
            Return s
        End Function
        Private Function DisplayOf(globalName As String) As String
            Dim k = _list.FirstOrDefault(Function(x) String.Equals(x.GlobalName, globalName, StringComparison.OrdinalIgnoreCase))
            Return If(k Is Nothing, globalName, k.DisplayName)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
        Friend ReadOnly Property List As List(Of Keyword)
            Get
                Return _list
            End Get
        End Property

        ''' <summary>The keyword an answer names: its global or local name, the abbreviation in brackets
        ''' of its display name ("文字(TE)"), or a prefix at least as long as its capital letters.</summary>
        Friend Function Match(answer As String) As Keyword
            Dim a = If(answer, "").Trim()
            If a = "" Then Return Nothing
            If a.StartsWith("_") Then a = a.Substring(1)
            Dim enabled = _list.Where(Function(k) k.Enabled).ToList()
            For Each k In enabled
                If String.Equals(k.GlobalName, a, StringComparison.OrdinalIgnoreCase) OrElse
                   String.Equals(k.LocalName, a, StringComparison.OrdinalIgnoreCase) OrElse
                   String.Equals(k.DisplayName, a, StringComparison.OrdinalIgnoreCase) Then Return k
            Next
            For Each k In enabled
                For Each name In {k.DisplayName, k.LocalName}
                    ' A leading underscore is dropped and the rest is then checked against global,
                    ' local and display names alike, unlike AutoCAD, where the underscore marks
                    ' the answer as a global keyword name, so here "_Local" also matches a keyword
                    ' by its local name.
                    Dim m = Text.RegularExpressions.Regex.Match(If(name, ""), "\(([^()]+)\)\s*$")
                    If m.Success AndAlso String.Equals(m.Groups(1).Value, a, StringComparison.OrdinalIgnoreCase) Then Return k
                Next
            Next
            For Each k In enabled
                For Each name In {k.LocalName, k.GlobalName}
                    If String.IsNullOrEmpty(name) Then Continue For
                    Dim caps = 0
                    While caps < name.Length AndAlso Char.IsUpper(name(caps))
                        caps += 1
                    End While
                    If a.Length >= Math.Max(1, caps) AndAlso name.StartsWith(a, StringComparison.OrdinalIgnoreCase) Then Return k
                Next
            Next
            Return Nothing
        End Function
    End Class

    ' ------------------------------------------------------------------ options

    Public MustInherit Class PromptOptions
        Private _message As String = ""
        Public ReadOnly Property Keywords As New KeywordCollection()
        Public Property AppendKeywordsToMessage As Boolean = True
        Public ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        Protected Sub New(message As String)
            _message = If(message, "")
        End Sub
        Protected Sub New(messageAndKeywords As String, globalKeywords As String)
            SetMessageAndKeywords(messageAndKeywords, globalKeywords)
        End Sub
        Public Property Message As String
            Get
                Return _message
            End Get
            Set(value As String)
                _message = If(value, "")
            End Set
        End Property

        ''' <summary>Message "Text [Local1/Local2]" and the global names "G1 G2": the bracket list gives the
        ''' local names in order; the keywords are not appended again.</summary>
        Public Sub SetMessageAndKeywords(messageAndKeywords As String, globalKeywords As String)
            _message = If(messageAndKeywords, "")
            Keywords.Clear()
            Dim globals = If(globalKeywords, "").Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim locals As String() = {}
            Dim m = Text.RegularExpressions.Regex.Match(_message, "\[([^\]]*)\]")
            If m.Success Then locals = m.Groups(1).Value.Split("/"c)
            For i = 0 To globals.Length - 1
                Dim loc = If(i < locals.Length AndAlso locals(i).Trim() <> "", locals(i).Trim(), globals(i))
                Keywords.Add(globals(i), loc, loc)
            Next
            If m.Success Then AppendKeywordsToMessage = False
        End Sub

        Friend Overridable ReadOnly Property DefaultText As String
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>The prompt as the command line shows it.</summary>
        Friend Function PromptText() As String
            Return Format(_message, Keywords, AppendKeywordsToMessage, DefaultText)
        End Function

        ''' <summary>"Message [Kw1/Kw2] &lt;default&gt;: " as AutoCAD builds it.</summary>
        Friend Shared Function Format(message As String, keywords As KeywordCollection, appendKeywords As Boolean, defaultText As String) As String
            Dim s = If(message, "")
            Dim added = False
            If appendKeywords AndAlso keywords.List.Any(Function(k) k.Visible) Then
                s = s.TrimEnd(" "c, ":"c, "："c) & " " & keywords.GetDisplayString(True)
                added = True
            End If
            If defaultText IsNot Nothing Then
                If Not added Then s = s.TrimEnd(" "c, ":"c, "："c)
                s &= " <" & defaultText & ">"
                added = True
            End If
            If added Then s &= ": "
            Return s
        End Function
    End Class

    Public MustInherit Class PromptEditorOptions
        Inherits PromptOptions
        Protected Sub New(message As String)
            MyBase.New(message)
        End Sub
        Protected Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
    End Class

    Public Class PromptStringOptions
        Inherits PromptEditorOptions
        Public Property AllowSpaces As Boolean
        Private _default As String = ""
        Public Property UseDefaultValue As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
        Public Property DefaultValue As String
            Get
                Return _default
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
                _default = value
                UseDefaultValue = True ' as in AutoCAD, setting a default also turns it on
            End Set
        End Property
        Friend Overrides ReadOnly Property DefaultText As String
            Get
                Return If(UseDefaultValue AndAlso _default <> "", _default, Nothing)
            End Get
        End Property
    End Class

    Public Class PromptKeywordOptions
        Inherits PromptEditorOptions
        Public Property AllowNone As Boolean
        Public Property AllowArbitraryInput As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
        Friend Overrides ReadOnly Property DefaultText As String
            Get
                If String.IsNullOrEmpty(Keywords.Default) OrElse Not AppendKeywordsToMessage Then Return Nothing
                Return Keywords.Default
            End Get
        End Property
    End Class

    Public MustInherit Class PromptNumericalOptions
        Inherits PromptEditorOptions
        Public Property AllowNone As Boolean
        Public Property AllowZero As Boolean = True
        Public Property AllowNegative As Boolean = True
        Public Property AllowArbitraryInput As Boolean
        Public Property UseDefaultValue As Boolean
        Protected Sub New(message As String)
            MyBase.New(message)
        End Sub
        Protected Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
    End Class

    Public Class PromptIntegerOptions
        Inherits PromptNumericalOptions
        Public Property LowerLimit As Integer = Integer.MinValue
        Public Property UpperLimit As Integer = Integer.MaxValue
        Private _default As Integer
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String, lowerLimit As Integer, upperLimit As Integer)
            MyBase.New(messageAndKeywords, globalKeywords)
            Me.LowerLimit = lowerLimit : Me.UpperLimit = upperLimit
        End Sub
        Public Property DefaultValue As Integer
            Get
                Return _default
            End Get
            Set(value As Integer)
                _default = value
                UseDefaultValue = True
            End Set
        End Property
        Friend Overrides ReadOnly Property DefaultText As String
            Get
                Return If(UseDefaultValue, _default.ToString(Globalization.CultureInfo.InvariantCulture), Nothing)
            End Get
        End Property
    End Class

    Public Class PromptDoubleOptions
        Inherits PromptNumericalOptions
        Private _default As Double
        Public Property DefaultValue As Double
            Get
                Return _default
            End Get
            Set(value As Double)
                _default = value
                UseDefaultValue = True
            End Set
        End Property
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
        ''' <summary>
        ''' The default is always shown through EditorText.Num, as a plain decimal with up to six
        ''' places, unlike AutoCAD, which formats it by the drawing's current linear unit settings;
        ''' PromptDistanceOptions inherits this override, so distance defaults show the same way.
        ''' </summary>
        Friend Overrides ReadOnly Property DefaultText As String
            Get
                Return If(UseDefaultValue, EditorText.Num(DefaultValue), Nothing)
            End Get
        End Property
    End Class

    Public Class PromptDistanceOptions
        Inherits PromptDoubleOptions
        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean
        Public Property UseDashedLine As Boolean
        Public Property Only2d As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
    End Class

    Public Class PromptAngleOptions
        Inherits PromptDoubleOptions
        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean
        Public Property UseDashedLine As Boolean
        Public Property UseAngleBase As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
        ''' <summary>
        ''' The default, stored in radians, is always shown in decimal degrees, unlike AutoCAD,
        ''' which formats it by the current angular unit settings; for example, a DefaultValue of
        ''' Math.PI / 2 is shown as "&lt;90&gt;".
        ''' </summary>
        Friend Overrides ReadOnly Property DefaultText As String
            Get
                Return If(UseDefaultValue, EditorText.Num(DefaultValue * 180 / Math.PI), Nothing)
            End Get
        End Property
    End Class

    Public Class PromptCornerOptions
        Inherits PromptEditorOptions
        Public Property AllowNone As Boolean
        Public Property AllowArbitraryInput As Boolean
        Public Property LimitsChecked As Boolean
        Public Property BasePoint As Point3d
        Public Property UseDashedLine As Boolean
        Public Sub New(message As String, basePoint As Point3d)
            MyBase.New(message)
            Me.BasePoint = basePoint
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String, basePoint As Point3d)
            MyBase.New(messageAndKeywords, globalKeywords)
            Me.BasePoint = basePoint
        End Sub
        Protected Sub New(message As String)
            MyBase.New(message)
        End Sub
        Protected Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
    End Class

    Public Class PromptPointOptions
        Inherits PromptCornerOptions
        Public Property UseBasePoint As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
    End Class

    Public Class PromptEntityOptions
        Inherits PromptEditorOptions
        Public Property AllowNone As Boolean
        Public Property AllowObjectOnLockedLayer As Boolean
        Friend RejectMessage As String = ""
        Friend ReadOnly Allowed As New List(Of KeyValuePair(Of Type, Boolean))
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
        Public Sub SetRejectMessage(message As String)
            RejectMessage = If(message, "")
        End Sub
        Public Sub AddAllowedClass(type As Type, exactMatch As Boolean)
            If RejectMessage = "" Then Throw New Runtime.Exception(Runtime.ErrorStatus.NotApplicable, "SetRejectMessage must come before AddAllowedClass")
            Allowed.Add(New KeyValuePair(Of Type, Boolean)(type, exactMatch))
        End Sub
        Public Sub RemoveAllowedClass(type As Type)
            Allowed.RemoveAll(Function(p) p.Key Is type)
        End Sub
        Friend Function IsAllowed(o As Object) As Boolean
            If Allowed.Count = 0 Then Return True
            For Each p In Allowed
                If p.Value Then
                    If o.GetType() Is p.Key Then Return True
                ElseIf p.Key.IsInstanceOfType(o) Then
                    Return True
                End If
            Next
            Return False
        End Function
    End Class

    Public Class PromptNestedEntityOptions
        Inherits PromptEditorOptions
        Public Property AllowNone As Boolean
        Public Property NonInteractivePickPoint As Point3d
        Public Property UseNonInteractivePickPoint As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
    End Class

    Public Class PromptSelectionOptions
        Public ReadOnly Property Keywords As New KeywordCollection()
        Public Property MessageForAdding As String = ""
        Public Property MessageForRemoval As String = ""
        Public Property SingleOnly As Boolean
        Public Property SinglePickInSpace As Boolean
        Public Property AllowDuplicates As Boolean
        Public Property AllowSubSelections As Boolean
        Public Property ForceSubSelections As Boolean
        Public Property RejectObjectsFromNonCurrentSpace As Boolean
        Public Property RejectObjectsOnLockedLayers As Boolean
        Public Property RejectPaperspaceViewport As Boolean
        Public Property SelectEverythingInAperture As Boolean
        Public Property PrepareOptionalDetails As Boolean
        Public Property AllowNone As Boolean
        Public Sub New()
        End Sub
        Public Sub SetKeywords(keywords As String, globalKeywords As String)
            Me.Keywords.Clear()
            Dim locals = If(keywords, "").Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim globals = If(globalKeywords, "").Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            For i = 0 To globals.Length - 1
                Me.Keywords.Add(globals(i), If(i < locals.Length, locals(i), globals(i)))
            Next
        End Sub
        Public Event KeywordInput As SelectionTextInputEventHandler
        Friend Function RaiseKeyword(sender As Object, input As String) As SelectionTextInputEventArgs
            Dim h = KeywordInputEvent
            If h Is Nothing Then Return Nothing
            Dim e As New SelectionTextInputEventArgs(input)
            h(sender, e)
            Return e
        End Function
    End Class

    Public Delegate Sub SelectionTextInputEventHandler(sender As Object, e As SelectionTextInputEventArgs)

    Public Class SelectionTextInputEventArgs
        Inherits EventArgs
        Public ReadOnly Property Input As String
        Friend Sub New(input As String)
            Me.Input = input
        End Sub
        Public Sub AddObjects(ids As ObjectId())
            Added.AddRange(ids)
        End Sub
        Friend ReadOnly Added As New List(Of ObjectId)
    End Class

    ' ------------------------------------------------------------------ results

    Public Class PromptResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property StringResult As String
        Friend Sub New(status As PromptStatus, Optional text As String = "")
            Me.Status = status
            StringResult = If(text, "")
        End Sub
        Public Overrides Function ToString() As String
            Return "(" & Status.ToString() & "," & StringResult & ")"
        End Function
    End Class

    Public Class PromptPointResult
        Inherits PromptResult
        Public ReadOnly Property Value As Point3d
        Friend Sub New(status As PromptStatus, Optional text As String = "")
            MyBase.New(status, text)
        End Sub
        Friend Sub New(value As Point3d)
            MyBase.New(PromptStatus.OK)
            Me.Value = value
        End Sub
    End Class

    Public Class PromptDoubleResult
        Inherits PromptResult
        Public ReadOnly Property Value As Double
        Friend Sub New(status As PromptStatus, Optional text As String = "")
            MyBase.New(status, text)
        End Sub
        Friend Sub New(value As Double)
            MyBase.New(PromptStatus.OK)
            Me.Value = value
        End Sub
    End Class

    Public Class PromptIntegerResult
        Inherits PromptResult
        Public ReadOnly Property Value As Integer
        Friend Sub New(status As PromptStatus, Optional text As String = "")
            MyBase.New(status, text)
        End Sub
        Friend Sub New(value As Integer)
            MyBase.New(PromptStatus.OK)
            Me.Value = value
        End Sub
    End Class

    Public Class PromptEntityResult
        Inherits PromptResult
        Public ReadOnly Property ObjectId As ObjectId
        Public ReadOnly Property PickedPoint As Point3d
        Friend Sub New(status As PromptStatus, Optional text As String = "")
            MyBase.New(status, text)
        End Sub
        Friend Sub New(id As ObjectId, picked As Point3d)
            MyBase.New(PromptStatus.OK)
            ObjectId = id : PickedPoint = picked
        End Sub
    End Class

    Public Class PromptNestedEntityResult
        Inherits PromptEntityResult
        Private ReadOnly _containers As ObjectId() = {}
        Public ReadOnly Property Transform As Matrix3d = Matrix3d.Identity
        Friend Sub New(status As PromptStatus, Optional text As String = "")
            MyBase.New(status, text)
        End Sub
        Friend Sub New(id As ObjectId, picked As Point3d, xform As Matrix3d, containers As ObjectId())
            MyBase.New(id, picked)
            Transform = xform
            _containers = containers
        End Sub
        Public Function GetContainers() As ObjectId()
            Return CType(_containers.Clone(), ObjectId())
        End Function
    End Class

    Public Class PromptSelectionResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property Value As SelectionSet
        Friend Sub New(status As PromptStatus, value As SelectionSet)
            Me.Status = status
            Me.Value = value
        End Sub
        Public Overrides Function ToString() As String
            Return "(" & Status.ToString() & "," & If(Value Is Nothing, "", Value.Count.ToString()) & ")"
        End Function
    End Class

    ''' <summary>Number formatting of the stand-in's command line.</summary>
    Friend Module EditorText
        ''' <summary>
        ''' A value is rounded to six decimal places, and a result of zero is set to 0 again so that
        ''' a negative zero prints as "0" rather than "-0". Trailing zeros are dropped, so 2.5000001
        ''' shows as "2.5". The invariant culture fixes the decimal separator as a point. AutoCAD
        ''' formats numbers by its unit system variables instead.
        ''' </summary>
        Friend Function Num(d As Double) As String
            Dim r = Math.Round(d, 6)
            If r = 0 Then r = 0
            Return r.ToString("0.######", Globalization.CultureInfo.InvariantCulture)
        End Function
    End Module

End Namespace
