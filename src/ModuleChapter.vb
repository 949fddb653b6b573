''' <summary>
''' Builds a chapter list from ASS subtitle text. Each Dialogue start time is cut to a whole second
''' and tallied per second. Seconds with a burst of comments become chapter points, with second 0
''' always first. Each point is named after a dialogue line and written out as CHAPTERnn time and
''' name pairs.
''' </summary>
Module モジュール_チャプター

    ''' <summary>
    ''' assのDialogue行の開始時刻から1秒ごとのコメント数を数え、chapterファイルを作る。
    ''' ポイントは0:00:00と、最初から最後のコメントまでの1秒あたり平均の3倍以上コメントがあり
    ''' 前のポイントから60秒以上後の秒。0:00:00以外はchapter_bufsec秒早める(0未満にはしない)。
    ''' chapterfilenameが""なら動画と同じ場所に同じ名前で拡張子.chapter、Shift_JISで保存する
    ''' </summary>
    Sub F_make_chapter(ByVal moviefilename As String, ByVal chapterfilename As String, ByVal asstext As String)
        Dim byou As New List(Of Integer)
        Dim honbun As New List(Of String)
        For Each ln As String In Split(asstext, vbCrLf)
            If ln.StartsWith("Dialogue:") Then
                ' Dialogue: Layer,Start,End,Style,Actor,MarginL,MarginR,MarginV,Effect,Text
                Dim a() As String = ln.Split(New Char() {","c}, 10)
                If a.Length = 10 Then
                    Dim t() As String = a(1).Split(":")
                    If t.Length = 3 Then
                        ' For example, "0:01:05.50" gives 0*3600 + 1*60 + Int(5.5) = 65, so
                        ' fractions of a second are dropped.
                        byou.Add(Val(t(0)) * 3600 + Val(t(1)) * 60 + Int(Val(t(2))))
                        honbun.Add(a(9))
                    End If
                End If
            End If
        Next

        Dim points As New List(Of Integer)
        If byou.Count > 0 Then
            Dim first As Integer = byou.Min
            Dim last As Integer = byou.Max
            ' The upper bound is the largest second, so every start second can index the array
            ' directly.
            Dim kazu(last) As Integer
            For Each b As Integer In byou
                kazu(b) += 1
            Next
            ' The average covers the inclusive span from first to last second. For example, 120
            ' lines over seconds 0 to 59 give 2, which sets the threshold at 6.
            Dim heikin As Double = byou.Count / (last - first + 1)
            ' Second 0 is seeded first, so the 60 second gap for the first real point is measured
            ' from 0.
            points.Add(0)
            For s As Integer = first To last
                If kazu(s) >= heikin * 3 And s - points(points.Count - 1) >= 60 Then
                    points.Add(s)
                End If
            Next
        End If
        ' This also covers input with no Dialogue lines, because only the seeded 0 would be
        ' present.
        If points.Count <= 1 Then
            log1write("chapterポイントが見つかりませんでした")
            Exit Sub
        End If

        Dim cont As String = ""
        For i As Integer = 0 To points.Count - 1
            Dim point As Integer = points(i)
            ' This picks the first line in file order whose start second is at least the point. A
            ' match always exists, because no point is past the last second.
            Dim name As String = honbun(byou.FindIndex(Function(b) b >= point))
            ' When there is no move tag, the pickup is empty and only a literal "{\move}" would be
            ' removed.
            name = name.Replace("{\move" & Instr_pickup(name, "{\move", "}", 0) & "}", "")
            Dim s As Integer = point
            If i > 0 Then
                s = Math.Max(s - chapter_bufsec, 0)
            End If
            Dim num As String = (i + 1).ToString.PadLeft(2, "0")
            ' For example, s = 3725 is written as 01:02:05.000.
            cont &= "CHAPTER" & num & "=" & (s \ 3600).ToString.PadLeft(2, "0") & ":" & ((s \ 60) Mod 60).ToString.PadLeft(2, "0") & ":" & (s Mod 60).ToString.PadLeft(2, "0") & ".000" & vbCrLf
            cont &= "CHAPTER" & num & "NAME=" & name & vbCrLf
        Next

        If chapterfilename.Length = 0 Then
            chapterfilename = System.IO.Path.ChangeExtension(moviefilename, ".chapter")
        End If
        If str2file(chapterfilename, cont, "shift_jis") = 1 Then
            log1write(chapterfilename & "として保存しました")
        Else
            log1write(chapterfilename & "の保存に失敗しました")
        End If
    End Sub

End Module
