' Handles the form's buttons and input boxes: arrow-key stepping of a date-time text, a subtitle
' preview test, picking an executable, loading and saving per-resolution presets in
' modify_font.txt, and a test run of the comment-fetching command. The PreviewKeyDown handler
' works out which field the caret is in and passes a +1 or -1 step for that field to
' F_plus_jikoku, which rebuilds the whole text. The preset handlers read and write modify_font.txt
' as shift_jis lines keyed by a prefix "WIDTHxHEIGHT,fontsize,scale," and F_show_preset_name
' checks that key to enable Button10 and relabel Button7. Several handlers only copy a control's
' value into a form-level field (toumeido, random1sec, ass_ext, chapter_bufsec, make_chapter) for
' other code to read.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Up and Down step one field of a "yyyy/mm/dd hh:mm:ss" text; other keys change nothing here.
    ''' The field is the count of '/', ':' and ' ' characters before the caret. For example, with
    ''' the caret just after the hour digits (index 13), the loop counts '/', '/' and ' ', so Case 3
    ''' steps the hour.
    ''' </summary>
    Private Sub TextBoxStarttime_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles TextBoxStarttime.PreviewKeyDown
        Dim start_pos As Integer
        Dim plusshiftpos As Integer
        Dim ibuf As Integer
        Dim howmany As Integer
        Dim tbuf As String

        ' Empty text exits before the caret is moved or anything is parsed.
        If Me.TextBoxStarttime.Text.ToString.Length <= 0 Then
            Exit Sub
        End If

        ' The end of any selection is used as the caret, so a selected range is treated as a caret
        ' at its right edge.
        start_pos = Me.TextBoxStarttime.SelectionStart + Me.TextBoxStarttime.SelectionLength
        plusshiftpos = 0
        Select Case e.KeyCode
            Case Keys.Up
                ' The caret moves one place in the key's direction; when the separator count is 0
                ' to 5 the Select after the rebuild replaces this position, and start_pos keeps
                ' the old value for the count.
                Me.TextBoxStarttime.Select(start_pos + 1, 0)
                plusshiftpos = 1
            Case Keys.Down
                Try
                    ' TextBox.Select throws ArgumentOutOfRangeException for a negative start,
                    ' which happens when the caret is at 0; the empty Catch leaves the caret where
                    ' it was.
                    Me.TextBoxStarttime.Select(start_pos - 1, 0)
                Catch ex As Exception
                End Try
                plusshiftpos = -1
        End Select
        If plusshiftpos <> 0 Then
            howmany = 0
            ibuf = 0
            ' Stops at the end of the text or at start_pos, so ibuf ends as the smaller of
            ' start_pos and the text length and is reused below as the caret base.
            Do
                If ibuf > (Me.TextBoxStarttime.Text.ToString.Length - 1) Then
                    Exit Do
                End If
                If ibuf >= start_pos Then
                    Exit Do
                End If
                tbuf = Me.TextBoxStarttime.Text.ToString.Substring(ibuf, 1)
                If tbuf = "/" Or tbuf = ":" Or tbuf = " " Then
                    howmany = howmany + 1
                End If
                ibuf = ibuf + 1
            Loop

            ' Each case puts the step into the matching parameter: 0 separators year, 1 month, 2
            ' day, 3 hour, 4 minute, 5 second. A count above 5 steps nothing.
            Select Case howmany
                Case 0
                    ' The text is replaced, so the caret is set again to one place right of the
                    ' old caret for Up and one place left for Down.
                    Me.TextBoxStarttime.Text = F_plus_jikoku(Me.TextBoxStarttime.Text.ToString, plusshiftpos, 0, 0, 0, 0, 0)
                    Try
                        Me.TextBoxStarttime.Select(ibuf + plusshiftpos, 0)
                    Catch ex As Exception
                        ' Only the year case can get here: caret at 0 with Down gives ibuf +
                        ' plusshiftpos = -1, so the caret goes to 0 instead.
                        Me.TextBoxStarttime.Select(0, 0)
                    End Try
                Case 1
                    Me.TextBoxStarttime.Text = F_plus_jikoku(Me.TextBoxStarttime.Text.ToString, 0, plusshiftpos, 0, 0, 0, 0)
                    ' In these cases at least one separator precedes the caret, so ibuf is at
                    ' least 1 and ibuf - 1 is never negative.
                    Me.TextBoxStarttime.Select(ibuf + plusshiftpos, 0)
                Case 2
                    Me.TextBoxStarttime.Text = F_plus_jikoku(Me.TextBoxStarttime.Text.ToString, 0, 0, plusshiftpos, 0, 0, 0)
                    Me.TextBoxStarttime.Select(ibuf + plusshiftpos, 0)
                Case 3
                    Me.TextBoxStarttime.Text = F_plus_jikoku(Me.TextBoxStarttime.Text.ToString, 0, 0, 0, plusshiftpos, 0, 0)
                    Me.TextBoxStarttime.Select(ibuf + plusshiftpos, 0)
                Case 4
                    Me.TextBoxStarttime.Text = F_plus_jikoku(Me.TextBoxStarttime.Text.ToString, 0, 0, 0, 0, plusshiftpos, 0)
                    Me.TextBoxStarttime.Select(ibuf + plusshiftpos, 0)
                Case 5
                    Me.TextBoxStarttime.Text = F_plus_jikoku(Me.TextBoxStarttime.Text.ToString, 0, 0, 0, 0, 0, plusshiftpos)
                    Me.TextBoxStarttime.Select(ibuf + plusshiftpos, 0)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Adds the six offsets to the fields of a "date time" text and returns it rebuilt as
    ''' zero-padded "yyyy/mm/dd hh:mm:ss". A field pushed out of range jumps to the other end
    ''' instead of carrying, so month 12 + 1 gives 1 with the year unchanged, and 00:00:00 minus one
    ''' second gives 00:00:59. If the text is not exactly two space-separated parts of three '/' and
    ''' three ':' fields, the input comes back unchanged.
    ''' </summary>
    Public Function F_plus_jikoku(ByVal s As String, ByVal yy As Integer, ByVal mm As Integer, ByVal dd As Integer, ByVal h As Integer, ByVal m As Integer, ByVal ss As Integer) As String
        Dim wary() As String
        Dim wary2() As String
        Dim wary3() As String
        Dim ws As String
        Dim s1 As String
        Dim year As Integer
        Dim month As Integer
        Dim day As Integer
        Dim hour As Integer
        Dim minute As Integer
        Dim second As Integer
        Dim kakuho As Integer
        year = 0
        month = 0
        day = 0
        hour = 0
        minute = 0
        second = 0
        ws = s
        s1 = s

        wary = s1.Split(" ")
        If wary IsNot Nothing Then
            ' Exactly two parts are needed; a doubled or trailing space makes more parts and the
            ' text is returned unchanged.
            If wary.Length = 2 Then
                ' kakuho records that the date part parsed, because the result is only rebuilt
                ' when both the date and the time have three fields.
                kakuho = 0
                wary2 = wary(0).Split("/")
                If wary2 IsNot Nothing Then
                    If wary2.Length = 3 Then
                        ' Val reads the leading number of each field, so "05" gives 5 and a
                        ' non-numeric field gives 0. Offsets are added before the range checks,
                        ' and wrapping is one jump rather than a remainder: month 11 + 3 = 14
                        ' becomes 1, not 2.
                        year = Val(wary2(0)) + yy
                        month = Val(wary2(1)) + mm
                        day = Val(wary2(2)) + dd
                        ' The year is clamped to 0..2038 rather than wrapped.
                        If year < 0 Then
                            year = 0
                        End If
                        If year > 2038 Then
                            year = 2038
                        End If
                        If month < 1 Then
                            month = 12
                        End If
                        If month > 12 Then
                            month = 1
                        End If
                        ' Day ranges 1..31 with no regard to the month.
                        If day < 1 Then
                            day = 31
                        End If
                        If day > 31 Then
                            day = 1
                        End If
                        kakuho = 1
                    End If
                End If

                wary3 = wary(1).Split(":")
                If wary3 IsNot Nothing Then
                    If wary3.Length = 3 Then
                        ' Time fields wrap the same way with no carry, so 23:59:59 plus one second
                        ' gives 23:59:00.
                        hour = Val(wary3(0)) + h
                        minute = Val(wary3(1)) + m
                        second = Val(wary3(2)) + ss
                        If hour < 0 Then
                            hour = 23
                        End If
                        If hour > 23 Then
                            hour = 0
                        End If
                        If minute < 0 Then
                            minute = 59
                        End If
                        If minute > 59 Then
                            minute = 0
                        End If
                        If second < 0 Then
                            second = 59
                        End If
                        If second > 59 Then
                            second = 0
                        End If

                        If kakuho = 1 Then
                            ' The year is padded to four digits and the other fields to two, e.g.
                            ' year 7, month 3 becomes "0007/03".
                            ws = year.ToString.PadLeft(4, "0"c) & "/" & month.ToString.PadLeft(2, "0"c) & "/" & day.ToString.PadLeft(2, "0"c) & " " & hour.ToString.PadLeft(2, "0"c) & ":" & minute.ToString.PadLeft(2, "0"c) & ":" & second.ToString.PadLeft(2, "0"c)
                        End If
                    End If
                End If
            End If
        End If
        ' ws starts as the input, so every parse failure returns the original string.
        Return ws
    End Function

    ''' <summary>
    ''' Runs a preview test. It checks the player path, deletes any old TEST.ass, builds subtitles
    ''' for "TEST.TEST" with viewtest set to 1, and requires TEST.ass to exist afterwards. It then
    ''' saves a black TEST.jpg of the entered resolution and starts the player with it. All file
    ''' names are relative to the process's current directory.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Dim str As String

        F_set_ppath4program()
        If Me.TextBoxVLC.Text.ToString.Length <= 0 Then
            log1write("【エラー】vlc.exeを指定してください")
            Exit Sub
        End If
        If file_exist(Me.TextBoxVLC.Text.ToString) <> 1 Then
            log1write("【エラー】vlc.exeが見つかりません")
            Exit Sub
        End If
        ' Deleting first means the existence check after make_ass_multi reflects this run, not a
        ' leftover file.
        deletefile("TEST.ass")
        viewtest = 1
        ' v_width and v_height are form-level and are also checked by Button7 before it writes a
        ' preset.
        v_width = Val(Me.TextBoxVwidth.Text.ToString)
        v_height = Val(Me.TextBoxVheight.Text.ToString)
        If v_width <= 0 Or v_height <= 0 Then
            MsgBox("解像度を入力してください")
            Exit Sub
        End If
        make_ass_multi("TEST.TEST")
        viewtest = 0
        If file_exist("TEST.ass") <> 1 Then
            log1write("【エラー】TEST.assが見つかりません。字幕作成に失敗したようです")
            Exit Sub
        End If

        ' A black still image of exactly v_width by v_height is drawn; the Graphics is disposed
        ' before the bitmap is saved as JPEG.
        Dim bmp As New System.Drawing.Bitmap(v_width, v_height)
        Dim grp As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
        grp.FillRectangle(System.Drawing.Brushes.Black, grp.VisibleClipBounds)
        grp.Dispose()
        bmp.Save("TEST.jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
        bmp.Dispose()

        str = Me.TextBoxVLC.Text.ToString
        If str.IndexOf("vlc.exe") >= 0 Then
            System.Diagnostics.Process.Start(str, "TEST.jpg vlc://quit")
        Else
            System.Diagnostics.Process.Start(str, "TEST.jpg")
        End If
    End Sub

    ''' <summary>
    ''' On Cancel F_get_filename returns Nothing, so s.Length throws and the empty Catch leaves the
    ''' text box as it was; only an OK result replaces it.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button9.Click
        Dim s As String

        s = F_get_filename(Me.TextBoxVLC.Text.ToString)
        Try
            If s.Length > 0 Then
                Me.TextBoxVLC.Text = s
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows an open dialog for .exe files, starting in the folder of the given path. Returns the
    ''' chosen file name as an Object, or Nothing when the dialog is not confirmed with OK.
    ''' </summary>
    Private Function F_get_filename(ByVal s As String) As Object
        Dim get_file As Object
        Dim b As System.Windows.Forms.DialogResult

        get_file = Nothing
        ' Everything from the last backslash on is cut to leave the folder; with no backslash, or
        ' one only at index 0, the whole string is used.
        If s.LastIndexOf("\") > 0 Then
            s = s.Substring(0, s.LastIndexOf("\"))
        End If
        Me.OpenFileDialog1.Title = "コメントファイルを開く"
        Me.OpenFileDialog1.InitialDirectory = s
        Me.OpenFileDialog1.FileName = ""
        Me.OpenFileDialog1.Filter = "実行ファイル (*.exe)|*.exe"
        Me.OpenFileDialog1.FilterIndex = 1
        Me.OpenFileDialog1.AddExtension = True
        Me.OpenFileDialog1.Multiselect = False
        Me.OpenFileDialog1.CheckFileExists = True
        Me.OpenFileDialog1.CheckPathExists = True
        Me.OpenFileDialog1.ShowReadOnly = False
        Me.OpenFileDialog1.ReadOnlyChecked = False
        Me.OpenFileDialog1.RestoreDirectory = True
        Me.OpenFileDialog1.ShowHelp = False
        b = Me.OpenFileDialog1.ShowDialog()
        If b = Windows.Forms.DialogResult.OK Then
            get_file = Me.OpenFileDialog1.FileName
        ElseIf b = Windows.Forms.DialogResult.Cancel Then
        End If
        Return get_file
    End Function

    ''' <summary>
    ''' Loads the six adjustment boxes from the first modify_font.txt line that contains the current
    ''' key. It tries the "X:Y" scale form first, then the plain form only when font_ScaleX equals
    ''' font_ScaleY. A matched line splits on commas as field 0 resolution, 1 font size, 2 scale,
    ''' then fields 3 to 8 into XMB, YMB, YMB2, YKP, Outline and Shadow. IndexOf matches anywhere in
    ''' a line, not only at its start.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button10.Click
        Dim i As Integer
        Dim kakuho As Integer
        Dim ws As String

        kakuho = 0
        i = 0
        Dim hantei1 As String = Me.TextBoxVwidth.Text.ToString & "x" & Me.TextBoxVheight.Text.ToString & "," & font_size & "," & font_ScaleX & ","
        Dim hantei2 As String = Me.TextBoxVwidth.Text.ToString & "x" & Me.TextBoxVheight.Text.ToString & "," & font_size & "," & font_ScaleX & ":" & font_ScaleY & ","
        Dim tmp_lines() As String = file2line("modify_font.txt", "shift_jis")
        If tmp_lines IsNot Nothing Then
            For i = 0 To tmp_lines.Length - 1
                If tmp_lines(i).IndexOf(hantei2) >= 0 Then
                    Dim tmp_vals() As String = tmp_lines(i).Split(",")
                    ' A matching line with fewer than 9 fields ends the search instead of moving
                    ' on to later lines.
                    If tmp_vals.Length < 9 Then
                        Exit For
                    End If
                    Me.TextBoxXMB.Text = tmp_vals(3)
                    Me.TextBoxYMB.Text = tmp_vals(4)
                    Me.TextBoxYMB2.Text = tmp_vals(5)
                    Me.TextBoxYKP.Text = tmp_vals(6)
                    Me.TextBoxOutline.Text = tmp_vals(7)
                    Me.TextBoxShadow.Text = tmp_vals(8)
                    kakuho = 1
                    ws = "【modify_font.txt】" & (i + 1).ToString & "行目 " & tmp_lines(i) & "が該当しました"
                    log1write(ws)
                    Exit For
                End If
            Next
            ' When X equals Y, Button7 saves the key with a single scale value, so this second
            ' pass finds lines written that way.
            If kakuho = 0 And font_ScaleX = font_ScaleY Then
                For i = 0 To tmp_lines.Length - 1
                    If tmp_lines(i).IndexOf(hantei1) >= 0 Then
                        Dim tmp_vals() As String = tmp_lines(i).Split(",")
                        If tmp_vals.Length < 9 Then
                            Exit For
                        End If
                        Me.TextBoxXMB.Text = tmp_vals(3)
                        Me.TextBoxYMB.Text = tmp_vals(4)
                        Me.TextBoxYMB2.Text = tmp_vals(5)
                        Me.TextBoxYKP.Text = tmp_vals(6)
                        Me.TextBoxOutline.Text = tmp_vals(7)
                        Me.TextBoxShadow.Text = tmp_vals(8)
                        kakuho = 1
                        ws = "【modify_font.txt】" & (i + 1).ToString & "行目 " & tmp_lines(i) & "が該当しました"
                        log1write(ws)
                        Exit For
                    End If
                Next
            End If
            If kakuho = 0 Then
                log1write("modify_font.txtに該当データが見つかりませんでした")
                ' The message box is only shown when not in command-line mode; the log line is
                ' always written.
                If do_cmdline = 0 Then
                    MsgBox("modify_font.txtに該当データが見つかりませんでした")
                End If
            End If
        Else
            log1write("modify_font.txtからのデータ読み込みに失敗しました")
        End If
    End Sub

    ''' <summary>
    ''' Saves the six adjustment boxes to modify_font.txt under the current key after a Yes/No
    ''' prompt that defaults to No. It rejects a missing resolution and any of XMB, YMB or YMB2 that
    ''' is not positive. The scale is written as one value when X equals Y, otherwise as "X:Y", the
    ''' same forms Button10 searches for.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button7.Click
        Dim i As Integer
        Dim target As Integer
        Dim find_scale As String
        Dim hantei1 As String
        Dim ret As DialogResult

        If v_width <= 0 Or v_height <= 0 Then
            MsgBox("解像度を入力してください")
            Exit Sub
        End If
        If Val(Me.TextBoxXMB.Text) <= 0 Or Val(Me.TextBoxYMB.Text) <= 0 Or Val(Me.TextBoxYMB2.Text) <= 0 Then
            log1write("倍率指定が不正です")
            If do_cmdline = 0 Then
                MsgBox("倍率指定が不正です")
            End If
            Exit Sub
        End If

        ret = MessageBox.Show("modify_font.txtに上記設定を追加・修正しますか?", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
        If ret = Windows.Forms.DialogResult.Yes Then
            i = 0
            target = -1
            find_scale = ""
            If font_ScaleX = font_ScaleY Then
                find_scale = font_ScaleX
            Else
                find_scale = font_ScaleX & ":" & font_ScaleY
            End If
            hantei1 = Me.TextBoxVwidth.Text.ToString & "x" & Me.TextBoxVheight.Text.ToString & "," & font_size & "," & find_scale & ","

            Dim tmp_lines() As String = file2line("modify_font.txt", "shift_jis")
            If tmp_lines IsNot Nothing Then
                For i = 0 To tmp_lines.Length - 1
                    ' The loop does not stop at a match, so the last line containing the key is
                    ' the one replaced; earlier duplicates stay as they are.
                    If tmp_lines(i).IndexOf(hantei1) >= 0 Then
                        target = i
                    End If
                Next
                ' With no match the array grows by one and the new line goes in the new last slot.
                If target < 0 Then
                    target = tmp_lines.Length
                    ReDim Preserve tmp_lines(tmp_lines.Length)
                End If
                ' The field order matches what Button10 reads back from fields 3 to 8.
                tmp_lines(target) = hantei1 & Me.TextBoxXMB.Text.ToString & "," & Me.TextBoxYMB.Text.ToString & "," & Me.TextBoxYMB2.Text.ToString & "," & Me.TextBoxYKP.Text.ToString & "," & Me.TextBoxOutline.Text.ToString & "," & Me.TextBoxShadow.Text.ToString
                line2file("modify_font.txt", tmp_lines, "shift_jis")
                log1write("modify_font.txtの" & hantei1 & "の行を修正しました")
            Else
                log1write("modify_font.txtからのデータ読み込みに失敗しました")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Process.Start with a bare file name opens it with its associated program; any failure is
    ''' ignored.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button8.Click
        Try
            Process.Start("modify_font.txt")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stores the transparency as two hex digits: 128 gives "80" and 5 gives "05"; empty text
    ''' stores "0". A non-numeric entry is only logged and keeps the previous value.
    ''' </summary>
    Private Sub TextBoxToumeido_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxToumeido.TextChanged
        Dim tumeido As Integer
        Dim tmp_str As String

        tumeido = 0
        tmp_str = Me.TextBoxToumeido.Text.ToString
        If tmp_str.Length = 0 Then
            toumeido = "0"
            Exit Sub
        End If
        If Double.TryParse(tmp_str, tumeido) = True Then
            If tumeido >= 0 And tumeido <= 255 Then
                toumeido = String.Format("{0:X2}", tumeido)
            Else
                log1write("透明度の数値が不正です")
                toumeido = 255
                ' Assigning 255 to the box runs this handler again with "255", which then stores
                ' "FF".
                Me.TextBoxToumeido.Text = 255
            End If
        Else
            log1write("透明度の数値が不正です")
        End If
    End Sub

    Private Sub ComboBox1sec_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1sec.SelectedIndexChanged
        random1sec = Me.ComboBox1sec.SelectedIndex
    End Sub

    ''' <summary>
    ''' Keeps ass_ext with a leading dot: empty text gives ".ass", and "txt" gives ".txt".
    ''' </summary>
    Private Sub TextBoxExt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxExt.TextChanged
        ass_ext = Me.TextBoxExt.Text.ToString
        If ass_ext.Length = 0 Then
            ass_ext = ".ass"
        Else
            If ass_ext.Substring(0, 1) <> "." Then
                ass_ext = "." & ass_ext
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tests the comment-fetching command. It picks ruby_cmd, or r_cmd1 and r_cmd3 run in a folder
    ''' made from r_cmd2, and makes that folder the current directory. It checks that the command
    ''' names ruby and JKCommentGetter.rb, that ruby answers -help with "Usage:", and that the
    ''' script exists. It then checks each cookie path in the script's getCookie block, and finally
    ''' writes and runs a batch file that calls the command with fixed test arguments.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button11.Click
        Try
            Dim basedir As String
            Dim optstr1 As String
            Dim optstr2 As String
            Dim psi As New ProcessStartInfo
            Dim batstr As String

            F_set_ppath4program()
            basedir = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\"
            optstr1 = ""
            If ruby_cmd.Length > 0 Then
                optstr1 = ruby_cmd
            Else
                basedir = F_cut_lastyen(F_create_working_dir(r_cmd2, basedir))
                optstr1 = r_cmd1 & " " & r_cmd3
            End If
            Directory.SetCurrentDirectory(basedir)
            psi.WorkingDirectory = basedir

            Dim p As Process
            Dim chkbuf As String
            Dim chkbuf2 As String
            Dim istr As Integer
            Dim rubypath As String

            log1write("JKCommentGetter動作テスト")
            log1write("作業ディレクトリ：" & basedir)
            ' Tabs are removed and the ends trimmed; the first space splits the ruby path from the
            ' rest, so "ruby JKCommentGetter.rb" gives ruby path "ruby" and script
            ' "JKCommentGetter.rb".
            optstr2 = Trim(optstr1.Replace(vbTab, ""))
            If optstr2.IndexOf("ruby") >= 0 And optstr2.IndexOf("JKCommentGetter.rb") >= 0 Then
                istr = optstr2.IndexOf(" ")
                If istr > 0 Then
                    rubypath = Trim(optstr2.Substring(0, istr))
                    log1write("rubyパス：" & rubypath)
                    p = New Process
                    p.StartInfo.FileName = Environment.GetEnvironmentVariable("ComSpec")
                    p.StartInfo.UseShellExecute = False
                    p.StartInfo.RedirectStandardOutput = True
                    p.StartInfo.RedirectStandardInput = False
                    p.StartInfo.CreateNoWindow = True
                    ' The command runs through ComSpec with /c and the path quoted; the check
                    ' passes only if the captured output contains "Usage:".
                    p.StartInfo.Arguments = "/c """ & rubypath & """ -help"
                    p.Start()
                    chkbuf = p.StandardOutput.ReadToEnd()
                    p.WaitForExit()
                    p.Close()
                    If chkbuf.IndexOf("Usage:") >= 0 Then
                        ' Everything after the first space, trimmed, is taken as the script path,
                        ' including any further options.
                        optstr2 = Trim(optstr2.Substring(istr))
                        log1write("JKCommentGetterパス：" & optstr2)
                        If file_exist(optstr2) = 1 Then
                            Dim j As Integer = 0
                            Dim k As Integer = 0
                            Dim afile() As String = file2line(optstr2, "UTF-8")
                            If afile IsNot Nothing Then
                                ' Array.IndexOf needs whole-line equality, so only an unindented
                                ' "def getCookie" line and the next line that is exactly "end"
                                ' bound the block; lines starting with "#" inside it are skipped.
                                j = Array.IndexOf(Of String)(afile, "def getCookie")
                                k = Array.IndexOf(Of String)(afile, "end", j + 1)
                                If j >= 0 And k > (j + 1) Then
                                    For i As Integer = j + 1 To k - 1
                                        afile(i) = Trim(afile(i).Replace(vbTab, ""))
                                        If afile(i).Length > 0 Then
                                            If afile(i).Substring(0, 1) = "#" Then
                                            Else
                                                log1write("クッキー文字列が存在する行：" & i & " " & afile(i))
                                                ' The cookie text is the part between backticks with
                                                ' "sqlite3.exe" removed; if a double-quoted part
                                                ' remains, that part alone is taken as the cookie
                                                ' file.
                                                Dim cookie As String = Instr_pickup(afile(i), "`", "`", 0, Integer.MaxValue)
                                                If cookie.Length > 0 Then
                                                    cookie = Trim(cookie.Replace("sqlite3.exe", ""))
                                                    If cookie.Length > 0 Then
                                                        Dim cookie_file As String = Instr_pickup(cookie, """", """", 0, Integer.MaxValue)
                                                        If cookie_file.Length > 0 Then
                                                            cookie = Trim(cookie_file)
                                                        End If
                                                    End If
                                                    ' Doubled backslashes are swapped for a placeholder,
                                                    ' so any backslash still present was a single one.
                                                    ' E.g. "C:\\a" becomes "C:_-_a" and passes, while
                                                    ' "C:\a" is reported.
                                                    chkbuf2 = cookie.Replace("\\", "_-_")
                                                    If chkbuf2.IndexOf("\") >= 0 Then
                                                        log1write("【エラー】クッキー文字列に\が単体で存在しています。\\に修正してください")
                                                    Else
                                                        ' After the check, doubled backslashes are reduced
                                                        ' to single ones to get the real path before its
                                                        ' existence is tested.
                                                        cookie = cookie.Replace("\\", "\")
                                                        log1write("クッキーファイル：" & cookie)
                                                        If file_exist(cookie) < 1 Then
                                                            log1write("【エラー】クッキーファイル " & cookie & " が存在していません。クッキー文字列を確認してください")
                                                        End If
                                                    End If
                                                Else
                                                    log1write("【エラー】`で囲まれている箇所がありません。クッキー文字列を確認してください")
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Else
                            log1write("【エラー】" & optstr2 & "が存在していません" & optstr2)
                        End If
                    Else
                        log1write("【エラー】ruby実行チェックエラーです。rubyのパスが通っているか、パスが正しいか確認してください" & optstr2)
                    End If
                Else
                    log1write("【エラー】iniにrubyとJKCommentGetter.rbの指定が不正です。半角スペースで区切ってください")
                End If
            Else
                log1write("【エラー】iniにrubyとJKCommentGetter.rbが指定されていません")
            End If

            batstr = optstr1 & " jk1 20131115210000 20131115210100" & vbCrLf
            ' "pause" keeps the console window open until a key is pressed.
            batstr = batstr & "pause" & vbCrLf
            log1write("コマンド：" & optstr1 & " jk1 20131115210000 20131115210100")

            str2file("JKCommentGetter_test.bat", batstr, "shift_jis")
            If file_exist("JKCommentGetter_test.bat") = 1 Then
                psi.WorkingDirectory = basedir
                psi.FileName = "JKCommentGetter_test.bat"
                psi.Arguments = "/d"
                Dim proc As Process = Process.Start(psi)
                ' This handler blocks until the batch window exits.
                proc.WaitForExit()
                proc.Close()
            End If
        Catch ex As Exception
            log1write("【エラー】" & ex.Message)
        End Try
        ' Called again after the Try, so it runs whether or not the test threw.
        F_set_ppath4program()
    End Sub

    ''' <summary>
    ''' Toggles between the two widths; any width at or below 636 expands to 1222.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button12.Click
        If Me.Width <= 636 Then
            Me.Width = 1222
        Else
            Me.Width = 636
        End If
    End Sub

    Private Sub TextBoxChapterBufsec_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxChapterBufsec.TextChanged
        ' Val gives 0 for non-numeric text.
        chapter_bufsec = Val(Me.TextBoxChapterBufsec.Text.ToString)
    End Sub

    Private Sub ComboBoxAss2Chapter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxAss2Chapter.SelectedIndexChanged
        ' Reads the combo's text through Val, not its index.
        make_chapter = Val(Me.ComboBoxAss2Chapter.Text)
    End Sub

    Private Sub Button13_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button13.Click
        Me.TextBoxVwidth.Text = 1440
        Me.TextBoxVheight.Text = 1080
    End Sub

    Private Sub Button14_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button14.Click
        Me.TextBoxVwidth.Text = 1920
        Me.TextBoxVheight.Text = 1080
    End Sub

    ''' <summary>
    ''' Shows whether modify_font.txt has a preset for the current resolution, font size and scale,
    ''' and sets Button10 and Button7 to match. It returns "" without touching any control until
    ''' NicoConvAss_started is positive. Unlike Button10, a line only matches when the key is at its
    ''' very start, and both the plain and the "X:Y" scale forms are tried whatever X and Y are.
    ''' </summary>
    Public Function F_show_preset_name() As String
        Dim ret As String
        ret = ""
        If NicoConvAss_started <= 0 Then
            Return ret
        End If
        Dim i As Integer
        Dim target As Integer
        Dim j_vwidth As Integer
        Dim j_vheight As Integer
        Dim j_fontsize As Integer
        Dim j_scaleX As Integer
        Dim j_scaleY As Integer
        Dim hantei1 As String
        Dim hantei2 As String
        Dim hantei3 As String

        j_vwidth = Val(Me.TextBoxVwidth.Text.ToString)
        j_vheight = Val(Me.TextBoxVheight.Text.ToString)
        j_fontsize = Val(Me.ComboBoxFontsize.Text.ToString)
        j_scaleX = Val(Me.TextBoxScaleX.Text.ToString)
        j_scaleY = Val(Me.TextBoxScaleY.Text.ToString)

        hantei1 = j_vwidth & "x" & j_vheight & "," & j_fontsize & "," & j_scaleX
        hantei2 = hantei1 & ","
        hantei3 = hantei1 & ":" & j_scaleY & ","
        i = 0
        target = 0
        ' Width and height both 0 mean automatic detection; a single non-positive value is
        ' reported as invalid. In both cases Button10 is disabled because target stays 0.
        If j_vwidth = 0 And j_vheight = 0 Then
            ret = "自動判定"
        ElseIf j_vwidth <= 0 Or j_vheight <= 0 Then
            ret = "解像度が不正です"
        Else
            Dim tmp_lines() As String = file2line("modify_font.txt", "shift_jis")
            ' If the file cannot be read, ret stays "" and target stays 0, so the label is blanked
            ' and Button10 is disabled.
            If tmp_lines IsNot Nothing Then
                For i = 0 To tmp_lines.Length - 1
                    If tmp_lines(i).IndexOf(hantei2) = 0 Or tmp_lines(i).IndexOf(hantei3) = 0 Then
                        ret = "該当有り：modify_font.txt " & (i + 1).ToString & "行目"
                        target = 1
                        Exit For
                    End If
                Next
                If target = 0 Then
                    ret = "該当無し"
                End If
            End If
        End If
        If target = 0 Then
            Me.Button10.Enabled = False
            Me.Button10.Text = "←左記フォントサイズ、倍率、解像度に該当するプリセットは設定されていません"
            Me.Button7.Text = "modify_font.txtに新規プリセット追加"
        Else
            Me.Button10.Enabled = True
            Me.Button10.Text = "←左記フォントサイズ、倍率、解像度を元にmodify_font.txtから設定済み数値を読み込む"
            Me.Button7.Text = "modify_font.txt内の既存データを修正"
        End If
        Me.LabelPresetName.Text = ret
        Return ret
    End Function

    ''' <summary>
    ''' Same as Button8: opens modify_font.txt with its associated program and ignores any failure.
    ''' </summary>
    Private Sub Button15_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button15.Click
        Try
            Process.Start("modify_font.txt")
        Catch ex As Exception
        End Try
    End Sub

End Class
