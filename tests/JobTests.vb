Imports System.IO
Imports System.Drawing

''' <summary>
''' One test for each job of JOBS.md, clicking Form1 against the stand-in.
''' </summary>
Public Class JobTests
    Inherits Harness

    ''' <summary>
    ''' Scene for most tests: the selected source Baum (type 1) at x 100, y 50, z 10 with scale 2, a
    ''' Bodenplatte of type 2 at height 0, and an older copy Baum#0003, so the copies a test expects
    ''' begin at Baum#0004.
    ''' </summary>
    Private Shared ReadOnly Baum As String() = {"Baum;1;100;50;10;2;1", "Bodenplatte;2;0;0;0;1;0", "Baum#0003;1;0;0;0;1;0"}

    Private Function Copies() As List(Of StudioStandIn.SceneObject)
        Return Server.Objects.Where(Function(o) o.Name.StartsWith("Baum#") AndAlso o.Name <> "Baum#0003").ToList()
    End Function

    ''' <summary>
    ''' A copy may lie at most 200 units across the floor from the source at (100, 50), with 0.001
    ''' allowed for rounding. For example, a copy at (220, 210) is exactly 200 away. Its height must
    ''' equal the surface height exactly.
    ''' </summary>
    Private Sub AssertWithinRadius(copy As StudioStandIn.SceneObject, z As Single)
        Assert.InRange(Math.Sqrt((copy.X - 100) ^ 2 + (copy.Y - 50) ^ 2), 0, 200.001)
        Assert.Equal(z, copy.Z)
    End Sub

    <Fact>
    Public Sub Start_WritesIniFromMenuDefaultsAndConnects()
        StartStandIn(Baum)
        Server.Animation = True
        Open()
        Dim ini = File.ReadAllText("Ini.xml")
        Assert.Contains("<AutomatischVerbinden Wert=""True"" />", ini)
        Assert.Contains("<MinimiertStarten Wert=""False"" />", ini)
        Assert.Contains("<MBSAnimation Wert=""Indeterminate"" />", ini)
        Assert.False(Form.MSIConnect.Enabled)
        Assert.True(Server.Animation)
        Assert.Empty(Dialogs)
    End Sub

    <Fact>
    Public Sub Connect_SetsUnitsAndAnimationAsTheOptionSays()
        StartStandIn(Baum)
        Server.Animation = True
        Open()
        Form.MSIDisconnect.PerformClick()
        Form.CBAnim.PerformClick()
        Form.MSIConnect.PerformClick()
        Assert.Equal("0", Server.LengthUnit)
        Assert.Equal("0", Server.AngleUnit)
        Assert.False(Server.Animation)
        Assert.False(Form.MSIConnect.Enabled)
        Assert.True(Form.MSIDisconnect.Enabled)
    End Sub

    <Fact>
    Public Sub Disconnect_RefusesLaterCommands()
        StartStandIn(Baum)
        Open()
        Form.MSIDisconnect.PerformClick()
        Assert.True(Form.MSIConnect.Enabled)
        Assert.False(Send_Command("130"))
        Assert.Equal("Keine Verbindung zum Server", C_Parameter(0))
    End Sub

    ''' <summary>
    ''' The harness timer presses OK on the help form and notes only its caption, so a single FHelp
    ''' entry means one help window was shown.
    ''' </summary>
    <Fact>
    Public Sub Hilfe_ShowsHelpUntilOK()
        StartStandIn(Baum)
        Open()
        Form.MSIHilfe.PerformClick()
        Assert.Equal({"FHelp"}, Dialogs)
    End Sub

    ''' <summary>
    ''' A second form, which Open makes after closing the first, reads each option back. From the
    ''' default Indeterminate, the four CBAnim clicks give off, on, Indeterminate and finally off
    ''' again. Turning CBConnect off leaves the new form unconnected.
    ''' </summary>
    <Fact>
    Public Sub Optionen_AreSavedAndAppliedOnNextStart()
        StartStandIn(Baum)
        Open()
        Form.CBConnect.PerformClick()
        Form.CBTop.PerformClick()
        Form.CBMin.PerformClick()
        Form.CBAnim.PerformClick()
        Assert.Equal("MBS Animation: Aus", Form.CBAnim.Text)
        Form.CBAnim.PerformClick()
        Assert.Equal(CheckState.Checked, Form.CBAnim.CheckState)
        Assert.Equal("MBS Animation: Ein", Form.CBAnim.Text)
        Form.CBAnim.PerformClick()
        Assert.Equal(CheckState.Indeterminate, Form.CBAnim.CheckState)
        Form.CBAnim.PerformClick()
        Form.Location = New Point(123, 45)
        Open()
        Assert.True(Form.MSIConnect.Enabled)
        Assert.False(Form.TopMost)
        Assert.True(Form.CBMin.Checked)
        Assert.Equal(CheckState.Unchecked, Form.CBAnim.CheckState)
        Assert.Equal("MBS Animation: Aus", Form.CBAnim.Text)
        Assert.Equal(New Point(123, 45), Form.Location)
    End Sub

    <Fact>
    Public Sub ObjektEinlesen_TakesTheSelectedObject()
        StartStandIn(Baum)
        Open()
        Form.BEinles.PerformClick()
        Assert.Equal("Baum", Form.LObjekt.Text)
        Assert.True(Form.BStart.Enabled)
        Assert.True(Form.BMarkieren.Enabled)
    End Sub

    <Fact>
    Public Sub ObjektMarkieren_SelectsOnlyTheSource()
        StartStandIn(Baum)
        Open()
        Form.BEinles.PerformClick()
        Server.Selected.Add("Bodenplatte")
        Form.BMarkieren.PerformClick()
        Assert.Equal({"Baum"}, Server.Selected)
    End Sub

    ''' <summary>
    ''' With the Bodenplatte below the source the upward ping misses and the downward one finds it;
    ''' above, the upward ping finds it.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(25)>
    Public Sub Start_ClonesAroundTheSourceOnTheBodenplatte(bodenplatte As Single)
        StartStandIn("Baum;1;100;50;10;2;1", $"Bodenplatte;2;0;0;{bodenplatte};1;0", "Baum#0003;1;0;0;0;1;0")
        Open()
        Form.BEinles.PerformClick()
        ' Two copies are scaled between 120% and the 150% maximum of the source's scale 2, so
        ' their scale lies from 2.4 to just under 3. The remaining copies keep scale 2.
        Form.NUDAnzScale.Value = 2
        Form.NUDScaleMax.Value = 150
        Form.NUDScaleFactor.Value = 120
        Form.BStart.PerformClick()
        Dim made = Copies()
        ' Five copies are expected with the form's default count, numbered on from the existing
        ' Baum#0003.
        Assert.Equal({"Baum#0004", "Baum#0005", "Baum#0006", "Baum#0007", "Baum#0008"}, made.Select(Function(o) o.Name))
        For Each copy In made
            AssertWithinRadius(copy, bodenplatte)
        Next
        Assert.All(made.Take(2), Sub(o) Assert.InRange(o.Scale, 2.4F, 2.98F))
        Assert.All(made.Skip(2), Sub(o) Assert.Equal(2.0F, o.Scale))
        Assert.True(Form.Bneu.Enabled)
        Assert.True(Form.BLoesch.Enabled)
        Assert.Empty(Dialogs)
    End Sub

    ''' <summary>
    ''' A second distribution must move the existing copies rather than add more: the count stays 5
    ''' and the x values change.
    ''' </summary>
    <Fact>
    Public Sub NeuVerteilen_MovesTheSameCopies()
        StartStandIn(Baum)
        Open()
        Form.BEinles.PerformClick()
        Form.BStart.PerformClick()
        Dim before = Copies().Select(Function(o) o.X).ToList()
        Form.Bneu.PerformClick()
        Dim made = Copies()
        Assert.Equal(5, made.Count)
        Assert.NotEqual(before, made.Select(Function(o) o.X))
        For Each copy In made
            AssertWithinRadius(copy, 0)
        Next
    End Sub

    ''' <summary>
    ''' Deleting removes only this run's copies. Baum#0003 from the scene stays, so the next start
    ''' numbers from Baum#0004 again.
    ''' </summary>
    <Fact>
    Public Sub Loeschen_DeletesTheCopiesAndAllowsStartAgain()
        StartStandIn(Baum)
        Open()
        Form.BEinles.PerformClick()
        Form.BStart.PerformClick()
        Form.BLoesch.PerformClick()
        Assert.Empty(Copies())
        Assert.NotNull(Server.Find("Baum#0003"))
        Assert.False(Form.Bneu.Enabled)
        Assert.False(Form.BLoesch.Enabled)
        Form.BStart.PerformClick()
        Assert.Equal("Baum#0004", Copies().First().Name)
    End Sub

    ''' <summary>
    ''' The scaled count is held at the total count: lowering NUDAnzahl from 10 to 6 pulls 8 down to
    ''' 6, and 9 is turned back to 6. The scale factor is held at 100, then follows NUDScaleMax down
    ''' to 80.
    ''' </summary>
    <Fact>
    Public Sub NumberFields_KeepScaledCountAndMinWithinBounds()
        StartStandIn(Baum)
        Open()
        Form.NUDAnzahl.Value = 10
        Form.NUDAnzScale.Value = 8
        Form.NUDAnzahl.Value = 6
        Assert.Equal(6D, Form.NUDAnzScale.Value)
        Form.NUDAnzScale.Value = 9
        Assert.Equal(6D, Form.NUDAnzScale.Value)
        Form.NUDScaleFactor.Value = 150
        Assert.Equal(100D, Form.NUDScaleFactor.Value)
        Form.NUDScaleMax.Value = 80
        Assert.Equal(80D, Form.NUDScaleFactor.Value)
    End Sub

End Class
