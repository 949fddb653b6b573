''' <summary>
''' Keeps an in-memory log, newest timestamped line first, cut to its first 20000 characters.
''' </summary>
Module モジュール_ログ

    Public log1 As String = ""
    Public log1_dummy As String = ""
    Sub log1write(ByVal s As String)
        log1 = Now() & "  " & s & vbCrLf & log1
        If log1.Length > 20000 Then
            log1 = log1.Substring(0, 20000)
        End If
    End Sub

End Module
