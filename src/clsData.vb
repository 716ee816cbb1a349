' Keeps shared race state (session details plus an array of standings rows) in clsData and serves
' it as plain text over a minimal HTTP server. CreateTiming flattens that state into one string,
' with fields separated by ";" and records ended by "#!#". MyWebServer.Start opens a TCP listener
' on the port typed into the form and starts a background thread running StartListen. That thread
' handles one connection at a time and answers every GET with the current timing text. Stop makes
' the blocking accept fail, which ends the loop.
Imports System.Threading
Imports System.Net.Sockets
Imports System.Text

Public Class clsData
    Public Structure Listagem
        Dim PlayerName As String
        Dim Initials As String
        Dim CarNo As Integer
        Dim IDX As Integer
        Dim Difference As String
        Dim LastLap As String
        Dim BestLap As String
        Dim Car As String
        Dim iRating As Integer
        Dim LapsBehind As Integer
        Dim Incidents As Integer
        Dim LicenseColor As String
        Dim InTrack As Boolean
    End Structure

    Public Structure Sess
        Dim SessionType As String
        Dim LapsRemaining As String
        Dim LapsTotal As String
        Dim Track As String
        Dim Fastest As String
    End Structure

    Public Shared Sessao As Sess
    Public Shared Posicoes() As Listagem
    Public Shared Active As Boolean
    Public Shared ThreadRunning As Boolean
    Public Shared PHPRunning As Boolean
    Public Shared WebRunning As Boolean
    Public Shared PHPInterval As Integer
    Public Shared Counter As Integer
    Public Shared Requests As Integer
    Public Shared PHPTimeouts As Integer
    Public Shared PHPBroadcasts As Integer


    Public Shared Function CreateTiming() As String
        CreateTiming = ""
        ' Processar replaces the shared array while it rebuilds the standings, so the rows are
        ' read from the array as it stands now.
        Dim Posicoes() As Listagem = clsData.Posicoes

        ' The first record is always the session header: type, laps remaining, total laps, track
        ' and fastest lap.
        CreateTiming = Sessao.SessionType & ";" & Sessao.LapsRemaining & ";" & Sessao.LapsTotal & ";" & Sessao.Track & ";" & Sessao.Fastest & "#!#"

        With frmMain
            ' Index 0 is never read, so rows sit at 1 to UBound. An array with only element 0
            ' yields "NULL" with no header at all. With UBound 3, rows 1, 2 and 3 are appended in
            ' order.
            If UBound(Posicoes) <> 0 Then
                For i = 1 To UBound(Posicoes)
                    ' Integers and the InTrack Boolean are turned into text by concatenation, so
                    ' InTrack appears as "True" or "False".
                    CreateTiming = CreateTiming & Posicoes(i).CarNo & ";" & Posicoes(i).PlayerName & ";" & Posicoes(i).Difference & ";" & Posicoes(i).LastLap & ";" & Posicoes(i).BestLap & ";" & Posicoes(i).iRating & ";" & Posicoes(i).LicenseColor & ";" & Posicoes(i).Car & ";" & Posicoes(i).InTrack & "#!#"
                Next
            Else
                CreateTiming = "NULL"
            End If
        End With
    End Function

End Class

Friend Class MyWebServer
    Private myListener As TcpListener
    Private port As Integer

    Public Sub Start()
        port = frmMain.txtPort.Text
        ' This constructor listens on all local interfaces. The port text is converted implicitly,
        ' so non-numeric input throws here.
        myListener = New TcpListener(port)
        myListener.Start()
        frmMain.lstLog.Items.Add("Started webserver on port " & port)
        clsData.Requests = 0
        ' StartListen checks clsData.WebRunning before its first accept, so the caller must set it
        ' to True beforehand or the thread exits at once.
        Dim th As New Threading.Thread(AddressOf Me.StartListen)
        th.Start()
    End Sub

    Public Sub [Stop]()
        myListener.Stop()
    End Sub


    ' This formats the HTTP response...
    Public Sub SendHeader(ByVal sHttpVersion As String, ByVal sMIMEHeader As String, ByVal iTotBytes As Integer, ByVal sStatusCode As String, ByVal mySocket As Socket)
        Dim sBuffer As String = ""
        ' if Mime type is not provided set default to text/html
        If sMIMEHeader.Length = 0 Then
            sMIMEHeader = "text/html" ' Default Mime Type is text/html
        End If
        ' No separator is added, so sStatusCode must carry its own leading space, as " 200 OK"
        ' does.
        sBuffer = sBuffer & sHttpVersion & sStatusCode & vbCrLf
        sBuffer = sBuffer & "Server: LiveTiming" & vbCrLf
        sBuffer = sBuffer & "Content-Type: " & sMIMEHeader & vbCrLf
        sBuffer = sBuffer & "Access-Control-Allow-Origin: *" & vbCrLf
        sBuffer = sBuffer & "Accept-Ranges: bytes" & vbCrLf
        ' The blank line ends the headers, and iTotBytes must equal the body's byte count.
        sBuffer = sBuffer & "Content-Length: " & iTotBytes & vbCrLf & vbCrLf
        Dim bSendData As Byte() = Encoding.ASCII.GetBytes(sBuffer)
        SendToBrowser(bSendData, mySocket)
    End Sub

    ' This sends the response back to the browser

    Public Sub SendToBrowser(ByVal sData As String, ByVal mySocket As Socket)
        SendToBrowser(Encoding.ASCII.GetBytes(sData), mySocket)
    End Sub


    Public Sub SendToBrowser(ByVal bSendData As Byte(), ByVal mySocket As Socket)
        Try
            ' Send failures are swallowed so that a client that dropped early cannot end the
            ' listening loop.
            If mySocket.Connected Then
                mySocket.Send(bSendData, bSendData.Length, SocketFlags.None)
            End If
        Catch e As Exception
        End Try
    End Sub

    Public Sub StartListen()
        While clsData.WebRunning
            ' AcceptSocket blocks until a connection arrives, or until Stop ends the wait.
            Dim mySocket As Socket
            Try
                mySocket = myListener.AcceptSocket
            Catch ex As SocketException
                ' Stop interrupts the blocking accept with a SocketException, and that is the only
                ' way out other than WebRunning turning False.
                Exit While
            End Try
            If mySocket.Connected Then
                Dim bReceive As Byte() = New Byte(1023) {}
                Try
                    mySocket.Receive(bReceive, bReceive.Length, SocketFlags.None)
                Catch ex As SocketException
                    ' A client that reset the connection leaves the buffer empty, so it is closed
                    ' below without a reply.
                End Try
                Dim sBuffer As String = Encoding.ASCII.GetString(bReceive)
                ' Only the first three bytes are checked, so every GET path gets the same timing
                ' text.
                If sBuffer.Substring(0, 3) <> "GET" Then
                    mySocket.Close()
                    Continue While
                End If
                Dim LiveTimingData As String
                Dim bSendData As Byte()
                LiveTimingData = clsData.CreateTiming()
                ' ASCII uses one byte per character, so Content-Length matches the body; non-ASCII
                ' names are sent as "?".
                bSendData = Encoding.ASCII.GetBytes(LiveTimingData)


                ' The header and the body go out as two separate sends on the same socket.
                SendHeader("HTTP/1.1", "", bSendData.Length, " 200 OK", mySocket)
                SendToBrowser(bSendData, mySocket)
                clsData.Requests = clsData.Requests + 1
            End If
            ' Every connection is closed after a single response, with no keep-alive.
            mySocket.Close()
        End While
    End Sub

End Class
