' Stand-in for the racing sim and its telemetry DLL (iRacingTelem), which can't be had here.
' The sim's state is a plain text file named by the environment variable SIM_DATA: the sim runs
' while that file exists, and every AppGetSimData reads it afresh. One record a line, fields split
' by ";", numbers with "." whatever the culture; other lines are ignored:
'   session;type;state
'   track;name
'   laps;curSession;lapsTotal;lapsComplete            (before the position lines of that session)
'   driver;carIdx;carNum;userName;initials;iRating;licColor;carPath;onTrack
'   position;slot;carIdx;resTime;resLap;fastTime;lastTime;incidents
' Position slots not listed hold carIdx -1; a time below 0 means none.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices

Namespace iRacingTelem

    ''' <summary>
    ''' Serves sim telemetry from the text file named by SIM_DATA. Once sampling is enabled,
    ''' AppWaitForNewSample hands out the requested data types in turn for as long as that file
    ''' exists. AppGetSimData then parses the whole file, fills the structure for the asked type and
    ''' marshals it into a single unmanaged buffer; the next AppGetSimData, AppClearSample or AppEnd
    ''' call frees that buffer. AppBegin resets all state, and AppRequestDataItems keeps the first
    ''' count types. The physics-rate and overrun calls only return fixed values.
    ''' </summary>
    Public Enum eSimDataType
        kNoStateInfo
        kSessionInfo
        kDriverInfo
        kLapInfo
        kCurrentWeekendEx
    End Enum

    <StructLayout(LayoutKind.Sequential)>
    Public Structure SessionInfo
        Public sessionType As Integer
        Public sessionState As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Public Structure CurrentWeekendEx
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=64)> Public track As String
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Public Structure DriverRow
        Public carNum As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=64)> Public userName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=8)> Public initials As String
        Public iRating As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public licColor As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=64)> Public carPath As String
        <MarshalAs(UnmanagedType.I1)> Public onTrack As Boolean
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure DriverInfo
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SimApi.Slots)> Public row() As DriverRow
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure LapPosition
        Public carIdx As Integer
        Public resTime As Single
        Public resLap As Integer
        Public fastTime As Single
        Public lastTime As Single
        Public incidents As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure LapSession
        Public lapsTotal As Integer
        Public lapsComplete As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SimApi.Slots)> Public position() As LapPosition
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure LapInfo
        Public curSession As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SimApi.Sessions)> Public sessions() As LapSession
    End Structure

    Public Module SimApi
        Public Const Slots As Integer = 64
        Public Const Sessions As Integer = 8
        Private requested() As eSimDataType = {}
        Private nextItem As Integer
        Private sampling As Boolean
        Private sample As IntPtr = IntPtr.Zero

        Private Function SimFile() As String
            Return Environment.GetEnvironmentVariable("SIM_DATA")
        End Function

        Public Function AppBegin(ByVal simName As String, ByVal hWnd As IntPtr) As Boolean
            AppEnd()
            Return True
        End Function

        Public Sub AppEnd()
            sampling = False
            requested = New eSimDataType() {}
            nextItem = 0
            AppClearSample()
        End Sub

        Public Function AppCheckIfSimActiveQ() As Boolean
            Return Not String.IsNullOrEmpty(SimFile()) AndAlso File.Exists(SimFile())
        End Function

        Public Function AppRequestDataItems(ByVal count As Integer, ByVal items() As eSimDataType) As Boolean
            requested = items.Take(count).ToArray()
            Return requested.Length > 0
        End Function

        Public Function AppRequestDataAtPhysicsRate(ByVal physicsRate As Boolean) As Boolean
            Return True
        End Function

        Public Function AppEnableSampling(ByVal enable As Boolean) As Boolean
            sampling = enable
            Return True
        End Function

        ' Hands out the requested data types in turn; with nothing to hand out it waits the timeout.
        Public Function AppWaitForNewSample(ByRef stateSampled As eSimDataType, ByVal timeOutMs As Integer) As Boolean
            If Not sampling OrElse requested.Length = 0 OrElse Not AppCheckIfSimActiveQ() Then
                stateSampled = eSimDataType.kNoStateInfo
                Threading.Thread.Sleep(timeOutMs)
                Return False
            End If
            stateSampled = requested(nextItem Mod requested.Length)
            nextItem += 1
            Return True
        End Function

        Public Sub AppClearSample()
            If sample <> IntPtr.Zero Then Marshal.FreeHGlobal(sample)
            sample = IntPtr.Zero
        End Sub

        ' The file is read on demand, so no sample is ever overrun.
        Public Function AppCheckIfSimDataOverrunQ() As Boolean
            Return False
        End Function

        Public Sub AppClearSimDataOverrun()
        End Sub

        ' Returns unmanaged memory holding the structure of that type, valid until the next call.
        Public Function AppGetSimData(ByVal type As eSimDataType) As IntPtr
            AppClearSample()
            If Not AppCheckIfSimActiveQ() Then Return IntPtr.Zero
            Dim data As Object = ReadSim(type)
            If data Is Nothing Then Return IntPtr.Zero
            sample = Marshal.AllocHGlobal(Marshal.SizeOf(data))
            Marshal.StructureToPtr(data, sample, False)
            Return sample
        End Function

        Private Function ReadSim(ByVal type As eSimDataType) As Object
            Dim si As New SessionInfo
            Dim ce As New CurrentWeekendEx With {.track = ""}
            Dim di As New DriverInfo With {.row = New DriverRow(Slots - 1) {}}
            Dim li As New LapInfo With {.curSession = -1, .sessions = New LapSession(Sessions - 1) {}}
            For s As Integer = 0 To Sessions - 1
                li.sessions(s).position = Enumerable.Repeat(New LapPosition With {.carIdx = -1}, Slots).ToArray()
            Next
            For Each line As String In File.ReadAllLines(SimFile())
                Dim f() As String = line.Split(";"c)
                Select Case f(0).Trim()
                    Case "session"
                        si.sessionType = Whole(f(1))
                        si.sessionState = Whole(f(2))
                    Case "track"
                        ce.track = f(1)
                    Case "laps"
                        li.curSession = Whole(f(1))
                        li.sessions(li.curSession).lapsTotal = Whole(f(2))
                        li.sessions(li.curSession).lapsComplete = Whole(f(3))
                    Case "driver"
                        di.row(Whole(f(1))) = New DriverRow With {.carNum = Whole(f(2)), .userName = f(3), .initials = f(4),
                            .iRating = Whole(f(5)), .licColor = f(6), .carPath = f(7), .onTrack = Whole(f(8)) <> 0}
                    Case "position"
                        li.sessions(li.curSession).position(Whole(f(1))) = New LapPosition With {.carIdx = Whole(f(2)),
                            .resTime = Number(f(3)), .resLap = Whole(f(4)), .fastTime = Number(f(5)),
                            .lastTime = Number(f(6)), .incidents = Whole(f(7))}
                End Select
            Next
            Select Case type
                Case eSimDataType.kSessionInfo : Return si
                Case eSimDataType.kCurrentWeekendEx : Return ce
                Case eSimDataType.kDriverInfo : Return di
                Case eSimDataType.kLapInfo : Return li
            End Select
            Return Nothing
        End Function

        Private Function Whole(ByVal text As String) As Integer
            Return Integer.Parse(text.Trim(), CultureInfo.InvariantCulture)
        End Function

        Private Function Number(ByVal text As String) As Single
            Return Single.Parse(text.Trim(), CultureInfo.InvariantCulture)
        End Function
    End Module

End Namespace
