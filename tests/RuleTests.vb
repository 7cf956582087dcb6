''' <summary>
''' The rules and error paths that the jobs rest on.
''' </summary>
Public Class RuleTests
    Inherits Harness

    <Fact>
    Public Sub Send_Command_ReadsFieldsOfTheReply()
        StartStandIn("Baum;1;0;0;0;1;1", "Haus;1;0;0;0;1;1")
        Open()
        Assert.True(Send_Command("130"))
        Assert.Equal(3, ResultLength)
        Assert.Equal({"Baum", "Haus"}, C_Parameter)
        Server.Selected.Clear()
        Assert.True(Send_Command("130"))
        Assert.Equal(1, ResultLength)
        Assert.Equal({"1"}, C_Parameter)
        Assert.False(Send_Command("101;Nix"))
    End Sub

    <Fact>
    Public Sub Object_FindCopyIndex_ContinuesAfterTheHighestCopy()
        StartStandIn("Wagen;1;0;0;0;1;0", "Wagen#0007;1;0;0;0;1;0", "Wagen#0003;1;0;0;0;1;0")
        Open()
        Object_FindCopyIndex("Wagen", 1, "Wagen", "Nothing", "#")
        Assert.Equal("Wagen#0008", MakeCopy.NameCopy)
    End Sub

    <Fact>
    Public Sub Object_Once_RefusesMissingAndDuplicatedNames()
        StartStandIn("Baum;1;0;0;0;1;0", "Haus;1;0;0;0;1;0", "Haus;1;5;5;0;1;0")
        Open()
        Assert.True(Object_Once("Baum", False))
        Assert.False(Object_Once("Nix", False))
        Assert.False(Object_Once("Haus", False))
        Assert.Empty(Dialogs)
    End Sub

    <Fact>
    Public Sub SendPing_TakesAOneFieldReplyAsNoAnswer()
        StartStandIn("Bodenplatte;2;0;0;0;1;0")
        Open()
        Dim ping As New PingSet With {.inZ = 1, .SendTo = "Bodenplatte"}
        ping.PingPoint.z = 10
        Assert.False(SendPing(ping))
        Assert.False(GetPing.PReturn)
    End Sub

    <Theory>
    <InlineData("Kein Objekt ausgewählt")>
    <InlineData("Mehr als ein Objekt ausgewählt", "Baum", "Haus")>
    Public Sub ObjektEinlesen_NeedsExactlyOneSelected(message As String, ParamArray selected As String())
        StartStandIn("Baum;1;0;0;0;1;0", "Haus;1;0;0;0;1;0")
        Server.Selected.AddRange(selected)
        Open()
        Form.BEinles.PerformClick()
        Assert.Equal({"Falsche Auswahl: " & message}, Dialogs)
        Assert.False(Form.BStart.Enabled)
        Assert.False(Form.BMarkieren.Enabled)
    End Sub

    <Fact>
    Public Sub Connect_WithNothingListeningChangesNothing()
        Open()
        Assert.Single(Dialogs, Function(d) d.StartsWith("Verbindungsfehler: "))
        Assert.True(Form.MSIConnect.Enabled)
        Assert.False(Form.MSIDisconnect.Enabled)
        Assert.False(Form.BStart.Enabled)
    End Sub

End Class
