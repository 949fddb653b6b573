' Handles the settings form's controls for the random foreground colour list, the minute-aligned
' start-second setting and a two-way converter between Unix seconds and date-time text. The colour
' handlers only write TextBoxColor.Text, either with a fixed list or with names read from
' color2RGB.txt, and a third button opens that same file in its associated program. The
' start-second box checks every edit and stores the result in the shared MSTART_SEC field, with -1
' meaning unset, then reports the kept value when focus leaves. The two converter buttons apply
' opposite 32400-second offsets, so converting one way and back returns the input.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' ランダムカラー・前景色をデフォルトにリセット
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>set TextBoxColor2=default pink,orange... color</remarks>
    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        ' Button2 is the default, so pressing Enter answers No, and the list is overwritten only
        ' on an explicit Yes.
        Dim result As DialogResult = MessageBox.Show("ランダム色を標準設定にリセットしますか?", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, _
                            MessageBoxDefaultButton.Button2)
        If result = Windows.Forms.DialogResult.Yes Then
            TextBoxColor.Text = "pink,orange,yellow,green,cyan,purple,pink2,orange2,green2,cyan2,blue2"
        End If
    End Sub


    ''' <summary>
    ''' ランダムカラー・前景色を全色に
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>set TextBoxColor2=use all color</remarks>
    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click
        Dim result As DialogResult = MessageBox.Show("ランダム色を使用出来る色全てにしますか?", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, _
                            MessageBoxDefaultButton.Button2)
        If result = Windows.Forms.DialogResult.Yes Then  '「はい」が選択された時
            'color2RGB.txtをTextBoxColor2=ランダム色 列挙 に
            Dim ary_file() As String
            Dim col_list$
            Dim col_sep$
            col_list = ""
            col_sep = ""
            ' A Nothing result is treated as a missing file and logged. Otherwise each line adds
            ' its trimmed first field, but only when it splits into exactly two comma fields:
            ' lines "a,b", "c,d" and "x,y,z" give "a,c". An empty file gives an empty list.
            ary_file = file2line("color2RGB.txt", "shift_jis")
            If Not ary_file Is Nothing Then
                Dim ary() As String
                For Each ln As String In ary_file
                    ary = ln.Split(",")
                    If ary.Length = 2 Then
                        col_list &= col_sep & trim8(ary(0))
                        ' The separator stays empty until the first name is added, so the list
                        ' never starts with a comma.
                        col_sep = ","
                    End If
                Next
                TextBoxColor.Text = col_list
            Else
                log1write("【エラー】color2RGB.txtが見つかりませんでした")
            End If
        End If
    End Sub

    ''' <summary>
    ''' 使用できる色一覧＆コードを外部エディタで表示
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>color2RGB.txt</remarks>
    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click
        Try
            ' Starting a file name opens it with the program associated with that file type; any
            ' failure is swallowed without a message.
            System.Diagnostics.Process.Start("color2RGB.txt")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 動画開始日時解析でTOTを優先し開始日時が△分00秒となるよう設定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>動画開始日時解析でTOTを優先し開始日時が△分00秒となるよう設定</remarks>
    Private Sub TextBoxMSTART_SEC_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxMSTART_SEC.TextChanged
        '動画開始日時解析でTOTを優先し開始日時が△分00秒となるよう設定
        Dim str As String
        str = TextBoxMSTART_SEC.Text.ToString
        ' Only numbers from 0 to 59 are stored. Anything else sets MSTART_SEC to -1 and empties
        ' the box, so the field never holds an out-of-range second.
        If IsNumeric(str) Then
            If Val(str) >= 0 And Val(str) < 60 Then
                MSTART_SEC = Val(str)
                ' Zero is still stored, but the user is warned that a blank box, not 0, means no
                ' setting.
                If Val(str) = 0 Then
                    log1write("【注意】無指定の場合は0ではなく空白にしてください")
                End If
            Else
                MSTART_SEC = -1
                ' Clearing the text raises TextChanged again, and the empty string takes the
                ' non-numeric branch, which only repeats the -1. For example, "75" ends with an
                ' empty box, -1 and an error log.
                TextBoxMSTART_SEC.Text = ""
                log1write("【エラー】設定できる値は0～59です")
            End If
        Else
            MSTART_SEC = -1
            TextBoxMSTART_SEC.Text = ""
        End If
    End Sub
    Private Sub TextBoxMSTART_SEC_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxMSTART_SEC.Leave
        '設定を採用
        log1write("動画開始日時解析でTOTを優先し開始日時が△分" & MSTART_SEC & "秒となるよう設定しました")
    End Sub

    ''' <summary>
    ''' UNIX時間←→日付時刻変換ボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>set TextBoxCalc2</remarks>
    Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click
        'UNIX時間→日付時刻
        Try
            Dim utime As Integer
            ' Val gives 0 for non-numeric text, so bad input shows the epoch plus the offset
            ' instead of an error. For example, input 0 becomes 32400 seconds and displays
            ' 1970/01/01 9:00:00 in the current culture's format.
            utime = Val(TextBoxCalc1.Text.ToString) + 32400  'UNIX時間(秒)
            Dim dt As DateTime = New DateTime(1970, 1, 1, 0, 0, 0, 0) '1970 1/1
            Dim a2 As DateTime = dt.AddSeconds(utime)                    '秒に変換
            TextBoxCalc2.Text = a2.ToShortDateString & " " & a2.ToLongTimeString
        Catch ex As Exception
            MsgBox("変換エラー")
        End Try
    End Sub
    Private Sub Button20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button20.Click
        Try
            '日付時刻→UNIX時間
            Dim dateFromUnixTime2 As Object = TextBoxCalc2.Text
            ' DateDiff parses the text itself, and unparseable text throws into the message box
            ' below. The subtraction undoes Button19's offset: "1970/01/01 9:00:00" gives 32400 -
            ' 32400 = 0.
            Dim a2 As Long = DateDiff("s", #1/1/1970#, dateFromUnixTime2) - 32400
            Dim utime As Integer
            ' Narrowing Long to Integer throws OverflowException when out of range, which the
            ' Catch reports as a conversion error.
            utime = a2
            TextBoxCalc1.Text = utime
        Catch ex As Exception
            MsgBox("変換エラー")
        End Try
    End Sub
End Class
