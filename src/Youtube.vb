' Downloads a watch page and pulls a video address, title and description out of its HTML with
' regular expressions, returning them as one FileInfo.
Imports System.Net
Imports System.Text.RegularExpressions
Public Class Youtube

    Structure FileInfo
        Public Url As String
        Public Title As String
        Public Description As String
    End Structure

    Public Function FindFlv(ByVal strUrl As String) As FileInfo
        Dim file As New FileInfo

        Try
            Dim client As New WebClient
            Dim quote As String = Chr(34)
            Dim strPage As String
            strPage = client.DownloadString(strUrl)
            ' Because .* is greedy and stops at line breaks, this takes the text from after
            ' "watch_fullscreen" up to the last "title" on that line.
            Dim _token As String = (Regex.Match(strPage, ("\b(?<=watch_fullscreen).*\b(?<=title)")).ToString)
            ' Dropping the leading "?" lets the token join the "get_video?" query string.
            file.Url = "http://www.youtube.com/get_video?" & _token.Replace("?video_id=", "video_id=")
            ' The "youtube - " prefix is removed whatever its casing on the page; the title keeps
            ' its own.
            file.Title = Regex.Replace(Regex.Match(strPage, "(?<=<(title)>).*(?=<\/\1>)").ToString, "youtube - ", "", RegexOptions.IgnoreCase)
            file.Description = (Regex.Match(strPage, "(?<=span\sid=" & quote & "vidDescRemain" & quote & ">).*\b(?<=/span)\b").ToString.Replace("</span", "").Replace("<br/>", Chr(13) & Chr(10)).Replace("<br>", Chr(13) & Chr(10)))
            Return file
        Catch ex As Exception
            ' For a Structure, Nothing yields a FileInfo whose three fields are all Nothing.
            MsgBox(ex.ToString)
            Return Nothing
        End Try
    End Function

End Class
