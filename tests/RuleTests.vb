Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection

''' <summary>
''' The rules and error paths that the jobs rest on.
''' </summary>
Public Class RuleTests
    Inherits Harness

    ''' <summary>
    ''' The reply 1;Baum;Haus gives a ResultLength of 3, which counts the status field, while
    ''' C_Parameter holds only the names. A bare 1 gives length 1 and leaves that 1 in C_Parameter.
    ''' An unknown object gets a reply starting with 0, which makes Send_Command false.
    ''' </summary>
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

    ''' <summary>
    ''' Wagen#0007 is listed before Wagen#0003, and Wagen#alt has no number. The next index must
    ''' therefore come from the highest numbered copy, whatever the order: 7 + 1 = 8.
    ''' </summary>
    <Fact>
    Public Sub Object_FindCopyIndex_ContinuesAfterTheHighestCopy()
        StartStandIn("Wagen;1;0;0;0;1;0", "Wagen#0007;1;0;0;0;1;0", "Wagen#0003;1;0;0;0;1;0", "Wagen#alt;1;0;0;0;1;0")
        Open()
        Object_FindCopyIndex("Wagen", 1, "Wagen", "Nothing", "#")
        Assert.Equal("Wagen#0008", MakeCopy.NameCopy)
    End Sub

    ''' <summary>
    ''' Haus appears twice, so only Baum is present exactly once. With False passed, no dialog may
    ''' appear.
    ''' </summary>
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

    ''' <summary>
    ''' The harness notes message boxes as caption: text, so the caption must be Falsche Auswahl.
    ''' With no object or two objects selected, the buttons stay off.
    ''' </summary>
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

    ''' <summary>
    ''' The form is disconnected first, so the connect click happens with AlsoEvents set and opens a
    ''' second connection to port 31286. Once the test closes that connection and stops listening,
    ''' the event thread, read by reflection, must end within five seconds.
    ''' </summary>
    <Fact>
    Public Sub Connect_WithEventsDeliversThemUntilTheServerCloses()
        StartStandIn("Baum;1;0;0;0;1;0")
        Open()
        Form.MSIDisconnect.PerformClick()
        Dim events As New TcpListener(IPAddress.Loopback, 31286)
        events.Start()
        Dim got As New Concurrent.BlockingCollection(Of String)
        AlsoEvents = True
        EventDelegat = Sub(t) got.Add(t)
        Form.MSIConnect.PerformClick()
        Using peer = events.AcceptTcpClient(), w As New StreamWriter(peer.GetStream())
            w.WriteLine("5;Baum")
            w.Flush()
            Dim first As String = Nothing
            Assert.True(got.TryTake(first, 5000))
            Assert.Equal("5;Baum", first)
        End Using
        events.Stop()
        Dim thread = CType(GetType(Form1).Assembly.GetType("Zufall_Test02.Clients").GetField("EventThread", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), Threading.Thread)
        Assert.True(thread.Join(5000))
    End Sub

    <Fact>
    Public Sub CountdownListRest_Get_AsksForEachCountdownByName()
        ' The peer answers 70 with the names Uhr1 and Uhr2, and anything else with 1;5;10;0. The
        ' first two lines, sent while Open connects, are skipped. After the 70 request, one 71
        ' must follow for each name, in order.
        Dim heard = StartPeer(Function(l) If(l.StartsWith("70"), "1;Uhr1;Uhr2", "1;5;10;0"))
        Open()
        Countdows_Get()
        CountdownListRest_Get()
        Assert.Equal({"70;1", "71;Uhr1", "71;Uhr2"}, heard.Skip(2))
    End Sub

    <Fact>
    Public Sub Send_CommandGroup_TakesAnErrorTextAtEndAsFailure()
        ' The peer writes nothing for 10, yet the call must still return true. The error reply to
        ' 11 must leave Fehler innerhalb der Gruppe in C_Parameter rather than the reply's own
        ' text, and must clear Group.
        StartPeer(Function(l) If(l = "10", Nothing, If(l = "11", "0;Gruppe fehlerhaft", "1")))
        Open()
        Assert.True(Send_CommandGroup("10"))
        Assert.False(Send_CommandGroup("11"))
        Assert.Equal({"Fehler innerhalb der Gruppe"}, C_Parameter)
        Assert.False(Group)
    End Sub

End Class
