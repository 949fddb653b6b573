''' <summary>
''' Finds Nico Nico Jikkyo comment data for a recording in one of two ways: it runs an external Ruby
''' comment-fetching command through the command shell, or it reads an existing NicoJK log file.
''' F_set_get_nicoj_value splits a TS path into the shared path and name fields, then maps the
''' stream's service ID to a jk channel number through ch_list. F_get_nicoj_comment builds the shell
''' command from the shared r_cmd* and ruby_cmd settings, changes the process current directory, and
''' returns the captured XML. The log route goes from F_get_nicoj_comment_NicoJKlog through
''' search_NicoJKtxt_file to search_commentfile_in_folder, which picks the log whose file-name
''' timestamp covers a search time.
''' </summary>
Module モジュール_ニコニコ実況コメント取得

    ''' <summary>
    ''' r_cmd2 counts as already absolute when it has a drive separator ":\" or a "\\" prefix;
    ''' otherwise it is appended to ppath, so "tools\" with ppath "C:\app\" gives "C:\app\tools\".
    ''' No separator is added, so ppath must end with a backslash.
    ''' </summary>
    Function F_create_working_dir(r_cmd2 As String, ppath As String) As String
        Dim rtn As String = ""

        If r_cmd2.IndexOf(":\") >= 0 Or r_cmd2.IndexOf("\\") >= 0 Then
            rtn = r_cmd2
        Else
            rtn = ppath & r_cmd2
        End If

        Return rtn
    End Function

    Sub F_set_get_nicoj_value(ByVal s As String)
        Dim i As Integer

        ' The split is made at the last backslash into the shared file_path_ts, which keeps the
        ' trailing backslash, and file_name_ts; a bare name with no backslash leaves the path
        ' empty.
        i = s.LastIndexOf("\")
        If i >= 0 Then
            Try
                file_path_ts = s.Substring(0, i + 1)
                file_name_ts = s.Substring(i + 1)
            Catch ex As Exception
                file_path_ts = ""
                file_name_ts = ""

                ' On failure both shared fields are cleared, so the length check below skips
                ' analysis; dialogs appear only when do_cmdline is 0.
                log1write("不正なファイル名です。" & ex.Message)
                If do_cmdline = 0 Then MsgBox("不正なファイル名です。" & ex.Message)
            End Try

        Else
            file_path_ts = ""
            file_name_ts = s
        End If

        If file_name_ts.Length > 0 Then

            Dim sid As ts_structure

            log1write(file_name_ts & "を解析しています。")
            Dim bangumimei As String = F_get_bangumimei_from_filename(file_name_ts)
            ' Analysis uses the full path s, not just the name; sid.err = 0 means success,
            ' otherwise sid.errstr carries the reason shown to the user.
            sid = F_ts2sid_all(s)


            Dim jkch As String
            jkch = F_sid2jkchannel(sid.sid)

            If sid.err = 0 Then
                ' A jk number of 0 or less means F_sid2jkchannel found no ch_list entry for the
                ' service ID.
                If jkch <= 0 Then
                    log1write("サービスID:" & CStr(sid.sid) & "はニコニコ実況が対応していないチャンネルです")
                    If do_cmdline = 0 Then
                        MsgBox("サービスID:" & CStr(sid.sid) & "はニコニコ実況が対応していないチャンネルです")
                    End If
                Else
                    log1write(file_name_ts & "からの情報をセットしました。")
                    log1write("txt保存先フォルダもjk" + jkch.ToString + "に変更しました。")
                    If do_cmdline = 0 Then
                        MsgBox("コメント取得設定をセットしました")
                    End If
                End If
            Else
                log1write(file_name_ts & "の解析に失敗しました。")
                If do_cmdline = 0 Then MsgBox("TSファイルの解析に失敗しました" & vbCrLf & sid.errstr)
            End If

        End If

    End Sub

    Function F_get_bangumimei_from_filename(ByVal s As String) As String
        Dim i, j As Integer
        Dim rtn As String = ""
        j = s.LastIndexOf("\")
        i = s.LastIndexOf(".")

        ' Both separators must sit past index 0, and a name whose only dot is at index 0 is
        ' returned whole. Without a backslash the extension is cut, so "news.ts" yields "news".
        If j > 0 And i > 0 Then
            rtn = Instr_pickup(s, "\", ".", j, Integer.MaxValue)
        ElseIf i > 0 Then
            rtn = s.Substring(0, i)
        Else
            rtn = s
        End If

        Return rtn
    End Function

    Function F_sid2jkchannel(ByVal sid As Integer) As Integer
        Dim j As Integer
        Dim rtn As Integer = 0

        ' The result is 0 when the lookup finds no match, and callers read that as an unsupported
        ' channel.
        j = Array.IndexOf(ch_list, sid)

        If j >= 0 Then
            rtn = ch_list(j).jkid
        End If

        Return rtn
    End Function


    ' ニコニコ実況コメントの取得
    '【変数】放送局ID   jk1 / jk4 / jk1605178652 etc
    '【変数】コメント取得期間開始 系列入力
    '【変数】コメント取得期間終了 系列入力
    '【変数】取得オプション  None
    '【引数】-s, --start [秒]
    ' -e, --end [秒]    --start と --end は、それぞれコメントを取得する期間の開始・終了時間を秒単位の UNIX タイムスタンプで指定します。これを指定しない場合、デフォルトの期間はまず過去ログからコメントの取得を試みて、過去ログがなければリアルタイムのコメントを対象とします。
    '--start の方は指定しない場合特に制限がかかりません。スレッド作成から 1 年前など極端に昔の時刻を指定するとあまりに巨大なコメントデータになるため、指定は慎重に行う必要があります。デフォルトは現在時刻の 90 分前です。
    '    --end の方はデフォルトで 24 時間後の時刻になります。指定は実質的に放送終了までの時刻を 10 時間後までいくらか超えた程度に行う必要があります。
    '標準出力にコメントデータが出力される
    Function F_get_nicoj_comment(jk_channel As String, startt As Date, endt As Date, opt As String, margin_prev As Integer, margin_after As Integer) As String
        Dim ss As String = ""
        Dim r_start, r_end As String
        Dim p As Process
        Dim rtn As String = ""
        Dim ps As New System.Diagnostics.ProcessStartInfo
        Dim myAssemblyPath As String
        Dim Pos As Integer

        ' Start and end go to the script as fourteen-digit local timestamps, year through seconds;
        ' the UNIX-second options described above are sent only as the -s and -e margins.
        r_start = startt.ToString("yyyyMMddHHmmss")
        r_end = endt.ToString("yyyyMMddHHmmss")

        ' コマンドプロンプトの出力を受け取って処理をしたい場合、
        ' 以下の通り設定します。
        ps.FileName = Environment.GetEnvironmentVariable("ComSpec")

        ' 標準入力を受け付けるかどうか
        ps.RedirectStandardInput = False

        ' 標準出力を受け付けるかどうか
        ps.RedirectStandardOutput = True

        ' シェル機能を使用しない
        ps.UseShellExecute = False

        ' コンソールウィンドウを開かない
        ps.CreateNoWindow = True

        ' The folder of the running assembly, kept with its trailing backslash, is the fallback
        ' working directory and the base for a relative r_cmd2.
        myAssemblyPath = System.Reflection.Assembly.GetExecutingAssembly().Location
        If myAssemblyPath.Length > 0 Then
            Pos = myAssemblyPath.LastIndexOf("\")
            If Pos >= 0 Then
                myAssemblyPath = myAssemblyPath.Substring(0, Pos + 1)
            Else
                myAssemblyPath = ""
            End If
        End If

        Dim workdir As String = ""

        ' When r_cmd3 is set, ruby_cmd is rebuilt from r_cmd1 and r_cmd3, and each part is quoted
        ' only if it contains a space: "C:\Ruby 3\ruby.exe" with "jkcg.rb" becomes a quoted
        ' interpreter followed by the bare script. If the working folder cannot be entered, the
        ' assembly folder is used instead.
        If r_cmd3.Length > 0 Then
            workdir = F_cut_lastyen(F_create_working_dir(r_cmd2, myAssemblyPath))
            Try
                System.IO.Directory.SetCurrentDirectory(workdir)
                ps.WorkingDirectory = workdir
            Catch ex As Exception
                System.IO.Directory.SetCurrentDirectory(myAssemblyPath)
                ps.WorkingDirectory = myAssemblyPath
            End Try

            If r_cmd1.IndexOf(" ") >= 0 And r_cmd3.IndexOf(" ") >= 0 Then
                ruby_cmd = """" & r_cmd1 & """" & " " & """" & r_cmd3 & """"
            ElseIf r_cmd1.IndexOf(" ") >= 0 Then
                ruby_cmd = """" & r_cmd1 & """" & " " & r_cmd3
            ElseIf r_cmd3.IndexOf(" ") >= 0 Then
                ruby_cmd = r_cmd1 & " " & """" & r_cmd3 & """"
            Else
                ruby_cmd = r_cmd1 & " " & r_cmd3
            End If

        ElseIf ruby_cmd.Length > 0 Then
            System.IO.Directory.SetCurrentDirectory(myAssemblyPath)
            ps.WorkingDirectory = F_cut_lastyen(myAssemblyPath)
        Else
            log1write("iniに記載されたrubyコマンドを確認してください[A]")
            If do_cmdline = 0 Then MsgBox("iniに記載されたrubyコマンドを確認してください[A]")
        End If

        ' r_current and r_working, when non-empty, override the current directory and the child's
        ' working directory chosen above.
        If r_current.Length > 0 Then
            System.IO.Directory.SetCurrentDirectory(r_current)
        End If

        If r_working.Length > 0 Then ps.WorkingDirectory = r_working

        ' The command runs through cmd /c so that ruby_cmd can be a full command line; the
        ' arguments are channel, start, end and opt, followed by -s and -e only when a margin is
        ' nonzero.
        ps.Arguments = "/c " & ruby_cmd & " " & jk_channel & " " & r_start & " " & r_end & " " & opt

        If margin_prev <> 0 Then
            ps.Arguments &= " -s " & margin_prev
        End If

        If margin_after <> 0 Then
            ps.Arguments &= " -e " & margin_after
        End If

        ' Output is decoded as UTF-8 so that Japanese comment text survives.
        ps.StandardOutputEncoding = System.Text.Encoding.UTF8

        Try
            log1write("　作業フォルダ　　=" & ps.WorkingDirectory)
            log1write("　カレントフォルダ=" & System.IO.Directory.GetCurrentDirectory)
            log1write("　実行コマンド　　=" & ps.Arguments)
        Catch ex As Exception

        End Try

        ' Standard output is read to the end before WaitForExit, because waiting first can stall
        ' once the child fills the pipe buffer; a failed start leaves ss empty.
        Try
            ' アプリの実行開始
            p = Process.Start(ps)

            ' 標準出力の読み取り
            ss = p.StandardOutput.ReadToEnd()


            ' プロセスが終了するまで待機する
            p.WaitForExit()
            p.Close()
        Catch ex As Exception
            log1write("iniに記載されたrubyコマンドを確認してください[B]")
            If do_cmdline = 0 Then MsgBox("iniに記載されたrubyコマンドを確認してください[B]")
        End Try
        ' F_set_ppath4program runs whether or not the command succeeded, after the current
        ' directory was changed above.
        F_set_ppath4program()

        ' Anything printed before the XML declaration is dropped so the result starts at "<?xml".
        ' Output without a declaration is returned unchanged, and an empty string means nothing
        ' was captured.
        If ss.IndexOf("<?xml") >= 0 Then
            ss = ss.Substring(ss.IndexOf("<?xml"))
        End If

        rtn = ss

        Return rtn
    End Function

    Function F_get_nicoj_comment_NicoJKlog(fullpathfilename As String, jk_channel As String, d_start As Date, d_end As Date, ByRef txtfilename As String) As String
        Dim rtn As String = ""
        Dim c As String


        ' txtfilename is set only when a log file is found; on any miss the function returns an
        ' empty string and leaves txtfilename untouched.
        If folder_exist(NicoJK_path) = 1 Then
            c = search_NicoJKtxt_file(fullpathfilename, jk_channel, d_start, d_end)

            If c.Length > 0 Then
                rtn = file2str(c, "UTF-8")
                log1write("NicoJKログファイル：" & c & " からコメントデータを読み込みました")
                txtfilename = c
            End If
        Else
            log1write("【エラー】NicoJKログフォルダ " & NicoJK_path & "が見つかりません")
        End If

        Return rtn
    End Function

    Function search_NicoJKtxt_file(fullpathfilename As String, jk_channel As String, d_start As Date, d_end As Date) As String
        Dim rtn As String = ""

        If jk_channel.Length > 0 Then
            Dim search_utime As Integer = 0
            Try
                Dim starttime2, endtime2 As Integer
                ' Both times are shifted back nine hours. With valid bounds the search time is
                ' their midpoint, so start 1000 and end 4600 give 2800, and the creation-time
                ' fallback is skipped.
                starttime2 = time2unix(d_start) - 9 * 3600
                endtime2 = time2unix(d_end) - 9 * 3600

                If starttime2 > 0 And endtime2 > starttime2 Then
                    search_utime = starttime2 + (endtime2 - starttime2) / 2
                    GoTo foundit
                End If

                ' Without a usable range, the search time is the recording file's creation time,
                ' shifted the same way plus four minutes. If that also fails, the time stays 0 and
                ' no search is made.
                If file_exist(fullpathfilename) = 1 Then
                    search_utime = time2unix(System.IO.File.GetCreationTime(fullpathfilename)) - 9 * 3600 + 4 * 60
                End If

            Catch ex As Exception
                search_utime = 0
            End Try
foundit:
            If search_utime > 0 Then
                ' Logs live in a subfolder named after the channel, such as NicoJK_path\jk1.
                rtn = search_commentfile_in_folder(NicoJK_path & "\" & jk_channel, search_utime)
            End If
        End If

        Return rtn
    End Function


    Function search_commentfile_in_folder(commentfolder As String, starttime As Integer) As String
        Dim rtn As String = ""
        Dim files() As String
        Dim i, n As Integer

        ' A channel without its folder finds no log, so the caller goes on to JKCommentGetter.
        If folder_exist(commentfolder) = 1 Then files = System.IO.Directory.GetFiles(commentfolder, "*.txt")
        If Not files Is Nothing Then
            For i = 0 To files.Length - 1
                ' Val reduces each file name to its leading number, so a non-numeric name becomes
                ' "0" and any text after the number is lost; the chosen path is rebuilt as that
                ' number plus ".txt".
                files(i) = Val(System.IO.Path.GetFileName(files(i))).ToString
            Next
            n = files.Length
            ReDim Preserve files(n)
            ' A sentinel far in the future is appended so that the last real log also has an upper
            ' bound in the pairwise scan.
            files(n) = (time2unix(C_DAY2038) - 9 * 3600).ToString
            Array.Sort(files)
            For i = 0 To files.Length - 2
                ' The log picked is the one with the latest start not after starttime. With logs
                ' 1000 and 5000 and a search time of 2800, 1000.txt is selected because 2800 -
                ' 1000 is under 24 hours; a gap of a day or more, or a zero value, gives no file.
                If starttime >= Val(files(i)) And starttime < Val(files(i + 1)) Then
                    If (starttime - Val(files(i))) < 24 * 3600 Then
                        If Val(files(i)) > 0 Then
                            rtn = commentfolder & "\" & files(i) & ".txt"
                        End If
                    End If
                    Exit For
                End If
            Next
        End If

        Return rtn
    End Function

End Module
