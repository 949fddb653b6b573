''' <summary>
''' Holds the program's shared settings and run state as public module fields that other code reads
''' and changes directly. For example, Color2RGB reads colorstr and toumeido, and getRandom advances
''' seed. Defaults written here are in place before any procedure runs. Two structures are also
''' defined here: a sort key for comment records, whose ordering depends on random1sec, and a
''' channel record matched by its sid.
''' </summary>
Module モジュール_共通変数
    Public version As String = "NicoConvAss v1.36"
    'おやくそく・・・アクセスランダム化
    Public seed As Integer = Environment.TickCount

    Public file_path_ts As String = ""
    Public file_name_ts As String = ""

    Public ruby_cmd As String = "ruby JKCommentGetter.rb"
    Public r_cmd1 As String = ""
    Public r_cmd2 As String = ""
    Public r_cmd3 As String = ""
    Public r_current As String = ""
    Public r_working As String = ""

    Public testmode As Integer = 0
    Public viewtest As Integer = 0

    '実際の値
    Public makedfile As String = ""

    Public NicoConvAss_started As Integer = 0

    Public random1sec As Integer = 0

    Public ass_ext As String = ".ass"
    ''' <summary>
    ''' Two hex digits that Color2RGB places as the alpha byte in front of every BGR color; in ASS,
    ''' 00 means fully opaque.
    ''' </summary>
    Public toumeido As String = "00"
    Public WriteProgramName As Integer = 0
    Public WriteFolder As String = ""
    Public WriteFilename As String = ""

    Public tx_starttime As String = ""
    Public jkcg_starttime As String = ""
    Public jkcg_endtime As String = ""
    Public jkcg_chname As String = ""

    'この時間から昔はコメントを出現させない
    Public HowLongTime As Integer = 6
    ''' <summary>
    ''' Converted from text at startup; it lies in the days just before the Integer seconds used by
    ''' time2unix overflow at Integer.MaxValue after 1970.
    ''' </summary>
    Public C_DAY2038 As Date = "2038/01/01 23:59"
    Public comment_delay As Double = 0
    Public row_limit As Double = 530000

    Public allow_ue As Integer = 0
    Public allow_shita As Integer = 0
    Public allow_05 As Integer = 1
    Public f_TextBoxColor As String = "pink,orange,yellow,green,cyan,purple,pink2,orange2,green2,cyan2,blue2"
    Public f_TextBoxAss As String = ""
    Public f_TextBoxMargin As Integer = 0

    Public NicoJK_first As Integer = 0
    Public NicoJK_path As String = ""
    Public v_width As Integer = 0
    Public v_height As Integer = 0
    Public MSTART_SEC As Integer = -1
    ''' <summary>
    ''' Table searched by Color2RGB: each entry is a color name, then a comma, then the #RRGGBB
    ''' value, then a CRLF line end.
    ''' </summary>
    Public colorstr As String = ""

    Public color_random_on As Integer = 0
    ''' <summary>
    ''' Each name is wrapped in colons, so a search for the name with a colon on each side matches
    ''' red but not red2 or truered.
    ''' </summary>
    Public nico_colors_str As String = ":white:red:pink:orange:yellow:green:cyan:blue:purple:black:white2:niconicowhite:red2:truered:pink2:orange2:passionorange:yellow2:madyellow:green2:elementalgreen:cyan2:blue2:marineblue:purple2:nobleviolet:black2:"
    'config用
    Public font_colors() As String
    Public font_colors_randomwrite() As String

    Public real_kaigyou_multiby As Double
    Public real_width_multiby As Double = 1.45 '増やせば・・・コメントの一つ一つの間隔が広がる
    Public real_height_multiby As Double = 1.5
    Public font_outline As Integer
    Public font_shadow As Integer
    Public font_between_row As Integer
    Public font_name As String = "MS PGothic"
    Public font_size As Integer = 28
    Public font_height_org As Integer
    Public font_height As Integer   'このコンフィグのコメント高さ
    Public font_kaigyou As Integer
    Public font_ScaleX As Integer = 200
    Public font_ScaleY As Integer = 200

    '実際の値(1920*1080)
    Public font_height_all As Integer
    Public howmanyrow As Integer
    Public row_left() As Double
    Public row_right() As Double
    Public row_ue() As Double
    Public row_shita() As Double

    Public cmd_done As Integer = 0
    Public do_cmdline As Integer = 0
    Public Copy2SourceFolder As Integer = 0
    Public DeleteSourceTxt As Integer = 0
    Public make_chapter As Integer = 0      '出力ファイル 一の位 0:assのみ 1:ass&chapter 2:chapterのみ 十の位 1:NicoJKフォルダにass
    Public chapter_bufsec As Integer = 2    'chapterの各ポイントを何秒早めるか

    ''' <summary>
    ''' Sort key for comment records. The fields are strings, so ordering is lexical: 99 sorts after
    ''' 100 unless the values have equal length.
    ''' </summary>
    Public Structure resusortstructure
        Implements System.IComparable
        Public xml As String
        Public utime_str As String
        Public startx As String

        Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
            ' With random1sec set to 1, records that share utime_str are ordered by startx;
            ' otherwise such ties compare as equal.
            If random1sec = 1 Then
                If utime_str = DirectCast(obj, resusortstructure).utime_str Then
                    Return startx.CompareTo(DirectCast(obj, resusortstructure).startx)
                Else
                    Return utime_str.CompareTo(DirectCast(obj, resusortstructure).utime_str)
                End If
            End If
            Return utime_str.CompareTo(DirectCast(obj, resusortstructure).utime_str)
        End Function
    End Structure

    Public Structure sidstructure
        Public jkid As Integer
        Public nid As Integer
        Public sid As Integer
        Public chiiki As String
        Public jigyousha As String
        Public width As Integer
        ''' <summary>
        ''' Matches against text holding a sid: Equals("101") is True when sid is 101, and an empty
        ''' string always gives False.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim caster As String
            caster = CType(obj, String)
            If caster = "" Then
                Return False
            End If
            If Me.sid = CDbl(caster) Then
                Return True
            End If

            Return False
        End Function
    End Structure
    Public ch_list() As sidstructure


    Public cmd_name() As String
    Public cmd_value() As String
    Public cmd_multi_now As Integer = 0 'cmdは１行に複数ある
    Public wait_before_cmd As Integer = 0 'cmd前に待つ

End Module
