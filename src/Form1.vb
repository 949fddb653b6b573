' Loads the program's settings from NicoConvAss.ini at startup, keeps two checkbox choices in
' shared 0/1 flags, and writes the form's control values and the log back to disk when the form
' closes. Form1_Load runs setup in a fixed order: path setup, read_ini, window setup, colour and
' channel loading, then the command check. If a command run is active, Load waits and closes the
' form. NicoConvAss_started is set to 1 only at the end of Load, and FormClosing saves
' form_status.txt only when that flag is 1. The log file is written on every close.
Imports System.Threading
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboBox1sec As System.Windows.Forms.ComboBox
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents TextBoxFilename As System.Windows.Forms.TextBox
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxNicoJK As System.Windows.Forms.CheckBox
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents TextBoxChapterBufsec As System.Windows.Forms.TextBox
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxAss2Chapter As System.Windows.Forms.ComboBox
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents TextBoxScaleY As System.Windows.Forms.TextBox
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents Label64 As System.Windows.Forms.Label
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents LabelPresetName As System.Windows.Forms.Label
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents Label65 As System.Windows.Forms.Label
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents Label68 As System.Windows.Forms.Label
    Friend WithEvents TextBoxMSTART_SEC As System.Windows.Forms.TextBox
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents Label70 As System.Windows.Forms.Label
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCalc1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxCalc2 As System.Windows.Forms.TextBox
    Friend WithEvents Label72 As System.Windows.Forms.Label
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents Button20 As System.Windows.Forms.Button

    ''' <summary>
    ''' Returns how many recognised keys were read. Each line is trimmed with trim8, and everything
    ''' from the first ";" or "#" onward is cut off. The line is then split on "=" and the first
    ''' part is matched against the key names. For example, "ruby_cmd = C:\r\ruby.exe ; note" sets
    ''' r_cmd1 to "C:\r\ruby.exe". Only the text between the first and second "=" is used as the
    ''' value. Lines without "=" are ignored.
    ''' </summary>
    Function read_ini() As Integer
        Dim i, j As Integer
        read_ini = 0
        i = 0
        j = 0
        ' file_exist is compared with 1 to mean the file is present.
        If file_exist("NicoConvAss.ini") = 1 Then
            Const fn_ As String = "NicoConvAss.ini"
            Dim s0 As String() = file2line(fn_, "shift_jis")
            Dim s1 As String()
            Try
                If s0 Is Nothing Then Exit Try
                If s0.Length > 0 Then
                    For i = 0 To s0.Length - 1
                        s0(i) = trim8(s0(i))
                        If s0(i).IndexOf(";") >= 0 Then s0(i) = s0(i).Substring(0, s0(i).IndexOf(";"))
                        If s0(i).IndexOf("#") >= 0 Then s0(i) = s0(i).Substring(0, s0(i).IndexOf("#"))
                        s1 = s0(i).Split("=")
                        If s1.Length > 1 Then
                            For j = 0 To s1.Length - 1
                                s1(j) = trim8(s1(j))

                            Next
                            Select Case s1(0)
                                Case "nicoj_get_cmd"
                                    ruby_cmd = s1(1).ToString
                                    read_ini += 1
                                Case "ruby_cmd"
                                    r_cmd1 = s1(1).ToString
                                    read_ini += 1
                                Case "ruby_rb"
                                    r_cmd2 = s1(1).ToString
                                    read_ini += 1
                                Case "ruby_current"
                                    r_current = s1(1).ToString
                                    read_ini += 1
                                Case "ruby_working"
                                    r_working = s1(1).ToString
                                    read_ini += 1

                                Case "testmode"
                                    ' Val turns a non-numeric value into 0, so a bad testmode
                                    ' entry gives 0 rather than an error.
                                    testmode = Val(s1(1).ToString)
                                    read_ini += 1

                                Case "NicoJK_path"
                                    NicoJK_path = s1(1).ToString
                                    log1write("NicoJKログフォルダとして" & NicoJK_path & "をセットしました")
                                    read_ini += 1


                            End Select
                        End If


                    Next

                End If
            Catch ex As Exception
                ' Any exception while parsing closes the form instead of continuing with partly
                ' read settings.
                Me.Close()
            End Try
        Else
            ' A missing ini file is only logged. The path checks below still run on whatever
            ' values the variables already hold.
            log1write("【エラー】NicoConvAss.iniが見つかりませんでした")
        End If
        ' Splits r_cmd2 at its last backslash into a folder part, which keeps the trailing
        ' backslash, and a file name in r_cmd3. For example, "C:\tools\get.rb" becomes r_cmd2 =
        ' "C:\tools\" and r_cmd3 = "get.rb".
        If r_cmd1.Length > 0 And r_cmd2.Length > 0 Then
            i = r_cmd2.LastIndexOf("\")
            If i >= 0 Then
                Try
                    ' When the backslash is the last character, Substring(i + 1) returns an empty
                    ' string rather than throwing. So "C:\tools\" leaves r_cmd3 empty and ruby_cmd
                    ' is kept.
                    r_cmd3 = r_cmd2.Substring(i + 1)
                    r_cmd2 = r_cmd2.Substring(0, i + 1)
                Catch ex As Exception
                    r_cmd3 = ""
                End Try
            Else
                ' With no backslash at all, the whole value is treated as the file name and the
                ' folder part is empty.
                r_cmd3 = r_cmd2
                r_cmd2 = ""
            End If
            ' ruby_cmd, which is set from the nicoj_get_cmd key, is cleared whenever both ruby
            ' entries were given and a script file name was found.
            If r_cmd3.Length > 0 Then
                ruby_cmd = ""
            End If
        End If
        ' r_current is kept only if it contains ":\" or "\\", as in "C:\ruby" or "\\server\share".
        ' A relative value such as "ruby\bin" is cleared.
        If r_current.Length > 0 Then
            If r_current.IndexOf(":\") < 0 And r_current.IndexOf("\\") < 0 Then
                r_current = ""
            End If
        End If
        ' Same rule as r_current: r_working is cleared unless it looks drive-rooted or starts a
        ' network-style path.
        If r_working.Length > 0 Then
            If r_working.IndexOf(":\") < 0 And r_working.IndexOf("\\") < 0 Then
                r_working = ""
            End If
        End If
    End Function

    ''' <summary>
    ''' Mirrors the checkbox into allow_ue as 1 or 0.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            allow_ue = 1
        Else
            allow_ue = 0
        End If

    End Sub

    ''' <summary>
    ''' Mirrors the checkbox into allow_shita as 1 or 0.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked = True Then
            allow_shita = 1
        Else
            allow_shita = 0
        End If

    End Sub

    ''' <summary>
    ''' F_set_ppath4program is also called in Load before read_ini, so saving here follows the same
    ''' call as reading did.
    ''' </summary>
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        F_set_ppath4program()

        If NicoConvAss_started = 1 Then

            ' Builds "key = value" lines. Checkboxes are written as true/false and text boxes as
            ' trimmed text. The whole block is saved as Shift_JIS.
            Dim cont As String = ""
            cont = cont & "TextBoxColor = " & trim8(TextBoxColor.Text.ToString) & vbCrLf
            If CheckBox1.Checked = True Then
                cont &= "allow_ue = true" & vbCrLf
            Else
                cont &= "allow_ue = false" & vbCrLf
            End If
            If CheckBox2.Checked = True Then
                cont &= "allow_shita = true" & vbCrLf
            Else
                cont &= "allow_shita = false" & vbCrLf
            End If
            If CheckBox3.Checked = True Then
                cont &= "color_random_on = true" & vbCrLf
            Else
                cont &= "color_random_on = false" & vbCrLf
            End If
            If CheckBox4.Checked = True Then
                cont &= "allow_05 = true" & vbCrLf
            Else
                cont &= "allow_05 = false" & vbCrLf
            End If
            If CheckBox5.Checked = True Then
                cont &= "WriteProgramName = true" & vbCrLf
            Else
                cont &= "WriteProgramName = false" & vbCrLf
            End If
            If CheckBoxNicoJK.Checked = True Then
                cont &= "NicoJK_first = true" & vbCrLf
            Else
                cont &= "NicoJK_first = false" & vbCrLf
            End If
            cont &= "ComboBoxFontsize = " & trim8(ComboBoxFontsize.Text.ToString) & vbCrLf
            cont &= "TextBoxDelay = " & trim8(TextBoxDelay.Text.ToString) & vbCrLf
            cont &= "TextBoxRowlimit = " & trim8(TextBoxRowlimit.Text.ToString) & vbCrLf
            cont &= "TextBoxHowlong = " & trim8(TextBoxHowlong.Text.ToString) & vbCrLf
            cont &= "TextBoxVwidth = " & trim8(TextBoxVwidth.Text.ToString) & vbCrLf
            cont &= "TextBoxVheight = " & trim8(TextBoxVheight.Text.ToString) & vbCrLf
            cont &= "TextBoxMargin = " & trim8(TextBoxMargin.Text.ToString) & vbCrLf
            cont &= "TextBoxWriteFolder = " & trim8(TextBoxWriteFolder.Text.ToString) & vbCrLf
            cont &= "TextBoxScaleX = " & trim8(TextBoxScaleX.Text.ToString) & vbCrLf
            cont &= "TextBoxScaleY = " & trim8(TextBoxScaleY.Text.ToString) & vbCrLf
            cont &= "TextBoxXMB = " & trim8(TextBoxXMB.Text.ToString) & vbCrLf
            cont &= "TextBoxYMB = " & trim8(TextBoxYMB.Text.ToString) & vbCrLf
            cont &= "TextBoxYMB2 = " & trim8(TextBoxYMB2.Text.ToString) & vbCrLf
            cont &= "TextBoxYKP = " & trim8(TextBoxYKP.Text.ToString) & vbCrLf
            cont &= "TextBoxOutline = " & trim8(TextBoxOutline.Text.ToString) & vbCrLf
            cont &= "TextBoxShadow = " & trim8(TextBoxShadow.Text.ToString) & vbCrLf
            cont &= "TextBoxVLC = " & trim8(TextBoxVLC.Text.ToString) & vbCrLf
            cont &= "TextBoxToumeido = " & trim8(TextBoxToumeido.Text.ToString) & vbCrLf
            cont &= "TextBoxExt = " & trim8(TextBoxExt.Text.ToString) & vbCrLf
            ' Stores the selected index number, not the text, unlike ComboBoxAss2Chapter below,
            ' which stores its text.
            cont &= "ComboBox1sec = " & ComboBox1sec.SelectedIndex.ToString & vbCrLf
            cont &= "TextBoxFilename = " & trim8(TextBoxFilename.Text.ToString) & vbCrLf
            cont &= "TextBoxChapterBufsec = " & trim8(TextBoxChapterBufsec.Text.ToString) & vbCrLf
            cont &= "ComboBoxAss2Chapter = " & trim8(ComboBoxAss2Chapter.Text.ToString) & vbCrLf
            str2file("form_status.txt", cont, "shift_jis")

        End If
        ' The log is written whether or not startup finished, so errors logged during a failed
        ' Load are still saved.
        str2file("NicoConvAss.log", log1, "shift_jis")

    End Sub

    Private Sub Form1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        multi_init()

        log1write(version)
        log1write("ニコニコ実況カラー：" & nico_colors_str.Replace(":", " "))
        F_set_ppath4program()
        read_ini()
        ' Gives the combo box a defined selection before F_window_set runs. If nothing else
        ' changes it, the closing save writes index 0 instead of -1.
        ComboBox1sec.SelectedIndex = 0
        F_window_set()

        colorstr = file2str("Color2RGB.txt", "shift_jis")
        set_random_color()
        ' The same colon-separated string that is logged above, with spaces in place of colons, is
        ' split here into individual colour entries.
        font_colors = nico_colors_str.Split(":")
        ch_sid_load()
        F_check_cmd()
        ' While cmd_multi_now stays at 100, the loop sleeps 10 ms per pass and calls DoEvents so
        ' the UI keeps processing messages. After that, the form closes.
        If cmd_multi_now > 0 Then
            Do While cmd_multi_now = 100
                Thread.Sleep(10) : My.Application.DoEvents()
            Loop
            Me.Close()
        End If
        wait_before_cmd = 0

        Dim cont As String
        ' The contents of modify_font.txt are logged with spaces padded around each comma, which
        ' makes the entries easier to read in the log.
        cont = vbCrLf & "modify_font.txt" & vbCrLf & Trim(file2str("modify_font.txt", "shift_jis").Replace(",", "  ,  "))
        log1write(cont)
        ' Setting this flag is what allows FormClosing to write form_status.txt. The timer is
        ' started only after it.
        NicoConvAss_started = 1
        Timer1.Enabled = True

    End Sub

    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Copies ScaleX into ScaleY when ScaleX is positive and ScaleY is empty. For example, X =
        ' "1.2" and Y = "" gives Y = "1.2". Because Val of non-numeric text is 0, such text in
        ' ScaleX copies nothing.
        If Val(TextBoxScaleX.Text.ToString) > 0 And TextBoxScaleY.Text.ToString.Length = 0 Then TextBoxScaleY.Text = TextBoxScaleX.Text.ToString
    End Sub
End Class
