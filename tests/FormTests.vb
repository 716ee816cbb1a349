Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

' The jobs share clsData's state and the window's default instance, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' xUnit builds a fresh instance for each test, so the constructor and Dispose wrap every test with
''' its own sim file and with no config file.
''' </summary>
Public Class FormTests
    Implements IDisposable

    ' A race of four drivers: gaps of seconds, of a minute and more, of laps, and no lap yet.
    Private Const Race As String =
        "session;6;4" & vbLf & "track;Test Ring" & vbLf & "laps;0;10;3" & vbLf &
        "driver;0;7;Ana;AS;3150;A;mx5;1" & vbLf & "driver;1;21;Bruno;BC;2890;B;mx5;1" & vbLf &
        "driver;2;44;Carla;CD;2410;C;mx5;1" & vbLf & "driver;3;3;Davi;DR;1980;D;mx5;0" & vbLf &
        "position;0;0;0;0;83.4567;84.1;0" & vbLf & "position;1;1;12.3456;0;83.2;85;2" & vbLf &
        "position;2;2;75.5;0;84.9;86.25;4" & vbLf & "position;3;3;0;2;-1;-1;0"

    ''' <summary>
    ''' GetTempFileName creates the file empty, so the sim counts as running from the start; it has
    ''' no records until Connect writes some.
    ''' </summary>
    Private ReadOnly simFile As String = Path.GetTempFileName()
    ''' <summary>
    ''' This is the config path the window reads at startup and writes on close. Deleting it makes
    ''' each test start from the built-in defaults.
    ''' </summary>
    Private ReadOnly configFile As String = Path.Combine(Application.StartupPath, "config.cfg")
    ''' <summary>
    ''' Every process launched through Start is recorded here, so Dispose can kill any that are
    ''' still alive: the PHP server, the program and wmctrl.
    ''' </summary>
    Private ReadOnly started As New List(Of Process)

    Public Sub New()
        Environment.SetEnvironmentVariable("SIM_DATA", simFile)
        File.Delete(configFile)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p As Process In started
            If Not p.HasExited Then p.Kill()
        Next
        File.Delete(simFile)
        File.Delete(configFile)
    End Sub

    ' Runs a job on the test's own thread, which owns the window as the UI thread does in the
    ' program (each thread has its own default frmMain), and lets the window go on that thread.
    Private Shared Sub Job(ByVal body As Action)
        Try
            body()
        Finally
            ' Stops the telemetry thread if a job left it running, so it cannot keep writing to
            ' clsData during the next test.
            If clsData.ThreadRunning Then Disconnect()
            ' Assigning Nothing to the My.Forms default instance disposes the form. The next use
            ' of frmMain builds a new one, which reads the config again.
            My.Forms.frmMain = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Polls every 20 ms for up to 30 seconds and fails with "timed out" past that. DoEvents keeps
    ''' the window handling its messages while the test thread waits, since this thread owns the
    ''' window.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim deadline As Date = Now.AddSeconds(30)
        Do Until condition()
            Assert.True(Now < deadline, "timed out")
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Private Shared Function Logged(ByVal line As String) As Boolean
        Return frmMain.lstLog.Items.Contains(line)
    End Function

    Private Shared Function FreePort() As Integer
        ' Port 0 lets the system pick a free port. Stopping the listener releases it for the code
        ' under test, though nothing reserves it in between.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    Private Function Start(ByVal ParamArray args() As String) As Process
        ' The first argument is the program and the rest are joined with single spaces without
        ' quoting. An argument with spaces must therefore carry its own quotes, as the wmctrl call
        ' does.
        Dim p As Process = Process.Start(New ProcessStartInfo(args(0), String.Join(" ", args.Skip(1))) With {.UseShellExecute = False})
        started.Add(p)
        Return p
    End Function

    ' Opens the window and clicks "Connect to API" with this sim state. The track comes last of the
    ' four samples, so once it shows, each has been read.
    Private Sub Connect(ByVal sim As String)
        ' The file is written before the click because the sim's data is read from it afresh on
        ' every sample.
        File.WriteAllText(simFile, sim)
        frmMain.Show()
        frmMain.cmbConectar.PerformClick()
        WaitFor(Function() frmMain.txtTrack.Text = "Test Ring")
    End Sub

    ' Clicks "Disconnect from API" and waits for the telemetry thread's last line: once the API has
    ' begun, Desconectar logs "Disconnected from the API" after the thread's own line.
    Private Shared Sub Disconnect()
        frmMain.cmbConectar.PerformClick()
        WaitFor(Function() Logged("Telemetry thread stopped"))
        Dim log As List(Of String) = frmMain.lstLog.Items.Cast(Of String).ToList()
        ' A "connecting..." line after the last "Disconnected from the API" means the API began in
        ' this connection. For example, with the log [..., "API status: connecting...", "Telemetry
        ' thread stopped"], the disconnect line is still to come, so the wait goes on until it is
        ' the last item.
        If log.LastIndexOf("API status: connecting...") > log.LastIndexOf("Disconnected from the API") Then
            WaitFor(Function() frmMain.lstLog.Items(frmMain.lstLog.Items.Count - 1).Equals("Disconnected from the API"))
        End If
    End Sub

    <Fact>
    Public Sub Start_GivesDefaultsWithoutConfig_AndReadsConfigBack()
        Job(Sub()
            frmMain.Show()
            Assert.Equal("20 seconds", frmMain.cboPHP.Text)
            Assert.Equal(20000, clsData.PHPInterval)
            Assert.Equal("Use own LT Webserver (beta)", frmMain.cboMode.Text)

            My.Forms.frmMain = Nothing
            File.WriteAllLines(configFile, {"4", "key", "http://localhost/lt.php", "0", "6060"})
            frmMain.Show()
            Assert.Equal("50 seconds", frmMain.cboPHP.Text)
            Assert.Equal(50000, clsData.PHPInterval)
            Assert.Equal("key", frmMain.txtAuth.Text)
            Assert.Equal("http://localhost/lt.php", frmMain.txtAddress.Text)
            Assert.Equal("Use PHP - File mode", frmMain.cboMode.Text)
            Assert.Equal("6060", frmMain.txtPort.Text)
        End Sub)
    End Sub

    <Fact>
    Public Sub ConnectToApi_FillsSessionAndTimings_AndLosingTheSimDisconnects()
        Job(Sub()
            Connect(Race)
            Assert.Equal("Race", frmMain.txtSession.Text)
            Assert.Equal("4", frmMain.txtDrivers.Text)
            Dim rows = frmMain.lstPanel.Items.Cast(Of ListViewItem).Select(
                Function(r) String.Join("|", r.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text)))
            ' Columns are position, car number, name, gap, last lap, fast lap and iRating. Bruno's
            ' resTime 12.3456 rounds to "-12.346". Carla's 75.5 becomes "-1:15.500". Davi's resLap
            ' 2 gives "-2 Lap", and his -1 times show "---".
            Assert.Equal({"1|7|Ana|-0.000|1:24.100|1:23.457|3150", "2|21|Bruno|-12.346|1:25.000|1:23.200|2890",
                          "3|44|Carla|-1:15.500|1:26.250|1:24.900|2410", "4|3|Davi|-2 Lap|---|---|1980"}, rows)

            ' Without the file, AppCheckIfSimActiveQ turns false, so the program must notice on
            ' its own that the sim is gone.
            File.Delete(simFile)
            WaitFor(Function() Logged("Disconnected from the API"))
        End Sub)
    End Sub

    <Fact>
    Public Sub LapsAndFastestLap_CountLapsLeft_AndKeepTheFasterLapExactly()
        Job(Sub()
            Connect(Race)
            Disconnect()
            ' 7 is lapsTotal 10 minus lapsComplete 3, and 1:23.200 is Bruno's 83.2, the lowest
            ' fastTime of the four.
            Assert.StartsWith("Race;7;10;Test Ring;1:23.200#!#", clsData.CreateTiming())

            ' 100.00046 is faster than 100.0006, and is 1:40.000 to the millisecond.
            My.Forms.frmMain = Nothing
            ' Ana gets 100.0006, Bruno gets 100.00046 and Carla gets 104.9. Near 100 a Single
            ' still tells the first two apart, so Bruno's lap must win.
            Connect(Race.Replace("83.4567", "100.0006").Replace(";83.2;", ";100.00046;").Replace("84.9", "104.9"))
            Disconnect()
            Assert.StartsWith("Race;7;10;Test Ring;1:40.000#!#", clsData.CreateTiming())
        End Sub)
    End Sub

    <Fact>
    Public Sub Session_NamesTypeAndEnd_AndAnEmptyGridSendsNull()
        Job(Sub()
            ' There are no driver or position lines, so every slot keeps carIdx -1. Type 5 with
            ' state 6 reads as "Qualify - Race over", and lapsTotal 0 shows as "None".
            Connect("session;5;6" & vbLf & "track;Test Ring" & vbLf & "laps;1;0;0")
            Assert.Equal("Qualify - Race over", frmMain.txtSession.Text)
            Assert.Equal("0", frmMain.txtDrivers.Text)
            Assert.Equal("None", clsData.Sessao.LapsTotal)
            Assert.Equal("NULL", clsData.CreateTiming())
        End Sub)
    End Sub

    <Fact>
    Public Sub WebServerMode_AnswersGet_ClosesOtherRequests_AndStartsAgainAfterAStop()
        Job(Sub()
            Connect(Race)
            Disconnect()
            Dim port As Integer = FreePort()
            ' The Integer is turned into text by implicit conversion.
            frmMain.txtPort.Text = port
            frmMain.cmbBroadcast.PerformClick()
            Try
                ' A client that resets the connection is closed, and the next one is answered.
                Dim reset As New TcpClient("127.0.0.1", port)
                ' A linger time of zero makes Close send a reset instead of an orderly shutdown.
                reset.Client.LingerState = New LingerOption(True, 0)
                reset.Client.Close()
                Dim web As New WebClient
                Assert.Equal(clsData.CreateTiming(), web.DownloadString("http://127.0.0.1:" & port & "/standings"))
                Assert.Equal("*", web.ResponseHeaders("Access-Control-Allow-Origin"))
                Using client As New TcpClient("127.0.0.1", port)
                    Dim request() As Byte = Text.Encoding.ASCII.GetBytes("POST / HTTP/1.1" & vbCrLf & vbCrLf)
                    client.GetStream().Write(request, 0, request.Length)
                    ' Read returning 0 means the server closed the connection without sending any
                    ' reply to the POST.
                    Assert.Equal(0, client.GetStream().Read(New Byte(99) {}, 0, 100))
                End Using
                ' Only the answered GET counts; the reset client and the POST do not.
                Assert.Equal(1, clsData.Requests)
                Assert.True(Logged("Started webserver on port " & port))

                ' Stopping frees the port, so the broadcast starts on it again.
                frmMain.cmbBroadcast.PerformClick()
                frmMain.cmbBroadcast.PerformClick()
                Assert.Equal(clsData.CreateTiming(), web.DownloadString("http://127.0.0.1:" & port & "/"))
            Finally
                ' Stops a broadcast still running after a failed assertion, so the port and the
                ' server thread do not outlive the test.
                If frmMain.cmbBroadcast.Text = "Stop broadcast" Then frmMain.cmbBroadcast.PerformClick()
            End Try
        End Sub)
    End Sub

    <Fact>
    Public Sub PhpMode_PushesTheTimingToThePage_CountsErrors_AndStops()
        Job(Sub()
            Dim site As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
            Directory.CreateDirectory(site)
            File.Copy(Path.Combine(AppContext.BaseDirectory, "data.php"), Path.Combine(site, "data.php"))
            Dim port As Integer = FreePort()
            ' Needs php on the PATH; the built-in server serves data.php from a fresh folder,
            ' which is where timing.txt ends up.
            Start("php", "-S", "127.0.0.1:" & port, "-t", site)
            ' With this name the Base64 text holds a "+".
            Connect(Race.Replace("Bruno", "Božena"))
            Disconnect()
            frmMain.cboMode.SelectedIndex = 0
            frmMain.txtAddress.Text = "http://127.0.0.1:" & port & "/data.php"
            ' The PHP server takes a moment to listen, and the first push would fail without this
            ' wait.
            WaitFor(Function()
                        Try
                            Using New TcpClient("127.0.0.1", port)
                            End Using
                            Return True
                        Catch ex As SocketException
                            Return False
                        End Try
                    End Function)
            ' Cuts the interval to 200 ms so the two pushes and the error come within the
            ' 30-second wait.
            clsData.PHPInterval = 200
            frmMain.cmbBroadcast.PerformClick()
            Try
                WaitFor(Function() clsData.PHPBroadcasts >= 2)
                frmMain.txtAuth.Text = "wrong"
                WaitFor(Function() clsData.PHPTimeouts >= 1)
                frmMain.cmbBroadcast.PerformClick()
                WaitFor(Function() Logged("PHP thread stopped"))
                Assert.Equal("Start broadcast", frmMain.cmbBroadcast.Text)

                ' Nothing answers on this port, so the first push counts as an error.
                frmMain.lstLog.Items.Clear()
                frmMain.txtAddress.Text = "http://127.0.0.1:" & FreePort() & "/data.php"
                frmMain.cmbBroadcast.PerformClick()
                ' This is checked with no wait, so the first push and its count happen before
                ' PerformClick returns.
                Assert.Equal("1", frmMain.lblTimeouts.Text)
                frmMain.cmbBroadcast.PerformClick()
            Finally
                ' Ends the PHP loop even when an assertion above threw before the button was
                ' clicked again.
                clsData.PHPRunning = False
                WaitFor(Function() Logged("PHP thread stopped"))
            End Try
            ' The file holds the last successful push. A "+" sent unescaped in a form body would
            ' decode as a space, so this equality shows the Base64 text arrived intact.
            Assert.Equal(clsData.CreateTiming(), File.ReadAllText(Path.Combine(site, "timing.txt")))
            Assert.Equal(CStr(clsData.PHPTimeouts), frmMain.lblTimeouts.Text)
            Assert.Equal(CStr(clsData.PHPBroadcasts), frmMain.lblPHPBroad.Text)
        End Sub)
    End Sub

    <Fact>
    Public Sub Close_SavesTheSettings()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        ' The program writes config.cfg beside its executable, so it runs from a copy in an empty
        ' folder to leave the test's own config path alone.
        For Each f As String In Directory.GetFiles(AppContext.BaseDirectory).Where(Function(n) n.EndsWith(".dll") OrElse n.EndsWith("LiveTiming.exe"))
            File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
        Next
        Dim program As Process = Start("mono", Path.Combine(dir, "LiveTiming.exe"))
        ' wmctrl closes the window by title. The close is retried until the program exits within
        ' 500 ms of a request.
        WaitFor(Function() Start("wmctrl", "-c", """LiveTiming Server""").WaitForExit(5000) AndAlso program.WaitForExit(500))
        ' These are the defaults of a fresh start: the window was closed without any change to the
        ' settings.
        Assert.Equal({"1", "mypassword", "http://*yourwebsite*/data.php", "1", "5050"}, File.ReadAllLines(Path.Combine(dir, "config.cfg")))
    End Sub
End Class
