' Stand-in for the model-railway studio's command interface, not the studio: it holds a scene
' read from a text file and answers on the command port only the commands that the program
' sends (see README). It prints each command and its reply.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

Public Class SceneObject
    Public Name As String
    Public Typ As Integer
    Public X, Y, Z, Scale As Single
End Class

Public Class StandIn

    Public ReadOnly Objects As New List(Of SceneObject)
    Public ReadOnly Selected As New List(Of String)
    Public Animation As Boolean
    Public LengthUnit, AngleUnit As String
    Private ReadOnly Listener As TcpListener
    Private Connection As TcpClient

    ''' <summary>
    ''' Each line of the scene file: name;type;x;y;z;scale;selected (1 or 0).
    ''' </summary>
    Public Sub New(sceneFile As String)
        For Each line In File.ReadAllLines(sceneFile).Where(Function(l) l.Trim <> "")
            Dim f = line.Split(";"c)
            Objects.Add(New SceneObject With {.Name = f(0), .Typ = CInt(f(1)), .X = Num(f(2)), .Y = Num(f(3)), .Z = Num(f(4)), .Scale = Num(f(5))})
            If f(6) = "1" Then Selected.Add(f(0))
        Next
        Listener = New TcpListener(IPAddress.Loopback, 31285)
        Listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
    End Sub

    Public Shared Sub Main(args As String())
        Dim server As New StandIn(args(0))
        Console.WriteLine("Stand-in listening on 127.0.0.1:31285")
        server.Serve()
    End Sub

    ''' <summary>
    ''' Serves on a background thread until [Stop].
    ''' </summary>
    Public Sub Start()
        Dim t As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        t.Start()
    End Sub

    Public Sub [Stop]()
        Listener.Stop()
        If Connection IsNot Nothing Then Connection.Close()
    End Sub

    ''' <summary>
    ''' One connection after another, one reply line for each command line.
    ''' </summary>
    Public Sub Serve()
        Listener.Start()
        Try
            Do
                Connection = Listener.AcceptTcpClient()
                Using stream = Connection.GetStream(), reader As New StreamReader(stream), writer As New StreamWriter(stream)
                    Dim line = reader.ReadLine()
                    While line IsNot Nothing
                        Dim reply = Answer(line)
                        Console.WriteLine("<- " & line)
                        Console.WriteLine("-> " & reply)
                        writer.WriteLine(reply)
                        writer.Flush()
                        line = reader.ReadLine()
                    End While
                End Using
            Loop
        Catch ex As Exception When TypeOf ex Is SocketException OrElse TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException
        End Try
    End Sub

    Public Function Answer(command As String) As String
        Dim f = command.Split(";"c)
        Dim o = If(f.Length > 1, Find(f(1)), Nothing)
        Select Case f(0)
            Case "41"
                LengthUnit = f(1)
            Case "43"
                AngleUnit = f(1)
            Case "50"
                Return If(Animation, "1;1", "1;0")
            Case "51"
                Animation = f(1) = "1"
            Case "100"
                Return Reply(Objects.Where(Function(x) x.Typ = CInt(f(1))).Select(Function(x) x.Name))
            Case "101"
                If o Is Nothing Then Return "0;Objekt nicht vorhanden"
                Return Reply({CStr(o.Typ)})
            Case "102"
                If o Is Nothing Then Return "0;Objekt nicht vorhanden"
                Return Reply({Txt(o.X), Txt(o.Y), Txt(o.Z)})
            Case "103"
                If o Is Nothing Then Return "0;Objekt nicht vorhanden"
                o.X = Num(f(2)) : o.Y = Num(f(3)) : o.Z = Num(f(4))
            Case "106"
                If o Is Nothing Then Return "0;Objekt nicht vorhanden"
                Return Reply({Txt(o.Scale)})
            Case "107"
                If o Is Nothing Then Return "0;Objekt nicht vorhanden"
                o.Scale = Num(f(2))
            Case "130"
                Return Reply(Selected)
            Case "131"
                If f(1) = "0" Then Selected.Clear()
                Selected.AddRange(f.Skip(2))
            Case "132"
                Return Ping(f)
            Case "135"
                If o Is Nothing OrElse Find(f(2)) IsNot Nothing Then Return "0;Klonen nicht möglich"
                Objects.Add(New SceneObject With {.Name = f(2), .Typ = o.Typ, .X = o.X, .Y = o.Y, .Z = o.Z, .Scale = o.Scale})
            Case "136"
                If o Is Nothing Then Return "0;Objekt nicht vorhanden"
                Objects.Remove(o)
            Case Else
                Return "0;Befehl nicht bekannt"
        End Select
        Return "1"
    End Function

    ''' <summary>
    ''' 132;x;y;z;dx;dy;dz;selector: the selector's object is a level surface at its own z, hit
    ''' straight up or down when it lies that way or at the point's height.
    ''' </summary>
    Private Function Ping(f As String()) As String
        Dim surface = If(f.Length > 7, Find(f(7)), Nothing)
        If surface Is Nothing Then Return "1"
        Dim z = Num(f(3)), dz = Num(f(6))
        If (dz > 0 AndAlso surface.Z >= z) OrElse (dz < 0 AndAlso surface.Z <= z) Then
            Return Reply({surface.Name, f(1), f(2), Txt(surface.Z)})
        End If
        Return "1"
    End Function

    Public Function Find(name As String) As SceneObject
        Return Objects.FirstOrDefault(Function(x) x.Name = name)
    End Function

    Private Shared Function Reply(fields As IEnumerable(Of String)) As String
        Return String.Join(";", {"1"}.Concat(fields))
    End Function

    Private Shared Function Num(s As String) As Single
        Return Single.Parse(s, CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Txt(v As Single) As String
        Return v.ToString(CultureInfo.InvariantCulture)
    End Function

End Class
