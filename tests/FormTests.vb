''' <summary>
''' Checks the main form: it loads a 16-pixel icon, a failed download sets its status text, and
''' SetBytes names a unit by powers of 1024 with two decimals above plain bytes.
''' </summary>
Public Class FormTests

    <Fact>
    Public Sub MainFormStartsWithItsIcon()
        Using form As New frmMain
            Assert.Equal(16, form.Icon.Width)
        End Using
    End Sub

    ' The form's handler of DownloadCompleted(False), here with no source, converts nothing.
    <Fact>
    Public Sub AFailedDownloadIsNotConverted()
        Using form As New frmMain
            Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
            ' Reads the form's private FileDownload through reflection and runs Download directly,
            ' so the form's own handler sets the status text.
            CType(GetType(frmMain).GetProperty("f", flags).GetValue(form), FileDownload).Download()
            Assert.Equal("Download failed!", GetType(frmMain).GetField("strStatus", flags).GetValue(form))
        End Using
    End Sub

    <Theory>
    <InlineData(1023, "1023 Bytes")>
    <InlineData(1024, "1.00 KB")>
    <InlineData(1572864, "1.50 MB")>
    <InlineData(1073741824, "1.00 GB")>
    <InlineData("unknown", "0 Bytes")>
    Public Sub SetBytesNamesTheUnit(ByVal bytes As Object, ByVal expected As String)
        ' For example, 1572864 is 1.5 × 1048576 and gives "1.50 MB", while a value that isn't a
        ' number gives "0 Bytes".
        Assert.Equal(expected, SetBytes(bytes))
    End Sub

End Class
