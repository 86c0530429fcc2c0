Public Class DownloadTests

    ' The form's job: read the watch page, size the video, and download two videos in a row with
    ' the one FileDownload that it keeps.
    <Fact>
    Public Sub FormDownloadsTwoVideosInARow()
        Dim info As Youtube.FileInfo = New Youtube().FindFlv("http://www.youtube.com/watch?v=short")
        Assert.Equal("Short clip", info.Title)
        Assert.Equal("First line" & vbCrLf & "Second line", info.Description)
        Assert.StartsWith("http://www.youtube.com/get_video?video_id=short&t=" & Site.Token, info.Url)

        Dim f As New FileDownload
        For Each id As String In {"short", "long"}
            f.SourceUrl = VideoUrl(id)
            f.DestinationFile = Path.GetTempFileName()
            File.Delete(f.DestinationFile)
            Assert.Equal(Video(id).Length, FileDownload.GetFileSize(f.SourceUrl))
            Assert.True(Finish(f))
            Assert.Equal(Video(id), File.ReadAllBytes(f.DestinationFile))
        Next
    End Sub

End Class
