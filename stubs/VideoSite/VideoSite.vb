' Stand-in for the video site, which can't be reached here: an HTTP server on 127.0.0.1 that
' serves the videos of one folder. Each ID.flv has ID.txt beside it, the title on its first line
' and the description on the lines after it. The program names the site's host itself, so it
' reaches this server as its http_proxy, and request lines come in absolute form too.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public Class VideoSite

    ' A get_video address is served only with the token that this server's watch pages hand out.
    Public ReadOnly Token As String = Guid.NewGuid().ToString("N")
    Private ReadOnly _Folder As String
    Private ReadOnly _Listener As New TcpListener(IPAddress.Loopback, 0)

    Public Sub New(ByVal sFolder As String)
        _Folder = sFolder
        _Listener.Start()
        Dim thrServe As New Threading.Thread(AddressOf Serve)
        thrServe.IsBackground = True
        thrServe.Start()
    End Sub

    Public ReadOnly Property Port() As Integer
        Get
            Return CType(_Listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Public Shared Sub Main(ByVal args() As String)
        Dim site As New VideoSite(args(0))
        Console.WriteLine(site.Port)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Private Sub Serve()
        Do
            Threading.ThreadPool.QueueUserWorkItem(AddressOf Answer, _Listener.AcceptTcpClient())
        Loop
    End Sub

    Private Sub Answer(ByVal state As Object)
        Using client As TcpClient = state, stream As NetworkStream = client.GetStream()
            Dim reader As New StreamReader(stream, Encoding.ASCII)
            Dim requestLine As String = reader.ReadLine()
            Dim rangeStart As Long = -1
            Dim header As String = reader.ReadLine()
            Do While header <> ""
                If header.StartsWith("Range: bytes=", StringComparison.OrdinalIgnoreCase) Then
                    rangeStart = header.Substring(13).Split("-"c)(0)
                End If
                header = reader.ReadLine()
            Loop

            ' The base address turns an origin-form target into a full one and leaves an absolute one.
            Dim target As New Uri(New Uri("http://localhost/"), requestLine.Split(" "c)(1))
            Dim id As String = Path.GetFileName(If(Param(target.Query, "v"), Param(target.Query, "video_id")))
            Dim sInfo As String = Path.Combine(_Folder, id & ".txt")
            Dim sVideo As String = Path.Combine(_Folder, id & ".flv")

            If target.AbsolutePath = "/watch" AndAlso File.Exists(sInfo) Then
                Dim lines() As String = File.ReadAllLines(sInfo)
                Dim page As String = "<html><head>" & vbLf & "<title>YouTube - " & lines(0) & "</title>" & vbLf & "</head><body>" & vbLf &
                    "<span id=""vidDescRemain"">" & String.Join("<br/>", lines, 1, lines.Length - 1) & "</span>" & vbLf &
                    "<a href=""/watch_fullscreen?video_id=" & id & "&t=" & Token & "&fs=1&title"">Full screen</a>" & vbLf & "</body></html>"
                Reply(stream, "200 OK", "text/html; charset=utf-8", Encoding.UTF8.GetBytes(page), "")
            ElseIf target.AbsolutePath = "/get_video" AndAlso Param(target.Query, "t") = Token AndAlso File.Exists(sVideo) Then
                Dim bytes() As Byte = File.ReadAllBytes(sVideo)
                If rangeStart < 0 Then
                    Reply(stream, "200 OK", "video/x-flv", bytes, "")
                Else
                    Dim part(bytes.Length - rangeStart - 1) As Byte
                    Array.Copy(bytes, rangeStart, part, 0, part.Length)
                    Reply(stream, "206 Partial Content", "video/x-flv", part,
                          "Content-Range: bytes " & rangeStart & "-" & (bytes.Length - 1) & "/" & bytes.Length & vbCrLf)
                End If
            Else
                Reply(stream, "404 Not Found", "text/plain", Encoding.ASCII.GetBytes("Not found"), "")
            End If
        End Using
    End Sub

    Private Shared Function Param(ByVal sQuery As String, ByVal sName As String) As String
        For Each pair As String In sQuery.TrimStart("?"c).Split("&"c)
            If pair.StartsWith(sName & "=") Then Return Uri.UnescapeDataString(pair.Substring(sName.Length + 1))
        Next
        Return Nothing
    End Function

    Private Shared Sub Reply(ByVal stream As Stream, ByVal sStatus As String, ByVal sType As String, ByVal body() As Byte, ByVal sHeaders As String)
        Dim head As String = "HTTP/1.1 " & sStatus & vbCrLf & "Content-Type: " & sType & vbCrLf &
            "Content-Length: " & body.Length & vbCrLf & sHeaders & "Connection: close" & vbCrLf & vbCrLf
        Try
            stream.Write(Encoding.ASCII.GetBytes(head), 0, head.Length)
            stream.Write(body, 0, body.Length)
        Catch ex As IOException
            ' The client hung up, as a paused download does.
        End Try
    End Sub

End Class
