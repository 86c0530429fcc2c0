Imports System.Threading

' What the download tests share: the stand-in video site, serving two videos as the program's
' proxy, a small server of the tests' own for the headers that the site doesn't send, and a wait
' for a download's end.
Friend Module Served

    ''' <summary>
    ''' Module fields initialize in order, so Videos has made the folder before StartSite passes it
    ''' to the site.
    ''' </summary>
    Public ReadOnly Videos As String = MakeVideos()
    Public ReadOnly Site As VideoSite = StartSite()

    Private Function MakeVideos() As String
        ' A random folder name under the temp path keeps runs from sharing files.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        ' Title on the first line and description lines after it, joined by LF; DownloadTests
        ' expects the description back with CRLF between lines.
        File.WriteAllText(Path.Combine(folder, "short.txt"), "Short clip" & vbLf & "First line" & vbLf & "Second line")
        File.WriteAllText(Path.Combine(folder, "long.txt"), "Long clip" & vbLf & "Three megabytes")
        File.WriteAllBytes(Path.Combine(folder, "short.flv"), Bytes(5000))
        File.WriteAllBytes(Path.Combine(folder, "long.flv"), Bytes(3 * 1048576))
        Return folder
    End Function

    Private Function StartSite() As VideoSite
        Dim started As New VideoSite(Videos)
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & started.Port & "/", True)
        Return started
    End Function

    Public Function Bytes(ByVal count As Integer) As Byte()
        Dim result(count - 1) As Byte
        ' Seeding with the count makes the content depend only on the length, so two calls with
        ' the same count give equal arrays to compare.
        Dim random As New Random(count)
        random.NextBytes(result)
        Return result
    End Function

    Public Function Video(ByVal id As String) As Byte()
        Return File.ReadAllBytes(Path.Combine(Videos, id & ".flv"))
    End Function

    ' The get_video address that the site's watch page gives, as the form reads it.
    Public Function VideoUrl(ByVal id As String) As String
        ' Goes through the page parsing, so the address carries the token from the site's watch
        ' page; without it the site answers 404.
        Return New Youtube().FindFlv("http://www.youtube.com/watch?v=" & id).Url
    End Function

    ' Starts the download and gives what DownloadCompleted reported.
    Public Function Finish(ByVal f As FileDownload) As Boolean
        Dim result As Boolean
        ' Set by the DownloadCompleted handler, which may run on another thread.
        Dim done As New ManualResetEvent(False)
        Dim handler As FileDownload.DownloadCompletedEventHandler = Sub(bSuccess)
                                                                        result = bSuccess
                                                                        done.Set()
                                                                    End Sub
        AddHandler f.DownloadCompleted, handler
        f.Start()
        ' Waits up to 20 seconds, so a download that never reports completion fails the test
        ' instead of hanging it.
        Assert.True(done.WaitOne(20000), "DownloadCompleted was not raised")
        ' Removing the handler lets the same FileDownload go through Finish again without the old
        ' handler firing.
        RemoveHandler f.DownloadCompleted, handler
        Return result
    End Function

    ' A server on 127.0.0.1 that answers each request with the given handler and counts them.
    Public Class TestServer
        Implements IDisposable

        Public ReadOnly Url As String
        Public Requests As Integer
        Private ReadOnly _Listener As New HttpListener

        Public Sub New(ByVal answer As Action(Of HttpListenerContext))
            ' Binding to port 0 gets a free port from the system, and stopping it at once leaves
            ' that port for the HttpListener.
            Dim free As New Sockets.TcpListener(IPAddress.Loopback, 0)
            free.Start()
            Url = "http://127.0.0.1:" & CType(free.LocalEndpoint, IPEndPoint).Port & "/"
            free.Stop()
            _Listener.Prefixes.Add(Url)
            _Listener.Start()
            Dim thrServe As New Thread(Sub()
                                           Try
                                               Do
                                                   Dim context As HttpListenerContext = _Listener.GetContext()
                                                   ' Interlocked because the serving thread writes the
                                                   ' count while the test thread reads it.
                                                   Interlocked.Increment(Requests)
                                                   answer(context)
                                                   ' Closing after the handler ends each response,
                                                   ' sending an empty 200 when the handler wrote
                                                   ' nothing.
                                                   context.Response.Close()
                                               Loop
                                           Catch ex As Exception When Not _Listener.IsListening
                                               ' Dispose closed the listener.
                                           End Try
                                       End Sub)
            thrServe.IsBackground = True
            thrServe.Start()
        End Sub

        Public Shared Sub Send(ByVal context As HttpListenerContext, ByVal body() As Byte)
            ' Setting the length before writing sends Content-Length instead of a chunked body.
            context.Response.ContentLength64 = body.Length
            context.Response.OutputStream.Write(body, 0, body.Length)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Closing the listener makes GetContext throw on the serving thread, and the filter
            ' catches it because the listener no longer listens.
            _Listener.Close()
        End Sub
    End Class

End Module
