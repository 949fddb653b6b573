''' <summary>
''' Turns a named color's #RRGGBB entry from the shared table into an &amp;H alpha+BGR string, or
''' returns empty if the name is not found.
''' </summary>
Module モジュール_色

    Function Color2RGB(ByVal colorname As String) As String
        Dim RGBstr As String = ""
        Dim p As Integer = colorstr.IndexOf(colorname)
        If p >= 0 Then
            RGBstr = Instr_pickup(colorstr, ",", vbCrLf, p)
            RGBstr = RGBstr.Replace("#", "")
            If RGBstr.Length = 6 Then
                ' E.g. FF8000 becomes 0080FF, giving &H000080FF when toumeido is 00.
                RGBstr = RGBstr.Substring(4, 2) & RGBstr.Substring(2, 2) & RGBstr.Substring(0, 2)
                RGBstr = "&H" & toumeido & RGBstr
            End If
        End If
        Return (RGBstr)
    End Function


End Module
