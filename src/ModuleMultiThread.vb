''' <summary>
''' Turns a chat-comment log into ASS subtitle dialogue lines and writes the result to disk on a
''' thread-pool thread. The log can come from a recording's .ts file, an existing .xml/.txt log, the
''' synthetic input "TEST.TEST", or explicit channel and time parameters. multi_init binds the
''' delegate, make_ass checks the resolution pair and starts make_ass_multi asynchronously, and
''' MyCallback ends the call and sets cmd_multi_now to 99 so a caller polling that flag sees
''' completion. make_ass_multi settles a time window and the comment text, then places each comment
''' on an upper, lower or scrolling row, using helpers for pixel widths, mail parsing and multi-line
''' art detection. Row occupancy lives in the shared row_ue, row_shita, row_left and row_right
''' arrays, and row_time_progress ages them as comment times advance.
''' </summary>
Module モジュール_マルチスレッド
    ''' <summary>
    ''' Signature of make_ass_multi, so BeginInvoke and EndInvoke through it run the whole
    ''' conversion for one input path.
    ''' </summary>
    Public Delegate Function ThreadMethodDelegate(ByVal moviefilename As String) As String

    ''' <summary>
    ''' Bound only by multi_init, and both make_ass and MyCallback call through it, so multi_init
    ''' has to run before the first make_ass.
    ''' </summary>
    Dim threadMethodDelegateInstance As ThreadMethodDelegate   'デリゲートの作成
    ''' <summary>
    ''' Shared drawing surface for every string_pixel_wh call; it only supplies a device context for
    ''' TextRenderer, so its 10x10 size does not bound the measured width.
    ''' </summary>
    Public canvas As New Bitmap(10, 10)

    ''' <summary>
    ''' Creates the delegate for make_ass_multi; calling it again just replaces the field with an
    ''' equivalent delegate.
    ''' </summary>
    Public Sub multi_init()
        threadMethodDelegateInstance = New ThreadMethodDelegate(AddressOf make_ass_multi)
    End Sub


    ''' <summary>
    ''' Starts a background conversion only when width and height are both positive or both zero,
    ''' where zero means they are derived later. A mixed pair such as 1920x0 is rejected at once by
    ''' logging and setting cmd_multi_now to 99, the same completion value MyCallback sets, so a
    ''' waiting caller is not left polling.
    ''' </summary>
    Sub make_ass(ByVal moviefilename As String)
        If (v_width > 0 And v_height > 0) Or (v_width = 0 And v_height = 0) Then
            ' BeginInvoke on a delegate queues make_ass_multi on the thread pool and returns
            ' immediately; the file name also travels as the async state, and MyCallback receives
            ' the IAsyncResult when the run ends.
            threadMethodDelegateInstance.BeginInvoke(moviefilename, _
                             New AsyncCallback(AddressOf MyCallback), _
                             moviefilename)
        Else
            log1write("解像度指定が不正です")
            cmd_multi_now = 99
        End If
    End Sub

    ''' <summary>
    ''' Completion callback paired with the BeginInvoke in make_ass.
    ''' </summary>
    Private Sub MyCallback(ByVal ar As IAsyncResult)
        ' Set on the worker thread whatever the outcome. An exception of the run is logged.
        Try
            ' EndInvoke is called once for each BeginInvoke and rethrows any exception raised
            ' inside make_ass_multi, which is why it sits inside the Try.
            threadMethodDelegateInstance.EndInvoke(ar)
        Catch ex As Exception
            log1write("【エラー】" & ex.Message)
        End Try
        cmd_multi_now = 99
    End Sub

    ''' <summary>
    ''' Returns the width field of the first ch_list entry with this service ID, or 0 when none
    ''' matches; make_ass_multi uses it to fill v_width when no width was given.
    ''' </summary>
    Function F_sid2width(ByVal sid As Integer) As Integer
        Dim subv As Integer
        Dim vreturn As Integer

        vreturn = 0

        For subv = 0 To ch_list.Length - 1
            If ch_list(subv).sid = sid Then
                vreturn = ch_list(subv).width
                Exit For
            End If
        Next subv

        Return vreturn
    End Function


    ''' <summary>
    ''' Parses a chat's space-separated mail attribute into a three-slot array read by
    ''' make_ass_multi: slot 0 is a colour/style token and slot 1 a position or size keyword. When
    ''' several tokens of one kind appear, the last one wins, and unknown tokens such as "184" are
    ''' ignored. Example: "184 shita red big" gives slot 1 "big" and, if nico_colors_str contains
    ''' ":red:", slot 0 "red".
    ''' </summary>
    Function mail_kaiseki(ByVal mailstr As String)
        Dim strarray() As String
        Dim mailstrz(2) As String
        Dim i As Integer
        Dim retstr As String
        mailstrz(0) = ""
        mailstrz(1) = ""
        mailstrz(2) = ""

        retstr = ""

        Dim colorx As String
        Dim stringx As String

        colorx = ""
        stringx = ""
        retstr = ""

        strarray = mailstr.Split(" ")

        For i = 0 To strarray.Length - 1 Step 1
            If strarray(i) = "ue" Then
                stringx = strarray(i)
            ElseIf strarray(i) = "shita" Then
                stringx = strarray(i)
            ElseIf strarray(i) = "big" Then
                stringx = strarray(i)
            ElseIf strarray(i) = "small" Then
                stringx = strarray(i)
            ElseIf nico_colors_str.IndexOf(":" & strarray(i) & ":") >= 0 Then
                colorx = strarray(i)
            End If
        Next i
        mailstrz(0) = colorx
        mailstrz(1) = stringx
        mailstrz(2) = retstr

        Return mailstrz
    End Function

    ''' <summary>
    ''' Ages every row slot by sec seconds of elapsed comment time, clamping at 0, and a slot at 0
    ''' counts as free in the placement tests of make_ass_multi. Slot values are seconds of
    ''' remaining occupancy, set when a comment is placed. Example: a slot holding 4 becomes 1 after
    ''' sec = 3 and 0 after sec = 5.
    ''' </summary>
    Private Sub row_time_progress(ByVal sec As Integer)
        Dim i As Integer

        For i = 0 To row_left.Length - 1
            row_left(i) -= sec
            If row_left(i) < 0 Then row_left(i) = 0
        Next i

        For i = 0 To row_right.Length - 1
            row_right(i) -= sec
            If row_right(i) < 0 Then row_right(i) = 0
        Next i

        For i = 0 To row_ue.Length - 1
            row_ue(i) -= sec
            If row_ue(i) < 0 Then row_ue(i) = 0
        Next i

        For i = 0 To row_shita.Length - 1
            row_shita(i) -= sec
            If row_shita(i) < 0 Then row_shita(i) = 0
        Next i
    End Sub

    ''' <summary>
    ''' Rebuilds font_colors_randomwrite from the comma-separated f_TextBoxColor, keeping only the
    ''' entries whose trim8 result is non-empty, written from index 0 upward with ReDim Preserve.
    ''' </summary>
    Public Sub set_random_color()
        '色ランダム指定の場合、TextBoxColorから色配列を作っとく。関数内だと重すぎるので
        Dim strarray() As String
        Dim i As Integer
        Dim num As Integer

        strarray = f_TextBoxColor.Split(",")
        num = 0
        For i = 0 To strarray.Length - 1 Step 1
            If trim8(strarray(i)).Length > 0 Then
                ReDim Preserve font_colors_randomwrite(num)
                font_colors_randomwrite(num) = trim8(strarray(i))
                num += 1
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Formats a second count as H:MM:SS, with minutes and seconds zero-padded and hours unpadded.
    ''' Example: 3725 gives hour Int(1.03) = 1, min Int(125 / 60) = 2 and sec 3725 Mod 60 = 5, so
    ''' the result is "1:02:05". make_ass_multi appends ".cc" centiseconds to build ASS times.
    ''' </summary>
    Private Function soutai_utime_to_jifunbyou(ByVal utime_s As Integer) As String
        Dim temp As String = ""
        Dim hour As Integer
        Dim min As Integer
        Dim sec As Integer

        ' VB's / is floating-point division, so Int is what truncates the hour and minute counts.
        hour = Int(utime_s / 3600)

        min = Int((utime_s - hour * 60 * 60) / 60)

        sec = (utime_s Mod 60)

        temp = hour.ToString & ":" & min.ToString.PadLeft(2, "0") & ":" & sec.ToString.PadLeft(2, "0")
        soutai_utime_to_jifunbyou = temp
    End Function

    ''' <summary>
    ''' Returns {width, height} in pixels of s rendered in fnt without padding, measured on the
    ''' shared canvas. make_ass_multi scales the width by real_width_multiby to size and position
    ''' comments, and for multi-line art it passes only the longest line.
    ''' </summary>
    Function string_pixel_wh(ByVal s As String, ByVal fnt As Font)
        Dim OurGraphics As Graphics
        Dim txtSize As System.Drawing.Size
        '文字列の長さを指定されたフォント・サイズでMEASURE
        Dim vit As Integer() = {0, 0}

        OurGraphics = Graphics.FromImage(canvas)

        '指定されたグラフィックス・オブジェクト、フォント、テキストを使用して、指定長方形の境界内に書式設定されたテキストを描画
        TextRenderer.DrawText(OurGraphics, s, fnt, New Point(0, 0), Color.Black, TextFormatFlags.NoPadding)
        '文字列を描画するために必要なサイズを取得
        txtSize = TextRenderer.MeasureText(OurGraphics, s, fnt, New Size(10, 10), TextFormatFlags.NoPadding)

        '幅・高さを取得し保存しておく
        vit(0) = txtSize.Width
        vit(1) = txtSize.Height

        '後始末
        OurGraphics.Dispose()

        Return vit
    End Function

    ''' <summary>
    ''' Returns the sid of the first ch_list entry whose jigyousha exactly equals chname, or 0 when
    ''' none does; make_ass_multi then tries reading chname as a number instead.
    ''' </summary>
    Public Function F_chname2sid(ByVal chname As String) As Integer
        Dim i As Integer
        Dim vreturn As Integer
        Dim list_pos As Integer

        vreturn = 0
        list_pos = -1
        '入力文字列に対応したサービスIDを突き止める
        For i = 0 To ch_list.Length - 1
            If ch_list(i).jigyousha = chname Then
                list_pos = i
                Exit For
            End If
        Next i

        If list_pos >= 0 Then
            vreturn = ch_list(list_pos).sid
        End If

        F_chname2sid = vreturn
    End Function


    ''' <summary>
    ''' Runs the whole conversion for one input and returns an empty string; results leave through
    ''' files, makedfile and f_TextBoxAss. It first settles a time window (start_utime/end_utime in
    ''' seconds, starttime/endtime as DateTime), the channel and the comment text from one of four
    ''' input kinds. It then either copies/deletes logs or converts comments into timed ASS lines,
    ''' sorts them and saves. It reads shared settings at call time and may fill v_width and
    ''' v_height for later runs.
    ''' </summary>
    Function make_ass_multi(ByVal moviefilename As String) As String
        Dim vreturn As String
        Dim i As Integer
        Dim moviefilename_org As String
        Dim comments_text As String
        Dim asstext As String
        Dim bangumimei As String
        Dim txt_text As String
        Dim jkcg_str As String
        Dim ext As String
        Dim dotpos As Integer
        Dim margin_prev As Integer
        Dim margin_after As Integer
        Dim sid As Integer
        Dim starttime As DateTime
        Dim endtime As DateTime
        Dim ret_sub As ts_structure
        Dim targetchannel As String
        Dim chname As String
        Dim start_utime As Integer
        Dim end_utime As Integer
        Dim filenamex As String
        Dim ch_num1 As Integer
        Dim ch_num2 As Integer

        vreturn = ""
        moviefilename_org = moviefilename
        i = 0

        comments_text = ""
        asstext = ""
        bangumimei = ""

        ' Splits the bare name into filenamex and ext, with ext keeping its dot: "show.ts" gives
        ' "show" and ".ts". A name with no dot leaves ext empty, which later blocks the conversion
        ' branch.
        filenamex = filepath2filename(moviefilename)
        ext = ""
        dotpos = filenamex.LastIndexOf(".")
        If dotpos >= 0 Then
            ext = filenamex.Substring(dotpos)
            filenamex = filenamex.Substring(0, dotpos)
        End If

        sid = 0
        start_utime = 0
        end_utime = 0
        ' Placeholder start and end values; the .ts and parameter branches overwrite them, and the
        ' .xml/.txt branch overwrites them only when it finds times.
        starttime = CDate("1970/01/01 09:00:00")
        endtime = CDate("1970/01/01 09:00:00")
        targetchannel = ""

        txt_text = ""

        ' make_chapter packs two digits. The tens digit ch_num1 set to 1 also saves a copy beside
        ' the source log. The ones digit ch_num2 set to 0 or 1 saves the ASS, 2 saves it only for
        ' TEST.ass, and 1 or more requests a chapter file. Example: 12 gives ch_num1 = 1 and
        ' ch_num2 = 2.
        ch_num1 = Int(make_chapter / 10)
        ch_num2 = make_chapter Mod 10

        ' The wait runs on the worker thread, so it delays only this conversion and not the caller
        ' of make_ass.
        If wait_before_cmd > 0 Then
            log1write("処理開始前に" & wait_before_cmd & "秒待機します")
            Threading.Thread.Sleep(wait_before_cmd * 1000)
            log1write("待機時間が終了しました")
        End If

        ' For .ts recordings, the service ID and broadcast window come from the stream via
        ' F_ts2sid_all, and comments are then fetched for the mapped channel.
        If ext = ".ts" Then
            log1write(moviefilename & "から開始時間とサービスIDを取得しています")
            'tsファイルから開始時間等を読み取る
            ret_sub = F_ts2sid_all(moviefilename)
            If ret_sub.sid > 0 Then
                ' The value from F_sid2jkchannel decides the path: "jk0" aborts with an empty
                ' return, "jk-1" continues without fetching comments, and anything else is a
                ' channel to fetch from.
                targetchannel = "jk" & F_sid2jkchannel(ret_sub.sid)
                If targetchannel = "jk0" Then   'セグメント録画なのでエラー
                    log1write(moviefilename & "のニコニコ実況チャンネル取得に失敗しました。" & "jk0 ServiceID=" & ret_sub.sid)
                    Return vreturn
                Else
                    sid = ret_sub.sid
                    start_utime = ret_sub.start_utime
                    end_utime = ret_sub.end_utime
                    starttime = ret_sub.start_time
                    endtime = ret_sub.end_time

                    log1write(moviefilename & "からの情報取得が完了しました。ServiceID=" & sid & " Start=" & starttime & " End=" & endtime)
                    ' Only unset dimensions are filled, width from the channel list and height
                    ' fixed at 1080; these are shared values, so a later run starts from what this
                    ' run set.
                    If v_width = 0 Then
                        v_width = F_sid2width(sid)
                    End If
                    If v_height = 0 Then
                        v_height = 1080
                    End If
                    log1write("フォントサイズ：" & font_size & " 倍率：" & font_ScaleX & "%:" & font_ScaleY & "%")

                    '実況コメントを取得する
                    If set_font_by_resolution(0) = 1 Then
                        jkcg_str = ""
                        margin_prev = 0
                        margin_after = 0
                        If targetchannel <> "jk-1" Then
                            ' The NicoJK log is tried first only when NicoJK_first is 1 and
                            ' NicoJK_path is set. This call is the only place in this method where
                            ' txt_text can receive a value, and a non-empty txt_text later drives
                            ' the copy, delete and second-save steps.
                            If NicoJK_first = 1 And NicoJK_path.Length > 0 Then
                                comments_text = F_get_nicoj_comment_NicoJKlog(moviefilename, targetchannel, starttime, endtime, txt_text)
                                If comments_text.Length > 0 Then
                                    log1write("NicoJKログからのニコニコ実況コメント取得が完了しました")
                                Else
                                    log1write("NicoJKログからのニコニコ実況コメント取得に失敗しました")
                                End If
                            End If

                            ' F_get_nicoj_comment is the fallback whenever the log lookup was
                            ' skipped or returned nothing; jkcg_str and both margins go in as
                            ' empty and zero.
                            If comments_text.Length = 0 Then
                                log1write("JKCommentGetterを使用してニコニコ実況コメントを取得しています")
                                comments_text = F_get_nicoj_comment(targetchannel.ToString, starttime, endtime, jkcg_str, margin_prev, margin_after)
                                log1write("JKCommentGetterを使用してのニコニコ実況コメント取得が完了しました")
                            End If
                        Else
                            log1write("対応するニコニコ実況チャンネルが見つかりませんでした")
                        End If
                    End If
                End If
            Else
                log1write(moviefilename & "からの情報取得に失敗しました。(" & ret_sub.err & ")" & ret_sub.errstr)
                Return vreturn
            End If
        ElseIf (ext = ".xml" Or ext = ".txt") Then
            log1write(moviefilename & "から開始時間とサービスIDを取得しています")

            'txtかxmlファイルから開始時間等を読み取り、comments_textにセットする
            comments_text = file2str(moviefilename, "UTF-8")

            Dim targetpos As Integer
            ' The tests use > 0, so a marker at index 0 counts as absent. When the id="Nico header
            ' is present, the program name is read between " " and "[" after its second colon, and
            ' targetpos then moves to the "[jk" marker, or to -1 if there is none.
            targetpos = comments_text.IndexOf("id=""Nico")
            Dim startpos As Integer
            Dim ch_num3 As Integer
            If targetpos > 0 Then
                startpos = comments_text.IndexOf(":", targetpos)
                If startpos > 0 Then
                    startpos = comments_text.IndexOf(":", startpos + 1)
                    If startpos > 0 Then
                        'Nicojの場合ヘッダにタイトルがある
                        bangumimei = Trim(Instr_pickup(comments_text, " ", "[", startpos, Integer.MaxValue))
                    End If
                End If

                targetpos = comments_text.IndexOf("[jk")
            End If

            '開始時間をセットする。最初にtxt_startを優先
            Dim starttime2 As DateTime
            starttime2 = CDate("1970/01/01 09:00:00")
            If tx_starttime.Length > 0 Then
                starttime2 = F_str2time(tx_starttime)
            End If

            ' A parsed tx_starttime wins when it passes this year cutoff; a blank value leaves the
            ' placeholder, which fails the test.
            If starttime2 > CDate("1980/01/01") Then    'MEMO:セグメント録画の可能性を排除するため年数は厳密にはみない
                ' start_utime is moved back by f_TextBoxMargin and the nine-hour 9*60*60 offset is
                ' removed; unix2time adds the same offset back for display, and every branch
                ' applies this pair the same way. With a margin of 10, comments start 10 seconds
                ' earlier in the output.
                start_utime = time2unix(starttime2) - 9 * 60 * 60 - f_TextBoxMargin
                starttime = unix2time(start_utime + 9 * 60 * 60)

                targetpos = comments_text.LastIndexOf("date=""")
                If targetpos > 0 Then
                    ' Only the end comes from the log, as the value of the last date=" attribute.
                    end_utime = Val(Instr_pickup(comments_text, "date=""", """", targetpos, Integer.MaxValue))
                    endtime = unix2time(end_utime + 9 * 60 * 60)
                End If
                log1write("番組開始時間を指定された日時にセットしました。終了時間はログから推定しました。")

                If f_TextBoxMargin <> 0 Then
                    log1write("録画前マージンを考慮して開始時間を" & f_TextBoxMargin & "秒早めました")
                End If
            Else
                'NicoJKS or NicoJKC
                If targetpos > 0 Then
                    ' Start is read from "(" up to "-", and end from "-" up to ")</", both
                    ' searched from the [jk position; only the start is reduced by
                    ' f_TextBoxMargin.
                    start_utime = Val(Instr_pickup(comments_text, "(", "-", targetpos, Integer.MaxValue)) - f_TextBoxMargin
                    starttime = unix2time(start_utime + 9 * 60 * 60)
                    end_utime = Val(Instr_pickup(comments_text, "-", ")</", targetpos, Integer.MaxValue))
                    endtime = unix2time(end_utime + 9 * 60 * 60)
                    log1write("NicojShiftまたはNicojCatchのヘッダーから情報を取得しました")

                    If f_TextBoxMargin <> 0 Then
                        log1write("録画前マージンを考慮して開始時間を" & f_TextBoxMargin & "秒早めました")
                    End If
                Else    'ログから時間を推定する
                    ' As a fallback estimate, the first date attribute gives the start and the
                    ' last one gives the end; the warning logged below marks these times as
                    ' inexact.
                    targetpos = comments_text.IndexOf("date=""", 0)
                    If targetpos > 0 Then
                        start_utime = Val(Instr_pickup(comments_text, "date=""", """", targetpos, Integer.MaxValue)) - f_TextBoxMargin
                        starttime = unix2time(start_utime + 9 * 60 * 60)

                        targetpos = comments_text.LastIndexOf("date=""")
                        If targetpos > 0 Then
                            end_utime = Val(Instr_pickup(comments_text, "date=""", """", targetpos, Integer.MaxValue))
                            endtime = unix2time(end_utime + 9 * 60 * 60)
                        End If
                        log1write("【警告】ログから情報を取得しました。開始時間等は不正確です。")

                        If f_TextBoxMargin <> 0 Then
                            log1write("録画前マージンを考慮して開始時間を" & f_TextBoxMargin & "秒早めました")
                        End If
                    Else
                        log1write("【エラー】コメントがみつかりませんでした。")
                    End If
                End If
            End If

            log1write(moviefilename & "からの情報取得が完了しました。 Start=" & starttime & " End=" & endtime)
            ' "xml" never equals "jk-1", so for these inputs an empty result is reported as having
            ' no comments instead of producing a header-only file.
            targetchannel = "xml"
            If v_width = 0 Then
                ' The channel number comes from the first "[jk...]": 1 to 9 gives 1440x1080 and
                ' anything else 1920x1080. A file name containing "1440" then forces width 1440.
                ' This only runs when width is unset.
                ch_num3 = Val(Instr_pickup(comments_text, "[jk", "]", 0, Integer.MaxValue))
                If ch_num3 > 0 And ch_num3 < 10 Then
                    'NHKの低画質チャンネルは解像度がわかるようにファイル名をつけている
                    v_width = 1440
                    v_height = 1080
                Else
                    v_width = 1920
                    v_height = 1080
                End If
                'File名から領域を決めようとしてみる
                If filenamex.IndexOf("1440") >= 0 Then
                    v_width = 1440
                End If
            End If
            If v_height = 0 Then
                v_height = 1080
            End If

            log1write("解像度を" & v_width & "x" & v_height & "にセットしました")

            log1write("フォントサイズ：" & font_size & " 倍率：" & font_ScaleX & "%:" & font_ScaleY & "%")
            ' The return value is ignored here, unlike in the .ts branch, because the comments
            ' already come from the file.
            Call set_font_by_resolution(0)
        ElseIf moviefilename = "TEST.TEST" Then
            log1write(moviefilename & "から開始時間とサービスIDを取得しています")
            ' Synthetic input: a one-minute window from the current time, plus fixed chats dated 0
            ' to 7 seconds after the start. All carry mail "184", so they exercise scrolling
            ' placement only.
            starttime = Now
            start_utime = time2unix(starttime) - 9 * 60 * 60
            end_utime = time2unix(starttime) - 9 * 60 * 60 + 60
            endtime = unix2time(end_utime + 9 * 60 * 60)

            ' If either dimension is missing, both are reset, so a width given alone is discarded.
            If v_width = 0 Or v_height = 0 Then
                v_width = 1440
                v_height = 1080
                log1write("解像度指定されていないので1440x1080が使用されます。")
            End If

            ' Each line has the shape the conversion loop parses: text between ">" and "<", plus
            ' mail and date attributes, with lines separated by CRLF.
            comments_text = "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 0) & """ mail=""184"" user_id=""TEST"">TEST1</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 0) & """ mail=""184"" user_id=""TEST"">TEST6</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 0) & """ mail=""184"" user_id=""TEST"">TEST7</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 0) & """ mail=""184"" user_id=""TEST"">TEST2TEST2</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 0) & """ mail=""184"" user_id=""TEST"">TEST8</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 0) & """ mail=""184"" user_id=""TEST"">TEST9</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 0) & """ mail=""184"" user_id=""TEST"">TEST2TEST2</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 0) & """ mail=""184"" user_id=""TEST"">TEST1TEST1TEST1TEST1</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 0) & """ mail=""184"" user_id=""TEST"">TEST6</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 1) & """ mail=""184"" user_id=""TEST"">TEST3TEST3TEST3</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 1) & """ mail=""184"" user_id=""TEST"">TEST8</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 1) & """ mail=""184"" user_id=""TEST"">TEST9</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 1) & """ mail=""184"" user_id=""TEST"">TEST2TEST2</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 1) & """ mail=""184"" user_id=""TEST"">TEST3TEST3TEST3</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 1) & """ mail=""184"" user_id=""TEST"">TEST8</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 2) & """ mail=""184"" user_id=""TEST"">TEST9TEST9TEST9</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 2) & """ mail=""184"" user_id=""TEST"">TEST8</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 2) & """ mail=""184"" user_id=""TEST"">TEST5TEST5TEST5TEST5</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 2) & """ mail=""184"" user_id=""TEST"">TEST8</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 2) & """ mail=""184"" user_id=""TEST"">TEST9TEST9TEST9</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 2) & """ mail=""184"" user_id=""TEST"">TEST8</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 3) & """ mail=""184"" user_id=""TEST"">TEST10</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 3) & """ mail=""184"" user_id=""TEST"">TEST1TEST1TEST1TEST1TEST1TEST1TEST1TEST1</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 3) & """ mail=""184"" user_id=""TEST"">TEST6</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 3) & """ mail=""184"" user_id=""TEST"">TEST10</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 3) & """ mail=""184"" user_id=""TEST"">TEST1TEST1TEST1TEST1TEST1TEST1TEST1TEST1</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 4) & """ mail=""184"" user_id=""TEST"">TEST2TEST2TEST2TEST2TEST2TEST2</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 4) & """ mail=""184"" user_id=""TEST"">TEST7TEST7</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 4) & """ mail=""184"" user_id=""TEST"">TEST2TEST2</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 4) & """ mail=""184"" user_id=""TEST"">TEST2TEST2TEST2TEST2TEST2TEST2</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 4) & """ mail=""184"" user_id=""TEST"">TEST7TEST7</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 4) & """ mail=""184"" user_id=""TEST"">TEST2TEST2</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 5) & """ mail=""184"" user_id=""TEST"">TEST3TEST3TEST3TEST3TEST3TEST3TEST3</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 5) & """ mail=""184"" user_id=""TEST"">TEST8</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 5) & """ mail=""184"" user_id=""TEST"">TEST3TEST3TEST3TEST3TEST3TEST3TEST3</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 5) & """ mail=""184"" user_id=""TEST"">TEST8</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 6) & """ mail=""184"" user_id=""TEST"">TEST4TEST4</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 6) & """ mail=""184"" user_id=""TEST"">TEST9</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 6) & """ mail=""184"" user_id=""TEST"">TEST4TEST4</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 6) & """ mail=""184"" user_id=""TEST"">TEST9</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 7) & """ mail=""184"" user_id=""TEST"">TEST5</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 7) & """ mail=""184"" user_id=""TEST"">TEST10</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 7) & """ mail=""184"" user_id=""TEST"">TEST5</chat>" & vbCrLf
            comments_text = comments_text & "<chat thread="""" no="""" vpos="""" date=""" & (start_utime + 7) & """ mail=""184"" user_id=""TEST"">TEST10</chat>" & vbCrLf

            '文字が小さくならないようにfont sizeの決定を保留。先にコメント取得時間を設定する必要がある
            Call set_font_by_resolution(1)
        ElseIf moviefilename.Length > 0 And jkcg_chname.Length > 0 And jkcg_starttime.Length > 0 And jkcg_endtime.Length > 0 Then
            ' In the explicit-parameter case, jkcg_chname, jkcg_starttime and jkcg_endtime define
            ' the window; all must be non-empty and moviefilename must be given.
            log1write("指定パラメータを元にコメントを取得します")

            chname = jkcg_chname

            starttime = F_str2time(jkcg_starttime)
            endtime = F_str2time(jkcg_endtime)
            start_utime = time2unix(starttime) - 9 * 60 * 60
            end_utime = time2unix(endtime) - 9 * 60 * 60
            ' An end earlier than the start is reread as a duration: jkcg_endtime "1800" adds
            ' Val("1800") = 1800 seconds to starttime.
            If end_utime < start_utime Then
                'jkcg_endtimeを秒数と見なす!!
                log1write("jkcg_endtimeを録画秒数と見なします")
                endtime = DateAdd(DateInterval.Second, Val(jkcg_endtime), starttime)
                end_utime = time2unix(endtime) - 9 * 60 * 60
            End If
            sid = F_chname2sid(chname)
            ' Without a ch_list match, chname is read as a number; Val returns 0 for non-numeric
            ' text such as "abc", which then goes through F_sid2jkchannel(0).
            If sid <= 0 Then
                Try
                    sid = Val(chname)
                Catch ex As Exception
                    '空でよい
                End Try
            End If
            targetchannel = "jk" & F_sid2jkchannel(sid)
            ' Comments are fetched only for a real channel and positive start and end times;
            ' otherwise only the failure is logged.
            If targetchannel <> "jk-1" And start_utime > 0 And end_utime > 0 Then
                log1write(moviefilename & "からの情報取得が完了しました。ServiceID=" & sid & " Start=" & starttime & " End=" & endtime)
                If v_width = 0 Then
                    v_width = F_sid2width(sid)
                End If
                If v_height = 0 Then
                    v_height = 1080
                End If
                log1write("フォントサイズ：" & font_size & " 倍率：" & font_ScaleX)

                '実況コメントを取得する
                If set_font_by_resolution(0) = 1 Then
                    jkcg_str = ""
                    margin_prev = 0
                    margin_after = 0
                    If targetchannel <> "jk-1" Then
                        If NicoJK_first = 1 And NicoJK_path.Length > 0 Then
                            comments_text = F_get_nicoj_comment_NicoJKlog(moviefilename, targetchannel, starttime, endtime, txt_text)
                            If comments_text.Length > 0 Then
                                log1write("NicoJKログからのニコニコ実況コメント取得が完了しました")
                            Else
                                log1write("NicoJKログからのニコニコ実況コメント取得に失敗しました")
                            End If
                        End If

                        If comments_text.Length = 0 Then
                            log1write("JKCommentGetterを使用してニコニコ実況コメントを取得しています")
                            comments_text = F_get_nicoj_comment(targetchannel.ToString, starttime, endtime, jkcg_str, margin_prev, margin_after)
                            log1write("JKCommentGetterを使用してのニコニコ実況コメント取得が完了しました")
                        End If
                    Else
                        log1write("対応するニコニコ実況チャンネルが見つかりませんでした")
                    End If
                End If
            Else
                log1write("必要な情報の取得が出来ませんでした。放送局名=" & chname & " Start=" & starttime & " End=" & endtime)
            End If
        Else
            ' Unsupported inputs return before any output is written and before f_TextBoxAss is
            ' touched.
            log1write(moviefilename & "の形式には対応していません。またはパラメータが不正です")
            Return vreturn
        End If

        ' When copy or delete is enabled, this branch runs instead of the ASS conversion, so that
        ' run produces no subtitle file. The copy goes beside the input as name plus ".txt", or
        ' ".xml" when the log was XML, or ass_ext when that is not ".ass". Example: input
        ' "D:\rec\show.ts" with ass_ext ".ass" and an XML log gives "D:\rec\show.xml".
        If Copy2SourceFolder = 1 Or DeleteSourceTxt = 1 Then
            Try
                Dim strPath As String
                Dim strFName As String
                Dim strExt As String
                Dim full_path As String
                strPath = System.IO.Path.GetDirectoryName(moviefilename)
                strFName = System.IO.Path.GetFileNameWithoutExtension(moviefilename)

                strExt = ".txt"
                If txt_text.Length > 0 AndAlso System.IO.Path.GetExtension(txt_text) = ".xml" Then
                    strExt = ".xml"
                End If
                If ass_ext <> ".ass" Then
                    strExt = ass_ext
                End If
                full_path = ""
                full_path = strPath & "\" & strFName & strExt
                If Copy2SourceFolder = 1 Then
                    str2file(full_path, comments_text, "UTF-8")
                    log1write(full_path & "を書き出しました")
                End If
                If DeleteSourceTxt = 1 And txt_text.Length > 0 Then
                    Dim savename As String
                    Dim saveFolder As String
                    Dim filespath() As String
                    savename = System.IO.Path.GetFileNameWithoutExtension(txt_text)
                    saveFolder = System.IO.Path.GetDirectoryName(txt_text)
                    ' The pattern "*" & name & "*" matches every file in the log's top folder
                    ' whose name contains the log's base name, the log itself included, and each
                    ' match is deleted.
                    filespath = System.IO.Directory.GetFiles(saveFolder, "*" & savename & "*", _
                                                     IO.SearchOption.TopDirectoryOnly)
                    If Not (filespath Is Nothing) Then
                        For i = 0 To filespath.Length - 1
                            deletefile(filespath(i))
                            log1write(filespath(i) & "を削除しました")
                        Next i
                    End If
                End If
            Catch ex As Exception
                ' An exception stops the remaining copy/delete steps and is only logged.
                log1write(ex.Message)
            End Try

        ElseIf start_utime > 0 And ext.Length > 0 And real_width_multiby > 0 And real_height_multiby > 0 And real_kaigyou_multiby > 0 Then
            ' The conversion needs a start time, an extension and three positive multipliers;
            ' otherwise the final Else logs which of these checks failed.
            Dim j As Integer
            Dim ch As Integer
            Dim oldend_utime As Integer
            Dim dif_utime As Integer
            Dim testfont As Font
            Dim vit As Integer()
            Dim comment_row() As String
            Dim display_text As String
            Dim display_col As String
            Dim mail_str() As String
            Dim col_str As String
            Dim comment_utime As Integer
            Dim str_width_int As Integer
            Dim row_y As Double
            Dim display_pos As String
            Dim sabun As Double
            Dim v_moveX As Integer
            Dim v_moveY As Integer
            Dim timeline11 As Integer
            Dim timeline22 As Integer
            Dim timeline33 As Integer
            Dim v_moveX_self As Double
            Dim v_moveX_shadow As Double
            Dim v_end_time As Double
            Dim i_real As String
            Dim i_v_comment_byou As String
            Dim i_v_comment_byou_end As String
            Dim Line As String
            Dim v_comment As String
            Dim display_time As String
            Dim rnd_jaku As Integer
            Dim delay_jaku As Integer
            Dim sec_rnd As Integer

            ' oldend_utime stays at start_utime as time zero for every subtitle timestamp, while
            ' dif_utime moves forward as the last time the row slots were aged.
            oldend_utime = start_utime
            dif_utime = oldend_utime
            comment_row = Split(comments_text, vbCrLf)
            ' One font measures every comment and is disposed after the loop.
            testfont = New Font(font_name, font_size)

            log1write("ニコニコ実況コメントをass形式に変換しています")
            Dim resusortstr As resusortstructure() = Nothing
            Dim reslastnum As Integer = 0
            log1write("全部で" & comment_row.Length & "行のコメントの処理を開始します")
            For i = 0 To comment_row.Length - 1 Step 1
                ' Logs progress at rows 10000, 20000 and so on.
                If i Mod 10000 = 9999 Then
                    log1write((i + 1).ToString & "行目を処理しています")
                End If

                display_text = Instr_pickup(comment_row(i), ">", "<", 0, Integer.MaxValue)
                display_col = Instr_pickup(comment_row(i), "mail=""", """", 0, Integer.MaxValue)
                ' comment_utime holds the chat's date value in seconds, plus the whole-second part
                ' of comment_delay.
                comment_utime = Val(Instr_pickup(comment_row(i), "date=""", """", 0, Integer.MaxValue))
                ' The fraction of comment_delay becomes centiseconds: 1.5 adds Fix = 1 second to
                ' comment_utime and sets delay_jaku to 50, while -1.5 gives -1 second and -50.
                delay_jaku = Int((comment_delay - Fix(comment_delay)) * 100)
                comment_utime = comment_utime + Fix(comment_delay)
                ' Any row with an abone= attribute gets ch >= 0 and is skipped by the test below.
                ch = comment_row(i).IndexOf("abone=")

                Dim vAA As String = ""
                If display_text.Length > 0 Then
                    ' Multi-line art keeps its breaks as ASS \N hard breaks, and vAA receives its
                    ' longest line for measuring. Other text has every break turned into a
                    ' full-width space, so it scrolls as one line.
                    If check_AA(display_text, vAA) = 1 Then
                        display_text = display_text.Replace(vbCrLf, "\N")
                        display_text = display_text.Replace(vbLf, "\N")
                        display_text = display_text.Replace("&#13;&#10;", "\N")
                        display_text = display_text.Replace("&#10;", "\N")
                    Else
                        display_text = display_text.Replace("&#13;", "　").Replace("&#10;", "　")
                        display_text = display_text.Replace(vbCrLf, "　").Replace(vbLf, "　")
                    End If
                End If

                ' Entities are decoded after check_AA, so the art test sees the still-escaped
                ' text.
                display_text = display_text.Replace("&lt;", "<").Replace("&gt;", ">").Replace("&quot;", """")

                If display_text.Length > 0 And comment_utime > 0 And ch < 0 Then   '規定なのかそれ以外なのか知らないけどおかしな文字がある場合。
                    ' Comments are expected in time order. A newer one ages all row slots by the
                    ' gap, and an older one is pulled forward to dif_utime. Example: with
                    ' dif_utime 100, a comment at 103 ages the slots by 3, and a following comment
                    ' at 101 is treated as 103.
                    If comment_utime - dif_utime > 0 Then
                        Call row_time_progress(comment_utime - dif_utime)
                        dif_utime = comment_utime
                    ElseIf comment_utime - dif_utime < 0 Then
                        comment_utime = dif_utime
                    End If

                    mail_str = mail_kaiseki(display_col)
                    col_str = mail_str(0)
                    display_pos = mail_str(1)
                    display_time = mail_str(2)
                    ' col_str goes into the Style field of the Dialogue line built below, so it
                    ' names a style of the ASS output, with "white" as the default.
                    If col_str.Length = 0 Then col_str = "white"

                    'ランダム色指定の場合
                    If color_random_on = 1 Then
                        ' A random colour uses index (text length + comment_utime + row index) Mod
                        ' list size: 5 + 1000 + 3 = 1008 with 4 colours gives 0. f_TextBoxColor
                        ' therefore needs at least one non-blank entry.
                        Call set_random_color()
                        col_str = font_colors_randomwrite((display_text.Length + comment_utime + i) Mod font_colors_randomwrite.Length)
                    End If

                    '表示用文字列の決定
                    If vAA.Length = 0 Then
                        vAA = display_text
                    End If

                    ' The width comes from vAA, meaning the longest art line or else the whole
                    ' text, scaled by real_width_multiby: 400 px at 1.5 gives 600.
                    vit = string_pixel_wh(vAA, testfont)
                    str_width_int = Int(vit(0) * real_width_multiby)

                    rnd_jaku = 0
                    sec_rnd = 0
                    ' The seed comes from comment time, text length and the count of lines
                    ' produced so far, so the same input yields the same jitter on every run.
                    Dim rnd1 As New Random(comment_utime + display_text.Length + reslastnum)
                    ' random1sec = 1 jitters the start x instead of the time: 0 to Int(v_width /
                    ' HowLongTime) - 1 extra pixels (1920 / 4 gives 0 to 479), plus delay_jaku
                    ' percent of that span. Otherwise rnd_jaku is 0 to 99 centiseconds added to
                    ' the start time. A delay that pushes rnd_jaku past 99 or below 0 carries a
                    ' whole second into comment_utime.
                    If random1sec = 1 Then
                        sec_rnd = rnd1.Next(Int(v_width / HowLongTime))
                        If delay_jaku <> 0 Then
                            sec_rnd = sec_rnd + Int(v_width / HowLongTime * (delay_jaku / 100))
                        End If
                    Else
                        rnd_jaku = rnd1.Next(100)
                        If delay_jaku <> 0 Then
                            rnd_jaku = rnd_jaku + delay_jaku
                            If rnd_jaku >= 100 Then
                                rnd_jaku -= 100
                                comment_utime = comment_utime + 1
                            ElseIf rnd_jaku < 0 Then
                                rnd_jaku = 100 + rnd_jaku
                                comment_utime = comment_utime - 1
                            End If
                        End If
                    End If

                    ' i_real is the seconds since start_utime, floored at 0, so comments before
                    ' the window appear at 0:00:00. Both ends reuse rnd_jaku as centiseconds:
                    ' i_real 65, rnd_jaku 7 and HowLongTime 4 give "0:01:05.07" to "0:01:09.07".
                    i_real = comment_utime - oldend_utime
                    If i_real < 0 Then
                        i_real = 0
                    End If
                    i_v_comment_byou = soutai_utime_to_jifunbyou(i_real) & "." & (rnd_jaku.ToString.PadLeft(2, "0"))
                    i_v_comment_byou_end = soutai_utime_to_jifunbyou(i_real + HowLongTime) & "." & (rnd_jaku.ToString.PadLeft(2, "0"))

                    Line = ""

                    ' Upper comments take the first row whose row_ue slot is free; with none free,
                    ' row_y stays -1 and the comment is dropped. They are centred, so v_width 1920
                    ' and width 600 give x 660, and \move with equal start and end keeps them
                    ' still. With allow_ue off, they fall through to scrolling.
                    If mail_str(1) = "ue" And allow_ue = 1 Then
                        row_y = -1
                        sabun = -1
                        For j = 0 To howmanyrow
                            If row_ue(j) <= 0 Then
                                row_y = j
                                Exit For
                            End If
                        Next j
                        v_moveX = Int(v_width / 2) - Int(str_width_int / 2)
                        v_moveY = font_height_all * row_y + Int(font_height_org / 4)
                        If row_y >= 0 And display_text.Length > 0 Then
                            Line = "{\move(" & v_moveX & "," & v_moveY & "," & v_moveX & "," & v_moveY & ")}"
                            v_comment = "Dialogue: 0," & i_v_comment_byou & "," & i_v_comment_byou_end & "," & col_str & ",,0000,0000,0000,," & Line & display_text & vbCrLf
                            ' The row stays busy for the display time plus the jitter, counted
                            ' down by row_time_progress.
                            row_ue(row_y) = HowLongTime + rnd_jaku / 100
                            'MultiThread対応 20140817 Start
                            ReDim Preserve resusortstr(reslastnum)
                            ' Each resusortstr entry keeps the finished line with its start
                            ' timestamp and start x, which the sort after the loop orders.
                            resusortstr(reslastnum).xml = v_comment
                            resusortstr(reslastnum).utime_str = i_v_comment_byou
                            resusortstr(reslastnum).startx = "0"
                            reslastnum += 1
                            'MultiThread対応 20140817 End
                        End If
                    ElseIf mail_str(1) = "shita" And allow_shita = 1 Then
                        row_y = -1
                        sabun = -1
                        For j = 0 To howmanyrow
                            If row_shita(j) <= 0 Then
                                row_y = j
                                Exit For
                            End If
                        Next j
                        v_moveX = Int(v_width / 2) - Int(str_width_int / 2)
                        ' Lower rows count up from the bottom: v_height 1080, font_height_all 60,
                        ' font_height_org 48 and row 0 give y = 1080 - 60 - 12 = 1008.
                        v_moveY = v_height - font_height_all * (row_y + 1) - Int(font_height_org / 4)

                        If row_y >= 0 And display_text.Length > 0 Then
                            Line = "{\move(" & v_moveX & "," & v_moveY & "," & v_moveX & "," & v_moveY & ")}"
                            v_comment = "Dialogue: 0," & i_v_comment_byou & "," & i_v_comment_byou_end & "," & col_str & ",,0000,0000,0000,," & Line & display_text & vbCrLf
                            row_shita(row_y) = HowLongTime + rnd_jaku / 100
                            'MultiThread対応 20140817 Start
                            ReDim Preserve resusortstr(reslastnum)
                            resusortstr(reslastnum).xml = v_comment
                            resusortstr(reslastnum).utime_str = i_v_comment_byou
                            resusortstr(reslastnum).startx = "0"
                            reslastnum += 1
                            'MultiThread対応 20140817 End
                        End If
                    Else
                        ' Scrolling comments travel timeline11 = v_width + width pixels in
                        ' HowLongTime seconds. v_moveX_self is when the tail clears the right
                        ' edge, and v_moveX_shadow is when the head reaches the left edge. Width
                        ' 480 on 1920 with HowLongTime 4 gives 480*4/2400 = 0.8 s and 1920*4/2400
                        ' = 3.2 s, each plus rnd_jaku/100.
                        timeline11 = v_width + str_width_int
                        timeline22 = v_width
                        timeline33 = 0 - str_width_int

                        v_moveX_self = str_width_int * HowLongTime / timeline11 + rnd_jaku / 100
                        v_moveX_shadow = v_width * HowLongTime / timeline11 + rnd_jaku / 100

                        v_end_time = (HowLongTime + rnd_jaku / 100)
                        row_y = -1
                        sabun = -1
                        For j = 0 To howmanyrow * 2
                            ' A row fits when the previous comment's tail has cleared the right
                            ' edge (row_right <= 0) and that comment ends, per row_left, before
                            ' this one's head reaches the left edge, so a newer and faster comment
                            ' cannot overtake it. Indexes 0 through howmanyrow*2 are searched.
                            If row_right(j) <= 0 And v_moveX_shadow > row_left(j) Then
                                row_y = j
                                sabun = row_y
                                Exit For
                            End If
                        Next j
                        v_moveY = row_y * font_height_all + Int(font_height_org / 4)
                        ' Indexes at or above howmanyrow are half-rows placed between the normal
                        ' rows when allow_05 is 1. sabun records the visual row, so index
                        ' howmanyrow + 2 gives 2.5, and a y of -1 rejects the comment.
                        If row_y >= howmanyrow Then
                            If allow_05 = 1 Then
                                v_moveY = (row_y - howmanyrow) * font_height_all + Int(font_height_all / 2)
                                sabun = row_y - howmanyrow + 0.5
                                If v_moveY > v_height Then v_moveY = -1
                            Else
                                v_moveY = -1
                            End If
                        End If
                        ' row_limit 0 means no limit. Otherwise sabun must be below row_limit -
                        ' 0.5, so row_limit 3 accepts rows 0 to 2 and half-rows 0.5 and 1.5, but
                        ' not 2.5.
                        If v_moveY >= 0 And display_text.Length > 0 And (row_limit = 0 Or sabun < (row_limit - 0.5)) Then
                            ' The comment moves right to left from x = v_width + sec_rnd to -width
                            ' at a fixed y over the dialogue's duration. row_right and row_left
                            ' then hold this comment's tail and end times for later fits.
                            Line = "{\move(" & Int(v_width + sec_rnd) & "," & v_moveY & ",-" & str_width_int & "," & v_moveY & ")}"
                            v_comment = "Dialogue: 0," & i_v_comment_byou & "," & i_v_comment_byou_end & "," & col_str & ",,0000,0000,0000,," & Line & display_text & vbCrLf
                            row_right(row_y) = v_moveX_self
                            row_left(row_y) = v_end_time
                            'MultiThread対応 20140817 Start
                            ReDim Preserve resusortstr(reslastnum)
                            resusortstr(reslastnum).xml = v_comment
                            resusortstr(reslastnum).utime_str = i_v_comment_byou
                            resusortstr(reslastnum).startx = Int(v_width + sec_rnd).ToString
                            reslastnum += 1
                            'MultiThread対応 20140817 End
                        End If
                    End If
                End If
            Next
            testfont.Dispose()
            ' Output is written when any line was produced, or, for "jk-1", as a header-only file
            ' from init_txtass alone.
            If Not (resusortstr Is Nothing) Or targetchannel = "jk-1" Then


                If Not (resusortstr Is Nothing) Then
                    log1write("並べ替えを開始しました")
                    ' The ordering comes from resusortstructure's own comparison, which Array.Sort
                    ' relies on, and the lines are joined in that order.
                    Array.Sort(resusortstr)
                    log1write("並べ替えが終了しました")

                    'assにセット
                    asstext = ""
                    log1write("最終処理をしています")

                    Dim temp2(resusortstr.Length - 1) As String
                    For i = 0 To resusortstr.Length - 1
                        temp2(i) = resusortstr(i).xml
                    Next i
                    asstext = String.Join("", temp2)
                End If
                ' The header from init_txtass(filenamex) always precedes the dialogue lines.
                asstext = init_txtass(filenamex) & asstext
                log1write("ニコニコ実況コメントのass形式への変換が完了しました")

                ' Log inputs are renamed into the same folder, or into WriteFolder when set. The
                ' file takes the header's program name when WriteProgramName is 1, and otherwise
                ' ext is replaced by ass_ext everywhere in the name, so "a.txt.txt" becomes
                ' "a.ass.ass". Other inputs just swap the extension, so "show.ts" becomes
                ' "show.ass".
                If ext = ".xml" Or ext = ".txt" Then
                    Dim filepath As String = ""
                    Dim filename As String = ""
                    dotpos = Math.Max(moviefilename.LastIndexOf("\"), moviefilename.LastIndexOf("/"))
                    If dotpos >= 0 Then
                        filepath = moviefilename.Substring(0, dotpos)
                        filename = moviefilename.Substring(dotpos + 1)
                    Else
                        filepath = ""
                        filename = moviefilename
                    End If

                    If WriteFolder.Length > 0 Then
                        filepath = F_cut_lastyen(WriteFolder)
                    End If
                    If WriteProgramName = 1 And bangumimei.Length > 0 Then
                        filename = filenamefix(bangumimei) & ass_ext
                    Else
                        filename = filename.Replace(ext, ass_ext)
                    End If

                    If filepath.Length > 0 Then
                        moviefilename = filepath & "\" & filename
                    Else
                        moviefilename = filename
                    End If
                Else
                    moviefilename = moviefilename.Substring(0, moviefilename.Length - ext.Length) & ass_ext
                End If

                Dim makeassfilename As String
                Dim makeassfilepath As String
                makeassfilename = moviefilename
                makeassfilepath = System.IO.Path.GetDirectoryName(moviefilename)

                ' A WriteFilename containing "\\" or ":\", or starting with "/", is used as given.
                ' Otherwise it goes in the output folder.
                If WriteFilename.Length > 0 Then
                    If WriteFilename.IndexOf("\\") >= 0 Or WriteFilename.IndexOf(":\") >= 0 Or WriteFilename.StartsWith("/") Then
                        '指定された場所へ・・
                        makeassfilename = WriteFilename
                    ElseIf makeassfilepath.Length > 0 Then
                        makeassfilename = makeassfilepath & "\" & WriteFilename
                    Else
                        makeassfilename = WriteFilename
                    End If
                End If

                Dim saveflg As Integer = 0
                ' The ones digit sets the save rule: 0 or 1 always writes, 2 writes only when the
                ' final name is exactly "TEST.ass", and 3 or more never writes. A str2file result
                ' of 1 is treated as saved.
                If ch_num2 <= 1 Or (ch_num2 = 2 And makeassfilename = "TEST.ass") Then
                    saveflg = str2file(makeassfilename, asstext, "UTF-8")
                End If
                If saveflg = 1 Then
                    log1write(makeassfilename & "として保存しました")
                    makedfile = makeassfilename
                    ' The saved file's date is set to the window end, and makedfile keeps its
                    ' path.
                    F_modify_filedate(makeassfilename, endtime)
                    log1write("【コメント取得時間】 開始日時　" & starttime & "　　終了日時　" & endtime)
                Else
                    If ch_num2 <= 1 Then
                        log1write(moviefilename & "の保存に失敗しました")
                    ElseIf ch_num2 = 2 Then
                        log1write("chapterのみの出力指定ですのでassの保存は行いませんでした")
                    End If
                End If

                ' A tens digit of 1 writes the same text beside the NicoJK log, and Replace swaps
                ' every ".txt" in that path for ".ass".
                If ch_num1 = 1 And txt_text.Length > 0 Then
                    Dim makeassfilename2 As String = txt_text.Replace(".txt", ".ass")
                    saveflg = str2file(makeassfilename2, asstext, "UTF-8")
                    If saveflg = 1 Then
                        log1write(makeassfilename2 & "として保存しました")
                        F_modify_filedate(makeassfilename2, endtime)
                    Else
                        log1write(makeassfilename2 & "の保存に失敗しました")
                    End If
                End If

                ' A chapter file needs a ones digit of 1 or more and a real input; F_make_chapter
                ' gets the original path and the ASS text.
                If ch_num2 >= 1 And moviefilename_org <> "TEST.TEST" Then
                    log1write("コメントファイルからchapterファイル作成を試みます")
                    If asstext.Length > 0 Then
                        F_make_chapter(moviefilename_org, "", asstext)
                    Else
                        log1write("コメントデータがありませんでした")
                    End If
                End If
            Else
                log1write(moviefilename & "にはコメントがありませんでした")
            End If
        Else
            ' The reasons are checked in priority order, and comment text shorter than 20
            ' characters is taken as a failed fetch.
            log1write("ニコニコ実況サーバーから" & targetchannel & "(" & starttime & "～" & endtime & ")のコメント取得に失敗しました")
            If comments_text.Length < 20 Then
                log1write("JkCommentGetterによるログ取得に失敗したようです。ブラウザでニコニコ実況にログインしてみてください")
            ElseIf start_utime = 0 Then
                log1write("ログ形式が不正です。開始時間が取得できませんでした")
            ElseIf ext.Length = 0 Then
                log1write("拡張子がありません")
            ElseIf real_width_multiby = 0 Or real_height_multiby = 0 Or real_kaigyou_multiby = 0 Then
                log1write("倍率指定が不正です。0倍にはできません")
            End If
        End If

        ' f_TextBoxAss gets the ASS text, or an empty string when nothing was converted, which
        ' includes the copy/delete branch.
        f_TextBoxAss = asstext

        Return vreturn


    End Function

    ''' <summary>
    ''' Returns 1 when str looks like multi-line text art, and then sets wmax to its longest line;
    ''' otherwise it returns 0 and leaves wmax unchanged. countstr must report at least 2 of the
    ''' chosen separator before any test runs.
    ''' </summary>
    Public Function check_AA(ByVal str As String, ByRef wmax As String) As Integer
        Dim i As Integer
        Dim count As Integer
        Dim vreturn As Integer

        Dim kaigyou As String
        Dim kai As String()
        Dim targetchar As String
        Dim targetbyte As Integer


        vreturn = 0
        count = 0
        kaigyou = ""
        ' Separator priority is CRLF, then the entity pair, then &#10;, then LF.
        If str.IndexOf(vbCrLf) > 0 Then
            ' IndexOf > 0 means a separator found only at position 0 does not select that kind.
            kaigyou = vbCrLf
        ElseIf str.IndexOf("&#13;&#10;") > 0 Then
            kaigyou = "&#13;&#10;"
        ElseIf str.IndexOf("&#10;") > 0 Then
            kaigyou = "&#10;"
        ElseIf str.IndexOf(vbLf) > 0 Then
            kaigyou = vbLf
        End If

        If kaigyou.Length > 0 AndAlso countstr(str, kaigyou) >= 2 Then
            kai = Split(str, kaigyou)

            ' Overlines, pipes, box lines, slashes, ⊥ or runs of mixed or triple spaces mark the
            ' text as art outright.
            If str.IndexOf("￣") >= 0 Or str.IndexOf("|") >= 0 Or str.IndexOf("＿") >= 0 Or str.IndexOf("／") >= 0 Or str.IndexOf("＼") >= 0 Or str.IndexOf("⊥") >= 0 Or str.IndexOf("━") >= 0 Then
                '確定
                vreturn = 1
            ElseIf str.IndexOf(" 　") >= 0 Or str.IndexOf("　 ") >= 0 Or str.IndexOf("　　　") >= 0 Or str.IndexOf("   ") >= 0 Then
                vreturn = 1
            Else
                Dim kai_len As Integer = 0
                Dim line_count As Integer = 0
                ' Otherwise each piece is trimmed and counted. A non-empty line counts as
                ' symbol-led when its first character, narrowed and lowercased, is one byte in
                ' code page 932 and is not a digit, a Latin letter or a listed half-width kana.
                For i = 0 To kai.Length - 1
                    kai(i) = Trim(kai(i))
                    If kai(i).Length > 0 Then
                        line_count += 1
                        targetchar = kai(i).Substring(0, 1)
                        Try
                            targetchar = StrConv(targetchar, VbStrConv.Narrow, 0).ToLower
                        Catch ex As Exception
                        End Try
                        targetbyte = System.Text.Encoding.GetEncoding(932).GetByteCount(targetchar)
                        If targetbyte = 1 Then
                            '1byte文字
                            If "1234567890abcdefghijklmnopqrstuvwxyzｱｲｳｴｵｶｷｸｹｺｻｼｽｾｿﾀﾁﾂﾃﾄﾅﾆﾇﾈﾉﾊﾋﾌﾍﾎﾏﾐﾑﾒﾓﾔﾕﾖﾗﾘﾙﾚﾛﾜ".IndexOf(targetchar) < 0 Then
                                kai_len += 1
                            End If
                        End If
                    End If
                Next i
                ' The heuristic needs 3 or more non-empty lines, with a symbol-led count of at
                ' least Int(2 * lines / 3): 4 lines need 2, and 6 need 4.
                If line_count >= 3 AndAlso kai_len >= Int((line_count * 2) / 3) Then
                    vreturn = 1
                End If
            End If

            ' wmax gets the first piece with the most characters. The pieces are trimmed only when
            ' the heuristic path ran.
            If vreturn = 1 Then
                Dim kai_len As Integer = 0
                For i = 0 To kai.Length - 1
                    If kai(i).Length > kai_len Then
                        kai_len = kai(i).Length
                        wmax = kai(i)
                    End If
                Next i
            End If
        End If

        Return vreturn
    End Function
End Module
