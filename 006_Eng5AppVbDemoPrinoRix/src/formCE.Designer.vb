<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formCE
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.btnS2F35AllSend = New System.Windows.Forms.Button()
        Me.cbOrderP = New System.Windows.Forms.ComboBox()
        Me.lstRpid = New System.Windows.Forms.ListBox()
        Me.label13 = New System.Windows.Forms.Label()
        Me.btnS2F35 = New System.Windows.Forms.Button()
        Me.cbRpId = New System.Windows.Forms.ComboBox()
        Me.label12 = New System.Windows.Forms.Label()
        Me.timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btnAddRpid = New System.Windows.Forms.Button()
        Me.btnShowDgv = New System.Windows.Forms.Button()
        Me.gbS6F11 = New System.Windows.Forms.GroupBox()
        Me.label15 = New System.Windows.Forms.Label()
        Me.label4 = New System.Windows.Forms.Label()
        Me.txtLimit = New System.Windows.Forms.TextBox()
        Me.cbFixed = New System.Windows.Forms.ComboBox()
        Me.txtS6F11Count = New System.Windows.Forms.TextBox()
        Me.cbInterval = New System.Windows.Forms.ComboBox()
        Me.label14 = New System.Windows.Forms.Label()
        Me.btnContS6F11 = New System.Windows.Forms.Button()
        Me.btnNEvent = New System.Windows.Forms.Button()
        Me.btnGetContent = New System.Windows.Forms.Button()
        Me.labS6F15 = New System.Windows.Forms.Label()
        Me.btnS6F15 = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.label11 = New System.Windows.Forms.Label()
        Me.btnName = New System.Windows.Forms.Button()
        Me.gbS2F35 = New System.Windows.Forms.GroupBox()
        Me.txtRpidCount = New System.Windows.Forms.TextBox()
        Me.label10 = New System.Windows.Forms.Label()
        Me.label9 = New System.Windows.Forms.Label()
        Me.btnInitLink = New System.Windows.Forms.Button()
        Me.label8 = New System.Windows.Forms.Label()
        Me.label7 = New System.Windows.Forms.Label()
        Me.txtCount = New System.Windows.Forms.TextBox()
        Me.label6 = New System.Windows.Forms.Label()
        Me.btnInit = New System.Windows.Forms.Button()
        Me.label5 = New System.Windows.Forms.Label()
        Me.label3 = New System.Windows.Forms.Label()
        Me.cbTarget = New System.Windows.Forms.ComboBox()
        Me.btnS2F37 = New System.Windows.Forms.Button()
        Me.cbOrder = New System.Windows.Forms.ComboBox()
        Me.btnCount = New System.Windows.Forms.Button()
        Me.label2 = New System.Windows.Forms.Label()
        Me.cbOnOff = New System.Windows.Forms.ComboBox()
        Me.getAllRpid = New System.Windows.Forms.Button()
        Me.btnGetRpid = New System.Windows.Forms.Button()
        Me.btnGetEnabled = New System.Windows.Forms.Button()
        Me.btnSetEnable = New System.Windows.Forms.Button()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.btnGetList = New System.Windows.Forms.Button()
        Me.label1 = New System.Windows.Forms.Label()
        Me.cbId = New System.Windows.Forms.ComboBox()
        Me.gbS6F11.SuspendLayout()
        Me.gbS2F35.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnS2F35AllSend
        '
        Me.btnS2F35AllSend.Location = New System.Drawing.Point(20, 308)
        Me.btnS2F35AllSend.Name = "btnS2F35AllSend"
        Me.btnS2F35AllSend.Size = New System.Drawing.Size(127, 30)
        Me.btnS2F35AllSend.TabIndex = 99
        Me.btnS2F35AllSend.Text = "S2F35全CEID送信"
        '
        'cbOrderP
        '
        Me.cbOrderP.FormattingEnabled = True
        Me.cbOrderP.Items.AddRange(New Object() {" 0", " 1", " 2", " 3", " 4", " 5", " 6", " 7", " 8", " 9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbOrderP.Location = New System.Drawing.Point(244, 102)
        Me.cbOrderP.Name = "cbOrderP"
        Me.cbOrderP.Size = New System.Drawing.Size(62, 20)
        Me.cbOrderP.TabIndex = 97
        '
        'lstRpid
        '
        Me.lstRpid.FormattingEnabled = True
        Me.lstRpid.ItemHeight = 12
        Me.lstRpid.Location = New System.Drawing.Point(178, 202)
        Me.lstRpid.Name = "lstRpid"
        Me.lstRpid.Size = New System.Drawing.Size(148, 136)
        Me.lstRpid.TabIndex = 96
        '
        'label13
        '
        Me.label13.Location = New System.Drawing.Point(21, 255)
        Me.label13.Name = "label13"
        Me.label13.Size = New System.Drawing.Size(142, 41)
        Me.label13.TabIndex = 95
        Me.label13.Text = "S2F35を正常に送信できた" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "場合、内部の情報を更新" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "します。"
        '
        'btnS2F35
        '
        Me.btnS2F35.Location = New System.Drawing.Point(20, 226)
        Me.btnS2F35.Name = "btnS2F35"
        Me.btnS2F35.Size = New System.Drawing.Size(104, 23)
        Me.btnS2F35.TabIndex = 94
        Me.btnS2F35.Text = "S2F35送信"
        '
        'cbRpId
        '
        Me.cbRpId.Location = New System.Drawing.Point(77, 173)
        Me.cbRpId.Name = "cbRpId"
        Me.cbRpId.Size = New System.Drawing.Size(168, 20)
        Me.cbRpId.TabIndex = 92
        Me.cbRpId.Text = "comboBox1"
        '
        'label12
        '
        Me.label12.Location = New System.Drawing.Point(21, 177)
        Me.label12.Name = "label12"
        Me.label12.Size = New System.Drawing.Size(56, 16)
        Me.label12.TabIndex = 91
        Me.label12.Text = "RPID選択"
        '
        'timer1
        '
        '
        'btnAddRpid
        '
        Me.btnAddRpid.Location = New System.Drawing.Point(20, 199)
        Me.btnAddRpid.Name = "btnAddRpid"
        Me.btnAddRpid.Size = New System.Drawing.Size(104, 23)
        Me.btnAddRpid.TabIndex = 93
        Me.btnAddRpid.Text = "RPID追加登録"
        '
        'btnShowDgv
        '
        Me.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnShowDgv.Location = New System.Drawing.Point(122, 37)
        Me.btnShowDgv.Name = "btnShowDgv"
        Me.btnShowDgv.Size = New System.Drawing.Size(104, 23)
        Me.btnShowDgv.TabIndex = 129
        Me.btnShowDgv.Text = "情報一覧表"
        Me.btnShowDgv.UseVisualStyleBackColor = False
        '
        'gbS6F11
        '
        Me.gbS6F11.Controls.Add(Me.label15)
        Me.gbS6F11.Controls.Add(Me.label4)
        Me.gbS6F11.Controls.Add(Me.txtLimit)
        Me.gbS6F11.Controls.Add(Me.cbFixed)
        Me.gbS6F11.Controls.Add(Me.txtS6F11Count)
        Me.gbS6F11.Controls.Add(Me.cbInterval)
        Me.gbS6F11.Controls.Add(Me.label14)
        Me.gbS6F11.Controls.Add(Me.btnContS6F11)
        Me.gbS6F11.Controls.Add(Me.btnNEvent)
        Me.gbS6F11.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.gbS6F11.Location = New System.Drawing.Point(-1, 63)
        Me.gbS6F11.Name = "gbS6F11"
        Me.gbS6F11.Size = New System.Drawing.Size(343, 72)
        Me.gbS6F11.TabIndex = 128
        Me.gbS6F11.TabStop = False
        Me.gbS6F11.Text = "イベント通知"
        '
        'label15
        '
        Me.label15.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.label15.Location = New System.Drawing.Point(229, 22)
        Me.label15.Name = "label15"
        Me.label15.Size = New System.Drawing.Size(53, 18)
        Me.label15.TabIndex = 21
        Me.label15.Text = "実施回数"
        '
        'label4
        '
        Me.label4.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.label4.Location = New System.Drawing.Point(202, 50)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(82, 16)
        Me.label4.TabIndex = 20
        Me.label4.Text = "回数 0:無制限"
        '
        'txtLimit
        '
        Me.txtLimit.Location = New System.Drawing.Point(283, 44)
        Me.txtLimit.Name = "txtLimit"
        Me.txtLimit.Size = New System.Drawing.Size(57, 19)
        Me.txtLimit.TabIndex = 19
        Me.txtLimit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cbFixed
        '
        Me.cbFixed.Items.AddRange(New Object() {"ID順番", "ID固定"})
        Me.cbFixed.Location = New System.Drawing.Point(125, 44)
        Me.cbFixed.Name = "cbFixed"
        Me.cbFixed.Size = New System.Drawing.Size(71, 20)
        Me.cbFixed.TabIndex = 18
        '
        'txtS6F11Count
        '
        Me.txtS6F11Count.Location = New System.Drawing.Point(283, 19)
        Me.txtS6F11Count.Name = "txtS6F11Count"
        Me.txtS6F11Count.Size = New System.Drawing.Size(57, 19)
        Me.txtS6F11Count.TabIndex = 17
        Me.txtS6F11Count.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cbInterval
        '
        Me.cbInterval.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbInterval.Items.AddRange(New Object() {"   10", "   20", "   30", "   40", "   50", "   60", "   70", "   80", "   90", "  100", "  200", "  300", "  400", "  500", "  600", "  700", "  800", "  900", " 1000", " 1500", " 2000", " 2500", " 3000"})
        Me.cbInterval.Location = New System.Drawing.Point(168, 18)
        Me.cbInterval.Name = "cbInterval"
        Me.cbInterval.Size = New System.Drawing.Size(59, 20)
        Me.cbInterval.TabIndex = 16
        '
        'label14
        '
        Me.label14.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.label14.Location = New System.Drawing.Point(124, 22)
        Me.label14.Name = "label14"
        Me.label14.Size = New System.Drawing.Size(44, 18)
        Me.label14.TabIndex = 15
        Me.label14.Text = "周期ms"
        '
        'btnContS6F11
        '
        Me.btnContS6F11.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnContS6F11.Location = New System.Drawing.Point(6, 44)
        Me.btnContS6F11.Name = "btnContS6F11"
        Me.btnContS6F11.Size = New System.Drawing.Size(115, 23)
        Me.btnContS6F11.TabIndex = 2
        Me.btnContS6F11.Text = "連続送信開始"
        '
        'btnNEvent
        '
        Me.btnNEvent.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnNEvent.Location = New System.Drawing.Point(7, 16)
        Me.btnNEvent.Name = "btnNEvent"
        Me.btnNEvent.Size = New System.Drawing.Size(114, 23)
        Me.btnNEvent.TabIndex = 0
        Me.btnNEvent.Text = "ｲﾍﾞﾝﾄ通知(S6F11)"
        '
        'btnGetContent
        '
        Me.btnGetContent.Location = New System.Drawing.Point(221, 245)
        Me.btnGetContent.Name = "btnGetContent"
        Me.btnGetContent.Size = New System.Drawing.Size(104, 23)
        Me.btnGetContent.TabIndex = 126
        Me.btnGetContent.Text = "CEｺﾝﾃﾝﾄ取得"
        '
        'labS6F15
        '
        Me.labS6F15.Location = New System.Drawing.Point(126, 281)
        Me.labS6F15.Name = "labS6F15"
        Me.labS6F15.Size = New System.Drawing.Size(101, 15)
        Me.labS6F15.TabIndex = 124
        Me.labS6F15.Text = "ｲﾍﾞﾝﾄﾚﾎﾟｰﾄ要求"
        '
        'btnS6F15
        '
        Me.btnS6F15.Location = New System.Drawing.Point(16, 273)
        Me.btnS6F15.Name = "btnS6F15"
        Me.btnS6F15.Size = New System.Drawing.Size(104, 23)
        Me.btnS6F15.TabIndex = 123
        Me.btnS6F15.Text = "S6F15送信"
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(243, 3)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(47, 23)
        Me.btnRefresh.TabIndex = 127
        Me.btnRefresh.Text = "更新"
        '
        'label11
        '
        Me.label11.Location = New System.Drawing.Point(18, 153)
        Me.label11.Name = "label11"
        Me.label11.Size = New System.Drawing.Size(266, 18)
        Me.label11.TabIndex = 90
        Me.label11.Text = "以下、CEIDにﾘﾝｸするRPIDを順に設定してください。"
        '
        'btnName
        '
        Me.btnName.Location = New System.Drawing.Point(238, 37)
        Me.btnName.Name = "btnName"
        Me.btnName.Size = New System.Drawing.Size(104, 23)
        Me.btnName.TabIndex = 111
        Me.btnName.Text = "CE名取得"
        '
        'gbS2F35
        '
        Me.gbS2F35.Controls.Add(Me.btnS2F35AllSend)
        Me.gbS2F35.Controls.Add(Me.cbOrderP)
        Me.gbS2F35.Controls.Add(Me.lstRpid)
        Me.gbS2F35.Controls.Add(Me.label13)
        Me.gbS2F35.Controls.Add(Me.btnS2F35)
        Me.gbS2F35.Controls.Add(Me.btnAddRpid)
        Me.gbS2F35.Controls.Add(Me.cbRpId)
        Me.gbS2F35.Controls.Add(Me.label12)
        Me.gbS2F35.Controls.Add(Me.label11)
        Me.gbS2F35.Controls.Add(Me.txtRpidCount)
        Me.gbS2F35.Controls.Add(Me.label10)
        Me.gbS2F35.Controls.Add(Me.label9)
        Me.gbS2F35.Controls.Add(Me.btnInitLink)
        Me.gbS2F35.Controls.Add(Me.label8)
        Me.gbS2F35.Controls.Add(Me.label7)
        Me.gbS2F35.Controls.Add(Me.txtCount)
        Me.gbS2F35.Controls.Add(Me.label6)
        Me.gbS2F35.Controls.Add(Me.btnInit)
        Me.gbS2F35.Controls.Add(Me.label5)
        Me.gbS2F35.Location = New System.Drawing.Point(-1, 304)
        Me.gbS2F35.Name = "gbS2F35"
        Me.gbS2F35.Size = New System.Drawing.Size(343, 345)
        Me.gbS2F35.TabIndex = 125
        Me.gbS2F35.TabStop = False
        Me.gbS2F35.Text = "Link Event Report"
        '
        'txtRpidCount
        '
        Me.txtRpidCount.Location = New System.Drawing.Point(244, 128)
        Me.txtRpidCount.Name = "txtRpidCount"
        Me.txtRpidCount.Size = New System.Drawing.Size(56, 19)
        Me.txtRpidCount.TabIndex = 89
        Me.txtRpidCount.Text = "1"
        '
        'label10
        '
        Me.label10.Location = New System.Drawing.Point(129, 131)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(98, 19)
        Me.label10.TabIndex = 88
        Me.label10.Text = "ﾘﾝｸするRPID数"
        '
        'label9
        '
        Me.label9.Location = New System.Drawing.Point(130, 106)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(108, 19)
        Me.label9.TabIndex = 87
        Me.label9.Text = "ﾘｽﾄ内CE順位(0～)"
        '
        'btnInitLink
        '
        Me.btnInitLink.Location = New System.Drawing.Point(20, 103)
        Me.btnInitLink.Name = "btnInitLink"
        Me.btnInitLink.Size = New System.Drawing.Size(104, 23)
        Me.btnInitLink.TabIndex = 85
        Me.btnInitLink.Text = "CEIDﾘﾝｸ初期化"
        '
        'label8
        '
        Me.label8.Location = New System.Drawing.Point(18, 86)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(266, 18)
        Me.label8.TabIndex = 84
        Me.label8.Text = "CEID設定順位(0,1...)とRPID数を設定し実行しｊます。"
        '
        'label7
        '
        Me.label7.Location = New System.Drawing.Point(18, 68)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(246, 18)
        Me.label7.TabIndex = 83
        Me.label7.Text = "画面左上のCEIDを選択してください。そして、"
        '
        'txtCount
        '
        Me.txtCount.Location = New System.Drawing.Point(208, 41)
        Me.txtCount.Name = "txtCount"
        Me.txtCount.Size = New System.Drawing.Size(56, 19)
        Me.txtCount.TabIndex = 82
        Me.txtCount.Text = "1"
        '
        'label6
        '
        Me.label6.Location = New System.Drawing.Point(159, 46)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(43, 16)
        Me.label6.TabIndex = 81
        Me.label6.Text = "CEID数"
        '
        'btnInit
        '
        Me.btnInit.Location = New System.Drawing.Point(20, 39)
        Me.btnInit.Name = "btnInit"
        Me.btnInit.Size = New System.Drawing.Size(104, 23)
        Me.btnInit.TabIndex = 80
        Me.btnInit.Text = "CEIDﾘｽﾄ初期化"
        '
        'label5
        '
        Me.label5.Location = New System.Drawing.Point(34, 18)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(266, 18)
        Me.label5.TabIndex = 79
        Me.label5.Text = "S2F35で送信したいCEID数を設定し実行します。"
        '
        'label3
        '
        Me.label3.Location = New System.Drawing.Point(12, 194)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(132, 15)
        Me.label3.TabIndex = 122
        Me.label3.Text = "ｲﾍﾞﾝﾄﾚﾎﾟｰﾄ有効/無効"
        '
        'cbTarget
        '
        Me.cbTarget.Items.AddRange(New Object() {"個別", "全部"})
        Me.cbTarget.Location = New System.Drawing.Point(137, 173)
        Me.cbTarget.Name = "cbTarget"
        Me.cbTarget.Size = New System.Drawing.Size(60, 20)
        Me.cbTarget.TabIndex = 121
        Me.cbTarget.Text = "comboBox1"
        '
        'btnS2F37
        '
        Me.btnS2F37.Location = New System.Drawing.Point(16, 170)
        Me.btnS2F37.Name = "btnS2F37"
        Me.btnS2F37.Size = New System.Drawing.Size(104, 23)
        Me.btnS2F37.TabIndex = 120
        Me.btnS2F37.Text = "S2F37送信"
        '
        'cbOrder
        '
        Me.cbOrder.FormattingEnabled = True
        Me.cbOrder.Items.AddRange(New Object() {" 0", " 1", " 2", " 3", " 4", " 5", " 6", " 7", " 8", " 9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbOrder.Location = New System.Drawing.Point(126, 236)
        Me.cbOrder.Name = "cbOrder"
        Me.cbOrder.Size = New System.Drawing.Size(62, 20)
        Me.cbOrder.TabIndex = 119
        '
        'btnCount
        '
        Me.btnCount.Location = New System.Drawing.Point(220, 217)
        Me.btnCount.Name = "btnCount"
        Me.btnCount.Size = New System.Drawing.Size(104, 23)
        Me.btnCount.TabIndex = 118
        Me.btnCount.Text = "ﾘﾝｸRP数取得"
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(126, 217)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(80, 16)
        Me.label2.TabIndex = 117
        Me.label2.Text = "順位(0,1,2..)"
        '
        'cbOnOff
        '
        Me.cbOnOff.Items.AddRange(New Object() {"OFF(0)", "ON(1)"})
        Me.cbOnOff.Location = New System.Drawing.Point(137, 141)
        Me.cbOnOff.Name = "cbOnOff"
        Me.cbOnOff.Size = New System.Drawing.Size(60, 20)
        Me.cbOnOff.TabIndex = 116
        Me.cbOnOff.Text = "OFF(0)"
        '
        'getAllRpid
        '
        Me.getAllRpid.Location = New System.Drawing.Point(16, 245)
        Me.getAllRpid.Name = "getAllRpid"
        Me.getAllRpid.Size = New System.Drawing.Size(104, 23)
        Me.getAllRpid.TabIndex = 115
        Me.getAllRpid.Text = "全ﾘﾝｸRP取得"
        '
        'btnGetRpid
        '
        Me.btnGetRpid.Location = New System.Drawing.Point(16, 217)
        Me.btnGetRpid.Name = "btnGetRpid"
        Me.btnGetRpid.Size = New System.Drawing.Size(104, 23)
        Me.btnGetRpid.TabIndex = 114
        Me.btnGetRpid.Text = "ﾘﾝｸRP取得"
        '
        'btnGetEnabled
        '
        Me.btnGetEnabled.Location = New System.Drawing.Point(220, 141)
        Me.btnGetEnabled.Name = "btnGetEnabled"
        Me.btnGetEnabled.Size = New System.Drawing.Size(104, 23)
        Me.btnGetEnabled.TabIndex = 113
        Me.btnGetEnabled.Text = "有効/無効取得"
        '
        'btnSetEnable
        '
        Me.btnSetEnable.Location = New System.Drawing.Point(16, 139)
        Me.btnSetEnable.Name = "btnSetEnable"
        Me.btnSetEnable.Size = New System.Drawing.Size(104, 23)
        Me.btnSetEnable.TabIndex = 112
        Me.btnSetEnable.Text = "有効/無効設定"
        '
        'btnQuit
        '
        Me.btnQuit.Location = New System.Drawing.Point(289, 653)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(53, 23)
        Me.btnQuit.TabIndex = 110
        Me.btnQuit.Text = "閉じる"
        '
        'btnGetList
        '
        Me.btnGetList.Location = New System.Drawing.Point(5, 37)
        Me.btnGetList.Name = "btnGetList"
        Me.btnGetList.Size = New System.Drawing.Size(104, 23)
        Me.btnGetList.TabIndex = 109
        Me.btnGetList.Text = "IDﾘｽﾄ表示"
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(8, 8)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(56, 16)
        Me.label1.TabIndex = 107
        Me.label1.Text = "CEID選択"
        '
        'cbId
        '
        Me.cbId.Location = New System.Drawing.Point(64, 8)
        Me.cbId.Name = "cbId"
        Me.cbId.Size = New System.Drawing.Size(168, 20)
        Me.cbId.TabIndex = 108
        Me.cbId.Text = "comboBox1"
        '
        'formCE
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(346, 680)
        Me.Controls.Add(Me.btnShowDgv)
        Me.Controls.Add(Me.gbS6F11)
        Me.Controls.Add(Me.btnGetContent)
        Me.Controls.Add(Me.labS6F15)
        Me.Controls.Add(Me.btnS6F15)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnName)
        Me.Controls.Add(Me.gbS2F35)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.cbTarget)
        Me.Controls.Add(Me.btnS2F37)
        Me.Controls.Add(Me.cbOrder)
        Me.Controls.Add(Me.btnCount)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.cbOnOff)
        Me.Controls.Add(Me.getAllRpid)
        Me.Controls.Add(Me.btnGetRpid)
        Me.Controls.Add(Me.btnGetEnabled)
        Me.Controls.Add(Me.btnSetEnable)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnGetList)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.cbId)
        Me.Name = "formCE"
        Me.Text = "formCE"
        Me.gbS6F11.ResumeLayout(False)
        Me.gbS6F11.PerformLayout()
        Me.gbS2F35.ResumeLayout(False)
        Me.gbS2F35.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnS2F35AllSend As System.Windows.Forms.Button
    Friend WithEvents cbOrderP As System.Windows.Forms.ComboBox
    Private WithEvents lstRpid As System.Windows.Forms.ListBox
    Friend WithEvents label13 As System.Windows.Forms.Label
    Friend WithEvents btnS2F35 As System.Windows.Forms.Button
    Friend WithEvents cbRpId As System.Windows.Forms.ComboBox
    Friend WithEvents label12 As System.Windows.Forms.Label
    Friend WithEvents timer1 As System.Windows.Forms.Timer
    Friend WithEvents btnAddRpid As System.Windows.Forms.Button
    Friend WithEvents btnShowDgv As System.Windows.Forms.Button
    Friend WithEvents gbS6F11 As System.Windows.Forms.GroupBox
    Friend WithEvents label15 As System.Windows.Forms.Label
    Friend WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents txtLimit As System.Windows.Forms.TextBox
    Friend WithEvents cbFixed As System.Windows.Forms.ComboBox
    Private WithEvents txtS6F11Count As System.Windows.Forms.TextBox
    Friend WithEvents cbInterval As System.Windows.Forms.ComboBox
    Friend WithEvents label14 As System.Windows.Forms.Label
    Friend WithEvents btnContS6F11 As System.Windows.Forms.Button
    Friend WithEvents btnNEvent As System.Windows.Forms.Button
    Friend WithEvents btnGetContent As System.Windows.Forms.Button
    Friend WithEvents labS6F15 As System.Windows.Forms.Label
    Friend WithEvents btnS6F15 As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents label11 As System.Windows.Forms.Label
    Friend WithEvents btnName As System.Windows.Forms.Button
    Private WithEvents gbS2F35 As System.Windows.Forms.GroupBox
    Friend WithEvents txtRpidCount As System.Windows.Forms.TextBox
    Friend WithEvents label10 As System.Windows.Forms.Label
    Friend WithEvents label9 As System.Windows.Forms.Label
    Friend WithEvents btnInitLink As System.Windows.Forms.Button
    Friend WithEvents label8 As System.Windows.Forms.Label
    Friend WithEvents label7 As System.Windows.Forms.Label
    Friend WithEvents txtCount As System.Windows.Forms.TextBox
    Friend WithEvents label6 As System.Windows.Forms.Label
    Friend WithEvents btnInit As System.Windows.Forms.Button
    Friend WithEvents label5 As System.Windows.Forms.Label
    Friend WithEvents label3 As System.Windows.Forms.Label
    Friend WithEvents cbTarget As System.Windows.Forms.ComboBox
    Friend WithEvents btnS2F37 As System.Windows.Forms.Button
    Friend WithEvents cbOrder As System.Windows.Forms.ComboBox
    Friend WithEvents btnCount As System.Windows.Forms.Button
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents cbOnOff As System.Windows.Forms.ComboBox
    Friend WithEvents getAllRpid As System.Windows.Forms.Button
    Friend WithEvents btnGetRpid As System.Windows.Forms.Button
    Friend WithEvents btnGetEnabled As System.Windows.Forms.Button
    Friend WithEvents btnSetEnable As System.Windows.Forms.Button
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents btnGetList As System.Windows.Forms.Button
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents cbId As System.Windows.Forms.ComboBox

End Class
