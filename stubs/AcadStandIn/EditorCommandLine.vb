' Stand-in for AutoCAD: its command line. Prompts, dialogs and the command loop read their answers here (the
' strings queued by SendStringToExecute first, then the host's input) and print through HostIO.
Namespace AcadStandIn

    Public Module CommandLine
        ''' <summary>Tokens of queued command strings being run now: read before the host's input.</summary>
        Private ReadOnly Feed As New LinkedList(Of String)
        Private _atLineStart As Boolean = True

        ''' <summary>Whether the output stands at the start of a line.</summary>
        Public ReadOnly Property AtLineStart As Boolean
            Get
                Return _atLineStart
            End Get
        End Property

        ''' <summary>Number of fed tokens not yet read.</summary>
        Public ReadOnly Property FeedCount As Integer
            Get
                Return Feed.Count
            End Get
        End Property

        ''' <summary>Puts lines ahead of everything else the command line reads.</summary>
        Public Sub FeedLines(lines As IEnumerable(Of String))
            Dim l = lines.ToList()
            For i = l.Count - 1 To 0 Step -1
                Feed.AddFirst(l(i))
            Next
        End Sub

        Friend Sub ClearFeed()
            Feed.Clear()
        End Sub

        ''' <summary>The next answer: a fed token, else the host's next input line; Nothing at the end of input.</summary>
        Public Function ReadLine() As String
            Dim fromFeed As Boolean
            Return ReadLine(fromFeed)
        End Function

        Friend Function ReadLine(ByRef fromFeed As Boolean) As String
            If Feed.Count > 0 Then
                Dim s = Feed.First.Value
                Feed.RemoveFirst()
                fromFeed = True
                Return s
            End If
            fromFeed = False
            Dim line = HostIO.ReadLine()
            If line Is Nothing Then
                ' A command that keeps asking after the input has ended would never finish.
                _readsAfterEnd += 1
                If _readsAfterEnd > 100000 Then
                    Console.Error.WriteLine("AcadStandIn: the input has ended but the command keeps asking; stopping.")
                    Environment.Exit(3)
                End If
            End If
            Return line
        End Function
        Private _readsAfterEnd As Integer

        ''' <summary>Prints text as the command line does: a line break that opens the text while the output
        ''' already stands at a line start makes no empty line.</summary>
        Public Sub Write(text As String)
            If String.IsNullOrEmpty(text) Then Return
            If _atLineStart Then
                If text.StartsWith(vbCrLf) Then
                    text = text.Substring(2)
                ElseIf text.StartsWith(vbLf) OrElse text.StartsWith(vbCr) Then
                    text = text.Substring(1)
                End If
                If text = "" Then Return
            End If
            HostIO.Write(text)
            _atLineStart = text.EndsWith(vbLf) OrElse text.EndsWith(vbCr)
        End Sub

        Public Sub WriteLine(text As String)
            Write(If(text, "") & Environment.NewLine)
        End Sub

        ''' <summary>Moves to a new line unless the output already stands at one.</summary>
        Public Sub EnsureNewLine()
            If Not _atLineStart Then Write(Environment.NewLine)
        End Sub

        ''' <summary>Shows a prompt and reads its answer. The answer is echoed when the input is scripted
        ''' (or was queued), as the command line would show it; the cursor then stays on that line, as
        ''' AutoCAD's does. ESC (or the escape character) prints *Cancel* and gives Nothing, as does the
        ''' end of input.</summary>
        Public Function Ask(prompt As String) As String
            prompt = If(prompt, "")
            If Not prompt.StartsWith(vbLf) AndAlso Not prompt.StartsWith(vbCr) Then EnsureNewLine()
            Write(prompt)
            Dim fromFeed As Boolean
            Dim line = ReadLine(fromFeed)
            If line Is Nothing Then
                Write("*Cancel*")
                Return Nothing
            End If
            line = line.TrimEnd(ChrW(13))
            If HostIO.Scripted OrElse fromFeed Then
                If line <> "" AndAlso Not prompt.EndsWith(" ") AndAlso Not prompt.EndsWith(vbLf) AndAlso Not prompt.EndsWith("：") AndAlso prompt <> "" Then HostIO.Write(" ")
                HostIO.Write(line)
                _atLineStart = False
            Else
                _atLineStart = True
            End If
            If IsEscape(line) Then
                EnsureNewLine()
                Write("*Cancel*")
                Return Nothing
            End If
            Return line
        End Function

        Friend Function IsEscape(line As String) As Boolean
            Dim t = If(line, "").Trim()
            Return t = ChrW(27) OrElse String.Equals(t, "ESC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(t, "^C", StringComparison.OrdinalIgnoreCase)
        End Function
    End Module

End Namespace
