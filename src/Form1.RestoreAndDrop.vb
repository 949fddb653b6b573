' Restores the form's saved settings, converts dropped files, and keeps integer fields in step
' with the form's controls. F_window_set reads form_status.txt as key=value lines and writes each
' known key into a control and, for the checkboxes, into a matching 1/0 field. Setting a control's
' Text or Checked also raises the change handlers below, so restored values reach comment_delay,
' row_limit, HowLongTime and the flags through those handlers as well. A drop passes each accepted
' path to make_ass and waits while cmd_multi_now stays at 100 before moving to the next path.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub F_window_set()     '前終了時の状態復元
        ' If file2line returns Nothing, the If below skips every step, and the controls keep
        ' whatever values they already had.
        Dim line2() As String = file2line("form_status.txt", "shift_jis")
        If Not line2 Is Nothing Then
            For i As Integer = 0 To line2.Length - 1
                Dim lin2 As String = line2(i)
                ' A value that itself contains "=" splits into more than two parts, so that line
                ' fails the length check and is skipped. A line with no "=" is skipped the same
                ' way.
                Dim line3() As String = lin2.Split("=")
                If (line3.Length = 2) Then
                    ' Keys that match no branch are ignored. If a key appears twice, the later
                    ' line wins because it is applied last.
                    Dim code As String = trim8(line3(0))
                    If code = "TextBoxColor" Then
                        TextBoxColor.Text = trim8(line3(1))
                    ElseIf code = "allow_ue" Then
                        ' Only the exact text "true", after trim8, turns a flag on. "True", "1" or
                        ' an empty value all set the checkbox off and the field to 0.
                        If trim8(line3(1)) = "true" Then
                            CheckBox1.Checked = True
                            allow_ue = 1
                        Else
                            CheckBox1.Checked = False
                            allow_ue = 0
                        End If
                    ElseIf code = "allow_shita" Then
                        If trim8(line3(1)) = "true" Then
                            CheckBox2.Checked = True
                            allow_shita = 1
                        Else
                            CheckBox2.Checked = False
                            allow_shita = 0
                        End If
                    ElseIf code = "color_random_on" Then
                        If trim8(line3(1)) = "true" Then
                            CheckBox3.Checked = True
                            color_random_on = 1
                        Else
                            CheckBox3.Checked = False
                            color_random_on = 0
                        End If
                    ElseIf code = "allow_05" Then
                        If trim8(line3(1)) = "true" Then
                            CheckBox4.Checked = True
                            allow_05 = 1
                        Else
                            CheckBox4.Checked = False
                            allow_05 = 0
                        End If
                    ElseIf code = "WriteProgramName" Then
                        If trim8(line3(1)) = "true" Then
                            CheckBox5.Checked = True
                            WriteProgramName = 1
                        Else
                            CheckBox5.Checked = False
                            WriteProgramName = 0
                        End If
                    ElseIf code = "NicoJK_first" Then
                        If trim8(line3(1)) = "true" Then
                            CheckBoxNicoJK.Checked = True
                            NicoJK_first = 1
                        Else
                            CheckBoxNicoJK.Checked = False
                            NicoJK_first = 0
                        End If
                    ElseIf code = "ComboBoxAss2Chapter" Then
                        ComboBoxAss2Chapter.Text = trim8(line3(1))
                    ElseIf code = "ComboBoxFontsize" Then
                        ComboBoxFontsize.Text = trim8(line3(1))
                    ElseIf code = "TextBoxDelay" Then
                        TextBoxDelay.Text = trim8(line3(1))
                    ElseIf code = "TextBoxRowlimit" Then
                        TextBoxRowlimit.Text = trim8(line3(1))
                    ElseIf code = "TextBoxHowlong" Then
                        TextBoxHowlong.Text = trim8(line3(1))
                    ElseIf code = "TextBoxVwidth" Then
                        TextBoxVwidth.Text = trim8(line3(1))
                    ElseIf code = "TextBoxVheight" Then
                        TextBoxVheight.Text = trim8(line3(1))
                    ElseIf code = "TextBoxMargin" Then
                        TextBoxMargin.Text = trim8(line3(1))
                    ElseIf code = "TextBoxWriteFolder" Then
                        TextBoxWriteFolder.Text = trim8(line3(1))
                    ElseIf code = "TextBoxScaleX" Then
                        TextBoxScaleX.Text = trim8(line3(1))
                    ElseIf code = "TextBoxScaleY" Then
                        TextBoxScaleY.Text = trim8(line3(1))
                    ElseIf code = "TextBoxScal" Then
                        TextBoxScaleX.Text = trim8(line3(1))
                        TextBoxScaleY.Text = trim8(line3(1))
                    ElseIf code = "TextBoxXMB" Then
                        TextBoxXMB.Text = trim8(line3(1))
                    ElseIf code = "TextBoxYMB" Then
                        TextBoxYMB.Text = trim8(line3(1))
                    ElseIf code = "TextBoxYMB2" Then
                        TextBoxYMB2.Text = trim8(line3(1))
                    ElseIf code = "TextBoxYKP" Then
                        TextBoxYKP.Text = trim8(line3(1))
                    ElseIf code = "TextBoxOutline" Then
                        TextBoxOutline.Text = trim8(line3(1))
                    ElseIf code = "TextBoxShadow" Then
                        TextBoxShadow.Text = trim8(line3(1))
                    ElseIf code = "TextBoxVLC" Then
                        TextBoxVLC.Text = trim8(line3(1))
                    ElseIf code = "TextBoxToumeido" Then
                        TextBoxToumeido.Text = trim8(line3(1))
                    ElseIf code = "TextBoxExt" Then
                        TextBoxExt.Text = trim8(line3(1))
                    ElseIf code = "ComboBox1sec" Then                '1秒に何個
                        ' Val turns text that is not numeric into 0, for example Val("abc") = 0,
                        ' so index 0 is selected. An index beyond the combo box's item list makes
                        ' the SelectedIndex setter throw.
                        ComboBox1sec.SelectedIndex = Val(trim8(line3(1)))
                    ElseIf code = "TextBoxFilename" Then             'Assファイル名
                        TextBoxFilename.Text = trim8(line3(1))
                    ElseIf code = "TextBoxChapterBufsec" Then        'Chapterタグ余裕秒数
                        TextBoxChapterBufsec.Text = trim8(line3(1))
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub Form1_DragDrop(sender As Object, e As DragEventArgs) Handles Me.DragDrop
        ' On Windows, GetData for FileDrop gives the dropped paths as a String array.
        Dim data() As String = e.Data.GetData(DataFormats.FileDrop, False)
        If data Is Nothing = False Then
            Dim i As Integer = 0
            For i = 0 To data.Length - 1
                Dim kakuchoushi As String = ""
                ' Any dot at position 0, or no dot at all (-1), leaves kakuchoushi empty, so that
                ' path is rejected. The comparison is case-sensitive, so ".TS" is refused. A dot
                ' in a folder name with none in the file name gives something like ".x\file",
                ' which is also refused.
                Dim ext_pointer As Integer = data(i).LastIndexOf(".")
                If ext_pointer > 0 Then
                    kakuchoushi = data(i).Substring(ext_pointer)
                End If
                If kakuchoushi = ".ts" Or kakuchoushi = ".xml" Or kakuchoushi = ".txt" Then
                    ' The value 100 marks a conversion as running. The wait loop below spins until
                    ' something changes cmd_multi_now away from 100.
                    cmd_multi_now = 100
                    make_ass(data(i))
                Else
                    log1write("ファイル形式が対応していません")
                    ' The message box appears only for a single-file drop, so dropping many
                    ' unsupported files writes log lines instead of opening one dialog per file.
                    If data.Length = 1 Then
                        MsgBox("ファイル形式が対応していません")
                    End If
                End If
                ' This check is true only after a supported file set cmd_multi_now to 100, so
                ' rejected paths skip the wait.
                If cmd_multi_now > 0 Then
                    ' Waits for the current file to finish before starting the next, so files
                    ' convert one at a time. DoEvents keeps the form responsive during the wait.
                    While cmd_multi_now = 100
                        Threading.Thread.Sleep(10)
                        My.Application.DoEvents()
                    End While
                End If
                ' Resetting after every path starts the next path from 0, so the wait check never
                ' carries over from the previous file.
                cmd_multi_now = 0       '終わり次第リセット
            Next
        End If
    End Sub

    Private Sub Form1_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter
        ' Without the Copy effect the cursor shows no drop, and DragDrop is not raised for data
        ' that is not files.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged
        ' Each handler maps the checkbox state to 1 or 0. When F_window_set sets Checked and the
        ' state changes, the handler sets the field again with the same value.
        If CheckBox3.Checked Then
            color_random_on = 1
        Else
            color_random_on = 0
        End If
    End Sub

    Private Sub CheckBox4_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox4.CheckedChanged
        If CheckBox4.Checked Then
            allow_05 = 1
        Else
            allow_05 = 0
        End If
    End Sub

    Private Sub CheckBoxNicoJK_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxNicoJK.CheckedChanged
        If CheckBoxNicoJK.Checked Then
            NicoJK_first = 1
        Else
            NicoJK_first = 0
        End If
    End Sub

    Private Sub TextBoxDelay_TextChanged(sender As Object, e As EventArgs) Handles TextBoxDelay.TextChanged
        Try
            ' Double.Parse throws on empty or non-numeric text, and the parse depends on the
            ' current culture. On failure, comment_delay keeps its last good value and only a log
            ' line is written.
            comment_delay = Double.Parse(TextBoxDelay.Text.ToString)
        Catch ex As Exception
            log1write("【エラー】delay欄の入力値が不正です")
        End Try
    End Sub

    Private Sub TextBoxRowlimit_TextChanged(sender As Object, e As EventArgs) Handles TextBoxRowlimit.TextChanged
        ' Val never throws. It reads the leading number and stops at the first character it cannot
        ' use, so "12abc" gives 12 and "" gives 0.
        row_limit = Val(TextBoxRowlimit.Text.ToString)
    End Sub

    Private Sub TextBoxHowlong_TextChanged(sender As Object, e As EventArgs) Handles TextBoxHowlong.TextChanged
        ' Like row_limit, HowLongTime is recalculated on every keystroke, so partial input such as
        ' "1" is applied while the user is still typing "15".
        HowLongTime = Val(TextBoxHowlong.Text.ToString)
    End Sub
End Class
