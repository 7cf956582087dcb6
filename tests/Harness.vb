Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports StudioStandIn

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test runs in a folder of its own (the program keeps Ini.xml in the current folder), with
''' the stand-in on the command port and Form1 shown as the program shows it. A timer answers
''' each dialog as a user would and notes it as "caption: text".
''' </summary>
Public MustInherit Class Harness
    Implements IDisposable

    Protected Server As StandIn
    Private Peer As TcpListener
    Protected Form As Form1
    Protected ReadOnly Dialogs As New List(Of String)
    Private ReadOnly Closer As New Timer With {.Interval = 100}

    Protected Sub New()
        Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        AddHandler Closer.Tick, AddressOf CloseDialogs
        Closer.Start()
    End Sub

    ''' <summary>
    ''' Each line: name;type;x;y;z;scale;selected.
    ''' </summary>
    Protected Sub StartStandIn(ParamArray scene As String())
        File.WriteAllLines("scene.txt", scene)
        Server = New StandIn("scene.txt")
        Server.Start()
    End Sub

    ''' <summary>
    ''' In place of the stand-in: a peer on the command port that notes each line and writes the
    ''' reply that answer gives for it, none for Nothing.
    ''' </summary>
    Protected Function StartPeer(answer As Func(Of String, String)) As List(Of String)
        Dim heard As New List(Of String)
        Peer = New TcpListener(IPAddress.Loopback, 31285)
        Peer.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        Peer.Start()
        Task.Run(Sub()
                     Using c = Peer.AcceptTcpClient(), r As New StreamReader(c.GetStream()), w As New StreamWriter(c.GetStream())
                         Dim line = r.ReadLine()
                         While line IsNot Nothing
                             heard.Add(line)
                             Dim reply = answer(line)
                             If reply IsNot Nothing Then w.WriteLine(reply) : w.Flush()
                             line = r.ReadLine()
                         End While
                     End Using
                 End Sub)
        Return heard
    End Function

    Protected Function Open() As Form1
        If Form IsNot Nothing Then Form.Close()
        Form = New Form1
        Form.Show()
        Return Form
    End Function

    Private Sub CloseDialogs(sender As Object, e As EventArgs)
        For Each f In Application.OpenForms.OfType(Of Form).ToList()
            If TypeOf f Is FHelp Then
                Dialogs.Add(f.Text)
                CType(f, FHelp).BOK.PerformClick()
            ElseIf f.GetType().Name = "MessageBoxForm" Then
                Dialogs.Add(f.Text & ": " & CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Closer.Dispose()
        If Form IsNot Nothing Then Form.Close()
        If Server IsNot Nothing Then Server.Stop()
        If Peer IsNot Nothing Then Peer.Stop()
    End Sub

End Class
