Imports AcadStandIn

''' <summary>The forwarding commands queue an ADD_* command of the LISP part, which these files do not hold.</summary>
Public Class ForwardingTests

    <Fact>
    Public Sub SendCommandReachesTheHostQueueAndRunsAfterTheCommand()
        Dim output = TestHost.Start()
        Assert.True(adds.Tools.SendCommand("ADD_LHOLE"))
        Assert.DoesNotContain("ADD_LHOLE", output.ToString())
        CommandRegistry.RunQueued()
        Assert.Contains("Unknown command ""ADD_LHOLE"".", output.ToString())
    End Sub

End Class
