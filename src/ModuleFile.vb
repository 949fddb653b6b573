''' <summary>
''' Wraps System.IO calls so that callers get 1 or 0 flags, "" or Nothing instead of exceptions.
''' Failed deletes and timestamp changes are written to the log. The module also loads the channel
''' table ch_list from ch_sid.txt through file2line. That file name is relative, so it resolves
''' against the current directory, which F_set_ppath4program points at the program folder.
''' </summary>
Module モジュール_ファイル

    ''' <summary>
    ''' ファイルがあれば1、なければ0
    ''' </summary>
    Function file_exist(ByVal path As String) As Integer
        If System.IO.File.Exists(path) Then
            Return 1
        End If
        Return 0
    End Function

    ''' <summary>
    ''' フォルダがあれば1、なければ0
    ''' </summary>
    Function folder_exist(ByVal path As String) As Integer
        If System.IO.Directory.Exists(path) Then
            Return 1
        End If
        Return 0
    End Function

    ''' <summary>
    ''' ファイル全体を指定の文字コード("shift_jis"、"UTF-8")で読み込む。読めなければ""
    ''' </summary>
    Function file2str(ByVal path As String, ByVal encodingname As String) As String
        Try
            ' An unknown encoding name also throws here and is caught, giving "".
            Return System.IO.File.ReadAllText(path, System.Text.Encoding.GetEncoding(encodingname))
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' ファイルを改行を除いた行の配列で読み込む。読めなければNothing
    ''' </summary>
    Function file2line(ByVal path As String, ByVal encodingname As String) As String()
        Try
            ' Nothing marks a failure, while an empty file gives an empty array.
            Return System.IO.File.ReadAllLines(path, System.Text.Encoding.GetEncoding(encodingname))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 文字列をファイルに書き込む。書けたら1、失敗したら0
    ''' </summary>
    Function str2file(ByVal path As String, ByVal text As String, ByVal encodingname As String) As Integer
        Try
            ' An existing file is overwritten.
            System.IO.File.WriteAllText(path, text, System.Text.Encoding.GetEncoding(encodingname))
            Return 1
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' 行の配列を各行CRLF付きでファイルに書き込む
    ''' </summary>
    Sub line2file(ByVal path As String, ByVal lines() As String, ByVal encodingname As String)
        ' The trailing CRLF makes the last line end with one too. The success flag from str2file
        ' is discarded.
        str2file(path, String.Join(vbCrLf, lines) & vbCrLf, encodingname)
    End Sub

    Sub deletefile(ByVal path As String)
        Try
            ' A missing file is not an error, so only a failing delete is logged.
            If System.IO.File.Exists(path) Then
                System.IO.File.Delete(path)
            End If
        Catch ex As Exception
            log1write("【エラー】" & path & "を削除できませんでした")
        End Try
    End Sub

    ''' <summary>
    ''' フルパスから最後のフォルダ区切り以降のファイル名を取り出す
    ''' </summary>
    Function filepath2filename(ByVal path As String) As String
        ' Both separators are checked. With neither present, -1 + 1 = 0 returns the whole path,
        ' and "C:\a/b.ts" gives "b.ts".
        Return path.Substring(Math.Max(path.LastIndexOf("\"), path.LastIndexOf("/")) + 1)
    End Function

    ''' <summary>
    ''' ファイルの日時を指定の日時に変更する
    ''' </summary>
    Sub F_modify_filedate(ByVal path As String, ByVal time As DateTime)
        Try
            System.IO.File.SetLastWriteTime(path, time)
        Catch ex As Exception
            log1write("【エラー】" & path & "の日時を変更できませんでした")
        End Try
    End Sub

    ''' <summary>
    ''' プログラムのフォルダをカレントフォルダにする
    ''' </summary>
    Sub F_set_ppath4program()
        System.IO.Directory.SetCurrentDirectory(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location))
    End Sub

    ''' <summary>
    ''' ch_sid.txt(jkid,nid,sid,chiiki,jigyousha,width)からチャンネル一覧ch_listを作る。jkid=-1はニコニコ実況非対応
    ''' </summary>
    Sub ch_sid_load()
        Dim num As Integer = 0
        ' The list is reset first, so a missing file leaves an empty list rather than an earlier
        ' one.
        ch_list = New sidstructure() {}
        Dim lines() As String = file2line("ch_sid.txt", "shift_jis")
        If lines Is Nothing Then
            log1write("【エラー】ch_sid.txtが見つかりませんでした")
            Exit Sub
        End If
        For Each ln As String In lines
            Dim a() As String = ln.Split(",")
            ' Blank lines and lines without exactly six comma fields are skipped.
            If a.Length = 6 Then
                ' The array grows by one element for each accepted line.
                ReDim Preserve ch_list(num)
                ' Val gives 0 for text that does not start with a number.
                ch_list(num).jkid = Val(a(0))
                ch_list(num).nid = Val(a(1))
                ch_list(num).sid = Val(a(2))
                ch_list(num).chiiki = trim8(a(3))
                ch_list(num).jigyousha = trim8(a(4))
                ch_list(num).width = Val(a(5))
                num += 1
            End If
        Next
    End Sub

End Module
