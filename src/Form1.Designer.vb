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
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TextBoxServerUsername = New System.Windows.Forms.TextBox()
        Me.TextBoxServerPassword = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxServerIP = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBoxChowlogn = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBoxCmaxline = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBoxCmaxlength = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextBoxCspace = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TextBoxCvttsec = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TextBoxC1row = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.TextBoxCm3u8idle = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.TextBoxCdelay = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.ComboBoxCueshita = New System.Windows.Forms.ComboBox()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBoxSubON = New System.Windows.Forms.ComboBox()
        Me.ComboBoxAllowDouble = New System.Windows.Forms.ComboBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.CheckBoxTimeTest = New System.Windows.Forms.CheckBox()
        Me.ComboBoxAlign = New System.Windows.Forms.ComboBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.ComboBoxPosition = New System.Windows.Forms.ComboBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.ComboBoxVttLang = New System.Windows.Forms.ComboBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.ComboBoxM3u8Lang = New System.Windows.Forms.ComboBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Button1
        '
        Me.Button1.Enabled = False
        Me.Button1.Location = New System.Drawing.Point(555, -1)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "テスト"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(0, 340)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(630, 173)
        Me.TextBox1.TabIndex = 1
        '
        'TextBox2
        '
        Me.TextBox2.Enabled = False
        Me.TextBox2.Location = New System.Drawing.Point(369, 0)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(180, 19)
        Me.TextBox2.TabIndex = 2
        Me.TextBox2.Visible = False
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "NicojHLS"
        Me.NotifyIcon1.Visible = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(101, 26)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(100, 22)
        Me.ToolStripMenuItem1.Text = "終了"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 325)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 12)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "待機中"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(520, 34)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(53, 12)
        Me.Label17.TabIndex = 136
        Me.Label17.Text = "例：40003"
        '
        'TextBoxServerUsername
        '
        Me.TextBoxServerUsername.Location = New System.Drawing.Point(414, 52)
        Me.TextBoxServerUsername.Name = "TextBoxServerUsername"
        Me.TextBoxServerUsername.Size = New System.Drawing.Size(100, 19)
        Me.TextBoxServerUsername.TabIndex = 133
        '
        'TextBoxServerPassword
        '
        Me.TextBoxServerPassword.Location = New System.Drawing.Point(414, 73)
        Me.TextBoxServerPassword.Name = "TextBoxServerPassword"
        Me.TextBoxServerPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBoxServerPassword.Size = New System.Drawing.Size(100, 19)
        Me.TextBoxServerPassword.TabIndex = 134
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(332, 12)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(75, 12)
        Me.Label10.TabIndex = 135
        Me.Label10.Text = "サーバー設定"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(340, 34)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 12)
        Me.Label3.TabIndex = 131
        Me.Label3.Text = "サーバーIP (*)"
        '
        'TextBoxServerIP
        '
        Me.TextBoxServerIP.Location = New System.Drawing.Point(460, 31)
        Me.TextBoxServerIP.Name = "TextBoxServerIP"
        Me.TextBoxServerIP.Size = New System.Drawing.Size(54, 19)
        Me.TextBoxServerIP.TabIndex = 132
        Me.TextBoxServerIP.Text = "40003"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(340, 76)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(34, 12)
        Me.Label2.TabIndex = 130
        Me.Label2.Text = "PASS"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(340, 55)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(16, 12)
        Me.Label4.TabIndex = 129
        Me.Label4.Text = "ID"
        '
        'TextBoxChowlogn
        '
        Me.TextBoxChowlogn.Location = New System.Drawing.Point(220, 74)
        Me.TextBoxChowlogn.Name = "TextBoxChowlogn"
        Me.TextBoxChowlogn.Size = New System.Drawing.Size(23, 19)
        Me.TextBoxChowlogn.TabIndex = 139
        Me.TextBoxChowlogn.Text = "4"
        Me.TextBoxChowlogn.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(26, 77)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(160, 12)
        Me.Label6.TabIndex = 138
        Me.Label6.Text = "コメントを最低何秒間表示するか"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(245, 77)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(17, 12)
        Me.Label7.TabIndex = 140
        Me.Label7.Text = "秒"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(245, 98)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(17, 12)
        Me.Label8.TabIndex = 143
        Me.Label8.Text = "列"
        '
        'TextBoxCmaxline
        '
        Me.TextBoxCmaxline.Location = New System.Drawing.Point(220, 95)
        Me.TextBoxCmaxline.Name = "TextBoxCmaxline"
        Me.TextBoxCmaxline.Size = New System.Drawing.Size(23, 19)
        Me.TextBoxCmaxline.TabIndex = 142
        Me.TextBoxCmaxline.Text = "3"
        Me.TextBoxCmaxline.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(26, 98)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(106, 12)
        Me.Label9.TabIndex = 141
        Me.Label9.Text = "最大何列表示するか"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(26, 227)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(105, 12)
        Me.Label12.TabIndex = 144
        Me.Label12.Text = ".vtt内パラメータ line="
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(245, 140)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(29, 12)
        Me.Label13.TabIndex = 149
        Me.Label13.Text = "文字"
        '
        'TextBoxCmaxlength
        '
        Me.TextBoxCmaxlength.Location = New System.Drawing.Point(220, 137)
        Me.TextBoxCmaxlength.Name = "TextBoxCmaxlength"
        Me.TextBoxCmaxlength.Size = New System.Drawing.Size(23, 19)
        Me.TextBoxCmaxlength.TabIndex = 148
        Me.TextBoxCmaxlength.Text = "28"
        Me.TextBoxCmaxlength.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(26, 140)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(139, 12)
        Me.Label14.TabIndex = 147
        Me.Label14.Text = "横に最大何文字表示するか"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(245, 183)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(29, 12)
        Me.Label15.TabIndex = 152
        Me.Label15.Text = "文字"
        '
        'TextBoxCspace
        '
        Me.TextBoxCspace.Location = New System.Drawing.Point(220, 180)
        Me.TextBoxCspace.Name = "TextBoxCspace"
        Me.TextBoxCspace.Size = New System.Drawing.Size(23, 19)
        Me.TextBoxCspace.TabIndex = 151
        Me.TextBoxCspace.Text = "3"
        Me.TextBoxCspace.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(26, 183)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(173, 12)
        Me.Label16.TabIndex = 150
        Me.Label16.Text = "横に列挙する際の間の全角空白数"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(559, 132)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(17, 12)
        Me.Label18.TabIndex = 155
        Me.Label18.Text = "秒"
        '
        'TextBoxCvttsec
        '
        Me.TextBoxCvttsec.Location = New System.Drawing.Point(534, 129)
        Me.TextBoxCvttsec.Name = "TextBoxCvttsec"
        Me.TextBoxCvttsec.Size = New System.Drawing.Size(23, 19)
        Me.TextBoxCvttsec.TabIndex = 154
        Me.TextBoxCvttsec.Text = "3"
        Me.TextBoxCvttsec.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(340, 132)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(141, 12)
        Me.Label19.TabIndex = 153
        Me.Label19.Text = ".vttを何秒間隔で記録するか"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(245, 119)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(17, 12)
        Me.Label20.TabIndex = 158
        Me.Label20.Text = "列"
        '
        'TextBoxC1row
        '
        Me.TextBoxC1row.Location = New System.Drawing.Point(220, 116)
        Me.TextBoxC1row.Name = "TextBoxC1row"
        Me.TextBoxC1row.Size = New System.Drawing.Size(23, 19)
        Me.TextBoxC1row.TabIndex = 157
        Me.TextBoxC1row.Text = "2"
        Me.TextBoxC1row.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(26, 119)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(108, 12)
        Me.Label21.TabIndex = 156
        Me.Label21.Text = "1秒に書き込める列数"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(559, 152)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(17, 12)
        Me.Label23.TabIndex = 162
        Me.Label23.Text = "秒"
        '
        'TextBoxCm3u8idle
        '
        Me.TextBoxCm3u8idle.Location = New System.Drawing.Point(534, 149)
        Me.TextBoxCm3u8idle.Name = "TextBoxCm3u8idle"
        Me.TextBoxCm3u8idle.Size = New System.Drawing.Size(23, 19)
        Me.TextBoxCm3u8idle.TabIndex = 161
        Me.TextBoxCm3u8idle.Text = "10"
        Me.TextBoxCm3u8idle.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(340, 152)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(192, 12)
        Me.Label24.TabIndex = 160
        Me.Label24.Text = "放送終了とみなす映像m3u8アイドル秒"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(245, 56)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(17, 12)
        Me.Label25.TabIndex = 165
        Me.Label25.Text = "秒"
        '
        'TextBoxCdelay
        '
        Me.TextBoxCdelay.Location = New System.Drawing.Point(220, 53)
        Me.TextBoxCdelay.Name = "TextBoxCdelay"
        Me.TextBoxCdelay.Size = New System.Drawing.Size(23, 19)
        Me.TextBoxCdelay.TabIndex = 164
        Me.TextBoxCdelay.Text = "11"
        Me.TextBoxCdelay.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(26, 56)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(132, 12)
        Me.Label26.TabIndex = 163
        Me.Label26.Text = "コメントを何秒間遅らせるか"
        '
        'ComboBoxCueshita
        '
        Me.ComboBoxCueshita.FormattingEnabled = True
        Me.ComboBoxCueshita.Items.AddRange(New Object() {"無指定", "0%", "35%", "50%", "65%", "100%"})
        Me.ComboBoxCueshita.Location = New System.Drawing.Point(220, 223)
        Me.ComboBoxCueshita.Name = "ComboBoxCueshita"
        Me.ComboBoxCueshita.Size = New System.Drawing.Size(56, 20)
        Me.ComboBoxCueshita.TabIndex = 166
        Me.ComboBoxCueshita.Text = "0%"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(332, 362)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(253, 12)
        Me.Label27.TabIndex = 170
        Me.Label27.Text = "HLS_optionの-segment_timeの値の2倍以上を推奨"
        Me.Label27.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(26, 34)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(139, 12)
        Me.Label5.TabIndex = 171
        Me.Label5.Text = "ムービースタート時に字幕ON"
        '
        'ComboBoxSubON
        '
        Me.ComboBoxSubON.FormattingEnabled = True
        Me.ComboBoxSubON.Items.AddRange(New Object() {"YES", "NO"})
        Me.ComboBoxSubON.Location = New System.Drawing.Point(220, 31)
        Me.ComboBoxSubON.Name = "ComboBoxSubON"
        Me.ComboBoxSubON.Size = New System.Drawing.Size(56, 20)
        Me.ComboBoxSubON.TabIndex = 172
        Me.ComboBoxSubON.Text = "YES"
        '
        'ComboBoxAllowDouble
        '
        Me.ComboBoxAllowDouble.FormattingEnabled = True
        Me.ComboBoxAllowDouble.Items.AddRange(New Object() {"許可", "不可"})
        Me.ComboBoxAllowDouble.Location = New System.Drawing.Point(220, 158)
        Me.ComboBoxAllowDouble.Name = "ComboBoxAllowDouble"
        Me.ComboBoxAllowDouble.Size = New System.Drawing.Size(56, 20)
        Me.ComboBoxAllowDouble.TabIndex = 174
        Me.ComboBoxAllowDouble.Text = "許可"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(26, 162)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(98, 12)
        Me.Label28.TabIndex = 173
        Me.Label28.Text = "1列に複数コメントを"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(412, 34)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(49, 12)
        Me.Label29.TabIndex = 175
        Me.Label29.Text = "127.0.0.1:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(332, 378)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(166, 12)
        Me.Label11.TabIndex = 176
        Me.Label11.Text = "作者は-segment_time 3で15です"
        Me.Label11.Visible = False
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label22.Location = New System.Drawing.Point(8, 12)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(57, 12)
        Me.Label22.TabIndex = 177
        Me.Label22.Text = "字幕設定"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label30.Location = New System.Drawing.Point(332, 111)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(57, 12)
        Me.Label30.TabIndex = 178
        Me.Label30.Text = "詳細設定"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(332, 394)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(260, 12)
        Me.Label31.TabIndex = 179
        Me.Label31.Text = "予期せぬコメント取得終了が起こらない値にしてください"
        Me.Label31.Visible = False
        '
        'CheckBoxTimeTest
        '
        Me.CheckBoxTimeTest.AutoSize = True
        Me.CheckBoxTimeTest.Location = New System.Drawing.Point(553, 321)
        Me.CheckBoxTimeTest.Name = "CheckBoxTimeTest"
        Me.CheckBoxTimeTest.Size = New System.Drawing.Size(77, 16)
        Me.CheckBoxTimeTest.TabIndex = 180
        Me.CheckBoxTimeTest.Text = "タイムテスト"
        Me.CheckBoxTimeTest.UseVisualStyleBackColor = True
        '
        'ComboBoxAlign
        '
        Me.ComboBoxAlign.FormattingEnabled = True
        Me.ComboBoxAlign.Items.AddRange(New Object() {"無指定", "start", "middle", "end", "left", "center", "right"})
        Me.ComboBoxAlign.Location = New System.Drawing.Point(220, 245)
        Me.ComboBoxAlign.Name = "ComboBoxAlign"
        Me.ComboBoxAlign.Size = New System.Drawing.Size(56, 20)
        Me.ComboBoxAlign.TabIndex = 183
        Me.ComboBoxAlign.Text = "end"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(26, 249)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(111, 12)
        Me.Label33.TabIndex = 182
        Me.Label33.Text = ".vtt内パラメータ align="
        '
        'ComboBoxPosition
        '
        Me.ComboBoxPosition.FormattingEnabled = True
        Me.ComboBoxPosition.Items.AddRange(New Object() {"無指定", "0%", "100%"})
        Me.ComboBoxPosition.Location = New System.Drawing.Point(220, 267)
        Me.ComboBoxPosition.Name = "ComboBoxPosition"
        Me.ComboBoxPosition.Size = New System.Drawing.Size(56, 20)
        Me.ComboBoxPosition.TabIndex = 185
        Me.ComboBoxPosition.Text = "100%"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(26, 271)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(131, 12)
        Me.Label34.TabIndex = 184
        Me.Label34.Text = ".vtt内パラメータ  position="
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label32.Location = New System.Drawing.Point(332, 227)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(118, 12)
        Me.Label32.TabIndex = 181
        Me.Label32.Text = ".vtt内パラメータ 注釈"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(340, 262)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(93, 12)
        Me.Label35.TabIndex = 186
        Me.Label35.Text = "align：テキスト寄せ"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(339, 292)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(223, 12)
        Me.Label36.TabIndex = 187
        Me.Label36.Text = "初期設定　line=0% align=end position=100%"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(340, 247)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(153, 12)
        Me.Label37.TabIndex = 188
        Me.Label37.Text = "line：表示位置0%=上 100%=下"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(340, 277)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(133, 12)
        Me.Label38.TabIndex = 189
        Me.Label38.Text = "position：左右の表示位置"
        '
        'ComboBoxVttLang
        '
        Me.ComboBoxVttLang.FormattingEnabled = True
        Me.ComboBoxVttLang.Items.AddRange(New Object() {"無指定", "ja", "ja-JP"})
        Me.ComboBoxVttLang.Location = New System.Drawing.Point(220, 289)
        Me.ComboBoxVttLang.Name = "ComboBoxVttLang"
        Me.ComboBoxVttLang.Size = New System.Drawing.Size(56, 20)
        Me.ComboBoxVttLang.TabIndex = 191
        Me.ComboBoxVttLang.Text = "ja"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(26, 293)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(85, 12)
        Me.Label39.TabIndex = 190
        Me.Label39.Text = ".vtt内タグ  lang="
        '
        'ComboBoxM3u8Lang
        '
        Me.ComboBoxM3u8Lang.FormattingEnabled = True
        Me.ComboBoxM3u8Lang.Items.AddRange(New Object() {"無指定", "jpn", "ja", "ja-JP"})
        Me.ComboBoxM3u8Lang.Location = New System.Drawing.Point(220, 201)
        Me.ComboBoxM3u8Lang.Name = "ComboBoxM3u8Lang"
        Me.ComboBoxM3u8Lang.Size = New System.Drawing.Size(56, 20)
        Me.ComboBoxM3u8Lang.TabIndex = 193
        Me.ComboBoxM3u8Lang.Text = "jpn"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(26, 205)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(165, 12)
        Me.Label40.TabIndex = 192
        Me.Label40.Text = ".m3u8内パラメータ  LANGUAGE="
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(632, 512)
        Me.Controls.Add(Me.ComboBoxM3u8Lang)
        Me.Controls.Add(Me.Label40)
        Me.Controls.Add(Me.ComboBoxVttLang)
        Me.Controls.Add(Me.Label39)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.ComboBoxPosition)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.ComboBoxAlign)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.TextBoxServerIP)
        Me.Controls.Add(Me.CheckBoxTimeTest)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.ComboBoxAllowDouble)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.ComboBoxSubON)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.ComboBoxCueshita)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.TextBoxCdelay)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.TextBoxCm3u8idle)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.TextBoxC1row)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.TextBoxCvttsec)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.TextBoxCspace)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.TextBoxCmaxlength)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.TextBoxCmaxline)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TextBoxChowlogn)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.TextBoxServerUsername)
        Me.Controls.Add(Me.TextBoxServerPassword)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(648, 551)
        Me.Name = "Form1"
        Me.ShowInTaskbar = False
        Me.Text = "Nico2HLS"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TextBoxServerUsername As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxServerPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxServerIP As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBoxChowlogn As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCmaxline As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCmaxlength As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCspace As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCvttsec As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents TextBoxC1row As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCm3u8idle As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCdelay As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxCueshita As System.Windows.Forms.ComboBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxSubON As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxAllowDouble As System.Windows.Forms.ComboBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxTimeTest As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxAlign As System.Windows.Forms.ComboBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxPosition As System.Windows.Forms.ComboBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxVttLang As System.Windows.Forms.ComboBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxM3u8Lang As System.Windows.Forms.ComboBox
    Friend WithEvents Label40 As System.Windows.Forms.Label
End Class
