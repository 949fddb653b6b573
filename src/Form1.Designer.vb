<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TextBoxLog = New System.Windows.Forms.TextBox()
        Me.TextBoxColor = New System.Windows.Forms.TextBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBoxFontsize = New System.Windows.Forms.ComboBox()
        Me.TextBoxDelay = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBoxRowlimit = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TextBoxHowlong = New System.Windows.Forms.TextBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBoxVwidth = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextBoxVheight = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextBoxMargin = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.TextBoxWriteFolder = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TextBoxStarttime = New System.Windows.Forms.TextBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.TextBoxScaleX = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.TextBoxXMB = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.TextBoxYMB = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.TextBoxYMB2 = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.TextBoxYKP = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.TextBoxOutline = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.TextBoxShadow = New System.Windows.Forms.TextBox()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.TextBoxVLC = New System.Windows.Forms.TextBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.LabelTest = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.TextBoxToumeido = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.TextBoxExt = New System.Windows.Forms.TextBox()
        Me.ComboBox1sec = New System.Windows.Forms.ComboBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.TextBoxFilename = New System.Windows.Forms.TextBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.CheckBoxNicoJK = New System.Windows.Forms.CheckBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.TextBoxChapterBufsec = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.ComboBoxAss2Chapter = New System.Windows.Forms.ComboBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.TextBoxScaleY = New System.Windows.Forms.TextBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.LabelPresetName = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.TextBoxMSTART_SEC = New System.Windows.Forms.TextBox()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.TextBoxCalc1 = New System.Windows.Forms.TextBox()
        Me.TextBoxCalc2 = New System.Windows.Forms.TextBox()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.Button20 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(643, 245)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(97, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.TabStop = False
        Me.Button1.Text = "字幕表示テスト"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBoxLog
        '
        Me.TextBoxLog.Location = New System.Drawing.Point(1, 589)
        Me.TextBoxLog.Multiline = True
        Me.TextBoxLog.Name = "TextBoxLog"
        Me.TextBoxLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxLog.Size = New System.Drawing.Size(612, 195)
        Me.TextBoxLog.TabIndex = 2
        '
        'TextBoxColor
        '
        Me.TextBoxColor.Location = New System.Drawing.Point(101, 260)
        Me.TextBoxColor.Name = "TextBoxColor"
        Me.TextBoxColor.Size = New System.Drawing.Size(350, 19)
        Me.TextBoxColor.TabIndex = 1105
        Me.TextBoxColor.Text = "pink,orange,yellow,green,cyan,purple,pink2,orange2,green2,cyan2,blue2"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(24, 239)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(52, 16)
        Me.CheckBox1.TabIndex = 1101
        Me.CheckBox1.Text = "上コメ"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(93, 239)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(52, 16)
        Me.CheckBox2.TabIndex = 1102
        Me.CheckBox2.Text = "下コメ"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(353, 281)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(92, 12)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "例: red,green,blue"
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(23, 263)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(72, 16)
        Me.CheckBox3.TabIndex = 10
        Me.CheckBox3.Text = "ランダム色"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(28, 90)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 12)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "フォントサイズ"
        '
        'ComboBoxFontsize
        '
        Me.ComboBoxFontsize.FormattingEnabled = True
        Me.ComboBoxFontsize.Items.AddRange(New Object() {"8", "9", "10", "11", "12", "14", "16", "18", "20", "22", "24", "26", "28", "36", "48", "72"})
        Me.ComboBoxFontsize.Location = New System.Drawing.Point(101, 86)
        Me.ComboBoxFontsize.Name = "ComboBoxFontsize"
        Me.ComboBoxFontsize.Size = New System.Drawing.Size(39, 20)
        Me.ComboBoxFontsize.TabIndex = 1003
        Me.ComboBoxFontsize.Text = "28"
        '
        'TextBoxDelay
        '
        Me.TextBoxDelay.Location = New System.Drawing.Point(443, 133)
        Me.TextBoxDelay.Name = "TextBoxDelay"
        Me.TextBoxDelay.Size = New System.Drawing.Size(30, 19)
        Me.TextBoxDelay.TabIndex = 1008
        Me.TextBoxDelay.Text = "0"
        Me.TextBoxDelay.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(406, 136)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(34, 12)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Delay"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(475, 136)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(17, 12)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "秒"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.Location = New System.Drawing.Point(5, 10)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(555, 12)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "TSファイル・コメントファイルをドラッグ＆ドロップしてください。同じフォルダに同名の.assファイルが作成されます"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(398, 90)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(179, 12)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "その他はmodify_font.txtを編集のこと"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(133, 288)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 12)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "行のみ表示"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(64, 288)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(35, 12)
        Me.Label7.TabIndex = 21
        Me.Label7.Text = "上から"
        '
        'TextBoxRowlimit
        '
        Me.TextBoxRowlimit.Location = New System.Drawing.Point(101, 285)
        Me.TextBoxRowlimit.Name = "TextBoxRowlimit"
        Me.TextBoxRowlimit.Size = New System.Drawing.Size(30, 19)
        Me.TextBoxRowlimit.TabIndex = 1106
        Me.TextBoxRowlimit.Text = "0"
        Me.TextBoxRowlimit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(133, 136)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(17, 12)
        Me.Label10.TabIndex = 25
        Me.Label10.Text = "秒"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(11, 136)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(86, 12)
        Me.Label11.TabIndex = 24
        Me.Label11.Text = "コメント表示期間"
        '
        'TextBoxHowlong
        '
        Me.TextBoxHowlong.Location = New System.Drawing.Point(101, 133)
        Me.TextBoxHowlong.Name = "TextBoxHowlong"
        Me.TextBoxHowlong.Size = New System.Drawing.Size(30, 19)
        Me.TextBoxHowlong.TabIndex = 1006
        Me.TextBoxHowlong.Text = "6"
        Me.TextBoxHowlong.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Checked = True
        Me.CheckBox4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox4.Location = New System.Drawing.Point(162, 239)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(74, 16)
        Me.CheckBox4.TabIndex = 1103
        Me.CheckBox4.Text = "0.5行表示"
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 12)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "スクリーン解像度"
        '
        'TextBoxVwidth
        '
        Me.TextBoxVwidth.Location = New System.Drawing.Point(101, 63)
        Me.TextBoxVwidth.Name = "TextBoxVwidth"
        Me.TextBoxVwidth.Size = New System.Drawing.Size(38, 19)
        Me.TextBoxVwidth.TabIndex = 1001
        Me.TextBoxVwidth.Text = "0"
        Me.TextBoxVwidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(141, 66)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(11, 12)
        Me.Label12.TabIndex = 30
        Me.Label12.Text = "x"
        '
        'TextBoxVheight
        '
        Me.TextBoxVheight.Location = New System.Drawing.Point(153, 63)
        Me.TextBoxVheight.Name = "TextBoxVheight"
        Me.TextBoxVheight.Size = New System.Drawing.Size(38, 19)
        Me.TextBoxVheight.TabIndex = 1002
        Me.TextBoxVheight.Text = "0"
        Me.TextBoxVheight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(197, 66)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(81, 12)
        Me.Label13.TabIndex = 31
        Me.Label13.Text = "（0は自動判定）"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(133, 496)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(17, 12)
        Me.Label14.TabIndex = 34
        Me.Label14.Text = "秒"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(16, 496)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(79, 12)
        Me.Label15.TabIndex = 33
        Me.Label15.Text = "録画前マージン"
        '
        'TextBoxMargin
        '
        Me.TextBoxMargin.Location = New System.Drawing.Point(101, 493)
        Me.TextBoxMargin.Name = "TextBoxMargin"
        Me.TextBoxMargin.Size = New System.Drawing.Size(30, 19)
        Me.TextBoxMargin.TabIndex = 1301
        Me.TextBoxMargin.Text = "0"
        Me.TextBoxMargin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(152, 496)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(423, 12)
        Me.Label16.TabIndex = 35
        Me.Label16.Text = "（動画に録画前マージンがある場合に指定してください。↓開始日時が指定秒早まります）"
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Location = New System.Drawing.Point(101, 567)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(94, 16)
        Me.CheckBox5.TabIndex = 1304
        Me.CheckBox5.Text = "番組名で保存"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'TextBoxWriteFolder
        '
        Me.TextBoxWriteFolder.Location = New System.Drawing.Point(101, 542)
        Me.TextBoxWriteFolder.Name = "TextBoxWriteFolder"
        Me.TextBoxWriteFolder.Size = New System.Drawing.Size(280, 19)
        Me.TextBoxWriteFolder.TabIndex = 1303
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(17, 546)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(76, 12)
        Me.Label18.TabIndex = 39
        Me.Label18.Text = "保存先フォルダ"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(383, 540)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(22, 23)
        Me.Button2.TabIndex = 40
        Me.Button2.TabStop = False
        Me.Button2.Text = "..."
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(280, 60)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(76, 23)
        Me.Button3.TabIndex = 41
        Me.Button3.TabStop = False
        Me.Button3.Text = "自動判定"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(406, 546)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(98, 12)
        Me.Label19.TabIndex = 42
        Me.Label19.Text = "（空白は同フォルダ）"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(428, 412)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(147, 23)
        Me.Button4.TabIndex = 1205
        Me.Button4.Text = "作成したassファイルを確認"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(237, 473)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(292, 12)
        Me.Label20.TabIndex = 44
        Me.Label20.Text = "（NicojCatch, NicojShiftのヘッダーから情報取得を試みます）"
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Location = New System.Drawing.Point(473, 371)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(110, 16)
        Me.CheckBox6.TabIndex = 45
        Me.CheckBox6.TabStop = False
        Me.CheckBox6.Text = "テスト文字列挿入"
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(16, 520)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(77, 12)
        Me.Label21.TabIndex = 47
        Me.Label21.Text = "番組開始日時"
        '
        'TextBoxStarttime
        '
        Me.TextBoxStarttime.Location = New System.Drawing.Point(101, 517)
        Me.TextBoxStarttime.Name = "TextBoxStarttime"
        Me.TextBoxStarttime.Size = New System.Drawing.Size(122, 19)
        Me.TextBoxStarttime.TabIndex = 1302
        Me.TextBoxStarttime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(224, 514)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(42, 23)
        Me.Button5.TabIndex = 1303
        Me.Button5.TabStop = False
        Me.Button5.Text = "現在"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(268, 514)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(42, 23)
        Me.Button6.TabIndex = 49
        Me.Button6.TabStop = False
        Me.Button6.Text = "クリア"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'TextBoxScaleX
        '
        Me.TextBoxScaleX.Location = New System.Drawing.Point(115, 110)
        Me.TextBoxScaleX.Name = "TextBoxScaleX"
        Me.TextBoxScaleX.Size = New System.Drawing.Size(30, 19)
        Me.TextBoxScaleX.TabIndex = 1004
        Me.TextBoxScaleX.Text = "200"
        Me.TextBoxScaleX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(147, 113)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(11, 12)
        Me.Label22.TabIndex = 51
        Me.Label22.Text = "%"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label23.Location = New System.Drawing.Point(633, 44)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(220, 12)
        Me.Label23.TabIndex = 52
        Me.Label23.Text = "[ 字幕を重ならずに表示するための設定 ]"
        '
        'TextBoxXMB
        '
        Me.TextBoxXMB.Location = New System.Drawing.Point(835, 144)
        Me.TextBoxXMB.Name = "TextBoxXMB"
        Me.TextBoxXMB.Size = New System.Drawing.Size(30, 19)
        Me.TextBoxXMB.TabIndex = 1401
        Me.TextBoxXMB.Text = "1.00"
        Me.TextBoxXMB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(867, 147)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(17, 12)
        Me.Label24.TabIndex = 54
        Me.Label24.Text = "倍"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(867, 169)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(17, 12)
        Me.Label25.TabIndex = 56
        Me.Label25.Text = "倍"
        '
        'TextBoxYMB
        '
        Me.TextBoxYMB.Location = New System.Drawing.Point(835, 166)
        Me.TextBoxYMB.Name = "TextBoxYMB"
        Me.TextBoxYMB.Size = New System.Drawing.Size(30, 19)
        Me.TextBoxYMB.TabIndex = 1402
        Me.TextBoxYMB.Text = "1.00"
        Me.TextBoxYMB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(867, 191)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(17, 12)
        Me.Label26.TabIndex = 58
        Me.Label26.Text = "倍"
        '
        'TextBoxYMB2
        '
        Me.TextBoxYMB2.Location = New System.Drawing.Point(835, 188)
        Me.TextBoxYMB2.Name = "TextBoxYMB2"
        Me.TextBoxYMB2.Size = New System.Drawing.Size(30, 19)
        Me.TextBoxYMB2.TabIndex = 1403
        Me.TextBoxYMB2.Text = "1.00"
        Me.TextBoxYMB2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(641, 191)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(193, 12)
        Me.Label27.TabIndex = 61
        Me.Label27.Text = "改行の高さとして更に掛け合わせる倍率"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(641, 169)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(167, 12)
        Me.Label28.TabIndex = 60
        Me.Label28.Text = "計算上の高さに掛け合わせる倍率"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(641, 147)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(171, 12)
        Me.Label29.TabIndex = 59
        Me.Label29.Text = "計算上の横幅に掛け合わせる倍率"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(643, 294)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(210, 23)
        Me.Button7.TabIndex = 62
        Me.Button7.TabStop = False
        Me.Button7.Text = "modify_font.txtに追加・修正"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(1032, 245)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(122, 23)
        Me.Button8.TabIndex = 63
        Me.Button8.TabStop = False
        Me.Button8.Text = "modify_font.txtを開く"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(956, 147)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(142, 12)
        Me.Label30.TabIndex = 66
        Me.Label30.Text = "改行間の空白ピクセルの高さ"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(1137, 147)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(17, 12)
        Me.Label31.TabIndex = 65
        Me.Label31.Text = "px"
        '
        'TextBoxYKP
        '
        Me.TextBoxYKP.Location = New System.Drawing.Point(1105, 144)
        Me.TextBoxYKP.Name = "TextBoxYKP"
        Me.TextBoxYKP.Size = New System.Drawing.Size(30, 19)
        Me.TextBoxYKP.TabIndex = 1404
        Me.TextBoxYKP.Text = "0"
        Me.TextBoxYKP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(956, 169)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(57, 12)
        Me.Label32.TabIndex = 69
        Me.Label32.Text = "アウトライン"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(1137, 169)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(17, 12)
        Me.Label33.TabIndex = 68
        Me.Label33.Text = "px"
        '
        'TextBoxOutline
        '
        Me.TextBoxOutline.Location = New System.Drawing.Point(1105, 166)
        Me.TextBoxOutline.Name = "TextBoxOutline"
        Me.TextBoxOutline.Size = New System.Drawing.Size(30, 19)
        Me.TextBoxOutline.TabIndex = 1405
        Me.TextBoxOutline.Text = "0"
        Me.TextBoxOutline.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(956, 191)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(41, 12)
        Me.Label34.TabIndex = 72
        Me.Label34.Text = "シャドウ"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(1137, 191)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(17, 12)
        Me.Label35.TabIndex = 71
        Me.Label35.Text = "px"
        '
        'TextBoxShadow
        '
        Me.TextBoxShadow.Location = New System.Drawing.Point(1105, 188)
        Me.TextBoxShadow.Name = "TextBoxShadow"
        Me.TextBoxShadow.Size = New System.Drawing.Size(30, 19)
        Me.TextBoxShadow.TabIndex = 1406
        Me.TextBoxShadow.Text = "0"
        Me.TextBoxShadow.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(1060, 213)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(22, 23)
        Me.Button9.TabIndex = 75
        Me.Button9.TabStop = False
        Me.Button9.Text = "..."
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(641, 218)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(97, 12)
        Me.Label36.TabIndex = 74
        Me.Label36.Text = "再生ソフト(vlc.exe)"
        '
        'TextBoxVLC
        '
        Me.TextBoxVLC.Location = New System.Drawing.Point(739, 215)
        Me.TextBoxVLC.Name = "TextBoxVLC"
        Me.TextBoxVLC.Size = New System.Drawing.Size(319, 19)
        Me.TextBoxVLC.TabIndex = 1407
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(643, 61)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(441, 23)
        Me.Button10.TabIndex = 76
        Me.Button10.TabStop = False
        Me.Button10.Text = "←左記フォントサイズ、倍率、解像度を元にmodify_font.txtから設定済み数値を読み込む"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(641, 123)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(415, 12)
        Me.Label37.TabIndex = 77
        Me.Label37.Text = "※下記数値はmodify_font.txtに書き込まれるまでは字幕表示テストにのみ反映されます"
        '
        'LabelTest
        '
        Me.LabelTest.AutoSize = True
        Me.LabelTest.ForeColor = System.Drawing.Color.Red
        Me.LabelTest.Location = New System.Drawing.Point(857, 97)
        Me.LabelTest.Name = "LabelTest"
        Me.LabelTest.Size = New System.Drawing.Size(63, 12)
        Me.LabelTest.TabIndex = 78
        Me.LabelTest.Text = "現在の設定"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(746, 252)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(174, 12)
        Me.Label38.TabIndex = 79
        Me.Label38.Text = "※表示は再生環境により異なります"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(335, 240)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(105, 12)
        Me.Label39.TabIndex = 82
        Me.Label39.Text = "0～255 （255=透明）"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(259, 240)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(41, 12)
        Me.Label40.TabIndex = 81
        Me.Label40.Text = "透明度"
        '
        'TextBoxToumeido
        '
        Me.TextBoxToumeido.Location = New System.Drawing.Point(301, 237)
        Me.TextBoxToumeido.Name = "TextBoxToumeido"
        Me.TextBoxToumeido.Size = New System.Drawing.Size(30, 19)
        Me.TextBoxToumeido.TabIndex = 1104
        Me.TextBoxToumeido.Text = "0"
        Me.TextBoxToumeido.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(12, 371)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(87, 12)
        Me.Label41.TabIndex = 84
        Me.Label41.Text = "保存時の拡張子"
        '
        'TextBoxExt
        '
        Me.TextBoxExt.Location = New System.Drawing.Point(101, 368)
        Me.TextBoxExt.Name = "TextBoxExt"
        Me.TextBoxExt.Size = New System.Drawing.Size(67, 19)
        Me.TextBoxExt.TabIndex = 1202
        Me.TextBoxExt.Text = ".ass"
        '
        'ComboBox1sec
        '
        Me.ComboBox1sec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1sec.FormattingEnabled = True
        Me.ComboBox1sec.Items.AddRange(New Object() {"ランダムms", "ランダム位置"})
        Me.ComboBox1sec.Location = New System.Drawing.Point(272, 131)
        Me.ComboBox1sec.Name = "ComboBox1sec"
        Me.ComboBox1sec.Size = New System.Drawing.Size(81, 20)
        Me.ComboBox1sec.TabIndex = 1007
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(182, 136)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(87, 12)
        Me.Label42.TabIndex = 86
        Me.Label42.Text = "1秒内コメ分散法"
        '
        'Label43
        '
        Me.Label43.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label43.Location = New System.Drawing.Point(11, 457)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(572, 2)
        Me.Label43.TabIndex = 87
        '
        'Label44
        '
        Me.Label44.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label44.Location = New System.Drawing.Point(627, 352)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(572, 2)
        Me.Label44.TabIndex = 88
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label45.Location = New System.Drawing.Point(631, 377)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(176, 12)
        Me.Label45.TabIndex = 89
        Me.Label45.Text = "[ ネットからのコメント取得テスト ]"
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(643, 398)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(169, 23)
        Me.Button11.TabIndex = 90
        Me.Button11.TabStop = False
        Me.Button11.Text = "JKCommnetGetter動作テスト"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(589, 60)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(24, 493)
        Me.Button12.TabIndex = 91
        Me.Button12.TabStop = False
        Me.Button12.Text = "字幕を重ならずに表示するためのプリセット　＆　ネットからのコメント取得テスト"
        Me.Button12.UseVisualStyleBackColor = True
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(316, 520)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(220, 12)
        Me.Label46.TabIndex = 92
        Me.Label46.Text = "（NicojCatch等のヘッダーが無い場合に指定）"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(20, 348)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(75, 12)
        Me.Label47.TabIndex = 94
        Me.Label47.Text = "出力ファイル名"
        '
        'TextBoxFilename
        '
        Me.TextBoxFilename.Location = New System.Drawing.Point(101, 345)
        Me.TextBoxFilename.Name = "TextBoxFilename"
        Me.TextBoxFilename.Size = New System.Drawing.Size(284, 19)
        Me.TextBoxFilename.TabIndex = 1201
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(391, 348)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(174, 12)
        Me.Label48.TabIndex = 95
        Me.Label48.Text = "（ファイル名 or フルパス）　※最優先"
        '
        'CheckBoxNicoJK
        '
        Me.CheckBoxNicoJK.AutoSize = True
        Me.CheckBoxNicoJK.Location = New System.Drawing.Point(102, 158)
        Me.CheckBoxNicoJK.Name = "CheckBoxNicoJK"
        Me.CheckBoxNicoJK.Size = New System.Drawing.Size(112, 16)
        Me.CheckBoxNicoJK.TabIndex = 1009
        Me.CheckBoxNicoJK.Text = "NicoJKログを優先"
        Me.CheckBoxNicoJK.UseVisualStyleBackColor = True
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(303, 418)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(17, 12)
        Me.Label49.TabIndex = 99
        Me.Label49.Text = "秒"
        '
        'TextBoxChapterBufsec
        '
        Me.TextBoxChapterBufsec.Location = New System.Drawing.Point(278, 415)
        Me.TextBoxChapterBufsec.Name = "TextBoxChapterBufsec"
        Me.TextBoxChapterBufsec.Size = New System.Drawing.Size(23, 19)
        Me.TextBoxChapterBufsec.TabIndex = 1204
        Me.TextBoxChapterBufsec.Text = "2"
        Me.TextBoxChapterBufsec.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(103, 418)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(175, 12)
        Me.Label50.TabIndex = 101
        Me.Label50.Text = "chapterの各ポイントを何秒早めるか"
        '
        'ComboBoxAss2Chapter
        '
        Me.ComboBoxAss2Chapter.FormattingEnabled = True
        Me.ComboBoxAss2Chapter.Items.AddRange(New Object() {"0 assのみ", "1 ass&chapter", "2 chapterのみ", "10 assのみ + NicoJKフォルダにass", "11 ass&chapter + NicoJKフォルダにass", "12 chapterのみ + NicoJKフォルダにass"})
        Me.ComboBoxAss2Chapter.Location = New System.Drawing.Point(101, 391)
        Me.ComboBoxAss2Chapter.Name = "ComboBoxAss2Chapter"
        Me.ComboBoxAss2Chapter.Size = New System.Drawing.Size(214, 20)
        Me.ComboBoxAss2Chapter.TabIndex = 1203
        Me.ComboBoxAss2Chapter.Text = "0 assのみ"
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(32, 394)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(63, 12)
        Me.Label51.TabIndex = 103
        Me.Label51.Text = "出力ファイル"
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label52.Location = New System.Drawing.Point(3, 217)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(77, 12)
        Me.Label52.TabIndex = 104
        Me.Label52.Text = "[ 表示設定 ]"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label53.Location = New System.Drawing.Point(4, 44)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(77, 12)
        Me.Label53.TabIndex = 105
        Me.Label53.Text = "[ 基本設定 ]"
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label54.Location = New System.Drawing.Point(4, 326)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(77, 12)
        Me.Label54.TabIndex = 106
        Me.Label54.Text = "[ 出力設定 ]"
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label55.Location = New System.Drawing.Point(4, 473)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(216, 12)
        Me.Label55.TabIndex = 107
        Me.Label55.Text = "[ txt, xml 時のみ有効となるオプション ]"
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Location = New System.Drawing.Point(20, 159)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(74, 12)
        Me.Label56.TabIndex = 108
        Me.Label56.Text = "コメント取得元"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(660, 276)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(17, 12)
        Me.Label17.TabIndex = 109
        Me.Label17.Text = "↓"
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label57.Location = New System.Drawing.Point(641, 97)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(207, 12)
        Me.Label57.TabIndex = 110
        Me.Label57.Text = "追加・修正する解像度＆フォント倍率："
        '
        'TextBoxScaleY
        '
        Me.TextBoxScaleY.Location = New System.Drawing.Point(178, 110)
        Me.TextBoxScaleY.Name = "TextBoxScaleY"
        Me.TextBoxScaleY.Size = New System.Drawing.Size(30, 19)
        Me.TextBoxScaleY.TabIndex = 1005
        Me.TextBoxScaleY.Text = "200"
        Me.TextBoxScaleY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Location = New System.Drawing.Point(210, 113)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(11, 12)
        Me.Label59.TabIndex = 113
        Me.Label59.Text = "%"
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Location = New System.Drawing.Point(162, 113)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(17, 12)
        Me.Label60.TabIndex = 114
        Me.Label60.Text = "縦"
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Location = New System.Drawing.Point(100, 114)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(17, 12)
        Me.Label61.TabIndex = 115
        Me.Label61.Text = "横"
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Location = New System.Drawing.Point(154, 90)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(234, 12)
        Me.Label62.TabIndex = 116
        Me.Label62.Text = "28と36(200%:200%)の組み合わせのみプリセット有"
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.Location = New System.Drawing.Point(33, 113)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(62, 12)
        Me.Label64.TabIndex = 118
        Me.Label64.Text = "フォント倍率"
        '
        'Button13
        '
        Me.Button13.Location = New System.Drawing.Point(362, 60)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(76, 23)
        Me.Button13.TabIndex = 119
        Me.Button13.TabStop = False
        Me.Button13.Text = "1440x1080"
        Me.Button13.UseVisualStyleBackColor = True
        '
        'Button14
        '
        Me.Button14.Location = New System.Drawing.Point(443, 60)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(76, 23)
        Me.Button14.TabIndex = 120
        Me.Button14.TabStop = False
        Me.Button14.Text = "1920x1080"
        Me.Button14.UseVisualStyleBackColor = True
        '
        'LabelPresetName
        '
        Me.LabelPresetName.AutoSize = True
        Me.LabelPresetName.ForeColor = System.Drawing.Color.Orange
        Me.LabelPresetName.Location = New System.Drawing.Point(309, 113)
        Me.LabelPresetName.Name = "LabelPresetName"
        Me.LabelPresetName.Size = New System.Drawing.Size(53, 12)
        Me.LabelPresetName.TabIndex = 121
        Me.LabelPresetName.Text = "自動判定"
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Location = New System.Drawing.Point(257, 113)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(52, 12)
        Me.Label58.TabIndex = 122
        Me.Label58.Text = "プリセット："
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(484, 108)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(91, 23)
        Me.Button15.TabIndex = 123
        Me.Button15.TabStop = False
        Me.Button15.Text = "modify_font.txt"
        Me.Button15.UseVisualStyleBackColor = True
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Location = New System.Drawing.Point(859, 300)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(262, 12)
        Me.Label63.TabIndex = 124
        Me.Label63.Text = "※このボタンを押さないかぎりプリセットは変更されません"
        '
        'Label65
        '
        Me.Label65.AutoSize = True
        Me.Label65.Location = New System.Drawing.Point(871, 317)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(208, 12)
        Me.Label65.TabIndex = 125
        Me.Label65.Text = "手動でmodify_font.txtを編集してもOKです"
        '
        'Button16
        '
        Me.Button16.Location = New System.Drawing.Point(455, 257)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(45, 23)
        Me.Button16.TabIndex = 1107
        Me.Button16.TabStop = False
        Me.Button16.Text = "標準"
        Me.Button16.UseVisualStyleBackColor = True
        '
        'Button17
        '
        Me.Button17.Location = New System.Drawing.Point(530, 235)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(45, 23)
        Me.Button17.TabIndex = 1108
        Me.Button17.TabStop = False
        Me.Button17.Text = "全色"
        Me.Button17.UseVisualStyleBackColor = True
        Me.Button17.Visible = False
        '
        'Button18
        '
        Me.Button18.Location = New System.Drawing.Point(502, 257)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(73, 23)
        Me.Button18.TabIndex = 1109
        Me.Button18.TabStop = False
        Me.Button18.Text = "色一覧表示"
        Me.Button18.UseVisualStyleBackColor = True
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Location = New System.Drawing.Point(321, 394)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(248, 12)
        Me.Label66.TabIndex = 1408
        Me.Label66.Text = "←10以上は「NicoJKログを優先」へのチェックが必要"
        '
        'Label68
        '
        Me.Label68.AutoSize = True
        Me.Label68.Location = New System.Drawing.Point(162, 181)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(345, 12)
        Me.Label68.TabIndex = 1409
        Me.Label68.Text = "動画ファイル作成日時が変更されている場合に動画スタート日時を △分"
        Me.Label68.Visible = False
        '
        'TextBoxMSTART_SEC
        '
        Me.TextBoxMSTART_SEC.Location = New System.Drawing.Point(505, 178)
        Me.TextBoxMSTART_SEC.Name = "TextBoxMSTART_SEC"
        Me.TextBoxMSTART_SEC.Size = New System.Drawing.Size(23, 19)
        Me.TextBoxMSTART_SEC.TabIndex = 1411
        Me.TextBoxMSTART_SEC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxMSTART_SEC.Visible = False
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.Location = New System.Drawing.Point(530, 181)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(45, 12)
        Me.Label67.TabIndex = 1412
        Me.Label67.Text = "秒にする"
        Me.Label67.Visible = False
        '
        'Label69
        '
        Me.Label69.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label69.Location = New System.Drawing.Point(627, 445)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(572, 2)
        Me.Label69.TabIndex = 1413
        '
        'Label70
        '
        Me.Label70.AutoSize = True
        Me.Label70.Location = New System.Drawing.Point(660, 490)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(61, 12)
        Me.Label70.TabIndex = 1414
        Me.Label70.Text = "UNIX TIME"
        '
        'Label71
        '
        Me.Label71.AutoSize = True
        Me.Label71.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label71.Location = New System.Drawing.Point(633, 465)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(186, 12)
        Me.Label71.TabIndex = 1415
        Me.Label71.Text = "[ 電卓　UNIX TIME　<-> 日付 ]"
        '
        'TextBoxCalc1
        '
        Me.TextBoxCalc1.Location = New System.Drawing.Point(725, 487)
        Me.TextBoxCalc1.Name = "TextBoxCalc1"
        Me.TextBoxCalc1.Size = New System.Drawing.Size(70, 19)
        Me.TextBoxCalc1.TabIndex = 1416
        Me.TextBoxCalc1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBoxCalc2
        '
        Me.TextBoxCalc2.Location = New System.Drawing.Point(672, 535)
        Me.TextBoxCalc2.Name = "TextBoxCalc2"
        Me.TextBoxCalc2.Size = New System.Drawing.Size(123, 19)
        Me.TextBoxCalc2.TabIndex = 1417
        Me.TextBoxCalc2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label72
        '
        Me.Label72.AutoSize = True
        Me.Label72.Location = New System.Drawing.Point(641, 538)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(29, 12)
        Me.Label72.TabIndex = 1418
        Me.Label72.Text = "日付"
        '
        'Button19
        '
        Me.Button19.Location = New System.Drawing.Point(733, 509)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(28, 23)
        Me.Button19.TabIndex = 1419
        Me.Button19.TabStop = False
        Me.Button19.Text = "↓"
        Me.Button19.UseVisualStyleBackColor = True
        '
        'Button20
        '
        Me.Button20.Location = New System.Drawing.Point(767, 509)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(28, 23)
        Me.Button20.TabIndex = 1420
        Me.Button20.TabStop = False
        Me.Button20.Text = "↑"
        Me.Button20.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(620, 782)
        Me.Controls.Add(Me.Button20)
        Me.Controls.Add(Me.Button19)
        Me.Controls.Add(Me.Label72)
        Me.Controls.Add(Me.TextBoxCalc2)
        Me.Controls.Add(Me.TextBoxCalc1)
        Me.Controls.Add(Me.Label71)
        Me.Controls.Add(Me.Label70)
        Me.Controls.Add(Me.Label69)
        Me.Controls.Add(Me.TextBoxMSTART_SEC)
        Me.Controls.Add(Me.Label67)
        Me.Controls.Add(Me.Label68)
        Me.Controls.Add(Me.TextBoxScaleY)
        Me.Controls.Add(Me.TextBoxScaleX)
        Me.Controls.Add(Me.Label66)
        Me.Controls.Add(Me.Button18)
        Me.Controls.Add(Me.Button17)
        Me.Controls.Add(Me.Button16)
        Me.Controls.Add(Me.Label65)
        Me.Controls.Add(Me.Label63)
        Me.Controls.Add(Me.Button15)
        Me.Controls.Add(Me.Label58)
        Me.Controls.Add(Me.LabelPresetName)
        Me.Controls.Add(Me.Button14)
        Me.Controls.Add(Me.Button13)
        Me.Controls.Add(Me.Label64)
        Me.Controls.Add(Me.Label62)
        Me.Controls.Add(Me.Label61)
        Me.Controls.Add(Me.Label60)
        Me.Controls.Add(Me.Label59)
        Me.Controls.Add(Me.Label57)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label56)
        Me.Controls.Add(Me.Label55)
        Me.Controls.Add(Me.Label54)
        Me.Controls.Add(Me.Label53)
        Me.Controls.Add(Me.Label52)
        Me.Controls.Add(Me.ComboBoxAss2Chapter)
        Me.Controls.Add(Me.Label51)
        Me.Controls.Add(Me.Label50)
        Me.Controls.Add(Me.Label49)
        Me.Controls.Add(Me.TextBoxChapterBufsec)
        Me.Controls.Add(Me.CheckBoxNicoJK)
        Me.Controls.Add(Me.Label48)
        Me.Controls.Add(Me.Label47)
        Me.Controls.Add(Me.TextBoxFilename)
        Me.Controls.Add(Me.Label46)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.Label45)
        Me.Controls.Add(Me.Label44)
        Me.Controls.Add(Me.Label43)
        Me.Controls.Add(Me.Label42)
        Me.Controls.Add(Me.ComboBox1sec)
        Me.Controls.Add(Me.Label41)
        Me.Controls.Add(Me.TextBoxExt)
        Me.Controls.Add(Me.Label39)
        Me.Controls.Add(Me.Label40)
        Me.Controls.Add(Me.TextBoxToumeido)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.LabelTest)
        Me.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.TextBoxVLC)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.TextBoxShadow)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.TextBoxOutline)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.TextBoxYKP)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.TextBoxYMB2)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.TextBoxYMB)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.TextBoxXMB)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.TextBoxStarttime)
        Me.Controls.Add(Me.CheckBox6)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.TextBoxWriteFolder)
        Me.Controls.Add(Me.CheckBox5)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.TextBoxMargin)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.TextBoxVheight)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBoxVwidth)
        Me.Controls.Add(Me.CheckBox4)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.TextBoxHowlong)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TextBoxRowlimit)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TextBoxDelay)
        Me.Controls.Add(Me.ComboBoxFontsize)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.TextBoxColor)
        Me.Controls.Add(Me.TextBoxLog)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(1222, 821)
        Me.Name = "Form1"
        Me.Text = "NicoConvAss"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
