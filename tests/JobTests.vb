''' <summary>
''' 利用者と同じくstubs/startでプログラムを起動して各ジョブを確かめる
''' </summary>
Public Class JobTests

    ' 2013/11/15 21:00:00 (日本時間)
    Const T0 As Integer = 1384516800

    ''' <summary>
    ''' The user's settings must survive a restart; the test seeds an ini line and two form_status
    ''' values, opens and closes the window once, then checks the log and the rewritten status file.
    ''' </summary>
    <Fact>
    Public Sub 起動すると設定を読み込み閉じるとform_statusを保存して次の起動で復元する()
        Dim dir As String = program_folder()
        ' The ini is appended to rather than overwritten, so any lines program_folder already put
        ' there stay in place.
        File.AppendAllText(Path.Combine(dir, "NicoConvAss.ini"), "NicoJK_path = " & dir & vbCrLf, sjis)
        File.WriteAllText(Path.Combine(dir, "form_status.txt"), "TextBoxDelay = 1.5" & vbCrLf & "ComboBoxAss2Chapter = 2 chapterのみ" & vbCrLf, sjis)

        ' An empty argument string opens the window with no job, so this is the only run; the
        ' asserts that follow look at what it wrote on close.
        use_window(dir, "")

        Dim log As String = File.ReadAllText(Path.Combine(dir, "NicoConvAss.log"), sjis)
        Assert.Contains("NicoJKログフォルダとして" & dir & "をセットしました", log)
        Assert.DoesNotContain("【エラー】", log)
        Dim status As String = File.ReadAllText(Path.Combine(dir, "form_status.txt"), sjis)
        Assert.Contains("TextBoxDelay = 1.5" & vbCrLf, status)
        Assert.Contains("ComboBoxAss2Chapter = 2 chapterのみ" & vbCrLf, status)
        ' TextBoxExt was not seeded, so finding it proves the whole form is written back on close,
        ' not just the lines that were read in.
        Assert.Contains("TextBoxExt = .ass" & vbCrLf, status)
    End Sub

    <Fact>
    Public Sub 字幕表示テストは設定どおりのTEST_assと黒いTEST_jpgを作り再生ソフトで開く()
        Dim dir As String = program_folder()
        Dim vlc As String = Path.Combine(Path.GetDirectoryName(start_program_path()), "vlc.exe")
        File.WriteAllText(Path.Combine(dir, "form_status.txt"), "TextBoxVwidth = 1440" & vbCrLf & "TextBoxVheight = 1080" & vbCrLf &
                          "TextBoxOutline = 1" & vbCrLf & "TextBoxShadow = 5" & vbCrLf & "TextBoxVLC = " & vlc & vbCrLf, sjis)
        ' The player path points at vlc.exe beside the start program, and p is kept so its
        ' standard output can be read once the window has closed.
        Dim p As Process = use_window(dir, "", Sub(window)
            click(window, 600, 300)     ' Button12 右側の設定欄を開く
            click(window, 691, 256)     ' Button1 字幕表示テスト
        End Sub)

        ' The player's output must name the image and the subtitle file and match the number of
        ' Dialogue lines actually written to TEST.ass.
        Assert.Contains("TEST.jpg: TEST.ass Dialogue " & dialogues(Path.Combine(dir, "TEST.ass")).Length, p.StandardOutput.ReadToEnd())
        ' In the ASS Style fields the trailing 1,1,5 are border style, outline and shadow, so
        ' outline 1 and shadow 5 come from the seeded TextBoxOutline and TextBoxShadow.
        Assert.Contains("Style: white,MS PGothic,28,&H00FFFFFF,&H00FFFFFF,&H00000000,&H00000000,-1,0,0,0,200,200,0,0.00,1,1,5,", File.ReadAllText(Path.Combine(dir, "TEST.ass")))
        Using jpg As New Drawing.Bitmap(Path.Combine(dir, "TEST.jpg"))
            Assert.Equal(New Drawing.Size(1440, 1080), jpg.Size)
        End Using
    End Sub

    <Fact>
    Public Sub NicojCatchのxmlをヘッダーの開始時刻からassにする()
        Dim dir As String = program_folder()
        Dim xml As String = Path.Combine(dir, "log.xml")
        ' The info header carries the broadcast start and end as UNIX seconds (T0 to T0+120); the
        ' two chats at T0+5 and T0+9 should land at 5 s and 9 s.
        File.WriteAllText(xml, "<packet>" & vbCrLf & "<info id=""NicojCatch:1:2 テスト番組[jk1](" & T0 & "-" & (T0 + 120) & ")</info>" & vbCrLf &
                          chat(T0 + 5, "184", "こんにちは") & chat(T0 + 9, "red", "赤い") & "</packet>" & vbCrLf)

        run_program(dir, xml)

        Dim ass As String = File.ReadAllText(Path.Combine(dir, "log.ass"))
        Assert.Contains("PlayResX: 1440" & vbCrLf, ass)
        ' ASS colours are &HAABBGGRR, so &H000000FF is opaque red; the "red" command on the second
        ' chat produces this extra style.
        Assert.Contains("Style: red,MS PGothic,28,&H000000FF,", ass)
        Dim d() As String = dialogues(Path.Combine(dir, "log.ass"))
        Assert.Equal(2, d.Length)
        Assert.StartsWith("Dialogue: 0,0:00:05.", d(0))
        Assert.EndsWith("こんにちは", d(0))
        Assert.StartsWith("Dialogue: 0,0:00:09.", d(1))
        Assert.Contains(",red,", d(1))
    End Sub

    <Fact>
    Public Sub ヘッダーのないログは日付属性か番組開始日時と録画前マージンからassにする()
        Dim dir As String = program_folder()
        Dim txt As String = Path.Combine(dir, "plain.txt")
        ' Without an info header, times come either from the chats themselves or from the
        ' -tx_starttime and -tx_margin switches.
        File.WriteAllText(txt, chat(T0, "184", "最初") & chat(T0 + 30, "184", "最後"))

        run_program(dir, txt)
        Dim d() As String = dialogues(Path.Combine(dir, "plain.ass"))
        ' With no switches, the first chat at T0 lands at 0 s and the one at T0+30 at 30 s.
        Assert.StartsWith("Dialogue: 0,0:00:00.", d(0))
        Assert.StartsWith("Dialogue: 0,0:00:30.", d(1))
        ' This log gets PlayResX 1920, while the NicojCatch log above gets 1440.
        Assert.Contains("PlayResX: 1920" & vbCrLf, File.ReadAllText(Path.Combine(dir, "plain.ass")))

        ' Start 20:59:50 minus a 5-second margin gives 20:59:45, so the chat at 21:00:00 lands at
        ' 15 s and the one at T0+30 at 45 s.
        run_program(dir, "-tx_starttime 20131115205950 -tx_margin 5 " & txt)
        d = dialogues(Path.Combine(dir, "plain.ass"))
        Assert.StartsWith("Dialogue: 0,0:00:15.", d(0))
        Assert.StartsWith("Dialogue: 0,0:00:45.", d(1))
    End Sub

    <Fact>
    Public Sub chapter指定でコメントの多い秒をchapterファイルにする()
        Dim dir As String = program_folder()
        Dim xml As String = Path.Combine(dir, "prog.xml")
        Dim text As New StringBuilder("<packet>" & vbCrLf & "<info id=""NicojCatch:1:2 番組[jk1](" & T0 & "-" & (T0 + 300) & ")</info>" & vbCrLf)
        ' There is one ordinary chat every second for 200 s, and second 100 gets eight extra, so
        ' it holds nine chats and is the busiest second.
        For i As Integer = 0 To 199
            text.Append(chat(T0 + i, "184", "ふつう"))
            If i = 100 Then text.Append(String.Concat(Enumerable.Repeat(chat(T0 + i, "184", "キター"), 8)))
        Next
        File.WriteAllText(xml, text.ToString)

        ' The burst is at 100 s and chapterbuf moves the chapter 3 s earlier, giving CHAPTER02 at
        ' 00:01:37; the first chapter is always at zero and is named after the first comment text.
        run_program(dir, "-chapter 1 -chapterbuf 3 " & xml)
        Assert.True(File.Exists(Path.Combine(dir, "prog.ass")))
        Assert.Equal({"CHAPTER01=00:00:00.000", "CHAPTER01NAME=ふつう", "CHAPTER02=00:01:37.000"},
                     File.ReadAllLines(Path.Combine(dir, "prog.chapter"), sjis).Take(3))

        ' Both outputs are removed first, so the existence checks below only reflect what the
        ' -chapter 2 run writes.
        File.Delete(Path.Combine(dir, "prog.ass"))
        File.Delete(Path.Combine(dir, "prog.chapter"))
        ' Mode 2 writes only the chapter file and logs that it skipped the ass.
        Dim log As String = run_program(dir, "-chapter 2 " & xml)
        Assert.Contains("chapterのみの出力指定ですのでassの保存は行いませんでした", log)
        Assert.False(File.Exists(Path.Combine(dir, "prog.ass")))
        Assert.True(File.Exists(Path.Combine(dir, "prog.chapter")))
    End Sub

    <Fact>
    Public Sub halflineは0_5行表示だけを切り替え下コメは変えない()
        Dim dir As String = program_folder()
        Dim xml As String = Path.Combine(dir, "log.xml")
        File.WriteAllText(xml, "<packet>" & vbCrLf & "<info id=""NicojCatch:1:2 番組[jk1](" & T0 & "-" & (T0 + 60) & ")</info>" & vbCrLf & chat(T0 + 5, "shita", "した"))

        ' The log line proves the switch was parsed.
        Dim log As String = run_program(dir, "-halfline 1 " & xml)

        Assert.Contains("パラメータ：halfline=1", log)
        ' A bottom comment without -shita still scrolls, starting its \move at x=1440, so halfline
        ' does not touch it.
        Assert.Contains("{\move(1440,", dialogues(Path.Combine(dir, "log.ass"))(0))
    End Sub

    <Fact>
    Public Sub TS録画をNicoJKログフォルダのコメントでassにしc2vfとc2tdでログを写して消す()
        Dim dir As String = program_folder()
        Dim jk1 As String = Path.Combine(dir, "NicoJK", "jk1")
        Directory.CreateDirectory(jk1)
        ' The NicoJK log is named after a UNIX time 10 s before the recording starts, inside the
        ' jk1 channel folder that the ini now points at.
        Dim nicojklog As String = Path.Combine(jk1, (T0 - 10) & ".txt")
        File.WriteAllText(nicojklog, chat(T0 + 3, "184", "NicoJKから") & chat(T0 + 50, "184", "二つ目"))
        File.AppendAllText(Path.Combine(dir, "NicoConvAss.ini"), "NicoJK_path = " & Path.Combine(dir, "NicoJK") & vbCrLf, sjis)
        Dim ts As String = Path.Combine(dir, "rec.ts")
        ' write_ts is given the channel 1024, the start 21:00:00 (equal to T0) and 120 s; the chat
        ' at T0+3 should then land at 3 s and the one at T0+50 should also be kept.
        write_ts(ts, 1024, New DateTime(2013, 11, 15, 21, 0, 0), 120)

        run_program(dir, "-nicojk 1 -chapter 10 " & ts)
        Dim d() As String = dialogues(Path.Combine(dir, "rec.ass"))
        Assert.Equal(2, d.Length)
        Assert.StartsWith("Dialogue: 0,0:00:03.", d(0))
        Assert.Contains("PlayResX: 1440" & vbCrLf, File.ReadAllText(Path.Combine(dir, "rec.ass")))
        ' -chapter 10 also leaves an ass with both dialogues beside the NicoJK log itself.
        Assert.Equal(2, dialogues(Path.ChangeExtension(nicojklog, ".ass")).Length)

        ' The second run adds -c2vf and -c2td: the log text must be copied to rec.txt next to the
        ' video and the NicoJK original must be deleted.
        run_program(dir, "-nicojk 1 -c2vf 1 -c2td 1 " & ts)
        Assert.Contains("NicoJKから", File.ReadAllText(Path.Combine(dir, "rec.txt")))
        Assert.False(File.Exists(nicojklog))
    End Sub

    <Fact>
    Public Sub TS録画をJKCommentGetterで取得したコメントでassにする()
        Dim dir As String = program_folder()
        Dim logs As String = Path.Combine(dir, "jkcg")
        Directory.CreateDirectory(Path.Combine(logs, "jk101"))
        ' The recording covers T0 to T0+60, so only the chat at T0+20 falls inside it; the ones at
        ' -100 s and +200 s must be dropped.
        File.WriteAllText(Path.Combine(logs, "jk101", "log.xml"), chat(T0 - 100, "184", "前") & chat(T0 + 20, "184", "BS1の") & chat(T0 + 200, "184", "後"))
        Dim ts As String = Path.Combine(dir, "bs.ts")
        write_ts(ts, 101, New DateTime(2013, 11, 15, 21, 0, 0), 60)
        ' NicoJKログフォルダにjk101のフォルダが無ければJKCommentGetterで取得する
        File.AppendAllText(Path.Combine(dir, "NicoConvAss.ini"), "NicoJK_path = " & dir & vbCrLf, sjis)

        ' The logs folder is passed as the third argument, and it holds the jk101 folder that the
        ' JKCommentGetter path is expected to read.
        Dim log As String = run_program(dir, "-nicojk 1 " & ts, logs)

        ' NicoJK_path points at dir, which has no jk101 folder, so the NicoJK attempt must fail
        ' first and fall back to JKCommentGetter.
        Assert.Contains("NicoJKログからのニコニコ実況コメント取得に失敗しました", log)
        Assert.Contains("JKCommentGetterを使用してのニコニコ実況コメント取得が完了しました", log)
        Dim d() As String = dialogues(Path.Combine(dir, "bs.ass"))
        Assert.Single(d)
        Assert.StartsWith("Dialogue: 0,0:00:20.", d(0))
        Assert.Contains("PlayResX: 1920" & vbCrLf, File.ReadAllText(Path.Combine(dir, "bs.ass")))
    End Sub

    <Fact>
    Public Sub 放送局名と開始終了日時でコメントを取得してassにする()
        Dim dir As String = program_folder()
        Dim logs As String = Path.Combine(dir, "jkcg")
        Directory.CreateDirectory(Path.Combine(logs, "jk1"))
        File.WriteAllText(Path.Combine(logs, "jk1", "log.txt"), chat(T0 + 10, "184", "総合") & chat(T0 + 100, "184", "範囲外"))

        ' There is no recording here; the channel name and a start time equal to T0 select jk1,
        ' and with -jkcg_endtime 60 the chat at T0+100 falls outside the range.
        run_program(dir, "-jkcg_chname NHK総合 -jkcg_starttime 20131115210000 -jkcg_endtime 60 " & Path.Combine(dir, "out.mp4"), logs)

        Dim d() As String = dialogues(Path.Combine(dir, "out.ass"))
        Assert.Single(d)
        Assert.StartsWith("Dialogue: 0,0:00:10.", d(0))
    End Sub

    <Fact>
    Public Sub スラッシュで区切ったログのパスでも保存先フォルダ_番組名_出力ファイル名の場所に保存する()
        Dim dir As String = program_folder()
        Dim logdir As String = Path.Combine(dir, "logs")
        Dim outdir As String = Path.Combine(dir, "out")
        Directory.CreateDirectory(logdir)
        Directory.CreateDirectory(outdir)
        Dim xml As String = Path.Combine(logdir, "log.xml")
        File.WriteAllText(xml, "<packet>" & vbCrLf & "<info id=""NicojCatch:1:2 テスト番組[jk1](" & T0 & "-" & (T0 + 60) & ")</info>" & vbCrLf & chat(T0 + 5, "184", "a"))

        ' Three runs against one log check the output location: first the write folder, then the
        ' program name from the header, then an explicit file name.
        run_program(dir, "-tx_writefolder " & outdir & " " & xml)
        run_program(dir, "-tx_programname 1 " & xml)
        run_program(dir, "-wfilename " & Path.Combine(outdir, "named.ass") & " " & xml)

        Assert.True(File.Exists(Path.Combine(outdir, "log.ass")))
        ' With -tx_programname the file is named after the header's program name and is saved next
        ' to the log, because no write folder is given in this run.
        Assert.True(File.Exists(Path.Combine(logdir, "テスト番組.ass")))
        Assert.True(File.Exists(Path.Combine(outdir, "named.ass")))
    End Sub

    <Fact>
    Public Sub 表示設定は上下コメの固定_色_透明度_行数_表示期間_Delayをassに反映する()
        Dim dir As String = program_folder()
        Dim xml As String = Path.Combine(dir, "log.xml")
        Dim text As New StringBuilder("<packet>" & vbCrLf & "<info id=""NicojCatch:1:2 番組[jk1](" & T0 & "-" & (T0 + 120) & ")</info>" & vbCrLf)
        For i As Integer = 1 To 6
            text.Append(chat(T0 + 5, "184", "同時" & i))
        Next
        File.WriteAllText(xml, text.Append(chat(T0 + 10, "ue", "うえ") & chat(T0 + 11, "shita", "した") & chat(T0 + 12, "green", "緑")).ToString)
        Dim ass As String = Path.Combine(dir, "log.ass")
        ' Dialogue: 0,開始,終了,色,,0000,0000,0000,,{\move(x1,y1,x2,y2)}文字列
        Dim parse = Function() dialogues(ass).Select(Function(l) Regex.Match(l, "^Dialogue: 0,([\d:.]+),([\d:.]+),(\w+),,0000,0000,0000,,\{\\move\((\d+),(\d+),(-?\d+),(\d+)\)\}(.*)$")).ToArray
        Dim seconds = Function(m As Match, g As Integer) TimeSpan.Parse(m.Groups(g).Value).TotalSeconds

        run_program(dir, xml)
        Dim plain() As Match = parse()
        Assert.Contains("Style: white,MS PGothic,28,&H00FFFFFF,&H00FFFFFF,&H00000000,&H00000000,", File.ReadAllText(ass))
        ' Nine lines are the six simultaneous chats plus the top, bottom and green chats.
        Assert.Equal(9, plain.Length)
        ' By default every comment stays on screen 6 seconds, with a tolerance of 2 decimal
        ' places.
        Assert.All(plain, Sub(m) Assert.Equal(6.0, seconds(m, 2) - seconds(m, 1), 2))
        ' The six chats at the same second must each get their own row, so their y1 values are all
        ' different.
        Assert.Equal(6, plain.Where(Function(m) m.Groups(8).Value.StartsWith("同時")).Select(Function(m) m.Groups(5).Value).Distinct.Count)
        Assert.Equal("green", plain(8).Groups(3).Value)
        ' Index 6 is the top comment; without -ue its x1 and x2 differ, so it scrolls.
        Assert.NotEqual(plain(6).Groups(4).Value, plain(6).Groups(6).Value)

        run_program(dir, "-ue 1 -shita 1 -color 1 -colorstr red,blue -opacity 128 -rowlimit 2 -viewtime 4 -delay 2 " & xml)
        Dim d() As Match = parse()
        ' An opacity of 128 is hex 80, and it appears as the alpha byte of every style colour.
        Assert.Contains("Style: white,MS PGothic,28,&H80FFFFFF,&H80FFFFFF,&H80000000,&H80000000,", File.ReadAllText(ass))
        Assert.All(d, Sub(m) Assert.Equal(4.0, seconds(m, 2) - seconds(m, 1), 2))
        Assert.All(d, Sub(m) Assert.Contains(m.Groups(3).Value, {"red", "blue"}))
        ' With -rowlimit 2 only the first two of the six simultaneous chats fit; the top, bottom
        ' and coloured ones are still kept.
        Assert.Equal({"同時1", "同時2", "うえ", "した", "緑"}, d.Select(Function(m) m.Groups(8).Value))
        ' -delay 2 moves the first chat from 5 s to 7 s.
        Assert.Equal(7, Int(seconds(d(0), 1)))
        Dim ue As Match = d(2), shita As Match = d(3)
        ' With -ue and -shita set, the fixed comments have identical start and end points in their
        ' \move.
        Assert.Equal({ue.Groups(4).Value, ue.Groups(5).Value, shita.Groups(4).Value, shita.Groups(5).Value}, {ue.Groups(6).Value, ue.Groups(7).Value, shita.Groups(6).Value, shita.Groups(7).Value})
        ' A smaller y means higher on screen, so the top comment must sit above the bottom one.
        Assert.True(Val(ue.Groups(5).Value) < Val(shita.Groups(5).Value))
    End Sub

    <Fact>
    Public Sub ファイル名のないスイッチは設定と画面の欄を変えて記録しウィンドウを開いたままにする()
        Dim dir As String = program_folder()
        ' Switches with no file name only fill in the form; the window stays open, and closing it
        ' writes the values to form_status.
        use_window(dir, "-width 1280 -ue 1 -shita 1 -halfline 0 -color 1 -colorstr red,blue -fontsize 36 -fontscale 150:120 -delay -2.5 " &
                          "-rowlimit 3 -viewtime 4 -tx_margin 5 -tx_programname 1 -tx_writefolder " & dir & " -tx_starttime 20131115210000 " &
                          "-opacity 128 -random1sec 1 -ext srt -wfilename out.ass -nicojk 1 -chapter 11 -chapterbuf 5 -waitstart 3 -c2vf 1 -c2td 1")

        Dim status As String = File.ReadAllText(Path.Combine(dir, "form_status.txt"), sjis)
        ' A width of 1280 alone gives a height of 720, the matching 16:9 size.
        For Each line As String In {"TextBoxVwidth = 1280", "TextBoxVheight = 720", "allow_ue = true", "allow_shita = true", "allow_05 = false", "color_random_on = true",
                                    "TextBoxColor = red,blue", "ComboBoxFontsize = 36", "TextBoxScaleX = 150", "TextBoxScaleY = 120", "TextBoxDelay = -2.5",
                                    "TextBoxRowlimit = 3", "TextBoxHowlong = 4", "TextBoxMargin = 5", "WriteProgramName = true", "TextBoxWriteFolder = " & dir,
                                    "TextBoxToumeido = 128", "ComboBox1sec = 1", "TextBoxExt = srt", "TextBoxFilename = out.ass", "NicoJK_first = true",
                                    "ComboBoxAss2Chapter = 11 ass&chapter + NicoJKフォルダにass", "TextBoxChapterBufsec = 5"}
            Assert.Contains(line & vbCrLf, status)
        Next
        Dim log As String = File.ReadAllText(Path.Combine(dir, "NicoConvAss.log"), sjis)
        ' Opacity 128 is logged as visibility=80 (hex), and the two scales are logged with percent
        ' signs.
        For Each param As String In {"width=1280", "fontscale=150% :120%", "delay=-2.5", "tx_starttime=20131115210000", "visibility=80", "chapter=11",
                                     "waitstart=3", "c2vf=1", "c2td=1"}
            Assert.Contains("パラメータ：" & param & vbCrLf, log)
        Next
    End Sub

    <Fact>
    Public Sub プリセットは解像度に合う行を示して読み込み_変えた数値をmodify_fontに書き込む()
        Dim dir As String = program_folder()
        use_window(dir, "", Sub(window)
            click(window, 600, 300)     ' Button12 右側の設定欄を開く
            click(window, 400, 71)      ' Button13 1440x1080
            Assert.Equal("該当有り：modify_font.txt 1行目", control_text(window, 309, 113))
            click(window, 863, 72)      ' Button10 プリセットを読み込む
            type_text(window, 1120, 197, "7")   ' シャドウ
            click(window, 748, 305)     ' Button7 modify_font.txtに追加・修正
            click_named("Yes")
        End Sub)

        Assert.Contains("TextBoxXMB = 1.5" & vbCrLf & "TextBoxYMB = 1.15" & vbCrLf & "TextBoxYMB2 = 1.5" & vbCrLf, File.ReadAllText(Path.Combine(dir, "form_status.txt"), sjis))
        ' The preset line read by the JKCommentGetter test ends in 4; after typing 7 in the shadow
        ' box, only that last field changes.
        Assert.Equal("1440x1080,28,200,1.5,1.15,1.5,0,0,7", File.ReadAllLines(Path.Combine(dir, "modify_font.txt"), sjis)(0))
    End Sub

    <Fact>
    Public Sub 標準はランダム色の欄を標準の色一覧に戻す()
        Dim dir As String = program_folder()
        File.WriteAllText(Path.Combine(dir, "form_status.txt"), "TextBoxColor = red,blue" & vbCrLf, sjis)
        use_window(dir, "", Sub(window)
            click(window, 477, 268)     ' Button16 標準
            click_named("Yes")
        End Sub)

        ' The default button replaces the seeded red,blue with the full built-in colour list once
        ' the dialog is confirmed.
        Assert.Contains("TextBoxColor = pink,orange,yellow,green,cyan,purple,pink2,orange2,green2,cyan2,blue2" & vbCrLf, File.ReadAllText(Path.Combine(dir, "form_status.txt"), sjis))
    End Sub

    <Fact>
    Public Sub 保存先フォルダは選択画面で選んだフォルダになる()
        Dim dir As String = program_folder()
        Dim home As String = Path.Combine(dir, "home")
        Directory.CreateDirectory(home)
        use_window(dir, "", Sub(window)
            click(window, 394, 551)     ' Button2
            ' home is passed to use_window as its last argument, and the dialog's second tree row
            ' is labelled HOME, so choosing it yields that folder.
            click(find_window("Browse For Folder"), 100, 86)    ' 木の2行目 Personal (HOME)
            click_named("OK")
        End Sub, home)

        Assert.Contains("TextBoxWriteFolder = " & home & vbCrLf, File.ReadAllText(Path.Combine(dir, "form_status.txt"), sjis))
    End Sub

    <Fact>
    Public Sub 番組開始日時は現在で埋まり上下キーでカーソルの欄を動かしクリアで空になる()
        Dim dir As String = program_folder()
        use_window(dir, "", Sub(window)
            click(window, 245, 525)     ' Button5 現在
            ' The box is parsed back as a date, and the Now button must have filled it within the
            ' last 60 seconds.
            Dim t As DateTime = DateTime.Parse(box_text(window, 160, 527))
            Assert.InRange((DateTime.Now - t).TotalSeconds, 0, 60)
            ' In yyyy/MM/dd HH:mm:ss, 11 Right presses pass the date and the space and put the
            ' cursor before the hour; Up adds one hour, wrapping 23 to 00 without touching the
            ' date.
            run_tool("xdotool", "key Home" & String.Concat(Enumerable.Repeat(" Right", 11)) & " Up")     ' 時の前で↑
            Assert.Equal(String.Format("{0:yyyy/MM/dd} {1:00}:{0:mm:ss}", t, (t.Hour + 1) Mod 24), box_text(window, 160, 527))
            ' 14 presses also pass "HH:" and put the cursor before the minutes; Down subtracts one
            ' minute, wrapping 00 to 59, and keeps the hour set just before.
            run_tool("xdotool", "key Home" & String.Concat(Enumerable.Repeat(" Right", 14)) & " Down")   ' 分の前で↓
            Assert.Equal(String.Format("{0:yyyy/MM/dd} {1:00}:{2:00}:{0:ss}", t, (t.Hour + 1) Mod 24, (t.Minute + 59) Mod 60), box_text(window, 160, 527))
            click(window, 289, 525)     ' Button6 クリア
            Assert.Equal("", box_text(window, 160, 527))
        End Sub)
    End Sub

    <Fact>
    Public Sub JKCommentGetter動作テストはrubyとスクリプトを確かめて試しのバッチを書きプログラムのフォルダに戻る()
        Dim dir As String = program_folder()
        Dim bat As String = Path.Combine(Path.GetDirectoryName(start_program_path()), "JKCommentGetter_test.bat")
        ' The bat is deleted first so the content check below only sees what this run writes.
        File.Delete(bat)
        use_window(dir, "", Sub(window)
            click(window, 600, 300)     ' Button12 右側の設定欄を開く
            click(window, 727, 409)     ' Button11 JKCommentGetter動作テスト
            click(window, 400, 71)      ' Button13 1440x1080
            click(window, 863, 72)      ' Button10 プリセットを読み込む
        End Sub)

        Dim log As String = File.ReadAllText(Path.Combine(dir, "NicoConvAss.log"), sjis)
        Assert.Contains("rubyパス：ruby" & vbCrLf, log)
        Assert.Contains("JKCommentGetterパス：JKCommentGetter.rb" & vbCrLf, log)
        ' The trial batch asks jk1 for a one-minute range starting at 21:00:00 and ends with
        ' pause.
        Assert.Equal("ruby JKCommentGetter.rb jk1 20131115210000 20131115210100" & vbCrLf & "pause" & vbCrLf, File.ReadAllText(bat, sjis))
        Assert.Contains("【modify_font.txt】1行目 1440x1080,28,200,1.5,1.15,1.5,0,0,4が該当しました", log)
    End Sub

    <Fact>
    Public Sub 右側の欄の開閉とUNIX時間の電卓()
        Dim dir As String = program_folder()
        use_window(dir, "", Sub(window)
            ' The window width is read from xwininfo output for the window id.
            Dim width = Function() Val(Regex.Match(run_tool("xwininfo", "-id " & window), "Width: (\d+)").Groups(1).Value)
            Dim start As Integer = width()
            click(window, 600, 300)     ' Button12 開く(1222)
            Dim wide As Integer = width()
            type_text(window, 760, 496, "1384516800")
            click(window, 747, 520)     ' Button19 ↓
            ' 1384516800 is T0, so the down arrow converts it to 21:00 local time, as given in the
            ' comment at the top.
            Assert.Equal("2013/11/15 21:00:00", box_text(window, 733, 544))
            type_text(window, 733, 544, "2013/11/15 22:00:00")
            click(window, 781, 520)     ' Button20 ↑
            ' One hour later gives 1384516800 + 3600 = 1384520400.
            Assert.Equal("1384520400", box_text(window, 760, 496))
            click(window, 600, 300)     ' Button12 閉じる(636)
            Assert.True(wide > start)
            ' Opening and closing must change the width by exactly 1222 - 636 = 586 pixels.
            Assert.Equal(1222 - 636, wide - width())
        End Sub)
    End Sub

End Class
