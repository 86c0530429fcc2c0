Imports System
Imports System.Net
Imports System.IO
Imports System.Threading
Imports System.Threading.Thread
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Text.RegularExpressions

Public Class FileDownload

    Private thrDownload As Thread

    Private _SourceUrl As String = ""
    Private _DestFile As String = ""
    Private _SourceSize As Long = 0
    Private _TargetSize As Long = 0
    Private _Buffer As Long = 1048576
    Private _SizeAcc As Long = 0
    Private _RetryCNT As Integer = 0
    Private _MaxRetry As Integer = 5
    Private _Abort As Boolean = False
    Private ReturnValue As Boolean = False
    Private _Error As Boolean = False
    Private _UserName As String = ""
    Private _Password As String = ""
    Private _Time_After As DateTime
    Private _time_before As DateTime

#Region " Events "

    Public Event DownloadCompleted(ByVal bSuccess As Boolean)   'Download Finished event
    Public Event Speed(ByVal sKb As String)                     'Download Speed Event
    Public Event Progress(ByVal iProgress As Integer)           'Overall Progress Event
    Public Event Received(ByVal iBytes As Long)                 'Overall Bytes Received Event
    Public Event Size(ByVal iBytes As Long)                     'Overall Source File Size Event

#End Region 'Events

#Region " Properties"

    Public Property UserName() As String
        Get
            Return _UserName
        End Get
        Set(ByVal Value As String)
            _UserName = Value
        End Set
    End Property

    Public Property PassWord() As String
        Get
            Return _Password
        End Get
        Set(ByVal Value As String)
            _Password = Value
        End Set
    End Property

    Public Property SourceUrl() As String
        Get
            Return _SourceUrl
        End Get
        Set(ByVal Value As String)
            _SourceUrl = Value
        End Set
    End Property

    Public Property DestinationFile() As String
        Get
            Return _DestFile
        End Get
        Set(ByVal Value As String)
            _DestFile = Value
        End Set
    End Property

    Public Property Pause() As Boolean
        Get
            Return _Abort
        End Get
        Set(ByVal Value As Boolean)
            _Abort = Value
        End Set
    End Property

#End Region 'Properties

#Region " Methods"

    Private Sub Speedtimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try

            ' Calculate Speed and Raise Event
            _Time_After = Now
            Dim Time_Difference As TimeSpan = _Time_After.Subtract(_time_before)
            ' Speed in KB per second since the last tick, e.g. 512000 bytes over 1 second gives
            ' "500 kb". Any failure in the calculation reports "0 kb" instead.
            RaiseEvent Speed(Format((_SizeAcc / 1024) / (Time_Difference.TotalSeconds), "#######0") & " kb")

        Catch ex As Exception

            RaiseEvent Speed("0 kb")

        End Try

        ' Reset Counters
        _time_before = Now
        ' Both counters are reset so each tick measures only the bytes read since the previous
        ' tick.
        _SizeAcc = 0

    End Sub

    Public Sub [Start]()

        ' Clears an earlier pause, so calling Start again reopens the file and asks the server for
        ' the bytes after its current length.
        _Abort = False
        Me.thrDownload = New Thread(AddressOf Download)
        ' A background thread does not keep the process alive once the forms have closed.
        Me.thrDownload.IsBackground = True
        Me.thrDownload.Start()

    End Sub

    Public Sub Abort()

        _Abort = True

    End Sub

    Public Sub Download()

        Dim objRequest As HttpWebRequest = Nothing
        Dim objResponse As HttpWebResponse = Nothing
        Dim objFileStream As FileStream = Nothing
        Dim objStream As Stream = Nothing
        Dim Speedtimer As System.Windows.Forms.Timer = Nothing
        ' A reused instance (the form keeps one) starts without the last run's count and result.
        _TargetSize = 0
        ReturnValue = False

        Try
            ' Nothing is downloaded without both a source and a destination, but DownloadCompleted
            ' is still raised after cleanup.
            If _SourceUrl.Length = 0 Or _DestFile.Length = 0 Then
                Exit Try
            End If

            ' Get File size
            objRequest = WebRequest.Create(_SourceUrl)
            objRequest.Timeout = 30000

            If File.Exists(_DestFile) Then
                ' Stops without downloading only when the existing file's attributes are exactly
                ' ReadOnly.
                If File.GetAttributes(_DestFile) = FileAttributes.ReadOnly Then
                    Exit Try
                End If

                Dim info As New FileInfo(_DestFile)

                If info.Length > 0 Then
                    _TargetSize = info.Length
                    ' Asks the server for bytes from the current local length onward, so the file
                    ' continues where the last run stopped.
                    objRequest.AddRange(info.Length)
                End If
            End If

            objRequest.AllowAutoRedirect = True
            objRequest.MaximumAutomaticRedirections = 3
            ' This limit is in kilobytes, so response headers are capped at 4 KB.
            objRequest.MaximumResponseHeadersLength = 4

            If _UserName.Length > 0 Then
                Dim objCRedential As New NetworkCredential(_UserName, _Password)
                objRequest.Credentials = objCRedential
            End If

            objRequest.UserAgent = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; .NET CLR 2.0.50727;)"

            objResponse = objRequest.GetResponse()

            ' When bytes are already on disk and the response has no Content-Range header, the
            ' server did not send a partial range. Nothing is written and the download reports
            ' failure.
            If objResponse.Headers.ToString.Contains("Content-Range") = False And _TargetSize <> 0 Then

                ' Wenn Server Teil anbietet wird 206 anstelle von 200 erkannt
                ReturnValue = False
                Exit Try

            End If

            Dim s() As String = objResponse.Headers.GetValues("Content-Length")
            ' When resuming, Content-Length counts only the remaining bytes, so the local length
            ' is added back. For example, 400 bytes on disk plus a Content-Length of 600 gives
            ' 1000. A response without Content-Length (chunked) leaves the size 0, unknown, so
            ' the download ends when the stream does.
            If s Is Nothing Then _SourceSize = 0 Else _SourceSize = _TargetSize + s(0)

            objStream = objResponse.GetResponseStream()

            If Not File.Exists(_DestFile) Then
                objFileStream = File.Create(_DestFile)
            Else
                objFileStream = File.Open(_DestFile, FileMode.Append, FileAccess.Write, FileShare.Write)
            End If

            ' Determine Buffer and Adjust as necessary
            Dim BufferSize As Long = _Buffer
            ' A VB array bound is the last index, so buf holds _Buffer + 1 bytes. Each read asks
            ' for at most _Buffer (1048576) bytes.
            Dim buf(_Buffer) As Byte

            Speedtimer = New System.Windows.Forms.Timer
            AddHandler Speedtimer.Tick, AddressOf Speedtimer_Tick
            Speedtimer.Interval = 1000
            _time_before = Now
            Speedtimer.Enabled = True

            Do While True
                UpdateStats()

                BufferSize = objStream.Read(buf, 0, BufferSize)
                _SizeAcc = _SizeAcc + BufferSize
                _TargetSize = _TargetSize + BufferSize

                If BufferSize > 0 Then

                    ' Read from Stream and Write to File
                    objFileStream.Write(buf, 0, BufferSize)
                    BufferSize = _Buffer
                    ' The retry count only counts empty reads in a row, so any read that returns
                    ' data resets it.
                    _RetryCNT = 0

                Else

                    ' On an empty read, the loop ends when all expected bytes have arrived.
                    ' Otherwise the read counts as a retry, and once more than _MaxRetry (5) empty
                    ' reads happen in a row, the download stops and is marked as an error.
                    If _TargetSize >= _SourceSize Then
                        Exit Do
                    ElseIf _RetryCNT > _MaxRetry Then
                        _Abort = True         'Pause Download
                        _Error = True         'Connection Error
                    End If

                    _RetryCNT = _RetryCNT + 1

                End If

                ' The flag can be set by Abort, by Pause or by the retry limit. All of these end
                ' the download with False.
                If _Abort = True Then         'Pause or Error
                    ReturnValue = False
                    Exit Try
                End If
            Loop

            ReturnValue = True

        Catch ex As Exception

            MsgBox(ex.ToString)
            _Error = True

        End Try

        ' Cleanup
        If Not Speedtimer Is Nothing Then
            Speedtimer.Enabled = False
            Speedtimer = Nothing
        End If

        If Not objFileStream Is Nothing Then
            objFileStream.Close()
            objFileStream = Nothing
        End If

        If Not objStream Is Nothing Then
            objStream.Close()
            objStream = Nothing
        End If

        If Not objResponse Is Nothing Then
            objResponse.Close()
            objResponse = Nothing
        End If

        If Not objRequest Is Nothing Then
            objRequest.Abort()
            objRequest = Nothing
        End If

        RaiseEvent Speed("0 KB")
        ' Raised after cleanup on every path, including early exits and caught exceptions.
        RaiseEvent DownloadCompleted(ReturnValue)

    End Sub

    Public Shared Function GetFileSize(ByVal sUrl As String) As Long

        Dim objRequest As HttpWebRequest = Nothing
        Dim objResponse As HttpWebResponse = Nothing

        ' Remote File Size
        objRequest = WebRequest.Create(sUrl)
        objRequest.Timeout = 30000
        objRequest.AllowAutoRedirect = True
        objRequest.MaximumAutomaticRedirections = 3
        objRequest.MaximumResponseHeadersLength = 4
        objRequest.UserAgent = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; .NET CLR 2.0.50727;)"
        objResponse = objRequest.GetResponse()
        Dim s() As String = objResponse.Headers.GetValues("Content-Length")
        objResponse.Close()

        ' Unlike GetFilename, request failures are not caught here and reach the caller. Without
        ' Content-Length (a chunked response) the size is unknown: 0.
        If s Is Nothing Then Return 0
        Return s(0)

    End Function

    Public Shared Function GetFilename(ByVal sUrl As String) As String
        Try
            Dim objRequest As HttpWebRequest = Nothing
            Dim objResponse As HttpWebResponse = Nothing

            ' Remote File Size
            objRequest = WebRequest.Create(sUrl)
            objRequest.Timeout = 30000
            objRequest.AllowAutoRedirect = True
            objRequest.MaximumAutomaticRedirections = 3
            objRequest.MaximumResponseHeadersLength = 4
            objRequest.UserAgent = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; .NET CLR 2.0.50727;)"
            objResponse = objRequest.GetResponse()

            Dim Filename As String = String.Empty
            'Content-Disposition	attachment;filename="1232060.flv"

            'Reads how the server wants the file to be called.
            Filename = GetLastPathSegment(Regex.Match(If(objResponse.Headers.Item("Content-disposition"), String.Empty), "(?<=\bfilename=""?)\b[^""]*").ToString())
            objResponse.Close()
            If Filename <> String.Empty Then
                Return Filename
            Else

                ' Falls back to the text after the last slash in the URL with question marks
                ' removed, so ".../a/b.mp4" gives "b.mp4".
                Dim intIndexOfSlash As Integer = sUrl.LastIndexOf("/") + 1

                'Some links dont include a header for filename but it has its name in the url.
                Return GetLastPathSegment(sUrl.Substring(intIndexOfSlash, (sUrl.Length - intIndexOfSlash)).Replace("?", ""))

            End If

        Catch ex As Exception

            'Return a random temp file name in that case.
            Return My.Computer.FileSystem.GetTempFileName

        End Try

    End Function

    Private Shared Function GetLastPathSegment(ByVal sName As String) As String

        ' Cutting at the last /, \ or : keeps only a bare name, so a server-supplied name cannot
        ' point into another folder or drive.
        Dim intIndex As Integer = sName.LastIndexOfAny(New Char() {"/"c, "\"c, ":"c})
        Dim sResult As String = sName.Substring(intIndex + 1)

        ' "." and ".." come back empty, so GetFilename falls back to the name in the URL.
        If sResult.Trim() = "." OrElse sResult.Trim() = ".." Then
            Return String.Empty
        End If

        Return sResult

    End Function

    Private Sub UpdateStats()

        Try

            RaiseEvent Size(_SourceSize)
            RaiseEvent Received(_TargetSize)
            ' For example, 250 of 1000 bytes gives 25; an unknown size (0) gives no progress.
            ' Errors while raising these events show a message box instead of ending the download.
            If _SourceSize > 0 Then RaiseEvent Progress((_TargetSize * 100) / _SourceSize)

        Catch ex As Exception

            MsgBox(ex.ToString)

        End Try

        Application.DoEvents()

    End Sub

#End Region  'Methods

#Region " Constructors "

    Public Sub New()
        MyBase.New()
        _SourceUrl = ""
        _DestFile = ""
        _UserName = ""
        _Password = ""
    End Sub

    Public Sub New(ByVal sUrl As String)
        MyBase.New()
        _SourceUrl = sUrl
        _DestFile = ""
        _UserName = ""
        _Password = ""
    End Sub

    Public Sub New(ByVal sUrl As String, ByVal sDestFile As String)
        MyBase.New()
        _SourceUrl = sUrl
        _DestFile = sDestFile
    End Sub

    Public Sub New(ByVal sUrl As String, ByVal sDestFile As String, ByVal sUser As String, ByVal sPassword As String)
        MyBase.New()
        _SourceUrl = sUrl
        _DestFile = sDestFile
        _UserName = sUser
        _Password = sPassword
    End Sub

#End Region 'Constructors

End Class
