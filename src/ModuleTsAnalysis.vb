''' <summary>
''' Reads an MPEG transport stream file in 188-byte packets to find the broadcast service ID and the
''' recording's start and end times, using PAT, EIT and TOT sections found at fixed PIDs.
''' F_ts2sid_all scans forward from the start for PAT program numbers and the earliest TOT time. It
''' pulls that time back by the PCR span before it, then steps backward from the end for the last
''' TOT as the end time. F_ts2sid_all2 instead starts at the middle of the file and returns the EIT
''' event whose start and duration enclose the first TOT it meets. Both fill a ts_structure, log
''' through log1write and convert times with time2unix; the file must be packet aligned, since each
''' packet read is checked for the 0x47 sync byte.
''' </summary>
Module モジュール_ts解析

    ''' <summary>
    ''' tsファイルから得られる情報をまとめたもの
    ''' </summary>
    Structure ts_structure
        ''' <summary>録画時のサービスID(PAT上の最小値)</summary>
        Dim sid As Integer
        ''' <summary>
        ''' In F_ts2sid_all, every distinct nonzero program number from the PAT, joined with colons
        ''' in the order first seen, for example "1024:1025"; F_ts2sid_all2 stores only the chosen
        ''' service ID as text.
        ''' </summary>
        Dim sid_str As String
        ''' <summary>
        ''' Set to 2 when sid_str holds more than one ID and to 1 otherwise, so it marks single
        ''' versus multiple rather than giving an exact count.
        ''' </summary>
        Dim sid_count As Integer
        Public start_time As Date
        ''' <summary>
        ''' F_ts2sid_all stores time2unix minus 32400 seconds here and in end_utime, while
        ''' F_ts2sid_all2 stores the plain time2unix value.
        ''' </summary>
        Public start_utime As Integer
        Public end_time As Date
        Public end_utime As Integer
        ''' <summary>
        ''' F_ts2sid_all2 copies its failure code here; F_ts2sid_all logs its failure code and
        ''' returns with only sid set to 0, so on success this is 0.
        ''' </summary>
        Public err As Integer
        Public errstr As String
    End Structure

    ''' <summary>
    ''' ファイルの先頭/末尾からサービスIDとTOTの録画日時を取得する
    ''' </summary>
    ''' <param name="fullpathfilename">解析するtsファイルのフルパス名</param>
    Public Function F_ts2sid_all(ByVal fullpathfilename As String) As ts_structure

        ' Scan limit in packets for each direction: 300000 × 188 bytes is 56,400,000 bytes from
        ' the start and at most as much from the end.
        Const n As Integer = 300000
        Dim rtn As ts_structure = Nothing
        Dim sid_pat As Integer
        Dim split_count As Integer
        Dim x_dt_start, x_dt_end As Date
        ' Earliest TOT time seen by the head scan; starting at 2037/12/31 makes the first TOT
        ' always earlier, and the final value becomes the returned start time.
        Dim x_dt_default As Date
        Dim x_sec As Integer
        Dim i As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim i3 As Integer
        Dim pid As Integer
        Dim pid_str As String
        Dim tmp_str As String
        Dim ts() As Byte
        Dim str1 As String
        ' PCR bases are 33-bit counts of a 90 kHz clock; pcr_start and pcr_end start at -1 to mean
        ' none seen yet.
        Dim pcr_units As Long
        Dim pcr_start As Long
        Dim pcr_end As Long
        Dim sid_min As Integer
        Dim sid_min2 As Integer
        Dim tzero As Date
        ' TOT search state: 0 means no TOT yet, 1 means one TOT taken, 99 means a second TOT
        ' confirmed it within 60 seconds; the tail scan resets it to 0 and reuses it.
        Dim offset_utime As Integer
        Dim sid_str As String
        Dim sid_sep As String
        Dim fs As System.IO.FileStream
        Dim secunit As Integer
        Dim flag_error As Integer
        Dim flag_errstr As String
        Dim packet_kind As Integer
        Dim endian_flag As Integer
        Dim flag_payload As Integer
        Dim flag_adaptation_field As Integer

        Try
            secunit = -1
            ' 1858/11/17 is day zero of the Modified Julian Date used by TOT and EIT, so adding
            ' the 16-bit day count gives the calendar date.
            tzero = CDate("1858/11/17")

            fs = New System.IO.FileStream(fullpathfilename, IO.FileMode.Open, IO.FileAccess.Read)
            ReDim ts(187)

            'TOT基点、サービスID、解析処理数の初期化
            sid_sep = ""
            sid_str = ""
            sid_min2 = 0
            offset_utime = 0
            x_dt_default = CDate("2037/12/31")
            sid_min = 0
            split_count = 0
            flag_error = 0
            flag_errstr = ""
            pcr_start = -1
            pcr_end = -1
            i = 0

            '先頭からパケットの解析を行う
            Do
                'パケットを読み込む
                Try
                    i1 = fs.Read(ts, 0, ts.Length)
                Catch ex As Exception
                    flag_error = 6
                    flag_errstr = ex.Message
                    Exit Do
                End Try
                'ヘッダーチェック
                packet_kind = 0
                ' Each packet must begin with the sync byte 0x47; a file not aligned to 188-byte
                ' packets stops the scan with error 1.
                If ts(0) <> Convert.ToInt32("47", 16) Then
                    flag_error = 1
                    flag_errstr = "ヘッダーエラー 0x47から始まっていません"
                    Exit Do
                End If

                'パケット解析
                x_sec = 0
                x_dt_start = CDate("1970/01/01 09:00:00")
                ' Bit 0x40 of byte 1 is the payload unit start indicator, giving 0 or 1 here.
                endian_flag = (ts(1) And Convert.ToInt32("40", 16)) / Convert.ToInt32("40", 16)
                ' The PID is the low 5 bits of byte 1 followed by byte 2; for example, bytes 0x40
                ' 0x14 give PID 0x14.
                pid = (ts(1) And Convert.ToInt32("1F", 16)) * 256 + ts(2)
                ' As two-digit hex text, PAT becomes "00", EIT "12" and TOT "14"; a PID such as
                ' 0x100 gives "100" and matches no case.
                pid_str = Convert.ToString(pid, 16).PadLeft(2, "0")
                flag_adaptation_field = (ts(3) And Convert.ToInt32("20", 16)) / Convert.ToInt32("20", 16)
                flag_payload = (ts(3) And Convert.ToInt32("10", 16)) / Convert.ToInt32("10", 16)

                'PCR
                If flag_adaptation_field = 1 And offset_utime = 0 Then
                    ' Byte 5 is the adaptation field flags byte, and 0x10 is its PCR flag.
                    If (ts(5) And Convert.ToInt32("10", 16)) <> 0 Then
                        ' The 33-bit PCR base is bytes 6 to 9 shifted left by 25, 17, 9 and 1
                        ' bits, plus the top bit of byte 10.
                        pcr_end = CLng(ts(6)) * 33554432 + ts(7) * 131072 + ts(8) * 512 + ts(9) * 2 + (ts(10) And 128) / 128
                        If pcr_start < 0 Then
                            pcr_start = pcr_end
                        End If
                    End If
                End If

                Select Case pid_str
                    Case "12"
                        packet_kind = 1
                        ' A zero pointer field followed by table ID 0x4E places service_id at
                        ' bytes 8–9; the smallest one is kept as a fallback for when the PAT gives
                        ' none.
                        If ts(4) = Convert.ToInt32("00", 16) And ts(5) = Convert.ToInt32("4e", 16) Then
                            sid_pat = ts(8) * 256 + ts(9)
                            ' The first value is taken even when it is zero; after that, only a
                            ' smaller nonzero value replaces it.
                            If sid_min2 = 0 Then
                                sid_min2 = sid_pat
                            ElseIf sid_pat > 0 And sid_pat < sid_min2 Then
                                sid_min2 = sid_pat
                            End If
                        Else
                            packet_kind = 0
                        End If

                    Case "14"
                        ' Only the first two TOTs are used; once offset_utime reaches 99, this
                        ' case does nothing.
                        If offset_utime <= 1 Then
                            '録画開始の時刻を模索する
                            '誤差60秒以内なら連続扱い
                            packet_kind = 2
                            ' Bytes 8–9 hold the MJD day count and bytes 10–12 hold BCD hour,
                            ' minute and second; reading each byte as hex text and then as a
                            ' number undoes the BCD, so 0x23 gives "23" and then 23.
                            x_sec = ts(8) * 256 + ts(9)
                            x_dt_start = DateAdd(DateInterval.Day, x_sec, tzero)
                            x_dt_start = DateAdd(DateInterval.Hour, Val(Convert.ToString(ts(10), 16)), x_dt_start)
                            x_dt_start = DateAdd(DateInterval.Minute, Val(Convert.ToString(ts(11), 16)), x_dt_start)
                            x_dt_start = DateAdd(DateInterval.Second, Val(Convert.ToString(ts(12), 16)), x_dt_start)
                            If offset_utime = 1 Then
                                Dim utime1, utime2 As Integer
                                ' Both sides drop the same 32400 seconds, so the difference is
                                ' unchanged: the second TOT must fall 0 to 60 seconds after the
                                ' first, or the file is rejected with error 2.
                                utime1 = time2unix(x_dt_start) - 32400
                                utime2 = time2unix(x_dt_default) - 32400
                                If utime1 - utime2 < 0 Or utime1 - utime2 > 60 Then
                                    flag_error = 2
                                    flag_errstr = "録画開始時刻が不正です。1=" & x_dt_default & " 2=" & x_dt_start
                                    Exit Do
                                Else
                                    offset_utime = 99
                                End If
                            End If
                            ' The first TOT always passes this test and sets offset_utime to 1; a
                            ' confirmed second TOT is never earlier than the first, so 99 is kept.
                            If x_dt_start < x_dt_default Then
                                x_dt_default = x_dt_start
                                offset_utime = offset_utime + 1
                            End If
                        End If
                    Case "00"
                        'PAT
                        If split_count <= 10 Then
                            If ts(4) = 0 And (endian_flag = 1) Then
                                packet_kind = 3
                                ' Bytes 17–18 are the program number of the second entry in the
                                ' PAT program loop, which begins at byte 13.
                                i2 = ts(17) * 256 + ts(18)
                                tmp_str = i2.ToString
                                If Val(tmp_str) > 0 Then
                                    ' Wrapping both the list and the candidate in colons makes
                                    ' only whole numbers match, so 102 is not found inside "1024";
                                    ' a duplicate is not appended but still counts toward
                                    ' split_count.
                                    If (":" & sid_str & ":").IndexOf(":" & tmp_str & ":") < 0 Then
                                        sid_str = sid_str & sid_sep & tmp_str
                                        sid_sep = ":"
                                    End If
                                    If Val(tmp_str) < sid_min Or sid_min = 0 Then
                                        sid_min = Val(tmp_str)
                                    End If
                                    split_count += 1
                                End If
                            End If
                        End If
                End Select
                If secunit >= 1 Then
                    endian_flag = 0
                    If packet_kind >= 2 Then
                        For i1 = 0 To 15
                            str1 = ""
                            For i2 = 0 To 15
                                If i1 = 11 And i2 = 12 Then
                                    endian_flag = 9
                                    Exit For
                                Else
                                    str1 = str1 & Convert.ToString(ts(i1 * 16 + i2), 16).PadLeft(2, "0") & " "
                                End If
                            Next
                            If endian_flag = 9 Then Exit For
                        Next
                    End If
                End If

                i = i + 1
                ' The head scan ends after n packets, or once a TOT has been taken and ten PAT
                ' packets have given a program number; a second TOT is checked only if it arrives
                ' before that.
                If i >= n Or (offset_utime >= 1 And split_count >= 10) Then Exit Do
            Loop

            If i >= n Then
                ' When the packet limit is hit after a TOT and the PAT gave no service ID, the EIT
                ' minimum is used and the error is cleared.
                If sid_min = 0 And sid_min2 > 0 And offset_utime >= 1 Then
                    log1write("EITからサービスIDを推測しました。sid=" & sid_min2)
                    sid_min = sid_min2
                    flag_error = 0
                    flag_errstr = ""
                Else
                    ' Error 3; the message names the TOT when none was taken and names the PAT
                    ' otherwise.
                    flag_error = 3
                    If flag_errstr.Length = 0 Then
                        If offset_utime = 0 Then flag_errstr = "必要なパケットが見つかりませんでした。(tot)" Else flag_errstr = ("必要なパケットが見つかりませんでした。(pat)")
                    End If
                End If
            End If

            ' The tail scan searches for the latest TOT starting from 1970/01/01, so the first TOT
            ' it finds is always later.
            x_dt_end = CDate("1970/01/01")
            offset_utime = 0

            '末尾からパケットの解析を行う
            i1 = 1
            ' The tail scan runs only when the head scan ended without an error.
            If flag_error = 0 Then
                x_dt_start = CDate("2037/12/31")
                ' Starting 188 bytes past the end lets each pass step back 376 bytes and read 188,
                ' a net move of one packet backward; for a 1880-byte file, reads start at 1692,
                ' then 1504, and so on.
                fs.Seek(188, System.IO.SeekOrigin.End)
                Do While i1 < n
                    Try
                        ' A seek to before the start of the file throws, and that is reported as
                        ' error 15.
                        fs.Seek(-376, System.IO.SeekOrigin.Current)
                        i2 = fs.Read(ts, 0, ts.Length)
                    Catch ex As Exception
                        flag_error = 15
                        flag_errstr = "[末尾から]" & ex.Message
                        Exit Do
                    End Try
                    'ヘッダーチェック
                    If ts(0) <> Convert.ToInt32("47", 16) Then
                        flag_error = 11
                        flag_errstr = "[末尾から]ヘッダーエラー0x47から始まっていません"
                        Exit Do
                    Else
                        'パケット解析
                        x_dt_start = CDate("1970/01/01 09:00:00")
                        pid = (ts(1) And Convert.ToInt32("1F", 16)) * 256 + ts(2)
                        pid_str = Convert.ToString(pid, 16).PadLeft(2, "0")
                        packet_kind = 0
                        Select Case pid_str
                            Case "14"
                                ' Scanning backward, the first TOT met is the latest one; it
                                ' becomes x_dt_end and sets offset_utime to 1, which ends the loop
                                ' at the check after this block.
                                If offset_utime <= 1 Then
                                    '録画開始の時刻を模索する
                                    '誤差60秒以内なら連続扱い
                                    packet_kind = 2
                                    x_sec = ts(8) * 256 + ts(9)
                                    x_dt_start = DateAdd(DateInterval.Day, x_sec, tzero)
                                    x_dt_start = DateAdd(DateInterval.Hour, Val(Convert.ToString(ts(10), 16)), x_dt_start)
                                    x_dt_start = DateAdd(DateInterval.Minute, Val(Convert.ToString(ts(11), 16)), x_dt_start)
                                    x_dt_start = DateAdd(DateInterval.Second, Val(Convert.ToString(ts(12), 16)), x_dt_start)
                                    If offset_utime = 1 Then
                                        Dim utime1, utime2 As Integer
                                        utime1 = time2unix(x_dt_start) - 32400
                                        utime2 = time2unix(x_dt_end) - 32400
                                        If utime2 - utime1 < 0 Or utime2 - utime1 > 60 Then
                                            flag_error = 12
                                            flag_errstr = "[末尾から]録画終了時刻が不正です。1=" & x_dt_end & " 2=" & x_dt_start
                                            Exit Do
                                        Else
                                            offset_utime = 99
                                        End If
                                    End If
                                    If x_dt_start > x_dt_end Then
                                        x_dt_end = x_dt_start
                                        offset_utime = offset_utime + 1
                                    End If
                                End If
                        End Select
                        If secunit >= 1 Then
                            If packet_kind = 2 Then
                                endian_flag = 0
                                For i2 = 0 To 15
                                    str1 = ""
                                    For i3 = 0 To 15
                                        If i2 = 11 And i3 = 12 Then
                                            endian_flag = 9
                                            Exit For
                                        Else
                                            str1 = str1 & Convert.ToString(ts(i2 * 16 + i3), 16).PadLeft(2, "0") & " "
                                        End If
                                    Next
                                    If endian_flag = 9 Then Exit For
                                Next
                            End If
                        End If
                    End If
                    If offset_utime > 0 Then Exit Do
                    i1 = i1 + 1
                Loop

                ' Error 14 when no TOT lies within the last n packets.
                If i1 >= n Then
                    flag_error = 14
                    If flag_errstr.Length = 0 Then
                        If offset_utime = 0 Then flag_errstr = "[末尾から]必要なパケットが見つかりませんでした。(tot)" Else flag_errstr = ("[末尾から]必要なパケットが見つかりませんでした。(pat)")
                    End If
                End If
            End If

            fs.Close()

            ' Any failure message is logged, and the returned structure has sid 0 with its times
            ' left unset.
            If flag_errstr.Length > 0 Then
                log1write("【エラー】" & flag_errstr & "(" & flag_error & ")")
                rtn.sid = 0
                Return rtn
            End If

            ' The earliest TOT is moved back by the PCR time that passed between the first PCR and
            ' the first TOT, giving the time of the first PCR.
            If pcr_start <> pcr_end Then
                pcr_units = pcr_end - pcr_start
                ' The PCR base wraps at 2^33; for example, start 8589900000 and end 100000 give
                ' 8589934592 + 100000 − 8589900000 = 134592 ticks.
                If pcr_units < 0 Then pcr_units = 8589934592 + pcr_end - pcr_start
                ' At 90000 ticks per second, rounded up: 134592 ticks gives 2 seconds and 450001
                ' gives 6.
                pcr_units = Math.Ceiling(pcr_units / 90000)
                log1write("最初のPCR出現より" + pcr_units.ToString + "秒経過しています")
                log1write("最初のTOT" & x_dt_default.ToString & "から" & pcr_units & "秒遡ります")
                x_dt_default = DateAdd(DateInterval.Second, 0 - CInt(pcr_units), x_dt_default)
            End If

            Dim ct As Date = System.IO.File.GetCreationTime(fullpathfilename)
            ' If the shifted start is exactly one second after the file's creation time, the
            ' creation time is used instead.
            If time2unix(x_dt_default) - time2unix(ct) = 1 Then
                log1write("ファイル作成日時の方が1秒早いので誤差を考え作成日時を採用します")
                x_dt_default = ct
            End If

            log1write("動画の開始日時を" + x_dt_default.ToString + "にセットしました")

            ' The end time is rounded up to the next multiple of ten seconds only when its seconds
            ' digit is 5 or more; for example, 12:34:57 becomes 12:35:00, while 12:34:53 is left
            ' as is.
            x_sec = Second(x_dt_end) Mod 10
            If x_sec >= 5 Then
                x_sec = 10 - x_sec
                x_dt_end = DateAdd(DateInterval.Second, x_sec, x_dt_end)
            End If

            ' sid_str never starts with a colon, so any colon found after position 0 means at
            ' least two distinct IDs.
            If sid_str.IndexOf(":") > 0 Then
                rtn.sid_count = 2
            Else
                rtn.sid_count = 1
            End If
            rtn.sid = sid_min
            rtn.sid_str = sid_str
            rtn.start_time = x_dt_default
            ' Both unix times subtract 32400 seconds, the same adjustment used in the TOT
            ' comparisons.
            rtn.start_utime = time2unix(x_dt_default) - 32400
            rtn.end_time = x_dt_end
            rtn.end_utime = time2unix(x_dt_end) - 32400
            rtn.err = flag_error
            rtn.errstr = flag_errstr

        Catch ex As Exception
            ' The exception is logged, and rtn is returned in whatever state it had reached.
            log1write("【エラー】例外エラーが発生しました。" + ex.Message)
        End Try
        Return rtn

    End Function

    ''' <summary>
    ''' ファイル中間からサービスIDとEITの番組日時を取得する
    ''' </summary>
    ''' <param name="fullpathfilename">解析するtsファイルのフルパス名</param>
    Public Function F_ts2sid_all2(ByVal fullpathfilename As String) As ts_structure

        Dim i As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim ts() As Byte
        Dim x_dt_start, eit_start As Date
        Dim x_sec As Integer
        Dim eit_end As Date
        Dim sid_min As Integer
        Dim sid_pat As Integer
        Dim eit_hour As Integer
        Dim sid_count As Integer
        Dim split_count As Integer
        Dim eit_minute As Integer
        Dim eit_second As Integer
        Dim flag_errstr As String
        Dim sid_sub As Integer
        Dim flag_error As Integer
        Dim tot_count As Integer
        Dim pid As Integer
        Dim pid_v As Integer
        Dim pid_str As String
        Dim tmp_str As String
        Dim rtn As ts_structure = Nothing
        Dim fi As System.IO.FileInfo
        Dim fs As System.IO.FileStream
        Dim packet_count As Long
        Dim loopcount As Integer
        Dim endian_flag As Integer
        Dim tzero As Date = CDate("1858/11/17")

        fi = New System.IO.FileInfo(fullpathfilename)
        ' Half the file length is rounded down to whole packets, so the scan starts on a packet
        ' boundary; for example, a 1,880,000-byte file starts at byte 940,000.
        packet_count = Int((fi.Length / 2) / 188)
        fs = New System.IO.FileStream(fullpathfilename, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        fs.Seek(packet_count * 188, IO.SeekOrigin.Begin)
        ReDim ts(187)

        '初期化
        flag_error = 0
        flag_errstr = ""
        tot_count = 0
        split_count = 0
        sid_count = 0
        ' A TOT time after 1980/01/01 shows that a TOT has been read; EIT matching waits for this.
        x_dt_start = CDate("1980/01/01")
        sid_min = 0
        sid_sub = 0
        eit_minute = 0
        sid_pat = 0
        loopcount = 0

        '中間から末尾方向へパケットの解析を行う
        Do
            'パケットを読み込む
            Try
                endian_flag = fs.Read(ts, 0, ts.Length)
            Catch ex As Exception
                flag_error = 6
                flag_errstr = ex.Message
                Exit Do
            End Try
            'ヘッダーチェック
            If ts(0) <> Convert.ToInt32("47", 16) Then
                flag_error = 1
                flag_errstr = "ヘッダーエラー 0x47から始まっていません"
                Exit Do
            End If

            ' sid_pat holds the PID here, not a service ID.
            sid_pat = (ts(1) And Convert.ToInt32("1F", 16)) * 256 + ts(2)
            pid_str = Convert.ToString(sid_pat, 16).PadLeft(2, "0")
            endian_flag = (ts(1) And Convert.ToInt32("40", 16)) / Convert.ToInt32("40", 16)
            Select Case pid_str
                Case "14"
                    ' Only the first TOT after the midpoint is used; it is the moment the chosen
                    ' EIT event must contain.
                    If tot_count = 0 Then
                        tot_count += 1
                        x_sec = (ts(8) * 256 + ts(9))
                        x_dt_start = DateAdd(DateInterval.Day, x_sec, tzero)
                        x_dt_start = DateAdd(DateInterval.Hour, Val(Convert.ToString(ts(10), 16)), x_dt_start)
                        x_dt_start = DateAdd(DateInterval.Minute, Val(Convert.ToString(ts(11), 16)), x_dt_start)
                        x_dt_start = DateAdd(DateInterval.Second, Val(Convert.ToString(ts(12), 16)), x_dt_start)
                    End If
                Case "00"
                    'PATの処理
                    If split_count <= 10 Then
                        If ts(4) = 0 And (endian_flag = 1) Then
                            pid = ts(17) * 256 + ts(18)
                            tmp_str = pid.ToString
                            If Val(tmp_str) > 0 Then
                                If Val(tmp_str) < sid_min Or sid_min = 0 Then
                                    sid_min = Val(tmp_str)
                                End If
                                split_count += 1
                            End If
                        End If
                    End If
                Case "12"
                    'EITの処理
                    If x_dt_start > CDate("1980/01/01") And split_count > 10 Then
                        ' Counts EIT packets seen in the matching phase: after 50, any service is
                        ' accepted, and at 80 the search fails with error 5.
                        sid_count += 1
                        If ts(4) = Convert.ToInt32("00", 16) And ts(5) = Convert.ToInt32("4e", 16) Then
                            pid = ts(1 + 7) * 256 + ts(1 + 8)
                            pid_v = 0
                            ' The service is chosen in this order: sid_sub when it equals the PAT
                            ' minimum, else sid_sub if F_sid2jkchannel returns true for it, else
                            ' sid_min if F_sid2jkchannel returns true for that; if none qualifies,
                            ' error 2 ends the search.
                            If sid_sub = sid_min Then
                                pid_v = sid_sub
                            ElseIf F_sid2jkchannel(sid_sub) Then
                                pid_v = sid_sub
                            ElseIf F_sid2jkchannel(sid_min) Then
                                pid_v = sid_min
                            Else
                                flag_error = 2
                                flag_errstr = "サービスIDが見つかりませんでした。" & sid_min.ToString & "," & sid_sub.ToString & ")"
                                Exit Do
                            End If
                            If pid = pid_v Or sid_count > 50 Then
                                ' Bytes 19–20 are the first event's event_id, bytes 21–25 its MJD
                                ' day and BCD start time, and bytes 26–28 its BCD duration.
                                pid = ts(1 + 18) * 256 + ts(1 + 19)
                                '開始時間
                                x_sec = (ts(20 + 1) * 256 + ts(20 + 2))
                                eit_start = DateAdd(DateInterval.Day, x_sec, tzero)
                                eit_start = DateAdd(DateInterval.Hour, Val(Convert.ToString(ts(22 + 1), 16)), eit_start)
                                eit_start = DateAdd(DateInterval.Minute, Val(Convert.ToString(ts(23 + 1), 16)), eit_start)
                                eit_start = DateAdd(DateInterval.Second, Val(Convert.ToString(ts(24 + 1), 16)), eit_start)
                                '録画時間
                                eit_hour = Val(Convert.ToString(ts(25 + 1), 16))
                                eit_minute = Val(Convert.ToString(ts(26 + 1), 16))
                                eit_second = Val(Convert.ToString(ts(27 + 1), 16))
                                ' End is start plus duration; for example, a 21:00:00 start with
                                ' duration bytes 0x01 0x30 0x00 ends at 22:30:00.
                                eit_end = DateAdd(DateInterval.Hour, eit_hour, eit_start)
                                eit_end = DateAdd(DateInterval.Minute, eit_minute, eit_end)
                                eit_end = DateAdd(DateInterval.Second, eit_second, eit_end)
                                ' The event is accepted only when the TOT time lies strictly
                                ' inside it, so a TOT exactly at the start or end moves the search
                                ' on.
                                If x_dt_start > eit_start And x_dt_start < eit_end Then
                                    '条件が合うので終了
                                    rtn.sid = pid_v
                                    rtn.sid_count = 1
                                    rtn.sid_str = pid_v.ToString
                                    rtn.start_time = eit_start
                                    ' These unix times are plain time2unix values, without the
                                    ' 32400-second subtraction used by F_ts2sid_all.
                                    rtn.start_utime = time2unix(eit_start)
                                    rtn.end_time = eit_end
                                    rtn.end_utime = time2unix(eit_end)
                                    rtn.err = 0
                                    rtn.errstr = ""
                                    Exit Do
                                End If
                                sid_pat = ((ts(28 + 1) And Convert.ToInt32("7F", 16)) * 256) + ts(28 + 2)
                                endian_flag = ts(30 + 1)
                                i = ts(31 + 1)

                                Dim buff(156) As Byte
                                For i1 = 0 To 156
                                    buff(i1) = (ts(i1 + 31))
                                Next
                                'バイト型配列表示
                                Dim output As String = ""
                                Try
                                    For i1 = 0 To 10
                                        output = ""
                                        For i2 = 0 To 15
                                            output += Convert.ToString(buff(i1 * 16 + i2), 16).PadLeft(2, "0") + " "
                                        Next
                                    Next
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    Else
                        pid = ts(8) * 256 + ts(9)
                        If sid_sub = 0 Then
                            sid_sub = pid
                        Else
                            If pid > 0 And pid < sid_sub Then
                                sid_sub = pid
                            End If
                        End If
                    End If
            End Select
            loopcount += 1
            ' After 300000 packets, the message lists what is still lacking: "tot" when no TOT was
            ' read, "pat" when ten or fewer PAT program numbers were found, and "eit" when both
            ' were found, giving for example "(tot,pat)".
            If loopcount >= 300000 Then
                Dim atext As String = ""
                Dim aquot As String = ""
                If (tot_count = 0) Then atext += aquot + "tot" : aquot = ","
                If (split_count <= 10) Then atext += aquot + "pat" : aquot = ","
                If (tot_count > 0 And split_count > 10) Then atext += aquot + "eit" : aquot = ","
                flag_error = 4
                flag_errstr = "必要なパケットが見つかりませんでした。(" + atext + ")"
                Exit Do
            End If

            ' This check comes after the packet limit, so a search that reaches both limits on the
            ' same packet reports error 4.
            If sid_count >= 80 Then
                flag_error = 5
                flag_errstr = "番組情報が見つかりませんでした"
                Exit Do
            End If
        Loop

        ' flag_error is only set on failure paths, so a match leaves err at 0.
        If flag_error > 0 Then
            ' On failure, only err and errstr are filled, and sid, sid_str and the times keep
            ' their default values, because rtn is set only when an event matches.
            rtn.err = flag_error
            rtn.errstr = flag_errstr
        End If

        fs.Close()
        fs.Dispose()

        Return rtn

    End Function

End Module
