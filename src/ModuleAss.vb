''' <summary>
''' Builds the opening text of an ASS subtitle script from shared settings: a Script Info block
''' sized to the video, one style for each usable font_colors entry, and the Events header. When
''' test display is on, it also adds fixed calibration dialogue lines that draw a measured test
''' string at computed positions, so the font size and the width correction factors can be checked
''' by eye. The returned CRLF-separated text ends after the Events Format line or the calibration
''' lines, so further Dialogue lines can follow directly.
''' </summary>
Module モジュール_ass

    ''' <summary>
    ''' ass変数部　ヘッダー
    ''' </summary>
    ''' <param name="title">ヘッダーに記載するタイトル</param>
    ''' <returns>カラーコード付きヘッダー部を返す</returns>
    ''' <remarks></remarks>
    Public Function init_txtass(ByVal title As String) As String
        '初期設定文字列
        Dim txtass As String
        txtass = ""
        txtass = txtass & "[Script Info]" & vbCrLf
        txtass = txtass & "Title: " & title & vbCrLf
        txtass = txtass & "ScriptType: v4.00+" & vbCrLf
        txtass = txtass & "Collisions: Normal" & vbCrLf
        txtass = txtass & "ScaledBorderAndShadow: Yes" & vbCrLf
        ' PlayRes is taken from v_width and v_height, so the \move coordinates below are in video
        ' pixels.
        txtass = txtass & "PlayResX: " & v_width & vbCrLf
        txtass = txtass & "PlayResY: " & v_height & vbCrLf
        txtass = txtass & "Timer: 100.0000" & vbCrLf
        txtass = txtass & "WrapStyle: 0" & vbCrLf
        txtass = txtass & "" & vbCrLf
        txtass = txtass & "[V4+ Styles]" & vbCrLf
        txtass = txtass & "Format: Name, Fontname, Fontsize, PrimaryColour, SecondaryColour, OutlineColour, BackColour, Bold, Italic, Underline, StrikeOut, ScaleX, ScaleY, Spacing, Angle, BorderStyle, Outline, Shadow, Alignment, MarginL, MarginR, MarginV, Encoding" & vbCrLf
        'ループして定義
        Dim c As String
        Dim i As Integer
        ' Empty entries are skipped, and so are names for which Color2RGB returns an empty code.
        ' Each style is named after its colour, so a Dialogue line picks its colour by style name.
        ' Primary and secondary colour are both c, outline and back are &H plus toumeido plus
        ' 000000, bold is -1, alignment is 7, and margins are 20/20/40.
        For i = 0 To font_colors.Length - 1
            '色コードが記載されていれば
            If font_colors(i).Length > 0 Then
                '色を数字文字列に
                c = Color2RGB(font_colors(i))
                '色名があれば
                If c.Length > 0 Then
                    txtass = txtass & "Style: " & font_colors(i) & "," & font_name & "," & font_size & "," & c & "," & c & ",&H" & toumeido & "000000,&H" & toumeido & "000000,-1,0,0,0," & font_ScaleX & "," & font_ScaleY & ",0,0.00,1," & font_outline & "," & font_shadow & ",7,20,20,40,1" & vbCrLf
                End If
            End If
        Next i

        'テスト用文字列
        txtass = txtass & "" & vbCrLf
        txtass = txtass & "[Events]" & vbCrLf
        txtass = txtass & "Format: Layer, Start, End, Style, Actor, MarginL, MarginR, MarginV, Effect, Text" & vbCrLf
        ' Calibration lines are added when testmode is positive or viewtest equals 1.
        If testmode > 0 Or viewtest = 1 Then
            Dim ntest As String
            Dim i8 As Integer
            Dim msta As String
            Dim x As Integer
            Dim y As Integer
            Dim sat() As Integer

            '調整点
            ntest = "１２３４５６７８９０"

            '左上に余白表示
            msta = "Dialogue: 0,0:00:00.00,0:00:20.00,white,,0000,0000,0000,,"
            ' Rows sit at multiples of font_height_all, and each \move has the same start and end
            ' point, so every line stays still for the first 20 seconds.
            i8 = 0
            txtass = txtass & msta & "{\move(0," & (i8 + font_height_all * 0) & ",0," & (i8 + font_height_all * 0) & ")}" & "調整後の「左上文字列の右下端」が適切な間を置いて" & vbCrLf
            txtass = txtass & msta & "{\move(0," & (i8 + font_height_all * 1) & ",0," & (i8 + font_height_all * 1) & ")}" & "「右下文字列の左上端」になるようmodify_font.txtを修正してください" & vbCrLf
            txtass = txtass & msta & "{\move(0," & (i8 + font_height_all * 2) & ",0," & (i8 + font_height_all * 2) & ")}" & "修正前のオリジナル" & vbCrLf
            txtass = txtass & msta & "{\move(0," & (i8 + font_height_all * 3) & ",0," & (i8 + font_height_all * 3) & ")}" & ntest & vbCrLf
            '幅取得
            Dim font1 As New System.Drawing.Font(font_name, font_size)
            ' string_pixel_wh gives the width and height of ntest in font1. The second copy is
            ' placed at that width and one text height lower, so its top-left should touch the
            ' first copy's bottom-right. With font_height_all 30 and a measured size of (200, 28),
            ' the copies sit at (0, 90) and (200, 118).
            sat = string_pixel_wh(ntest, font1)
            x = sat(0) : y = sat(1)
            txtass = txtass & msta & "{\move(" & sat(0) & "," & (i8 + font_height_all * 3 + sat(1)) & "," & sat(0) & "," & (i8 + font_height_all * 3 + sat(1)) & ")}" & ntest & vbCrLf
            txtass = txtass & msta & "{\move(0," & (i8 + font_height_all * 5) & ",0," & (i8 + font_height_all * 5) & ")}" & "調整後の表示状況" & vbCrLf
            txtass = txtass & msta & "{\move(0," & (i8 + font_height_all * 6) & ",0," & (i8 + font_height_all * 6) & ")}" & ntest & vbCrLf
            ' The x offset is scaled by real_width_multiby: a width of 200 with a factor of 1.1
            ' places this copy at x = 220, showing the corrected fit.
            txtass = txtass & msta & "{\move(" & (sat(0) * real_width_multiby) & "," & (i8 + font_height_all * 7) & "," & (sat(0) * real_width_multiby) & "," & (i8 + font_height_all * 7) & ")}" & ntest & vbCrLf

            txtass = txtass & msta & "{\move(0," & (i8 + font_height_all * 8) & ",0," & (i8 + font_height_all * 8) & ")}" & "width=" & v_width & " height=" & v_height & " フォントサイズ=" & font_size & vbCrLf
            txtass = txtass & msta & "{\move(0," & (i8 + font_height_all * 9) & ",0," & (i8 + font_height_all * 9) & ")}" & "横幅倍率=" & real_width_multiby & " 縦倍率=" & real_height_multiby & " 改行倍率(x縦倍率)=" & real_kaigyou_multiby & vbCrLf

            ' The font is only used for measuring and is released before returning.
            font1.Dispose()
        End If
        Return txtass
    End Function
End Module
