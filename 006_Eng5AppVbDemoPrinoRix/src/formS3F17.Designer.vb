<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formS3F17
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
        Me.lstAttr = New System.Windows.Forms.ListBox()
        Me.cbMid = New System.Windows.Forms.ComboBox()
        Me.label15 = New System.Windows.Forms.Label()
        Me.cbSubstId = New System.Windows.Forms.ComboBox()
        Me.txtSubstCount = New System.Windows.Forms.TextBox()
        Me.txtSlotCount = New System.Windows.Forms.TextBox()
        Me.txtUsage = New System.Windows.Forms.TextBox()
        Me.txtLocation = New System.Windows.Forms.TextBox()
        Me.txtAccStatus = New System.Windows.Forms.TextBox()
        Me.txtMapStatus = New System.Windows.Forms.TextBox()
        Me.txtIdStatus = New System.Windows.Forms.TextBox()
        Me.label14 = New System.Windows.Forms.Label()
        Me.label13 = New System.Windows.Forms.Label()
        Me.cbInterval = New System.Windows.Forms.ComboBox()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.txtCount = New System.Windows.Forms.TextBox()
        Me.btnCont = New System.Windows.Forms.Button()
        Me.label12 = New System.Windows.Forms.Label()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.label11 = New System.Windows.Forms.Label()
        Me.label10 = New System.Windows.Forms.Label()
        Me.label9 = New System.Windows.Forms.Label()
        Me.label8 = New System.Windows.Forms.Label()
        Me.label7 = New System.Windows.Forms.Label()
        Me.label6 = New System.Windows.Forms.Label()
        Me.cbAttrId = New System.Windows.Forms.ComboBox()
        Me.label5 = New System.Windows.Forms.Label()
        Me.btnSetAll = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.cbAttrCount = New System.Windows.Forms.ComboBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.btnInit = New System.Windows.Forms.Button()
        Me.cbPort = New System.Windows.Forms.ComboBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.cbCarId = New System.Windows.Forms.ComboBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.cbAction = New System.Windows.Forms.ComboBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.groupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstAttr
        '
        Me.lstAttr.FormattingEnabled = True
        Me.lstAttr.ItemHeight = 12
        Me.lstAttr.Location = New System.Drawing.Point(258, 46)
        Me.lstAttr.Name = "lstAttr"
        Me.lstAttr.Size = New System.Drawing.Size(127, 232)
        Me.lstAttr.TabIndex = 31
        '
        'cbMid
        '
        Me.cbMid.FormattingEnabled = True
        Me.cbMid.Items.AddRange(New Object() {"  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", "10"})
        Me.cbMid.Location = New System.Drawing.Point(81, 317)
        Me.cbMid.Name = "cbMid"
        Me.cbMid.Size = New System.Drawing.Size(127, 20)
        Me.cbMid.TabIndex = 27
        '
        'label15
        '
        Me.label15.AutoSize = True
        Me.label15.Location = New System.Drawing.Point(268, 22)
        Me.label15.Name = "label15"
        Me.label15.Size = New System.Drawing.Size(44, 12)
        Me.label15.TabIndex = 30
        Me.label15.Text = "AttrList"
        '
        'cbSubstId
        '
        Me.cbSubstId.FormattingEnabled = True
        Me.cbSubstId.Items.AddRange(New Object() {"  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", "10"})
        Me.cbSubstId.Location = New System.Drawing.Point(81, 346)
        Me.cbSubstId.Name = "cbSubstId"
        Me.cbSubstId.Size = New System.Drawing.Size(127, 20)
        Me.cbSubstId.TabIndex = 28
        '
        'txtSubstCount
        '
        Me.txtSubstCount.Location = New System.Drawing.Point(82, 287)
        Me.txtSubstCount.Name = "txtSubstCount"
        Me.txtSubstCount.Size = New System.Drawing.Size(61, 19)
        Me.txtSubstCount.TabIndex = 26
        Me.txtSubstCount.Text = "25"
        '
        'txtSlotCount
        '
        Me.txtSlotCount.Location = New System.Drawing.Point(82, 259)
        Me.txtSlotCount.Name = "txtSlotCount"
        Me.txtSlotCount.Size = New System.Drawing.Size(61, 19)
        Me.txtSlotCount.TabIndex = 25
        Me.txtSlotCount.Text = "25"
        '
        'txtUsage
        '
        Me.txtUsage.Location = New System.Drawing.Point(82, 231)
        Me.txtUsage.Name = "txtUsage"
        Me.txtUsage.Size = New System.Drawing.Size(61, 19)
        Me.txtUsage.TabIndex = 24
        Me.txtUsage.Text = "Product"
        '
        'txtLocation
        '
        Me.txtLocation.Location = New System.Drawing.Point(82, 203)
        Me.txtLocation.Name = "txtLocation"
        Me.txtLocation.Size = New System.Drawing.Size(61, 19)
        Me.txtLocation.TabIndex = 23
        Me.txtLocation.Text = "AtSource"
        '
        'txtAccStatus
        '
        Me.txtAccStatus.Location = New System.Drawing.Point(82, 175)
        Me.txtAccStatus.Name = "txtAccStatus"
        Me.txtAccStatus.Size = New System.Drawing.Size(61, 19)
        Me.txtAccStatus.TabIndex = 22
        Me.txtAccStatus.Text = "0"
        '
        'txtMapStatus
        '
        Me.txtMapStatus.Location = New System.Drawing.Point(82, 146)
        Me.txtMapStatus.Name = "txtMapStatus"
        Me.txtMapStatus.Size = New System.Drawing.Size(61, 19)
        Me.txtMapStatus.TabIndex = 21
        Me.txtMapStatus.Text = "0"
        '
        'txtIdStatus
        '
        Me.txtIdStatus.Location = New System.Drawing.Point(82, 119)
        Me.txtIdStatus.Name = "txtIdStatus"
        Me.txtIdStatus.Size = New System.Drawing.Size(61, 19)
        Me.txtIdStatus.TabIndex = 20
        Me.txtIdStatus.Text = "0"
        '
        'label14
        '
        Me.label14.AutoSize = True
        Me.label14.Location = New System.Drawing.Point(9, 352)
        Me.label14.Name = "label14"
        Me.label14.Size = New System.Drawing.Size(43, 12)
        Me.label14.TabIndex = 19
        Me.label14.Text = "SubstId"
        '
        'label13
        '
        Me.label13.AutoSize = True
        Me.label13.Location = New System.Drawing.Point(11, 317)
        Me.label13.Name = "label13"
        Me.label13.Size = New System.Drawing.Size(23, 12)
        Me.label13.TabIndex = 18
        Me.label13.Text = "Mid"
        '
        'cbInterval
        '
        Me.cbInterval.Items.AddRange(New Object() {"10", "50", "100", "500", "1000", "2000", "3000", "4000", "5000"})
        Me.cbInterval.Location = New System.Drawing.Point(102, 486)
        Me.cbInterval.Name = "cbInterval"
        Me.cbInterval.Size = New System.Drawing.Size(73, 20)
        Me.cbInterval.TabIndex = 190
        Me.cbInterval.Text = "comboBox1"
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(295, 34)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(93, 20)
        Me.btnRefresh.TabIndex = 187
        Me.btnRefresh.Text = "表示更新"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'btnQuit
        '
        Me.btnQuit.Location = New System.Drawing.Point(324, 510)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(72, 20)
        Me.btnQuit.TabIndex = 186
        Me.btnQuit.Text = "閉じる"
        Me.btnQuit.UseVisualStyleBackColor = True
        '
        'btnSend
        '
        Me.btnSend.Location = New System.Drawing.Point(3, 485)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(93, 20)
        Me.btnSend.TabIndex = 185
        Me.btnSend.Text = "S3F17送信"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'txtCount
        '
        Me.txtCount.Location = New System.Drawing.Point(295, 486)
        Me.txtCount.Name = "txtCount"
        Me.txtCount.Size = New System.Drawing.Size(56, 19)
        Me.txtCount.TabIndex = 188
        Me.txtCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnCont
        '
        Me.btnCont.Location = New System.Drawing.Point(181, 486)
        Me.btnCont.Name = "btnCont"
        Me.btnCont.Size = New System.Drawing.Size(104, 23)
        Me.btnCont.TabIndex = 189
        Me.btnCont.Text = "S3F17連続送信"
        '
        'label12
        '
        Me.label12.AutoSize = True
        Me.label12.Location = New System.Drawing.Point(9, 287)
        Me.label12.Name = "label12"
        Me.label12.Size = New System.Drawing.Size(64, 12)
        Me.label12.TabIndex = 17
        Me.label12.Text = "SubstCount"
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.lstAttr)
        Me.groupBox1.Controls.Add(Me.cbMid)
        Me.groupBox1.Controls.Add(Me.label15)
        Me.groupBox1.Controls.Add(Me.cbSubstId)
        Me.groupBox1.Controls.Add(Me.txtSubstCount)
        Me.groupBox1.Controls.Add(Me.txtSlotCount)
        Me.groupBox1.Controls.Add(Me.txtUsage)
        Me.groupBox1.Controls.Add(Me.txtLocation)
        Me.groupBox1.Controls.Add(Me.txtAccStatus)
        Me.groupBox1.Controls.Add(Me.txtMapStatus)
        Me.groupBox1.Controls.Add(Me.txtIdStatus)
        Me.groupBox1.Controls.Add(Me.label14)
        Me.groupBox1.Controls.Add(Me.label13)
        Me.groupBox1.Controls.Add(Me.label12)
        Me.groupBox1.Controls.Add(Me.label11)
        Me.groupBox1.Controls.Add(Me.label10)
        Me.groupBox1.Controls.Add(Me.label9)
        Me.groupBox1.Controls.Add(Me.label8)
        Me.groupBox1.Controls.Add(Me.label7)
        Me.groupBox1.Controls.Add(Me.label6)
        Me.groupBox1.Controls.Add(Me.cbAttrId)
        Me.groupBox1.Controls.Add(Me.label5)
        Me.groupBox1.Controls.Add(Me.btnSetAll)
        Me.groupBox1.Controls.Add(Me.btnAdd)
        Me.groupBox1.Controls.Add(Me.cbAttrCount)
        Me.groupBox1.Controls.Add(Me.label4)
        Me.groupBox1.Controls.Add(Me.btnInit)
        Me.groupBox1.Location = New System.Drawing.Point(3, 102)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(393, 377)
        Me.groupBox1.TabIndex = 184
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "Carrier Object Attribute"
        '
        'label11
        '
        Me.label11.AutoSize = True
        Me.label11.Location = New System.Drawing.Point(9, 262)
        Me.label11.Name = "label11"
        Me.label11.Size = New System.Drawing.Size(55, 12)
        Me.label11.TabIndex = 16
        Me.label11.Text = "SlotCount"
        '
        'label10
        '
        Me.label10.AutoSize = True
        Me.label10.Location = New System.Drawing.Point(9, 234)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(37, 12)
        Me.label10.TabIndex = 15
        Me.label10.Text = "Usage"
        '
        'label9
        '
        Me.label9.AutoSize = True
        Me.label9.Location = New System.Drawing.Point(9, 206)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(48, 12)
        Me.label9.TabIndex = 14
        Me.label9.Text = "Location"
        '
        'label8
        '
        Me.label8.AutoSize = True
        Me.label8.Location = New System.Drawing.Point(9, 175)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(58, 12)
        Me.label8.TabIndex = 13
        Me.label8.Text = "AccStatus"
        '
        'label7
        '
        Me.label7.AutoSize = True
        Me.label7.Location = New System.Drawing.Point(9, 146)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(59, 12)
        Me.label7.TabIndex = 12
        Me.label7.Text = "MapStatus"
        '
        'label6
        '
        Me.label6.AutoSize = True
        Me.label6.Location = New System.Drawing.Point(9, 120)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(47, 12)
        Me.label6.TabIndex = 11
        Me.label6.Text = "IdStatus"
        '
        'cbAttrId
        '
        Me.cbAttrId.FormattingEnabled = True
        Me.cbAttrId.Location = New System.Drawing.Point(51, 82)
        Me.cbAttrId.Name = "cbAttrId"
        Me.cbAttrId.Size = New System.Drawing.Size(176, 20)
        Me.cbAttrId.TabIndex = 10
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Location = New System.Drawing.Point(9, 85)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(36, 12)
        Me.label5.TabIndex = 9
        Me.label5.Text = "AttrID"
        '
        'btnSetAll
        '
        Me.btnSetAll.Location = New System.Drawing.Point(146, 49)
        Me.btnSetAll.Name = "btnSetAll"
        Me.btnSetAll.Size = New System.Drawing.Size(93, 20)
        Me.btnSetAll.TabIndex = 8
        Me.btnSetAll.Text = "全Attr設定"
        Me.btnSetAll.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(21, 49)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(93, 20)
        Me.btnAdd.TabIndex = 7
        Me.btnAdd.Text = "Attr追加"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'cbAttrCount
        '
        Me.cbAttrCount.FormattingEnabled = True
        Me.cbAttrCount.Items.AddRange(New Object() {"  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11"})
        Me.cbAttrCount.Location = New System.Drawing.Point(176, 23)
        Me.cbAttrCount.Name = "cbAttrCount"
        Me.cbAttrCount.Size = New System.Drawing.Size(65, 20)
        Me.cbAttrCount.TabIndex = 6
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(133, 26)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(37, 12)
        Me.label4.TabIndex = 3
        Me.label4.Text = "Attr数"
        '
        'btnInit
        '
        Me.btnInit.Location = New System.Drawing.Point(21, 22)
        Me.btnInit.Name = "btnInit"
        Me.btnInit.Size = New System.Drawing.Size(93, 20)
        Me.btnInit.TabIndex = 0
        Me.btnInit.Text = "Attr初期設定"
        Me.btnInit.UseVisualStyleBackColor = True
        '
        'cbPort
        '
        Me.cbPort.FormattingEnabled = True
        Me.cbPort.Items.AddRange(New Object() {"Port-1", "Port-2"})
        Me.cbPort.Location = New System.Drawing.Point(90, 63)
        Me.cbPort.Name = "cbPort"
        Me.cbPort.Size = New System.Drawing.Size(176, 20)
        Me.cbPort.TabIndex = 183
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(11, 64)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(51, 12)
        Me.label3.TabIndex = 182
        Me.label3.Text = "Ptn(Port)"
        '
        'cbCarId
        '
        Me.cbCarId.FormattingEnabled = True
        Me.cbCarId.Location = New System.Drawing.Point(91, 33)
        Me.cbCarId.Name = "cbCarId"
        Me.cbCarId.Size = New System.Drawing.Size(176, 20)
        Me.cbCarId.TabIndex = 181
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(12, 34)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(49, 12)
        Me.label2.TabIndex = 180
        Me.label2.Text = "CarrierId"
        '
        'cbAction
        '
        Me.cbAction.FormattingEnabled = True
        Me.cbAction.Location = New System.Drawing.Point(90, 5)
        Me.cbAction.Name = "cbAction"
        Me.cbAction.Size = New System.Drawing.Size(176, 20)
        Me.cbAction.TabIndex = 179
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(11, 6)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(73, 12)
        Me.label1.TabIndex = 178
        Me.label1.Text = "CarrierAction"
        '
        'formS3F17
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(399, 531)
        Me.Controls.Add(Me.cbInterval)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnSend)
        Me.Controls.Add(Me.txtCount)
        Me.Controls.Add(Me.btnCont)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.cbPort)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.cbCarId)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.cbAction)
        Me.Controls.Add(Me.label1)
        Me.Name = "formS3F17"
        Me.Text = "formS2F17"
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents lstAttr As System.Windows.Forms.ListBox
    Private WithEvents cbMid As System.Windows.Forms.ComboBox
    Private WithEvents label15 As System.Windows.Forms.Label
    Private WithEvents cbSubstId As System.Windows.Forms.ComboBox
    Private WithEvents txtSubstCount As System.Windows.Forms.TextBox
    Private WithEvents txtSlotCount As System.Windows.Forms.TextBox
    Private WithEvents txtUsage As System.Windows.Forms.TextBox
    Private WithEvents txtLocation As System.Windows.Forms.TextBox
    Private WithEvents txtAccStatus As System.Windows.Forms.TextBox
    Private WithEvents txtMapStatus As System.Windows.Forms.TextBox
    Private WithEvents txtIdStatus As System.Windows.Forms.TextBox
    Private WithEvents label14 As System.Windows.Forms.Label
    Private WithEvents label13 As System.Windows.Forms.Label
    Friend WithEvents cbInterval As System.Windows.Forms.ComboBox
    Private WithEvents btnRefresh As System.Windows.Forms.Button
    Private WithEvents btnQuit As System.Windows.Forms.Button
    Private WithEvents btnSend As System.Windows.Forms.Button
    Private WithEvents timer1 As System.Windows.Forms.Timer
    Friend WithEvents txtCount As System.Windows.Forms.TextBox
    Friend WithEvents btnCont As System.Windows.Forms.Button
    Private WithEvents label12 As System.Windows.Forms.Label
    Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents label11 As System.Windows.Forms.Label
    Private WithEvents label10 As System.Windows.Forms.Label
    Private WithEvents label9 As System.Windows.Forms.Label
    Private WithEvents label8 As System.Windows.Forms.Label
    Private WithEvents label7 As System.Windows.Forms.Label
    Private WithEvents label6 As System.Windows.Forms.Label
    Private WithEvents cbAttrId As System.Windows.Forms.ComboBox
    Private WithEvents label5 As System.Windows.Forms.Label
    Private WithEvents btnSetAll As System.Windows.Forms.Button
    Private WithEvents btnAdd As System.Windows.Forms.Button
    Private WithEvents cbAttrCount As System.Windows.Forms.ComboBox
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents btnInit As System.Windows.Forms.Button
    Private WithEvents cbPort As System.Windows.Forms.ComboBox
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents cbCarId As System.Windows.Forms.ComboBox
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents cbAction As System.Windows.Forms.ComboBox
    Private WithEvents label1 As System.Windows.Forms.Label

End Class
