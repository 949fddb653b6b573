Imports System.Runtime.InteropServices

Module モジュール_テスト共通

    Public ReadOnly sjis As Encoding = Encoding.GetEncoding("shift_jis")

    ''' <summary>
    ''' 組み上げたプログラム(exeと設定ファイル)をテストごとの新しいフォルダにコピーする
    ''' </summary>
    Function program_folder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "NicoConvAssTest_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        For Each f As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
        Next
        Return dir
    End Function

    ''' <summary>
    ''' READMEの起動コマンド stubs/start でそのフォルダのプログラムを起動する
    ''' </summary>
    Function start_program(dir As String, args As String, Optional logs As String = "") As Process
        Dim psi As New ProcessStartInfo(start_program_path(), args)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.EnvironmentVariables("NICOCONVASS_DIR") = dir
        If logs.Length > 0 Then psi.EnvironmentVariables("JKCOMMENTGETTER_LOGS") = logs
        Return Process.Start(psi)
    End Function

    Function start_program_path() As String
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(root, "stubs", "start"))
            root = Path.GetDirectoryName(root.TrimEnd("/"c))
        Loop
        Return Path.Combine(root, "stubs", "start")
    End Function

    ''' <summary>
    ''' コマンドラインで変換させ、終わるのを待ってNicoConvAss.logを返す
    ''' </summary>
    Function run_program(dir As String, args As String, Optional logs As String = "") As String
        Dim p As Process = start_program(dir, args, logs)
        Assert.True(p.WaitForExit(120000), "プログラムが終了しませんでした")
        Return File.ReadAllText(Path.Combine(dir, "NicoConvAss.log"), sjis)
    End Function

    Function chat(unixtime As Integer, mail As String, text As String) As String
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
        packets.Add(tot_packet(start))
        For i As Integer = 1 To 11
            packets.Add(ts_packet(&H0, {0, 0, &HB0, &H11, &H7F, &HE0, &HC1, 0, 0, 0, 0, &HE0, &H10, CByte(sid \ 256), CByte(sid Mod 256), &HE1, 0}))
        Next
        packets.Add(ts_packet(&H12, {0, &H4E, &HF0, &H50, CByte(sid \ 256), CByte(sid Mod 256)}))
        packets.Add(tot_packet(start.AddSeconds(seconds)))
        File.WriteAllBytes(path, packets.SelectMany(Function(b) b).ToArray)
    End Sub

    Private Function tot_packet(t As DateTime) As Byte()
        Dim mjd As Integer = (t.Date - New DateTime(1858, 11, 17)).Days
        Return ts_packet(&H14, {0, &H73, &H70, &H7, CByte(mjd \ 256), CByte(mjd Mod 256), bcd(t.Hour), bcd(t.Minute), bcd(t.Second)})
    End Function

    Private Function bcd(v As Integer) As Byte
        Return CByte((v \ 10) * 16 + v Mod 10)
    End Function

    Private Function ts_packet(pid As Integer, payload As Byte()) As Byte()
        Dim b(187) As Byte
        For i As Integer = 0 To 187
            b(i) = &HFF
        Next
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
    ''' ウィンドウが開くのを待ってそのIDを返す
    ''' </summary>
    Function find_window() As Long
        Dim search As Process = Process.Start(New ProcessStartInfo("xdotool", "search --sync --onlyvisible --name ^NicoConvAss$") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim window As Long = Val(search.StandardOutput.ReadLine())
        Threading.Thread.Sleep(1000)
        Return window
    End Function

    ''' <summary>
    ''' ウィンドウ内の座標(デザイナーの位置)をクリックする
    ''' </summary>
    Sub click(window As Long, x As Integer, y As Integer)
        Process.Start(New ProcessStartInfo("xdotool", "mousemove --window " & window & " " & x & " " & y & " click 1") With {.UseShellExecute = False}).WaitForExit()
        Threading.Thread.Sleep(500)
    End Sub

    ''' <summary>
    ''' 閉じるボタンと同じWM_DELETE_WINDOWを送り、プログラムの終了を待つ
    ''' </summary>
    Sub close_window(p As Process, window As Long)
        Dim d As IntPtr = XOpenDisplay(IntPtr.Zero)
        Dim ev As New XClientMessageEvent With {.type = 33, .window = New IntPtr(window), .format = 32, .data = New IntPtr(28) {}}
        ev.message_type = XInternAtom(d, "WM_PROTOCOLS", 0)
        ev.data(0) = XInternAtom(d, "WM_DELETE_WINDOW", 0)
        XSendEvent(d, ev.window, 0, IntPtr.Zero, ev)
        XCloseDisplay(d)
        Assert.True(p.WaitForExit(60000), "ウィンドウが閉じませんでした")
    End Sub

End Module
