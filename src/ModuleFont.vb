''' <summary>
''' Works out the on-screen text layout (display font height, line pitch and how many rows fit on
''' the screen) from multipliers that come from the form, from a matching preset line in
''' modify_font.txt, or from built-in defaults. The results are written to shared module-level
''' variables, and the row position arrays are resized to match the row count. It returns 1 when the
''' metrics were computed and 0 when a multiplier is zero.
''' </summary>
Module モジュール_フォント
    ''' <summary>
    ''' Passing 1 reads the values from the form's text boxes; any other value searches the presets.
    ''' </summary>
    Public Function set_font_by_resolution(ByVal test As Integer) As Integer
        Dim font_between_row_all As Integer = 0
        Dim completeok As Integer = 0
        If test = 1 Then
            '倍率指定がされているとき
            Try
                real_width_multiby = Convert.ToDouble(Form1.TextBoxXMB.Text.ToString)
                real_height_multiby = Convert.ToDouble(Form1.TextBoxYMB.Text.ToString)
                real_kaigyou_multiby = Convert.ToDouble(Form1.TextBoxYMB2.Text.ToString)
                font_between_row = CInt(Val(Form1.TextBoxYKP.Text.ToString))
                font_outline = CInt(Val(Form1.TextBoxOutline.Text.ToString))
                font_shadow = CInt(Val(Form1.TextBoxShadow.Text.ToString))
            Catch ex As Exception
                log1write("【エラー】パラメーターが不正です")
            End Try
        Else
            '基本形
            log1write(v_width & "x" & v_height & "," & font_size & "," & font_ScaleX & ":" & font_ScaleY & " を元にmodify_font.txtからプリセットを探します")
            ' If file2line returns Nothing, the loop is skipped and the defaults below apply.
            Dim l As String() = file2line("modify_font.txt", "shift_jis")
            Dim a As String()
            Dim hantei As Integer = 0
            If l Is Nothing = False Then
                For j As Integer = 0 To l.Length - 1
                    ' Text after ';' is treated as a comment and removed before the line is split.
                    If l(j).IndexOf(";") >= 0 Then
                        l(j) = l(j).Substring(0, l(j).IndexOf(";"))
                    End If
                    a = l(j).Split(",")
                    ' Lines without exactly nine comma-separated fields are ignored.
                    If a.Length = 9 Then
                        ' The scale field matches either as one value equal to both scales ("200"
                        ' matches 200:200) or as "X:Y"; the first matching line wins.
                        If a(0) = v_width & "x" & v_height And _
                        a(1) = font_size And _
                        (
                            (font_ScaleX.ToString = a(2) And _
                            font_ScaleY.ToString = a(2)) Or
                            (font_ScaleX.ToString & ":" & font_ScaleY.ToString = a(2))
                        ) Then
                            '合致したので変更
                            real_width_multiby = a(3)
                            real_height_multiby = a(4)
                            real_kaigyou_multiby = a(5)
                            font_between_row = a(6)
                            font_outline = a(7)
                            font_shadow = a(8)
                            hantei = 1
                            log1write("該当プリセット(" & (j + 1).ToString & "行目) " & l(j))
                            Exit For
                        End If
                    End If
                Next
            End If
            If hantei = 0 Then
                '該当なし 標準を使う
                real_width_multiby = 1.5
                real_height_multiby = 1.15
                real_kaigyou_multiby = 1.5
                font_between_row = 0
                font_outline = 0
                font_shadow = 4
                ' Only when no preset matched is a zero resolution replaced with 1440x1080.
                If v_width = 0 Or v_height = 0 Then
                    v_width = 1440
                    v_height = 1080
                End If
                log1write("該当プリセットが見当たらないので 1440x1080," & font_size & ",200:200,1.2,1.2,1.5,10,0,4 をセットしました")
            End If
        End If
        ' A zero multiplier would collapse the line pitch, so the metrics are skipped and 0 is
        ' returned.
        If real_width_multiby = 0 Or real_height_multiby = 0 Or real_kaigyou_multiby = 0 Then
            log1write("倍率指定が不正です。0倍にはできません")
        Else
            Dim textfo_real As System.Drawing.Font = New System.Drawing.Font(font_name, font_size)
            ' Only the pixel height of the sample string is used, as the base font height.
            Dim myp As Integer() = string_pixel_wh("園長先生", textfo_real)
            font_height_org = myp(1)
            font_height = font_height_org * real_height_multiby
            ' Example: a base height of 20 × 1.2 gives 24; × 1.5 gives 36; with a row gap of 4,
            ' the total gap is 16 and the line pitch is 40.
            font_between_row_all = font_height * real_kaigyou_multiby - font_height + font_between_row
            font_height_all = font_height * real_kaigyou_multiby + font_between_row
            Dim gapsita0ue1 As Integer = 0
            ' A quarter of the total gap is reserved before dividing; with the example, (1080 − 4)
            ' / 40 gives 26 rows.
            If font_between_row_all > 0 Then gapsita0ue1 = Int(font_between_row_all / 4)
            howmanyrow = Int((v_height - gapsita0ue1) / font_height_all)
            ' Left and right get two slots per row, top and bottom one; Preserve keeps existing
            ' entries.
            ReDim Preserve row_left(howmanyrow * 2)
            ReDim Preserve row_right(howmanyrow * 2)
            ReDim Preserve row_ue(howmanyrow)
            ReDim Preserve row_shita(howmanyrow)
            completeok = 1
        End If
        ' These log lines run even on failure and report whatever values are current.
        log1write("画面幅：" & v_width & "px")
        log1write("画面高：" & v_height & "px")
        log1write("表示文字列の横幅を導き出すため計算上の横幅に掛け合わせる倍率：" & real_width_multiby & "倍")
        log1write("オリジナルフォントの高さ：" & font_height_org & "px")
        log1write("表示フォントを導き出すためオリジナルフォント高に掛け合わせる倍率：" & real_height_multiby & "倍")
        log1write("表示フォントの高さ：" & font_height & "px")
        log1write("改行高を求めるため表示フォント高に掛け合わせる倍率：" & real_kaigyou_multiby & "倍")
        log1write("改行高：" & font_height_all & "px")
        log1write("改行間の空白ピクセルの高さ：" & font_between_row & "px")
        log1write("表示フォント間の縦の隙間高(合計)：" & font_between_row_all & "px")
        log1write("アウトライン：" & font_outline & "px")
        log1write("シャドウ：" & font_shadow & "px")
        Return completeok
    End Function
End Module
