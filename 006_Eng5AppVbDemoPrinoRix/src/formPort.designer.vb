Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class formPort
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Disposes resources used by the form.
	''' </summary>
	''' <param name="disposing">true to dispose managed resources, false to dispose only unmanaged resources.</param>
	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overrides Sub Dispose(disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	Private components As System.ComponentModel.IContainer

	''' <summary>
	''' This method is required for Windows Forms designer support.
	''' Do not change the method contents inside the source code editor. The Forms designer might
	''' not be able to load this method if it was changed manually.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
           Me.label9 = New System.Windows.Forms.Label()
           Me.btnQuit = New System.Windows.Forms.Button()
           Me.label8 = New System.Windows.Forms.Label()
           Me.label10 = New System.Windows.Forms.Label()
           Me.groupBox3 = New System.Windows.Forms.GroupBox()
           Me.label11 = New System.Windows.Forms.Label()
           Me.label12 = New System.Windows.Forms.Label()
           Me.label13 = New System.Windows.Forms.Label()
           Me.cbGrpName = New System.Windows.Forms.Label()
           Me.label15 = New System.Windows.Forms.Label()
           Me.label16 = New System.Windows.Forms.Label()
           Me.cbGAction = New System.Windows.Forms.ComboBox()
           Me.btnGSend = New System.Windows.Forms.Button()
           Me.lstGPara = New System.Windows.Forms.ListBox()
           Me.txtGCount = New System.Windows.Forms.TextBox()
           Me.cbGPname = New System.Windows.Forms.ComboBox()
           Me.btnGSetAll = New System.Windows.Forms.Button()
           Me.cbGPval = New System.Windows.Forms.ComboBox()
           Me.btnGAdd = New System.Windows.Forms.Button()
           Me.cbGroup = New System.Windows.Forms.ComboBox()
           Me.btnGInit = New System.Windows.Forms.Button()
           Me.label6 = New System.Windows.Forms.Label()
           Me.cbAccess = New System.Windows.Forms.ComboBox()
           Me.groupBox1 = New System.Windows.Forms.GroupBox()
           Me.label7 = New System.Windows.Forms.Label()
           Me.label5 = New System.Windows.Forms.Label()
           Me.label4 = New System.Windows.Forms.Label()
           Me.label3 = New System.Windows.Forms.Label()
           Me.label2 = New System.Windows.Forms.Label()
           Me.label1 = New System.Windows.Forms.Label()
           Me.cbAction = New System.Windows.Forms.ComboBox()
           Me.btnSend = New System.Windows.Forms.Button()
           Me.lstPara = New System.Windows.Forms.ListBox()
           Me.txtCount = New System.Windows.Forms.TextBox()
           Me.cbPname = New System.Windows.Forms.ComboBox()
           Me.btnSetAll = New System.Windows.Forms.Button()
           Me.cbPval = New System.Windows.Forms.ComboBox()
           Me.btnAdd = New System.Windows.Forms.Button()
           Me.cbPort = New System.Windows.Forms.ComboBox()
           Me.btnInit = New System.Windows.Forms.Button()
           Me.groupBox2 = New System.Windows.Forms.GroupBox()
           Me.btnSendA = New System.Windows.Forms.Button()
           Me.lstPort = New System.Windows.Forms.ListBox()
           Me.txtCountA = New System.Windows.Forms.TextBox()
           Me.btnAddAllPort = New System.Windows.Forms.Button()
           Me.btnAddPort = New System.Windows.Forms.Button()
           Me.cbPortA = New System.Windows.Forms.ComboBox()
           Me.btnInitA = New System.Windows.Forms.Button()
           Me.groupBox3.SuspendLayout()
           Me.groupBox1.SuspendLayout()
           Me.groupBox2.SuspendLayout()
           Me.SuspendLayout()
           '
           'label9
           '
           Me.label9.AutoSize = True
           Me.label9.Location = New System.Drawing.Point(128, 78)
           Me.label9.Name = "label9"
           Me.label9.Size = New System.Drawing.Size(38, 12)
           Me.label9.TabIndex = 48
           Me.label9.Text = "Port数"
           '
           'btnQuit
           '
           Me.btnQuit.Location = New System.Drawing.Point(325, 136)
           Me.btnQuit.Name = "btnQuit"
           Me.btnQuit.Size = New System.Drawing.Size(63, 21)
           Me.btnQuit.TabIndex = 1
           Me.btnQuit.Text = "閉じる"
           Me.btnQuit.UseVisualStyleBackColor = True
           '
           'label8
           '
           Me.label8.AutoSize = True
           Me.label8.Location = New System.Drawing.Point(5, 53)
           Me.label8.Name = "label8"
           Me.label8.Size = New System.Drawing.Size(51, 12)
           Me.label8.TabIndex = 44
           Me.label8.Text = "Ptn(Port)"
           '
           'label10
           '
           Me.label10.AutoSize = True
           Me.label10.Location = New System.Drawing.Point(6, 21)
           Me.label10.Name = "label10"
           Me.label10.Size = New System.Drawing.Size(70, 12)
           Me.label10.TabIndex = 42
           Me.label10.Text = "AccessMode"
           '
           'groupBox3
           '
           Me.groupBox3.Controls.Add(Me.label11)
           Me.groupBox3.Controls.Add(Me.label12)
           Me.groupBox3.Controls.Add(Me.label13)
           Me.groupBox3.Controls.Add(Me.cbGrpName)
           Me.groupBox3.Controls.Add(Me.label15)
           Me.groupBox3.Controls.Add(Me.label16)
           Me.groupBox3.Controls.Add(Me.cbGAction)
           Me.groupBox3.Controls.Add(Me.btnGSend)
           Me.groupBox3.Controls.Add(Me.lstGPara)
           Me.groupBox3.Controls.Add(Me.txtGCount)
           Me.groupBox3.Controls.Add(Me.cbGPname)
           Me.groupBox3.Controls.Add(Me.btnGSetAll)
           Me.groupBox3.Controls.Add(Me.cbGPval)
           Me.groupBox3.Controls.Add(Me.btnGAdd)
           Me.groupBox3.Controls.Add(Me.cbGroup)
           Me.groupBox3.Controls.Add(Me.btnGInit)
           Me.groupBox3.Location = New System.Drawing.Point(3, 3)
           Me.groupBox3.Name = "groupBox3"
           Me.groupBox3.Size = New System.Drawing.Size(404, 189)
           Me.groupBox3.TabIndex = 6
           Me.groupBox3.TabStop = False
           Me.groupBox3.Text = "ﾎﾟｰﾄｸﾞﾙｰﾌﾟｱｸｼｮﾝ"
           '
           'label11
           '
           Me.label11.AutoSize = True
           Me.label11.Location = New System.Drawing.Point(122, 114)
           Me.label11.Name = "label11"
           Me.label11.Size = New System.Drawing.Size(40, 12)
           Me.label11.TabIndex = 47
           Me.label11.Text = "Para数"
           '
           'label12
           '
           Me.label12.AutoSize = True
           Me.label12.Location = New System.Drawing.Point(295, 13)
           Me.label12.Name = "label12"
           Me.label12.Size = New System.Drawing.Size(47, 12)
           Me.label12.TabIndex = 46
           Me.label12.Text = "para list"
           '
           'label13
           '
           Me.label13.AutoSize = True
           Me.label13.Location = New System.Drawing.Point(5, 89)
           Me.label13.Name = "label13"
           Me.label13.Size = New System.Drawing.Size(57, 12)
           Me.label13.TabIndex = 45
           Me.label13.Text = "ParaValue"
           '
           'cbGrpName
           '
           Me.cbGrpName.AutoSize = True
           Me.cbGrpName.Location = New System.Drawing.Point(6, 40)
           Me.cbGrpName.Name = "cbGrpName"
           Me.cbGrpName.Size = New System.Drawing.Size(60, 12)
           Me.cbGrpName.TabIndex = 44
           Me.cbGrpName.Text = "ＧｒｐＮａｍｅ"
           '
           'label15
           '
           Me.label15.AutoSize = True
           Me.label15.Location = New System.Drawing.Point(5, 65)
           Me.label15.Name = "label15"
           Me.label15.Size = New System.Drawing.Size(57, 12)
           Me.label15.TabIndex = 43
           Me.label15.Text = "ParaName"
           '
           'label16
           '
           Me.label16.AutoSize = True
           Me.label16.Location = New System.Drawing.Point(6, 19)
           Me.label16.Name = "label16"
           Me.label16.Size = New System.Drawing.Size(59, 12)
           Me.label16.TabIndex = 42
           Me.label16.Text = "PortAction"
           '
           'cbGAction
           '
           Me.cbGAction.FormattingEnabled = True
           Me.cbGAction.Location = New System.Drawing.Point(73, 14)
           Me.cbGAction.Name = "cbGAction"
           Me.cbGAction.Size = New System.Drawing.Size(176, 20)
           Me.cbGAction.TabIndex = 33
           '
           'btnGSend
           '
           Me.btnGSend.Location = New System.Drawing.Point(76, 163)
           Me.btnGSend.Name = "btnGSend"
           Me.btnGSend.Size = New System.Drawing.Size(93, 20)
           Me.btnGSend.TabIndex = 37
           Me.btnGSend.Text = "S3F23送信"
           Me.btnGSend.UseVisualStyleBackColor = True
           '
           'lstGPara
           '
           Me.lstGPara.FormattingEnabled = True
           Me.lstGPara.ItemHeight = 12
           Me.lstGPara.Location = New System.Drawing.Point(261, 28)
           Me.lstGPara.Name = "lstGPara"
           Me.lstGPara.Size = New System.Drawing.Size(127, 148)
           Me.lstGPara.TabIndex = 41
           '
           'txtGCount
           '
           Me.txtGCount.Location = New System.Drawing.Point(174, 110)
           Me.txtGCount.Name = "txtGCount"
           Me.txtGCount.Size = New System.Drawing.Size(61, 19)
           Me.txtGCount.TabIndex = 40
           Me.txtGCount.Text = "1"
           '
           'cbGPname
           '
           Me.cbGPname.FormattingEnabled = True
           Me.cbGPname.Location = New System.Drawing.Point(73, 60)
           Me.cbGPname.Name = "cbGPname"
           Me.cbGPname.Size = New System.Drawing.Size(176, 20)
           Me.cbGPname.TabIndex = 39
           '
           'btnGSetAll
           '
           Me.btnGSetAll.Location = New System.Drawing.Point(142, 136)
           Me.btnGSetAll.Name = "btnGSetAll"
           Me.btnGSetAll.Size = New System.Drawing.Size(93, 20)
           Me.btnGSetAll.TabIndex = 38
           Me.btnGSetAll.Text = "全Para設定"
           Me.btnGSetAll.UseVisualStyleBackColor = True
           '
           'cbGPval
           '
           Me.cbGPval.FormattingEnabled = True
           Me.cbGPval.Location = New System.Drawing.Point(73, 84)
           Me.cbGPval.Name = "cbGPval"
           Me.cbGPval.Size = New System.Drawing.Size(176, 20)
           Me.cbGPval.TabIndex = 34
           '
           'btnGAdd
           '
           Me.btnGAdd.Location = New System.Drawing.Point(19, 136)
           Me.btnGAdd.Name = "btnGAdd"
           Me.btnGAdd.Size = New System.Drawing.Size(93, 20)
           Me.btnGAdd.TabIndex = 36
           Me.btnGAdd.Text = "Para追加"
           Me.btnGAdd.UseVisualStyleBackColor = True
           '
           'cbGroup
           '
           Me.cbGroup.FormattingEnabled = True
           Me.cbGroup.Items.AddRange(New Object() {"Group1", "Group2"})
           Me.cbGroup.Location = New System.Drawing.Point(73, 37)
           Me.cbGroup.Name = "cbGroup"
           Me.cbGroup.Size = New System.Drawing.Size(176, 20)
           Me.cbGroup.TabIndex = 35
           '
           'btnGInit
           '
           Me.btnGInit.Location = New System.Drawing.Point(19, 110)
           Me.btnGInit.Name = "btnGInit"
           Me.btnGInit.Size = New System.Drawing.Size(93, 20)
           Me.btnGInit.TabIndex = 32
           Me.btnGInit.Text = "Para初期設定"
           Me.btnGInit.UseVisualStyleBackColor = True
           '
           'label6
           '
           Me.label6.AutoSize = True
           Me.label6.Location = New System.Drawing.Point(290, 24)
           Me.label6.Name = "label6"
           Me.label6.Size = New System.Drawing.Size(45, 12)
           Me.label6.TabIndex = 46
           Me.label6.Text = "port list"
           '
           'cbAccess
           '
           Me.cbAccess.FormattingEnabled = True
           Me.cbAccess.Location = New System.Drawing.Point(76, 16)
           Me.cbAccess.Name = "cbAccess"
           Me.cbAccess.Size = New System.Drawing.Size(176, 20)
           Me.cbAccess.TabIndex = 33
           '
           'groupBox1
           '
           Me.groupBox1.Controls.Add(Me.label7)
           Me.groupBox1.Controls.Add(Me.label5)
           Me.groupBox1.Controls.Add(Me.label4)
           Me.groupBox1.Controls.Add(Me.label3)
           Me.groupBox1.Controls.Add(Me.label2)
           Me.groupBox1.Controls.Add(Me.label1)
           Me.groupBox1.Controls.Add(Me.cbAction)
           Me.groupBox1.Controls.Add(Me.btnSend)
           Me.groupBox1.Controls.Add(Me.lstPara)
           Me.groupBox1.Controls.Add(Me.txtCount)
           Me.groupBox1.Controls.Add(Me.cbPname)
           Me.groupBox1.Controls.Add(Me.btnSetAll)
           Me.groupBox1.Controls.Add(Me.cbPval)
           Me.groupBox1.Controls.Add(Me.btnAdd)
           Me.groupBox1.Controls.Add(Me.cbPort)
           Me.groupBox1.Controls.Add(Me.btnInit)
           Me.groupBox1.Location = New System.Drawing.Point(3, 201)
           Me.groupBox1.Name = "groupBox1"
           Me.groupBox1.Size = New System.Drawing.Size(404, 189)
           Me.groupBox1.TabIndex = 4
           Me.groupBox1.TabStop = False
           Me.groupBox1.Text = "ﾎﾟｰﾄｱｸｼｮﾝ"
           '
           'label7
           '
           Me.label7.AutoSize = True
           Me.label7.Location = New System.Drawing.Point(122, 114)
           Me.label7.Name = "label7"
           Me.label7.Size = New System.Drawing.Size(40, 12)
           Me.label7.TabIndex = 47
           Me.label7.Text = "Para数"
           '
           'label5
           '
           Me.label5.AutoSize = True
           Me.label5.Location = New System.Drawing.Point(295, 13)
           Me.label5.Name = "label5"
           Me.label5.Size = New System.Drawing.Size(47, 12)
           Me.label5.TabIndex = 46
           Me.label5.Text = "para list"
           '
           'label4
           '
           Me.label4.AutoSize = True
           Me.label4.Location = New System.Drawing.Point(5, 89)
           Me.label4.Name = "label4"
           Me.label4.Size = New System.Drawing.Size(57, 12)
           Me.label4.TabIndex = 45
           Me.label4.Text = "ParaValue"
           '
           'label3
           '
           Me.label3.AutoSize = True
           Me.label3.Location = New System.Drawing.Point(6, 40)
           Me.label3.Name = "label3"
           Me.label3.Size = New System.Drawing.Size(51, 12)
           Me.label3.TabIndex = 44
           Me.label3.Text = "Ptn(Port)"
           '
           'label2
           '
           Me.label2.AutoSize = True
           Me.label2.Location = New System.Drawing.Point(5, 65)
           Me.label2.Name = "label2"
           Me.label2.Size = New System.Drawing.Size(57, 12)
           Me.label2.TabIndex = 43
           Me.label2.Text = "ParaName"
           '
           'label1
           '
           Me.label1.AutoSize = True
           Me.label1.Location = New System.Drawing.Point(6, 19)
           Me.label1.Name = "label1"
           Me.label1.Size = New System.Drawing.Size(59, 12)
           Me.label1.TabIndex = 42
           Me.label1.Text = "PortAction"
           '
           'cbAction
           '
           Me.cbAction.FormattingEnabled = True
           Me.cbAction.Location = New System.Drawing.Point(71, 14)
           Me.cbAction.Name = "cbAction"
           Me.cbAction.Size = New System.Drawing.Size(176, 20)
           Me.cbAction.TabIndex = 33
           '
           'btnSend
           '
           Me.btnSend.Location = New System.Drawing.Point(76, 163)
           Me.btnSend.Name = "btnSend"
           Me.btnSend.Size = New System.Drawing.Size(93, 20)
           Me.btnSend.TabIndex = 37
           Me.btnSend.Text = "S3F25送信"
           Me.btnSend.UseVisualStyleBackColor = True
           '
           'lstPara
           '
           Me.lstPara.FormattingEnabled = True
           Me.lstPara.ItemHeight = 12
           Me.lstPara.Location = New System.Drawing.Point(261, 28)
           Me.lstPara.Name = "lstPara"
           Me.lstPara.Size = New System.Drawing.Size(127, 148)
           Me.lstPara.TabIndex = 41
           '
           'txtCount
           '
           Me.txtCount.Location = New System.Drawing.Point(174, 110)
           Me.txtCount.Name = "txtCount"
           Me.txtCount.Size = New System.Drawing.Size(61, 19)
           Me.txtCount.TabIndex = 40
           Me.txtCount.Text = "1"
           '
           'cbPname
           '
           Me.cbPname.FormattingEnabled = True
           Me.cbPname.Location = New System.Drawing.Point(71, 60)
           Me.cbPname.Name = "cbPname"
           Me.cbPname.Size = New System.Drawing.Size(176, 20)
           Me.cbPname.TabIndex = 39
           '
           'btnSetAll
           '
           Me.btnSetAll.Location = New System.Drawing.Point(142, 136)
           Me.btnSetAll.Name = "btnSetAll"
           Me.btnSetAll.Size = New System.Drawing.Size(93, 20)
           Me.btnSetAll.TabIndex = 38
           Me.btnSetAll.Text = "全Para設定"
           Me.btnSetAll.UseVisualStyleBackColor = True
           '
           'cbPval
           '
           Me.cbPval.FormattingEnabled = True
           Me.cbPval.Location = New System.Drawing.Point(71, 84)
           Me.cbPval.Name = "cbPval"
           Me.cbPval.Size = New System.Drawing.Size(176, 20)
           Me.cbPval.TabIndex = 34
           '
           'btnAdd
           '
           Me.btnAdd.Location = New System.Drawing.Point(19, 136)
           Me.btnAdd.Name = "btnAdd"
           Me.btnAdd.Size = New System.Drawing.Size(93, 20)
           Me.btnAdd.TabIndex = 36
           Me.btnAdd.Text = "Para追加"
           Me.btnAdd.UseVisualStyleBackColor = True
           '
           'cbPort
           '
           Me.cbPort.FormattingEnabled = True
           Me.cbPort.Items.AddRange(New Object() {"Port-1", "Port-2"})
           Me.cbPort.Location = New System.Drawing.Point(71, 37)
           Me.cbPort.Name = "cbPort"
           Me.cbPort.Size = New System.Drawing.Size(176, 20)
           Me.cbPort.TabIndex = 35
           '
           'btnInit
           '
           Me.btnInit.Location = New System.Drawing.Point(19, 110)
           Me.btnInit.Name = "btnInit"
           Me.btnInit.Size = New System.Drawing.Size(93, 20)
           Me.btnInit.TabIndex = 32
           Me.btnInit.Text = "Para初期設定"
           Me.btnInit.UseVisualStyleBackColor = True
           '
           'groupBox2
           '
           Me.groupBox2.Controls.Add(Me.label9)
           Me.groupBox2.Controls.Add(Me.btnQuit)
           Me.groupBox2.Controls.Add(Me.label6)
           Me.groupBox2.Controls.Add(Me.label8)
           Me.groupBox2.Controls.Add(Me.label10)
           Me.groupBox2.Controls.Add(Me.cbAccess)
           Me.groupBox2.Controls.Add(Me.btnSendA)
           Me.groupBox2.Controls.Add(Me.lstPort)
           Me.groupBox2.Controls.Add(Me.txtCountA)
           Me.groupBox2.Controls.Add(Me.btnAddAllPort)
           Me.groupBox2.Controls.Add(Me.btnAddPort)
           Me.groupBox2.Controls.Add(Me.cbPortA)
           Me.groupBox2.Controls.Add(Me.btnInitA)
           Me.groupBox2.Location = New System.Drawing.Point(3, 396)
           Me.groupBox2.Name = "groupBox2"
           Me.groupBox2.Size = New System.Drawing.Size(404, 160)
           Me.groupBox2.TabIndex = 5
           Me.groupBox2.TabStop = False
           Me.groupBox2.Text = "アクセス変更"
           '
           'btnSendA
           '
           Me.btnSendA.Location = New System.Drawing.Point(76, 137)
           Me.btnSendA.Name = "btnSendA"
           Me.btnSendA.Size = New System.Drawing.Size(93, 20)
           Me.btnSendA.TabIndex = 37
           Me.btnSendA.Text = "S3F27送信"
           Me.btnSendA.UseVisualStyleBackColor = True
           '
           'lstPort
           '
           Me.lstPort.FormattingEnabled = True
           Me.lstPort.ItemHeight = 12
           Me.lstPort.Location = New System.Drawing.Point(260, 45)
           Me.lstPort.Name = "lstPort"
           Me.lstPort.Size = New System.Drawing.Size(127, 88)
           Me.lstPort.TabIndex = 41
           '
           'txtCountA
           '
           Me.txtCountA.Location = New System.Drawing.Point(174, 74)
           Me.txtCountA.Name = "txtCountA"
           Me.txtCountA.Size = New System.Drawing.Size(61, 19)
           Me.txtCountA.TabIndex = 40
           Me.txtCountA.Text = "1"
           '
           'btnAddAllPort
           '
           Me.btnAddAllPort.Location = New System.Drawing.Point(142, 109)
           Me.btnAddAllPort.Name = "btnAddAllPort"
           Me.btnAddAllPort.Size = New System.Drawing.Size(93, 20)
           Me.btnAddAllPort.TabIndex = 38
           Me.btnAddAllPort.Text = "全Port設定"
           Me.btnAddAllPort.UseVisualStyleBackColor = True
           '
           'btnAddPort
           '
           Me.btnAddPort.Location = New System.Drawing.Point(19, 109)
           Me.btnAddPort.Name = "btnAddPort"
           Me.btnAddPort.Size = New System.Drawing.Size(93, 20)
           Me.btnAddPort.TabIndex = 36
           Me.btnAddPort.Text = "Port追加"
           Me.btnAddPort.UseVisualStyleBackColor = True
           '
           'cbPortA
           '
           Me.cbPortA.FormattingEnabled = True
           Me.cbPortA.Items.AddRange(New Object() {"Port-1", "Port-2"})
           Me.cbPortA.Location = New System.Drawing.Point(76, 45)
           Me.cbPortA.Name = "cbPortA"
           Me.cbPortA.Size = New System.Drawing.Size(176, 20)
           Me.cbPortA.TabIndex = 35
           '
           'btnInitA
           '
           Me.btnInitA.Location = New System.Drawing.Point(19, 74)
           Me.btnInitA.Name = "btnInitA"
           Me.btnInitA.Size = New System.Drawing.Size(93, 20)
           Me.btnInitA.TabIndex = 32
           Me.btnInitA.Text = "PortList初期設定"
           Me.btnInitA.UseVisualStyleBackColor = True
           '
           'formPort
           '
           Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
           Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
           Me.ClientSize = New System.Drawing.Size(410, 557)
           Me.Controls.Add(Me.groupBox3)
           Me.Controls.Add(Me.groupBox1)
           Me.Controls.Add(Me.groupBox2)
           Me.Name = "formPort"
           Me.Text = "formPort"
           Me.groupBox3.ResumeLayout(False)
           Me.groupBox3.PerformLayout()
           Me.groupBox1.ResumeLayout(False)
           Me.groupBox1.PerformLayout()
           Me.groupBox2.ResumeLayout(False)
           Me.groupBox2.PerformLayout()
           Me.ResumeLayout(False)

       End Sub
	Private WithEvents label9 As Label
	Private WithEvents btnQuit As Button
	Private WithEvents label8 As Label
	Private WithEvents label10 As Label
	Private WithEvents groupBox3 As GroupBox
	Private WithEvents label11 As Label
	Private WithEvents label12 As Label
	Private WithEvents label13 As Label
	Private WithEvents cbGrpName As Label
	Private WithEvents label15 As Label
	Private WithEvents label16 As Label
	Private WithEvents cbGAction As ComboBox
	Private WithEvents btnGSend As Button
       Private WithEvents lstGPara As ListBox
	Private WithEvents txtGCount As TextBox
	Private WithEvents cbGPname As ComboBox
	Private WithEvents btnGSetAll As Button
	Private WithEvents cbGPval As ComboBox
	Private WithEvents btnGAdd As Button
	Private WithEvents cbGroup As ComboBox
	Private WithEvents btnGInit As Button
	Private WithEvents label6 As Label
	Private WithEvents cbAccess As ComboBox
	Private WithEvents groupBox1 As GroupBox
	Private WithEvents label7 As Label
	Private WithEvents label5 As Label
	Private WithEvents label4 As Label
	Private WithEvents label3 As Label
	Private WithEvents label2 As Label
	Private WithEvents label1 As Label
	Private WithEvents cbAction As ComboBox
	Private WithEvents btnSend As Button
	Private WithEvents lstPara As ListBox
	Private WithEvents txtCount As TextBox
	Private WithEvents cbPname As ComboBox
	Private WithEvents btnSetAll As Button
	Private WithEvents cbPval As ComboBox
	Private WithEvents btnAdd As Button
	Private WithEvents cbPort As ComboBox
	Private WithEvents btnInit As Button
	Private WithEvents groupBox2 As GroupBox
	Private WithEvents btnSendA As Button
	Private WithEvents lstPort As ListBox
	Private WithEvents txtCountA As TextBox
	Private WithEvents btnAddAllPort As Button
	Private WithEvents btnAddPort As Button
	Private WithEvents cbPortA As ComboBox
	Private WithEvents btnInitA As Button
End Class
