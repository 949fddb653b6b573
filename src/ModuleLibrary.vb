''' <summary>
''' Shared helpers for converting times, extracting substrings, counting matches, tidying text and
''' making names usable as file names. Times pass between DateTime and Integer Unix seconds, and
''' F_str2time adds a nine-hour offset to raw second counts. Instr_pickup is the common extractor
''' used here for file names and elsewhere for color lookup.
''' </summary>
Module モジュール_ライブラリ

    Function F_str2time(ByVal s As String) As DateTime
        Dim T As DateTime
        '既定値(32400秒は日本時間の9時間差)
        T = unix2time(32400)
        ''japantime文字列か・・・・？？
        If s.IndexOf("/") > 0 Or s.IndexOf(":") > 0 Then
            Try
                T = CDate(s)
            Catch e As Exception
                '何もしない
            End Try
        ElseIf s.Length = 14 Then
            '====14桁の日時文字列=====
            Dim td1 As String = ""
            td1 = td1 & s.Substring(0, 4) & "/"                     '年月日
            td1 = td1 & s.Substring(4, 2) & "/"
            td1 = td1 & s.Substring(6, 2) & " "
            td1 = td1 & s.Substring(8, 2) & ":"                    '時分秒にする
            td1 = td1 & s.Substring(10, 2) & ":"
            td1 = td1 & s.Substring(12, 2)
            Try
                T = CDate(td1)
            Catch e As Exception
                '何もしない
            End Try
        ElseIf s.Length > 0 Then
            ' E.g. 0 becomes 32400, so plain seconds are read as UTC and shown nine hours later.
            T = unix2time(CInt(CDbl(s) + 32400))
        End If
        Return (T)
    End Function

    Function getRandom(ByVal a As Integer) As Integer
        'おやくそく・・・適当
        Dim i As Integer = 0
        ' Increment returns the new seed n+1, and seed-1 then reads n, so Max gives n+1. Next(a)
        ' returns a value from 0 to a-1.
        Dim r As Random = New Random(Math.Max(System.Threading.Interlocked.Increment(seed), seed - 1))
        i = r.Next(a)
        Return (i)
    End Function

    '=========================================================================
    ' ファイル名からファイル名の部分のみを切り出したものを作る 
    ' 戻り値 String 
    ' 引数 s 入力文字列(ファイル名を含む完全なパスで、フルパスでない場合は、この限りではない)
    ' 
    Function F_get_bangumimei_from_filename(ByVal s As String) As String
        Dim p1, p2 As Integer
        p2 = s.LastIndexOf("\")
        p1 = s.LastIndexOf(".")
        ' When both are found, this takes the text from the last backslash to the first dot after
        ' it, so C:\tv\a.b.ts gives a and C:\v.1\file gives empty. When only a dot is found, it
        ' takes everything before the last dot.
        If p2 > 0 And p1 > 0 Then
            F_get_bangumimei_from_filename = Instr_pickup(s, "\", ".", p2)
        ElseIf p1 > 0 Then
            F_get_bangumimei_from_filename = s.Substring(0, p1)
        Else
            F_get_bangumimei_from_filename = s
        End If
    End Function

    ''' <summary>
    ''' Val()の場合18という文字列は18だけれど、これは0xで始まる文字列を16進として10進値を返す(0x18=24)
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function h16_10(ByVal s As String) As Integer
        Dim h As Integer = 0
        s = trim8(s)
        ' Convert.ToInt32 with base 16 accepts the 0x prefix, so 0x18 gives 24, and bad hex digits
        ' give -1. Other text goes through Val, so 18abc gives 18.
        If s.IndexOf("0x") = 0 Then
            Try
                If s.Length > 0 Then
                    h = Convert.ToInt32(s, 16) ' To Integer
                Else
                    h = -1
                End If
            Catch e As Exception
                h = -1
            End Try
        Else
            h = CInt(Val(trim8(s)))
        End If
        Return (h)
    End Function


    '=========================================================================
    ' time2unix
    ' 日付を渡すと、unixのintとして返す。2038年まで使える
    Function time2unix(ByVal t As DateTime) As Integer
        Dim F_RecTime As Integer = 0
        Dim unixZERO As DateTime = #1/1/1970#
        Try
            ' DateDiff ignores time zones and returns a Long; past Integer range the assignment
            ' throws and 0 is returned.
            F_RecTime = DateDiff("s", unixZERO, t)
        Catch e As Exception
            '何もしない
        End Try
        Return (F_RecTime)
    End Function

    '=========================================================================
    ' unix2time   unixタイムをINTですることでtime変数へ代入する
    '     
    Function unix2time(ByVal u As Integer) As DateTime
        Dim unixZero As DateTime = #1/1/1970#
        Dim x As DateTime
        x = unixZero.AddSeconds(u)
        ' Rebuilding the value through short-date and long-time strings drops fractional seconds
        ' and relies on CDate reading the current culture's formats.
        Return (CDate(x.ToShortDateString & " " & x.ToLongTimeString))
    End Function


    '=========================================================================
    ' countstr 文字列が渡される文字列と一致した回数を渡す。
    ' 
    Function countstr(ByVal html As String, ByVal s As String) As Integer
        Dim c As Integer = 0
        Dim p2 As Integer = 0
        p2 = html.IndexOf(s)
        ' Matches are counted without overlap, because the next search starts after the whole
        ' match: aa in aaaa counts 2.
        Do While p2 >= 0
            c += 1
            Try
                p2 = html.IndexOf(s, p2 + s.Length)
            Catch e As Exception
                Exit Do
            End Try
        Loop
        Return (c)
    End Function

    '=========================================================================
    ' Instr_pickup 関数
    ' 文字列を調べ、ある文字列とある文字列の間の文字列を読み出す。
    ' 戻り値は文字列
    ' 引数 strdat 調べる文字列 
    '      findstr 検索したい文字列 
    '      endstr  検索したい文字列の終わりを決める文字列
    '      startpos 検索開始位置
    Function Instr_pickup(ByRef strdat As String, ByVal findstr As String, ByVal endstr As String, ByVal startpos As Integer, Optional ByVal endpos As Integer = Integer.MaxValue) As Object
        Dim pos1 As Integer
        Dim pos2 As Integer
        Dim ret As String = ""
        Try
            pos1 = strdat.IndexOf(findstr, startpos) ' pos1 から検索を開始する
            pos2 = strdat.IndexOf(endstr, pos1 + findstr.Length) ' pos1よりも後ろも検索する
            ' Returns empty unless findstr is found from startpos and endstr begins after it at or
            ' before endpos. An out-of-range startpos lands in the Catch and also gives empty.
            ' E.g. red,#FF0000 followed by CRLF, with a comma and CRLF as the delimiters, gives
            ' #FF0000.
            If pos1 >= 0 And pos2 > pos1 And pos2 <= endpos Then ' どちらも見つかった場合
                ret = strdat.Substring(pos1 + findstr.Length, pos2 - pos1 - findstr.Length)
            End If
        Catch e As Exception
            'TRY用
        End Try
        Instr_pickup = ret
    End Function

    '=========================================================================
    ' F_cut_lastyen 関数
    ' 文字列の最後の￥を切り捨てる
    ' 戻り値は文字列
    Function F_cut_lastyen(ByVal s As String) As String
        Dim buf As String
        Dim n As Integer

        n = s.Length
        If s.Length > 0 Then
            buf = s.Substring(n - 1, 1)
            ' Only one trailing backslash is removed, so a path ending in two keeps one.
            If buf = "\" Then
                Try
                    s = s.Substring(0, n - 1)
                Catch e As Exception
                    'TRY用
                End Try
            End If
        End If
        F_cut_lastyen = s
    End Function

    '=========================================================================
    ' trim8 関数
    ' 文字から不要な文字(タブ,改行,”)を除く
    ' 戻り値は文字列
    Function trim8(ByVal s As String) As String
        s = Trim(s)
        ' Tabs, CRLF pairs and double quotes are removed anywhere in the text; the second Trim
        ' clears spaces left at the ends once those are gone.
        s = s.Replace(Chr(9), "").Replace(vbCrLf, "").Replace(Chr(34), "")
        s = Trim(s)
        Return (s)
    End Function
    Function filenamefix(ByVal s As String) As String
        ' Characters that Windows forbids in file names become full-width look-alikes.
        ' filenamefix_recall maps them back, so full-width characters already in the input also
        ' come back as ASCII.
        s = s.Replace("\", "￥")
        s = s.Replace("/", "／")
        s = s.Replace(":", "：")
        s = s.Replace("*", "＊")
        s = s.Replace("?", "？")
        s = s.Replace(Chr(34), ChrW(&H201D))
        s = s.Replace("<", "＜")
        s = s.Replace(">", "＞")
        s = s.Replace("|", "｜")
        Return (s)
    End Function
    Function filenamefix_recall(ByVal s As String) As String
        s = s.Replace("￥", "\")
        s = s.Replace("／", "/")
        s = s.Replace("：", ":")
        s = s.Replace("＊", "*")
        s = s.Replace("？", "?")
        s = s.Replace(ChrW(&H201D), Chr(34))
        s = s.Replace("＜", "<")
        s = s.Replace("＞", ">")
        s = s.Replace("｜", "|")
        Return (s)
    End Function

End Module
