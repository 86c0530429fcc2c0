''' <summary>
''' Turns a byte count into a readable size by picking the largest unit it reaches, dividing by
''' powers of 1024 and keeping two decimals, so 1572864 gives "1.50 MB".
''' </summary>
Module Module1


    Public Function SetBytes(ByVal Bytes) As String
        Dim dumStr As String

        Try
            If Bytes >= 1073741824 Then
                dumStr = Format(Bytes / 1024 / 1024 / 1024, "#0.00") & " GB" 'GB
            ElseIf Bytes >= 1048576 Then
                dumStr = Format(Bytes / 1024 / 1024, "#0.00") & " MB" 'MB
            ElseIf Bytes >= 1024 Then
                dumStr = Format(Bytes / 1024, "#0.00") & " KB" 'KB
            ElseIf Bytes < 1024 Then
                dumStr = Fix(Bytes) & " Bytes" 'bytes
            Else
                dumStr = "Unknow"
            End If
        Catch ex As Exception
            ' Input that cannot be compared or divided as a number lands here.
            dumStr = "0 Bytes"
        End Try
        Return dumStr
    End Function

End Module
