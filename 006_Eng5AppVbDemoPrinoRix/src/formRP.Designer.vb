<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formRP
    Inherits System.Windows.Forms.Form
    
    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso (components IsNot Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    
    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.label2 = New System.Windows.Forms.Label()
        Me.getAllRpid = New System.Windows.Forms.Button()
        Me.btnGetRpid = New System.Windows.Forms.Button()
        Me.btnName = New System.Windows.Forms.Button()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.btnGetList = New System.Windows.Forms.Button()
        Me.cbId = New System.Windows.Forms.ComboBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.cbOrder = New System.Windows.Forms.ComboBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.btnS6F19 = New System.Windows.Forms.Button()
        Me.gbS2F33 = New System.Windows.Forms.GroupBox()
        Me.btnNewRpid = New System.Windows.Forms.Button()
        Me.label4 = New System.Windows.Forms.Label()
        Me.txtNewRpid = New System.Windows.Forms.TextBox()
        Me.btnS2F33AllDel = New System.Windows.Forms.Button()
        Me.btnS2F33AllSend = New System.Windows.Forms.Button()
        Me.cbOrderP = New System.Windows.Forms.ComboBox()
        Me.lstVid = New System.Windows.Forms.ListBox()
        Me.label13 = New System.Windows.Forms.Label()
        Me.btnS2F33 = New System.Windows.Forms.Button()
        Me.btnAddVid = New System.Windows.Forms.Button()
        Me.cbVid = New System.Windows.Forms.ComboBox()
        Me.label12 = New System.Windows.Forms.Label()
        Me.label11 = New System.Windows.Forms.Label()
        Me.txtVidCount = New System.Windows.Forms.TextBox()
        Me.label10 = New System.Windows.Forms.Label()
        Me.label9 = New System.Windows.Forms.Label()
        Me.btnInitLink = New System.Windows.Forms.Button()
        Me.label8 = New System.Windows.Forms.Label()
        Me.label7 = New System.Windows.Forms.Label()
        Me.txtCount = New System.Windows.Forms.TextBox()
        Me.label6 = New System.Windows.Forms.Label()
        Me.btnInit = New System.Windows.Forms.Button()
        Me.label5 = New System.Windows.Forms.Label()
        Me.btnGetContent = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnShowDgv = New System.Windows.Forms.Button()
        Me.gbS2F33.SuspendLayout()
        Me.SuspendLayout()
        ' 
        ' label2
        ' 
        Me.label2.Location = New System.Drawing.Point(134, 106)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(80, 16)
        Me.label2.TabIndex = 63
        Me.label2.Text = "順位(0,1,2..)"
        ' 
        ' getAllRpid
        ' 
        Me.getAllRpid.Location = New System.Drawing.Point(16, 125)
        Me.getAllRpid.Name = "getAllRpid"
        Me.getAllRpid.Size = New System.Drawing.Size(104, 23)
        Me.getAllRpid.TabIndex = 61
        Me.getAllRpid.Text = "全ﾘﾝｸVID取得"
        ' 
        ' btnGetRpid
        ' 
        Me.btnGetRpid.Location = New System.Drawing.Point(16, 97)
        Me.btnGetRpid.Name = "btnGetRpid"
        Me.btnGetRpid.Size = New System.Drawing.Size(104, 23)
        Me.btnGetRpid.TabIndex = 60
        Me.btnGetRpid.Text = "ﾘﾝｸVID取得"
        ' 
        ' btnName
        ' 
        Me.btnName.Location = New System.Drawing.Point(16, 68)
        Me.btnName.Name = "btnName"
        Me.btnName.Size = New System.Drawing.Size(104, 23)
        Me.btnName.TabIndex = 59
        Me.btnName.Text = "ﾚﾎﾟｰﾄ名取得"
        ' 
        ' btnQuit
        ' 
        Me.btnQuit.Location = New System.Drawing.Point(296, 619)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(51, 23)
        Me.btnQuit.TabIndex = 58
        Me.btnQuit.Text = "閉じる"
        ' 
        ' btnGetList
        ' 
        Me.btnGetList.Location = New System.Drawing.Point(16, 39)
        Me.btnGetList.Name = "btnGetList"
        Me.btnGetList.Size = New System.Drawing.Size(104, 23)
        Me.btnGetList.TabIndex = 57
        Me.btnGetList.Text = "IDﾘｽﾄ表示"
        ' 
        ' cbId
        ' 
        Me.cbId.Location = New System.Drawing.Point(64, 7)
        Me.cbId.Name = "cbId"
        Me.cbId.Size = New System.Drawing.Size(168, 20)
        Me.cbId.TabIndex = 56
        Me.cbId.Text = "comboBox1"
        ' 
        ' label1
        ' 
        Me.label1.Location = New System.Drawing.Point(8, 7)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(56, 16)
        Me.label1.TabIndex = 55
        Me.label1.Text = "RPID選択"
        ' 
        ' cbOrder
        ' 
        Me.cbOrder.FormattingEnabled = True
        Me.cbOrder.Items.AddRange(New Object() {" 0", " 1", " 2", " 3", " 4", " 5", " 6", " 7", " 8", " 9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbOrder.Location = New System.Drawing.Point(136, 125)
        Me.cbOrder.Name = "cbOrder"
        Me.cbOrder.Size = New System.Drawing.Size(62, 20)
        Me.cbOrder.TabIndex = 85
        ' 
        ' label3
        ' 
        Me.label3.Location = New System.Drawing.Point(239, 105)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(94, 18)
        Me.label3.TabIndex = 87
        Me.label3.Text = "個別ﾚﾎﾟｰﾄ要求"
        ' 
        ' btnS6F19
        ' 
        Me.btnS6F19.Location = New System.Drawing.Point(229, 126)
        Me.btnS6F19.Name = "btnS6F19"
        Me.btnS6F19.Size = New System.Drawing.Size(104, 23)
        Me.btnS6F19.TabIndex = 86
        Me.btnS6F19.Text = "S6F19送信"
        ' 
        ' gbS2F33
        ' 
        Me.gbS2F33.Controls.Add(Me.btnNewRpid)
        Me.gbS2F33.Controls.Add(Me.label4)
        Me.gbS2F33.Controls.Add(Me.txtNewRpid)
        Me.gbS2F33.Controls.Add(Me.btnS2F33AllDel)
        Me.gbS2F33.Controls.Add(Me.btnS2F33AllSend)
        Me.gbS2F33.Controls.Add(Me.cbOrderP)
        Me.gbS2F33.Controls.Add(Me.lstVid)
        Me.gbS2F33.Controls.Add(Me.label13)
        Me.gbS2F33.Controls.Add(Me.btnS2F33)
        Me.gbS2F33.Controls.Add(Me.btnAddVid)
        Me.gbS2F33.Controls.Add(Me.cbVid)
        Me.gbS2F33.Controls.Add(Me.label12)
        Me.gbS2F33.Controls.Add(Me.label11)
        Me.gbS2F33.Controls.Add(Me.txtVidCount)
        Me.gbS2F33.Controls.Add(Me.label10)
        Me.gbS2F33.Controls.Add(Me.label9)
        Me.gbS2F33.Controls.Add(Me.btnInitLink)
        Me.gbS2F33.Controls.Add(Me.label8)
        Me.gbS2F33.Controls.Add(Me.label7)
        Me.gbS2F33.Controls.Add(Me.txtCount)
        Me.gbS2F33.Controls.Add(Me.label6)
        Me.gbS2F33.Controls.Add(Me.btnInit)
        Me.gbS2F33.Controls.Add(Me.label5)
        Me.gbS2F33.Location = New System.Drawing.Point(4, 155)
        Me.gbS2F33.Name = "gbS2F33"
        Me.gbS2F33.Size = New System.Drawing.Size(343, 458)
        Me.gbS2F33.TabIndex = 88
        Me.gbS2F33.TabStop = False
        Me.gbS2F33.Text = "Define Report S2F33"
        ' 
        ' btnNewRpid
        ' 
        Me.btnNewRpid.Location = New System.Drawing.Point(18, 80)
        Me.btnNewRpid.Name = "btnNewRpid"
        Me.btnNewRpid.Size = New System.Drawing.Size(121, 23)
        Me.btnNewRpid.TabIndex = 102
        Me.btnNewRpid.Text = "新規RPIDﾘｽﾄ初期化"
        ' 
        ' label4
        ' 
        Me.label4.Location = New System.Drawing.Point(157, 83)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(61, 18)
        Me.label4.TabIndex = 101
        Me.label4.Text = "新規RPID"
        ' 
        ' txtNewRpid
        ' 
        Me.txtNewRpid.Location = New System.Drawing.Point(224, 80)
        Me.txtNewRpid.Name = "txtNewRpid"
        Me.txtNewRpid.Size = New System.Drawing.Size(56, 19)
        Me.txtNewRpid.TabIndex = 100
        Me.txtNewRpid.Text = "9990"
        ' 
        ' btnS2F33AllDel
        ' 
        Me.btnS2F33AllDel.Location = New System.Drawing.Point(18, 386)
        Me.btnS2F33AllDel.Name = "btnS2F33AllDel"
        Me.btnS2F33AllDel.Size = New System.Drawing.Size(121, 23)
        Me.btnS2F33AllDel.TabIndex = 99
        Me.btnS2F33AllDel.Text = "S2F33全RPID削除"
        ' 
        ' btnS2F33AllSend
        ' 
        Me.btnS2F33AllSend.Location = New System.Drawing.Point(18, 422)
        Me.btnS2F33AllSend.Name = "btnS2F33AllSend"
        Me.btnS2F33AllSend.Size = New System.Drawing.Size(121, 23)
        Me.btnS2F33AllSend.TabIndex = 98
        Me.btnS2F33AllSend.Text = "S2F33全RPID送信"
        ' 
        ' cbOrderP
        ' 
        Me.cbOrderP.FormattingEnabled = True
        Me.cbOrderP.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15"})
        Me.cbOrderP.Location = New System.Drawing.Point(237, 193)
        Me.cbOrderP.Name = "cbOrderP"
        Me.cbOrderP.Size = New System.Drawing.Size(59, 20)
        Me.cbOrderP.TabIndex = 97
        ' 
        ' lstVid
        ' 
        Me.lstVid.FormattingEnabled = True
        Me.lstVid.ItemHeight = 12
        Me.lstVid.Location = New System.Drawing.Point(184, 300)
        Me.lstVid.Name = "lstVid"
        Me.lstVid.Size = New System.Drawing.Size(148, 136)
        Me.lstVid.TabIndex = 96
        ' 
        ' label13
        ' 
        Me.label13.Location = New System.Drawing.Point(10, 327)
        Me.label13.Name = "label13"
        Me.label13.Size = New System.Drawing.Size(154, 41)
        Me.label13.TabIndex = 95
        Me.label13.Text = "S2F33を正常に送信できた" & vbCrLf & "場合、内部のﾘﾝｸ情報を更新" & vbCrLf & "します。"
        ' 
        ' btnS2F33
        ' 
        Me.btnS2F33.Location = New System.Drawing.Point(20, 301)
        Me.btnS2F33.Name = "btnS2F33"
        Me.btnS2F33.Size = New System.Drawing.Size(104, 23)
        Me.btnS2F33.TabIndex = 94
        Me.btnS2F33.Text = "S2F33送信"
        ' 
        ' btnAddVid
        ' 
        Me.btnAddVid.Location = New System.Drawing.Point(20, 272)
        Me.btnAddVid.Name = "btnAddVid"
        Me.btnAddVid.Size = New System.Drawing.Size(104, 23)
        Me.btnAddVid.TabIndex = 93
        Me.btnAddVid.Text = "VID追加登録"
        ' 
        ' cbVid
        ' 
        Me.cbVid.Location = New System.Drawing.Point(178, 274)
        Me.cbVid.Name = "cbVid"
        Me.cbVid.Size = New System.Drawing.Size(159, 20)
        Me.cbVid.TabIndex = 92
        Me.cbVid.Text = "comboBox1"
        ' 
        ' label12
        ' 
        Me.label12.Location = New System.Drawing.Point(130, 278)
        Me.label12.Name = "label12"
        Me.label12.Size = New System.Drawing.Size(56, 16)
        Me.label12.TabIndex = 91
        Me.label12.Text = "VID選択"
        ' 
        ' label11
        ' 
        Me.label11.Location = New System.Drawing.Point(18, 250)
        Me.label11.Name = "label11"
        Me.label11.Size = New System.Drawing.Size(266, 18)
        Me.label11.TabIndex = 90
        Me.label11.Text = "以下、RPIDにﾘﾝｸするVIDを順に設定してください。"
        ' 
        ' txtVidCount
        ' 
        Me.txtVidCount.Location = New System.Drawing.Point(237, 219)
        Me.txtVidCount.Name = "txtVidCount"
        Me.txtVidCount.Size = New System.Drawing.Size(56, 19)
        Me.txtVidCount.TabIndex = 89
        Me.txtVidCount.Text = "1"
        ' 
        ' label10
        ' 
        Me.label10.Location = New System.Drawing.Point(130, 222)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(98, 19)
        Me.label10.TabIndex = 88
        Me.label10.Text = "ﾘﾝｸするVID数"
        ' 
        ' label9
        ' 
        Me.label9.Location = New System.Drawing.Point(131, 197)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(115, 19)
        Me.label9.TabIndex = 87
        Me.label9.Text = "ﾘｽﾄ内RPID順位(0～)"
        ' 
        ' btnInitLink
        ' 
        Me.btnInitLink.Location = New System.Drawing.Point(21, 194)
        Me.btnInitLink.Name = "btnInitLink"
        Me.btnInitLink.Size = New System.Drawing.Size(104, 23)
        Me.btnInitLink.TabIndex = 85
        Me.btnInitLink.Text = "RPIDﾘﾝｸ初期化"
        ' 
        ' label8
        ' 
        Me.label8.Location = New System.Drawing.Point(18, 167)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(266, 18)
        Me.label8.TabIndex = 84
        Me.label8.Text = "RPID設定順位(0,1...)とVD数を設定し実行しｊます。"
        ' 
        ' label7
        ' 
        Me.label7.Location = New System.Drawing.Point(18, 149)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(246, 18)
        Me.label7.TabIndex = 83
        Me.label7.Text = "画面左上のRPIDを選択してください。そして、"
        ' 
        ' txtCount
        ' 
        Me.txtCount.Location = New System.Drawing.Point(117, 45)
        Me.txtCount.Name = "txtCount"
        Me.txtCount.Size = New System.Drawing.Size(56, 19)
        Me.txtCount.TabIndex = 82
        Me.txtCount.Text = "1"
        ' 
        ' label6
        ' 
        Me.label6.Location = New System.Drawing.Point(24, 48)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(87, 16)
        Me.label6.TabIndex = 81
        Me.label6.Text = "設定するRPID数"
        ' 
        ' btnInit
        ' 
        Me.btnInit.Location = New System.Drawing.Point(18, 110)
        Me.btnInit.Name = "btnInit"
        Me.btnInit.Size = New System.Drawing.Size(121, 23)
        Me.btnInit.TabIndex = 80
        Me.btnInit.Text = "既存RPIDﾘｽﾄ初期化"
        ' 
        ' label5
        ' 
        Me.label5.Location = New System.Drawing.Point(18, 25)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(266, 18)
        Me.label5.TabIndex = 79
        Me.label5.Text = "S2F33で送信したいRPID数を設定し実行ます。"
        ' 
        ' btnGetContent
        ' 
        Me.btnGetContent.Location = New System.Drawing.Point(232, 39)
        Me.btnGetContent.Name = "btnGetContent"
        Me.btnGetContent.Size = New System.Drawing.Size(104, 23)
        Me.btnGetContent.TabIndex = 93
        Me.btnGetContent.Text = "RPｺﾝﾃﾝﾄ取得"
        ' 
        ' btnRefresh
        ' 
        Me.btnRefresh.Location = New System.Drawing.Point(241, 7)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(47, 23)
        Me.btnRefresh.TabIndex = 94
        Me.btnRefresh.Text = "更新"
        ' 
        ' btnShowDgv
        ' 
        Me.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(CInt(CByte(192)), CInt(CByte(255)), CInt(CByte(192)))
        Me.btnShowDgv.Location = New System.Drawing.Point(124, 39)
        Me.btnShowDgv.Name = "btnShowDgv"
        Me.btnShowDgv.Size = New System.Drawing.Size(104, 23)
        Me.btnShowDgv.TabIndex = 107
        Me.btnShowDgv.Text = "情報一覧表"
        Me.btnShowDgv.UseVisualStyleBackColor = False
        ' 
        ' formRP
        ' 
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(348, 645)
        Me.Controls.Add(Me.btnShowDgv)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnGetContent)
        Me.Controls.Add(Me.gbS2F33)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.btnS6F19)
        Me.Controls.Add(Me.cbOrder)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.getAllRpid)
        Me.Controls.Add(Me.btnGetRpid)
        Me.Controls.Add(Me.btnName)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnGetList)
        Me.Controls.Add(Me.cbId)
        Me.Controls.Add(Me.label1)
        Me.Name = "formRP"
        Me.Text = "formRP"
        Me.gbS2F33.ResumeLayout(False)
        Me.gbS2F33.PerformLayout()
        Me.ResumeLayout(False)
    End Sub
    
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents getAllRpid As System.Windows.Forms.Button
    Friend WithEvents btnGetRpid As System.Windows.Forms.Button
    Friend WithEvents btnName As System.Windows.Forms.Button
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents btnGetList As System.Windows.Forms.Button
    Friend WithEvents cbId As System.Windows.Forms.ComboBox
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents cbOrder As System.Windows.Forms.ComboBox
    Friend WithEvents label3 As System.Windows.Forms.Label
    Friend WithEvents btnS6F19 As System.Windows.Forms.Button
    Private WithEvents gbS2F33 As System.Windows.Forms.GroupBox
    Private WithEvents cbOrderP As System.Windows.Forms.ComboBox
    Private WithEvents lstVid As System.Windows.Forms.ListBox
    Friend WithEvents label13 As System.Windows.Forms.Label
    Friend WithEvents btnS2F33 As System.Windows.Forms.Button
    Friend WithEvents btnAddVid As System.Windows.Forms.Button
    Friend WithEvents cbVid As System.Windows.Forms.ComboBox
    Friend WithEvents label12 As System.Windows.Forms.Label
    Friend WithEvents label11 As System.Windows.Forms.Label
    Friend WithEvents txtVidCount As System.Windows.Forms.TextBox
    Friend WithEvents label10 As System.Windows.Forms.Label
    Friend WithEvents label9 As System.Windows.Forms.Label
    Friend WithEvents btnInitLink As System.Windows.Forms.Button
    Friend WithEvents label8 As System.Windows.Forms.Label
    Friend WithEvents label7 As System.Windows.Forms.Label
    Friend WithEvents txtCount As System.Windows.Forms.TextBox
    Friend WithEvents label6 As System.Windows.Forms.Label
    Friend WithEvents btnInit As System.Windows.Forms.Button
    Friend WithEvents label5 As System.Windows.Forms.Label
    Friend WithEvents btnGetContent As System.Windows.Forms.Button
    Friend WithEvents btnS2F33AllSend As System.Windows.Forms.Button
    Friend WithEvents btnS2F33AllDel As System.Windows.Forms.Button
    Friend WithEvents txtNewRpid As System.Windows.Forms.TextBox
    Friend WithEvents label4 As System.Windows.Forms.Label
    Friend WithEvents btnNewRpid As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnShowDgv As System.Windows.Forms.Button
End Class
