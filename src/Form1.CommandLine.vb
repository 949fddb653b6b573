' Reads the program's command-line arguments into option and value pairs and copies each
' recognized value into the form's shared settings fields and the matching controls. It then fills
' in a missing video width or height and, if plain text other than option values was given, starts
' a conversion by passing that text to make_ass. The remaining handlers keep the same shared
' fields in step with the controls as the user edits them, refresh the size and font summary in
' LabelTest, and mirror the log string into a text box on a timer. When F_check_cmd changes a
' control's Text or Checked, that control's handler below also runs, so command-line values pass
' through these handlers on their way back into the fields.
Imports System.Media


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in two passes: tokenizing, then applying. An argument starting with "-" opens a new
    ''' slot in t_get, and the next argument becomes that slot's value in t_get_val. Any further
    ''' bare arguments are joined into t_temp as the file name, because v_cmd drops back to 0 after
    ''' one value and v_nextval stays 0. Example: "-width 1920 movie.ts" gives t_get(0)="-width",
    ''' t_get_val(0)="1920" and t_temp holding "movie.ts".
    ''' </summary>
    Private Sub F_check_cmd()
        Dim v_cmd As Integer
        Dim t_get(0) As String
        Dim t_get_val(0) As String
        Dim t_temp As String = ""
        ' v_cmd is 1 only from an option token until the token right after it, so exactly one
        ' value token attaches to each option.
        v_cmd = 0 'TRUE if (-)*

        ' v_chk is set only by -tx_margin and -delay and makes the next argument a value even if
        ' it starts with "-", so "-delay -2.5" stores "-2.5" rather than opening a new option.
        Dim v_chk As Integer = 0
        Dim i_pos As Integer = 0
        Dim v_nextval As Integer = 0
        Dim v_item As String
        '-------------------
        '-なし
        '-あり dakara shade
        '-ext:shade
        '-c xxxx:0 ue
        '-c xxxx:1 shita
        '-filename dakara shade
        '-------------------
        For Each v_item In My.Application.CommandLineArgs
            If v_item.Substring(0, 1) = "-" And v_chk = 0 Then
                v_nextval = 0
                v_cmd = 1
                ' The arrays grow by one per option with Preserve, so earlier pairs survive and
                ' index i_pos always names the slot being filled.
                ReDim Preserve t_get(i_pos)
                ReDim Preserve t_get_val(i_pos)
                t_get(i_pos) = trim8(v_item)
                ' Starting with an empty value means an option given with no value reaches the
                ' second pass as "", which Val turns into 0.
                t_get_val(i_pos) = ""
                'None Param
                If trim8(v_item) = "-tx_margin" Or trim8(v_item) = "-delay" Then
                    v_chk = 1
                Else
                    If trim8(v_item) = "-tx_starttime" Or trim8(v_item) = "-jkcg_starttime" Or trim8(v_item) = "-jkcg_endtime" Or trim8(v_item) = "-wfilename" Or trim8(v_item) = "-tx_writefolder" Then
                    End If
                End If
                i_pos += 1
                '------------------
            Else
                'val
                v_chk = 0
                If v_cmd = 0 And v_nextval = 0 Then
                    t_temp = t_temp & " " & trim8(v_item)
                Else
                    Try
                        If i_pos > 0 Then
                            t_get_val(i_pos - 1) = t_get_val(i_pos - 1) & " " & trim8(v_item)
                        End If
                    Catch ex As Exception
                    End Try
                End If
                ' Clearing v_cmd after one value sends a second bare token to t_temp: "-ext ass
                ' movie.ts" keeps ext="ass" and file name "movie.ts".
                v_cmd = 0
            End If
        Next
        If i_pos > 0 Then

            For i = 0 To i_pos - 1
                ' Names are lowercased only here, so "-Width" matches the cases below, while the
                ' look-ahead test for -tx_margin and -delay above compares the raw token.
                t_get(i) = trim8(t_get(i)).ToLower
                t_get_val(i) = trim8(t_get_val(i))
                ' Unrecognized option names match no case and are ignored without a log entry.
                Select Case t_get(i)
                    Case "-width"
                        v_width = Val(t_get_val(i))
                        log1write("パラメータ：width=" & v_width)

                    Case "-height"
                        v_height = Val(t_get_val(i))
                        log1write("パラメータ：height=" & v_height)

                    Case "-ue"
                        ' Only the value 1 ticks the box; "-ue 2" leaves it unticked while
                        ' allow_ue still holds 2.
                        allow_ue = Val(t_get_val(i))
                        If allow_ue = 1 Then
                            CheckBox1.Checked = True
                        Else
                            CheckBox1.Checked = False
                        End If
                        log1write("パラメータ：ue=" & allow_ue)

                    Case "-shita"
                        allow_shita = Val(t_get_val(i))
                        If allow_shita = 1 Then
                            CheckBox2.Checked = True
                        Else
                            CheckBox2.Checked = False
                        End If
                        log1write("パラメータ：shita=" & allow_shita)

                    Case "-halfline"
                        ' Unlike -ue and -shita, any nonzero value ticks this box, so "-halfline
                        ' 2" checks CheckBox4.
                        allow_05 = Val(t_get_val(i))
                        If allow_05 = 0 Then
                            CheckBox4.Checked = False
                        Else
                            CheckBox4.Checked = True
                        End If
                        log1write("パラメータ：halfline=" & allow_05)

                    Case "-color"
                        color_random_on = Val(t_get_val(i))
                        If color_random_on = 1 Then
                            CheckBox3.Checked = True
                        Else
                            CheckBox3.Checked = False
                        End If
                        log1write("パラメータ：color=" & color_random_on)


                    Case "-colorstr"
                        f_TextBoxColor = t_get_val(i)
                        TextBoxColor.Text = f_TextBoxColor
                        log1write("パラメータ：colorstr=" & f_TextBoxColor)


                    Case "-fontsize"
                        font_size = Val(t_get_val(i))
                        ' Setting the combo box text also triggers its SelectedIndexChanged
                        ' handler only when the selection changes, so font_size is assigned here
                        ' directly.
                        ComboBoxFontsize.Text = font_size
                        log1write("パラメータ：fontsize=" & font_size)

                    Case "-fontscale"
                        ' "120:80" sets X=120 and Y=80, "150" sets both to 150, and parts after
                        ' the second colon are ignored. Writing the text boxes then runs their
                        ' handlers, which reapply Int, so "120.5" ends up as 120.
                        Dim tempstr() As String = t_get_val(i).Split(":")
                        If tempstr.Length = 1 Then
                            font_ScaleX = Val(t_get_val(i))
                            font_ScaleY = font_ScaleX
                        ElseIf tempstr.Length >= 2 Then
                            font_ScaleX = Val(tempstr(0))
                            font_ScaleY = Val(tempstr(1))
                        End If
                        TextBoxScaleX.Text = font_ScaleX
                        TextBoxScaleY.Text = font_ScaleY
                        log1write("パラメータ：fontscale=" & font_ScaleX & "% :" & font_ScaleY & "%")

                    Case "-delay"
                        Try
                            ' Double.Parse rejects text with trailing characters that Val would
                            ' accept, so "1.5s" logs the error and falls back to 0.
                            comment_delay = Double.Parse(t_get_val(i))
                        Catch ex As Exception
                            log1write("【エラー】パラメータ：-delayの入力値が不正です")
                            comment_delay = 0
                        End Try
                        TextBoxDelay.Text = comment_delay
                        log1write("パラメータ：delay=" & comment_delay)

                    Case "-rowlimit"
                        row_limit = Val(t_get_val(i))
                        TextBoxRowlimit.Text = row_limit
                        log1write("パラメータ：rowlimit=" & row_limit)

                    Case "-viewtime"
                        HowLongTime = Val(t_get_val(i))
                        TextBoxHowlong.Text = HowLongTime
                        log1write("パラメータ：viewtime=" & HowLongTime)

                    Case "-tx_margin"
                        f_TextBoxMargin = Val(t_get_val(i))
                        TextBoxMargin.Text = f_TextBoxMargin
                        log1write("パラメータ：tx_margin=" & f_TextBoxMargin)

                    Case "-tx_programname"
                        WriteProgramName = Val(t_get_val(i))
                        If WriteProgramName = 1 Then
                            CheckBox5.Checked = True
                        Else
                            CheckBox5.Checked = False
                        End If
                        log1write("パラメータ：tx_programname=" & WriteProgramName)

                    Case "-tx_writefolder"
                        WriteFolder = t_get_val(i)
                        TextBoxWriteFolder.Text = WriteFolder
                        log1write("パラメータ：tx_writefolder=" & WriteFolder)

                    Case "-tx_starttime"
                        tx_starttime = t_get_val(i)
                        TextBoxStarttime.Text = tx_starttime
                        log1write("パラメータ：tx_starttime=" & tx_starttime)

                    Case "-jkcg_starttime"
                        jkcg_starttime = t_get_val(i)
                        log1write("パラメータ：jkcg_starttime=" & jkcg_starttime)

                    Case "-jkcg_endtime"
                        jkcg_endtime = t_get_val(i)
                        log1write("パラメータ：jkcg_endtime=" & jkcg_endtime)

                    Case "-jkcg_chname"
                        jkcg_chname = t_get_val(i)
                        log1write("パラメータ：jkcg_chname=" & jkcg_chname)

                    ' Two spellings reach the same setting; the log always shows the name
                    ' visibility.
                    Case "-opacity", "-visibility"
                        toumeido = Val(t_get_val(i))
                        TextBoxToumeido.Text = toumeido
                        log1write("パラメータ：visibility=" & toumeido)

                    Case "-random1sec"
                        random1sec = Val(t_get_val(i))
                        ' The value is used directly as the list position in ComboBox1sec.
                        ComboBox1sec.SelectedIndex = random1sec
                        log1write("パラメータ：random1sec=" & random1sec)

                    Case "-ext"
                        ass_ext = t_get_val(i)
                        TextBoxExt.Text = ass_ext
                        log1write("パラメータ：ext=" & ass_ext)

                    Case "-wfilename"
                        WriteFilename = t_get_val(i)
                        TextBoxFilename.Text = WriteFilename
                        log1write("パラメータ：wfilename=" & WriteFilename)

                    Case "-nicojk"
                        NicoJK_first = Val(t_get_val(i))
                        If NicoJK_first = 0 Then
                            CheckBoxNicoJK.Checked = False
                        Else
                            CheckBoxNicoJK.Checked = True
                        End If
                        log1write("パラメータ：nicojk=" & NicoJK_first)

                    Case "-chapter"
                        make_chapter = Val(t_get_val(i))
                        ' Values 1, 2, 10, 11 and 12 each select their own label. Every other
                        ' value, 0 included, shows the "0" label, but make_chapter keeps the
                        ' number that was passed.
                        Select Case make_chapter
                            Case 1
                                ComboBoxAss2Chapter.Text = "1 ass&chapter"
                            Case 2
                                ComboBoxAss2Chapter.Text = "2 chapterのみ"
                            Case 10
                                ComboBoxAss2Chapter.Text = "10 assのみ + NicoJKフォルダにass"
                            Case 11
                                ComboBoxAss2Chapter.Text = "11 ass&chapter + NicoJKフォルダにass"
                            Case 12
                                ComboBoxAss2Chapter.Text = "12 chapterのみ + NicoJKフォルダにass"
                            Case Else
                                ComboBoxAss2Chapter.Text = "0 assのみ"
                        End Select
                        log1write("パラメータ：chapter=" & make_chapter)

                    Case "-chapterbuf"
                        chapter_bufsec = Val(t_get_val(i))
                        TextBoxChapterBufsec.Text = chapter_bufsec
                        log1write("パラメータ：chapterbuf=" & chapter_bufsec)

                    Case "-waitstart"
                        wait_before_cmd = Val(t_get_val(i))
                        log1write("パラメータ：waitstart=" & wait_before_cmd)

                    Case "-c2vf"
                        Copy2SourceFolder = Val(t_get_val(i))
                        log1write("パラメータ：c2vf=" & Copy2SourceFolder)

                    Case "-c2td"
                        DeleteSourceTxt = Val(t_get_val(i))
                        log1write("パラメータ：c2td=" & DeleteSourceTxt)

                    Case "-mstartsec"
                        ' The option is accepted and logged, but its value is discarded.
                        log1write("パラメータ：mstartsecは廃止されました")

                End Select
                '-------------------
            Next
        End If
        ' Fills a missing height from the width. 1920 and 1440 map to 1080 and 720 maps to 480.
        ' Other widths use 16:9 with Int rounding down: 1280 gives 720 and 1000 gives 562. v_width
        ' and v_height may already hold values from the form, so a size set before this call
        ' counts too.
        If v_width > 0 And v_height = 0 Then
            Select Case v_width
                Case 1920, 1440
                    v_height = 1080
                Case 720
                    v_height = 480
                Case Else
                    v_height = Int(v_width / 16 * 9)
            End Select
        End If
        ' Fills a missing width the same way: 1080 gives 1920, 480 gives 720, and 720 gives
        ' Int(720/9*16)=1280.
        If v_width = 0 And v_height > 0 Then
            Select Case v_height
                Case 1080
                    v_width = 1920
                Case 480
                    v_width = 720
                Case Else
                    v_width = Int(v_height / 9 * 16)
            End Select
        End If
        ' Only positive sizes are written back, so a size still 0 leaves its text box untouched.
        If v_width > 0 Then
            TextBoxVwidth.Text = v_width
        End If
        If v_height > 0 Then
            TextBoxVheight.Text = v_height
        End If
        ' The file name is taken from the joined bare arguments and run through trim8; conversion
        ' starts only if something remains.
        t_temp = trim8(t_temp)
        If t_temp.Length > 0 Then
            log1write("パラメータ：filename=" & t_temp)
            ' Both flags are set before make_ass so that the call already sees them.
            cmd_multi_now = 100
            do_cmdline = 1
            make_ass(t_temp)
        End If

    End Sub

    ''' <summary>
    ''' Keeps f_TextBoxColor equal to the box text, including text typed by the user after startup.
    ''' </summary>
    Private Sub TextBoxColor_TextChanged(sender As Object, e As EventArgs) Handles TextBoxColor.TextChanged
        f_TextBoxColor = TextBoxColor.Text.ToString
    End Sub

    Private Sub ComboBoxFontsize_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxFontsize.SelectedIndexChanged
        ' Val reads the leading number of the entry, so an entry that starts with "32" yields 32
        ' and a non-numeric entry yields 0.
        font_size = Val(ComboBoxFontsize.Text.ToString)
        ' The same summary line is rebuilt in every size and scale handler, so whichever value
        ' changed, the label shows the current width, height, font size and scales.
        LabelTest.Text = TextBoxVwidth.Text.ToString & "x" & TextBoxVheight.Text.ToString & "　 フォントサイズ：" & font_size & "　 倍率：" & font_ScaleX & "%:" & font_ScaleY & "%"
        F_show_preset_name()
    End Sub

    Private Sub TextBoxScaleX_TextChanged(sender As Object, e As EventArgs) Handles TextBoxScaleX.TextChanged
        ' Int(Val(...)) keeps only the whole part: "87.9" becomes 87, and empty text becomes 0.
        font_ScaleX = Int(Val(TextBoxScaleX.Text.ToString))
        LabelTest.Text = TextBoxVwidth.Text.ToString & "x" & TextBoxVheight.Text.ToString & "　 フォントサイズ：" & font_size & "　 倍率：" & font_ScaleX & "%:" & font_ScaleY & "%"
        F_show_preset_name()
    End Sub

    Private Sub TextBoxScaleY_TextChanged(sender As Object, e As EventArgs) Handles TextBoxScaleY.TextChanged
        font_ScaleY = Int(Val(TextBoxScaleY.Text.ToString))
        LabelTest.Text = TextBoxVwidth.Text.ToString & "x" & TextBoxVheight.Text.ToString & "　 フォントサイズ：" & font_size & "　 倍率：" & font_ScaleX & ":" & font_ScaleY & "%"
        F_show_preset_name()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' log1_dummy holds the text last shown, so the log box is rewritten and redrawn only on
        ' ticks where log1 has changed.
        If log1 <> log1_dummy Then
            log1_dummy = log1
            TextBoxLog.Text = log1
            TextBoxLog.Refresh()
        End If

    End Sub

    Private Sub TextBoxVwidth_TextChanged(sender As Object, e As EventArgs) Handles TextBoxVwidth.TextChanged
        ' Button3 and F_check_cmd both set the size through this box, so v_width always ends up
        ' equal to the number shown.
        v_width = Val(TextBoxVwidth.Text.ToString)
        LabelTest.Text = TextBoxVwidth.Text.ToString & "x" & TextBoxVheight.Text.ToString & "　 フォントサイズ：" & font_size & "　 倍率：" & font_ScaleX & "%:" & font_ScaleY & "%"
        F_show_preset_name()
    End Sub

    Private Sub TextBoxVheight_TextChanged(sender As Object, e As EventArgs) Handles TextBoxVheight.TextChanged
        v_height = Val(TextBoxVheight.Text.ToString)
        LabelTest.Text = TextBoxVwidth.Text.ToString & "x" & TextBoxVheight.Text.ToString & "　 フォントサイズ：" & font_size & "　 倍率：" & font_ScaleX & "%:" & font_ScaleY & "%"
        F_show_preset_name()
    End Sub

    Private Sub TextBoxMargin_TextChanged(sender As Object, e As EventArgs) Handles TextBoxMargin.TextChanged
        ' The margin field follows the box as a number; non-numeric text gives 0.
        f_TextBoxMargin = Val(TextBoxMargin.Text.ToString)

    End Sub

    Private Sub CheckBox5_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox5.CheckedChanged
        If CheckBox5.Checked Then
            WriteProgramName = 1
        Else
            WriteProgramName = 0
        End If
    End Sub

    ''' <summary>
    ''' Returns the chosen path, or Nothing when the dialog is not closed with OK. An empty starting
    ''' path opens the dialog at "C:\".
    ''' </summary>
    Private Function F_get_folder(s As String)
        Dim f_folder As Object = Nothing
        FolderBrowserDialog1.Description = "フォルダを指定してください。"
        FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.Desktop

        If s.Length = 0 Then
            s = "C:\"
        End If
        FolderBrowserDialog1.SelectedPath = s
        FolderBrowserDialog1.ShowNewFolderButton = True

        If FolderBrowserDialog1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            f_folder = FolderBrowserDialog1.SelectedPath
        End If
        Return f_folder
    End Function

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click 'フォルダー選択
        ' When the dialog is cancelled, t1 is Nothing and reading its Length throws. The empty
        ' Catch absorbs this, so cancelling leaves the folder box unchanged.
        Dim t1 As String = F_get_folder(TextBoxWriteFolder.Text.ToString)
        Try
            If t1.Length > 0 Then
                TextBoxWriteFolder.Text = t1
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TextBoxWriteFolder_TextChanged(sender As Object, e As EventArgs) Handles TextBoxWriteFolder.TextChanged
        ' WriteFolder follows the box, whether the box was filled by typing, by the folder dialog
        ' or by -tx_writefolder.
        WriteFolder = TextBoxWriteFolder.Text.ToString

    End Sub

    Private Sub TextBoxFilename_TextChanged(sender As Object, e As EventArgs) Handles TextBoxFilename.TextChanged
        WriteFilename = TextBoxFilename.Text.ToString

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click '変換元サイズは削除
        ' Setting both boxes to 0 runs their TextChanged handlers, so v_width and v_height also
        ' become 0 and the next command-line size can fill them again.
        TextBoxVwidth.Text = 0
        TextBoxVheight.Text = 0

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Try
            ' Opens the file in makedfile with its associated program, but only when the name is
            ' non-empty and file_exist returns nonzero. Any error from the launch is swallowed.
            If makedfile.Length > 0 Then
                If file_exist(makedfile) <> 0 Then
                    Process.Start(makedfile)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CheckBox6_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox6.CheckedChanged
        ' viewtest mirrors the check box as 1 or 0.
        If CheckBox6.Checked Then
            viewtest = 1
        ElseIf Not CheckBox6.Checked Then
            viewtest = 0
        End If
    End Sub

    Private Sub TextBoxStarttime_TextChanged(sender As Object, e As EventArgs) Handles TextBoxStarttime.TextChanged
        ' tx_starttime holds the box text unchanged, so the format of the start time is whatever
        ' was typed, passed by -tx_starttime or filled in by Button5.
        tx_starttime = TextBoxStarttime.Text.ToString
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ' Now() is converted to text in the current culture's date format, and the TextChanged
        ' handler then copies it into tx_starttime.
        TextBoxStarttime.Text = Now()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' Clearing the box also empties tx_starttime through its TextChanged handler.
        TextBoxStarttime.Text = ""
    End Sub
End Class
