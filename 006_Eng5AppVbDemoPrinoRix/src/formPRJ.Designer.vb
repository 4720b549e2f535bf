<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formPRJ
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.btnEnable = New System.Windows.Forms.Button()
        Me.txtCarCount = New System.Windows.Forms.TextBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.gbS16F5 = New System.Windows.Forms.GroupBox()
        Me.btnS16F5 = New System.Windows.Forms.Button()
        Me.label20 = New System.Windows.Forms.Label()
        Me.label19 = New System.Windows.Forms.Label()
        Me.label18 = New System.Windows.Forms.Label()
        Me.label17 = New System.Windows.Forms.Label()
        Me.cbCount = New System.Windows.Forms.ComboBox()
        Me.cbCmd = New System.Windows.Forms.ComboBox()
        Me.txtParavalue = New System.Windows.Forms.TextBox()
        Me.txtParacmd = New System.Windows.Forms.TextBox()
        Me.groupBox5 = New System.Windows.Forms.GroupBox()
        Me.cbMid = New System.Windows.Forms.ComboBox()
        Me.label21 = New System.Windows.Forms.Label()
        Me.label22 = New System.Windows.Forms.Label()
        Me.txtMidCount = New System.Windows.Forms.TextBox()
        Me.label5 = New System.Windows.Forms.Label()
        Me.label15 = New System.Windows.Forms.Label()
        Me.btnS16F21 = New System.Windows.Forms.Button()
        Me.label16 = New System.Windows.Forms.Label()
        Me.btnS16F19 = New System.Windows.Forms.Button()
        Me.label14 = New System.Windows.Forms.Label()
        Me.btnS16F17 = New System.Windows.Forms.Button()
        Me.label13 = New System.Windows.Forms.Label()
        Me.btnS16F15 = New System.Windows.Forms.Button()
        Me.label12 = New System.Windows.Forms.Label()
        Me.btnS16F11 = New System.Windows.Forms.Button()
        Me.timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.txtCount = New System.Windows.Forms.TextBox()
        Me.btnDisable = New System.Windows.Forms.Button()
        Me.gbS16Fx = New System.Windows.Forms.GroupBox()
        Me.groupBox4 = New System.Windows.Forms.GroupBox()
        Me.cbCarid = New System.Windows.Forms.ComboBox()
        Me.label7 = New System.Windows.Forms.Label()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.cbPr = New System.Windows.Forms.ComboBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.cbStart = New System.Windows.Forms.ComboBox()
        Me.cbCeid = New System.Windows.Forms.ComboBox()
        Me.cbMF = New System.Windows.Forms.ComboBox()
        Me.cbRcpid = New System.Windows.Forms.ComboBox()
        Me.cbState = New System.Windows.Forms.ComboBox()
        Me.label11 = New System.Windows.Forms.Label()
        Me.label8 = New System.Windows.Forms.Label()
        Me.label6 = New System.Windows.Forms.Label()
        Me.label2 = New System.Windows.Forms.Label()
        Me.btnSetState = New System.Windows.Forms.Button()
        Me.btnDelIno = New System.Windows.Forms.Button()
        Me.btnGetInfo = New System.Windows.Forms.Button()
        Me.label1 = New System.Windows.Forms.Label()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.btnSetInfo = New System.Windows.Forms.Button()
        Me.btnGetList = New System.Windows.Forms.Button()
        Me.btnAlloc = New System.Windows.Forms.Button()
        Me.cbId = New System.Windows.Forms.ComboBox()
        Me.btnGetState = New System.Windows.Forms.Button()
        Me.gbS16F5.SuspendLayout()
        Me.groupBox5.SuspendLayout()
        Me.gbS16Fx.SuspendLayout()
        Me.groupBox4.SuspendLayout()
        Me.groupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnEnable
        '
        Me.btnEnable.Location = New System.Drawing.Point(99, 516)
        Me.btnEnable.Name = "btnEnable"
        Me.btnEnable.Size = New System.Drawing.Size(85, 23)
        Me.btnEnable.TabIndex = 195
        Me.btnEnable.Text = "連続送信開始"
        '
        'txtCarCount
        '
        Me.txtCarCount.Location = New System.Drawing.Point(69, 19)
        Me.txtCarCount.Name = "txtCarCount"
        Me.txtCarCount.Size = New System.Drawing.Size(48, 19)
        Me.txtCarCount.TabIndex = 90
        Me.txtCarCount.Text = "1"
        Me.txtCarCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'label4
        '
        Me.label4.Location = New System.Drawing.Point(13, 19)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(64, 16)
        Me.label4.TabIndex = 89
        Me.label4.Text = "ｷｬﾘｱ数"
        '
        'gbS16F5
        '
        Me.gbS16F5.Controls.Add(Me.btnS16F5)
        Me.gbS16F5.Controls.Add(Me.label20)
        Me.gbS16F5.Controls.Add(Me.label19)
        Me.gbS16F5.Controls.Add(Me.label18)
        Me.gbS16F5.Controls.Add(Me.label17)
        Me.gbS16F5.Controls.Add(Me.cbCount)
        Me.gbS16F5.Controls.Add(Me.cbCmd)
        Me.gbS16F5.Controls.Add(Me.txtParavalue)
        Me.gbS16F5.Controls.Add(Me.txtParacmd)
        Me.gbS16F5.Location = New System.Drawing.Point(214, 326)
        Me.gbS16F5.Name = "gbS16F5"
        Me.gbS16F5.Size = New System.Drawing.Size(182, 182)
        Me.gbS16F5.TabIndex = 193
        Me.gbS16F5.TabStop = False
        Me.gbS16F5.Text = "PRJｺﾏﾝﾄﾞ S16F5"
        '
        'btnS16F5
        '
        Me.btnS16F5.Location = New System.Drawing.Point(63, 145)
        Me.btnS16F5.Name = "btnS16F5"
        Me.btnS16F5.Size = New System.Drawing.Size(104, 23)
        Me.btnS16F5.TabIndex = 174
        Me.btnS16F5.Text = "S16F5送信"
        '
        'label20
        '
        Me.label20.Location = New System.Drawing.Point(8, 113)
        Me.label20.Name = "label20"
        Me.label20.Size = New System.Drawing.Size(64, 18)
        Me.label20.TabIndex = 170
        Me.label20.Text = "ParaVal"
        '
        'label19
        '
        Me.label19.Location = New System.Drawing.Point(8, 85)
        Me.label19.Name = "label19"
        Me.label19.Size = New System.Drawing.Size(64, 18)
        Me.label19.TabIndex = 169
        Me.label19.Text = "ParaCmd"
        '
        'label18
        '
        Me.label18.Location = New System.Drawing.Point(6, 54)
        Me.label18.Name = "label18"
        Me.label18.Size = New System.Drawing.Size(64, 18)
        Me.label18.TabIndex = 168
        Me.label18.Text = "ﾊﾟﾗﾒｰﾀ数"
        '
        'label17
        '
        Me.label17.Location = New System.Drawing.Point(6, 23)
        Me.label17.Name = "label17"
        Me.label17.Size = New System.Drawing.Size(38, 18)
        Me.label17.TabIndex = 167
        Me.label17.Text = "ｺﾏﾝﾄﾞ"
        '
        'cbCount
        '
        Me.cbCount.Items.AddRange(New Object() {" 0 個", " 1 個"})
        Me.cbCount.Location = New System.Drawing.Point(78, 52)
        Me.cbCount.Name = "cbCount"
        Me.cbCount.Size = New System.Drawing.Size(54, 20)
        Me.cbCount.TabIndex = 149
        Me.cbCount.Text = "comboBox1"
        '
        'cbCmd
        '
        Me.cbCmd.Location = New System.Drawing.Point(63, 21)
        Me.cbCmd.Name = "cbCmd"
        Me.cbCmd.Size = New System.Drawing.Size(113, 20)
        Me.cbCmd.TabIndex = 148
        Me.cbCmd.Text = "comboBox1"
        '
        'txtParavalue
        '
        Me.txtParavalue.Location = New System.Drawing.Point(78, 113)
        Me.txtParavalue.Name = "txtParavalue"
        Me.txtParavalue.Size = New System.Drawing.Size(96, 19)
        Me.txtParavalue.TabIndex = 92
        Me.txtParavalue.Text = "pc1122"
        '
        'txtParacmd
        '
        Me.txtParacmd.Location = New System.Drawing.Point(78, 82)
        Me.txtParacmd.Name = "txtParacmd"
        Me.txtParacmd.Size = New System.Drawing.Size(96, 19)
        Me.txtParacmd.TabIndex = 91
        Me.txtParacmd.Text = "para-c"
        '
        'groupBox5
        '
        Me.groupBox5.Controls.Add(Me.cbMid)
        Me.groupBox5.Controls.Add(Me.label21)
        Me.groupBox5.Controls.Add(Me.label22)
        Me.groupBox5.Controls.Add(Me.txtMidCount)
        Me.groupBox5.Location = New System.Drawing.Point(214, 248)
        Me.groupBox5.Name = "groupBox5"
        Me.groupBox5.Size = New System.Drawing.Size(178, 72)
        Me.groupBox5.TabIndex = 191
        Me.groupBox5.TabStop = False
        Me.groupBox5.Text = "MF=14 Material"
        '
        'cbMid
        '
        Me.cbMid.Location = New System.Drawing.Point(54, 43)
        Me.cbMid.Name = "cbMid"
        Me.cbMid.Size = New System.Drawing.Size(113, 20)
        Me.cbMid.TabIndex = 150
        '
        'label21
        '
        Me.label21.Location = New System.Drawing.Point(13, 44)
        Me.label21.Name = "label21"
        Me.label21.Size = New System.Drawing.Size(35, 19)
        Me.label21.TabIndex = 96
        Me.label21.Text = "MID"
        '
        'label22
        '
        Me.label22.Location = New System.Drawing.Point(11, 20)
        Me.label22.Name = "label22"
        Me.label22.Size = New System.Drawing.Size(55, 15)
        Me.label22.TabIndex = 95
        Me.label22.Text = "MID数"
        '
        'txtMidCount
        '
        Me.txtMidCount.Location = New System.Drawing.Point(75, 19)
        Me.txtMidCount.Name = "txtMidCount"
        Me.txtMidCount.Size = New System.Drawing.Size(48, 19)
        Me.txtMidCount.TabIndex = 93
        Me.txtMidCount.Text = "25"
        Me.txtMidCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'label5
        '
        Me.label5.Location = New System.Drawing.Point(13, 43)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(46, 17)
        Me.label5.TabIndex = 91
        Me.label5.Text = "ｷｬﾘｱID"
        '
        'label15
        '
        Me.label15.Location = New System.Drawing.Point(9, 150)
        Me.label15.Name = "label15"
        Me.label15.Size = New System.Drawing.Size(71, 18)
        Me.label15.TabIndex = 174
        Me.label15.Text = "Get Space"
        '
        'btnS16F21
        '
        Me.btnS16F21.Location = New System.Drawing.Point(92, 145)
        Me.btnS16F21.Name = "btnS16F21"
        Me.btnS16F21.Size = New System.Drawing.Size(104, 23)
        Me.btnS16F21.TabIndex = 173
        Me.btnS16F21.Text = "S16F21送信"
        '
        'label16
        '
        Me.label16.Location = New System.Drawing.Point(8, 118)
        Me.label16.Name = "label16"
        Me.label16.Size = New System.Drawing.Size(78, 18)
        Me.label16.TabIndex = 172
        Me.label16.Text = "GetAllJob"
        '
        'btnS16F19
        '
        Me.btnS16F19.Location = New System.Drawing.Point(92, 113)
        Me.btnS16F19.Name = "btnS16F19"
        Me.btnS16F19.Size = New System.Drawing.Size(104, 23)
        Me.btnS16F19.TabIndex = 171
        Me.btnS16F19.Text = "S16F19送信"
        '
        'label14
        '
        Me.label14.Location = New System.Drawing.Point(8, 86)
        Me.label14.Name = "label14"
        Me.label14.Size = New System.Drawing.Size(71, 18)
        Me.label14.TabIndex = 170
        Me.label14.Text = "PRJ　Deque"
        '
        'btnS16F17
        '
        Me.btnS16F17.Location = New System.Drawing.Point(91, 81)
        Me.btnS16F17.Name = "btnS16F17"
        Me.btnS16F17.Size = New System.Drawing.Size(104, 23)
        Me.btnS16F17.TabIndex = 169
        Me.btnS16F17.Text = "S16F17送信"
        '
        'label13
        '
        Me.label13.Location = New System.Drawing.Point(6, 54)
        Me.label13.Name = "label13"
        Me.label13.Size = New System.Drawing.Size(85, 18)
        Me.label13.TabIndex = 168
        Me.label13.Text = "PRJ生成(Multi)"
        '
        'btnS16F15
        '
        Me.btnS16F15.Location = New System.Drawing.Point(91, 49)
        Me.btnS16F15.Name = "btnS16F15"
        Me.btnS16F15.Size = New System.Drawing.Size(104, 23)
        Me.btnS16F15.TabIndex = 167
        Me.btnS16F15.Text = "S16F15送信"
        '
        'label12
        '
        Me.label12.Location = New System.Drawing.Point(8, 23)
        Me.label12.Name = "label12"
        Me.label12.Size = New System.Drawing.Size(71, 18)
        Me.label12.TabIndex = 166
        Me.label12.Text = "PRJ生成"
        '
        'btnS16F11
        '
        Me.btnS16F11.Location = New System.Drawing.Point(91, 18)
        Me.btnS16F11.Name = "btnS16F11"
        Me.btnS16F11.Size = New System.Drawing.Size(104, 23)
        Me.btnS16F11.TabIndex = 162
        Me.btnS16F11.Text = "S16F11送信"
        '
        'txtCount
        '
        Me.txtCount.Location = New System.Drawing.Point(190, 520)
        Me.txtCount.Name = "txtCount"
        Me.txtCount.Size = New System.Drawing.Size(61, 19)
        Me.txtCount.TabIndex = 196
        Me.txtCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnDisable
        '
        Me.btnDisable.Location = New System.Drawing.Point(0, 516)
        Me.btnDisable.Name = "btnDisable"
        Me.btnDisable.Size = New System.Drawing.Size(91, 23)
        Me.btnDisable.TabIndex = 194
        Me.btnDisable.Text = "連続送信停止"
        '
        'gbS16Fx
        '
        Me.gbS16Fx.Controls.Add(Me.label15)
        Me.gbS16Fx.Controls.Add(Me.btnS16F21)
        Me.gbS16Fx.Controls.Add(Me.label16)
        Me.gbS16Fx.Controls.Add(Me.btnS16F19)
        Me.gbS16Fx.Controls.Add(Me.label14)
        Me.gbS16Fx.Controls.Add(Me.btnS16F17)
        Me.gbS16Fx.Controls.Add(Me.label13)
        Me.gbS16Fx.Controls.Add(Me.btnS16F15)
        Me.gbS16Fx.Controls.Add(Me.label12)
        Me.gbS16Fx.Controls.Add(Me.btnS16F11)
        Me.gbS16Fx.Location = New System.Drawing.Point(0, 326)
        Me.gbS16Fx.Name = "gbS16Fx"
        Me.gbS16Fx.Size = New System.Drawing.Size(205, 182)
        Me.gbS16Fx.TabIndex = 192
        Me.gbS16Fx.TabStop = False
        Me.gbS16Fx.Text = "関連メッセージ送信"
        '
        'groupBox4
        '
        Me.groupBox4.Controls.Add(Me.cbCarid)
        Me.groupBox4.Controls.Add(Me.label5)
        Me.groupBox4.Controls.Add(Me.txtCarCount)
        Me.groupBox4.Controls.Add(Me.label4)
        Me.groupBox4.Location = New System.Drawing.Point(3, 248)
        Me.groupBox4.Name = "groupBox4"
        Me.groupBox4.Size = New System.Drawing.Size(178, 72)
        Me.groupBox4.TabIndex = 190
        Me.groupBox4.TabStop = False
        Me.groupBox4.Text = "MF=13 Carrier"
        '
        'cbCarid
        '
        Me.cbCarid.Location = New System.Drawing.Point(63, 43)
        Me.cbCarid.Name = "cbCarid"
        Me.cbCarid.Size = New System.Drawing.Size(113, 20)
        Me.cbCarid.TabIndex = 149
        '
        'label7
        '
        Me.label7.Location = New System.Drawing.Point(8, 107)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(108, 20)
        Me.label7.TabIndex = 97
        Me.label7.Text = "prprocessstart"
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.cbPr)
        Me.groupBox1.Controls.Add(Me.label3)
        Me.groupBox1.Controls.Add(Me.cbStart)
        Me.groupBox1.Controls.Add(Me.cbCeid)
        Me.groupBox1.Controls.Add(Me.cbMF)
        Me.groupBox1.Controls.Add(Me.cbRcpid)
        Me.groupBox1.Controls.Add(Me.cbState)
        Me.groupBox1.Controls.Add(Me.label11)
        Me.groupBox1.Controls.Add(Me.label7)
        Me.groupBox1.Controls.Add(Me.label8)
        Me.groupBox1.Controls.Add(Me.label6)
        Me.groupBox1.Controls.Add(Me.label2)
        Me.groupBox1.Location = New System.Drawing.Point(167, 40)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(179, 202)
        Me.groupBox1.TabIndex = 188
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "設定情報"
        '
        'cbPr
        '
        Me.cbPr.Items.AddRange(New Object() {"0", "1"})
        Me.cbPr.Location = New System.Drawing.Point(115, 55)
        Me.cbPr.Name = "cbPr"
        Me.cbPr.Size = New System.Drawing.Size(47, 20)
        Me.cbPr.TabIndex = 174
        Me.cbPr.Text = "comboBox1"
        '
        'label3
        '
        Me.label3.Location = New System.Drawing.Point(8, 55)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(88, 20)
        Me.label3.TabIndex = 173
        Me.label3.Text = "prrecipemethod"
        '
        'cbStart
        '
        Me.cbStart.Items.AddRange(New Object() {"0", "1"})
        Me.cbStart.Location = New System.Drawing.Point(115, 107)
        Me.cbStart.Name = "cbStart"
        Me.cbStart.Size = New System.Drawing.Size(47, 20)
        Me.cbStart.TabIndex = 172
        Me.cbStart.Text = "comboBox1"
        '
        'cbCeid
        '
        Me.cbCeid.Location = New System.Drawing.Point(43, 145)
        Me.cbCeid.Name = "cbCeid"
        Me.cbCeid.Size = New System.Drawing.Size(119, 20)
        Me.cbCeid.TabIndex = 171
        Me.cbCeid.Text = "comboBox1"
        '
        'cbMF
        '
        Me.cbMF.Items.AddRange(New Object() {"CARRIER (13)", "MATERIAL (14)", "OTHERS (0)"})
        Me.cbMF.Location = New System.Drawing.Point(49, 23)
        Me.cbMF.Name = "cbMF"
        Me.cbMF.Size = New System.Drawing.Size(113, 20)
        Me.cbMF.TabIndex = 170
        '
        'cbRcpid
        '
        Me.cbRcpid.Location = New System.Drawing.Point(49, 81)
        Me.cbRcpid.Name = "cbRcpid"
        Me.cbRcpid.Size = New System.Drawing.Size(113, 20)
        Me.cbRcpid.TabIndex = 169
        '
        'cbState
        '
        Me.cbState.Location = New System.Drawing.Point(64, 171)
        Me.cbState.Name = "cbState"
        Me.cbState.Size = New System.Drawing.Size(98, 20)
        Me.cbState.TabIndex = 168
        Me.cbState.Text = "comboBox1"
        '
        'label11
        '
        Me.label11.Location = New System.Drawing.Point(8, 172)
        Me.label11.Name = "label11"
        Me.label11.Size = New System.Drawing.Size(34, 16)
        Me.label11.TabIndex = 167
        Me.label11.Text = "State"
        '
        'label8
        '
        Me.label8.Location = New System.Drawing.Point(8, 146)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(64, 16)
        Me.label8.TabIndex = 95
        Me.label8.Text = "ceid"
        '
        'label6
        '
        Me.label6.Location = New System.Drawing.Point(8, 82)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(64, 16)
        Me.label6.TabIndex = 89
        Me.label6.Text = "ﾚｼﾋﾟID"
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(8, 24)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(64, 16)
        Me.label2.TabIndex = 81
        Me.label2.Text = "mf"
        '
        'btnSetState
        '
        Me.btnSetState.Location = New System.Drawing.Point(45, 190)
        Me.btnSetState.Name = "btnSetState"
        Me.btnSetState.Size = New System.Drawing.Size(104, 23)
        Me.btnSetState.TabIndex = 186
        Me.btnSetState.Text = "PRJ State設定"
        '
        'btnDelIno
        '
        Me.btnDelIno.Location = New System.Drawing.Point(45, 161)
        Me.btnDelIno.Name = "btnDelIno"
        Me.btnDelIno.Size = New System.Drawing.Size(104, 23)
        Me.btnDelIno.TabIndex = 185
        Me.btnDelIno.Text = "PRJID削除"
        '
        'btnGetInfo
        '
        Me.btnGetInfo.Location = New System.Drawing.Point(43, 132)
        Me.btnGetInfo.Name = "btnGetInfo"
        Me.btnGetInfo.Size = New System.Drawing.Size(104, 23)
        Me.btnGetInfo.TabIndex = 184
        Me.btnGetInfo.Text = "PRJ情報取得"
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(43, 7)
        Me.label1.Name = "label1"
        Me.label1.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.label1.Size = New System.Drawing.Size(55, 16)
        Me.label1.TabIndex = 179
        Me.label1.Text = "PrjID選択"
        '
        'btnQuit
        '
        Me.btnQuit.Location = New System.Drawing.Point(335, 512)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(53, 20)
        Me.btnQuit.TabIndex = 189
        Me.btnQuit.Text = "閉じる"
        '
        'btnSetInfo
        '
        Me.btnSetInfo.Location = New System.Drawing.Point(43, 104)
        Me.btnSetInfo.Name = "btnSetInfo"
        Me.btnSetInfo.Size = New System.Drawing.Size(104, 23)
        Me.btnSetInfo.TabIndex = 183
        Me.btnSetInfo.Text = "PRJ情報設定"
        '
        'btnGetList
        '
        Me.btnGetList.Location = New System.Drawing.Point(42, 43)
        Me.btnGetList.Name = "btnGetList"
        Me.btnGetList.Size = New System.Drawing.Size(104, 23)
        Me.btnGetList.TabIndex = 181
        Me.btnGetList.Text = "IDﾘｽﾄ表示"
        '
        'btnAlloc
        '
        Me.btnAlloc.Location = New System.Drawing.Point(43, 72)
        Me.btnAlloc.Name = "btnAlloc"
        Me.btnAlloc.Size = New System.Drawing.Size(104, 24)
        Me.btnAlloc.TabIndex = 182
        Me.btnAlloc.Text = "新規ID割り当て"
        '
        'cbId
        '
        Me.cbId.Location = New System.Drawing.Point(99, 7)
        Me.cbId.Name = "cbId"
        Me.cbId.Size = New System.Drawing.Size(152, 20)
        Me.cbId.TabIndex = 180
        Me.cbId.Text = "comboBox1"
        '
        'btnGetState
        '
        Me.btnGetState.Location = New System.Drawing.Point(45, 219)
        Me.btnGetState.Name = "btnGetState"
        Me.btnGetState.Size = New System.Drawing.Size(104, 23)
        Me.btnGetState.TabIndex = 187
        Me.btnGetState.Text = "PRJ State取得"
        '
        'formPRJ
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(399, 544)
        Me.Controls.Add(Me.btnEnable)
        Me.Controls.Add(Me.gbS16F5)
        Me.Controls.Add(Me.groupBox5)
        Me.Controls.Add(Me.txtCount)
        Me.Controls.Add(Me.btnDisable)
        Me.Controls.Add(Me.gbS16Fx)
        Me.Controls.Add(Me.groupBox4)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.btnSetState)
        Me.Controls.Add(Me.btnDelIno)
        Me.Controls.Add(Me.btnGetInfo)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnSetInfo)
        Me.Controls.Add(Me.btnGetList)
        Me.Controls.Add(Me.btnAlloc)
        Me.Controls.Add(Me.cbId)
        Me.Controls.Add(Me.btnGetState)
        Me.Name = "formPRJ"
        Me.Text = "formPRJ"
        Me.gbS16F5.ResumeLayout(False)
        Me.gbS16F5.PerformLayout()
        Me.groupBox5.ResumeLayout(False)
        Me.groupBox5.PerformLayout()
        Me.gbS16Fx.ResumeLayout(False)
        Me.groupBox4.ResumeLayout(False)
        Me.groupBox4.PerformLayout()
        Me.groupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnEnable As System.Windows.Forms.Button
    Friend WithEvents txtCarCount As System.Windows.Forms.TextBox
    Friend WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents gbS16F5 As System.Windows.Forms.GroupBox
    Friend WithEvents btnS16F5 As System.Windows.Forms.Button
    Friend WithEvents label20 As System.Windows.Forms.Label
    Friend WithEvents label19 As System.Windows.Forms.Label
    Friend WithEvents label18 As System.Windows.Forms.Label
    Friend WithEvents label17 As System.Windows.Forms.Label
    Friend WithEvents cbCount As System.Windows.Forms.ComboBox
    Friend WithEvents cbCmd As System.Windows.Forms.ComboBox
    Friend WithEvents txtParavalue As System.Windows.Forms.TextBox
    Friend WithEvents txtParacmd As System.Windows.Forms.TextBox
    Private WithEvents groupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents cbMid As System.Windows.Forms.ComboBox
    Friend WithEvents label21 As System.Windows.Forms.Label
    Friend WithEvents label22 As System.Windows.Forms.Label
    Friend WithEvents txtMidCount As System.Windows.Forms.TextBox
    Friend WithEvents label5 As System.Windows.Forms.Label
    Friend WithEvents label15 As System.Windows.Forms.Label
    Friend WithEvents btnS16F21 As System.Windows.Forms.Button
    Friend WithEvents label16 As System.Windows.Forms.Label
    Friend WithEvents btnS16F19 As System.Windows.Forms.Button
    Friend WithEvents label14 As System.Windows.Forms.Label
    Friend WithEvents btnS16F17 As System.Windows.Forms.Button
    Friend WithEvents label13 As System.Windows.Forms.Label
    Friend WithEvents btnS16F15 As System.Windows.Forms.Button
    Friend WithEvents label12 As System.Windows.Forms.Label
    Friend WithEvents btnS16F11 As System.Windows.Forms.Button
    Private WithEvents timer1 As System.Windows.Forms.Timer
    Friend WithEvents txtCount As System.Windows.Forms.TextBox
    Friend WithEvents btnDisable As System.Windows.Forms.Button
    Private WithEvents gbS16Fx As System.Windows.Forms.GroupBox
    Private WithEvents groupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cbCarid As System.Windows.Forms.ComboBox
    Friend WithEvents label7 As System.Windows.Forms.Label
    Friend WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cbPr As System.Windows.Forms.ComboBox
    Friend WithEvents label3 As System.Windows.Forms.Label
    Friend WithEvents cbStart As System.Windows.Forms.ComboBox
    Friend WithEvents cbCeid As System.Windows.Forms.ComboBox
    Friend WithEvents cbMF As System.Windows.Forms.ComboBox
    Friend WithEvents cbRcpid As System.Windows.Forms.ComboBox
    Friend WithEvents cbState As System.Windows.Forms.ComboBox
    Friend WithEvents label11 As System.Windows.Forms.Label
    Friend WithEvents label8 As System.Windows.Forms.Label
    Friend WithEvents label6 As System.Windows.Forms.Label
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents btnSetState As System.Windows.Forms.Button
    Friend WithEvents btnDelIno As System.Windows.Forms.Button
    Friend WithEvents btnGetInfo As System.Windows.Forms.Button
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents btnSetInfo As System.Windows.Forms.Button
    Friend WithEvents btnGetList As System.Windows.Forms.Button
    Friend WithEvents btnAlloc As System.Windows.Forms.Button
    Friend WithEvents cbId As System.Windows.Forms.ComboBox
    Friend WithEvents btnGetState As System.Windows.Forms.Button
End Class
