Imports System.IO

Public Class frmMain

    WithEvents f As New FileDownload

    Private intProgress As Integer
    Private strStatus As String
    Private strSaveFile As String

    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click

        strStatus = ""

        'Let's check they entered a request first
        If Trim(txtURL.Text) = "" Then
            MessageBox.Show("Please Copy / Paste video URL from youtube for downloading, For Example  http://www.youtube.com/watch?v=QtK-xbz3i-8&feature=dir")
            Exit Sub
        End If

        Dim strFilename As String
        Dim YTInfo As Youtube.FileInfo
        Dim YT As New Youtube


        'Use a time-based file name for the temporary download...
        strFilename = Replace(Now.ToOADate, ".", "")


        If sdlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            strSaveFile = sdlg.FileName
            Application.DoEvents()

            Dim p As New Process
            Dim psi As New ProcessStartInfo("http://www.jalrevio.com/youtubedownloader.php")
            p.StartInfo = psi
            p.Start()


            strStatus = "Getting YouTube information..."

            Application.DoEvents()

            YTInfo = YT.FindFlv(txtURL.Text)

            lblDesc.Text = YTInfo.Description
            lblFile.Text = YTInfo.Title
            lblSize.Text = SetBytes(FileDownload.GetFileSize(YTInfo.Url))
            strStatus = "Preparing Download!"

            If Not System.IO.Directory.Exists(Application.StartupPath & "\temp") Then
                System.IO.Directory.CreateDirectory(Application.StartupPath & "\temp")
            End If

            f.SourceUrl = YTInfo.Url
            f.DestinationFile = Application.StartupPath & "\temp\" & strFilename & ".flv"
            f.Start()

            strStatus = "Downloading FLV..."
        End If
    End Sub

    Private Sub f_DownloadCompleted(ByVal bSuccess As Boolean) _
                                    Handles f.DownloadCompleted


        Application.DoEvents()
        ' A failed download leaves nothing to convert.
        If Not bSuccess Then
            strStatus = "Download failed!"
            Exit Sub
        End If
        strStatus = "Converting to MPEG!"

        Dim p As New Process

        Dim strinfo As String
        Dim strquote As String = Chr(34)
        ' Paths are quoted so spaces survive. The dialog's DefaultExt is avi, so the .avi suffix
        ' at the end of the name is swapped for .mpeg to match the encoder output.
        strinfo = "-i " & strquote & f.DestinationFile & strquote & " -ac 2 -ab 128 -acodec mp3 -b 500 " & strquote & System.Text.RegularExpressions.Regex.Replace(strSaveFile, "\.avi$", ".mpeg") & strquote


        p.StartInfo.FileName = Application.StartupPath & "\ffmpeg.exe"
        p.StartInfo.Arguments = strinfo
        ' CreateNoWindow only takes effect when UseShellExecute is False.
        p.StartInfo.UseShellExecute = False
        p.StartInfo.CreateNoWindow = True

        ' Exited is raised only when EnableRaisingEvents is True, and it fires on a worker thread,
        ' so status goes through strStatus instead of the label. Both are set before Start, so a
        ' quick exit is not missed.
        p.EnableRaisingEvents = True
        AddHandler p.Exited, AddressOf FinishedVideoConvertion

        p.Start()

    End Sub

    Public Sub FinishedVideoConvertion(ByVal sender As Object, ByVal e As System.EventArgs)
        strStatus = "Done"
        ' The temporary FLV is deleted only after the encoder has exited, because the encoder
        ' reads it.
        Kill(f.DestinationFile)
        MessageBox.Show("Your download completed.", "Download completed.", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub f_Progress(ByVal iProgress As Integer) _
        Handles f.Progress
        intProgress = iProgress
        UpdateProgress()
    End Sub

    Public Sub UpdateProgress()
        ' Progress may arrive off the UI thread, so Invoke reruns this method on it.
        ' ProgressBar.Value throws outside 0 to 100.
        If InvokeRequired Then
            Invoke(New MethodInvoker(AddressOf UpdateProgress))
        Else
            ProgressBar1.Value = intProgress
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Background handlers only write strStatus, and this timer copies it to the label once a
        ' second.
        lblStatus.Text = strStatus
    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub
End Class
