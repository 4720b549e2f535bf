<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formCJ
    Inherits System.Windows.Forms.Form
    
    Friend WithEvents btnGetInfo As System.Windows.Forms.Button
    Friend WithEvents btnSetInfo As System.Windows.Forms.Button
    Friend WithEvents btnDelIno As System.Windows.Forms.Button
    Friend WithEvents label7 As System.Windows.Forms.Label
    Friend WithEvents label8 As System.Windows.Forms.Label
    Friend WithEvents btnSetState As System.Windows.Forms.Button
    Friend WithEvents label9 As System.Windows.Forms.Label
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Private components As System.ComponentModel.IContainer
    Friend WithEvents btnAlloc As System.Windows.Forms.Button
    Friend WithEvents btnGetList As System.Windows.Forms.Button
    Friend WithEvents cbId As System.Windows.Forms.ComboBox
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents txtCollect As System.Windows.Forms.TextBox
    Friend WithEvents label10 As System.Windows.Forms.Label
    Friend WithEvents label6 As System.Windows.Forms.Label
    Friend WithEvents label5 As System.Windows.Forms.Label
    Friend WithEvents cbState As System.Windows.Forms.ComboBox
    Friend WithEvents label11 As System.Windows.Forms.Label
    Friend WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtObjtype As System.Windows.Forms.TextBox
    Friend WithEvents label4 As System.Windows.Forms.Label
    Friend WithEvents txtObjspec As System.Windows.Forms.TextBox
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents btnGetState As System.Windows.Forms.Button
    Private WithEvents cbCaridInput As System.Windows.Forms.ComboBox
    Private WithEvents cbPrjidCurrent As System.Windows.Forms.ComboBox
    Private WithEvents cbCeid As System.Windows.Forms.ComboBox
    Private WithEvents groupBox2 As System.Windows.Forms.GroupBox
    Private WithEvents cbPrjidProc As System.Windows.Forms.ComboBox
    Friend WithEvents label17 As System.Windows.Forms.Label
    Friend WithEvents label19 As System.Windows.Forms.Label
    Friend WithEvents txtControlName As System.Windows.Forms.TextBox
    Friend WithEvents label18 As System.Windows.Forms.Label
    Friend WithEvents txtControlVal As System.Windows.Forms.TextBox
    Friend WithEvents txtOutputVal As System.Windows.Forms.TextBox
    Friend WithEvents label20 As System.Windows.Forms.Label
    Friend WithEvents label21 As System.Windows.Forms.Label
    Private WithEvents cbOrderMgmt As System.Windows.Forms.ComboBox
    Private WithEvents cbJobStart As System.Windows.Forms.ComboBox
    Private WithEvents groupBox4 As System.Windows.Forms.GroupBox
    Private WithEvents groupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents label12 As System.Windows.Forms.Label
    Friend WithEvents label16 As System.Windows.Forms.Label
    Private WithEvents cbMtrlStatus As System.Windows.Forms.ComboBox
    Private WithEvents cbCaridStatus As System.Windows.Forms.ComboBox
    Friend WithEvents label15 As System.Windows.Forms.Label
    Private WithEvents cbCaridDst As System.Windows.Forms.ComboBox
    Friend WithEvents label14 As System.Windows.Forms.Label
    Private WithEvents cbCaridSrc As System.Windows.Forms.ComboBox
    Private WithEvents groupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents label13 As System.Windows.Forms.Label
    Friend WithEvents label22 As System.Windows.Forms.Label
    Private WithEvents cbPrjState As System.Windows.Forms.ComboBox
    Private WithEvents cbPrjidState As System.Windows.Forms.ComboBox
    Private WithEvents cbOutputStatus As System.Windows.Forms.ComboBox
    Friend WithEvents btnS14F11 As System.Windows.Forms.Button
    Friend WithEvents btnS14F9 As System.Windows.Forms.Button
    Private WithEvents gbS16F27 As System.Windows.Forms.GroupBox
    Friend WithEvents btnS16F27 As System.Windows.Forms.Button
    Private WithEvents txtParaval As System.Windows.Forms.TextBox
    Private WithEvents txtParaname As System.Windows.Forms.TextBox
    Private WithEvents cbCjCmd As System.Windows.Forms.ComboBox
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents label25 As System.Windows.Forms.Label
    Private WithEvents label27 As System.Windows.Forms.Label
    Private WithEvents cbCount As System.Windows.Forms.ComboBox
    Private WithEvents label26 As System.Windows.Forms.Label
    Friend WithEvents cbInterval As System.Windows.Forms.ComboBox
    Friend WithEvents txtCount As System.Windows.Forms.TextBox
    Friend WithEvents btnCont As System.Windows.Forms.Button
    Private WithEvents timer1 As System.Windows.Forms.Timer
    Private WithEvents btnClearCount As System.Windows.Forms.Button
    Private WithEvents btnGetCount As System.Windows.Forms.Button
    Friend WithEvents btnCheck As System.Windows.Forms.Button
    ''' <summary> 使用されているリソースに後処理を実行します。</summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.btnGetInfo = New System.Windows.Forms.Button()
        Me.btnSetInfo = New System.Windows.Forms.Button()
        Me.btnDelIno = New System.Windows.Forms.Button()
        Me.label7 = New System.Windows.Forms.Label()
        Me.label8 = New System.Windows.Forms.Label()
        Me.btnSetState = New System.Windows.Forms.Button()
        Me.label9 = New System.Windows.Forms.Label()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.btnAlloc = New System.Windows.Forms.Button()
        Me.btnGetList = New System.Windows.Forms.Button()
        Me.cbId = New System.Windows.Forms.ComboBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.txtCollect = New System.Windows.Forms.TextBox()
        Me.label10 = New System.Windows.Forms.Label()
        Me.label6 = New System.Windows.Forms.Label()
        Me.label5 = New System.Windows.Forms.Label()
        Me.cbState = New System.Windows.Forms.ComboBox()
        Me.label11 = New System.Windows.Forms.Label()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.groupBox5 = New System.Windows.Forms.GroupBox()
        Me.label13 = New System.Windows.Forms.Label()
        Me.label22 = New System.Windows.Forms.Label()
        Me.cbPrjState = New System.Windows.Forms.ComboBox()
        Me.cbPrjidState = New System.Windows.Forms.ComboBox()
        Me.groupBox4 = New System.Windows.Forms.GroupBox()
        Me.label15 = New System.Windows.Forms.Label()
        Me.cbCaridDst = New System.Windows.Forms.ComboBox()
        Me.label14 = New System.Windows.Forms.Label()
        Me.cbCaridSrc = New System.Windows.Forms.ComboBox()
        Me.groupBox3 = New System.Windows.Forms.GroupBox()
        Me.label12 = New System.Windows.Forms.Label()
        Me.label16 = New System.Windows.Forms.Label()
        Me.cbMtrlStatus = New System.Windows.Forms.ComboBox()
        Me.cbCaridStatus = New System.Windows.Forms.ComboBox()
        Me.cbJobStart = New System.Windows.Forms.ComboBox()
        Me.cbOrderMgmt = New System.Windows.Forms.ComboBox()
        Me.groupBox2 = New System.Windows.Forms.GroupBox()
        Me.cbOutputStatus = New System.Windows.Forms.ComboBox()
        Me.txtOutputVal = New System.Windows.Forms.TextBox()
        Me.label20 = New System.Windows.Forms.Label()
        Me.label21 = New System.Windows.Forms.Label()
        Me.txtControlVal = New System.Windows.Forms.TextBox()
        Me.label19 = New System.Windows.Forms.Label()
        Me.txtControlName = New System.Windows.Forms.TextBox()
        Me.label18 = New System.Windows.Forms.Label()
        Me.label17 = New System.Windows.Forms.Label()
        Me.cbPrjidProc = New System.Windows.Forms.ComboBox()
        Me.cbCeid = New System.Windows.Forms.ComboBox()
        Me.cbPrjidCurrent = New System.Windows.Forms.ComboBox()
        Me.cbCaridInput = New System.Windows.Forms.ComboBox()
        Me.txtObjtype = New System.Windows.Forms.TextBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.txtObjspec = New System.Windows.Forms.TextBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.btnGetState = New System.Windows.Forms.Button()
        Me.btnS14F11 = New System.Windows.Forms.Button()
        Me.btnS14F9 = New System.Windows.Forms.Button()
        Me.gbS16F27 = New System.Windows.Forms.GroupBox()
        Me.btnS16F27 = New System.Windows.Forms.Button()
        Me.txtParaval = New System.Windows.Forms.TextBox()
        Me.txtParaname = New System.Windows.Forms.TextBox()
        Me.cbCount = New System.Windows.Forms.ComboBox()
        Me.cbCjCmd = New System.Windows.Forms.ComboBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.label25 = New System.Windows.Forms.Label()
        Me.label26 = New System.Windows.Forms.Label()
        Me.label27 = New System.Windows.Forms.Label()
        Me.cbInterval = New System.Windows.Forms.ComboBox()
        Me.txtCount = New System.Windows.Forms.TextBox()
        Me.btnCont = New System.Windows.Forms.Button()
        Me.timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btnClearCount = New System.Windows.Forms.Button()
        Me.btnGetCount = New System.Windows.Forms.Button()
        Me.btnCheck = New System.Windows.Forms.Button()
        Me.groupBox1.SuspendLayout()
        Me.groupBox5.SuspendLayout()
        Me.groupBox4.SuspendLayout()
        Me.groupBox3.SuspendLayout()
        Me.groupBox2.SuspendLayout()
        Me.gbS16F27.SuspendLayout()
        Me.SuspendLayout()
        ' 
        ' btnGetInfo
        ' 
        Me.btnGetInfo.Location = New System.Drawing.Point(120, 63)
        Me.btnGetInfo.Name = "btnGetInfo"
        Me.btnGetInfo.Size = New System.Drawing.Size(104, 23)
        Me.btnGetInfo.TabIndex = 154
        Me.btnGetInfo.Text = "CJ情報取得"
        ' 
        ' btnSetInfo
        ' 
        Me.btnSetInfo.Location = New System.Drawing.Point(8, 64)
        Me.btnSetInfo.Name = "btnSetInfo"
        Me.btnSetInfo.Size = New System.Drawing.Size(104, 23)
        Me.btnSetInfo.TabIndex = 152
        Me.btnSetInfo.Text = "CJ情報設定"
        ' 
        ' btnDelIno
        ' 
        Me.btnDelIno.Location = New System.Drawing.Point(8, 93)
        Me.btnDelIno.Name = "btnDelIno"
        Me.btnDelIno.Size = New System.Drawing.Size(104, 23)
        Me.btnDelIno.TabIndex = 156
        Me.btnDelIno.Text = "CJID削除"
        ' 
        ' label7
        ' 
        Me.label7.Location = New System.Drawing.Point(226, 318)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(96, 19)
        Me.label7.TabIndex = 97
        Me.label7.Text = "JobStartMethod"
        ' 
        ' label8
        ' 
        Me.label8.Location = New System.Drawing.Point(10, 317)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(102, 20)
        Me.label8.TabIndex = 95
        Me.label8.Text = "ProcessOrderMgmt"
        ' 
        ' btnSetState
        ' 
        Me.btnSetState.Location = New System.Drawing.Point(228, 34)
        Me.btnSetState.Name = "btnSetState"
        Me.btnSetState.Size = New System.Drawing.Size(104, 23)
        Me.btnSetState.TabIndex = 158
        Me.btnSetState.Text = "State設定"
        ' 
        ' label9
        ' 
        Me.label9.Location = New System.Drawing.Point(10, 194)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(64, 16)
        Me.label9.TabIndex = 93
        Me.label9.Text = "pause ceid"
        ' 
        ' btnQuit
        ' 
        Me.btnQuit.Location = New System.Drawing.Point(381, 597)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(55, 24)
        Me.btnQuit.TabIndex = 167
        Me.btnQuit.Text = "閉じる"
        ' 
        ' btnAlloc
        ' 
        Me.btnAlloc.Location = New System.Drawing.Point(8, 34)
        Me.btnAlloc.Name = "btnAlloc"
        Me.btnAlloc.Size = New System.Drawing.Size(104, 24)
        Me.btnAlloc.TabIndex = 151
        Me.btnAlloc.Text = "新規ID登録"
        ' 
        ' btnGetList
        ' 
        Me.btnGetList.Location = New System.Drawing.Point(120, 34)
        Me.btnGetList.Name = "btnGetList"
        Me.btnGetList.Size = New System.Drawing.Size(104, 23)
        Me.btnGetList.TabIndex = 150
        Me.btnGetList.Text = "IDﾘｽﾄ表示"
        ' 
        ' cbId
        ' 
        Me.cbId.Location = New System.Drawing.Point(64, 6)
        Me.cbId.Name = "cbId"
        Me.cbId.Size = New System.Drawing.Size(152, 20)
        Me.cbId.TabIndex = 147
        Me.cbId.Text = "comboBox1"
        ' 
        ' label1
        ' 
        Me.label1.Location = New System.Drawing.Point(8, 6)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(64, 16)
        Me.label1.TabIndex = 146
        Me.label1.Text = "CjID選択"
        ' 
        ' txtCollect
        ' 
        Me.txtCollect.Location = New System.Drawing.Point(111, 68)
        Me.txtCollect.Name = "txtCollect"
        Me.txtCollect.Size = New System.Drawing.Size(96, 19)
        Me.txtCollect.TabIndex = 92
        Me.txtCollect.Text = "D1234"
        ' 
        ' label10
        ' 
        Me.label10.Location = New System.Drawing.Point(11, 71)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(96, 16)
        Me.label10.TabIndex = 91
        Me.label10.Text = "d collection plan"
        ' 
        ' label6
        ' 
        Me.label6.Location = New System.Drawing.Point(226, 45)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(79, 20)
        Me.label6.TabIndex = 89
        Me.label6.Text = "CurrentPrJob"
        ' 
        ' label5
        ' 
        Me.label5.Location = New System.Drawing.Point(8, 42)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(92, 20)
        Me.label5.TabIndex = 87
        Me.label5.Text = "CarrierInputSpec"
        ' 
        ' cbState
        ' 
        Me.cbState.Location = New System.Drawing.Point(280, 6)
        Me.cbState.Name = "cbState"
        Me.cbState.Size = New System.Drawing.Size(106, 20)
        Me.cbState.TabIndex = 166
        Me.cbState.Text = "comboBox1"
        ' 
        ' label11
        ' 
        Me.label11.Location = New System.Drawing.Point(234, 9)
        Me.label11.Name = "label11"
        Me.label11.Size = New System.Drawing.Size(40, 16)
        Me.label11.TabIndex = 165
        Me.label11.Text = "State"
        ' 
        ' groupBox1
        ' 
        Me.groupBox1.Controls.Add(Me.groupBox5)
        Me.groupBox1.Controls.Add(Me.groupBox4)
        Me.groupBox1.Controls.Add(Me.groupBox3)
        Me.groupBox1.Controls.Add(Me.cbJobStart)
        Me.groupBox1.Controls.Add(Me.cbOrderMgmt)
        Me.groupBox1.Controls.Add(Me.groupBox2)
        Me.groupBox1.Controls.Add(Me.cbCeid)
        Me.groupBox1.Controls.Add(Me.cbPrjidCurrent)
        Me.groupBox1.Controls.Add(Me.cbCaridInput)
        Me.groupBox1.Controls.Add(Me.label7)
        Me.groupBox1.Controls.Add(Me.label8)
        Me.groupBox1.Controls.Add(Me.label9)
        Me.groupBox1.Controls.Add(Me.txtCollect)
        Me.groupBox1.Controls.Add(Me.label10)
        Me.groupBox1.Controls.Add(Me.label6)
        Me.groupBox1.Controls.Add(Me.label5)
        Me.groupBox1.Controls.Add(Me.txtObjtype)
        Me.groupBox1.Controls.Add(Me.label4)
        Me.groupBox1.Controls.Add(Me.txtObjspec)
        Me.groupBox1.Controls.Add(Me.label2)
        Me.groupBox1.Location = New System.Drawing.Point(8, 120)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(428, 398)
        Me.groupBox1.TabIndex = 162
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "設定情報"
        ' 
        ' groupBox5
        ' 
        Me.groupBox5.Controls.Add(Me.label13)
        Me.groupBox5.Controls.Add(Me.label22)
        Me.groupBox5.Controls.Add(Me.cbPrjState)
        Me.groupBox5.Controls.Add(Me.cbPrjidState)
        Me.groupBox5.Location = New System.Drawing.Point(6, 343)
        Me.groupBox5.Name = "groupBox5"
        Me.groupBox5.Size = New System.Drawing.Size(416, 47)
        Me.groupBox5.TabIndex = 117
        Me.groupBox5.TabStop = False
        Me.groupBox5.Text = "PrJob State List"
        ' 
        ' label13
        ' 
        Me.label13.Location = New System.Drawing.Point(11, 18)
        Me.label13.Name = "label13"
        Me.label13.Size = New System.Drawing.Size(75, 20)
        Me.label13.TabIndex = 110
        Me.label13.Text = "Prjid"
        ' 
        ' label22
        ' 
        Me.label22.Location = New System.Drawing.Point(221, 17)
        Me.label22.Name = "label22"
        Me.label22.Size = New System.Drawing.Size(64, 16)
        Me.label22.TabIndex = 109
        Me.label22.Text = "Prj State"
        ' 
        ' cbPrjState
        ' 
        Me.cbPrjState.FormattingEnabled = True
        Me.cbPrjState.Location = New System.Drawing.Point(316, 14)
        Me.cbPrjState.Name = "cbPrjState"
        Me.cbPrjState.Size = New System.Drawing.Size(96, 20)
        Me.cbPrjState.TabIndex = 108
        ' 
        ' cbPrjidState
        ' 
        Me.cbPrjidState.FormattingEnabled = True
        Me.cbPrjidState.Location = New System.Drawing.Point(93, 15)
        Me.cbPrjidState.Name = "cbPrjidState"
        Me.cbPrjidState.Size = New System.Drawing.Size(113, 20)
        Me.cbPrjidState.TabIndex = 104
        ' 
        ' groupBox4
        ' 
        Me.groupBox4.Controls.Add(Me.label15)
        Me.groupBox4.Controls.Add(Me.cbCaridDst)
        Me.groupBox4.Controls.Add(Me.label14)
        Me.groupBox4.Controls.Add(Me.cbCaridSrc)
        Me.groupBox4.Location = New System.Drawing.Point(6, 144)
        Me.groupBox4.Name = "groupBox4"
        Me.groupBox4.Size = New System.Drawing.Size(416, 47)
        Me.groupBox4.TabIndex = 116
        Me.groupBox4.TabStop = False
        Me.groupBox4.Text = "MtrlOutSpec Src"
        ' 
        ' label15
        ' 
        Me.label15.Location = New System.Drawing.Point(231, 20)
        Me.label15.Name = "label15"
        Me.label15.Size = New System.Drawing.Size(60, 20)
        Me.label15.TabIndex = 114
        Me.label15.Text = "Dst Carid"
        ' 
        ' cbCaridDst
        ' 
        Me.cbCaridDst.FormattingEnabled = True
        Me.cbCaridDst.Location = New System.Drawing.Point(297, 17)
        Me.cbCaridDst.Name = "cbCaridDst"
        Me.cbCaridDst.Size = New System.Drawing.Size(113, 20)
        Me.cbCaridDst.TabIndex = 113
        ' 
        ' label14
        ' 
        Me.label14.Location = New System.Drawing.Point(8, 20)
        Me.label14.Name = "label14"
        Me.label14.Size = New System.Drawing.Size(75, 20)
        Me.label14.TabIndex = 112
        Me.label14.Text = "Src Carid"
        ' 
        ' cbCaridSrc
        ' 
        Me.cbCaridSrc.FormattingEnabled = True
        Me.cbCaridSrc.Location = New System.Drawing.Point(89, 17)
        Me.cbCaridSrc.Name = "cbCaridSrc"
        Me.cbCaridSrc.Size = New System.Drawing.Size(113, 20)
        Me.cbCaridSrc.TabIndex = 111
        ' 
        ' groupBox3
        ' 
        Me.groupBox3.Controls.Add(Me.label12)
        Me.groupBox3.Controls.Add(Me.label16)
        Me.groupBox3.Controls.Add(Me.cbMtrlStatus)
        Me.groupBox3.Controls.Add(Me.cbCaridStatus)
        Me.groupBox3.Location = New System.Drawing.Point(6, 93)
        Me.groupBox3.Name = "groupBox3"
        Me.groupBox3.Size = New System.Drawing.Size(416, 47)
        Me.groupBox3.TabIndex = 115
        Me.groupBox3.TabStop = False
        Me.groupBox3.Text = "MtrlOutByStatus"
        ' 
        ' label12
        ' 
        Me.label12.Location = New System.Drawing.Point(11, 18)
        Me.label12.Name = "label12"
        Me.label12.Size = New System.Drawing.Size(75, 20)
        Me.label12.TabIndex = 110
        Me.label12.Text = "Carid"
        ' 
        ' label16
        ' 
        Me.label16.Location = New System.Drawing.Point(229, 17)
        Me.label16.Name = "label16"
        Me.label16.Size = New System.Drawing.Size(64, 16)
        Me.label16.TabIndex = 109
        Me.label16.Text = "MtrlStatus"
        ' 
        ' cbMtrlStatus
        ' 
        Me.cbMtrlStatus.FormattingEnabled = True
        Me.cbMtrlStatus.Location = New System.Drawing.Point(299, 13)
        Me.cbMtrlStatus.Name = "cbMtrlStatus"
        Me.cbMtrlStatus.Size = New System.Drawing.Size(96, 20)
        Me.cbMtrlStatus.TabIndex = 108
        ' 
        ' cbCaridStatus
        ' 
        Me.cbCaridStatus.FormattingEnabled = True
        Me.cbCaridStatus.Location = New System.Drawing.Point(90, 15)
        Me.cbCaridStatus.Name = "cbCaridStatus"
        Me.cbCaridStatus.Size = New System.Drawing.Size(113, 20)
        Me.cbCaridStatus.TabIndex = 104
        ' 
        ' cbJobStart
        ' 
        Me.cbJobStart.FormattingEnabled = True
        Me.cbJobStart.Location = New System.Drawing.Point(324, 317)
        Me.cbJobStart.Name = "cbJobStart"
        Me.cbJobStart.Size = New System.Drawing.Size(96, 20)
        Me.cbJobStart.TabIndex = 114
        ' 
        ' cbOrderMgmt
        ' 
        Me.cbOrderMgmt.FormattingEnabled = True
        Me.cbOrderMgmt.Location = New System.Drawing.Point(113, 317)
        Me.cbOrderMgmt.Name = "cbOrderMgmt"
        Me.cbOrderMgmt.Size = New System.Drawing.Size(96, 20)
        Me.cbOrderMgmt.TabIndex = 113
        ' 
        ' groupBox2
        ' 
        Me.groupBox2.Controls.Add(Me.cbOutputStatus)
        Me.groupBox2.Controls.Add(Me.txtOutputVal)
        Me.groupBox2.Controls.Add(Me.label20)
        Me.groupBox2.Controls.Add(Me.label21)
        Me.groupBox2.Controls.Add(Me.txtControlVal)
        Me.groupBox2.Controls.Add(Me.label19)
        Me.groupBox2.Controls.Add(Me.txtControlName)
        Me.groupBox2.Controls.Add(Me.label18)
        Me.groupBox2.Controls.Add(Me.label17)
        Me.groupBox2.Controls.Add(Me.cbPrjidProc)
        Me.groupBox2.Location = New System.Drawing.Point(6, 215)
        Me.groupBox2.Name = "groupBox2"
        Me.groupBox2.Size = New System.Drawing.Size(416, 98)
        Me.groupBox2.TabIndex = 112
        Me.groupBox2.TabStop = False
        Me.groupBox2.Text = "ProcessCtrlSpec"
        ' 
        ' cbOutputStatus
        ' 
        Me.cbOutputStatus.FormattingEnabled = True
        Me.cbOutputStatus.Location = New System.Drawing.Point(316, 45)
        Me.cbOutputStatus.Name = "cbOutputStatus"
        Me.cbOutputStatus.Size = New System.Drawing.Size(96, 20)
        Me.cbOutputStatus.TabIndex = 122
        ' 
        ' txtOutputVal
        ' 
        Me.txtOutputVal.Location = New System.Drawing.Point(314, 70)
        Me.txtOutputVal.Name = "txtOutputVal"
        Me.txtOutputVal.Size = New System.Drawing.Size(96, 19)
        Me.txtOutputVal.TabIndex = 121
        Me.txtOutputVal.Text = "OutputRuleVal"
        ' 
        ' label20
        ' 
        Me.label20.Location = New System.Drawing.Point(274, 73)
        Me.label20.Name = "label20"
        Me.label20.Size = New System.Drawing.Size(34, 18)
        Me.label20.TabIndex = 120
        Me.label20.Text = "value"
        ' 
        ' label21
        ' 
        Me.label21.Location = New System.Drawing.Point(202, 47)
        Me.label21.Name = "label21"
        Me.label21.Size = New System.Drawing.Size(112, 18)
        Me.label21.TabIndex = 118
        Me.label21.Text = "OutputRule Mstatus"
        ' 
        ' txtControlVal
        ' 
        Me.txtControlVal.Location = New System.Drawing.Point(105, 69)
        Me.txtControlVal.Name = "txtControlVal"
        Me.txtControlVal.Size = New System.Drawing.Size(96, 19)
        Me.txtControlVal.TabIndex = 117
        Me.txtControlVal.Text = "ControlRuleVal"
        ' 
        ' label19
        ' 
        Me.label19.Location = New System.Drawing.Point(70, 72)
        Me.label19.Name = "label19"
        Me.label19.Size = New System.Drawing.Size(34, 18)
        Me.label19.TabIndex = 116
        Me.label19.Text = "value"
        ' 
        ' txtControlName
        ' 
        Me.txtControlName.Location = New System.Drawing.Point(105, 46)
        Me.txtControlName.Name = "txtControlName"
        Me.txtControlName.Size = New System.Drawing.Size(96, 19)
        Me.txtControlName.TabIndex = 115
        Me.txtControlName.Text = "ControlRule"
        ' 
        ' label18
        ' 
        Me.label18.Location = New System.Drawing.Point(8, 47)
        Me.label18.Name = "label18"
        Me.label18.Size = New System.Drawing.Size(100, 18)
        Me.label18.TabIndex = 114
        Me.label18.Text = "ControRule Name"
        ' 
        ' label17
        ' 
        Me.label17.Location = New System.Drawing.Point(8, 22)
        Me.label17.Name = "label17"
        Me.label17.Size = New System.Drawing.Size(64, 16)
        Me.label17.TabIndex = 113
        Me.label17.Text = "PrjobId"
        ' 
        ' cbPrjidProc
        ' 
        Me.cbPrjidProc.FormattingEnabled = True
        Me.cbPrjidProc.Location = New System.Drawing.Point(87, 18)
        Me.cbPrjidProc.Name = "cbPrjidProc"
        Me.cbPrjidProc.Size = New System.Drawing.Size(113, 20)
        Me.cbPrjidProc.TabIndex = 112
        ' 
        ' cbCeid
        ' 
        Me.cbCeid.FormattingEnabled = True
        Me.cbCeid.Location = New System.Drawing.Point(94, 194)
        Me.cbCeid.Name = "cbCeid"
        Me.cbCeid.Size = New System.Drawing.Size(113, 20)
        Me.cbCeid.TabIndex = 101
        ' 
        ' cbPrjidCurrent
        ' 
        Me.cbPrjidCurrent.FormattingEnabled = True
        Me.cbPrjidCurrent.Location = New System.Drawing.Point(306, 42)
        Me.cbPrjidCurrent.Name = "cbPrjidCurrent"
        Me.cbPrjidCurrent.Size = New System.Drawing.Size(113, 20)
        Me.cbPrjidCurrent.TabIndex = 100
        ' 
        ' cbCaridInput
        ' 
        Me.cbCaridInput.FormattingEnabled = True
        Me.cbCaridInput.Location = New System.Drawing.Point(96, 42)
        Me.cbCaridInput.Name = "cbCaridInput"
        Me.cbCaridInput.Size = New System.Drawing.Size(113, 20)
        Me.cbCaridInput.TabIndex = 99
        ' 
        ' txtObjtype
        ' 
        Me.txtObjtype.Location = New System.Drawing.Point(304, 18)
        Me.txtObjtype.Name = "txtObjtype"
        Me.txtObjtype.Size = New System.Drawing.Size(96, 19)
        Me.txtObjtype.TabIndex = 86
        Me.txtObjtype.Text = "ControlJob"
        ' 
        ' label4
        ' 
        Me.label4.Location = New System.Drawing.Point(227, 21)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(64, 16)
        Me.label4.TabIndex = 85
        Me.label4.Text = "objtype"
        ' 
        ' txtObjspec
        ' 
        Me.txtObjspec.Location = New System.Drawing.Point(110, 18)
        Me.txtObjspec.Name = "txtObjspec"
        Me.txtObjspec.Size = New System.Drawing.Size(96, 19)
        Me.txtObjspec.TabIndex = 84
        Me.txtObjspec.Text = "equipment"
        ' 
        ' label2
        ' 
        Me.label2.Location = New System.Drawing.Point(8, 18)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(64, 16)
        Me.label2.TabIndex = 81
        Me.label2.Text = "objspec"
        ' 
        ' btnGetState
        ' 
        Me.btnGetState.Location = New System.Drawing.Point(332, 34)
        Me.btnGetState.Name = "btnGetState"
        Me.btnGetState.Size = New System.Drawing.Size(104, 23)
        Me.btnGetState.TabIndex = 160
        Me.btnGetState.Text = "State取得"
        ' 
        ' btnS14F11
        ' 
        Me.btnS14F11.Location = New System.Drawing.Point(332, 64)
        Me.btnS14F11.Name = "btnS14F11"
        Me.btnS14F11.Size = New System.Drawing.Size(104, 23)
        Me.btnS14F11.TabIndex = 173
        Me.btnS14F11.Text = "S14F11送信"
        ' 
        ' btnS14F9
        ' 
        Me.btnS14F9.Location = New System.Drawing.Point(228, 64)
        Me.btnS14F9.Name = "btnS14F9"
        Me.btnS14F9.Size = New System.Drawing.Size(104, 23)
        Me.btnS14F9.TabIndex = 172
        Me.btnS14F9.Text = "S14F9送信"
        ' 
        ' gbS16F27
        ' 
        Me.gbS16F27.Controls.Add(Me.btnS16F27)
        Me.gbS16F27.Controls.Add(Me.txtParaval)
        Me.gbS16F27.Controls.Add(Me.txtParaname)
        Me.gbS16F27.Controls.Add(Me.cbCount)
        Me.gbS16F27.Controls.Add(Me.cbCjCmd)
        Me.gbS16F27.Controls.Add(Me.label3)
        Me.gbS16F27.Controls.Add(Me.label25)
        Me.gbS16F27.Controls.Add(Me.label26)
        Me.gbS16F27.Controls.Add(Me.label27)
        Me.gbS16F27.Location = New System.Drawing.Point(8, 517)
        Me.gbS16F27.Name = "gbS16F27"
        Me.gbS16F27.Size = New System.Drawing.Size(430, 77)
        Me.gbS16F27.TabIndex = 173
        Me.gbS16F27.TabStop = False
        Me.gbS16F27.Text = "CJｺﾏﾝﾄﾞ　S16F27"
        ' 
        ' btnS16F27
        ' 
        Me.btnS16F27.Location = New System.Drawing.Point(340, 16)
        Me.btnS16F27.Name = "btnS16F27"
        Me.btnS16F27.Size = New System.Drawing.Size(80, 23)
        Me.btnS16F27.TabIndex = 170
        Me.btnS16F27.Text = "S16F27送信"
        ' 
        ' txtParaval
        ' 
        Me.txtParaval.Location = New System.Drawing.Point(326, 49)
        Me.txtParaval.Name = "txtParaval"
        Me.txtParaval.Size = New System.Drawing.Size(95, 19)
        Me.txtParaval.TabIndex = 7
        ' 
        ' txtParaname
        ' 
        Me.txtParaname.Location = New System.Drawing.Point(181, 48)
        Me.txtParaname.Name = "txtParaname"
        Me.txtParaname.Size = New System.Drawing.Size(95, 19)
        Me.txtParaname.TabIndex = 6
        ' 
        ' cbCount
        ' 
        Me.cbCount.FormattingEnabled = True
        Me.cbCount.Location = New System.Drawing.Point(69, 49)
        Me.cbCount.Name = "cbCount"
        Me.cbCount.Size = New System.Drawing.Size(56, 20)
        Me.cbCount.TabIndex = 5
        ' 
        ' cbCjCmd
        ' 
        Me.cbCjCmd.FormattingEnabled = True
        Me.cbCjCmd.Location = New System.Drawing.Point(66, 22)
        Me.cbCjCmd.Name = "cbCjCmd"
        Me.cbCjCmd.Size = New System.Drawing.Size(119, 20)
        Me.cbCjCmd.TabIndex = 4
        ' 
        ' label3
        ' 
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(290, 52)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(32, 12)
        Me.label3.TabIndex = 3
        Me.label3.Text = "cpval"
        ' 
        ' label25
        ' 
        Me.label25.AutoSize = True
        Me.label25.Location = New System.Drawing.Point(131, 53)
        Me.label25.Name = "label25"
        Me.label25.Size = New System.Drawing.Size(44, 12)
        Me.label25.TabIndex = 2
        Me.label25.Text = "cpname"
        ' 
        ' label26
        ' 
        Me.label26.AutoSize = True
        Me.label26.Location = New System.Drawing.Point(10, 52)
        Me.label26.Name = "label26"
        Me.label26.Size = New System.Drawing.Size(51, 12)
        Me.label26.TabIndex = 1
        Me.label26.Text = "para有無"
        ' 
        ' label27
        ' 
        Me.label27.AutoSize = True
        Me.label27.Location = New System.Drawing.Point(11, 21)
        Me.label27.Name = "label27"
        Me.label27.Size = New System.Drawing.Size(49, 12)
        Me.label27.TabIndex = 0
        Me.label27.Text = "CJｺﾏﾝﾄﾞ"
        ' 
        ' cbInterval
        ' 
        Me.cbInterval.Items.AddRange(New Object() {"10", "50", "100", "500", "1000", "2000", "3000", "4000", "5000"})
        Me.cbInterval.Location = New System.Drawing.Point(140, 92)
        Me.cbInterval.Name = "cbInterval"
        Me.cbInterval.Size = New System.Drawing.Size(73, 20)
        Me.cbInterval.TabIndex = 177
        Me.cbInterval.Text = "comboBox1"
        ' 
        ' txtCount
        ' 
        Me.txtCount.Location = New System.Drawing.Point(338, 93)
        Me.txtCount.Name = "txtCount"
        Me.txtCount.Size = New System.Drawing.Size(56, 19)
        Me.txtCount.TabIndex = 175
        Me.txtCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' btnCont
        ' 
        Me.btnCont.Location = New System.Drawing.Point(228, 93)
        Me.btnCont.Name = "btnCont"
        Me.btnCont.Size = New System.Drawing.Size(104, 23)
        Me.btnCont.TabIndex = 176
        Me.btnCont.Text = "S14F9連続送信"
        ' 
        ' timer1
        ' 
        ' 
        ' btnClearCount
        ' 
        Me.btnClearCount.Location = New System.Drawing.Point(8, 597)
        Me.btnClearCount.Name = "btnClearCount"
        Me.btnClearCount.Size = New System.Drawing.Size(114, 23)
        Me.btnClearCount.TabIndex = 178
        Me.btnClearCount.Text = "AccessCountｸﾘｱ"
        Me.btnClearCount.UseVisualStyleBackColor = True
        ' 
        ' btnGetCount
        ' 
        Me.btnGetCount.Location = New System.Drawing.Point(128, 597)
        Me.btnGetCount.Name = "btnGetCount"
        Me.btnGetCount.Size = New System.Drawing.Size(114, 23)
        Me.btnGetCount.TabIndex = 179
        Me.btnGetCount.Text = "AccessCount取得"
        Me.btnGetCount.UseVisualStyleBackColor = True
        ' 
        ' btnCheck
        ' 
        Me.btnCheck.Location = New System.Drawing.Point(257, 597)
        Me.btnCheck.Name = "btnCheck"
        Me.btnCheck.Size = New System.Drawing.Size(50, 24)
        Me.btnCheck.TabIndex = 180
        Me.btnCheck.Text = "チェック"
        ' 
        ' formCJ
        ' 
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(440, 621)
        Me.Controls.Add(Me.btnCheck)
        Me.Controls.Add(Me.btnGetCount)
        Me.Controls.Add(Me.btnClearCount)
        Me.Controls.Add(Me.cbInterval)
        Me.Controls.Add(Me.txtCount)
        Me.Controls.Add(Me.btnCont)
        Me.Controls.Add(Me.gbS16F27)
        Me.Controls.Add(Me.btnS14F11)
        Me.Controls.Add(Me.btnS14F9)
        Me.Controls.Add(Me.btnGetInfo)
        Me.Controls.Add(Me.btnSetInfo)
        Me.Controls.Add(Me.btnDelIno)
        Me.Controls.Add(Me.btnSetState)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnAlloc)
        Me.Controls.Add(Me.btnGetList)
        Me.Controls.Add(Me.cbId)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.cbState)
        Me.Controls.Add(Me.label11)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.btnGetState)
        Me.Name = "formCJ"
        Me.Text = "formCJ"
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.groupBox5.ResumeLayout(False)
        Me.groupBox4.ResumeLayout(False)
        Me.groupBox3.ResumeLayout(False)
        Me.groupBox2.ResumeLayout(False)
        Me.groupBox2.PerformLayout()
        Me.gbS16F27.ResumeLayout(False)
        Me.gbS16F27.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    
End Class
