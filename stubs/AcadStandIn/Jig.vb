' Stand-in for AutoCAD's managed API: Autodesk.AutoCAD.EditorInput jigs. Editor.Drag calls the jig's Sampler once;
' its Acquire* call reads one answer from the command line (points are typed in the UCS and come back in WCS, as a
' jig's do), then Update runs when the sampler reports a change.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.EditorInput

    Public Enum SamplerStatus
        OK = 0
        NoChange = 1
        Cancel = 2
    End Enum

    Public MustInherit Class Jig
        Protected Sub New()
        End Sub
        Protected MustOverride Function Sampler(prompts As JigPrompts) As SamplerStatus
        Friend Function CallSampler(prompts As JigPrompts) As SamplerStatus
            Return Sampler(prompts)
        End Function
        Friend Overridable Sub CallUpdate()
        End Sub
    End Class

    Public MustInherit Class EntityJig
        Inherits Jig
        Private ReadOnly _entity As Entity
        Protected Sub New(entity As Entity)
            _entity = entity
        End Sub
        Protected ReadOnly Property Entity As Entity
            Get
                Return _entity
            End Get
        End Property
        Protected MustOverride Function Update() As Boolean
        Friend Overrides Sub CallUpdate()
            Update()
        End Sub
    End Class

    ' ------------------------------------------------------------------ options

    Public MustInherit Class JigPromptOptions
        Public Property Message As String = ""
        Public ReadOnly Property Keywords As New KeywordCollection()
        Public Property AppendKeywordsToMessage As Boolean = True
        Public Property UserInputControls As UserInputControls
        Public Property Cursor As CursorType
        Protected Sub New()
        End Sub
        Protected Sub New(message As String)
            Me.Message = If(message, "")
        End Sub
        Protected Sub New(messageAndKeywords As String, globalKeywords As String)
            SetMessageAndKeywords(messageAndKeywords, globalKeywords)
        End Sub
        Public Sub SetMessageAndKeywords(messageAndKeywords As String, globalKeywords As String)
            Dim helper As New PromptKeywordOptions("")
            helper.SetMessageAndKeywords(messageAndKeywords, globalKeywords)
            Message = helper.Message
            Keywords.Clear()
            For Each k As Keyword In helper.Keywords
                Keywords.Add(k.GlobalName, k.LocalName, k.DisplayName)
            Next
            AppendKeywordsToMessage = helper.AppendKeywordsToMessage
        End Sub
        Friend Overridable ReadOnly Property DefaultText As String
            Get
                Return Nothing
            End Get
        End Property
        Friend Function PromptText() As String
            Return PromptOptions.Format(Message, Keywords, AppendKeywordsToMessage, DefaultText)
        End Function
        Friend ReadOnly Property Accepts(flag As UserInputControls) As Boolean
            Get
                Return (UserInputControls And flag) = flag
            End Get
        End Property
    End Class

    Public MustInherit Class JigPromptGeometryOptions
        Inherits JigPromptOptions
        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean
        Protected Sub New()
        End Sub
        Protected Sub New(message As String)
            MyBase.New(message)
        End Sub
        Protected Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
    End Class

    Public Class JigPromptPointOptions
        Inherits JigPromptGeometryOptions
        Public Sub New()
        End Sub
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
    End Class

    Public Class JigPromptDistanceOptions
        Inherits JigPromptGeometryOptions
        Public Property DefaultValue As Double
        Public Sub New()
        End Sub
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
    End Class

    Public Class JigPromptAngleOptions
        Inherits JigPromptGeometryOptions
        Public Property DefaultValue As Double
        Public Sub New()
        End Sub
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
    End Class

    Public Class JigPromptStringOptions
        Inherits JigPromptOptions
        Public Property DefaultValue As String = ""
        Public Sub New()
        End Sub
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
    End Class

    ' ------------------------------------------------------------------ prompts of a drag

    Public NotInheritable Class JigPrompts
        Private ReadOnly _ed As Editor
        ''' <summary>The last answer acquired in this drag (the drag's result comes from it).</summary>
        Friend LastResult As PromptResult

        Friend Sub New(ed As Editor)
            _ed = ed
        End Sub

        Public Function AcquirePoint(message As String) As PromptPointResult
            Return AcquirePoint(New JigPromptPointOptions(message))
        End Function

        Public Function AcquirePoint(options As JigPromptPointOptions) As PromptPointResult
            Dim r = ReadPoint(options)
            LastResult = r
            Return r
        End Function

        ''' <summary>A point typed in the UCS, given back in WCS; Enter, keyword or cancel.</summary>
        Private Function ReadPoint(options As JigPromptGeometryOptions) As PromptPointResult
            Dim allowNone = options.Accepts(UserInputControls.NullResponseAccepted)
            Dim basePt As Point3d? = If(options.UseBasePoint, _ed.WcsToUcs(options.BasePoint), CType(Nothing, Point3d?))
            Dim r = _ed.AcquirePointUcs(options.PromptText(), options.Keywords, allowNone, basePt, False)
            If r.Status <> PromptStatus.OK Then Return r
            Return New PromptPointResult(_ed.UcsToWcs(r.Value))
        End Function

        Public Function AcquireDistance(message As String) As PromptDoubleResult
            Return AcquireDistance(New JigPromptDistanceOptions(message))
        End Function

        Public Function AcquireDistance(options As JigPromptDistanceOptions) As PromptDoubleResult
            Dim r = ReadNumber(options, False, options.DefaultValue)
            LastResult = r
            Return r
        End Function

        Public Function AcquireAngle(message As String) As PromptDoubleResult
            Return AcquireAngle(New JigPromptAngleOptions(message))
        End Function

        Public Function AcquireAngle(options As JigPromptAngleOptions) As PromptDoubleResult
            Dim r = ReadNumber(options, True, options.DefaultValue)
            LastResult = r
            Return r
        End Function

        ''' <summary>A distance or an angle (degrees typed, radians given): a number, or a point taken from
        ''' the base point.</summary>
        Private Function ReadNumber(options As JigPromptGeometryOptions, angle As Boolean, defaultValue As Double) As PromptDoubleResult
            Dim allowNone = options.Accepts(UserInputControls.NullResponseAccepted)
            Dim noZero = options.Accepts(UserInputControls.NoZeroResponseAccepted)
            Dim noNegative = options.Accepts(UserInputControls.NoNegativeResponseAccepted)
            Dim basePt As Point3d? = If(options.UseBasePoint, _ed.WcsToUcs(options.BasePoint), CType(Nothing, Point3d?))
            Do
                Dim line = AcadStandIn.CommandLine.Ask(options.PromptText())
                If line Is Nothing Then Return New PromptDoubleResult(PromptStatus.Cancel)
                Dim t = line.Trim()
                If t = "" Then
                    If Not String.IsNullOrEmpty(options.Keywords.Default) Then Return New PromptDoubleResult(PromptStatus.Keyword, options.Keywords.Default)
                    If allowNone Then Return New PromptDoubleResult(PromptStatus.None)
                    Return New PromptDoubleResult(defaultValue)
                End If
                Dim v As Double
                Dim have = False
                If Editor.ParseNumber(t, v) Then
                    ' A typed number is always taken as degrees and converted to radians; AutoCAD
                    ' reads a typed angle in the drawing's angular units instead.
                    If angle Then v = v * Math.PI / 180
                    have = True
                Else
                    Dim p As Point3d
                    If _ed.TryParsePoint(t, basePt, p) Then
                        Dim b = If(basePt, Point3d.Origin)
                        If angle Then
                            v = Math.Atan2(p.Y - b.Y, p.X - b.X)
                            If v < 0 Then v += 2 * Math.PI
                        Else
                            v = b.DistanceTo(p)
                        End If
                        _ed.NotePoint(p)
                        have = True
                    End If
                End If
                If have Then
                    Dim why = If(angle, Nothing, Editor.CheckNumber(v, Not noZero, Not noNegative))
                    If why Is Nothing Then Return New PromptDoubleResult(v)
                    Editor.Complain(why)
                    Continue Do
                End If
                Dim k = options.Keywords.Match(t)
                If k IsNot Nothing Then Return New PromptDoubleResult(PromptStatus.Keyword, k.GlobalName)
                Editor.Complain(If(angle, "Requires valid numeric angle or second point.", "Requires numeric distance or second point."))
            Loop
        End Function

        Public Function AcquireString(message As String) As PromptResult
            Return AcquireString(New JigPromptStringOptions(message))
        End Function

        Public Function AcquireString(options As JigPromptStringOptions) As PromptResult
            Dim line = AcadStandIn.CommandLine.Ask(options.PromptText())
            Dim r As PromptResult
            If line Is Nothing Then
                r = New PromptResult(PromptStatus.Cancel)
            ElseIf line.Trim() = "" Then
                r = If(options.Accepts(UserInputControls.NullResponseAccepted), New PromptResult(PromptStatus.None), New PromptResult(PromptStatus.OK, options.DefaultValue))
            Else
                Dim k = options.Keywords.Match(line.Trim())
                r = If(k IsNot Nothing, New PromptResult(PromptStatus.Keyword, k.GlobalName), New PromptResult(PromptStatus.OK, line))
            End If
            LastResult = r
            Return r
        End Function
    End Class

End Namespace
