''' <summary>
''' 利用者と同じくstubs/startでプログラムを起動して各ジョブを確かめる
''' </summary>
Public Class JobTests

    ' 2013/11/15 21:00:00 (日本時間)
    Const T0 As Integer = 1384516800

    <Fact>
    Public Sub 起動すると設定を読み込み閉じるとform_statusを保存して次の起動で復元する()
        Dim dir As String = program_folder()
        File.AppendAllText(Path.Combine(dir, "NicoConvAss.ini"), "NicoJK_path = " & dir & vbCrLf, sjis)
        File.WriteAllText(Path.Combine(dir, "form_status.txt"), "TextBoxDelay = 1.5" & vbCrLf & "ComboBoxAss2Chapter = 2 chapterのみ" & vbCrLf, sjis)

        Dim p As Process = start_program(dir, "")
        close_window(p, find_window())

        Dim log As String = File.ReadAllText(Path.Combine(dir, "NicoConvAss.log"), sjis)
        Assert.Contains("NicoJKログフォルダとして" & dir & "をセットしました", log)
        Assert.DoesNotContain("【エラー】", log)
        Dim status As String = File.ReadAllText(Path.Combine(dir, "form_status.txt"), sjis)
        Assert.Contains("TextBoxDelay = 1.5" & vbCrLf, status)
        Assert.Contains("ComboBoxAss2Chapter = 2 chapterのみ" & vbCrLf, status)
        Assert.Contains("TextBoxExt = .ass" & vbCrLf, status)
    End Sub

    <Fact>
    Public Sub 字幕表示テストは設定どおりのTEST_assと黒いTEST_jpgを作り再生ソフトで開く()
        Dim dir As String = program_folder()
        Dim vlc As String = Path.Combine(Path.GetDirectoryName(start_program_path()), "vlc.exe")
        File.WriteAllText(Path.Combine(dir, "form_status.txt"), "TextBoxVwidth = 1440" & vbCrLf & "TextBoxVheight = 1080" & vbCrLf &
                          "TextBoxOutline = 1" & vbCrLf & "TextBoxShadow = 5" & vbCrLf & "TextBoxVLC = " & vlc & vbCrLf, sjis)
        Dim p As Process = start_program(dir, "")
        Dim window As Long = find_window()

        click(window, 600, 300)     ' Button12 右側の設定欄を開く
        click(window, 691, 256)     ' Button1 字幕表示テスト
        close_window(p, window)

        Assert.Contains("TEST.jpg: TEST.ass Dialogue " & dialogues(Path.Combine(dir, "TEST.ass")).Length, p.StandardOutput.ReadToEnd())
        Assert.Contains("Style: white,MS PGothic,28,&H00FFFFFF,&H00FFFFFF,&H00000000,&H00000000,-1,0,0,0,200,200,0,0.00,1,1,5,", File.ReadAllText(Path.Combine(dir, "TEST.ass")))
        Using jpg As New Drawing.Bitmap(Path.Combine(dir, "TEST.jpg"))
            Assert.Equal(New Drawing.Size(1440, 1080), jpg.Size)
        End Using
    End Sub

    <Fact>
    Public Sub NicojCatchのxmlをヘッダーの開始時刻からassにする()
        Dim dir As String = program_folder()
        Dim xml As String = Path.Combine(dir, "log.xml")
        File.WriteAllText(xml, "<packet>" & vbCrLf & "<info id=""NicojCatch:1:2 テスト番組[jk1](" & T0 & "-" & (T0 + 120) & ")</info>" & vbCrLf &
                          chat(T0 + 5, "184", "こんにちは") & chat(T0 + 9, "red", "赤い") & "</packet>" & vbCrLf)

        run_program(dir, xml)

        Dim ass As String = File.ReadAllText(Path.Combine(dir, "log.ass"))
        Assert.Contains("PlayResX: 1440" & vbCrLf, ass)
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
        File.WriteAllText(txt, chat(T0, "184", "最初") & chat(T0 + 30, "184", "最後"))

        run_program(dir, txt)
        Dim d() As String = dialogues(Path.Combine(dir, "plain.ass"))
        Assert.StartsWith("Dialogue: 0,0:00:00.", d(0))
        Assert.StartsWith("Dialogue: 0,0:00:30.", d(1))
        Assert.Contains("PlayResX: 1920" & vbCrLf, File.ReadAllText(Path.Combine(dir, "plain.ass")))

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
        For i As Integer = 0 To 199
            text.Append(chat(T0 + i, "184", "ふつう"))
            If i = 100 Then text.Append(String.Concat(Enumerable.Repeat(chat(T0 + i, "184", "キター"), 8)))
        Next
        File.WriteAllText(xml, text.ToString)

        run_program(dir, "-chapter 1 -chapterbuf 3 " & xml)
        Assert.True(File.Exists(Path.Combine(dir, "prog.ass")))
        Assert.Equal({"CHAPTER01=00:00:00.000", "CHAPTER01NAME=ふつう", "CHAPTER02=00:01:37.000"},
                     File.ReadAllLines(Path.Combine(dir, "prog.chapter"), sjis).Take(3))

        File.Delete(Path.Combine(dir, "prog.ass"))
        File.Delete(Path.Combine(dir, "prog.chapter"))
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

        Dim log As String = run_program(dir, "-halfline 1 " & xml)

        Assert.Contains("パラメータ：halfline=1", log)
        Assert.Contains("{\move(1440,", dialogues(Path.Combine(dir, "log.ass"))(0))
    End Sub

    <Fact>
    Public Sub TS録画をNicoJKログフォルダのコメントでassにしc2vfとc2tdでログを写して消す()
        Dim dir As String = program_folder()
        Dim jk1 As String = Path.Combine(dir, "NicoJK", "jk1")
        Directory.CreateDirectory(jk1)
        Dim nicojklog As String = Path.Combine(jk1, (T0 - 10) & ".txt")
        File.WriteAllText(nicojklog, chat(T0 + 3, "184", "NicoJKから") & chat(T0 + 50, "184", "二つ目"))
        File.AppendAllText(Path.Combine(dir, "NicoConvAss.ini"), "NicoJK_path = " & Path.Combine(dir, "NicoJK") & vbCrLf, sjis)
        Dim ts As String = Path.Combine(dir, "rec.ts")
        write_ts(ts, 1024, New DateTime(2013, 11, 15, 21, 0, 0), 120)

        run_program(dir, "-nicojk 1 -chapter 10 " & ts)
        Dim d() As String = dialogues(Path.Combine(dir, "rec.ass"))
        Assert.Equal(2, d.Length)
        Assert.StartsWith("Dialogue: 0,0:00:03.", d(0))
        Assert.Contains("PlayResX: 1440" & vbCrLf, File.ReadAllText(Path.Combine(dir, "rec.ass")))
        Assert.Equal(2, dialogues(Path.ChangeExtension(nicojklog, ".ass")).Length)

        run_program(dir, "-nicojk 1 -c2vf 1 -c2td 1 " & ts)
        Assert.Contains("NicoJKから", File.ReadAllText(Path.Combine(dir, "rec.txt")))
        Assert.False(File.Exists(nicojklog))
    End Sub

    <Fact>
    Public Sub TS録画をJKCommentGetterで取得したコメントでassにする()
        Dim dir As String = program_folder()
        Dim logs As String = Path.Combine(dir, "jkcg")
        Directory.CreateDirectory(Path.Combine(logs, "jk101"))
        File.WriteAllText(Path.Combine(logs, "jk101", "log.xml"), chat(T0 - 100, "184", "前") & chat(T0 + 20, "184", "BS1の") & chat(T0 + 200, "184", "後"))
        Dim ts As String = Path.Combine(dir, "bs.ts")
        write_ts(ts, 101, New DateTime(2013, 11, 15, 21, 0, 0), 60)

        Dim log As String = run_program(dir, ts, logs)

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

        run_program(dir, "-jkcg_chname NHK総合 -jkcg_starttime 20131115210000 -jkcg_endtime 60 " & Path.Combine(dir, "out.mp4"), logs)

        Dim d() As String = dialogues(Path.Combine(dir, "out.ass"))
        Assert.Single(d)
        Assert.StartsWith("Dialogue: 0,0:00:10.", d(0))
    End Sub

End Class
