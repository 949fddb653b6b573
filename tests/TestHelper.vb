Imports System.Runtime.InteropServices

Module モジュール_テスト共通

    ''' <summary>
    ''' The log and chapter files are read back with this encoding.
    ''' </summary>
    Public ReadOnly sjis As Encoding = Encoding.GetEncoding("shift_jis")

    ''' <summary>
    ''' 組み上げたプログラム(exeと設定ファイル)をテストごとの新しいフォルダにコピーする
    ''' </summary>
    Function program_folder() As String
        ' A fresh GUID folder per call means no test sees files another test wrote.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "NicoConvAssTest_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        ' Only top-level files of the build output are copied; subfolders are not.
        For Each f As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
        Next
        Return dir
    End Function

    ''' <summary>
    ''' READMEの起動コマンド stubs/start でそのフォルダのプログラムを起動する
    ''' </summary>
    Function start_program(dir As String, args As String, Optional logs As String = "", Optional home As String = "") As Process
        Dim psi As New ProcessStartInfo(start_program_path(), args)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        ' The started program learns its folder only from this variable.
        psi.EnvironmentVariables("NICOCONVASS_DIR") = dir
        ' An empty argument leaves the inherited value of the variable untouched.
        If logs.Length > 0 Then psi.EnvironmentVariables("JKCOMMENTGETTER_LOGS") = logs
        If home.Length > 0 Then psi.EnvironmentVariables("HOME") = home
        Return Process.Start(psi)
    End Function

    Function start_program_path() As String
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(root, "stubs", "start"))
            ' The trailing slash is trimmed so that GetDirectoryName returns the parent and not
            ' the same folder again.
            root = Path.GetDirectoryName(root.TrimEnd("/"c))
        Loop
        Return Path.Combine(root, "stubs", "start")
    End Function

    ''' <summary>
    ''' stubs/startで開いた画面をactionで操作し、閉じるボタンで閉じる。失敗したときも画面を次のテストに残さない
    ''' </summary>
    Function use_window(dir As String, args As String, Optional action As Action(Of Long) = Nothing, Optional home As String = "") As Process
        Dim p As Process = start_program(dir, args, home:=home)
        Try
            ' find_window blocks until the window is visible. The Finally then kills the process
            ' if action or close_window throws.
            Dim window As Long = find_window()
            If action IsNot Nothing Then action(window)
            close_window(p, window)
        Finally
            If Not p.HasExited Then p.Kill()
        End Try
        Return p
    End Function

    ''' <summary>
    ''' コマンドラインで変換させ、終わるのを待ってNicoConvAss.logを返す
    ''' </summary>
    Function run_program(dir As String, args As String, Optional logs As String = "") As String
        Dim p As Process = start_program(dir, args, logs)
        ' Waits up to two minutes. The log is read only after the program has exited.
        Assert.True(p.WaitForExit(120000), "プログラムが終了しませんでした")
        Return File.ReadAllText(Path.Combine(dir, "NicoConvAss.log"), sjis)
    End Function

    Function chat(unixtime As Integer, mail As String, text As String) As String
        ' Thread, no, vpos and user_id are fixed. Text goes in unchanged, so any XML escaping is
        ' up to the caller.
        Return "<chat thread=""1"" no=""1"" vpos=""0"" date=""" & unixtime & """ mail=""" & mail & """ user_id=""t"">" & text & "</chat>" & vbCrLf
    End Function

    Function dialogues(assfile As String) As String()
        Return File.ReadAllLines(assfile).Where(Function(l) l.StartsWith("Dialogue:")).ToArray
    End Function

    ''' <summary>
    ''' 188バイトのパケットで録画を書く: 先頭にTOT、PAT、EIT、末尾にTOT
    ''' </summary>
    Sub write_ts(path As String, sid As Integer, start As DateTime, seconds As Integer)
        Dim packets As New List(Of Byte())
        ' Packet order is start TOT, PATs on PID 0, the EIT on PID 0x12, then the end TOT on PID
        ' 0x14.
        packets.Add(tot_packet(start))
        For i As Integer = 1 To 11
            ' PAT section: program 0 maps to network PID 0x10, and the service maps to PID 0x100.
            ' The service id is big-endian, so 1024 becomes 4, 0.
            packets.Add(ts_packet(&H0, {0, 0, &HB0, &H11, &H7F, &HE0, &HC1, 0, 0, 0, 0, &HE0, &H10, CByte(sid \ 256), CByte(sid Mod 256), &HE1, 0}))
        Next
        ' EIT section with table id 0x4E, followed by the same big-endian service id.
        packets.Add(ts_packet(&H12, {0, &H4E, &HF0, &H50, CByte(sid \ 256), CByte(sid Mod 256)}))
        packets.Add(tot_packet(start.AddSeconds(seconds)))
        File.WriteAllBytes(path, packets.SelectMany(Function(b) b).ToArray)
    End Sub

    Private Function tot_packet(t As DateTime) As Byte()
        ' Modified Julian Date counts days from 1858-11-17, so 2013-11-15 gives 56611, which is
        ' 0xDD 0x23.
        Dim mjd As Integer = (t.Date - New DateTime(1858, 11, 17)).Days
        ' Table id 0x73 is the TOT. The 24-hour hour, minute and second follow the MJD as BCD.
        Return ts_packet(&H14, {0, &H73, &H70, &H7, CByte(mjd \ 256), CByte(mjd Mod 256), bcd(t.Hour), bcd(t.Minute), bcd(t.Second)})
    End Function

    Private Function bcd(v As Integer) As Byte
        ' Two decimal digits packed into nibbles, so 21 becomes 0x21. This works only for 0 to 99.
        Return CByte((v \ 10) * 16 + v Mod 10)
    End Function

    Private Function ts_packet(pid As Integer, payload As Byte()) As Byte()
        ' Unused bytes stay 0xFF stuffing, so the payload must fit in the 184 bytes after the
        ' header.
        Dim b(187) As Byte
        For i As Integer = 0 To 187
            b(i) = &HFF
        Next
        ' Sync byte 0x47, the payload-unit-start bit plus the top PID bits, the low PID byte, and
        ' payload-only with continuity counter 0.
        b(0) = &H47 : b(1) = CByte(&H40 Or (pid \ 256)) : b(2) = CByte(pid Mod 256) : b(3) = &H10
        payload.CopyTo(b, 4)
        Return b
    End Function

    Private Structure XClientMessageEvent
        Public type As Integer
        Public serial As IntPtr
        Public send_event As Integer
        Public display As IntPtr
        Public window As IntPtr
        Public message_type As IntPtr
        Public format As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=29)> Public data As IntPtr()
    End Structure
    Private Declare Function XOpenDisplay Lib "libX11.so.6" (name As IntPtr) As IntPtr
    Private Declare Function XInternAtom Lib "libX11.so.6" (display As IntPtr, name As String, only_if_exists As Integer) As IntPtr
    Private Declare Function XSendEvent Lib "libX11.so.6" (display As IntPtr, window As IntPtr, propagate As Integer, mask As IntPtr, ByRef ev As XClientMessageEvent) As Integer
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (display As IntPtr) As Integer

    ''' <summary>
    ''' 名前の一致するウィンドウ(既定はプログラムの画面)が開くのを待ってそのIDを返す
    ''' </summary>
    Function find_window(Optional name As String = "NicoConvAss") As Long
        ' --sync waits for a visible window whose whole name matches. The name goes into that
        ' pattern unescaped.
        Dim search As Process = Process.Start(New ProcessStartInfo("xdotool", "search --sync --onlyvisible --name ""^" & name & "$""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim window As Long = Val(search.StandardOutput.ReadLine())
        ' The fixed second gives the window time to settle before the caller acts on it.
        Threading.Thread.Sleep(1000)
        Return window
    End Function

    ''' <summary>
    ''' コマンドを実行して終わるのを待ち、標準出力を返す
    ''' </summary>
    Function run_tool(file As String, args As String) As String
        Dim psi As New ProcessStartInfo(file, args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Encoding.UTF8}
        ' Makes the tool print UTF-8 to match StandardOutputEncoding, so Japanese window names
        ' survive.
        psi.EnvironmentVariables("LC_ALL") = "C.UTF-8"
        Dim p As Process = Process.Start(psi)
        ' Reading all output before WaitForExit keeps a full pipe from stalling the child.
        Dim out As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Threading.Thread.Sleep(300)
        Return out
    End Function

    ''' <summary>
    ''' ウィンドウ内の座標(デザイナーの位置)をクリックする
    ''' </summary>
    Sub click(window As Long, x As Integer, y As Integer)
        run_tool("xdotool", "mousemove --window " & window & " " & x & " " & y & " click 1")
        Threading.Thread.Sleep(200)
    End Sub

    ''' <summary>
    ''' 名前(コントロールのText)が一致するウィンドウが現れるのを待ち、その中央をクリックする
    ''' </summary>
    Sub click_named(name As String)
        For i As Integer = 1 To 20
            ' Groups 1 and 2 are the size, and groups 3 and 4 the absolute position. A 100x30
            ' window at +200+50 is clicked at 250,65. With run_tool's 300 ms pause, 20 tries last
            ' at least six seconds.
            Dim m As Match = Regex.Match(run_tool("xwininfo", "-root -tree"), """" & Regex.Escape(name) & """: \(\)\s+(\d+)x(\d+)\+-?\d+\+-?\d+\s+\+(\d+)\+(\d+)")
            If m.Success Then
                run_tool("xdotool", "mousemove " & (Val(m.Groups(3).Value) + Val(m.Groups(1).Value) \ 2) & " " & (Val(m.Groups(4).Value) + Val(m.Groups(2).Value) \ 2) & " click 1")
                Return
            End If
        Next
        Assert.Fail(name & "が現れませんでした")
    End Sub

    ''' <summary>
    ''' ラベルやボタンのTextを、デザイナーの位置にあるXウィンドウの名前から読む
    ''' </summary>
    Function control_text(window As Long, x As Integer, y As Integer) As String
        ' Matches a child whose position relative to the window equals the designer coordinates.
        ' It returns an empty string when nothing matches.
        Return Regex.Match(run_tool("xwininfo", "-tree -id " & window), """(.*)"": \(\)\s+\d+x\d+\+" & x & "\+" & y & "\s").Groups(1).Value
    End Function

    ''' <summary>
    ''' テキストボックスをクリックして全文をクリップボードにコピーし、その文字列を返す
    ''' </summary>
    Function box_text(window As Long, x As Integer, y As Integer) As String
        click(window, x, y)
        ' End then shift+Home selects only the current line, so this suits single-line boxes.
        run_tool("xdotool", "key End shift+Home ctrl+c")
        Return run_tool("xclip", "-o -selection clipboard")
    End Function

    ''' <summary>
    ''' テキストボックスの文字列を打ち替える
    ''' </summary>
    Sub type_text(window As Long, x As Integer, y As Integer, text As String)
        click(window, x, y)
        ' Clears the current line first so the typed text replaces it rather than appending.
        run_tool("xdotool", "key End shift+Home BackSpace")
        run_tool("xdotool", "type """ & text & """")
    End Sub

    ''' <summary>
    ''' 閉じるボタンと同じWM_DELETE_WINDOWを送り、プログラムの終了を待つ
    ''' </summary>
    Sub close_window(p As Process, window As Long)
        Dim d As IntPtr = XOpenDisplay(IntPtr.Zero)
        ' Type 33 is the X ClientMessage event. Format 32 makes data a list of longs, and the
        ' array length matches SizeConst 29.
        Dim ev As New XClientMessageEvent With {.type = 33, .window = New IntPtr(window), .format = 32, .data = New IntPtr(28) {}}
        ev.message_type = XInternAtom(d, "WM_PROTOCOLS", 0)
        ev.data(0) = XInternAtom(d, "WM_DELETE_WINDOW", 0)
        ' With propagate 0 and an empty mask, the event goes to the client that created the
        ' window.
        XSendEvent(d, ev.window, 0, IntPtr.Zero, ev)
        XCloseDisplay(d)
        ' Waits up to a minute for the program to handle the close and exit.
        Assert.True(p.WaitForExit(60000), "ウィンドウが閉じませんでした")
    End Sub

End Module
