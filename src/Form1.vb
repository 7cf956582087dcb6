Imports System.Xml
Imports System.IO
Imports System.Threading
Imports System.Globalization

Public Class Form1

    '####################################################################
    ' Module Neu einmal als Plugin anlegen
    ' dann feststellen: Objekt ausgewählt, 
    ' Daten eingeben, Zufallswerte erzeugen, Setzung durchführen  
    '####################################################################

    Private cs As CheckState
    Private rmax As Single
    Private dx As Single
    Private dy As Single
    Private StartPos As Coordinates
    Private EndPos As Coordinates
    Private Anzahl As Integer
    Private LastList As New List(Of String)                  ' Liste mit Namen der Punkte
    Private SetEventMain As MBSEDelegate = New MBSEDelegate(AddressOf EventEvaluate)


    '####################################################################
    ' Die Form_Load Routine wird im ersten Moment geladen wenn das Plugin
    ' gestartet wird. Wird im zweiten Moment von Register zur Verfügung 
    ' gestellt. Über eine Delegate und EventHandler  wird die Sub Routine
    ' für die Übermittlung der Event Meldungen von MBS bereitgestellt.
    '####################################################################
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' automatisch . als Dezimaltrennzeichen gesetzt, soll auch bei jedem System funktionieren
        Dim CIClone As CultureInfo = CType(CultureInfo.CurrentCulture.Clone(), CultureInfo)
        ' With a dot as decimal separator, numbers formatted or parsed on this thread look the
        ' same on every system locale.
        CIClone.NumberFormat.NumberDecimalSeparator = "."
        Thread.CurrentThread.CurrentCulture = CIClone

        ' The event handler is set before any connect, so events are forwarded from the first
        ' connection on.
        EventDelegat = new MBSEDelegate (AddressOf MBSEvent)  'EventHandler   
        IsPlugin = False                                      ' Für IsPlugin = True muss das Programm als Plugin geladen sein (kann auch aufgerufen werden)
        MakeFile = False                                      ' Datei wird erstellt für Plugin-Status, Gruppierungsstatus, option ist nicht sichtbar
        AlsoEvents = False                                    ' Wenn  AlsoEvent = True  sind die Setz-Nr ansprechbar (Default = False)

        AutoConnect = True                                    ' Auto-Verbindung immer, wird von Setup festgestellt
        If IsPlugin Then
            IsPlugin = ReadData()
        End If
        ' If DataDir is empty, the option file stays a bare name and resolves against the current
        ' directory.
        If Not(DataDir ="") then
            OptionFile = string.Join("\",DataDir,optionFile)
        End If
        ' A missing option file is first written from the designer defaults, so ReadOptionFile
        ' below always finds a file on a first start.
        If Not My.Computer.FileSystem.FileExists(optionFile) Then  ' Options-Datei lesen falls vorhanden
            WriteOptionFile()
        End If
        ReadOptionFile()

        If MakeFile Then
            ' The data file is named after the entry assembly with the extension .dat.
            DataFile = Reflection.Assembly.GetEntryAssembly().GetName().Name & ".dat"

            If Not(DataDir ="") then
                DataFile = string.Join("\",DataDir, DataFile)
            End If
            If Not My.Computer.FileSystem.FileExists(dataFile) Then
                Dim MyFile As FileStream = File.Create(DataFile)             'Create a File.
                MyFile.Close()
            Else
                ReadFile()
            End If
        End If
        ' cs must be taken after ReadOptionFile and before the connect below, because
        ' MSIConnect_Click decides the animation state from cs.
        cs = CBAnim.CheckState
        MSIDisconnect.Enabled = False
        ' PerformClick runs the connect handler at once, while the window is still loading.
        If AutoConnect Then MSIConnect.PerformClick()
        Bneu.Enabled = False
        BLoesch.Enabled = False
        BStart.Enabled = False
        BMarkieren.Enabled = False
    End Sub

    '####################################################################
    ' Die Form_closing Routine wird im ersten Moment verwendet wenn das
    ' Plugin beendet wird, Im zweiten Moment zur Speicherung der Options-
    ' Datei. Speichert die Änderungen die vorgenommen wurden.
    '####################################################################
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
       
        ' Saves the menu state and the current window location on every close.
        WriteOptionFile()
        If MakeFile then
            WriteFile()       ' save variables in file
        End If
    End Sub

    '####################################################################
    ' Die Event Routine wird von MBS gestartet sobald in MBS ein Event
    ' stattfindet (gesendet) wird.
    ' Clients.EventDelegat = new MBSEDelegate (AddressOf MBSEvent)
    ' Routine wird vom Clients Moduls bereitgestellt, sendet einen Text im
    ' String Format weiter an die Routine SetEventMain wo die Auswertung
    ' stattfinden muss.
    '####################################################################
    Public Sub MBSEvent(EText As String)
        ' Invoke runs EventEvaluate on the window's thread and waits for it to return.
        Invoke(SetEventMain, EText)
    End Sub


    '####################################################################
    ' 
    ' [OPTIONEN der Menüführung des Plugins]
    ' 
    '####################################################################
    Private Sub MSIConnect_Click(sender As Object, e As EventArgs) Handles MSIConnect.Click
        ' Connect zu MBS (als Port den aus MBS auslesen)

        If Not Connect("127.0.0.1",31285,31286) Then         ' Verbinden zu MBS und Port festlegen, Port kann jede Zahl zwischen 0 bis 65535 sein, Vorgabe aus MBS
            ' On failure the handler returns before setting units or animation, and the menu state
            ' is left unchanged.
            MessageBox.Show(CE_Error.Message,"Verbindungsfehler", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit sub
        End If
        If MakeFile Then
            ReadFile() 
        End If

        'Still, Units werden nicht mitübertragen, deswegen Default  
        LengthUnit_Set_mm()   'Alternative LengthUnit_Set_m()
        AngularUnit_SetDegree() 'Alternative AngularUnit_SetRadian()

        'Still - Animation einschalten , Value für MBSAnimation beim Start abfragen ist zuviel -> eingestellten Wert übernehmen
        If cs = CheckState.Checked Then
            If AnimationMBS_Get_Set =False Then
                AnimationMBS_Get_Set = True ' Nach hochfahren die Animation anmachen
            End If
        elseIf cs = CheckState.Unchecked Then
            If AnimationMBS_Get_Set =  True Then
                AnimationMBS_Get_Set = False ' Nach hochfahren die Animation ausmachen
            End If
        end if

        MSIConnect.Enabled = False
        MSIDisconnect.Enabled = True
        Group = False


    End Sub

    Private Sub MSIDisconnect_Click(sender As Object, e As EventArgs) Handles MSIDisconnect.Click
        ' Disconnect von MBS
        Disconnect()

        If MakeFile Then
            WriteFile()
        End If


        MSIConnect.Enabled = True
        MSIDisconnect.Enabled = False
        Group = False
    End Sub

    Private Sub MSIHilfe_Click(sender As Object, e As EventArgs) Handles MSIHilfe.Click
        FHelp.ShowDialog()
    End Sub

    Private Sub MenuStrip1_MouseEnter(sender As Object, e As EventArgs) Handles MenuStrip1.MouseEnter
        MenuStrip1.Focus()       ' brauchen wir um ToolTipps anzeigen zu lassen
    End Sub

    '####################################################################
    ' Speicherung und Auslesen von Variablen, Einstellungen, Objektlisten
    ' etc. des Plugins welche aufbewahrt-/gespeichert werden muss.
    ' Lesen und schreiben von/in Datei. Datei muss zugewiesen werden und 
    ' es muss eine Zuweisung vorher erfolgen ob die Daten gespeichert oder
    ' ausgelesen werden soll. (Bereits vorgefertigt im Clients Modul)
    '
    ' Data File für Durchführung nötig
    '
    '####################################################################
    Private Sub ReadFile() ' Plugin Einstellungen lesen falls vorhanden

    End Sub

    Private Sub WriteFile() ' Plugin Einstellungen speichern

    End Sub

    '####################################################################
    ' Die Event Auswertungs Routine. Event wird an Routine als String 
    ' weitergegeben. Ein Aufteilung kann mittels .Split erfolgen wo ein
    ' passendes Zeichen an einer Stelle vorhanden ist und neue Informationen
    ' übermittelt. Aufgesplittete Info kann in ein Array übermittelt werden.
    '####################################################################
    Private Sub EventEvaluate(EText As String)
        Dim einZustand() As String = EText.split(";"c)
        Dim eZust As String = einZustand(0)

    End Sub


    '####################################################################
    ' Speicherung und Auslesen von Variablen, Einstellungen, Objektlisten
    ' etc. des Plugins welche aufbewahrt-/gespeichert werden muss.
    ' Lesen und schreiben von/in Datei. Datei muss zugewiesen werden und 
    ' es muss eine Zuweisung vorher erfolgen ob die Daten gespeichert oder
    ' ausgelesen werden soll. (Bereits vorgefertigt im Clients Modul)
    '
    ' OptionFile für Optionen Ein/Ausstellungen speichern/auslesen
    '
    '####################################################################
    Private Function AppendElement(ByVal ndParent As xmlNode, ByVal ElName As String) As xmlElement
        
        Dim eltemp As XmlElement
        Dim doc As XmlDocument
        
        ' A document node has no OwnerDocument, so the document itself must be used to create the
        ' element.
        If ndParent.NodeType = XmlNodeType.Document Then
        doc = CType(ndParent, XmlDocument)
        Else
        doc = ndParent.OwnerDocument
        End If
        eltemp = doc.CreateElement(ElName)
        ndParent.AppendChild(eltemp)
            
        Return eltemp
    End Function
    Private Sub WriteOptionFile()
        Dim Root, el, Kinder As XmlElement
        Dim Comment1 As XmlComment
        Dim declaration As XmlDeclaration

        Dim doc As New XmlDocument

        declaration = doc.CreateXmlDeclaration("1.0", "utf-8", "")
        doc.AppendChild(declaration)

        ' Format "G" uses the thread culture; the value is written only as a comment and never
        ' read back.
        Comment1 = doc.CreateComment("LastClosingTime: " + Format(Date.Now, "G"))
        doc.AppendChild(Comment1)

        Root = AppendElement(doc, "Einstellungen")

        el = AppendElement(Root, "AutomatischVerbinden")
        el.SetAttribute("Wert", CBConnect.Checked.ToString)

        el = AppendElement(Root, "ImmerVorgergrund")
        el.SetAttribute("Wert", CBTop.Checked.ToString)

        el = AppendElement(Root, "FensterpositionMerken")
        el.SetAttribute("Wert", CBPos.Checked.ToString)

        ' PosX and PosY are children of FensterpositionMerken, matching the paths read in
        ' ReadOptionFile. A minimised window is saved at the position it is restored to.
        Dim Pos As Point = Me.Location
        If Me.WindowState = FormWindowState.Minimized Then Pos = Me.RestoreBounds.Location
        Kinder = AppendElement(el, "PosX")
        Kinder.SetAttribute("Wert", Pos.X.ToString())

        Kinder = AppendElement(el, "PosY")
        Kinder.SetAttribute("Wert", Pos.Y.ToString())

        el = AppendElement(Root, "MinimiertStarten")
        el.SetAttribute("Wert", CBMin.Checked.ToString)

        el = AppendElement(Root, "MBSAnimation")
        el.SetAttribute("Wert", CBAnim.CheckState.ToString)


        ' Save overwrites any existing option file.
        doc.Save(optionFile)
    End Sub

    Private Sub ReadOptionFile()
        If Not My.Computer.FileSystem.FileExists(OptionFile) Then
            MessageBox.Show("Keine Datei vorhanden", "File not found", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Exit Sub
        End If

        ' A missing element gives Nothing, and its attribute access throws. The catch shows one
        ' message, and settings read before that point stay applied.
        Try
            Dim doc As New XmlDocument
            Dim xElem As XmlElement
            Dim RootName As String
            Dim xNode As XmlNode

            doc.Load(optionFile)


            xElem = doc.DocumentElement
            RootName = xElem.Name


            ' Each setting is read from the first attribute, Wert, and compared with "True" as
            ' Boolean.ToString writes it. The element names must match those in WriteOptionFile
            ' exactly, including their spelling.
            xNode = doc.SelectSingleNode(RootName + "/AutomatischVerbinden")
            CBConnect.Checked = String.Equals(CStr(True), xNode.Attributes(0).Value)
            AutoConnect = CBConnect.Checked

            xNode = doc.SelectSingleNode(RootName + "/ImmerVorgergrund")
            CBTop.Checked = String.Equals(CStr(True), xNode.Attributes(0).Value)
            TopMost = CBTop.Checked

            xNode = doc.SelectSingleNode(RootName + "/FensterpositionMerken")
            CBPos.Checked = String.Equals(CStr(True), xNode.Attributes(0).Value)


            ' PosX and PosY are always written but read only when remembering the position is on.
            ' The string to Integer conversion relies on implicit conversion.
            If CBPos.Checked = True Then
                Dim myPos As New Point
                xNode = doc.SelectSingleNode(RootName + "/FensterpositionMerken/PosX")
                myPos.X = xNode.Attributes(0).Value
                xNode = doc.SelectSingleNode(RootName + "/FensterpositionMerken/PosY")
                myPos.Y = xNode.Attributes(0).Value
                Me.Location = myPos

            End If

            xNode = doc.SelectSingleNode(RootName + "/MinimiertStarten")
            CBMin.Checked = String.Equals(CStr(True), xNode.Attributes(0).Value)

            If CBMin.Checked = False Then
                Me.WindowState = FormWindowState.Normal
            Else
                Me.WindowState = FormWindowState.Minimized
            End If

            xNode = doc.SelectSingleNode(RootName + "/MBSAnimation")

            ' These strings are what CheckState.ToString writes in WriteOptionFile; any other value
            ' falls back to Indeterminate.
            If xNode.Attributes(0).Value = "Checked" Then
                CBAnim.CheckState = CheckState.Checked
                CBAnim.Text = "MBS Animation: Ein"
            ElseIf xNode.Attributes(0).Value = "Unchecked" Then
                CBAnim.CheckState = CheckState.Unchecked
                CBAnim.Text = "MBS Animation: Aus"
            Else
                CBAnim.CheckState = CheckState.Indeterminate
                CBAnim.Text = "MBS Animation: Einstellung nicht ändern"
            End If

        Catch ex As Exception
            MessageBox.Show("Fehler beim Lesen der xml-Datei", "Lesefehler", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    '####################################################################
    ' 
    ' [OPTIONEN der Menüführung des Plugins]
    ' 
    '####################################################################
    Private Sub CBAnim_Click(sender As Object, e As EventArgs) Handles CBAnim.Click

        ' With CheckOnClick the item has already toggled before this runs, so Indeterminate and
        ' Checked both turn to Unchecked and Unchecked turns to Checked. Forcing Indeterminate
        ' after a previous Checked gives the cycle Checked, Indeterminate, Unchecked, Checked.
        If cs = CheckState.Checked Then
            CBAnim.CheckState = CheckState.Indeterminate
        End If
        cs = CBAnim.CheckState

        If cs = CheckState.Checked Then
            CBAnim.Text = "MBS Animation: Ein"
        elseIf cs = CheckState.Unchecked Then
            CBAnim.Text = "MBS Animation: Aus"
        else
            CBAnim.Text = "MBS Animation: Einstellung nicht ändern"
        End If

    End Sub


    Private Sub Start_Click(sender As Object, e As EventArgs) Handles BStart.Click
        If Not Object_Once(MakeCopy.NameSetz,True,"Fehler Objekt") Then Exit Sub

        ' Clearing here drops the names of copies from an earlier Start. Those objects stay in the
        ' scene, but Bneu and BLoesch no longer reach them.
        LastList.Clear()
       
        Anzahl = CInt(NUDAnzahl.Value)

        StartPos = Object_Position_Get_Set(MakeCopy.NameSetz)
        rmax = NUDKreis.Value

        Dim Zufallsgenerator As New Random()
        Dim winkelListe As New List(Of Single)
        Dim radiusListe As New List(Of Single)
        Dim z As Single
        Dim Meng As Integer

        radiusListe.Clear()
        winkelListe.Clear()

        '-----------------------------------------------------------------------------
        ' Liste füllen mit Radien
        Meng = Anzahl
        Do
            ' The radius is uniform in [0, rmax), so points lie denser near the centre than
            ' uniform by area. Equal values are drawn again; NUDAnzahl is at least 5, so Meng
            ' reaches 0 exactly.
            z = CType(Zufallsgenerator.NextDouble * rmax, Single)
            If Not radiusListe.Contains(z) Then
                radiusListe.Add(z)
                Meng = Meng - 1
            End If
        Loop Until Meng = 0

        '-----------------------------------------------------------------------------
        ' Liste füllen mit Winkeln
        Meng = CInt(NUDAnzahl.Value)
        Do
            z = CType(Zufallsgenerator.NextDouble * 360, Single)
            If Not winkelListe.Contains(z) Then
                winkelListe.Add(RadFromGrad(z))
                Meng = Meng - 1
            End If
        Loop Until Meng = 0

        '-----------------------------------------------------------------------------
        ' Jeden Eintrag in den beiden Listen zufällig verbinden
        For i = 0 To radiusListe.Count - 1
            'Radien, Winkel überprüfen, Aufwendig

            dx = CType(radiusListe(i) * Math.Sin(winkelListe(i)), Single)
            dy = CType(radiusListe(i) * Math.Cos(winkelListe(i)), Single)

            ' realer Wert!
            EndPos.x = StartPos.x + dx
            EndPos.y = StartPos.y + dy
            EndPos.z = StartPos.z


            '=============================================================================
            ' Ping oder Peilen
            '=============================================================================

            ' ---------------------------------------------------
            '  Set Ping (senden) auf oberfläche  Ping
            ' ---------------------------------------------------
            SetPing.PingPoint.x = EndPos.x       ' x Wert definieren
            SetPing.PingPoint.y = EndPos.y       ' y Wert definieren
            SetPing.PingPoint.z = EndPos.z       ' z Wert definieren (optional)

            SetPing.inX = 0.0                    ' Richtung x
            SetPing.inY = 0.0                    ' Richtung y
            SetPing.inZ = 1.0                    ' Richtung z

            ' Pings are sent only to the Bodenplatte selector, so only that surface sets the
            ' height.
            SetPing.SendTo = "Bodenplatte"       ' Selector übertragen

            ' The first ping goes upward from the source object's height; only if it misses is it
            ' repeated downward. If both miss, z stays at the source object's z.
            If Not SendPing(SetPing) Then        ' Senden von Ping und dürfte nur z-Wert >= 0 geben, sonst ohne Funktion (letzter gültiger Wert bleibt erhalten)
                SetPing.inZ = -1.0               ' Ping in Gegenrichtung wiederholen
                If SendPing(SetPing) Then
                    EndPos.z = GetPing.PingPoint.z
                End If
            Else                                 ' Punkt soll bündig zur Peilung gesetzt werden
                EndPos.z = GetPing.PingPoint.z
                SetPing.inZ = 1.0
                ' After a hit, the ping is repeated upward from 0.1 above the found point, at most
                ' twice, so a higher surface above the first hit replaces it. Example: hit at
                ' 12.0, next ping starts at 12.1.
                SetPing.PingPoint.z = EndPos.z + 0.1 ' Auf Wert Z der letzten Peilung z addieren
                If SendPing(SetPing) Then        ' Senden Versuchen und bei Erfolg Z - Wert updaten
                    EndPos.z = GetPing.PingPoint.z
                    ' Zweite Chance (nur im positven z) geht 
                    SetPing.PingPoint.z = EndPos.z + 0.1 ' Auf Wert Z der letzten Peilung z addieren
                    If SendPing(SetPing) Then        ' Senden Versuchen und bei Erfolg Z - Wert updaten
                        EndPos.z = GetPing.PingPoint.z
                    End If

                End If
            End If


            ' The clone takes the current NameCopy, and its name goes into LastList. Bneu and
            ' BLoesch work only through this list.
            Object_Clone(MakeCopy.NameSetz, MakeCopy.NameCopy)   ' Ausgangsobjekt Klonen auf Namen und Nr vom Nummernkreis
            Object_Position_Get_Set(MakeCopy.NameCopy) = EndPos ' Das geklonte Objekt verschieben
            LastList.Add(MakeCopy.NameCopy)                      ' letzten Namen von Nummernkreis in eine Liste ablegen


            '------- Die Objekte und der Name generieren, hinzufügen, aufzählen, fortlaufend
            MakeCopy.NrCopy += 1       ' naechste Nr.
            ' With "0000" the number is padded to at least four digits: NrCopy 7 gives 0007, 12345
            ' stays 12345.
            MakeCopy.NameCopy = MakeCopy.NameCopyStart & Format(MakeCopy.NrCopy, "0000")
        Next

        ' The copies scaled are the first NUDAnzScale entries of LastList. Their positions were
        ' drawn at random, so which ones are scaled is random in space. The handler on NUDAnzahl
        ' keeps this count no larger than the number of copies.
        If 0 < NUDAnzScale.Value Then
            Dim Groesse As Single
            Groesse = Object_Scale_Get_Set(LastList(0))

            ' zufällig zwischen min und max Skalierungsfaktor der Originalgröße skalieren
            For i As Integer = 0 To NUDAnzScale.Value - 1
                ' Random.Next excludes its upper bound, so with min 20 and max 100 the factor runs
                ' from 0.20 to 0.99 of the first copy's scale, and 100 itself is never drawn. If
                ' min equals max, every scaled copy gets exactly that factor.
                Object_Scale_Get_Set(LastList(i)) = CType(Zufallsgenerator.next(NUDScaleFactor.Value, NUDScaleMax.Value) / 100 * Groesse, Single)
            Next
        End If

        Bneu.Enabled = True
        BLoesch.Enabled = True

    End Sub

    ''' <summary>
    ''' Moves the existing copies to new random points around the current source position and
    ''' radius. The number of copies and their scales are left as they are.
    ''' </summary>
    Private Sub Bneu_Click(sender As Object, e As EventArgs) Handles Bneu.Click
        'Objekte wieder neuverteilen
        If Not Object_Once(MakeCopy.NameSetz, True, "Fehler Objekt") Then Exit Sub

        StartPos = Object_Position_Get_Set(MakeCopy.NameSetz)
        rmax = NUDKreis.Value

        Dim Zufallsgenerator As New Random()
        Dim winkelListe As New List(Of Single)
        Dim radiusListe As New List(Of Single)
        Dim z As Single
        Dim Meng As Integer

        radiusListe.Clear()
        winkelListe.Clear()

        '-----------------------------------------------------------------------------
        ' Liste füllen mit Radien
        Meng = LastList.Count
        Do
            z = CType(Zufallsgenerator.NextDouble * rmax, Single)
            If Not radiusListe.Contains(z) Then
                radiusListe.Add(z)
                Meng = Meng - 1
            End If
        Loop Until Meng = 0

        '-----------------------------------------------------------------------------
        ' Liste füllen mit Winkeln
        Meng = LastList.Count
        Do
            z = CType(Zufallsgenerator.NextDouble * 360, Single)
            If Not winkelListe.Contains(z) Then
                winkelListe.Add(RadFromGrad(z))
                Meng = Meng - 1
            End If
        Loop Until Meng = 0

        '-----------------------------------------------------------------------------
        ' Jeden Eintrag in den beiden Listen zufällig verbinden
        For i = 0 To radiusListe.Count - 1
            'Radien, Winkel überprüfen, Aufwendig

            dx = CType(radiusListe(i) * Math.Sin(winkelListe(i)), Single)
            dy = CType(radiusListe(i) * Math.Cos(winkelListe(i)), Single)

            ' realer Wert!
            EndPos.x = StartPos.x + dx
            EndPos.y = StartPos.y + dy
            EndPos.z = StartPos.z


            '=============================================================================
            ' Ping oder Peilen
            '=============================================================================

            ' ---------------------------------------------------
            '  Set Ping (senden) auf oberfläche  Ping
            ' ---------------------------------------------------
            SetPing.PingPoint.x = EndPos.x       ' x Wert definieren
            SetPing.PingPoint.y = EndPos.y       ' y Wert definieren
            SetPing.PingPoint.z = EndPos.z       ' z Wert definieren (optional)

            SetPing.inX = 0.0                    ' Richtung x
            SetPing.inY = 0.0                    ' Richtung y
            SetPing.inZ = 1.0                    ' Richtung z

            SetPing.SendTo = "Bodenplatte"       ' Selector übertragen

            If Not SendPing(SetPing) Then        ' Senden von Ping und dürfte nur z-Wert >= 0 geben, sonst ohne Funktion (letzter gültiger Wert bleibt erhalten)
                SetPing.inZ = -1.0               ' Ping in Gegenrichtung wiederholen
                If SendPing(SetPing) Then
                    EndPos.z = GetPing.PingPoint.z
                End If
            Else                                 ' Punkt soll bündig zur Peilung gesetzt werden
                EndPos.z = GetPing.PingPoint.z
                SetPing.inZ = 1.0
                SetPing.PingPoint.z = EndPos.z + 0.1 ' Auf Wert Z der letzten Peilung z addieren
                If SendPing(SetPing) Then        ' Senden Versuchen und bei Erfolg Z - Wert updaten
                    EndPos.z = GetPing.PingPoint.z
                    ' Zweite Chance (nur im positven z) geht 
                    SetPing.PingPoint.z = EndPos.z + 0.1 ' Auf Wert Z der letzten Peilung z addieren
                    If SendPing(SetPing) Then        ' Senden Versuchen und bei Erfolg Z - Wert updaten
                        EndPos.z = GetPing.PingPoint.z
                    End If

                End If
            End If

            ' Copies are moved in LastList order, the i-th copy taking the i-th radius and angle.
            Object_Position_Get_Set(LastList(i)) = EndPos            ' Das geklonte Objekt verschieben

        Next

    End Sub

    ''' <summary>
    ''' Deletes only the copies named in LastList, then renumbers from the source object and allows
    ''' a new Start.
    ''' </summary>
    Private Sub BLoesch_Click(sender As Object, e As EventArgs) Handles BLoesch.Click
        'Objekte wieder löschen und Nr Frequenzfeld auf 1 stellen
        For i As Integer = 0 To LastList.Count - 1
            Object_Delete(LastList(i))
        Next

        ' Liste löschen wg Undo der Objekte 
        LastList.Clear()

        If Object_Once(MakeCopy.NameSetz, False, "Fehler Objekt") Then
            Dim typ As Byte = CType(Object_GetTyp(MakeCopy.NameSetz), Byte)
            Object_FindCopyIndex(MakeCopy.NameSetz, typ, MakeCopy.NameSetz, "Nothing", "#")      ' Name, Typ zuordnen und von vorne beginnen.
        End If
        Bneu.Enabled = False
        BLoesch.Enabled = False
        BStart.Enabled = True
    End Sub


    Private Sub BMarkieren_Click(sender As Object, e As EventArgs) Handles BMarkieren.Click
        'Objekte aus MakeCopy.NameSetz selektieren
        If Not Object_Once(MakeCopy.NameSetz, True, "Fehler Objekt") Then Exit Sub

        Object_SelectNothing()
        Object_SelectOne(False, MakeCopy.NameSetz)

    End Sub

    Private Sub BEinles_Click(sender As Object, e As EventArgs) Handles BEinles.Click
        ' Objekt einlesen
        Bneu.Enabled = False
        BLoesch.Enabled = False
        BStart.Enabled = False
        BMarkieren.Enabled = False

        '------- Eine Situation noch abfangen -------
        Object_GetSelectedList()
        ' result and ObjectList are checked right after Object_GetSelectedList; exactly one
        ' selected object is accepted.
        If Not result Then
            MessageBox.Show("Kein Objekt ausgewählt", "Falsche Auswahl", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If ObjectList.Count > 1 Then
            MessageBox.Show("Mehr als ein Objekt ausgewählt", "Falsche Auswahl", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' The selected name becomes the source for all later clones; LObjekt shows it.
        MakeCopy.NameSetz = ObjectList.Item(0)

        If Not Object_Once(MakeCopy.NameSetz, True, "Fehler Objekt") Then Exit Sub
        Dim typ As Byte = CType(Object_GetTyp(MakeCopy.NameSetz), Byte)
        Object_FindCopyIndex(MakeCopy.NameSetz, typ, MakeCopy.NameSetz, "Nothing", "#")      ' Name, Typ zuordnen und von vorne beginnen.
        BStart.Enabled = True

        BMarkieren.Enabled = True
        LObjekt.Text = MakeCopy.NameSetz

    End Sub

    Private Sub NUDAnzahl_ValueChanged(sender As Object, e As EventArgs) Handles NUDAnzahl.ValueChanged, NUDAnzScale.ValueChanged
        ' Keeps the number to scale no larger than the number of copies, so LastList(i) in
        ' Start_Click stays in range.
        If NUDAnzScale.Value > NUDAnzahl.Value Then NUDAnzScale.Value = NUDAnzahl.Value
    End Sub

    Private Sub NUDScaleFactor_ValueChanged(sender As Object, e As EventArgs) Handles NUDScaleFactor.ValueChanged, NUDScaleMax.ValueChanged
        ' A new maximum below the minimum pulls the minimum down with it.
        If NUDScaleFactor.Value > NUDScaleMax.Value Then NUDScaleFactor.Value = NUDScaleMax.Value
    End Sub

    Private Sub BTest_Click(sender As Object, e As EventArgs)
        Const DimSize = 10

        Dim Progression(DimSize - 1) As Integer
        Dim Index As Integer
        Dim RandomNumber As Double
        Dim Generator As New Random()


        ' Generate 100 random numbers.
        For Index = 0 To 99
            RandomNumber = Generator.NextDouble()
            Progression(Int(RandomNumber * DimSize)) += 1
        Next

        Console.WriteLine("Distribution of Random Numbers:")
        ' Display the generated Progression.
        For Index = Progression.GetLowerBound(0) To Progression.GetUpperBound(0)
            Console.WriteLine("0.{0}0-0.{0}9       {1}", Index, Progression(Index))
        Next
    End Sub

    
End Class
