' Connects to the iRacing telemetry API on a background thread, copies the session, driver, lap
' and weekend structures it samples, and builds the shared timing table in clsData that is shown
' in a ListView. A poll loop runs every 50 ms through a three-step connection state machine and
' hands each new sample to the decoder. Worker threads update controls only through Invoke-based
' helpers. A second path either pushes the timing to a web address at a chosen interval on its own
' thread or starts a MyWebServer. The ThreadRunning and PHPRunning flags in clsData stop each
' loop, and settings are read from config.cfg on load and written back on closing.
Imports iRacingTelem
Imports System.IO
Imports System.Runtime.InteropServices

Public Class frmMain


    ''' <summary>
    ''' si, di, li and ce hold the latest copy of each sampled structure; the LapInfo branch reads
    ''' driver rows from di by car index, so it uses whichever DriverInfo sample arrived last.
    ''' </summary>
    Private si As New SessionInfo
    Private di As New DriverInfo
    Private li As New LapInfo
    Private ce As New CurrentWeekendEx
    Private NewServer As MyWebServer
    ''' <summary>
    ''' Drives Atualizar; it only moves forward through initializing, connecting and active, and
    ''' Desconectar is the only step back to initializing.
    ''' </summary>
    Private connState As ConnectionState = ConnectionState.initializing
    ''' <summary>
    ''' Upper bound for each AppWaitForNewSample call, so one active poll can block the telemetry
    ''' thread for up to a second.
    ''' </summary>
    Private timeOutMs As Integer = 1000 '1 second
    ''' <summary>
    ''' The four data types requested from the API; desired.GetLength(0) passes their count, 4,
    ''' alongside the array.
    ''' </summary>
    Private desired() As eSimDataType = {eSimDataType.kSessionInfo, _
                                             eSimDataType.kDriverInfo, _
                                             eSimDataType.kLapInfo, _
                                             eSimDataType.kCurrentWeekendEx}
    Private Enum ConnectionState
        initializing
        connecting
        active
    End Enum
    ''' <summary>
    ''' These delegate signatures match the helpers below, so each helper can hand itself to
    ''' Me.Invoke with the same arguments.
    ''' </summary>
    Delegate Sub SetTextCallback(ByVal Text As String, ByVal TxtBx As TextBox)
    Public Delegate Sub SetCaptionCallback(ByVal Text As String, ByVal LblLabel As Label)
    Public Delegate Sub AddItemCallback(ByVal Text As String, ByVal LstList As ListBox)
    Public Delegate Sub TimingCallback(ByVal Posicoes() As clsData.Listagem, ByVal LstTiming As ListView)


#Region "Update"

    Private Sub SetText(ByVal Text As String, ByVal TxtBx As TextBox)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If TxtBx.InvokeRequired Then
            ' Me.Invoke runs the call synchronously on the form's thread, where InvokeRequired is
            ' false and the Else branch sets the text.
            Dim d As New SetTextCallback(AddressOf SetText)
            Me.Invoke(d, New Object() {Text, TxtBx})
        Else
            TxtBx.Text = Text
        End If
    End Sub

    Private Sub SetCaption(ByVal Text As String, ByVal LblLabel As Label)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If LblLabel.InvokeRequired Then
            Dim d As New SetCaptionCallback(AddressOf SetCaption)
            Me.Invoke(d, New Object() {Text, LblLabel})
        Else
            LblLabel.Text = Text
        End If
    End Sub

    Private Sub AddItem(ByVal Text As String, ByVal LstList As ListBox)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If LstList.InvokeRequired Then
            Dim d As New AddItemCallback(AddressOf AddItem)
            Me.Invoke(d, New Object() {Text, LstList})
        Else
            LstList.Items.Add(Text)
        End If
    End Sub
    Private Sub TimingUpdate(ByVal Posicoes() As clsData.Listagem, ByVal LstTiming As ListView)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If LstTiming.InvokeRequired Then
            Dim d As New TimingCallback(AddressOf TimingUpdate)
            Me.Invoke(d, New Object() {Posicoes, LstTiming})
        Else
            ' Slot 0 of Posicoes is always left empty, because Processar resets the array to one
            ' slot and appends cars after it, so UBound > 0 means at least one car; with none, the
            ' previous rows stay on screen.
            If UBound(Posicoes) > 0 Then
                LstTiming.Items.Clear()
                For I As Integer = 1 To UBound(Posicoes)
                    With Posicoes(I)
                        'Add new item.
                        LstTiming.Items.Add(I)
                        'Add sub-items for new item.
                        LstTiming.Items(I - 1).SubItems.Add(.CarNo)
                        LstTiming.Items(I - 1).SubItems.Add(.PlayerName)
                        LstTiming.Items(I - 1).SubItems.Add(.Difference)
                        LstTiming.Items(I - 1).SubItems.Add(.LastLap)
                        LstTiming.Items(I - 1).SubItems.Add(.BestLap)
                        LstTiming.Items(I - 1).SubItems.Add(.iRating)
                    End With
                Next


            End If
        End If
    End Sub
#End Region
    Private Function FormatarTempo(ByVal Segundos As Single) As String
        ' Rounded to the millisecond first, so that 83.9996 carries into "1:24.000".
        Segundos = Math.Round(Segundos, 3, MidpointRounding.AwayFromZero)
        ' Example 125.5: Int gives 125, 125 \ 60 = 2 minutes, 125 Mod 60 = 5 padded by "0#" to
        ' "05", and the fraction 0.500 times 1000 padded by "00#" gives "500", so "2:05.500".
        Dim minutos As Integer = (Int(Segundos) \ 60)
        Dim stringSeg As String = Format((Int(Segundos) Mod 60), "0#")
        Dim stringMs As String = Format(FormatNumber((Segundos - Int(Segundos)), 3) * 1000, "00#")
        FormatarTempo = minutos & ":" & stringSeg & "." & stringMs
    End Function
    Private Sub Processar(ByVal stateData As eSimDataType)
        'Get the data
        Dim ptr As IntPtr = AppGetSimData(stateData)
        If ptr <> IntPtr.Zero Then
            Select Case stateData
                Case eSimDataType.kCurrentWeekendEx
                    ' Marshal.PtrToStructure copies the native block into the managed structure,
                    ' so later samples don't change the stored copy.
                    ce = CType(Marshal.PtrToStructure(ptr, GetType(CurrentWeekendEx)), CurrentWeekendEx)
                    clsData.Sessao.Track = ce.track
                Case eSimDataType.kSessionInfo
                    si = CType(Marshal.PtrToStructure(ptr, GetType(SessionInfo)), SessionInfo)
                    ' Codes not listed, such as 0 or 1, leave the type as "Invalid"; the LapInfo
                    ' branch later tests the first four letters of this text.
                    clsData.Sessao.SessionType = "Invalid"
                    Select Case si.sessionType
                        Case 7
                            clsData.Sessao.SessionType = "Race - Grid"
                        Case 2, 3
                            clsData.Sessao.SessionType = "Practice"
                        Case 4, 5
                            clsData.Sessao.SessionType = "Qualify"
                        Case 6
                            clsData.Sessao.SessionType = "Race"
                    End Select
                    ' State 6 appends " - Race over", so "Race - Grid - Race over" and "Race -
                    ' Race over" still start with "Race".
                    If si.sessionState = 6 Then
                        clsData.Sessao.SessionType = clsData.Sessao.SessionType & " - Race over"
                    End If
                Case eSimDataType.kDriverInfo
                    di = CType(Marshal.PtrToStructure(ptr, GetType(DriverInfo)), DriverInfo)
                Case eSimDataType.kLapInfo
                    li = CType(Marshal.PtrToStructure(ptr, GetType(LapInfo)), LapInfo)
                    ' Each LapInfo sample rebuilds the table from scratch; a negative curSession
                    ' leaves it empty and skips the ListView update.
                    ReDim clsData.Posicoes(0)
                    If li.curSession >= 0 Then
                        If Strings.Left(clsData.Sessao.SessionType, 4) = "Race" Then
                            ' Laps are only kept for race sessions; e.g. lapsTotal 30 with
                            ' lapsComplete 12 gives 18 remaining, while other sessions show
                            ' "None".
                            clsData.Sessao.LapsTotal = li.sessions(li.curSession).lapsTotal
                            clsData.Sessao.LapsRemaining = li.sessions(li.curSession).lapsTotal - li.sessions(li.curSession).lapsComplete

                        Else
                            clsData.Sessao.LapsTotal = "None"
                            clsData.Sessao.LapsRemaining = "None"
                        End If
                        ' 99999 seconds is the starting value, so any non-negative lap time
                        ' replaces it; if no car has a time, it is formatted as "1666:39.000".
                        clsData.Sessao.Fastest = 99999


                        ' The session holds 64 position slots in running order; a carIdx of -1
                        ' marks an empty slot, which is skipped.
                        For I As Integer = 0 To 63
                            Dim x As Integer
                            If li.sessions(li.curSession).position(I).carIdx <> -1 Then
                                x = li.sessions(li.curSession).position(I).carIdx
                                ' Grows the array by one per car, so each car's index equals its
                                ' place in the list, starting at 1.
                                ReDim Preserve clsData.Posicoes(UBound(clsData.Posicoes) + 1)
                                With clsData.Posicoes(UBound(clsData.Posicoes))
                                    .IDX = li.sessions(li.curSession).position(I).carIdx
                                    .Car = di.row(x).carPath
                                    .CarNo = di.row(x).carNum

                                    ' Gaps of a minute or more use m:ss.mmm, e.g. 75.2 gives
                                    ' "-1:15.200"; shorter ones stay in seconds, e.g. 12.3456
                                    ' gives "-12.346".
                                    If li.sessions(li.curSession).position(I).resTime >= 60 Then
                                        .Difference = "-" & FormatarTempo(CType(FormatNumber(li.sessions(li.curSession).position(I).resTime, 3), Single))
                                    Else
                                        .Difference = "-" & FormatNumber(li.sessions(li.curSession).position(I).resTime, 3)
                                    End If
                                    ' A negative lap time means no lap set yet and is shown as
                                    ' "---".
                                    If li.sessions(li.curSession).position(I).fastTime < 0 Then
                                        .BestLap = "---"
                                    Else
                                        .BestLap = FormatarTempo(li.sessions(li.curSession).position(I).fastTime)
                                    End If
                                    If li.sessions(li.curSession).position(I).fastTime >= 0 AndAlso li.sessions(li.curSession).position(I).fastTime < CSng(clsData.Sessao.Fastest) Then
                                        clsData.Sessao.Fastest = li.sessions(li.curSession).position(I).fastTime.ToString("R")
                                    End If
                                    If li.sessions(li.curSession).position(I).lastTime < 0 Then
                                        .LastLap = "---"
                                    Else
                                        .LastLap = FormatarTempo(li.sessions(li.curSession).position(I).lastTime)
                                    End If
                                    .Incidents = li.sessions(li.curSession).position(I).incidents
                                    .Initials = di.row(x).initials
                                    .iRating = di.row(x).iRating
                                    .LapsBehind = li.sessions(li.curSession).position(I).resLap
                                    .PlayerName = di.row(x).userName
                                    .LicenseColor = di.row(x).licColor
                                    .InTrack = di.row(x).onTrack
                                    ' Being laps down replaces the time gap, e.g. resLap 2 gives
                                    ' "-2 Lap".
                                    If .LapsBehind <> 0 Then
                                        .Difference = "-" & .LapsBehind & " Lap"
                                    End If
                                End With
                            End If
                        Next
                        ' Formatted as m:ss.mmm only after the loop, because the comparison above
                        ' reads the kept lap back as a number. It is kept in round-trip form, so that
                        ' it reads back as the very same lap time.
                        clsData.Sessao.Fastest = FormatarTempo(clsData.Sessao.Fastest)
                        ' Called directly from the telemetry thread; TimingUpdate marshals itself
                        ' to the UI thread.
                        TimingUpdate(clsData.Posicoes, lstPanel)
                    End If
            End Select

            ' Counts every decoded sample of any of the four types, not only lap updates.
            clsData.Counter += 1
            SetText(clsData.Sessao.SessionType, txtSession)
            SetText(clsData.Sessao.Track, txtTrack)
            ' UBound equals the number of cars, because slot 0 holds none.
            SetText(UBound(clsData.Posicoes), txtDrivers)
        End If

        SetCaption(clsData.Counter, lblUpdate)
        ' The time of day marks the last poll, which happens whether or not data arrived.
        SetCaption(TimeOfDay, lblSimReq)
        SetCaption(clsData.Requests, lblWebReq)
    End Sub

    Private Sub Atualizar()
        Select Case connState
            Case ConnectionState.initializing
                ' On failure the state stays initializing and the next poll, 50 ms later, tries
                ' again.
                If AppBegin("iRacing.com Simulator", IntPtr.Zero) Then
                    'The API has been initialized.
                    connState = ConnectionState.connecting
                    AddItem("API status: connecting...", lstLog)
                End If
            Case ConnectionState.connecting

                'Check if the Sim is active.
                If AppCheckIfSimActiveQ() Then
                    'Request data items.
                    If AppRequestDataItems(desired.GetLength(0), desired) Then
                        'Request data at physics rate.
                        If AppRequestDataAtPhysicsRate(False) Then
                            'Begin sampling data.
                            If AppEnableSampling(True) Then
                                connState = ConnectionState.active
                                ' The counter restarts at 1 for each new connection.
                                clsData.Counter = 1
                                SetText("Probing...", txtSession)
                                SetText("Probing...", txtTrack)
                                SetText("Probing...", txtDrivers)
                                AddItem("API status: connected!", lstLog)
                            End If
                        End If
                    End If
                End If
            Case ConnectionState.active
                'Check if the sim is active.
                If AppCheckIfSimActiveQ() Then

                    'Wait until there is a new sample or timeout.
                    Dim stateSampled As eSimDataType = eSimDataType.kNoStateInfo
                    ' A sample type set by the wait is processed even if the call itself returned
                    ' false; a successful wait with no type just clears the sample.
                    If AppWaitForNewSample(stateSampled, timeOutMs) OrElse stateSampled <> eSimDataType.kNoStateInfo Then
                        If stateSampled <> eSimDataType.kNoStateInfo Then
                            'The sample is the data we want...
                            Processar(stateSampled)
                        Else
                            AppClearSample()
                        End If
                    End If

                    'Have we missed any samples?
                    If AppCheckIfSimDataOverrunQ() Then
                        'Clear SimData Overrun
                        AppClearSimDataOverrun()
                    End If
                Else
                    'The sim is no longer active.
                    Desconectar()

                End If
        End Select
    End Sub

    Private Sub Desconectar()

        ' Past initializing means connecting or active, that is, AppBegin has succeeded, so AppEnd
        ' is only called then. Resetting to initializing makes the next call start over.
        If connState > ConnectionState.initializing Then
            'Something has gone wrong (most likely we lost the sim) so shutdown and reinitialize.
            AppEnd()
            AddItem("Disconnected from the API", lstLog)

        End If
        connState = ConnectionState.initializing
    End Sub

#Region "Webserver"

    ''' <summary>
    ''' Also called on the UI thread when a broadcast starts. Any reply other than exactly "success",
    ''' and any failed request, is counted as a timeout.
    ''' </summary>
    Private Sub BroadcastPHP()
        ' A new WebClient is created for each broadcast, and BroadcastPHP also runs on the
        ' PHPUpdate thread, where SetCaption marshals the label updates.
        Dim web As New System.Net.WebClient
        Dim data As Byte()
        Dim data64 As String

        ' The timing text comes from clsData.CreateTiming and is encoded as UTF-8 before Base64.
        data = System.Text.Encoding.UTF8.GetBytes(clsData.CreateTiming)
        data64 = Convert.ToBase64String(data)
        ' The UTF-8 timing text travels Base64-encoded in the query string together with the auth
        ' key, both URL-encoded so that "+" and "/" arrive as sent.
        Dim httpRequest As String = txtAddress.Text & "?auth=" & Uri.EscapeDataString(txtAuth.Text) & "&data=" & Uri.EscapeDataString(data64)
        Dim response As String
        Try
            response = web.DownloadString(httpRequest)
        Catch ex As System.Net.WebException
            response = ""
        End Try
        If response = "success" Then

            clsData.PHPBroadcasts += 1
        Else
            clsData.PHPTimeouts += 1
        End If
        SetCaption(clsData.PHPBroadcasts, lblPHPBroad)
        SetCaption(clsData.PHPTimeouts, lblTimeouts)
    End Sub
#End Region

    Private Sub cmbDesc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Clearing the flag makes ThreadUpdate leave its loop after the current pass.
        clsData.ThreadRunning = False
    End Sub

    Sub ThreadUpdate()
        ' Each pass polls once and then sleeps 50 ms; in the active state the wait inside
        ' Atualizar adds up to timeOutMs per pass.
        Do While clsData.ThreadRunning
            Atualizar()
            Threading.Thread.Sleep(50)
        Loop
        AddItem("Telemetry thread stopped", lstLog)
        ' Runs on the telemetry thread once the loop ends, so AppEnd is called there when a
        ' connection was open.
        Desconectar()
    End Sub
    Sub PHPUpdate()
        Do While clsData.PHPRunning
            ' The first loop pass sends at once, then each later send follows a sleep of
            ' PHPInterval milliseconds.
            BroadcastPHP()
            Threading.Thread.Sleep(clsData.PHPInterval)
        Loop
        AddItem("PHP thread stopped", lstLog)
    End Sub

    Private Sub cmbConectar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbConectar.Click
        ' The button caption is the toggle state, so these texts must match the captions set below
        ' exactly.
        If cmbConectar.Text = "Connect to API" Then
            lstLog.Items.Add("Starting API connection...")
            lstLog.SelectedIndex = lstLog.Items.Count - 1
            cmbConectar.Text = "Disconnect from API"
            ' The flag is set before the thread starts, so the loop condition is true on its first
            ' check.
            clsData.ThreadRunning = True
            Dim NewThread As New Threading.Thread(AddressOf Me.ThreadUpdate)
            NewThread.Start()
        Else
            ' Stopping only clears the flag; the running thread finishes its current pass, logs,
            ' and disconnects itself.
            clsData.ThreadRunning = False
            cmbConectar.Text = "Connect to API"
        End If

    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starts with only the empty slot 0, so the driver count reads 0 before any data.
        ReDim clsData.Posicoes(0)
        clsData.Sessao.LapsTotal = 0
        clsData.Sessao.Track = 0
        clsData.Sessao.LapsRemaining = 0
        clsData.Sessao.SessionType = 0
        If File.Exists(Application.StartupPath & "\config.cfg") Then
            Dim inputFile As New StreamReader(Application.StartupPath & "\config.cfg")
            ' config.cfg holds five lines: interval index, auth key, address, mode index and port,
            ' in the same order FormClosing writes them.
            cboPHP.SelectedIndex = CType(inputFile.ReadLine, Integer)
            txtAuth.Text = inputFile.ReadLine
            txtAddress.Text = inputFile.ReadLine
            cboMode.SelectedIndex = CType(inputFile.ReadLine, Integer)
            txtPort.Text = inputFile.ReadLine
            inputFile.Close()
        Else
            ' Setting SelectedIndex raises cboPHP_SelectedIndexChanged, so index 1 also sets a
            ' 20000 ms interval; mode index 1 selects the web server.
            cboPHP.SelectedIndex = 1
            cboMode.SelectedIndex = 1
        End If
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' AppEnd is called from the UI thread here when a connection is open.
        Desconectar()
        ' Settings are written in the order frmMain_Load reads them; End then stops the process
        ' and any worker threads still running.
        Dim outputFile As New StreamWriter(Application.StartupPath & "\config.cfg")

        outputFile.WriteLine(cboPHP.SelectedIndex)
        outputFile.WriteLine(txtAuth.Text)
        outputFile.WriteLine(txtAddress.Text)
        outputFile.WriteLine(cboMode.SelectedIndex)
        outputFile.WriteLine(txtPort.Text)
        outputFile.Close()
        End
    End Sub

    Private Sub cmbAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbAbout.Click
        ' The version comes from the application's product version.
        MsgBox("LiveTiming" & vbCrLf & "Created by: Jon Doe (2011)" & vbCrLf & "Version: " & Application.ProductVersion)
    End Sub

    Private Sub cmbBroadcast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBroadcast.Click
        If cmbBroadcast.Text = "Start broadcast" Then
            ' Mode 0 pushes timing to the address on a timer thread; any other mode starts the
            ' local web server.
            If cboMode.SelectedIndex = 0 Then
                lstLog.Items.Add("Starting PHP broadcast each " & cboPHP.Text & "...")
                ' Counters are reset before the first broadcast, which runs here on the UI thread
                ' so its result is shown at once.
                clsData.PHPTimeouts = 0
                clsData.PHPBroadcasts = 0
                BroadcastPHP()
                clsData.PHPRunning = True
                Dim NewThread As New Threading.Thread(AddressOf Me.PHPUpdate)
                NewThread.Start()
            Else
                clsData.WebRunning = True
                NewServer = New MyWebServer
                NewServer.Start()

            End If
            cmbBroadcast.Text = "Stop broadcast"
        Else
            ' Both flags are cleared whatever mode was started, so either loop ends.
            clsData.PHPRunning = False
            clsData.WebRunning = False
            ' Frees the port, so that the web server can start on it again.
            If NewServer IsNot Nothing Then NewServer.Stop()
            lstLog.Items.Add("Broadcast stopped")
            cmbBroadcast.Text = "Start broadcast"
        End If
    End Sub

    Private Sub cboPHP_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPHP.SelectedIndexChanged
        ' Each index step adds 10 seconds: index 0 gives 10000 ms and index 2 gives 30000 ms.
        clsData.PHPInterval = (cboPHP.SelectedIndex + 1) * 10000
    End Sub

End Class
