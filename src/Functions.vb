'''Sammlung von Befehlen

Module Functions


    'Globale Variablen des Systems
    '-----------------------------

    Public result As Boolean 'Globales Ergebniss der Funktion

    ''' <summary>
    ''' Filled by Variable_GetVariableList, which clears it first; each entry pairs one variable
    ''' name with its value as text, in reply order.
    ''' </summary>
    Public VariableList As New List(Of Variables) 'Liste der Variablen
    ''' <summary>
    ''' Name and value are both kept as text, so numeric variables must be converted by the caller,
    ''' as Variable_Get_Set_Number does with CSng.
    ''' </summary>
    Public Structure Variables
        Dim name As String 'Variablen String
        Dim value As String
    End Structure

    Public Variable As OneVariable
    ''' <summary>
    ''' Has the same two text fields as Variables, but is held in the single module-level value
    ''' Variable rather than in a list.
    ''' </summary>
    Public Structure OneVariable
        Dim name As String
        Dim value As String
    End Structure

    ''' <summary>
    ''' Filled by Object_GetList and Object_GetSelectedList, and refilled by Object_FindCopyIndex,
    ''' Object_Count and Object_Once, so its contents always reflect whichever of these ran last.
    ''' </summary>
    Public ObjectList As New List(Of String) 'Liste von Objekten
    ''' <summary>
    ''' These lists (animated objects, cameras, rails, rail vehicles, signals, controls) are each
    ''' cleared and then replaced by their matching *_GetList call, and only when a single-mode
    ''' reply has more than one element.
    ''' </summary>
    Public AnimatedList As New List(Of String)
    Public CameraList As New List(Of String)
    Public RailList As New List(Of String)
    Public RailVehicleList As New List(Of String)
    Public SignalList As New List(Of String)
    Public ControlList As New List(Of String)

    'Liste von Countdowns 
    Private CountdownList As New List(Of String)
    ''' <summary>
    ''' Kept in step with CountdownList by CountdownListRest_Get: entry i describes countdown i, so
    ''' the two lists must not be sorted or changed separately.
    ''' </summary>
    Private CountdownValue As New List(Of String)

    ''' <summary>
    ''' Filled by Text_GetList with the names that Text_GetText and Text_SetText take.
    ''' </summary>
    Public TextList As New List(Of String)
    ''' <summary>
    ''' Working record for one text display: Text_GetText fills it from a reply and Text_SetText
    ''' sends all of its fields back, so a caller reads, edits the fields, then writes.
    ''' </summary>
    Public Textobject As Text
    ''' <summary>
    ''' Field order matches the reply fields of command 501 and the order Text_SetText writes with
    ''' 502; the three Byte fields are parsed with CByte and sent with ToString.
    ''' </summary>
    Public Structure Text
        Dim name As String
        Dim a As String
        Dim Font As String
        Dim Textcolor As String
        Dim Textstyle As Byte
        Dim Textposition As Byte
        Dim Background As Byte
        Dim Backgroundcolor As String
    End Structure

    ''' <summary>
    ''' Module-level scratch values shared by the getters and geometry helpers:
    ''' Object_Position_Get_Set writes ObjectPos, Object_Angel_Get_Set writes ObjectAngel,
    ''' Object_GetSize writes ObjectSize, and Get_Distance_x_y_z writes ObjectStartPos, ObjectEndPos
    ''' and ObjectDeltaPos.
    ''' </summary>
    Public ObjectPos, ObjectAngel, ObjectSize, _
            ObjectDeltaPos, ObjectDeltaAngel, ObjectEndPos, ObjectStartPos, ObjectEndAngel, ObjectStartAngel As Coordinates
    ''' <summary>
    ''' Used for positions, angles and sizes alike; z is the component the rotation helpers work on.
    ''' </summary>
    Public Structure Coordinates 'Objekt Koordinaten
        Dim x As Single
        Dim y As Single
        Dim z As Single
    End Structure

    ''' <summary>
    ''' Object_Follow_Orientation sets it to +pi, -pi or 0, where pi is 90 in degree mode or about
    ''' 1.5708 in radian mode, and adds it to the follower's z angle only while computing the
    ''' difference.
    ''' </summary>
    Public OffsetAngel As Single 'Winkel bei relativem Folgen zwischen 0 und 180 Grad bei richtungsabhängigen Objekten
    ''' <summary>
    ''' Written in place by Object_Follow_Orientation through With, so its fields stay in this
    ''' module value after the call as well as being returned.
    ''' </summary>
    Public FollowOrentation As FollowAngel
    ''' <summary>
    ''' Written in place by Object_RotateTo in the same way; it is separate from FollowOrentation so
    ''' the two results do not overwrite each other.
    ''' </summary>
    Public RotateTo As FollowAngel
    ''' <summary>
    ''' DeltaAngel is the start-minus-end z difference folded to the shorter way round, at most half
    ''' a turn in size, and Direction is 1 or -1 to match its sign, 1 when the difference is exactly
    ''' half a turn.
    ''' </summary>
    Public Structure FollowAngel
        Dim StartAngel As Coordinates
        Dim EndAngel As Coordinates
        Dim DeltaAngel As Single
        Dim Direction As Single
    End Structure

    ''' <summary>
    ''' Filled and returned by Object_DriveTo; the start and end positions are copied from
    ''' ObjectStartPos and ObjectEndPos after Get_Distance_x_y_z has set them.
    ''' </summary>
    Public DriveTo As FollowPos
    ''' <summary>
    ''' DeltaAngel here is always in radians and left at 0 when the two objects share the same x and
    ''' y; DistanceXY is the flat distance and DirectionZ is -1, 0 or 1.
    ''' </summary>
    Public Structure FollowPos
        Dim StartPos As Coordinates
        Dim EndPos As Coordinates
        Dim DeltaAngel As Single
        Dim DistanceXY As Single
        Dim DistanceZ As Single 'relativer Z-Wert für relatives Folgen
        Dim DirectionZ As Single 'Richtung der Z-Verstellung
        Dim AlsoInZ As Boolean 'Z-Wert einbeziehen beim folgen 
        Dim FirstXY As Boolean
    End Structure

    ''' <summary>
    ''' Cleared and filled by Rail_GetCoordinates with one point for every three coordinate fields
    ''' of the reply.
    ''' </summary>
    Public TrackCoordinates As New List(Of Coordinates)
    Public TrackParameter As Track
    ''' <summary>
    ''' Field order matches the first seven reply fields of command 303 with flag 0, as read by
    ''' Rail_GetParameter.
    ''' </summary>
    Public Structure Track
        Dim lg As Single
        Dim start As Single
        Dim l1 As Single
        Dim r As Single
        Dim angel As Single
        Dim l2 As Single
        Dim c_angel As Single
    End Structure

    Public RailVehicleIsOn As IsOn
    ''' <summary>
    ''' Filled by RailVehicle_GetIsOn; when no result is read it keeps the defaults name "", index
    ''' 0, position -1 and direction True.
    ''' </summary>
    Public Structure IsOn
        Dim name As String
        Dim index As Byte
        Dim position As Single
        Dim direction As Boolean
    End Structure


    Public MakeCopy As copyname
    ''' <summary>
    ''' Filled by Object_FindCopyIndex: the *Start fields are the prefixes with the sign appended,
    ''' the Nr fields the next free numbers, and NameCopy and NameGroup the finished names with a
    ''' four-digit suffix.
    ''' </summary>
    Public Structure copyname
        Dim NameSetz As String
        Dim NameCopy As String
        Dim NameCopyStart As String
        Dim NameGroup As String
        Dim NameGroupStart As String
        Dim NrCopy As Integer
        Dim NrGroup As Integer
    End Structure

    Public SetPing As PingSet
    ''' <summary>
    ''' Input to SendPing: PingPoint and the three in* values go out in this order, and SendTo is
    ''' appended only when it is not empty.
    ''' </summary>
    Public Structure PingSet
        Dim PingPoint As Coordinates
        Dim inX As Single
        Dim inY As Single
        Dim inZ As Single
        Dim SendTo As String
    End Structure

    Public GetPing As PingGet
    ''' <summary>
    ''' Output of SendPing: PReturn tells whether the other fields were set by the latest
    ''' single-mode call.
    ''' </summary>
    Public Structure PingGet
        Dim PReturn As Boolean
        Dim GotFrom As String
        Dim PingPoint As Coordinates
    End Structure

    'Projekteigenschaften
    '--------------------

    Public Function Programm_GetVersion() As String

        ' result is set before the mode check so that group mode counts as success even though no
        ' reply is read.
        result = True

        ' In group mode the command goes through Send_CommandGroup, no reply is available, and an
        ' empty string is returned; in single mode the first reply field is the answer.
        If Clients.Group Then 'Modus Command Muster

            Clients.Send_CommandGroup("1")
            Programm_GetVersion = ""

        Else 'Modus Einzelkommando

            ' On failure "Error" is returned and result is cleared, so callers can tell a failure
            ' either by the text or by result.
            If Clients.Send_Command("1") Then Return (Clients.C_Parameter(0))
            result = False
            Return ("Error")

        End If

    End Function


    ''' <summary>
    ''' Same pattern as Programm_GetVersion with command 2: first reply field on success, "" in
    ''' group mode, "Error" with result False on failure.
    ''' </summary>
    Public Function Programm_GetDir() As String

        result = True
        If Clients.Group Then 'Modus Command Muster

            Clients.Send_CommandGroup("2")
            Programm_GetDir = ""

        Else 'Modus Einzelkommando

            If Clients.Send_Command("2") Then Return (Clients.C_Parameter(0))

            result = False
            Return ("Error")

        End If

    End Function

    Public Sub BeginnCommandGroup()

        ' Always goes through Send_CommandGroup, whatever Clients.Group holds; result takes that
        ' call's return value. EndCommandGroup below does the same with command 11.
        result = Clients.Send_CommandGroup("10")

    End Sub

    Public Sub EndCommandGroup()

        result = Clients.Send_CommandGroup("11")

    End Sub

    Public Function Project_GetID() As String

        ' Same pattern as the program queries with command 20; Project_GetName below uses 21.
        result = True
        If Clients.Group Then 'Modus Command Muster

            Clients.Send_CommandGroup("20")
            Project_GetID = ""

        Else 'Modus Einzelkommando

            If Clients.Send_Command("20") Then Return (Clients.C_Parameter(0))

            result = False
            Return ("Error")

        End If

    End Function


    Public Function Project_GetName() As String

        result = True
        If Clients.Group Then 'Modus Command Muster

            Clients.Send_CommandGroup("21")
            Project_GetName = ""

        Else 'Modus Einzelkommando

            If Clients.Send_Command("21") Then Return (Clients.C_Parameter(0))

            result = False
            Return ("Error")

        End If

    End Function


    Public Function LengthUnit_GetUnit() As String

        ' result is set to True first so group mode reports success; single mode clears it again
        ' below if the command fails or the code is unknown.
        result = True
        If Clients.Group Then
            Clients.Send_CommandGroup("40")
            Return ("")
        End If
        If Clients.Send_Command("40") Then
            ' Maps the first reply field to a unit name: "0" mm, "1" cm, "2" dm, "3" m, "4" Zoll.
            ' These codes are the same ones the LengthUnit_Set_* subs send with command 41.
            Select Case Clients.C_Parameter(0)
                Case "0"
                    Return ("mm")
                Case "1"
                    Return ("cm")
                Case "2"
                    Return ("dm")
                Case "3"
                    Return ("m")
                Case "4"
                    Return ("Zoll")
            End Select
        End If
        ' Reached both when the command fails and when the reply carries a code outside 0 to 4.
        result = False
        Return ("Error")

    End Function


    Public Sub LengthUnit_Set_mm()

        ' Only the single-mode branch updates result; in group mode result keeps whatever the
        ' previous call left there. The other setters below behave the same way.
        If Clients.Group Then
            Clients.Send_CommandGroup("41;0")
        Else
            result = Clients.Send_Command("41;0")
        End If

    End Sub


    Public Sub LengthUnit_Set_cm()

        If Clients.Group Then
            Clients.Send_CommandGroup("41;1")
        Else
            result = Clients.Send_Command("41;1")
        End If

    End Sub


    Public Sub LengthUnit_Set_dm()

        If Clients.Group Then
            Clients.Send_CommandGroup("41;2")
        Else
            result = Clients.Send_Command("41;2")
        End If

    End Sub


    Public Sub LengthUnit_Set_m()

        If Clients.Group Then
            Clients.Send_CommandGroup("41;3")
        Else
            result = Clients.Send_Command("41;3")
        End If

    End Sub


    Public Sub LengthUnit_Set_Zoll()

        If Clients.Group Then
            Clients.Send_CommandGroup("41;4")
        Else
            result = Clients.Send_Command("41;4")
        End If

    End Sub


    Public Function AngularUnit_GetUnit() As String

        ' Only "0" (Degree) and "1" (Rad) are known; the rotation helpers compare this result with
        ' "Degree", so in group mode, where "" comes back, they take the radian constants.
        result = True
        If Clients.Group Then
            Clients.Send_CommandGroup("42")
            Return ("")
        End If
        If Clients.Send_Command("42") Then
            Select Case Clients.C_Parameter(0)
                Case "0"
                    Return ("Degree")
                Case "1"
                    Return ("Rad")
            End Select
        End If
        result = False
        Return ("Error")

    End Function


    Public Sub AngularUnit_SetDegree()

        ' Sends code 0, which AngularUnit_GetUnit reads back as "Degree"; AngularUnit_SetRad sends
        ' 1.
        If Clients.Group Then
            Clients.Send_CommandGroup("43;0")
        Else
            result = Clients.Send_Command("43;0")
        End If

    End Sub


    Public Sub AngularUnit_SetRad()

        If Clients.Group Then
            Clients.Send_CommandGroup("43;1")
        Else
            result = Clients.Send_Command("43;1")
        End If

    End Sub

    Public Property AnimationMBS_Get_Set As Boolean

        Get
            ' In group mode the getter cannot read a reply and returns True as a placeholder; in
            ' single mode only a first field of "1" counts as on.
            If Clients.Group Then
                Clients.Send_CommandGroup("50")
                Return (True)
            End If

            result = Clients.Send_Command("50")
            If Clients.C_Parameter(0) = "1" Then Return (True)
            Return (False)
        End Get
        Set(ByVal value As Boolean)
            ' The setter sends 51 with "1" or "0"; the getter uses 50, so each on/off setting has
            ' a query code and the next number as its set code.
            If Clients.Group Then
                If value Then
                    Clients.Send_CommandGroup("51;1")
                Else
                    Clients.Send_CommandGroup("51;0")
                End If
            Else
                If value Then
                    result = Clients.Send_Command("51;1")
                Else
                    result = Clients.Send_Command("51;0")
                End If
            End If
        End Set
    End Property

    Public Property SoundMBS_Get_Set As Boolean

        Get
            ' Same pattern as AnimationMBS_Get_Set with query 52 and set 53.
            If Clients.Group Then
                Clients.Send_CommandGroup("52")
                Return (True)
            End If

            result = Clients.Send_Command("52")
            If Clients.C_Parameter(0) = "1" Then Return (True)
            Return (False)
        End Get
        Set(ByVal value As Boolean)
            If Clients.Group Then
                If value Then
                    Clients.Send_CommandGroup("53;1")
                Else
                    Clients.Send_CommandGroup("53;0")
                End If
            Else
                If value Then
                    result = Clients.Send_Command("53;1")
                Else
                    result = Clients.Send_Command("53;0")
                End If
            End If
        End Set
    End Property

    Public Property SimulationMBS_Get_Set As Boolean

        Get
            ' Same pattern with query 54 and set 55.
            If Clients.Group Then
                Clients.Send_CommandGroup("54")
                Return (True)
            End If

            result = Clients.Send_Command("54")
            If Clients.C_Parameter(0) = "1" Then Return (True)
            Return (False)
        End Get
        Set(ByVal value As Boolean)
            If Clients.Group Then
                If value Then
                    Clients.Send_CommandGroup("55;1")
                Else
                    Clients.Send_CommandGroup("55;0")
                End If
            Else
                If value Then
                    result = Clients.Send_Command("55;1")
                Else
                    result = Clients.Send_Command("55;0")
                End If
            End If
        End Set
    End Property

    'Variable Globale Text-Variable des Systems
    '------------------------------------------

    Public Sub Variable_GetVariableList()

        ' v is a structure, so each Add stores a copy and reusing v on the next pass does not
        ' change entries already in the list.
        Dim v As Variables

        ' Cleared before the mode check, so in group mode and on failure the list is left empty.
        VariableList.Clear()

        If Clients.Group Then 'Modus Command Muster

            Clients.Send_CommandGroup("60")

        Else 'Modus Einzelkommando

            result = Clients.Send_Command("60")
            ' A reply of one element or less is treated as no variables and reported through
            ' result False.
            If result And Clients.ResultLength > 1 Then
                ' The reply alternates name and value, so it is walked two at a time: fields
                ' "A","1","B","x" give the entries (A,1) and (B,x).
                For x As Integer = 0 To Clients.C_Parameter.Count - 1 Step 2
                    v.name = Clients.C_Parameter(x)
                    v.value = Clients.C_Parameter(x + 1)
                    VariableList.Add(v)
                Next
            Else
                result = False

            End If

        End If

    End Sub

    Public Property Variable_Get_Set_Number(ByVal name As String) As Single

        Get
            If Clients.Group Then 'Modus Command Muster

                ' Command 61 with the name is the same read that Variable_Get_Set_Text uses; in
                ' group mode 0.0 comes back as a placeholder.
                Clients.Send_CommandGroup(String.Join(";", "61", name))
                Return (0.0)

            Else 'Modus Einzelkommando

                result = Clients.Send_Command(String.Join(";", "61", name))
                If result And Clients.ResultLength > 1 Then
                    ' CSng converts the text under the current culture, so the decimal separator
                    ' in the reply must match it.
                    Return (CSng(Clients.C_Parameter(0)))
                Else
                    ' -999.999 marks a failed read or a reply of one element or less; result is
                    ' False only when the command itself failed.
                    Return (-999.999)
                End If

            End If
        End Get

        Set(ByVal value As Single)

            If Clients.Group Then 'Modus Command Muster

                ' String.Join formats the Single through ToString under the current culture, so
                ' 1.5 may be written as "1,5".
                Clients.Send_CommandGroup(String.Join(";", "62", name, value))

            Else 'Modus Einzelkommando

                result = Clients.Send_Command(String.Join(";", "62", name, value))

            End If

        End Set
    End Property

    Public Property Variable_Get_Set_Text(ByVal name As String) As String

        Get
            If Clients.Group Then 'Modus Command Muster

                ' Text variant of the same read; it returns "" in group mode and "Error" on
                ' failure or on a reply of one element or less.
                Clients.Send_CommandGroup(String.Join(";", "61", name))
                Return ("")

            Else 'Modus Einzelkommando

                result = Clients.Send_Command(String.Join(";", "61", name))
                If result And Clients.ResultLength > 1 Then Return (Clients.C_Parameter(0))
                Return ("Error")

            End If
        End Get

        Set(ByVal value As String)


            If Clients.Group Then 'Modus Command Muster
                Clients.Send_CommandGroup(String.Join(";", "62", name, value))
            Else 'Modus Einzelkommando
                result = Clients.Send_Command(String.Join(";", "62", name, value))
            End If

        End Set
    End Property

    'Scriptdurchführung
    '------------------
    'Die Zeiten werden in ms angegeben im Projekt in s mit 3 Nachkommastellen

    Public Sub Countdows_Get(Optional ByVal onlyactive As Boolean = True)

        ' The onlyactive flag is sent as "1" or "0" after code 70.
        Dim name As String

        ' Cleared first, so a group-mode call or a reply of one element or less leaves
        ' CountdownList empty.
        CountdownList.Clear()

        If Clients.Group Then
            If onlyactive Then
                Clients.Send_CommandGroup(String.Join(";", "70", "1"))
            Else
                Clients.Send_CommandGroup(String.Join(";", "70", "0"))
            End If
        Else
            If onlyactive Then
                result = Clients.Send_Command(String.Join(";", "70", "1"))
            Else
                result = Clients.Send_Command(String.Join(";", "70", "0"))
            End If
            ' Every reply field is taken as one countdown name; the list is then sorted, and
            ' CountdownListRest_Get later depends on that sorted order.
            If Clients.ResultLength > 1 Then
                For Each name In Clients.C_Parameter
                    CountdownList.Add(name)
                Next
                CountdownList.Sort()
            End If
        End If

    End Sub

    Public Sub CountdownRest_Get(ByVal name As String)


    End Sub

    ''' <summary>
    ''' Queries each name in CountdownList one by one with command 71 and builds matching lines in
    ''' CountdownValue; it calls Send_Command directly whatever Clients.Group holds.
    ''' </summary>
    Public Sub CountdownListRest_Get()

        Dim name As String
        Dim a As String

        ' With an empty CountdownList this returns before the Clear, so CountdownValue keeps its
        ' previous contents.
        If CountdownList.Count <= 0 Then Return 'leere Liste

        CountdownValue.Clear()

        For Each name In CountdownList

            result = Clients.Send_Command(String.Join(";", "71", name))
            If result Then
                ' Reply fields 0 and 1 are the remaining and total time and field 2 the autostart
                ' flag: "12.5","60","1" give " Rest=12.5s von 60s Autostart".
                a = " Rest=" + Clients.C_Parameter(0) + "s von " + Clients.C_Parameter(1) + "s"
                If Clients.C_Parameter(2) = "1" Then a = a + " Autostart"
                CountdownValue.Add(a)
            Else
                ' A failed query still adds a line, so CountdownValue stays the same length as
                ' CountdownList.
                CountdownValue.Add(" Countdown ist abgelaufen")
            End If

        Next

    End Sub

    'Animation des Projektes starten, geschieht Eine MBS-Animation unendlich lange
    'so fehlt sie ohne MBS-Animation so wird sie für die vorgegebene 
    'Zeit durchgeführt
    'übergeben wird die für den Animationsablauf vorgegebene Zeit in Sekunden
    'Das Projekt muß im Simulationsmodus sein

    Public Sub AnimationMBS_Start(ByVal seconds As Single)

        ' seconds is written through ToString under the current culture after code 80.
        If Clients.Group Then 'Modus Command Muster
            Clients.Send_CommandGroup(String.Join(";", "80", seconds))
        Else 'Modus Einzelkommando
            result = Clients.Send_Command(String.Join(";", "80", seconds))
        End If

    End Sub


    'Objekt-Eigenschaften
    '--------------------

    Public Sub Object_GetList(ByVal typ As Byte) 'Objektliste erzeugen nun Liste der Objekte mit objektname<Typ übergeben

        ' Cleared before the call; on a reply of one element or less the list stays empty and
        ' result is set to False, which Object_FindCopyIndex and the counting functions rely on.
        ObjectList.Clear()

        If Clients.Group Then 'Modus Command Muster

            Clients.Send_CommandGroup(String.Join(";", "100", typ))

        Else 'Modus Einzelkommando

            result = Clients.Send_Command(String.Join(";", "100", typ))
            If result And Clients.ResultLength > 1 Then
                ObjectList = Clients.C_Parameter
            Else
                result = False

            End If

        End If

    End Sub


    Public Function Object_GetTyp(ByVal name As String) As Integer

        If Clients.Group Then 'Modus Command Muster

            Clients.Send_CommandGroup(String.Join(";", "101", name))
            ' In group mode 1 is returned as a placeholder, while single-mode failure gives -1;
            ' Object_Count and Object_Once treat only -1 as unknown.
            Return (1)

        Else 'Modus Einzelkommando

            result = Clients.Send_Command(String.Join(";", "101", name))
            If result Then Return (CInt(Clients.C_Parameter(0)))
            Return (-1)

        End If

    End Function


    Public Property Object_Position_Get_Set(ByVal name As String) As Coordinates 'Objekt Position

        Get
            ' Reset first so that group mode and a failed read both return (0,0,0); ObjectPos is a
            ' module field, so this also changes the last stored position.
            ObjectPos.x = 0.0 : ObjectPos.y = 0.0 : ObjectPos.z = 0.0

            If Clients.Group Then 'Modus Command Muster

                Clients.Send_CommandGroup(String.Join(";", "102", name))
                Return (ObjectPos)

            Else 'Modus Einzelkommando

                ' Reply fields 0 to 2 are x, y and z; Get_Distance_x_y_z calls this getter twice
                ' and keeps the first result flag.
                result = Clients.Send_Command(String.Join(";", "102", name))
                If result Then
                    ObjectPos.x = CSng(Clients.C_Parameter(0))
                    ObjectPos.y = CSng(Clients.C_Parameter(1))
                    ObjectPos.z = CSng(Clients.C_Parameter(2))
                    Return (ObjectPos)
                End If
                Return (ObjectPos)

            End If
        End Get

        Set(ByVal value As Coordinates)


            If Clients.Group Then 'Modus Command Muster

                ' Set command 103 is the getter's 102 plus one, with the three coordinates
                ' appended in x, y, z order and formatted under the current culture.
                Clients.Send_CommandGroup(String.Join(";", "103", name, (value.x), (value.y), (value.z)))

            Else 'Modus Einzelkommando

                result = Clients.Send_Command(String.Join(";", "103", name, (value.x), (value.y), (value.z)))

            End If

        End Set
    End Property


    Public Property Object_Angel_Get_Set(ByVal name As String) As Coordinates 'Objekt Orientiernug

        Get
            ' Same pattern as the position property, with 104 to read and 105 to write; the
            ' rotation helpers use only the z component of what comes back.
            ObjectAngel.x = 0.0 : ObjectAngel.y = 0.0 : ObjectAngel.z = 0.0

            If Clients.Group Then 'Modus Command Muster

                Clients.Send_CommandGroup(String.Join(";", "104", name))
                Return (ObjectAngel)

            Else 'Modus Einzelkommando

                result = Clients.Send_Command(String.Join(";", "104", name))
                If result Then
                    ObjectAngel.x = CSng(Clients.C_Parameter(0))
                    ObjectAngel.y = CSng(Clients.C_Parameter(1))
                    ObjectAngel.z = CSng(Clients.C_Parameter(2))
                    Return (ObjectAngel)
                End If
                Return (ObjectAngel)

            End If
        End Get

        Set(ByVal value As Coordinates)


            If Clients.Group Then 'Modus Command Muster

                Clients.Send_CommandGroup(String.Join(";", "105", name, (value.x), (value.y), (value.z)))

            Else 'Modus Einzelkommando

                result = Clients.Send_Command(String.Join(";", "105", name, (value.x), (value.y), (value.z)))

            End If

        End Set
    End Property

    Public Property Object_Scale_Get_Set(ByVal name As String) As Single 'Objekt Größe 


        Get
            If Clients.Group Then 'Modus Command Muster

                Clients.Send_CommandGroup(String.Join(";", "106", name))
                ' -1.0 is returned both as the group-mode placeholder and on failure.
                Return (-1.0)

            Else 'Modus Einzelkommando

                result = Clients.Send_Command(String.Join(";", "106", name))
                If result Then Return (CSng(Clients.C_Parameter(0)))
                Return (-1.0)

            End If
        End Get

        Set(ByVal value As Single)

            If Clients.Group Then 'Modus Command Muster

                Clients.Send_CommandGroup(String.Join(";", "107", name, value))

            Else 'Modus Einzelkommando

                result = Clients.Send_Command(String.Join(";", "107", name, value))

            End If

        End Set
    End Property


    Public Sub Object_GetSize(ByVal name As String)

        ' Reset first, so ObjectSize holds zeros unless the single-mode reply was read; the result
        ' is left in ObjectSize and not returned.
        ObjectSize.x = 0.0 : ObjectSize.y = 0.0 : ObjectSize.z = 0.0

        If Clients.Group Then 'Modus Command Muster

            Clients.Send_CommandGroup(String.Join(";", "108", name))

        Else 'Modus Einzelkommando

            result = Clients.Send_Command(String.Join(";", "108", name))
            If result Then
                ObjectSize.x = CSng(Clients.C_Parameter(0))
                ObjectSize.y = CSng(Clients.C_Parameter(1))
                ObjectSize.z = CSng(Clients.C_Parameter(2))
            End If

        End If

    End Sub


    'Objekt-Methoden
    '---------------

    Public Sub Object_GetSelectedList()

        ' Same list handling as Object_GetList, but command 130 carries no type and the reply is
        ' the names of the selected objects.
        ObjectList.Clear()

        If Clients.Group Then 'Modus Command Muster

            Clients.Send_CommandGroup("130")

        Else 'Modus Einzelkommando

            result = Clients.Send_Command("130")
            If result And Clients.ResultLength > 1 Then
                ObjectList = Clients.C_Parameter
            Else
                result = False

            End If

        End If

    End Sub

    Public Sub Object_SelectNothing()

        If Clients.Group Then 'Modus Command Muster

            ' Code 131 with "0" and no names; Object_SelectOne and Object_SelectList send the same
            ' code followed by names.
            Clients.Send_CommandGroup("131;0")

        Else 'Modus Einzelkommando

            result = Clients.Send_Command("131;0")

        End If

    End Sub


    Public Sub Object_SelectOne(ByVal add As Boolean, ByVal name As String)

        Dim n As String = "131;"
        ' The add flag becomes "1" or "0" after 131, giving for example "131;1;Lok" when add is
        ' True.
        If add Then n = n + "1" Else n = n + "0"

        If Clients.Group Then 'Modus Command Muster

            Clients.Send_CommandGroup(String.Join(";", n, name))

        Else 'Modus Einzelkommando

            result = Clients.Send_Command(String.Join(";", n, name))

        End If

    End Sub


    Public Sub Object_SelectList(ByVal add As Boolean, ByVal list As List(Of String))

        Dim n As String = "131;" 'Basismessage bauen 
        If add Then n = n + "1" Else n = n + "0"

        ' With an empty list nothing is sent and result keeps its previous value.
        If list.Count > 0 Then
            For Each a As String In list 'Liste der angeklickten auswerten
                n = String.Join(";", n, a)
            Next

            If Clients.Group Then 'Modus Command Muster
                Clients.Send_CommandGroup(n)
            Else 'Modus Einzelkommando
                result = Clients.Send_Command(n)
            End If

        End If

    End Sub


    Public Function SendPing(ByVal Ping As PingSet) As Boolean

        Dim n As String = "132" 'Basismessage bauen 
        ' The message is 132 followed by the point's x, y, z and then inX, inY, inZ, each written
        ' through ToString under the current culture.
        n = String.Join(";", n, Ping.PingPoint.x.ToString, Ping.PingPoint.y.ToString, Ping.PingPoint.z.ToString, _
                        Ping.inX.ToString, Ping.inY.ToString, Ping.inZ.ToString)
        If Ping.SendTo <> "" Then n = String.Join(";", n, Ping.SendTo)

        ' In group mode True is returned without touching GetPing, so its fields still hold the
        ' previous call's values.
        If Clients.Group Then
            Clients.Send_CommandGroup(n)
            Return True
        End If

        result = Clients.Send_Command(n)
        ' A failed command or a one-element reply counts as no answer: PReturn is cleared and the
        ' other GetPing fields keep their old values.
        If Not result Or Clients.ResultLength = 1 Then
            GetPing.PReturn = False
            Return False
        End If

        ' Reply field 0 is the answering object's name and fields 1 to 3 the point, each converted
        ' with CSng.
        GetPing.GotFrom = Clients.C_Parameter(0)
        GetPing.PingPoint.x = CSng(Clients.C_Parameter(1))
        GetPing.PingPoint.y = CSng(Clients.C_Parameter(2))
        GetPing.PingPoint.z = CSng(Clients.C_Parameter(3))
        GetPing.PReturn = True

        Return True

    End Function


    Public Sub Object_AddFromCataog(ByVal GUI As String, ByVal name As String)

        If Clients.Group Then 'Modus Command Muster

            ' GUI and name are sent unchanged after 134; no reply is read in either mode.
            Clients.Send_CommandGroup(String.Join(";", "134", GUI, name))

        Else 'Modus Einzelkommando

            result = Clients.Send_Command(String.Join(";", "134", GUI, name))

        End If

    End Sub


    Public Sub Object_Clone(ByVal objectname As String, ByVal clonename As String)

        If Clients.Group Then 'Modus Command Muster

            ' Command 135 with the source name and then the clone's name.
            Clients.Send_CommandGroup(String.Join(";", "135", objectname, clonename))

        Else 'Modus Einzelkommando

            result = Clients.Send_Command(String.Join(";", "135", objectname, clonename))

        End If

    End Sub


    Public Sub Object_Delete(ByVal objectname As String)

        If Clients.Group Then 'Modus Command Muster

            ' Command 136 with one object name.
            Clients.Send_CommandGroup(String.Join(";", "136", objectname))

        Else 'Modus Einzelkommando

            result = Clients.Send_Command(String.Join(";", "136", objectname))

        End If

    End Sub


    Public Sub Object_Rename(ByVal oldname As String, ByVal newname As String)

        If Clients.Group Then 'Modus Command Muster

            ' Command 137 with the old name and then the new name.
            Clients.Send_CommandGroup(String.Join(";", "137", oldname, newname))

        Else 'Modus Einzelkommando

            result = Clients.Send_Command(String.Join(";", "137", oldname, newname))

        End If

    End Sub


    Public Sub Object_GroupSelected(ByVal groupname As String)

        If Clients.Group Then 'Modus Command Muster

            ' Only the group name follows 138, unlike Object_GroupList, which sends the same code
            ' followed by member names.
            Clients.Send_CommandGroup(String.Join(";", "138", groupname))

        Else 'Modus Einzelkommando

            result = Clients.Send_Command(String.Join(";", "138", groupname))

        End If

    End Sub


    Public Sub Object_GroupList(ByVal groupname As String, ByVal list As List(Of String))

        ' The message starts as 138 and the group name; each list entry is then appended, for
        ' example "138;G1;A;B".
        Dim n As String = String.Join(";", "138", groupname) 'Basismessage bauen 
        Dim a As String

        ' As in Object_SelectList, an empty list sends nothing and leaves result as it was.
        If list.Count > 0 Then

            For Each a In list 'Liste der angeklickten auswerten
                n = String.Join(";", n, a)
            Next

            If Clients.Group Then 'Modus Command Muster
                Clients.Send_CommandGroup(n)
            Else 'Modus Einzelkommando
                result = Clients.Send_Command(n)
            End If

        End If

    End Sub


    Public Sub Object_Unguoup(ByVal name As String)

        If Clients.Group Then 'Modus Command Muster

            ' Command 139 with one name.
            Clients.Send_CommandGroup(String.Join(";", "139", name))

        Else 'Modus Einzelkommando

            result = Clients.Send_Command(String.Join(";", "139", name))

        End If

    End Sub


    Public Sub Object_LinkObject(ByVal follower As String, ByVal followme As String)

        If Clients.Group Then 'Modus Command Muster

            ' Command 140 with the follower first and then the object it follows;
            ' Object_UnlinkObject sends 141 with the follower alone.
            Clients.Send_CommandGroup(String.Join(";", "140", follower, followme))

        Else 'Modus Einzelkommando

            result = Clients.Send_Command(String.Join(";", "140", follower, followme))

        End If

    End Sub


    Public Sub Object_UnlinkObject(ByVal name As String)

        If Clients.Group Then 'Modus Command Muster

            Clients.Send_CommandGroup(String.Join(";", "141", name))

        Else 'Modus Einzelkommando

            result = Clients.Send_Command(String.Join(";", "141", name))

        End If

    End Sub

    Public Function Object_GetLinkedObject(ByVal name As String) As String

        If Clients.Group Then 'Modus Command Muster

            Clients.Send_CommandGroup(String.Join(";", "142", name))
            Return ("")

        Else 'Modus Einzelkommando

            result = Clients.Send_Command(String.Join(";", "142", name))
            ' result is set but not checked here; any reply of one element or less, failed or not,
            ' returns "NoLink".
            If Clients.ResultLength > 1 Then Return (Clients.C_Parameter(0))
            Return ("NoLink")

        End If

    End Function


    Public Property Object_Visible_Get_Set(ByVal name As String) As Boolean 'Objekt sichtbar


        Get
            If Clients.Group Then 'Modus Command Muster

                Clients.Send_CommandGroup(String.Join(";", "143", name))
                Return (True)

            Else 'Modus Einzelkommando

                result = Clients.Send_Command(String.Join(";", "143", name))
                ' Nested single-line If: True only when the command succeeded and the first field
                ' is "1", otherwise False.
                If result Then If Clients.C_Parameter(0) = "1" Then Return (True)

                Return (False)

            End If
        End Get

        Set(ByVal value As Boolean)

            If Clients.Group Then 'Modus Command Muster

                If value Then
                    Clients.Send_CommandGroup(String.Join(";", "144", name, "1"))
                Else
                    Clients.Send_CommandGroup(String.Join(";", "144", name, "0"))
                End If

            Else 'Modus Einzelkommando

                If value Then
                    result = Clients.Send_Command(String.Join(";", "144", name, "1"))
                Else
                    result = Clients.Send_Command(String.Join(";", "144", name, "0"))
                End If

            End If

        End Set
    End Property


    'Eigenschaften von Animationen in Objekten
    '-----------------------------------------

    Public Sub Object_GetAnimatedObjectsList()

        ' Same list handling as Object_GetList with command 150 and no type.
        AnimatedList.Clear()

        If Clients.Group Then 'Modus Command Muster

            Clients.Send_CommandGroup("150")

        Else 'Modus Einzelkommando

            result = Clients.Send_Command("150")
            If result And Clients.ResultLength > 1 Then
                AnimatedList = Clients.C_Parameter
            Else
                result = False

            End If

        End If

    End Sub


    Public Sub Object_AnimationStart(ByVal ObjectName As String, ByVal forward As Boolean, _
                                     ByVal restart As Boolean, _
                                     Optional ByVal AnimationName As String = "")

        ' The message always has the fields 151, object, animation, direction and restart.
        Dim n As String = String.Join(";", "151", ObjectName)

        ' An empty animation name still takes a slot, giving "151;Lok;;1;0" for a forward start
        ' without restart; Object_AnimationStop below leaves the slot out instead.
        If AnimationName = "" Then
            n += ";"
        Else
            n = String.Join(";", n, AnimationName)
        End If

        ' forward becomes "1" and backward "-1"; restart then adds "1" or "0".
        If forward Then
            n = String.Join(";", n, "1")
        Else
            n = String.Join(";", n, "-1")
        End If
        If restart Then
            n = String.Join(";", n, "1")
        Else
            n = String.Join(";", n, "0")
        End If

        If Clients.Group Then 'Modus Command Muster
            Clients.Send_CommandGroup(n)
        Else 'Modus Einzelkommando
            result = Clients.Send_Command(n)
        End If

    End Sub


    Public Sub Object_AnimationStop(ByVal ObjectName As String, Optional ByVal AnimationName As String = "")

        Dim n As String = String.Join(";", "152", ObjectName)

        ' Without an animation name the message is just "152;Lok".
        If AnimationName <> "" Then
            n = String.Join(";", n, AnimationName)
        End If

        If Clients.Group Then 'Modus Command Muster
            Clients.Send_CommandGroup(n)
        Else 'Modus Einzelkommando
            result = Clients.Send_Command(n)
        End If

    End Sub


    Public Sub Object_AnimationReset(ByVal Objectname As String, ByVal tobeginn As Boolean, _
                                     Optional ByVal AnimationName As String = "")

        ' As in Object_AnimationStart, an empty animation name leaves an empty field, so the
        ' message always has four fields.
        Dim n As String = String.Join(";", "153", Objectname)

        If AnimationName = "" Then
            n += ";"
        Else
            n = String.Join(";", n, AnimationName)
        End If

        ' tobeginn sends "0" and anything else "1", the opposite of the usual true-as-1 mapping
        ' used elsewhere in this module.
        If tobeginn Then
            n = String.Join(";", n, "0")
        Else
            n = String.Join(";", n, "1")
        End If

        If Clients.Group Then 'Modus Command Muster
            Clients.Send_CommandGroup(n)
        Else 'Modus Einzelkommando
            result = Clients.Send_Command(n)
        End If

    End Sub


    Public Sub Object_AnimationSet(ByVal Objectname As String, ByVal ToPoint As Single, _
                                     Optional ByVal AnimationName As String = "")

        ' Built like Object_AnimationReset with the same code 153, but the last field is the
        ' ToPoint value rather than a 0 or 1 flag.
        Dim n As String = String.Join(";", "153", Objectname)

        If AnimationName = "" Then
            n += ";"
        Else
            n = String.Join(";", n, AnimationName)
        End If

        ' ToPoint.ToString uses the current culture, so the decimal separator depends on the
        ' machine's settings.
        n = String.Join(";", n, ToPoint.ToString)

        If Clients.Group Then 'Modus Command Muster
            Clients.Send_CommandGroup(n)
        Else 'Modus Einzelkommando
            result = Clients.Send_Command(n)
        End If

    End Sub

    'Eigenschaften von Soundsequenzen
    '---------------------------------

    Public Sub Object_SoundStart(ByVal ObjectName As String, _
                                 ByVal restart As Boolean, _
                                 Optional ByVal SoundName As String = "")

        ' The message always has the fields 161, object, sound and restart, with an empty sound
        ' field when no name is given, for example "161;Lok;;1".
        Dim n As String = String.Join(";", "161", ObjectName)

        If SoundName = "" Then
            n += ";"
        Else
            n = String.Join(";", n, SoundName)
        End If

        If restart Then
            n = String.Join(";", n, "1")
        Else
            n = String.Join(";", n, "0")
        End If

        If Clients.Group Then 'Modus Command Muster
            Clients.Send_CommandGroup(n)
        Else 'Modus Einzelkommando
            result = Clients.Send_Command(n)
        End If

    End Sub

    Public Sub Object_SoundPause(ByVal ObjectName As String, _
                                 Optional ByVal SoundName As String = "")

        ' Pause (162) and stop (163) append the sound name only when one is given, like
        ' Object_AnimationStop.
        Dim n As String = String.Join(";", "162", ObjectName)

        If SoundName <> "" Then
            n = String.Join(";", n, SoundName)
        End If

        If Clients.Group Then 'Modus Command Muster
            Clients.Send_CommandGroup(n)
        Else 'Modus Einzelkommando
            result = Clients.Send_Command(n)
        End If

    End Sub

    Public Sub Object_SoundStop(ByVal ObjectName As String, _
                                Optional ByVal SoundName As String = "")

        Dim n As String = String.Join(";", "163", ObjectName)

        If SoundName <> "" Then
            n = String.Join(";", n, SoundName)
        End If

        If Clients.Group Then 'Modus Command Muster
            Clients.Send_CommandGroup(n)
        Else 'Modus Einzelkommando
            result = Clients.Send_Command(n)
        End If

    End Sub


    'Licht
    '------

    Public Sub Light_SetByRGB(ByVal skyR As Byte, ByVal skyG As Byte, ByVal skyB As Byte, _
                         ByVal ambR As Byte, ByVal ambG As Byte, ByVal ambB As Byte, _
                         ByVal difR As Byte, ByVal difG As Byte, ByVal difB As Byte, _
                         ByVal lighton As Boolean)

        ' The message is 201 followed by the sky, ambient and diffuse colours as six-digit hex
        ' strings from HexFromRGB and then the on flag; for example sky (255,128,0) is sent as
        ' FF8000.
        Dim n As String = "201" 'Basismessage bauen -> Einstellen des Himmelslichtes aus dem HTML-Color-Code

        n = String.Join(";", n, HexFromRGB(skyR, skyG, skyB))

        'Den Ambientlicht-Wert an der Message anhängen -> Einstellen des Ambientlichtes aus dem HTML-Color-Code
        n = String.Join(";", n, HexFromRGB(ambR, ambG, ambB))

        'Den Diffuslicht-Wert an der Message anhängen -> Einstellen des Diffuslichtes aus dem HTML-Color-Code
        n = String.Join(";", n, HexFromRGB(difR, difG, difB))

        If lighton Then
            n = String.Join(";", n, "1")
        Else
            n = String.Join(";", n, "0")
        End If


        If Clients.Group Then
            Clients.Send_CommandGroup(n)
        Else
            result = Clients.Send_Command(n)
        End If

    End Sub

    Public Sub Light_SetByValue(ByVal sky As String, ByVal ambient As String, ByVal diffus As String, _
                         ByVal lighton As Boolean)

        ' Same message as Light_SetByRGB, but the three colour strings are passed on unchanged, so
        ' the caller must supply them in the same hex form.
        Dim n As String = "201" 'Basismessage bauen -> Einstellen des Himmelslichtes aus dem HTML-Color-Code

        n = String.Join(";", n, sky)

        'Den Ambientlicht-Wert an der Message anhängen -> Einstellen des Ambientlichtes aus dem HTML-Color-Code
        n = String.Join(";", n, ambient)

        'Den Diffuslicht-Wert an der Message anhängen -> Einstellen des Diffuslichtes aus dem HTML-Color-Code
        n = String.Join(";", n, diffus)

        If lighton Then
            n = String.Join(";", n, "1")
        Else
            n = String.Join(";", n, "0")
        End If


        If Clients.Group Then
            Clients.Send_CommandGroup(n)
        Else
            result = Clients.Send_Command(n)
        End If

    End Sub

    'Kamera-Eigenschaften
    '--------------------

    Public Sub Camera_GetList()

        ' Same list handling as Object_GetList with command 250 and no type.
        CameraList.Clear()

        If Clients.Group Then 'Modus Command Muster

            Clients.Send_CommandGroup("250")  'Kameraliste

        Else 'Modus Einzelkommando

            'Kameraliste erstellen

            result = Clients.Send_Command("250")
            If result And Clients.ResultLength > 1 Then
                CameraList = Clients.C_Parameter
            Else
                result = False

            End If

        End If

    End Sub


    'Screenshots
    '-----------

    Public Sub Screeshot_ToClipboard(ByVal camera As String, ByVal width As Integer, ByVal hight As Integer, _
                                         ByVal compress As Integer)

        ' Screenshots always go through Send_Command, whatever Clients.Group holds, because the
        ' image comes back as base64 text in the first reply field.
        result = Clients.Send_Command(String.Join(";", "260", camera, width, hight, compress))

        If result Then
            ' The decoded image is disposed after the copy; Clipboard.SetImage expects the calling
            ' thread to be a single-threaded apartment, as a Windows Forms UI thread is.
            Using img = Base64ToImage(Clients.C_Parameter(0))
                System.Windows.Forms.Clipboard.SetImage(img)
            End Using
        End If

    End Sub


    Public Sub Screenshot_Save(ByVal camera As String, ByVal width As Integer, ByVal hight As Integer, _
                                   ByVal compress As Integer, ByVal Name As String)

        ' Same request as Screeshot_ToClipboard with camera, width, height and compression after
        ' 260.
        result = Clients.Send_Command(String.Join(";", "260", camera, width, hight, compress))
        If result Then
            Using img = Base64ToImage(Clients.C_Parameter(0))
                ' Always saved in JPEG format, whatever extension Name carries.
                img.Save(Name, System.Drawing.Imaging.ImageFormat.Jpeg)
            End Using
        End If

    End Sub


    Public Function Base64ToImage(ByVal base64Code As String) As System.Drawing.Image

        ' Convert.FromBase64String throws a FormatException on text that is not valid base64, and
        ' this function does not catch it.
        Dim buffer As Byte() = Convert.FromBase64String(base64Code)
        Dim memStream As New System.IO.MemoryStream(buffer, 0, buffer.Length)
        ' The memory stream is not disposed here because Image.FromStream needs its stream to stay
        ' open for as long as the image is used.
        Dim img As System.Drawing.Image = System.Drawing.Image.FromStream(memStream, True) 'Get Image from Stream

        Return img

    End Function

    'Aktive Kamera des Projektes

    Public Property Camera_Active_Get_Set(Optional ByVal Set_technicview As Boolean = False) As String

        Get
            ' In group mode "" is returned; in single mode the first reply field is the camera
            ' name.
            If Clients.Group Then 'Modus Command Muster

                Clients.Send_CommandGroup("270")
                Return ("")

            Else 'Modus Einzelkommando

                result = Clients.Send_Command("270")
                ' For the 2D camera a second field of "1" adds " (technische Zeichnung)" to the
                ' returned name, so that text will not match "2D-Kamera" if passed back to the
                ' setter.
                If Clients.C_Parameter(0) = "2D-Kamera" Then
                    If Clients.C_Parameter(1) = "1" Then Return (Clients.C_Parameter(0) + " (technische Zeichnung)")
                    Return (Clients.C_Parameter(0))
                End If
                Return (Clients.C_Parameter(0))
            End If
        End Get

        Set(ByVal value As String)
            If Clients.Group Then 'Modus Command Muster
                ' Only the 2D camera gets the extra "1" or "0" field from Set_technicview; any
                ' other camera name is sent alone after 271.
                If value = "2D-Kamera" Then
                    If Set_technicview Then
                        Clients.Send_CommandGroup(String.Join(";", "271", value, "1"))
                    Else
                        Clients.Send_CommandGroup(String.Join(";", "271", value, "0"))
                    End If
                Else
                    Clients.Send_CommandGroup(String.Join(";", "271", value))
                End If
            Else 'Modus Einzelkommando
                If value = "2D-Kamera" Then
                    If Set_technicview Then
                        result = Clients.Send_Command(String.Join(";", "271", value, "1"))
                    Else
                        result = Clients.Send_Command(String.Join(";", "271", value, "0"))
                    End If
                Else
                    result = Clients.Send_Command(String.Join(";", "271", value))
                End If
            End If
        End Set
    End Property

    'Eigenschaften von Gleisten
    '--------------------------

    Public Sub Rail_GetList(ByVal typ As Byte)

        ' Same list handling as Object_GetList with command 300 and the type.
        RailList.Clear()

        If Clients.Group Then 'Modus Command Muster

            Clients.Send_CommandGroup(String.Join(";", "300", typ))  'Gleisliste

        Else 'Modus Einzelkommando

            result = Clients.Send_Command(String.Join(";", "300", typ))  'Gleisliste
            If result And Clients.ResultLength > 1 Then
                RailList = Clients.C_Parameter
            Else
                result = False

            End If

        End If

    End Sub

    Public Function Rail_GetTyp(ByVal name As String) As Integer

        ' -1 is returned both in group mode and on failure; Rail_GetParameter and
        ' Rail_GetCoordinates treat -1 as stop.
        If Clients.Group Then
            Clients.Send_CommandGroup(String.Join(";", "301", name))
            Return (-1)
        End If

        result = Clients.Send_Command(String.Join(";", "301", name))
        If result Then Return (CInt(Clients.C_Parameter(0)))
        Return (-1)

    End Function


    Public Function Rail_GetTracks(ByVal name As String) As Integer

        ' Same pattern as Rail_GetTyp with command 302 for the number of tracks.
        If Clients.Group Then
            Clients.Send_CommandGroup(String.Join(";", "302", name))
            Return (-1)
        End If

        result = Clients.Send_Command(String.Join(";", "302", name))
        If result Then Return (CInt(Clients.C_Parameter(0)))
        Return (-1)

    End Function


    Public Function Rail_GetParameter(ByVal name As String, ByVal index As Byte) As Integer 'Gleisbogen Parameter Nr, lg, start, l1, r, angel, l2, c_angel 

        ' All seven fields are zeroed first so that every early return leaves TrackParameter at
        ' zero.
        TrackParameter.lg = 0.0 : TrackParameter.start = 0.0 : TrackParameter.l1 = 0.0 : TrackParameter.r = 0.0
        TrackParameter.angel = 0.0 : TrackParameter.l2 = 0.0 : TrackParameter.c_angel = 0.0

        If Clients.Group Then
            Clients.Send_CommandGroup(String.Join(";", "303", name, index, "0"))
            Return (-1)
        End If

        ' Rail_GetTyp sends its own command first; its value is kept as this function's return, so
        ' success returns the rail type and any failure returns -1.
        Rail_GetParameter = Rail_GetTyp(name)
        If Rail_GetParameter = -1 Then
            Return (-1)
        End If

        ' The trailing "0" asks for the parameter form of 303; Rail_GetCoordinates sends "1" for
        ' the coordinate form.
        result = Clients.Send_Command(String.Join(";", "303", name, index, "0"))
        If Not result Then Return (-1)

        ' Reply fields 0 to 6 are read in Track field order lg, start, l1, r, angel, l2, c_angel.
        TrackParameter.lg = CSng(Clients.C_Parameter(0))
        TrackParameter.start = CSng(Clients.C_Parameter(1))
        TrackParameter.l1 = CSng(Clients.C_Parameter(2))
        TrackParameter.r = CSng(Clients.C_Parameter(3))
        TrackParameter.angel = CSng(Clients.C_Parameter(4))
        TrackParameter.l2 = CSng(Clients.C_Parameter(5))
        TrackParameter.c_angel = CSng(Clients.C_Parameter(6))

        Return (Rail_GetParameter)

    End Function


    Public Function Rail_GetCoordinates(ByVal name As String, ByVal index As Byte) As Integer
        Dim p As Coordinates

        ' Cleared before anything else, so every -1 return leaves TrackCoordinates empty.
        TrackCoordinates.Clear()

        If Clients.Group Then
            Clients.Send_CommandGroup(String.Join(";", "303", name, index, "1"))
            Return (-1)
        End If

        ' As in Rail_GetParameter, the rail type is fetched first, and it is also the value
        ' returned on success.
        Rail_GetCoordinates = Rail_GetTyp(name)
        If Rail_GetCoordinates = -1 Then
            Return (-1)
        End If

        result = Clients.Send_Command(String.Join(";", "303", name, index, "1"))
        If result = False Then Return (-1)

        ' The first seven fields are skipped and the rest read as x,y,z triples: a 13-field reply
        ' gives points from fields 7 to 9 and 10 to 12.
        For x As Integer = 7 To Clients.C_Parameter.Count - 1 Step 3
            p.x = CSng(Clients.C_Parameter(x))
            p.y = CSng(Clients.C_Parameter(x + 1))
            p.z = CSng(Clients.C_Parameter(x + 2))
            TrackCoordinates.Add(p)
        Next

        Return (Rail_GetCoordinates)

    End Function


    Public Property Rail_TrackIndex_Get_Set(ByVal name As String) As Byte

        Get
            If Clients.Group Then 'Modus Command Muster

                Clients.Send_CommandGroup(String.Join(";", "304", name))
                Return (0)

            Else 'Modus Einzelkommando

                result = Clients.Send_Command(String.Join(";", "304", name))
                ' The first field is converted with CByte whether or not the command succeeded.
                Return CByte(Clients.C_Parameter(0))

            End If
        End Get

        Set(ByVal value As Byte)

            If Clients.Group Then 'Modus Command Muster
                Clients.Send_CommandGroup(String.Join(";", "305", name, value))
            Else 'Modus Einzelkommando
                result = Clients.Send_Command(String.Join(";", "305", name, value))
            End If

        End Set
    End Property

    Public Property Rail_Uncouple_Get_Set(ByVal name As String) As Boolean

        Get
            If Clients.Group Then 'Modus Command Muster

                Clients.Send_CommandGroup(String.Join(";", "306", name))
                Return (True)

            Else 'Modus Einzelkommando

                result = Clients.Send_Command(String.Join(";", "306", name))
                ' Only a first field of "0" gives False; any other text gives True.
                If Clients.C_Parameter(0) = "0" Then Return (False)
                Return (True)

            End If
        End Get

        Set(ByVal value As Boolean)

            If Clients.Group Then 'Modus Command Muster
                If Not value Then
                    Clients.Send_CommandGroup(String.Join(";", "307", name, "0"))
                Else
                    Clients.Send_CommandGroup(String.Join(";", "307", name, "1"))
                End If
            Else 'Modus Einzelkommando
                If Not value Then
                    result = Clients.Send_Command(String.Join(";", "307", name, "0"))
                Else
                    result = Clients.Send_Command(String.Join(";", "307", name, "1"))
                End If
            End If

        End Set
    End Property


    Public Property Rail_Get_Set_Texture(ByVal name As String) As String

        Get
            If Clients.Group Then 'Modus Command Muster

                Clients.Send_CommandGroup(String.Join(";", "308", name))
                ' "" is returned both in group mode and on failure, so result tells them apart in
                ' single mode.
                Return ("")

            Else 'Modus Einzelkommando

                result = Clients.Send_Command(String.Join(";", "308", name))
                If result Then Return Clients.C_Parameter(0)
                Return ("")

            End If
        End Get

        Set(ByVal value As String)

            If Clients.Group Then 'Modus Command Muster
                Clients.Send_CommandGroup(String.Join(";", "309", name, value))
            Else 'Modus Einzelkommando
                result = Clients.Send_Command(String.Join(";", "309", name, value))
            End If

        End Set
    End Property

    'Eigenschaften von Schienenfahrzeugen
    '-------------------------------------

    Public Sub RailVehicle_GetList(ByVal typ As Byte)

        ' Same list handling as Object_GetList with command 350 and the type.
        RailVehicleList.Clear()

        If Clients.Group Then 'Modus Command Muster

            Clients.Send_CommandGroup(String.Join(";", "350", typ)) 'Liste Schienenfahrzeuge

        Else 'Modus Einzelkommando

            result = Clients.Send_Command(String.Join(";", "350", typ)) 'Liste Schienenfahrzeuge
            If result And Clients.ResultLength > 1 Then
                RailVehicleList = Clients.C_Parameter
            Else
                result = False

            End If

        End If

    End Sub

    Public Sub RailVehicle_OnTrack_GetList(ByVal typ As Byte, ByVal rail As String, Optional ByVal trackindex As Byte = 0)

        RailVehicleList.Clear()

        If Clients.Group Then 'Modus Command Muster

            ' Uses the same code 350 as RailVehicle_GetList, with the rail name and track index
            ' appended so the list is limited to that track.
            Clients.Send_CommandGroup(String.Join(";", "350", typ, rail, trackindex)) 'Liste Schienenfahrzeuge

        Else 'Modus Einzelkommando

            result = Clients.Send_Command(String.Join(";", "350", typ, rail, trackindex)) 'Liste Schienenfahrzeuge
            If result And Clients.ResultLength > 1 Then
                RailVehicleList = Clients.C_Parameter
            Else
                result = False

            End If

        End If

    End Sub

    Public Function RailVehicle_GetTyp(ByVal name As String) As Integer

        If Clients.Group Then 'Modus Command Muster

            Clients.Send_CommandGroup(String.Join(";", "351", name))
            ' 0 is returned in group mode and -1 on failure in single mode.
            Return (0)

        Else 'Modus Einzelkommando

            result = Clients.Send_Command(String.Join(";", "351", name))
            If result Then Return (CInt(Clients.C_Parameter(0)))
            Return (-1)

        End If

    End Function

    Public Sub RailVehicle_GetIsOn(ByVal name As String)

        ' Defaults are set first so that group mode and failure leave name "", index 0, position
        ' -1 and direction True.
        RailVehicleIsOn.name = "" : RailVehicleIsOn.index = 0 : RailVehicleIsOn.position = -1.0 : RailVehicleIsOn.direction = True

        If Clients.Group Then 'Modus Command Muster
            Clients.Send_CommandGroup(String.Join(";", "360", name))
        Else 'Modus Einzelkommando

            result = Clients.Send_Command(String.Join(";", "360", name))
            ' A one-element reply is treated as failure, so only a full reply fills the fields.
            If Clients.ResultLength = 1 Then result = False

            If result Then
                RailVehicleIsOn.name = Clients.C_Parameter(0)
                RailVehicleIsOn.index = CByte(Clients.C_Parameter(1))
                RailVehicleIsOn.position = CSng(Clients.C_Parameter(2))
                ' Fields 0 to 3 are rail name, track index, position and direction; direction is
                ' True only for "1".
                RailVehicleIsOn.direction = (Clients.C_Parameter(3) = "1")
            End If

        End If

    End Sub

    Public Property Locomotive_Speed_Get_Set(ByVal name As String, Optional ByVal ActualOrSet As Byte = 0) As Single

        Get
            If Clients.Group Then 'Modus Command Muster
                ' ActualOrSet 0 sends "0" and any other value "1", so values above 1 act like 1.
                If ActualOrSet = 0 Then Clients.Send_CommandGroup(String.Join(";", "370", name, "0")) Else Clients.Send_CommandGroup(String.Join(";", "370", name, "1"))
                Return (0.0)
            Else 'Modus Einzelkommando
                If ActualOrSet = 0 Then result = Clients.Send_Command(String.Join(";", "370", name, "0")) Else result = Clients.Send_Command(String.Join(";", "370", name, "1"))
                If result Then Return (CSng(Clients.C_Parameter(0)))
                ' -999.0 marks a failed read in single mode; group mode returns 0.0.
                Return (-999.0)
            End If
        End Get

        Set(ByVal value As Single)
            If Clients.Group Then 'Modus Command Muster
                If ActualOrSet = 0 Then Clients.Send_CommandGroup(String.Join(";", "371", name, "0", value)) Else Clients.Send_CommandGroup(String.Join(";", "371", name, "1", value))
            Else 'Modus Einzelkommando
                ' The setter uses 371 with the same 0/1 field before the value, which is formatted
                ' under the current culture.
                If ActualOrSet = 0 Then result = Clients.Send_Command(String.Join(";", "371", name, "0", value)) Else result = Clients.Send_Command(String.Join(";", "371", name, "1", value))
            End If
        End Set
    End Property

    Public Property Coupling_Front_Get_Set(ByVal name As String) As Boolean

        Get
            If Clients.Group Then
                ' Reads 374 with "0" for the front coupling; Coupling_Back_Get_Set uses "1".
                Clients.Send_CommandGroup(String.Join(";", "374", name, "0"))
                Return (True)
            Else
                result = Clients.Send_Command(String.Join(";", "374", name, "0"))
                If result Then If Clients.C_Parameter(0) = "1" Then Return (True)
                Return (False)
            End If
        End Get

        Set(ByVal value As Boolean)
            If value Then
                If Clients.Group Then
                    ' The two-digit field is side then state: "01" front on and "00" front off;
                    ' the back setter sends "11" and "10".
                    Clients.Send_CommandGroup(String.Join(";", "375", name, "01"))
                Else
                    result = Clients.Send_Command(String.Join(";", "375", name, "01"))
                End If
            Else
                If Clients.Group Then
                    Clients.Send_CommandGroup(String.Join(";", "375", name, "00"))
                Else
                    result = Clients.Send_Command(String.Join(";", "375", name, "00"))
                End If
            End If
        End Set

    End Property

    ''' <summary>
    ''' Same as Coupling_Front_Get_Set with side digit 1, so it sends "374;name;1" to read and "11"
    ''' or "10" to set.
    ''' </summary>
    Public Property Coupling_Back_Get_Set(ByVal name As String) As Boolean

        Get
            If Clients.Group Then
                Clients.Send_CommandGroup(String.Join(";", "374", name, "1"))
                Return (True)
            Else
                result = Clients.Send_Command(String.Join(";", "374", name, "1"))
                If result Then If Clients.C_Parameter(0) = "1" Then Return (True)
                Return (False)
            End If
        End Get

        Set(ByVal value As Boolean)
            If value Then
                If Clients.Group Then
                    Clients.Send_CommandGroup(String.Join(";", "375", name, "11"))
                Else
                    result = Clients.Send_Command(String.Join(";", "375", name, "11"))
                End If
            Else
                If Clients.Group Then
                    Clients.Send_CommandGroup(String.Join(";", "375", name, "10"))
                Else
                    result = Clients.Send_Command(String.Join(";", "375", name, "10"))
                End If
            End If
        End Set

    End Property

    Public Property Locomotive_LightState_Get_Set(ByVal name As String) As Boolean

        Get
            ' Same pattern as the other on/off settings with 380 to read and 381 to write; only a
            ' first field of "1" reads as on.
            If Clients.Group Then
                Clients.Send_CommandGroup(String.Join(";", "380", name))
                Return (True)
            Else
                result = Clients.Send_Command(String.Join(";", "380", name))
                If Clients.C_Parameter(0) = "1" Then Return (True)
                Return (False)
            End If
        End Get

        Set(ByVal value As Boolean)
            If Clients.Group Then
                If value Then
                    Clients.Send_CommandGroup(String.Join(";", "381", name, "1"))
                Else
                    Clients.Send_CommandGroup(String.Join(";", "381", name, "0"))
                End If
            Else
                If value Then
                    result = Clients.Send_Command(String.Join(";", "381", name, "1"))
                Else
                    result = Clients.Send_Command(String.Join(";", "381", name, "0"))
                End If
            End If
        End Set
    End Property


    'Eigenschaften von Signalen
    '--------------------------

    Public Sub Signal_GetList(ByVal typ As Byte)

        ' Same list handling as Object_GetList with command 400 and the type.
        SignalList.Clear()

        If Clients.Group Then 'Modus Command Muster

            Clients.Send_CommandGroup(String.Join(";", "400", typ)) 'Signale

        Else 'Modus Einzelkommando

            result = Clients.Send_Command(String.Join(";", "400", typ)) 'Signale
            If result And Clients.ResultLength > 1 Then
                SignalList = Clients.C_Parameter
            Else
                result = False

            End If

        End If

    End Sub


    Public Property Signal_State_Get_Set(ByVal name As String) As Byte

        Get
            If Clients.Group Then 'Modus Command Muster
                Clients.Send_CommandGroup(String.Join(";", "401", name))
                Return (0)

            Else 'Modus einzelkommando
                result = Clients.Send_Command(String.Join(";", "401", name))
                ' Convert.ToByte throws on text outside 0 to 255; 0 is returned on failure and in
                ' group mode, so result must be checked to tell a real state 0 apart.
                If result Then Return (Convert.ToByte(Clients.C_Parameter(0)))
                Return (0)
            End If
        End Get

        Set(ByVal value As Byte)

            If Clients.Group Then 'Modus Command Muster
                Clients.Send_CommandGroup(String.Join(";", "402", name, value))

            Else 'Modus einzelkommando
                result = Clients.Send_Command(String.Join(";", "402", name, value))

            End If
        End Set
    End Property


    'Eigenschaften von MBSControlstationen
    '-------------------------------------

    Public Sub Control_GetList(ByVal typ As Byte)

        ' Same list handling as Object_GetList with command 450 and the type.
        ControlList.Clear()

        If Clients.Group Then
            Clients.Send_CommandGroup(String.Join(";", "450", typ))
        Else
            result = Clients.Send_Command(String.Join(";", "450", typ))
            If result And Clients.ResultLength > 1 Then
                ControlList = Clients.C_Parameter
            Else
                result = False

            End If
        End If

    End Sub

    Public Function Control_GetTyp(ByVal name As String) As Integer

        ' -1 is returned both in group mode and on failure.
        If Clients.Group Then
            Clients.Send_CommandGroup(String.Join(";", "451", name))
            Return (-1)
        End If

        result = Clients.Send_Command(String.Join(";", "451", name))
        If result Then Return (CInt(Clients.C_Parameter(0)))
        Return (-1)

    End Function

    Public Property Control_Digital_Get_Set(ByVal name As String) As Boolean

        Get
            ' Reads 452 and treats a first field of "1" as on; the setter writes 453 with "1" or
            ' "0".
            If Clients.Group Then 'Modus Command Muster

                Clients.Send_CommandGroup(String.Join(";", "452", name))
                Return (True)

            Else 'Modus Einzelkommando

                result = Clients.Send_Command(String.Join(";", "452", name))
                If result Then If Clients.C_Parameter(0) = "1" Then Return (True)
                Return (False)

            End If
        End Get

        Set(ByVal value As Boolean)

            If Clients.Group Then 'Modus Command Muster
                If value Then
                    Clients.Send_CommandGroup(String.Join(";", "453", name, "1"))
                Else
                    Clients.Send_CommandGroup(String.Join(";", "453", name, "0"))
                End If
            Else 'Modus Einzelkommando
                If value Then
                    result = Clients.Send_Command(String.Join(";", "453", name, "1"))
                Else
                    result = Clients.Send_Command(String.Join(";", "453", name, "0"))
                End If
            End If

        End Set
    End Property

    Public Property Control_Analog_Get_Set(ByVal name As String) As Single

        Get
            ' Uses the same codes 452 and 453 as Control_Digital_Get_Set, but parses the first
            ' field as a Single and returns -99.0 on failure.
            If Clients.Group Then 'Modus Command Muster

                Clients.Send_CommandGroup(String.Join(";", "452", name))
                Return (0.0)

            Else 'Modus Einzelkommando

                result = Clients.Send_Command(String.Join(";", "452", name))
                If result Then Return (CSng(Clients.C_Parameter(0)))
                Return (-99.0)

            End If
        End Get

        Set(ByVal value As Single)

            If Clients.Group Then 'Modus Command Muster
                Clients.Send_CommandGroup(String.Join(";", "453", name, value))
            Else 'Modus Einzelkommando
                result = Clients.Send_Command(String.Join(";", "453", name, value))
            End If

        End Set
    End Property


    'Eigenschaften von MBSTextanzeigen
    '---------------------------------

    Public Sub Text_GetList()

        ' Same list handling as Object_GetList with command 500 and no type.
        TextList.Clear()

        If Clients.Group Then 'Modus Command Muster

            Clients.Send_CommandGroup("500")

        Else 'Modus Einzelkommando

            result = Clients.Send_Command("500")
            If result And Clients.ResultLength > 1 Then
                TextList = Clients.C_Parameter
            Else
                result = False

            End If

        End If

    End Sub

    Public Sub Text_GetText(ByVal name As String)

        Dim n As String = String.Join(";", "501", name)

        If Clients.Group Then 'Modus Command Muster

            Clients.Send_CommandGroup(n)

        Else 'Modus Einzelkommando

            result = Clients.Send_Command(n)
            If result Then
                ' name comes from the argument and the seven other fields from reply fields 0 to 6
                ' in Text field order; in group mode Textobject is left as it was.
                Textobject.name = name
                Textobject.a = Clients.C_Parameter(0)
                Textobject.Font = Clients.C_Parameter(1)
                Textobject.Textcolor = Clients.C_Parameter(2)
                Textobject.Textstyle = CByte(Clients.C_Parameter(3))
                Textobject.Textposition = CByte(Clients.C_Parameter(4))
                Textobject.Background = CByte(Clients.C_Parameter(5))
                Textobject.Backgroundcolor = Clients.C_Parameter(6)
            End If

        End If

    End Sub


    Public Sub Text_SetText()

        ' Writes all Textobject fields in the same order Text_GetText reads them, so fields not
        ' set since the last read are sent with their old values.
        Dim n As String = String.Join(";", "502", Textobject.name)
        n = String.Join(";", n, Textobject.a, Textobject.Font, Textobject.Textcolor, Textobject.Textstyle.ToString)
        n = String.Join(";", n, Textobject.Textposition.ToString, Textobject.Background.ToString, Textobject.Backgroundcolor)

        If Clients.Group Then 'Modus Command Muster

            Clients.Send_CommandGroup(n)

        Else 'Modus Einzelkommando

            result = Clients.Send_Command(n)

        End If

    End Sub


    'Weitere Funktionen
    '------------------

    Public Function HexFromRGB(ByVal R As Byte, ByVal G As Byte, ByVal B As Byte) As String

        ' Each byte becomes two upper-case hex digits: (255,128,0) gives "FF8000".
        Return String.Format("{0:X2}{1:X2}{2:X2}", R, G, B)

    End Function


    Public Function RGBFromHex(ByVal Hex As String) As String 'Hexfarbnummer aus Textbox über RRGGBB in 3 bytes umrechnen

        ' ColorTranslator.FromHtml parses "#" plus the text three times, once per channel;
        ' "FF8000" gives "255;128;0". Invalid text makes FromHtml throw.
        Dim n(2) As String : n(0) = System.Drawing.ColorTranslator.FromHtml("#" + Hex).R.ToString
        n(1) = System.Drawing.ColorTranslator.FromHtml("#" + Hex).G.ToString
        n(2) = System.Drawing.ColorTranslator.FromHtml("#" + Hex).B.ToString

        Return String.Join(";", n)

    End Function


    Public Function Grad360(ByVal w As Single) As Single

        ' Only a single turn is added, so -90 becomes 270, while values of -360 or less stay
        ' negative and positive values pass unchanged.
        If w < 0.0 Then w = 360.0 + w
        Return (w)

    End Function


    Public Function Rad2pi(ByVal w As Single) As Single

        ' Radian counterpart of Grad360: -pi/2 becomes about 4.712.
        If w < 0.0 Then w = CSng(2 * Math.PI + w)
        Return (w)

    End Function


    Public Function RadFromGrad(ByVal w As Single) As Single
        ' The angle is normalised by Grad360 before conversion: -90 becomes 270 and then about
        ' 4.712 radians.
        Return CSng(2 * Math.PI / 360 * Grad360(w))
    End Function


    Public Function GradFromRad(ByVal w As Single) As Single
        ' Normalised by Rad2pi first: -pi/2 becomes about 4.712 and then 270 degrees.
        Return CSng(360 / (2 * Math.PI) * Rad2pi(w))
    End Function


    Public Function Get_Distance_x_y(ByVal x0 As Single, ByVal x1 As Single, _
                                         ByVal y0 As Single, ByVal y1 As Single) As Single
        ' The parameters come as both x values first and then both y values: (0,3,0,4) gives 5.
        Return CSng(Math.Sqrt(((x1 - x0) ^ 2) + ((y1 - y0) ^ 2)))
    End Function

    Public Function Get_Distance_x_y_z(ByVal object1 As String, ByVal object2 As String) As Coordinates

        ' Both positions are also stored in ObjectStartPos and ObjectEndPos, which Object_DriveTo
        ' copies after this call returns.
        ObjectStartPos = Object_Position_Get_Set(object1)
        ' The first flag is saved because the second getter overwrites result, and success needs
        ' both reads.
        Dim r As Boolean = result
        ObjectEndPos = Object_Position_Get_Set(object2)
        result = (r And result)

        ' If either read failed the delta is zeroed and returned, and result stays False for the
        ' caller.
        If Not result Then
            ObjectDeltaPos.x = 0.0 : ObjectDeltaPos.y = 0.0 : ObjectDeltaPos.z = 0.0
            Return (ObjectDeltaPos)
        End If

        ' The delta points from the first object to the second: start (1,1,0) and end (4,5,2) give
        ' (3,4,2).
        ObjectDeltaPos.x = ObjectEndPos.x - ObjectStartPos.x
        ObjectDeltaPos.y = ObjectEndPos.y - ObjectStartPos.y
        ObjectDeltaPos.z = ObjectEndPos.z - ObjectStartPos.z
        Return (ObjectDeltaPos)

    End Function

    'Object_Follow_Orientation gibt es hat mit dieser Funktion relative Rotation bei 
    'Objekten wie z.B. Licht. Kameras etc. die nicht über 360 Grad drehen, 
    'die Drehrichtung an der kürzesten Umlaufstrecke ermittelt
    'Orientierungen müssen im Projekt in Grad jetzt bei starr drehenden 0 - 180 individuell
    'umgesetzt werden
    'Sonst wäre das Drehen über Start z.B 170 und Ziel 179 generell 180 Grad schlechter als Start
    '1 und Ziel 10, obwohl die Drehung bei Einhaltung der Bedingung Ziel größer Start gering bliebe

    Public Function Object_Follow_Orientation(ByVal follower As String,
                         ByRef x1_0Grad As Boolean, ByVal followme As String, ByVal x2_0Grad As Boolean) As FollowAngel

        ' pi is a quarter turn and end_pi a full turn in the project's angular unit.
        Dim pi, end_pi As Single

        With FollowOrentation

            ' In group mode the unit query returns "", so the radian constants are used.
            If AngularUnit_GetUnit() = "Degree" Then
                'erstes Objekt nimmt von Rad 0 bis 2 * Pi Grad von 0-180 0-360
                'zweites Object nimmt von Rad 0 bis 4 * Pi Grad von 0-360 0-360
                pi = 90.0
                end_pi = 360.0
            Else
                'erstes Objekt nimmt von Rad 0 bis 2 * Pi
                'zweites Object nimmt von Rad 0 bis 4 * Pi
                pi = CSng(Math.PI / 2)
                end_pi = CSng(2 * Math.PI)
            End If

            ' Only the z angles take part below; the x and y angles from both objects are returned
            ' unchanged.
            .StartAngel = Object_Angel_Get_Set(follower) 'Orientierung des ersten Objektes wird ermittelt
            Dim r As Boolean = result
            .EndAngel = Object_Angel_Get_Set(followme) 'Orientierung des zweiten Objektes wird ermittelt
            result = r And result

            ' Exit Function returns a zeroed FollowAngel while FollowOrentation keeps the angles
            ' already read.
            If Not result Then Exit Function

            'Winkelumrechnung von Objekten z.B Licht in 0 bis 360 Grad (4*Pi)

            'zweites Objekt liegt bei 0 auf einem rechten Winkel zur 0 Grad z.B. Licht 2 auf 90 Grad -> x2_pi=True
            'erstes Objekt bei x1_pi dreht seine 0 Grad auf 90, also in %-Darstellung auf 1.5 Grad
            'erste Objekt bei x1_pi dreht seine 0 Grad auf -90, also in %-Darstellung auf -1.5 Grad
            'alle anderen Objekte gehen bei x1_pi von ->90 Grad und davor auf -1.5 Pi

            If x1_0Grad = True And x2_0Grad = False Then
                ' Only mixed flags shift the follower: x1 True and x2 False gives +90 (or +pi/2),
                ' the reverse gives -90, and equal flags give 0.
                OffsetAngel = pi
            ElseIf x2_0Grad = True And x1_0Grad = False Then
                OffsetAngel = -pi
            Else
                OffsetAngel = 0
            End If

            ' The offset is added only for the difference and is taken off again before returning.
            .StartAngel.z = .StartAngel.z + OffsetAngel
            ' One full turn is added to a negative difference: start 10 and end 350 give -340,
            ' then 20.
            .DeltaAngel = .StartAngel.z - .EndAngel.z

            If .DeltaAngel < 0 Then
                .DeltaAngel = .DeltaAngel + end_pi
            End If

            ' A difference above half a turn is taken the other way round: start 350 and end 10
            ' give 340, then -20 with Direction -1.
            If .DeltaAngel > end_pi / 2 Then
                .DeltaAngel = .DeltaAngel - end_pi
                .Direction = -1

            Else
                .Direction = 1
            End If

            ' Subtracting the offset restores the follower's start angle; the end angle, which
            ' never had the offset added, ends up shifted by the opposite amount.
            .StartAngel.z = .StartAngel.z - OffsetAngel
            .EndAngel.z = .EndAngel.z - OffsetAngel
            Return (FollowOrentation)

        End With

    End Function


    'Funktion um aktives Object (follower) auf Object 2 auszurichten
    '(z.B. Kamera für Schienenfahrzeug) starr drehende Objekte

    Public Function Object_RotateTo(ByVal follower As String,
                    ByRef x1_0Grad As Boolean, ByVal followme As String) As FollowAngel

        ' w is the flat distance; pi and end_pi are a quarter and a full turn in the project's
        ' unit.
        Dim w, pi, end_pi As Single
        Dim x1_pi_True As Boolean

        With RotateTo

            ' x1_pi_True records degree mode so that the radian angle from Acos is converted
            ' further down.
            If AngularUnit_GetUnit() = "Degree" Then
                'erstes Objekt nimmt von Rad 0 bis 2 * Pi Grad von 0-180 0-360
                'zweites Object nimmt von Rad 0 bis 4 * Pi Grad von 0-360 0-360
                pi = 90.0
                end_pi = 360.0
                x1_pi_True = True
            Else
                pi = CSng(Math.PI / 2)
                end_pi = CSng(2 * Math.PI)
                x1_pi_True = False
            End If

            ' The follower's current angles are read first and kept in StartAngel; only z is
            ' compared below.
            .StartAngel = Object_Angel_Get_Set(follower) 'Orientierung des ersten Objektes wird ermittelt
            Dim r As Boolean = result
            ' This also overwrites ObjectStartPos and ObjectEndPos and resets result, which is why
            ' the angle read's flag is saved first.
            ObjectDeltaPos = Get_Distance_x_y_z(follower, followme) 'Deltas der Positionierung der Objekte ermitteln
            result = r And result

            If Not result Then Exit Function

            w = CSng(Math.Sqrt(ObjectDeltaPos.x ^ 2 + ObjectDeltaPos.y ^ 2))
            ' Objects at the same x and y give w = 0 and no direction, so result is cleared and a
            ' zeroed FollowAngel is returned.
            If w = 0.0 Or Double.IsNaN(Math.Acos(ObjectDeltaPos.x / w)) Then
                result = False
                Exit Function
            End If 'letzte prüfung ist wenn Objekte aufeinander stehn

            ' The heading is the arccosine of dx/w, made negative when dy is positive: dx 0 and dy
            ' -5 give +pi/2, dx 0 and dy 5 give -pi/2.
            If ObjectDeltaPos.y / w <= 0 Then
                .EndAngel.z = CSng(Math.Acos(ObjectDeltaPos.x / w)) 'winkel im Bogenmaß letztgültiger zu ermittelnden Winkel
            Else
                .EndAngel.z = CSng(-Math.Acos(ObjectDeltaPos.x / w))
            End If

            ' Converts the heading to degrees in degree mode: +pi/2 becomes 90.
            If x1_pi_True Then
                .EndAngel.z = CSng(360 / (2 * Math.PI) * .EndAngel.z)
            End If

            ' When x1_0Grad is False a quarter turn is added to the target, 90 or pi/2.
            If x1_0Grad = False Then
                .EndAngel.z = .EndAngel.z + pi
            End If

            ' Folded the same way as in Object_Follow_Orientation: start 10 and end 350 give 20
            ' with Direction 1.
            .DeltaAngel = .StartAngel.z - .EndAngel.z

            If .DeltaAngel < 0 Then
                .DeltaAngel = .DeltaAngel + end_pi
            End If

            If .DeltaAngel > end_pi / 2 Then
                .DeltaAngel = .DeltaAngel - end_pi
                .Direction = -1
            Else
                .Direction = 1
            End If
            ' Unlike Object_Follow_Orientation no offset is removed, so EndAngel.z holds the
            ' folded target including any added quarter turn.
            Return (RotateTo)

        End With

    End Function


    'Funktion um aktives Object (follower) auf Object 2 (followme) zu positionieren
    'ermittelt wird hier der Winkel der Strecke die zwischen den Objekten besteht
    'zusätzlich wird der Abstand der Objekte im Projekt ermittelt

    Public Function Object_DriveTo(ByVal follower As String,
                                  ByVal followme As String, ByVal AlsoInZ As Boolean, ByVal FirstXY As Boolean) As FollowPos

        ' The position deltas and both positions come from Get_Distance_x_y_z, which sets result
        ' for the check below.
        ObjectDeltaPos = Get_Distance_x_y_z(follower, followme) 'Deltas der Positionierung der Objekte ermitteln

        ' Exit Function returns a zeroed FollowPos, while DriveTo keeps its previous values.
        If Not result Then Exit Function

        ' Flat distance in x and y: a delta of (3,4,2) gives 5.
        DriveTo.DistanceXY = CSng(Math.Sqrt(ObjectDeltaPos.x ^ 2 + ObjectDeltaPos.y ^ 2))
        DriveTo.DeltaAngel = 0.0

        ' When the objects share x and y the angle stays 0 rather than being computed from a zero
        ' distance.
        If Not (DriveTo.DistanceXY <= 0 Or Double.IsNaN(Math.Acos(ObjectDeltaPos.x / DriveTo.DistanceXY))) Then
            ' The sign rule is the same as in Object_RotateTo: dy positive gives a negative angle.
            ' Here it always stays in radians.
            If ObjectDeltaPos.y / DriveTo.DistanceXY <= 0 Then
                DriveTo.DeltaAngel = CSng(Math.Acos(ObjectDeltaPos.x / DriveTo.DistanceXY)) 'winkel im Bogenmaß letztgültiger zu ermittelnden Winkel
            Else
                DriveTo.DeltaAngel = CSng(-Math.Acos(ObjectDeltaPos.x / DriveTo.DistanceXY))
            End If
        End If

        ' Copied from the module values that Get_Distance_x_y_z has just set, so this must follow
        ' that call.
        DriveTo.StartPos = ObjectStartPos
        DriveTo.EndPos = ObjectEndPos
        DriveTo.AlsoInZ = AlsoInZ
        DriveTo.FirstXY = FirstXY

        ' The z distance is only taken when AlsoInZ is set: start z 2 and end z 5 give 3.
        If DriveTo.AlsoInZ Then
            DriveTo.DistanceZ = DriveTo.EndPos.z - DriveTo.StartPos.z
        Else
            DriveTo.DistanceZ = 0.0
        End If

        ' Math.Sign gives -1, 0 or 1, so DirectionZ is 0 when z is left out or unchanged.
        DriveTo.DirectionZ = Math.Sign(DriveTo.DistanceZ)

        Return DriveTo

    End Function


    'Kopien von Objekten herstellen
    '------------------------------
    'Suchen eines Kopierstrings in den Objektnamen von Objekten des Projektes
    '#-Zeichen vor Nummer um Kopie von Gruppe zu unterscheiden

    Public Sub Object_FindCopyIndex(ByVal OriginName As String, ByVal Typ As Byte, _
      ByVal CopyNameStart As String, ByVal GroupNameStart As String, Optional ByVal Sign As String = "#") 'CopyNameStart-Name endet mit # 


        ' Both numbers start at -1, so when no numbered copy exists the first new number becomes
        ' 0.
        MakeCopy.NrCopy = -1 : MakeCopy.NrGroup = -1 'Anfangszustand
        MakeCopy.NameSetz = OriginName
        ' The sign is appended to both prefixes, so CopyNameStart "Lok" with "#" searches for
        ' "Lok#".
        MakeCopy.NameCopyStart = CopyNameStart + Sign
        MakeCopy.NameGroupStart = GroupNameStart + Sign

        Dim i, z As Integer
        Dim k As String

        z = 0
        ' This replaces ObjectList with the objects of the given type; result False means an empty
        ' reply or a failed command.
        Object_GetList(Typ) 'Liste der Objekte im Projekt neu herstellen
        If Not result Then
            MessageBox.Show("Kein Objekt von Typ """ & Typ.ToString & """ im MBS-Projekt vorhanden", "Objekt nicht vorhanden!",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            result = False : Return
        End If

        ' Contains matches the prefix anywhere in a name, not only at the start.
        For Each g As String In ObjectList

            'Prüfe wie viele Objekte vorhanden sind für Kopie
            If g.Contains(MakeCopy.NameCopyStart) Then 'Object-Name start des vorderen textes muß übereinstimmen
                ' The number is taken after the last Sign. "Lok#A#0007" yields 7. A non-numeric
                ' suffix, as in "Lok#A", is passed over.
                i = g.LastIndexOf(Sign) 'sucht die Laufposition des letzten Vorkommens
                If i <> -1 Then 'wert gefunden
                    ' Takes the text after the last sign; an empty or non-numeric tail is passed
                    ' over and does not change the highest number.
                    k = g.Substring(i + 1, g.Length - i - 1)
                    If k <> "" AndAlso IsNumeric(k) Then
                        If CInt(k) > MakeCopy.NrCopy Then MakeCopy.NrCopy = CInt(k) 'Maximale Kopienummer 
                    End If
                End If
            End If

            ' Counts exact matches of the origin name in the same pass, since copies may only be
            ' made from a name that exists once.
            If g = MakeCopy.NameSetz Then z = z + 1 'Prüfen ob OriginName korrekt ist Anzahl der Objekte mit diesem Namen
        Next

        ' A missing or repeated origin name shows a message box and clears result; MakeCopy then
        ' keeps the prefixes and the highest number found.
        If z = 0 Then
            MessageBox.Show("Objekt mit Namen """ & MakeCopy.NameSetz & """ ist nicht vorhanden", "Objekt nicht vorhanden!",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            result = False
            Return
        End If

        If z > 1 Then
            MessageBox.Show("Objekt mit Namen """ & MakeCopy.NameSetz & """ ist mehrfach vorhanden", "Objekt mehrfach vorhanden!",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            result = False
            Return
        End If

        ' The next copy number is one above the highest found: "Lok#0003" and "Lok#0007" give 8
        ' and the name "Lok#0008". Format pads to four digits and does not cut longer numbers.
        MakeCopy.NrCopy = MakeCopy.NrCopy + 1
        MakeCopy.NameCopy = MakeCopy.NameCopyStart + Format(MakeCopy.NrCopy, "0000")

        'gruppennamen anpassen
        Object_GetList(12)
        ' When the type-12 list fails, the group scan is skipped and the group number starts at 0,
        ' as with no matches; ObjectList afterwards holds the type-12 names.
        If result Then
            For Each g As String In ObjectList
                'Prüfe wie viele Objekte vorhanden sind für Kopie
                If g.Contains(MakeCopy.NameGroupStart) Then 'Object-Name start des vorderen textes muß übereinstimmen
                    i = g.LastIndexOf(Sign) 'sucht die Laufposition des letzten Vorkommens
                    If i <> -1 Then 'wert gefunden
                        k = g.Substring(i + 1, g.Length - i - 1)
                        If k <> "" AndAlso IsNumeric(k) Then
                            If CInt(k) > MakeCopy.NrGroup Then MakeCopy.NrGroup = CInt(k) 'Maximale Kopienummer 
                        End If
                    End If
                End If
            Next
        End If

        ' The group name is built the same way: the highest number found plus one, padded to four
        ' digits.
        MakeCopy.NrGroup = MakeCopy.NrGroup + 1
        MakeCopy.NameGroup = MakeCopy.NameGroupStart + Format(MakeCopy.NrGroup, "0000")

        ' Set explicitly because the type-12 list request may have cleared result even though the
        ' copy name was found.
        result = True

    End Sub

    Public Function Object_Count(ByVal name As String) As Integer

        Dim z, t As Integer

        z = 0
        ' The type is fetched first so that only the list of that type is scanned; an unknown name
        ' returns 0 without fetching a list.
        t = Object_GetTyp(name)
        If t = -1 Then Return (z)

        ' ObjectList is replaced by the list of that type, and the count covers exact,
        ' case-sensitive matches only.
        Object_GetList(CByte(t)) 'Liste der Objekte im Projekt neu herstellen
        If result Then

            For Each d As String In ObjectList
                'Prüfe wie viele Objekte vorhanden sind für Kopie
                If d = name Then z = z + 1
            Next

        End If

        Return (z)

    End Function

    'Prüfen ob es ein Objekt gibt, wenn Object da dann True zurückgeben
    'wenn nicht False 'Fehlermeldung bei Aufgurf aus Programm nicht gewünscht
    'auch andere Typen prüfen neben Kameras

    Public Function Object_Once(ByVal name As String, ByVal message As Boolean, _
                              Optional ByVal caption As String = "Fehler Objekt") As Boolean

        Dim z, t As Integer

        z = 0

        ' An unknown type returns False at once, with a message only when message is True.
        t = Object_GetTyp(name)
        If t = -1 Then
            If message Then MessageBox.Show("Objekt mit Namen """ & name & """ ist nicht vorhanden", caption,
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False 'Object gibt es nicht in soweit Meldung der Funktion
        End If

        ' As in Object_Count, ObjectList is refilled with the objects of that type; when the list
        ' request fails the count stays 0.
        Object_GetList(CByte(t)) 'Liste der Objekte im Projekt neu herstellen
        If result Then

            For Each g As String In ObjectList
                'Prüfe wie viele Objekte vorhanden sind für Kopie
                If g = name Then z = z + 1
            Next

        End If

        ' Exactly one match counts as present; 0 or more than one returns False, and the message
        ' says "nicht" for 0 and "mehrfach" otherwise.
        If z = 1 Then
            Return True
        Else
            If message Then MessageBox.Show("Objekt mit Namen """ & name & """ ist " & If(z = 0, "nicht", "mehrfach") & " vorhanden", caption,
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

    End Function

End Module
