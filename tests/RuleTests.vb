''' <summary>
''' ジョブが頼る規則をプログラムの中から直接確かめる(共通変数を使うので順に実行する)
''' </summary>
Public Class RuleTests

    <Fact>
    Public Sub F_ts2sid_allは先頭と末尾のTOTとPATから開始終了とサービスIDを得る()
        Dim ts As String = Path.GetTempFileName()
        ' Writes a TOT at 21:00, eleven PAT packets carrying service 1024, one EIT, then a closing
        ' TOT 120 seconds later. The expected end time is therefore 21:02.
        write_ts(ts, 1024, New DateTime(2013, 11, 15, 21, 0, 0), 120)

        Dim r As ts_structure = F_ts2sid_all(ts)

        Assert.Equal(0, r.err)
        Assert.Equal(1024, r.sid)
        Assert.Equal(New DateTime(2013, 11, 15, 21, 0, 0), r.start_time)
        Assert.Equal(New DateTime(2013, 11, 15, 21, 2, 0), r.end_time)
        ' 1384516800 is 21:00 taken as UTC+9, which is 12:00 UTC on the same day. So the Unix time
        ' counts the TOT clock as nine hours ahead of UTC.
        Assert.Equal(1384516800, r.start_utime)
    End Sub

    <Fact>
    Public Sub countstrは先頭の一致と隣り合った一致も数える()
        ' The string holds three LFs: one at index 0 and two adjacent ones. All three must be
        ' counted.
        Assert.Equal(3, countstr(vbLf & "a" & vbLf & vbLf & "|", vbLf))
    End Sub

    <Fact>
    Public Sub 解像度の片方だけの指定は断って待ちを終わらせる()
        ' Only the width is set. The test needs make_ass to move cmd_multi_now away from 100 even
        ' when it refuses.
        v_width = 1440 : v_height = 0
        cmd_multi_now = 100

        make_ass("log.xml")

        Assert.NotEqual(100, cmd_multi_now)
    End Sub

    <Fact>
    Public Sub chapterは平均の3倍以上で前から60秒以上後の秒をbufsec早めて0未満にしない()
        Dim ass As New StringBuilder
        For s As Integer = 0 To 299
            ' Seconds 61, 100 and 200 get 10 lines each and the rest get 1, so the average is
            ' 327/300 ≈ 1.09. Second 100 is only 39 s after 61, so it gives no chapter. 200 − 70
            ' gives 00:02:10, and 61 − 70 is clamped to 0.
            Dim n As Integer = If(s = 61 Or s = 100 Or s = 200, 10, 1)
            For k As Integer = 1 To n
                ass.Append("Dialogue: 0,0:" & (s \ 60).ToString("00") & ":" & (s Mod 60).ToString("00") & ".50,0:09:00.00,white,,0000,0000,0000,,{\move(1920,0,-10,0)}" & s & "秒,目" & vbCrLf)
            Next
        Next
        Dim chapter As String = Path.GetTempFileName()
        chapter_bufsec = 70

        F_make_chapter("rec.ts", chapter, ass.ToString)

        Assert.Equal({"CHAPTER01=00:00:00.000", "CHAPTER01NAME=0秒,目", "CHAPTER02=00:00:00.000", "CHAPTER02NAME=61秒,目",
                      "CHAPTER03=00:02:10.000", "CHAPTER03NAME=200秒,目"}, File.ReadAllLines(chapter, sjis))
    End Sub

    <Fact>
    Public Sub チャンネル一覧が無ければエラーを記録して空の一覧にする()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        ' The current directory is process-wide, so this folder without ch_sid.txt stays current
        ' for the tests that run after this one.
        Directory.SetCurrentDirectory(dir)

        ch_sid_load()

        Assert.Empty(ch_list)
        Assert.Contains("【エラー】ch_sid.txtが見つかりませんでした", log1)
        Assert.Equal(0, F_sid2width(1024))
    End Sub

End Class
