' Keeps one TCP session to a server on two sockets: a command channel for line-based request and
' reply, and an optional event channel read on a background thread. Connect opens both and starts
' the reader. Send_Command handles single commands with an immediate reply. Send_CommandGroup
' queues commands between a "10" and an "11", whose replies arrive together. Results go into
' shared module fields that callers read after each call, and ReadData fills the port and path
' settings from the command line.
Imports System.Net.Sockets
Imports System.IO

Module Clients

    ''' <summary>
    ''' One reply line of a command group: its semicolon-separated fields, with the leading result
    ''' code removed when other fields follow, and the field count taken before that removal.
    ''' </summary>
    Public Structure GAnswer
        Dim ResultLength As Integer
        Dim C_Parameter As List(Of String)
    End Structure

    Public Delegate Sub MBSEDelegate(ByVal EText As String)

    ''' <summary>
    ''' The command channel is both written and read; the event channel is only read.
    ''' </summary>
    Dim C_Client As TcpClient                       'Definitionen
    Dim E_Client As TcpClient
    Dim C_Stream As NetworkStream
    Dim E_Stream As NetworkStream
    Dim C_Write As StreamWriter
    Dim C_Read As StreamReader
    Dim E_Read As StreamReader

    Dim EventThread As Threading.Thread
    ''' <summary>
    ''' True whenever no session is open; both send functions refuse to write while it is set, and
    ''' GetEvent loops only while it is False.
    ''' </summary>
    Dim Clients_End As Boolean = True
    Dim Answers As Integer

    ''' <summary>
    ''' Results of the last call: ResultCode is "1" on success and "0" on failure (one digit per
    ''' reply line after a group ends), C_Parameter holds the reply fields or a German error text,
    ''' and CE_Error holds the caught exception, if any.
    ''' </summary>
    Public CE_Error As Exception
    Public C_Parameter As New List(Of String)
    Public ResultCode As String
    Public ResultLength As Integer
    Public CGOne As GAnswer
    Public Group As Boolean = False
    Public CGAall As New List(Of GAnswer)
    Public EventDelegat As MBSEDelegate
    Public DataFile As String

    Public DataDir As String = ""      'Parameter mit default-Wert belegen
    Public Locale As String = "de-DE"
    Public CommandPort As String = "31285"
    Public EventPort As String = "31286"
    Public OptionFile As String = "Ini.xml"
    Public IsPlugin As Boolean = False
    Public MakeFile As Boolean = False
    Public AlsoEvents As Boolean = True
    Public AutoConnect As Boolean = True

    ''' <summary>
    ''' When running as a plugin, the default ports are replaced by CommandPort and EventPort,
    ''' converted from their string form. Returns False, with the exception in CE_Error, if either
    ''' connection fails.
    ''' </summary>
    Public Function Connect(Optional ByVal IP As String = "127.0.0.1", Optional Port1 As Integer = 31285, Optional Port2 As Integer = 31286) As Boolean
        If IsPlugin Then
            Port1 = CommandPort
            Port2 = EventPort
        End If
        C_Client = New TcpClient
        E_Client = New TcpClient
        Try
            C_Client.Connect(IP, Port1)
            C_Stream = C_Client.GetStream
            C_Write = New StreamWriter(C_Stream)
            C_Read = New StreamReader(C_Stream)
            ' Without events, E_Client stays unconnected and no reader thread starts.
            If AlsoEvents Then
                E_Client.Connect(IP, Port2)
                E_Stream = E_Client.GetStream
                E_Read = New StreamReader(E_Stream)
            End If
        Catch ex As Exception
            CE_Error = ex
            C_Client.Close()
            Return False
        End Try
        ' Set only after both connections are open, so a failed Connect leaves sends refused, and
        ' before the event thread starts, since it runs only while this is False.
        Clients_End = False
        If AlsoEvents Then
            EventThread = New Threading.Thread(AddressOf GetEvent)
            EventThread.IsBackground = True
            EventThread.Start()
        End If
        Return True
    End Function

    Public Function Disconnect() As Boolean
        ' Setting the session flag first makes further sends refuse and ends the event loop at its
        ' next check.
        Clients_End = True
        C_Client.Close()
        C_Stream.Close()
        C_Write.Close()
        C_Read.Close()
        If AlsoEvents Then
            E_Client.Close()
            E_Stream.Close()
            E_Read.Close()
            If EventThread.IsAlive Then
                Try
                    EventThread.Abort()
                Catch ex As Exception
                    CE_Error = ex
                    Return False
                End Try
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Runs on the background thread. Each line from the event channel is passed to EventDelegat on
    ''' this thread, not the UI thread, until the session flag is set or the server closes the
    ''' stream, which makes ReadLine return Nothing.
    ''' </summary>
    Public Sub GetEvent()
        Dim EText As String

        Try
            While Clients_End = False
                EText = E_Read.ReadLine()
                If IsNothing(EText) = False Then
                    EventDelegat.Invoke(EText)
                Else
                    Exit While
                End If
            End While
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Verbindungsfehler Event")
        End Try
    End Sub

    ''' <summary>
    ''' Sends one command and reads one reply line, returning True only when the first field is "1";
    ''' the early ResultCode = "1" returns after a refusal always give False.
    ''' </summary>
    Public Function Send_Command(ByVal Command As String) As Boolean
        Dim ReadString As String
        Dim Ax() As Char = {";"c}

        C_Parameter.Clear()
        CE_Error = Nothing
        If Clients_End Then
            ResultCode = "0"
            C_Parameter = New String() {"Keine Verbindung zum Server"}.ToList
            Return ResultCode = "1"
        End If
        ' Group commands, and any command while a group is open, must go through
        ' Send_CommandGroup, since their replies arrive only when the group ends.
        If Command = "10" Or Command = "11" Or Group = True _
        Or Command = "Begin" Or Command = "End" Then
            ResultCode = "0"
            C_Parameter = New String() {"Gruppenkommandos verwenden!"}.ToList
            ReadString = "Bei der Verwendung von Kommandogruppen" & vbCrLf & vbCrLf
            ReadString &= "Send_CommandGroup() verwenden !"
            MessageBox.Show(ReadString, "Falscher Befehl", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return ResultCode = "1"
        End If

        C_Write.WriteLine(Command)
        C_Write.Flush()

        Try
            ' For a reply "1;abc;5", ResultCode becomes "1", ResultLength 3 (counting the code)
            ' and C_Parameter {"abc", "5"}; a bare "1" leaves C_Parameter {"1"} with length 1. A
            ' closed stream yields Nothing, and the Split then throws into the Catch.
            ReadString = C_Read.ReadLine()
            C_Parameter = ReadString.Split(Ax).ToList
            ReadString = C_Parameter.Item(0)
            ResultCode = ReadString
            ResultLength = C_Parameter.Count
            If ResultLength > 1 Then C_Parameter.RemoveAt(0)
            Return ReadString = "1"
        Catch ex As Exception
            CE_Error = ex
            ResultCode = "0"
            Return ResultCode = "1"
        End Try
    End Function

    ''' <summary>
    ''' "10" or "Begin" opens a group, other commands are written without reading a reply, and "11"
    ''' or "End" closes the group and collects every reply into CGAall. Only one group can be open
    ''' at a time.
    ''' </summary>
    Public Function Send_CommandGroup(ByVal Command As String) As Boolean
        Dim ReadString As String
        Dim Item As Integer
        Dim Ax() As Char = {";"c}
        Select Case Command
            Case "10", "Begin"
                C_Parameter.Clear()
                CE_Error = Nothing
                If Group = True Then
                    ResultCode = "0"
                    C_Parameter = New String() {"Gruppen-Komando ist bereits aktiv"}.ToList
                    Return ResultCode = "1"
                End If
                If Clients_End Then
                    ResultCode = "0"
                    C_Parameter = New String() {"Keine Verbindung zum Server"}.ToList
                    Return ResultCode = "1"
                End If
                C_Write.WriteLine("10")
                C_Write.Flush()
                ' While Group is set, Send_Command refuses every command until the group ends.
                If Group = False Then Group = Not Group
                ResultCode = "1"
                Return ResultCode = "1"
            Case "11", "End"
                C_Parameter.Clear()
                CE_Error = Nothing
                ReadString = "0"
                ResultCode = ""
                CGAall.Clear()
                If Group = False Then
                    ResultCode = "0"
                    C_Parameter = New String() {"Gruppen-Komando ist nicht aktiv"}.ToList
                    Return ResultCode = "1"
                End If
                If Clients_End Then
                    ResultCode = "0"
                    C_Parameter = New String() {"Keine Verbindung zum Server"}.ToList
                    Return ResultCode = "1"
                End If
                C_Write.WriteLine("11")
                C_Write.Flush()
                ' The flag is cleared before the replies are read, so the group counts as closed
                ' even if reading them fails.
                If Group = True Then Group = Not Group

                ReadString = C_Read.ReadLine()
                ' ResultCode gets one digit per reply line: "1" when the line starts with "1",
                ' otherwise "0".
                CGOne.C_Parameter = ReadString.Split(Ax).ToList
                CGOne.ResultLength = CGOne.C_Parameter.Count
                If CGOne.C_Parameter.Item(0).StartsWith("1") = True Then
                    ResultCode = "1"
                Else
                    ResultCode = "0"
                End If
                If CGOne.C_Parameter.Count > 1 Then CGOne.C_Parameter.RemoveAt(0)
                ' The field after the code is taken as the number of further reply lines; an error
                ' text there means that none follow.
                If Not Integer.TryParse(CGOne.C_Parameter.Item(0), Answers) Then Answers = -1
                CGAall.Add(CGOne)
                ' With Answers = 2 the loop reads three more lines (1 To 3), four in all; with -1
                ' it reads none. Each Split(...).ToList builds a new list, so the CGOne structure
                ' copies added to CGAall do not share their fields.
                For Item = 1 To Answers + 1
                    ReadString = C_Read.ReadLine()
                    CGOne.C_Parameter = ReadString.Split(Ax).ToList
                    CGOne.ResultLength = CGOne.C_Parameter.Count
                    If CGOne.C_Parameter.Item(0).StartsWith("1") = True Then
                        ResultCode &= "1"
                    Else
                        ResultCode &= "0"
                    End If
                    If CGOne.C_Parameter.Count > 1 Then CGOne.C_Parameter.RemoveAt(0)
                    CGAall.Add(CGOne)
                Next

                ' A ResultCode such as "1101" marks the whole group as failed, while CGAall still
                ' holds every line for inspection.
                If ResultCode.Contains("0") Then
                    C_Parameter = New String() {"Fehler innerhalb der Gruppe"}.ToList
                End If
                Return ResultCode.Contains("0") = False

            Case Else
                C_Parameter.Clear()
                CE_Error = Nothing
                If Group = False Then
                    ResultCode = "0"
                    C_Parameter = New String() {"Gruppen-Komando ist nicht aktiv"}.ToList
                    Return ResultCode = "1"
                End If
                If Clients_End Then
                    ResultCode = "0"
                    C_Parameter = New String() {"Keine Verbindung zum Server"}.ToList
                    Return ResultCode = "1"
                End If
                C_Write.WriteLine(Command)
                C_Write.Flush()
                ResultCode = "1"
                Return ResultCode = "1"
        End Select

    End Function

    ''' <summary>
    ''' Reads /DataDir:, /Locale:, /CommandPort: and /EventPort: arguments, matched
    ''' case-sensitively; other arguments are ignored, and settings not given keep their defaults.
    ''' </summary>
    Public Function ReadData() As Boolean
        Dim Item As Integer
        Dim Zeile As String

        Item = 0
        If My.Application.CommandLineArgs.Count = 0 Then Return False
        For Each Zeile In My.Application.CommandLineArgs
            If Zeile.StartsWith("/DataDir:") Then
                DataDir = Zeile.Remove(0, "/DataDir:".Length)
                Item += 1

            ElseIf Zeile.StartsWith("/Locale:") Then
                Locale = Zeile.Remove(0, "/Locale:".Length)
                Item += 1

            ElseIf Zeile.StartsWith("/CommandPort:") Then
                CommandPort = Zeile.Remove(0, "/CommandPort:".Length)
                Item += 1

            ElseIf Zeile.StartsWith("/EventPort:") Then
                EventPort = Zeile.Remove(0, "/EventPort:".Length)
                Item += 1

            End If
        Next
        ' True needs four matches counted per argument, so a repeated key also counts: /Locale
        ' given twice with /EventPort missing still returns True.
        If Item = 4 Then Return True
        Return False

    End Function

End Module
