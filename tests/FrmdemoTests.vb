' 002: frmdemo started as a user starts it, with a HOME of its own whose settings point at the
' stand-in, and read off the X windows that Mono makes of its controls.
<Collection("stand-ins")>
Public Class FrmdemoTests
    ''' <summary>
    ''' The program's path follows the test assembly's own build configuration, so a Debug test run
    ''' starts the Debug build of the program under net48.
    ''' </summary>
    Private Shared ReadOnly Program As String = Path.Combine(StandIns.Root, "002_WindowsApplication1", "src", "bin",
        GetType(FrmdemoTests).Assembly.GetCustomAttribute(Of AssemblyConfigurationAttribute)().Configuration,
        "net48", "WindowsApplication1.exe")
    Private ReadOnly standIns As StandIns

    Public Sub New(standIns As StandIns)
        Me.standIns = standIns
    End Sub

    ' Runs the program with its arguments against settings with the given password, then ends it.
    Private Sub Run(arguments As String, password As String, test As Action(Of Process))
        ' Each run gets a fresh random directory as HOME, so its settings and the registry store
        ' Mono keeps under that home start empty and never reach the next test.
        Dim home = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        ' The settings script must finish before the program starts, because the program reads
        ' those settings while it loads; each Verbindung value is quoted since values such as
        ' Initial Catalog contain spaces.
        StandIns.Start("python3", StandIns.Quote(StandIns.Stub("settings.py")) & " " & StandIns.Database & " " &
                       String.Join(" ", standIns.Connection(password).Select(AddressOf StandIns.Quote)), home).WaitForExit()
        Dim demo = StandIns.Start("mono", StandIns.Quote(Program) & " " & arguments, home)
        Try
            test(demo)
        Finally
            ' Kill runs only if the process is still alive, since the Schließen test may already
            ' have ended it; waiting afterwards lets the process let go of the home before it is
            ' deleted.
            If Not demo.HasExited Then demo.Kill()
            demo.WaitForExit()
            Directory.Delete(home, True)
        End Try
    End Sub

    ' Waits until windows with all these texts are there, and returns xwininfo's tree of them.
    Private Shared Function WaitForWindows(ParamArray texts As String()) As String
        Dim deadline = Date.Now.AddSeconds(30)
        Do
            ' xwininfo prints each window's name in quotes followed by a colon and a parenthesis,
            ' so matching that whole form finds an exact window name and not part of a longer
            ' text.
            Dim tree = StandIns.Start("xwininfo", "-root -tree", Nothing).StandardOutput.ReadToEnd()
            If texts.All(Function(text) tree.Contains("""" & text & """: (")) Then Return tree
            ' Until the 30 second deadline this loop polls every 200 ms; a timeout fails with the
            ' last tree, which shows what windows were there.
            Assert.True(Date.Now < deadline, "No windows with " & String.Join(", ", texts) & " in" & vbLf & tree)
            Threading.Thread.Sleep(200)
        Loop
    End Function

    <Fact>
    Public Sub ShowsTheFileTheAddressAndTheParty()
        Run(",4711,12,3", StandIns.Password,
            Sub(demo) WaitForWindows("Demoprojekt", "4711", "12", "3", "Müller ./. Schmidt", "Dr. Anna Müller",
                                     "Kaufvertrag vom 01.03.2026"))
    End Sub

    <Fact>
    Public Sub SchliessenEndsTheProgram()
        Run(",4711,12,3", StandIns.Password,
            Sub(demo)
                Dim tree = WaitForWindows("Schließen", "Kaufvertrag vom 01.03.2026")
                ' Groups 1 and 2 take the button's width and height, and groups 3 and 4 its
                ' absolute left and top from the second +x+y pair, after the relative one that \S+
                ' skips.
                Dim button = Regex.Match(tree, """Schließen"": \(\)\s+(\d+)x(\d+)\S+\s+\+(\d+)\+(\d+)").Groups
                ' The click lands on the button's centre, and integer division binds before
                ' addition: for 75x23 at +110+220, x is 110 + 75 \ 2 = 147 and y is 220 + 23 \ 2 =
                ' 231.
                Dim x = CInt(button(3).Value) + CInt(button(1).Value) \ 2
                Dim y = CInt(button(4).Value) + CInt(button(2).Value) \ 2
                StandIns.Start("xdotool", "mousemove " & x & " " & y & " click 1", Nothing).WaitForExit()
                ' The click itself must end the process within 15 seconds; otherwise the assertion
                ' fails and Run's Finally kills it.
                Assert.True(demo.WaitForExit(15000), "Schließen did not end the program")
            End Sub)
    End Sub

    <Theory>
    <InlineData("9999")>
    <InlineData("4712")>
    Public Sub LeavesTheFieldBlankWhereNoRowMatchesOrTheValueIsNull(az As String)
        ' The leading comma leaves the first argument empty; waiting for the az window lets the
        ' form fill its fields before the tree is checked for Schmidt.
        Run("," & az & ",12,3", StandIns.Password,
            Sub(demo) Assert.DoesNotContain("Schmidt", WaitForWindows(az, "Kaufvertrag vom 01.03.2026")))
    End Sub

    <Fact>
    Public Sub TellsARefusedLoginAndShowsNoFields()
        ' With the wrong password the login fails; once the Verbindung zu Kanzlei message shows,
        ' no window named exactly 4711 may exist.
        Run(",4711,12,3", "falsch",
            Sub(demo) Assert.DoesNotContain("""4711""", WaitForWindows("Verbindung zu Kanzlei")))
    End Sub
End Class
