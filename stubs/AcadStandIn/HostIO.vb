' Stand-in for AutoCAD: the host's input and output (command line, prompts, dialog lines) and its support path.
Imports System.IO

Namespace AcadStandIn

    Public Module HostIO
        Private _input As TextReader
        Private ReadOnly Pending As New LinkedList(Of String)
        Public Property Output As TextWriter = Console.Out
        ''' <summary>True when input lines drive prompts and dialogs (redirected input or a test); False at a terminal.</summary>
        Public Property Scripted As Boolean = Console.IsInputRedirected

        Public Property Input As TextReader
            Get
                Return If(_input, Console.In)
            End Get
            Set(value As TextReader)
                _input = value
                Pending.Clear()
            End Set
        End Property

        ''' <summary>Next input line (Nothing at the end of input).</summary>
        Public Function ReadLine() As String
            If Pending.Count > 0 Then
                Dim s = Pending.First.Value
                Pending.RemoveFirst()
                Return s
            End If
            Return Input.ReadLine()
        End Function

        ''' <summary>Looks at the next line without taking it.</summary>
        Public Function PeekLine() As String
            If Pending.Count = 0 Then
                Dim s = Input.ReadLine()
                If s Is Nothing Then Return Nothing
                Pending.AddLast(s)
            End If
            Return Pending.First.Value
        End Function

        ''' <summary>Puts lines ahead of the remaining input (answers queued with a command string).</summary>
        Public Sub PushInput(lines As IEnumerable(Of String))
            Dim l = lines.ToList()
            For i = l.Count - 1 To 0 Step -1
                Pending.AddFirst(l(i))
            Next
        End Sub

        Public Sub Write(text As String)
            Output.Write(text)
            Output.Flush()
        End Sub

        Public Sub WriteLine(text As String)
            Output.WriteLine(text)
            Output.Flush()
        End Sub
    End Module

End Namespace
