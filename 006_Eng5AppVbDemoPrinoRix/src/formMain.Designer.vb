<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formMain))
        Me.btnRestore = New System.Windows.Forms.Button()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.label4 = New System.Windows.Forms.Label()
        Me.label10 = New System.Windows.Forms.Label()
        Me.cbFormat = New System.Windows.Forms.ComboBox()
        Me.cbSide = New System.Windows.Forms.ComboBox()
        Me.btnHSMSMon = New System.Windows.Forms.Button()
        Me.btnEnable = New System.Windows.Forms.Button()
        Me.label6 = New System.Windows.Forms.Label()
        Me.btnMonitor = New System.Windows.Forms.Button()
        Me.btnWpStop = New System.Windows.Forms.Button()
        Me.btnLoadStop = New System.Windows.Forms.Button()
        Me.label7 = New System.Windows.Forms.Label()
        Me.label8 = New System.Windows.Forms.Label()
        Me.label9 = New System.Windows.Forms.Label()
        Me.btnDisable = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnState = New System.Windows.Forms.Button()
        Me.btnGC = New System.Windows.Forms.Button()
        Me.label2 = New System.Windows.Forms.Label()
        Me.timer_hsms = New System.Windows.Forms.Timer(Me.components)
        Me.btnCkBackup = New System.Windows.Forms.Button()
        Me.groupBox13 = New System.Windows.Forms.GroupBox()
        Me.cbInfo = New System.Windows.Forms.ComboBox()
        Me.groupBox4 = New System.Windows.Forms.GroupBox()
        Me.btnAck = New System.Windows.Forms.Button()
        Me.btnDebug = New System.Windows.Forms.Button()
        Me.btnSN = New System.Windows.Forms.Button()
        Me.grbComm = New System.Windows.Forms.GroupBox()
        Me.groupBox3 = New System.Windows.Forms.GroupBox()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.cbCeDisp = New System.Windows.Forms.ComboBox()
        Me.cbBlock = New System.Windows.Forms.ComboBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.label5 = New System.Windows.Forms.Label()
        Me.btnFocusLog = New System.Windows.Forms.Button()
        Me.groupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.cbBackup = New System.Windows.Forms.ComboBox()
        Me.grboxComm = New System.Windows.Forms.GroupBox()
        Me.lampGEMconnection = New System.Windows.Forms.Button()
        Me.label1 = New System.Windows.Forms.Label()
        Me.lampHSMS = New System.Windows.Forms.Button()
        Me.lampUnload = New System.Windows.Forms.Button()
        Me.grbOperation = New System.Windows.Forms.GroupBox()
        Me.btnFreeTrid = New System.Windows.Forms.Button()
        Me.btnFpp = New System.Windows.Forms.Button()
        Me.btnPort = New System.Windows.Forms.Button()
        Me.btnS2F49 = New System.Windows.Forms.Button()
        Me.btnS3F17 = New System.Windows.Forms.Button()
        Me.btnS2F41 = New System.Windows.Forms.Button()
        Me.btnMsgSend = New System.Windows.Forms.Button()
        Me.btnTermMsg = New System.Windows.Forms.Button()
        Me.btnSpool = New System.Windows.Forms.Button()
        Me.btnSubst = New System.Windows.Forms.Button()
        Me.btnPrj = New System.Windows.Forms.Button()
        Me.btnCj = New System.Windows.Forms.Button()
        Me.btnCar = New System.Windows.Forms.Button()
        Me.btnRcp = New System.Windows.Forms.Button()
        Me.btnPp = New System.Windows.Forms.Button()
        Me.btnRp = New System.Windows.Forms.Button()
        Me.btnDv = New System.Windows.Forms.Button()
        Me.btnSv = New System.Windows.Forms.Button()
        Me.btnEc = New System.Windows.Forms.Button()
        Me.btnLimit = New System.Windows.Forms.Button()
        Me.btnTrace = New System.Windows.Forms.Button()
        Me.btnV = New System.Windows.Forms.Button()
        Me.btnAl = New System.Windows.Forms.Button()
        Me.btnCe = New System.Windows.Forms.Button()
        Me.btnWpStart = New System.Windows.Forms.Button()
        Me.timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.grbScienario = New System.Windows.Forms.GroupBox()
        Me.lampProc = New System.Windows.Forms.Button()
        Me.lampLoad = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.btnGetMemBusyCount = New System.Windows.Forms.Button()
        Me.groupBox13.SuspendLayout()
        Me.groupBox4.SuspendLayout()
        Me.grbComm.SuspendLayout()
        Me.groupBox3.SuspendLayout()
        Me.groupBox2.SuspendLayout()
        Me.grboxComm.SuspendLayout()
        Me.grbOperation.SuspendLayout()
        Me.grbScienario.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnRestore
        '
        Me.btnRestore.BackColor = System.Drawing.SystemColors.Control
        Me.btnRestore.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnRestore.Location = New System.Drawing.Point(9, 60)
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Size = New System.Drawing.Size(102, 23)
        Me.btnRestore.TabIndex = 117
        Me.btnRestore.Text = "BKUP復元設定"
        Me.btnRestore.UseVisualStyleBackColor = False
        '
        'btnStart
        '
        Me.btnStart.BackColor = System.Drawing.SystemColors.Control
        Me.btnStart.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnStart.ForeColor = System.Drawing.Color.Black
        Me.btnStart.Location = New System.Drawing.Point(128, 63)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(75, 23)
        Me.btnStart.TabIndex = 1
        Me.btnStart.Text = "ｴﾝｼﾞﾝ開始"
        Me.btnStart.UseVisualStyleBackColor = False
        '
        'label4
        '
        Me.label4.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.label4.Location = New System.Drawing.Point(34, 20)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(53, 13)
        Me.label4.TabIndex = 27
        Me.label4.Text = "情報復元"
        '
        'label10
        '
        Me.label10.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.label10.Location = New System.Drawing.Point(65, 89)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(48, 14)
        Me.label10.TabIndex = 26
        Me.label10.Text = "VID FMT"
        '
        'cbFormat
        '
        Me.cbFormat.Items.AddRange(New Object() {"U4", "U2"})
        Me.cbFormat.Location = New System.Drawing.Point(67, 103)
        Me.cbFormat.Name = "cbFormat"
        Me.cbFormat.Size = New System.Drawing.Size(41, 20)
        Me.cbFormat.TabIndex = 25
        Me.cbFormat.Text = "U4"
        '
        'cbSide
        '
        Me.cbSide.Items.AddRange(New Object() {"ﾎｽﾄ", "装置"})
        Me.cbSide.Location = New System.Drawing.Point(125, 33)
        Me.cbSide.Name = "cbSide"
        Me.cbSide.Size = New System.Drawing.Size(59, 20)
        Me.cbSide.TabIndex = 24
        '
        'btnHSMSMon
        '
        Me.btnHSMSMon.BackColor = System.Drawing.SystemColors.Control
        Me.btnHSMSMon.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnHSMSMon.Location = New System.Drawing.Point(9, 613)
        Me.btnHSMSMon.Name = "btnHSMSMon"
        Me.btnHSMSMon.Size = New System.Drawing.Size(122, 23)
        Me.btnHSMSMon.TabIndex = 123
        Me.btnHSMSMon.Text = "HSMSﾛｸﾞﾓﾆﾀｰ起動"
        Me.btnHSMSMon.UseVisualStyleBackColor = False
        '
        'btnEnable
        '
        Me.btnEnable.BackColor = System.Drawing.SystemColors.Control
        Me.btnEnable.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnEnable.Location = New System.Drawing.Point(6, 12)
        Me.btnEnable.Name = "btnEnable"
        Me.btnEnable.Size = New System.Drawing.Size(93, 23)
        Me.btnEnable.TabIndex = 3
        Me.btnEnable.Text = "通信Enable"
        Me.btnEnable.UseVisualStyleBackColor = False
        '
        'label6
        '
        Me.label6.Location = New System.Drawing.Point(127, 18)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(57, 15)
        Me.label6.TabIndex = 23
        Me.label6.Text = "装置/ﾎｽﾄ"
        '
        'btnMonitor
        '
        Me.btnMonitor.BackColor = System.Drawing.SystemColors.Control
        Me.btnMonitor.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMonitor.Location = New System.Drawing.Point(207, 47)
        Me.btnMonitor.Name = "btnMonitor"
        Me.btnMonitor.Size = New System.Drawing.Size(96, 23)
        Me.btnMonitor.TabIndex = 104
        Me.btnMonitor.Text = "ﾓﾆﾀｰ画面"
        Me.btnMonitor.UseVisualStyleBackColor = False
        '
        'btnWpStop
        '
        Me.btnWpStop.BackColor = System.Drawing.SystemColors.Control
        Me.btnWpStop.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnWpStop.Location = New System.Drawing.Point(105, 47)
        Me.btnWpStop.Name = "btnWpStop"
        Me.btnWpStop.Size = New System.Drawing.Size(96, 23)
        Me.btnWpStop.TabIndex = 102
        Me.btnWpStop.Text = "WP停止"
        Me.btnWpStop.UseVisualStyleBackColor = False
        '
        'btnLoadStop
        '
        Me.btnLoadStop.BackColor = System.Drawing.SystemColors.Control
        Me.btnLoadStop.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnLoadStop.Location = New System.Drawing.Point(207, 18)
        Me.btnLoadStop.Name = "btnLoadStop"
        Me.btnLoadStop.Size = New System.Drawing.Size(96, 23)
        Me.btnLoadStop.TabIndex = 99
        Me.btnLoadStop.Text = "終了予約"
        Me.btnLoadStop.UseVisualStyleBackColor = False
        '
        'label7
        '
        Me.label7.AutoSize = True
        Me.label7.Location = New System.Drawing.Point(26, 76)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(68, 12)
        Me.label7.TabIndex = 98
        Me.label7.Text = "Unload busy"
        '
        'label8
        '
        Me.label8.AutoSize = True
        Me.label8.Location = New System.Drawing.Point(26, 50)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(74, 12)
        Me.label8.TabIndex = 97
        Me.label8.Text = "Process busy"
        '
        'label9
        '
        Me.label9.AutoSize = True
        Me.label9.Location = New System.Drawing.Point(25, 23)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(57, 12)
        Me.label9.TabIndex = 96
        Me.label9.Text = "Load busy"
        '
        'btnDisable
        '
        Me.btnDisable.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDisable.Location = New System.Drawing.Point(218, 12)
        Me.btnDisable.Name = "btnDisable"
        Me.btnDisable.Size = New System.Drawing.Size(97, 23)
        Me.btnDisable.TabIndex = 5
        Me.btnDisable.Text = "通信Disable"
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(109, 12)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(96, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Enable取消し"
        '
        'btnState
        '
        Me.btnState.BackColor = System.Drawing.SystemColors.Control
        Me.btnState.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnState.Location = New System.Drawing.Point(106, 72)
        Me.btnState.Name = "btnState"
        Me.btnState.Size = New System.Drawing.Size(96, 23)
        Me.btnState.TabIndex = 103
        Me.btnState.Text = "状況表示"
        Me.btnState.UseVisualStyleBackColor = False
        '
        'btnGC
        '
        Me.btnGC.BackColor = System.Drawing.SystemColors.Control
        Me.btnGC.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnGC.Location = New System.Drawing.Point(110, 42)
        Me.btnGC.Name = "btnGC"
        Me.btnGC.Size = New System.Drawing.Size(96, 23)
        Me.btnGC.TabIndex = 115
        Me.btnGC.Text = "GC実行"
        Me.btnGC.UseVisualStyleBackColor = False
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(26, 33)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(77, 12)
        Me.label2.TabIndex = 9
        Me.label2.Text = "GEM通信確立"
        '
        'timer_hsms
        '
        '
        'btnCkBackup
        '
        Me.btnCkBackup.BackColor = System.Drawing.SystemColors.Control
        Me.btnCkBackup.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCkBackup.Location = New System.Drawing.Point(3, 39)
        Me.btnCkBackup.Name = "btnCkBackup"
        Me.btnCkBackup.Size = New System.Drawing.Size(96, 23)
        Me.btnCkBackup.TabIndex = 79
        Me.btnCkBackup.Text = "BKUP確認"
        Me.btnCkBackup.UseVisualStyleBackColor = False
        '
        'groupBox13
        '
        Me.groupBox13.Controls.Add(Me.btnCkBackup)
        Me.groupBox13.Controls.Add(Me.cbInfo)
        Me.groupBox13.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.groupBox13.Location = New System.Drawing.Point(212, 6)
        Me.groupBox13.Name = "groupBox13"
        Me.groupBox13.Size = New System.Drawing.Size(104, 68)
        Me.groupBox13.TabIndex = 116
        Me.groupBox13.TabStop = False
        Me.groupBox13.Text = "ﾊﾞｯｸｱｯﾌﾟ情報"
        '
        'cbInfo
        '
        Me.cbInfo.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbInfo.Items.AddRange(New Object() {"ALL", "EC", "SV", "DVVAL", "REPORT", "CE", "PP", "RECIPE", "CARRIER", "SUBSTRATE", "PRJ", "CJ"})
        Me.cbInfo.Location = New System.Drawing.Point(3, 13)
        Me.cbInfo.Name = "cbInfo"
        Me.cbInfo.Size = New System.Drawing.Size(98, 20)
        Me.cbInfo.TabIndex = 80
        '
        'groupBox4
        '
        Me.groupBox4.Controls.Add(Me.groupBox13)
        Me.groupBox4.Controls.Add(Me.btnAck)
        Me.groupBox4.Controls.Add(Me.btnDebug)
        Me.groupBox4.Controls.Add(Me.btnGC)
        Me.groupBox4.Controls.Add(Me.btnSN)
        Me.groupBox4.Location = New System.Drawing.Point(7, 179)
        Me.groupBox4.Name = "groupBox4"
        Me.groupBox4.Size = New System.Drawing.Size(321, 78)
        Me.groupBox4.TabIndex = 119
        Me.groupBox4.TabStop = False
        '
        'btnAck
        '
        Me.btnAck.BackColor = System.Drawing.SystemColors.Control
        Me.btnAck.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnAck.Location = New System.Drawing.Point(4, 12)
        Me.btnAck.Name = "btnAck"
        Me.btnAck.Size = New System.Drawing.Size(96, 23)
        Me.btnAck.TabIndex = 112
        Me.btnAck.Text = "SxFy Ack設定"
        Me.btnAck.UseVisualStyleBackColor = False
        '
        'btnDebug
        '
        Me.btnDebug.BackColor = System.Drawing.SystemColors.Control
        Me.btnDebug.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDebug.Location = New System.Drawing.Point(4, 41)
        Me.btnDebug.Name = "btnDebug"
        Me.btnDebug.Size = New System.Drawing.Size(96, 23)
        Me.btnDebug.TabIndex = 114
        Me.btnDebug.Text = "ｸﾗｽ情報参照"
        Me.btnDebug.UseVisualStyleBackColor = False
        '
        'btnSN
        '
        Me.btnSN.BackColor = System.Drawing.SystemColors.Control
        Me.btnSN.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSN.Location = New System.Drawing.Point(110, 12)
        Me.btnSN.Name = "btnSN"
        Me.btnSN.Size = New System.Drawing.Size(96, 23)
        Me.btnSN.TabIndex = 113
        Me.btnSN.Text = "製品情報"
        Me.btnSN.UseVisualStyleBackColor = False
        '
        'grbComm
        '
        Me.grbComm.Controls.Add(Me.btnDisable)
        Me.grbComm.Controls.Add(Me.btnCancel)
        Me.grbComm.Controls.Add(Me.btnEnable)
        Me.grbComm.Location = New System.Drawing.Point(8, 138)
        Me.grbComm.Name = "grbComm"
        Me.grbComm.Size = New System.Drawing.Size(322, 41)
        Me.grbComm.TabIndex = 122
        Me.grbComm.TabStop = False
        Me.grbComm.Text = "通信確立制御"
        '
        'groupBox3
        '
        Me.groupBox3.Controls.Add(Me.groupBox1)
        Me.groupBox3.Controls.Add(Me.cbCeDisp)
        Me.groupBox3.Controls.Add(Me.cbBlock)
        Me.groupBox3.Controls.Add(Me.label3)
        Me.groupBox3.Controls.Add(Me.label5)
        Me.groupBox3.Location = New System.Drawing.Point(7, 60)
        Me.groupBox3.Name = "groupBox3"
        Me.groupBox3.Size = New System.Drawing.Size(124, 75)
        Me.groupBox3.TabIndex = 118
        Me.groupBox3.TabStop = False
        '
        'groupBox1
        '
        Me.groupBox1.Location = New System.Drawing.Point(2, 78)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(320, 25)
        Me.groupBox1.TabIndex = 87
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "groupBox1"
        '
        'cbCeDisp
        '
        Me.cbCeDisp.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbCeDisp.Items.AddRange(New Object() {" 簡単", " 詳細(V)"})
        Me.cbCeDisp.Location = New System.Drawing.Point(5, 52)
        Me.cbCeDisp.Name = "cbCeDisp"
        Me.cbCeDisp.Size = New System.Drawing.Size(109, 20)
        Me.cbCeDisp.TabIndex = 93
        '
        'cbBlock
        '
        Me.cbBlock.Items.AddRange(New Object() {"非ﾌﾞﾛｯｸﾓｰﾄﾞ(callback)", "ﾌﾞﾛｯｸﾓｰﾄﾞ(wait)"})
        Me.cbBlock.Location = New System.Drawing.Point(5, 18)
        Me.cbBlock.Name = "cbBlock"
        Me.cbBlock.Size = New System.Drawing.Size(109, 20)
        Me.cbBlock.TabIndex = 92
        '
        'label3
        '
        Me.label3.Location = New System.Drawing.Point(10, 40)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(96, 11)
        Me.label3.TabIndex = 91
        Me.label3.Text = "S6F11表示指定"
        '
        'label5
        '
        Me.label5.Location = New System.Drawing.Point(3, 5)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(111, 17)
        Me.label5.TabIndex = 90
        Me.label5.Text = "ﾒｯｾｰｼﾞ送信ﾓｰﾄﾞ"
        '
        'btnFocusLog
        '
        Me.btnFocusLog.BackColor = System.Drawing.SystemColors.Control
        Me.btnFocusLog.Font = New System.Drawing.Font("ＭＳ 明朝", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnFocusLog.Location = New System.Drawing.Point(5, 102)
        Me.btnFocusLog.Name = "btnFocusLog"
        Me.btnFocusLog.Size = New System.Drawing.Size(56, 23)
        Me.btnFocusLog.TabIndex = 116
        Me.btnFocusLog.Text = "LOG表示"
        Me.btnFocusLog.UseVisualStyleBackColor = False
        '
        'groupBox2
        '
        Me.groupBox2.Controls.Add(Me.btnRestore)
        Me.groupBox2.Controls.Add(Me.btnFocusLog)
        Me.groupBox2.Controls.Add(Me.btnStop)
        Me.groupBox2.Controls.Add(Me.btnStart)
        Me.groupBox2.Controls.Add(Me.label4)
        Me.groupBox2.Controls.Add(Me.label10)
        Me.groupBox2.Controls.Add(Me.cbFormat)
        Me.groupBox2.Controls.Add(Me.cbSide)
        Me.groupBox2.Controls.Add(Me.label6)
        Me.groupBox2.Controls.Add(Me.cbBackup)
        Me.groupBox2.Location = New System.Drawing.Point(121, 8)
        Me.groupBox2.Name = "groupBox2"
        Me.groupBox2.Size = New System.Drawing.Size(207, 127)
        Me.groupBox2.TabIndex = 117
        Me.groupBox2.TabStop = False
        Me.groupBox2.Text = "エンジン制御"
        '
        'btnStop
        '
        Me.btnStop.BackColor = System.Drawing.SystemColors.Control
        Me.btnStop.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnStop.Location = New System.Drawing.Point(128, 94)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(75, 23)
        Me.btnStop.TabIndex = 30
        Me.btnStop.Text = "ｴﾝｼﾞﾝ停止"
        Me.btnStop.UseVisualStyleBackColor = False
        '
        'cbBackup
        '
        Me.cbBackup.Items.AddRange(New Object() {"なし", "あり"})
        Me.cbBackup.Location = New System.Drawing.Point(38, 34)
        Me.cbBackup.Name = "cbBackup"
        Me.cbBackup.Size = New System.Drawing.Size(41, 20)
        Me.cbBackup.TabIndex = 19
        '
        'grboxComm
        '
        Me.grboxComm.Controls.Add(Me.label2)
        Me.grboxComm.Controls.Add(Me.lampGEMconnection)
        Me.grboxComm.Controls.Add(Me.label1)
        Me.grboxComm.Controls.Add(Me.lampHSMS)
        Me.grboxComm.Location = New System.Drawing.Point(7, 8)
        Me.grboxComm.Name = "grboxComm"
        Me.grboxComm.Size = New System.Drawing.Size(114, 53)
        Me.grboxComm.TabIndex = 116
        Me.grboxComm.TabStop = False
        Me.grboxComm.Text = "通信接続状態"
        '
        'lampGEMconnection
        '
        Me.lampGEMconnection.BackColor = System.Drawing.Color.Yellow
        Me.lampGEMconnection.Enabled = False
        Me.lampGEMconnection.Location = New System.Drawing.Point(7, 31)
        Me.lampGEMconnection.Name = "lampGEMconnection"
        Me.lampGEMconnection.Size = New System.Drawing.Size(13, 13)
        Me.lampGEMconnection.TabIndex = 8
        Me.lampGEMconnection.UseVisualStyleBackColor = False
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(25, 17)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(83, 12)
        Me.label1.TabIndex = 7
        Me.label1.Text = "HSMS selected"
        '
        'lampHSMS
        '
        Me.lampHSMS.BackColor = System.Drawing.Color.Lime
        Me.lampHSMS.Enabled = False
        Me.lampHSMS.Location = New System.Drawing.Point(7, 16)
        Me.lampHSMS.Name = "lampHSMS"
        Me.lampHSMS.Size = New System.Drawing.Size(13, 13)
        Me.lampHSMS.TabIndex = 6
        Me.lampHSMS.UseVisualStyleBackColor = False
        '
        'lampUnload
        '
        Me.lampUnload.BackColor = System.Drawing.Color.Lime
        Me.lampUnload.Enabled = False
        Me.lampUnload.Location = New System.Drawing.Point(7, 75)
        Me.lampUnload.Name = "lampUnload"
        Me.lampUnload.Size = New System.Drawing.Size(13, 13)
        Me.lampUnload.TabIndex = 95
        Me.lampUnload.UseVisualStyleBackColor = False
        '
        'grbOperation
        '
        Me.grbOperation.Controls.Add(Me.btnFreeTrid)
        Me.grbOperation.Controls.Add(Me.btnFpp)
        Me.grbOperation.Controls.Add(Me.btnPort)
        Me.grbOperation.Controls.Add(Me.btnS2F49)
        Me.grbOperation.Controls.Add(Me.btnS3F17)
        Me.grbOperation.Controls.Add(Me.btnS2F41)
        Me.grbOperation.Controls.Add(Me.btnMsgSend)
        Me.grbOperation.Controls.Add(Me.btnTermMsg)
        Me.grbOperation.Controls.Add(Me.btnSpool)
        Me.grbOperation.Controls.Add(Me.btnSubst)
        Me.grbOperation.Controls.Add(Me.btnPrj)
        Me.grbOperation.Controls.Add(Me.btnCj)
        Me.grbOperation.Controls.Add(Me.btnCar)
        Me.grbOperation.Controls.Add(Me.btnRcp)
        Me.grbOperation.Controls.Add(Me.btnPp)
        Me.grbOperation.Controls.Add(Me.btnRp)
        Me.grbOperation.Controls.Add(Me.btnDv)
        Me.grbOperation.Controls.Add(Me.btnSv)
        Me.grbOperation.Controls.Add(Me.btnEc)
        Me.grbOperation.Controls.Add(Me.btnLimit)
        Me.grbOperation.Controls.Add(Me.btnTrace)
        Me.grbOperation.Controls.Add(Me.btnV)
        Me.grbOperation.Controls.Add(Me.btnAl)
        Me.grbOperation.Controls.Add(Me.btnCe)
        Me.grbOperation.Location = New System.Drawing.Point(8, 259)
        Me.grbOperation.Name = "grbOperation"
        Me.grbOperation.Size = New System.Drawing.Size(321, 242)
        Me.grbOperation.TabIndex = 120
        Me.grbOperation.TabStop = False
        Me.grbOperation.Text = "管理情報操作 / 関連ﾒｯｾｰｼﾞ送信"
        '
        'btnFreeTrid
        '
        Me.btnFreeTrid.Location = New System.Drawing.Point(218, 160)
        Me.btnFreeTrid.Name = "btnFreeTrid"
        Me.btnFreeTrid.Size = New System.Drawing.Size(97, 23)
        Me.btnFreeTrid.TabIndex = 107
        Me.btnFreeTrid.Text = "Free Trid"
        Me.btnFreeTrid.UseVisualStyleBackColor = True
        '
        'btnFpp
        '
        Me.btnFpp.BackColor = System.Drawing.SystemColors.Control
        Me.btnFpp.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnFpp.Location = New System.Drawing.Point(113, 102)
        Me.btnFpp.Name = "btnFpp"
        Me.btnFpp.Size = New System.Drawing.Size(96, 23)
        Me.btnFpp.TabIndex = 106
        Me.btnFpp.Text = "FPP情報"
        Me.btnFpp.UseVisualStyleBackColor = False
        '
        'btnPort
        '
        Me.btnPort.BackColor = System.Drawing.SystemColors.Control
        Me.btnPort.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPort.Location = New System.Drawing.Point(239, 216)
        Me.btnPort.Name = "btnPort"
        Me.btnPort.Size = New System.Drawing.Size(73, 23)
        Me.btnPort.TabIndex = 105
        Me.btnPort.Text = "ﾎﾟｰﾄ制御"
        Me.btnPort.UseVisualStyleBackColor = False
        '
        'btnS2F49
        '
        Me.btnS2F49.BackColor = System.Drawing.SystemColors.Control
        Me.btnS2F49.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnS2F49.Location = New System.Drawing.Point(83, 216)
        Me.btnS2F49.Name = "btnS2F49"
        Me.btnS2F49.Size = New System.Drawing.Size(73, 23)
        Me.btnS2F49.TabIndex = 103
        Me.btnS2F49.Text = "S2F49送信"
        Me.btnS2F49.UseVisualStyleBackColor = False
        '
        'btnS3F17
        '
        Me.btnS3F17.BackColor = System.Drawing.SystemColors.Control
        Me.btnS3F17.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnS3F17.Location = New System.Drawing.Point(162, 216)
        Me.btnS3F17.Name = "btnS3F17"
        Me.btnS3F17.Size = New System.Drawing.Size(73, 23)
        Me.btnS3F17.TabIndex = 104
        Me.btnS3F17.Text = "S3F17送信"
        Me.btnS3F17.UseVisualStyleBackColor = False
        '
        'btnS2F41
        '
        Me.btnS2F41.BackColor = System.Drawing.SystemColors.Control
        Me.btnS2F41.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnS2F41.Location = New System.Drawing.Point(7, 216)
        Me.btnS2F41.Name = "btnS2F41"
        Me.btnS2F41.Size = New System.Drawing.Size(73, 23)
        Me.btnS2F41.TabIndex = 102
        Me.btnS2F41.Text = "S2F41送信"
        Me.btnS2F41.UseVisualStyleBackColor = False
        '
        'btnMsgSend
        '
        Me.btnMsgSend.BackColor = System.Drawing.SystemColors.Control
        Me.btnMsgSend.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMsgSend.Location = New System.Drawing.Point(218, 185)
        Me.btnMsgSend.Name = "btnMsgSend"
        Me.btnMsgSend.Size = New System.Drawing.Size(96, 23)
        Me.btnMsgSend.TabIndex = 99
        Me.btnMsgSend.Text = "1次Msg送信"
        Me.btnMsgSend.UseVisualStyleBackColor = False
        '
        'btnTermMsg
        '
        Me.btnTermMsg.BackColor = System.Drawing.SystemColors.Control
        Me.btnTermMsg.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnTermMsg.Location = New System.Drawing.Point(7, 185)
        Me.btnTermMsg.Name = "btnTermMsg"
        Me.btnTermMsg.Size = New System.Drawing.Size(96, 23)
        Me.btnTermMsg.TabIndex = 101
        Me.btnTermMsg.Text = "S10F1, 3, 5"
        Me.btnTermMsg.UseVisualStyleBackColor = False
        '
        'btnSpool
        '
        Me.btnSpool.BackColor = System.Drawing.SystemColors.Control
        Me.btnSpool.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSpool.Location = New System.Drawing.Point(113, 185)
        Me.btnSpool.Name = "btnSpool"
        Me.btnSpool.Size = New System.Drawing.Size(96, 23)
        Me.btnSpool.TabIndex = 100
        Me.btnSpool.Text = "ｽﾌﾟｰﾙ情報"
        Me.btnSpool.UseVisualStyleBackColor = False
        '
        'btnSubst
        '
        Me.btnSubst.BackColor = System.Drawing.SystemColors.Control
        Me.btnSubst.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSubst.Location = New System.Drawing.Point(113, 160)
        Me.btnSubst.Name = "btnSubst"
        Me.btnSubst.Size = New System.Drawing.Size(96, 23)
        Me.btnSubst.TabIndex = 99
        Me.btnSubst.Text = "Substrate情報"
        Me.btnSubst.UseVisualStyleBackColor = False
        '
        'btnPrj
        '
        Me.btnPrj.BackColor = System.Drawing.SystemColors.Control
        Me.btnPrj.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPrj.Location = New System.Drawing.Point(113, 131)
        Me.btnPrj.Name = "btnPrj"
        Me.btnPrj.Size = New System.Drawing.Size(96, 23)
        Me.btnPrj.TabIndex = 97
        Me.btnPrj.Text = "PRJ情報"
        Me.btnPrj.UseVisualStyleBackColor = False
        '
        'btnCj
        '
        Me.btnCj.BackColor = System.Drawing.SystemColors.Control
        Me.btnCj.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCj.Location = New System.Drawing.Point(7, 131)
        Me.btnCj.Name = "btnCj"
        Me.btnCj.Size = New System.Drawing.Size(96, 23)
        Me.btnCj.TabIndex = 96
        Me.btnCj.Text = "CJ情報"
        Me.btnCj.UseVisualStyleBackColor = False
        '
        'btnCar
        '
        Me.btnCar.BackColor = System.Drawing.SystemColors.Control
        Me.btnCar.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCar.Location = New System.Drawing.Point(11, 156)
        Me.btnCar.Name = "btnCar"
        Me.btnCar.Size = New System.Drawing.Size(96, 23)
        Me.btnCar.TabIndex = 95
        Me.btnCar.Text = "CARｷｬﾘｱ情報"
        Me.btnCar.UseVisualStyleBackColor = False
        '
        'btnRcp
        '
        Me.btnRcp.BackColor = System.Drawing.SystemColors.Control
        Me.btnRcp.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnRcp.Location = New System.Drawing.Point(214, 102)
        Me.btnRcp.Name = "btnRcp"
        Me.btnRcp.Size = New System.Drawing.Size(96, 23)
        Me.btnRcp.TabIndex = 94
        Me.btnRcp.Text = "RCPﾚｼﾋﾟ情報"
        Me.btnRcp.UseVisualStyleBackColor = False
        '
        'btnPp
        '
        Me.btnPp.BackColor = System.Drawing.SystemColors.Control
        Me.btnPp.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPp.Location = New System.Drawing.Point(7, 102)
        Me.btnPp.Name = "btnPp"
        Me.btnPp.Size = New System.Drawing.Size(96, 23)
        Me.btnPp.TabIndex = 93
        Me.btnPp.Text = "PP情報(S7F3)"
        Me.btnPp.UseVisualStyleBackColor = False
        '
        'btnRp
        '
        Me.btnRp.BackColor = System.Drawing.SystemColors.Control
        Me.btnRp.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnRp.Location = New System.Drawing.Point(113, 73)
        Me.btnRp.Name = "btnRp"
        Me.btnRp.Size = New System.Drawing.Size(96, 23)
        Me.btnRp.TabIndex = 92
        Me.btnRp.Text = "RPﾚﾎﾟｰﾄ情報"
        Me.btnRp.UseVisualStyleBackColor = False
        '
        'btnDv
        '
        Me.btnDv.BackColor = System.Drawing.SystemColors.Control
        Me.btnDv.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDv.Location = New System.Drawing.Point(218, 18)
        Me.btnDv.Name = "btnDv"
        Me.btnDv.Size = New System.Drawing.Size(96, 23)
        Me.btnDv.TabIndex = 91
        Me.btnDv.Text = "DVデータ変数"
        Me.btnDv.UseVisualStyleBackColor = False
        '
        'btnSv
        '
        Me.btnSv.BackColor = System.Drawing.SystemColors.Control
        Me.btnSv.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSv.Location = New System.Drawing.Point(113, 18)
        Me.btnSv.Name = "btnSv"
        Me.btnSv.Size = New System.Drawing.Size(96, 23)
        Me.btnSv.TabIndex = 90
        Me.btnSv.Text = "SV状態変数"
        Me.btnSv.UseVisualStyleBackColor = False
        '
        'btnEc
        '
        Me.btnEc.BackColor = System.Drawing.SystemColors.Control
        Me.btnEc.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnEc.Location = New System.Drawing.Point(7, 18)
        Me.btnEc.Name = "btnEc"
        Me.btnEc.Size = New System.Drawing.Size(96, 23)
        Me.btnEc.TabIndex = 89
        Me.btnEc.Text = "EC装置定数"
        Me.btnEc.UseVisualStyleBackColor = False
        '
        'btnLimit
        '
        Me.btnLimit.BackColor = System.Drawing.SystemColors.Control
        Me.btnLimit.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnLimit.Location = New System.Drawing.Point(218, 45)
        Me.btnLimit.Name = "btnLimit"
        Me.btnLimit.Size = New System.Drawing.Size(96, 23)
        Me.btnLimit.TabIndex = 88
        Me.btnLimit.Text = "変数ﾘﾐｯﾄ情報"
        Me.btnLimit.UseVisualStyleBackColor = False
        '
        'btnTrace
        '
        Me.btnTrace.BackColor = System.Drawing.SystemColors.Control
        Me.btnTrace.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnTrace.Location = New System.Drawing.Point(113, 45)
        Me.btnTrace.Name = "btnTrace"
        Me.btnTrace.Size = New System.Drawing.Size(96, 23)
        Me.btnTrace.TabIndex = 87
        Me.btnTrace.Text = "SVﾄﾚｰｽ情報"
        Me.btnTrace.UseVisualStyleBackColor = False
        '
        'btnV
        '
        Me.btnV.BackColor = System.Drawing.SystemColors.Control
        Me.btnV.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnV.Location = New System.Drawing.Point(7, 45)
        Me.btnV.Name = "btnV"
        Me.btnV.Size = New System.Drawing.Size(96, 23)
        Me.btnV.TabIndex = 86
        Me.btnV.Text = "V変数情報(全)"
        Me.btnV.UseVisualStyleBackColor = False
        '
        'btnAl
        '
        Me.btnAl.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnAl.Location = New System.Drawing.Point(218, 73)
        Me.btnAl.Name = "btnAl"
        Me.btnAl.Size = New System.Drawing.Size(96, 23)
        Me.btnAl.TabIndex = 84
        Me.btnAl.Text = "ALｱﾗｰﾑ情報"
        '
        'btnCe
        '
        Me.btnCe.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCe.Location = New System.Drawing.Point(7, 73)
        Me.btnCe.Name = "btnCe"
        Me.btnCe.Size = New System.Drawing.Size(96, 23)
        Me.btnCe.TabIndex = 83
        Me.btnCe.Text = "CEｲﾍﾞﾝﾄ情報"
        '
        'btnWpStart
        '
        Me.btnWpStart.BackColor = System.Drawing.SystemColors.Control
        Me.btnWpStart.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnWpStart.Location = New System.Drawing.Point(105, 18)
        Me.btnWpStart.Name = "btnWpStart"
        Me.btnWpStart.Size = New System.Drawing.Size(96, 23)
        Me.btnWpStart.TabIndex = 90
        Me.btnWpStart.Text = "WP開始"
        Me.btnWpStart.UseVisualStyleBackColor = False
        '
        'timer4
        '
        '
        'grbScienario
        '
        Me.grbScienario.Controls.Add(Me.btnMonitor)
        Me.grbScienario.Controls.Add(Me.btnState)
        Me.grbScienario.Controls.Add(Me.btnWpStop)
        Me.grbScienario.Controls.Add(Me.btnLoadStop)
        Me.grbScienario.Controls.Add(Me.label7)
        Me.grbScienario.Controls.Add(Me.label8)
        Me.grbScienario.Controls.Add(Me.label9)
        Me.grbScienario.Controls.Add(Me.lampUnload)
        Me.grbScienario.Controls.Add(Me.lampProc)
        Me.grbScienario.Controls.Add(Me.lampLoad)
        Me.grbScienario.Controls.Add(Me.btnWpStart)
        Me.grbScienario.Location = New System.Drawing.Point(7, 507)
        Me.grbScienario.Name = "grbScienario"
        Me.grbScienario.Size = New System.Drawing.Size(321, 102)
        Me.grbScienario.TabIndex = 121
        Me.grbScienario.TabStop = False
        Me.grbScienario.Text = "WP処理シナリオ操作"
        '
        'lampProc
        '
        Me.lampProc.BackColor = System.Drawing.Color.Lime
        Me.lampProc.Enabled = False
        Me.lampProc.Location = New System.Drawing.Point(7, 49)
        Me.lampProc.Name = "lampProc"
        Me.lampProc.Size = New System.Drawing.Size(13, 13)
        Me.lampProc.TabIndex = 94
        Me.lampProc.UseVisualStyleBackColor = False
        '
        'lampLoad
        '
        Me.lampLoad.BackColor = System.Drawing.Color.Lime
        Me.lampLoad.Enabled = False
        Me.lampLoad.Location = New System.Drawing.Point(7, 22)
        Me.lampLoad.Name = "lampLoad"
        Me.lampLoad.Size = New System.Drawing.Size(13, 13)
        Me.lampLoad.TabIndex = 93
        Me.lampLoad.UseVisualStyleBackColor = False
        '
        'Timer1
        '
        '
        'Timer2
        '
        '
        'Timer3
        '
        '
        'btnGetMemBusyCount
        '
        Me.btnGetMemBusyCount.Location = New System.Drawing.Point(219, 615)
        Me.btnGetMemBusyCount.Name = "btnGetMemBusyCount"
        Me.btnGetMemBusyCount.Size = New System.Drawing.Size(109, 21)
        Me.btnGetMemBusyCount.TabIndex = 124
        Me.btnGetMemBusyCount.Text = "mem busy count"
        Me.btnGetMemBusyCount.UseVisualStyleBackColor = True
        '
        'formMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(333, 639)
        Me.Controls.Add(Me.btnGetMemBusyCount)
        Me.Controls.Add(Me.btnHSMSMon)
        Me.Controls.Add(Me.groupBox4)
        Me.Controls.Add(Me.grbComm)
        Me.Controls.Add(Me.groupBox3)
        Me.Controls.Add(Me.groupBox2)
        Me.Controls.Add(Me.grboxComm)
        Me.Controls.Add(Me.grbOperation)
        Me.Controls.Add(Me.grbScienario)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "formMain"
        Me.Text = "CyvaDor5-64Bit  VB デモプログラム"
        Me.groupBox13.ResumeLayout(False)
        Me.groupBox4.ResumeLayout(False)
        Me.grbComm.ResumeLayout(False)
        Me.groupBox3.ResumeLayout(False)
        Me.groupBox2.ResumeLayout(False)
        Me.grboxComm.ResumeLayout(False)
        Me.grboxComm.PerformLayout()
        Me.grbOperation.ResumeLayout(False)
        Me.grbScienario.ResumeLayout(False)
        Me.grbScienario.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnRestore As System.Windows.Forms.Button
    Friend WithEvents btnStart As Windows.Forms.Button
    Friend WithEvents label4 As Windows.Forms.Label
    Friend WithEvents label10 As Windows.Forms.Label
    Friend WithEvents cbFormat As Windows.Forms.ComboBox
    Friend WithEvents cbSide As Windows.Forms.ComboBox
    Friend WithEvents btnHSMSMon As Windows.Forms.Button
    Friend WithEvents btnEnable As Windows.Forms.Button
    Friend WithEvents label6 As Windows.Forms.Label
    Friend WithEvents btnMonitor As Windows.Forms.Button
    Friend WithEvents btnWpStop As Windows.Forms.Button
    Friend WithEvents btnLoadStop As Windows.Forms.Button
    Private WithEvents label7 As Windows.Forms.Label
    Private WithEvents label8 As Windows.Forms.Label
    Private WithEvents label9 As Windows.Forms.Label
    Friend WithEvents btnDisable As Windows.Forms.Button
    Friend WithEvents btnCancel As Windows.Forms.Button
    Friend WithEvents btnState As Windows.Forms.Button
    Friend WithEvents btnGC As Windows.Forms.Button
    Private WithEvents label2 As Windows.Forms.Label
    Friend WithEvents timer_hsms As Windows.Forms.Timer
    Friend WithEvents btnCkBackup As Windows.Forms.Button
    Friend WithEvents groupBox13 As Windows.Forms.GroupBox
    Friend WithEvents cbInfo As Windows.Forms.ComboBox
    Private WithEvents groupBox4 As Windows.Forms.GroupBox
    Friend WithEvents btnAck As Windows.Forms.Button
    Friend WithEvents btnDebug As Windows.Forms.Button
    Friend WithEvents btnSN As Windows.Forms.Button
    Private WithEvents grbComm As Windows.Forms.GroupBox
    Private WithEvents groupBox3 As Windows.Forms.GroupBox
    Private WithEvents groupBox1 As Windows.Forms.GroupBox
    Friend WithEvents cbCeDisp As Windows.Forms.ComboBox
    Friend WithEvents cbBlock As Windows.Forms.ComboBox
    Friend WithEvents label3 As Windows.Forms.Label
    Friend WithEvents label5 As Windows.Forms.Label
    Friend WithEvents btnFocusLog As Windows.Forms.Button
    Private WithEvents groupBox2 As Windows.Forms.GroupBox
    Friend WithEvents btnStop As Windows.Forms.Button
    Friend WithEvents cbBackup As Windows.Forms.ComboBox
    Private WithEvents grboxComm As Windows.Forms.GroupBox
    Private WithEvents lampGEMconnection As Windows.Forms.Button
    Private WithEvents label1 As Windows.Forms.Label
    Private WithEvents lampHSMS As Windows.Forms.Button
    Private WithEvents lampUnload As Windows.Forms.Button
    Private WithEvents grbOperation As Windows.Forms.GroupBox
    Private WithEvents btnFreeTrid As System.Windows.Forms.Button
    Friend WithEvents btnFpp As Windows.Forms.Button
    Friend WithEvents btnPort As Windows.Forms.Button
    Friend WithEvents btnS2F49 As Windows.Forms.Button
    Friend WithEvents btnS3F17 As Windows.Forms.Button
    Friend WithEvents btnS2F41 As Windows.Forms.Button
    Friend WithEvents btnMsgSend As Windows.Forms.Button
    Friend WithEvents btnTermMsg As Windows.Forms.Button
    Friend WithEvents btnSpool As Windows.Forms.Button
    Friend WithEvents btnSubst As Windows.Forms.Button
    Friend WithEvents btnPrj As Windows.Forms.Button
    Friend WithEvents btnCj As Windows.Forms.Button
    Friend WithEvents btnCar As Windows.Forms.Button
    Friend WithEvents btnRcp As Windows.Forms.Button
    Friend WithEvents btnPp As Windows.Forms.Button
    Friend WithEvents btnRp As Windows.Forms.Button
    Friend WithEvents btnDv As Windows.Forms.Button
    Friend WithEvents btnSv As Windows.Forms.Button
    Friend WithEvents btnEc As Windows.Forms.Button
    Friend WithEvents btnLimit As Windows.Forms.Button
    Friend WithEvents btnTrace As Windows.Forms.Button
    Friend WithEvents btnV As Windows.Forms.Button
    Friend WithEvents btnAl As Windows.Forms.Button
    Friend WithEvents btnCe As Windows.Forms.Button
    Friend WithEvents btnWpStart As Windows.Forms.Button
    Private WithEvents timer4 As Windows.Forms.Timer
    Private WithEvents grbScienario As Windows.Forms.GroupBox
    Private WithEvents lampProc As Windows.Forms.Button
    Private WithEvents lampLoad As Windows.Forms.Button
    Friend WithEvents Timer1 As Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Private WithEvents btnGetMemBusyCount As Windows.Forms.Button
End Class
