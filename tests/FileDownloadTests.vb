Imports System.Text

''' <summary>
''' Calls a constructor with the source address and the destination file, and gets a completion
''' result back from Finish, which is False when a download stops early, fails, or is missing an
''' argument.
''' </summary>
Public Class FileDownloadTests

    ''' <summary>
    ''' Writes the given bytes to a fresh temp file, so a test can begin with a destination that
    ''' already holds part of a download; an empty array gives an empty destination.
    ''' </summary>
    Private Shared Function Destination(ByVal start() As Byte) As String
        Dim sFile As String = Path.GetTempFileName()
        File.WriteAllBytes(sFile, start)
        Return sFile
    End Function

    <Fact>
    Public Sub StartAsksForTheRestOfAPartFile()
        Dim whole() As Byte = Video("short")
        ' Only the first 1200 of the 5000 bytes are on disk, so the file ends up whole only if the
        ' download asks for bytes from 1200 on and appends the site's 206 reply after them.
        Dim f As New FileDownload(VideoUrl("short"), Destination(whole.Take(1200).ToArray()))
        Assert.True(Finish(f))
        Assert.Equal(whole, File.ReadAllBytes(f.DestinationFile))
    End Sub

    <Fact>
    Public Sub AbortEndsTheDownloadAndStartContinuesIt()
        Dim whole() As Byte = Video("long")
        Dim f As New FileDownload(VideoUrl("long"), Destination({}))
        ' Aborts at the first progress report above zero, so the 3 MB video is only partly written
        ' when DownloadCompleted reports False.
        Dim stopOnce As FileDownload.ProgressEventHandler = Sub(iProgress)
                                                               If iProgress > 0 Then f.Abort()
                                                           End Sub
        AddHandler f.Progress, stopOnce
        Assert.False(Finish(f))
        ' Removing the handler keeps the second Start from being aborted as well.
        RemoveHandler f.Progress, stopOnce
        ' The part file's length after the abort must be at least one byte and short of the whole
        ' video.
        Dim stopped As Long = New FileInfo(f.DestinationFile).Length
        Assert.InRange(stopped, 1, whole.Length - 1)

        ' Pause = False clears a pause and does not stop the download.
        AddHandler f.Progress, Sub(iProgress) f.Pause = False
        ' The second Start goes on from the part file's length, and the result must match the
        ' whole video byte for byte.
        Assert.True(Finish(f))
        Assert.Equal(whole, File.ReadAllBytes(f.DestinationFile))
    End Sub

    <Fact>
    Public Sub AServerThatIgnoresTheRangeWritesNothingAndFails()
        ' Every request gets all 3000 bytes with no Content-Range, as if the Range header were
        ' ignored.
        Using server As New TestServer(Sub(context) TestServer.Send(context, Bytes(3000)))
            Dim f As New FileDownload(server.Url & "clip.flv", Destination(Bytes(1000)))
            Assert.False(Finish(f))
            ' The 1000 bytes already on disk are unchanged, so the full body was not appended
            ' after them.
            Assert.Equal(Bytes(1000), File.ReadAllBytes(f.DestinationFile))
        End Using
    End Sub

    <Fact>
    Public Sub AChunkedResponseWithoutSizeIsDownloadedWhole()
        Using server As New TestServer(Sub(context)
                                           ' Chunked sending leaves out Content-Length, so the
                                           ' response carries no size.
                                           context.Response.SendChunked = True
                                           context.Response.OutputStream.Write(Bytes(3000), 0, 3000)
                                       End Sub)
            ' A missing size reads as 0, yet the download below still completes with all 3000
            ' bytes.
            Assert.Equal(0L, FileDownload.GetFileSize(server.Url & "clip.flv"))
            Dim f As New FileDownload(server.Url & "clip.flv", Destination({}))
            Assert.True(Finish(f))
            Assert.Equal(Bytes(3000), File.ReadAllBytes(f.DestinationFile))
        End Using
    End Sub

    <Fact>
    Public Sub CredentialsAnswerBasicAuthentication()
        ' The Authorization value that Basic authentication builds from the user name and password
        ' passed to the constructor below.
        Dim expected As String = "Basic " & Convert.ToBase64String(Encoding.ASCII.GetBytes("viewer:secret"))
        Using server As New TestServer(Sub(context)
                                           If context.Request.Headers("Authorization") = expected Then
                                               TestServer.Send(context, Bytes(3000))
                                           Else
                                               ' A 401 with a Basic challenge leads the client to
                                               ' send the credentials again, and only that retry
                                               ' gets the body.
                                               context.Response.StatusCode = 401
                                               context.Response.AddHeader("WWW-Authenticate", "Basic realm=""videos""")
                                           End If
                                       End Sub)
            Dim sFile As String = Destination({})
            Dim f As New FileDownload(server.Url & "clip.flv", sFile, "viewer", "secret")
            Assert.True(Finish(f))
            Assert.Equal(Bytes(3000), File.ReadAllBytes(sFile))
        End Using
    End Sub

    <Theory>
    <InlineData("attachment;filename=clip.flv", "clip.flv")>
    <InlineData("attachment;filename=""clip.flv""", "clip.flv")>
    <InlineData("attachment;filename=C:\videos\clip.flv", "clip.flv")>
    <InlineData("attachment;filename=videos/..", "movie.flv")>
    <InlineData("", "movie.flv")>
    Public Sub GetFilenameKeepsABareName(ByVal disposition As String, ByVal expected As String)
        Using server As New TestServer(Sub(context)
                                           If disposition <> "" Then context.Response.AddHeader("Content-Disposition", disposition)
                                       End Sub)
            ' With no usable Content-Disposition name, the last path segment is expected, and the
            ' trailing "?" leaves only an empty query.
            Assert.Equal(expected, FileDownload.GetFilename(server.Url & "files/movie.flv?"))
        End Using
    End Sub

    ' Each call closes its response: more calls than the two connections allowed to one server.
    <Fact>
    Public Sub GetFilenameAnswersRepeatedCalls()
        Using server As New TestServer(Sub(context)
                                       End Sub)
            ' A third call can only complete if the responses to the first two were closed.
            For i As Integer = 1 To 3
                Assert.Equal("movie.flv", FileDownload.GetFilename(server.Url & "movie.flv"))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub GetFilenameGivesATempFileWhenTheRequestFails()
        ' Nothing listens on port 1 of the loopback, so the request fails and the name returned is
        ' a temp file that already exists.
        Dim sName As String = FileDownload.GetFilename("http://127.0.0.1:1/movie.flv")
        Assert.StartsWith(Path.GetTempPath(), sName)
        Assert.True(File.Exists(sName))
    End Sub

    <Theory>
    <InlineData(True, False)>
    <InlineData(False, True)>
    Public Sub StartWithoutSourceOrDestinationMakesNoRequest(ByVal withSource As Boolean, ByVal withDestination As Boolean)
        Using server As New TestServer(Sub(context)
                                       End Sub)
            ' One of the two arguments is empty, depending on the case.
            Dim f As New FileDownload(If(withSource, server.Url & "clip.flv", ""), If(withDestination, Path.GetTempFileName(), ""))
            Assert.False(Finish(f))
            ' A request count of zero shows the empty argument was caught before any connection
            ' was made.
            Assert.Equal(0, server.Requests)
        End Using
    End Sub

End Class
