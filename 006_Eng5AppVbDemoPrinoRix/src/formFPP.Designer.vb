<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formFPP
    Inherits System.Windows.Forms.Form
    
    Private components As System.ComponentModel.IContainer
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso (components IsNot Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.label17 = New System.Windows.Forms.Label()
        Me.cbBlock = New System.Windows.Forms.ComboBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.btnGetState = New System.Windows.Forms.Button()
        Me.btnSetState = New System.Windows.Forms.Button()
        Me.btnAlloc = New System.Windows.Forms.Button()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.label10 = New System.Windows.Forms.Label()
        Me.txtCcode_1 = New System.Windows.Forms.TextBox()
        Me.label8 = New System.Windows.Forms.Label()
        Me.txtPpara_1_2 = New System.Windows.Forms.TextBox()
        Me.label5 = New System.Windows.Forms.Label()
        Me.txtPpara_1_1 = New System.Windows.Forms.TextBox()
        Me.label6 = New System.Windows.Forms.Label()
        Me.btnGetInfo = New System.Windows.Forms.Button()
        Me.cbId = New System.Windows.Forms.ComboBox()
        Me.btnDelIno = New System.Windows.Forms.Button()
        Me.btnGetList = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.label1 = New System.Windows.Forms.Label()
        Me.groupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtState = New System.Windows.Forms.TextBox()
        Me.btnSetInfo = New System.Windows.Forms.Button()
        Me.groupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnS7F25 = New System.Windows.Forms.Button()
        Me.btnS7F23 = New System.Windows.Forms.Button()
        Me.groupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtSoftrev = New System.Windows.Forms.TextBox()
        Me.label13 = New System.Windows.Forms.Label()
        Me.txtMdln = New System.Windows.Forms.TextBox()
        Me.label14 = New System.Windows.Forms.Label()
        Me.groupBox5 = New System.Windows.Forms.GroupBox()
        Me.label11 = New System.Windows.Forms.Label()
        Me.txtPpara_2_3 = New System.Windows.Forms.TextBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.txtCcode_2 = New System.Windows.Forms.TextBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.txtPpara_2_2 = New System.Windows.Forms.TextBox()
        Me.label7 = New System.Windows.Forms.Label()
        Me.txtPpara_2_1 = New System.Windows.Forms.TextBox()
        Me.label9 = New System.Windows.Forms.Label()
        Me.btnSendS7F23_big = New System.Windows.Forms.Button()
        Me.groupBox1.SuspendLayout()
        Me.groupBox3.SuspendLayout()
        Me.groupBox2.SuspendLayout()
        Me.groupBox4.SuspendLayout()
        Me.groupBox5.SuspendLayout()
        Me.SuspendLayout()
        ' 
        ' label17
        ' 
        Me.label17.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(128))
        Me.label17.Location = New System.Drawing.Point(179, 15)
        Me.label17.Name = "label17"
        Me.label17.Size = New System.Drawing.Size(67, 17)
        Me.label17.TabIndex = 188
        Me.label17.Text = "送信ﾓｰﾄﾞ"
        ' 
        ' cbBlock
        ' 
        Me.cbBlock.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(128))
        Me.cbBlock.Items.AddRange(New Object() {"非ﾌﾞﾛｯｸﾓｰﾄﾞ", "ﾌﾞﾛｯｸﾓｰﾄﾞ"})
        Me.cbBlock.Location = New System.Drawing.Point(247, 12)
        Me.cbBlock.Name = "cbBlock"
        Me.cbBlock.Size = New System.Drawing.Size(90, 20)
        Me.cbBlock.TabIndex = 187
        ' 
        ' label4
        ' 
        Me.label4.Location = New System.Drawing.Point(143, 79)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(40, 16)
        Me.label4.TabIndex = 164
        Me.label4.Text = "state"
        ' 
        ' btnGetState
        ' 
        Me.btnGetState.Location = New System.Drawing.Point(230, 90)
        Me.btnGetState.Name = "btnGetState"
        Me.btnGetState.Size = New System.Drawing.Size(104, 23)
        Me.btnGetState.TabIndex = 163
        Me.btnGetState.Text = "FPP state取得"
        ' 
        ' btnSetState
        ' 
        Me.btnSetState.Location = New System.Drawing.Point(6, 90)
        Me.btnSetState.Name = "btnSetState"
        Me.btnSetState.Size = New System.Drawing.Size(104, 23)
        Me.btnSetState.TabIndex = 162
        Me.btnSetState.Text = "FPP state設定"
        ' 
        ' btnAlloc
        ' 
        Me.btnAlloc.Location = New System.Drawing.Point(6, 18)
        Me.btnAlloc.Name = "btnAlloc"
        Me.btnAlloc.Size = New System.Drawing.Size(104, 24)
        Me.btnAlloc.TabIndex = 143
        Me.btnAlloc.Text = "新規ID割り当て"
        ' 
        ' groupBox1
        ' 
        Me.groupBox1.Controls.Add(Me.label10)
        Me.groupBox1.Controls.Add(Me.txtCcode_1)
        Me.groupBox1.Controls.Add(Me.label8)
        Me.groupBox1.Controls.Add(Me.txtPpara_1_2)
        Me.groupBox1.Controls.Add(Me.label5)
        Me.groupBox1.Controls.Add(Me.txtPpara_1_1)
        Me.groupBox1.Controls.Add(Me.label6)
        Me.groupBox1.Location = New System.Drawing.Point(12, 218)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(158, 155)
        Me.groupBox1.TabIndex = 175
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "CCODE - 1"
        ' 
        ' label10
        ' 
        Me.label10.Location = New System.Drawing.Point(4, 110)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(48, 16)
        Me.label10.TabIndex = 63
        Me.label10.Text = "(I4整数)"
        ' 
        ' txtCcode_1
        ' 
        Me.txtCcode_1.Location = New System.Drawing.Point(51, 25)
        Me.txtCcode_1.Name = "txtCcode_1"
        Me.txtCcode_1.Size = New System.Drawing.Size(95, 19)
        Me.txtCcode_1.TabIndex = 62
        Me.txtCcode_1.Text = "ccode_1"
        Me.txtCcode_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' label8
        ' 
        Me.label8.Location = New System.Drawing.Point(12, 25)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(48, 16)
        Me.label8.TabIndex = 61
        Me.label8.Text = "ccode"
        ' 
        ' txtPpara_1_2
        ' 
        Me.txtPpara_1_2.Location = New System.Drawing.Point(50, 93)
        Me.txtPpara_1_2.Name = "txtPpara_1_2"
        Me.txtPpara_1_2.Size = New System.Drawing.Size(95, 19)
        Me.txtPpara_1_2.TabIndex = 58
        Me.txtPpara_1_2.Text = "100"
        Me.txtPpara_1_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' label5
        ' 
        Me.label5.Location = New System.Drawing.Point(8, 93)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(48, 16)
        Me.label5.TabIndex = 57
        Me.label5.Text = "para2"
        ' 
        ' txtPpara_1_1
        ' 
        Me.txtPpara_1_1.Location = New System.Drawing.Point(50, 61)
        Me.txtPpara_1_1.Name = "txtPpara_1_1"
        Me.txtPpara_1_1.Size = New System.Drawing.Size(95, 19)
        Me.txtPpara_1_1.TabIndex = 52
        Me.txtPpara_1_1.Text = "ABCDEFG"
        Me.txtPpara_1_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' label6
        ' 
        Me.label6.Location = New System.Drawing.Point(8, 61)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(48, 16)
        Me.label6.TabIndex = 51
        Me.label6.Text = "para1"
        ' 
        ' btnGetInfo
        ' 
        Me.btnGetInfo.Location = New System.Drawing.Point(118, 48)
        Me.btnGetInfo.Name = "btnGetInfo"
        Me.btnGetInfo.Size = New System.Drawing.Size(104, 23)
        Me.btnGetInfo.TabIndex = 160
        Me.btnGetInfo.Text = "FPP情報取得"
        ' 
        ' cbId
        ' 
        Me.cbId.Location = New System.Drawing.Point(80, 13)
        Me.cbId.Name = "cbId"
        Me.cbId.Size = New System.Drawing.Size(189, 20)
        Me.cbId.TabIndex = 173
        Me.cbId.Text = "comboBox1"
        ' 
        ' btnDelIno
        ' 
        Me.btnDelIno.Location = New System.Drawing.Point(230, 48)
        Me.btnDelIno.Name = "btnDelIno"
        Me.btnDelIno.Size = New System.Drawing.Size(104, 23)
        Me.btnDelIno.TabIndex = 161
        Me.btnDelIno.Text = "FPP情報削除"
        ' 
        ' btnGetList
        ' 
        Me.btnGetList.Location = New System.Drawing.Point(118, 18)
        Me.btnGetList.Name = "btnGetList"
        Me.btnGetList.Size = New System.Drawing.Size(104, 23)
        Me.btnGetList.TabIndex = 142
        Me.btnGetList.Text = "IDﾘｽﾄ表示"
        ' 
        ' btnRefresh
        ' 
        Me.btnRefresh.Location = New System.Drawing.Point(282, 13)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(50, 20)
        Me.btnRefresh.TabIndex = 178
        Me.btnRefresh.Text = "更新"
        Me.btnRefresh.UseVisualStyleBackColor = True
        ' 
        ' btnQuit
        ' 
        Me.btnQuit.Location = New System.Drawing.Point(297, 471)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(53, 23)
        Me.btnQuit.TabIndex = 174
        Me.btnQuit.Text = "閉じる"
        ' 
        ' label1
        ' 
        Me.label1.Location = New System.Drawing.Point(8, 13)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(64, 16)
        Me.label1.TabIndex = 172
        Me.label1.Text = "FPPID選択"
        ' 
        ' groupBox3
        ' 
        Me.groupBox3.Controls.Add(Me.txtState)
        Me.groupBox3.Controls.Add(Me.label4)
        Me.groupBox3.Controls.Add(Me.btnGetState)
        Me.groupBox3.Controls.Add(Me.btnSetState)
        Me.groupBox3.Controls.Add(Me.btnDelIno)
        Me.groupBox3.Controls.Add(Me.btnGetInfo)
        Me.groupBox3.Controls.Add(Me.btnSetInfo)
        Me.groupBox3.Controls.Add(Me.btnAlloc)
        Me.groupBox3.Controls.Add(Me.btnGetList)
        Me.groupBox3.Location = New System.Drawing.Point(12, 35)
        Me.groupBox3.Name = "groupBox3"
        Me.groupBox3.Size = New System.Drawing.Size(338, 122)
        Me.groupBox3.TabIndex = 177
        Me.groupBox3.TabStop = False
        Me.groupBox3.Text = "情報ｱｸｾｽ"
        ' 
        ' txtState
        ' 
        Me.txtState.Location = New System.Drawing.Point(136, 92)
        Me.txtState.Name = "txtState"
        Me.txtState.Size = New System.Drawing.Size(54, 19)
        Me.txtState.TabIndex = 165
        Me.txtState.Text = "0"
        Me.txtState.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' btnSetInfo
        ' 
        Me.btnSetInfo.Location = New System.Drawing.Point(6, 48)
        Me.btnSetInfo.Name = "btnSetInfo"
        Me.btnSetInfo.Size = New System.Drawing.Size(104, 23)
        Me.btnSetInfo.TabIndex = 159
        Me.btnSetInfo.Text = "FPP情報設定"
        ' 
        ' groupBox2
        ' 
        Me.groupBox2.Controls.Add(Me.btnSendS7F23_big)
        Me.groupBox2.Controls.Add(Me.label17)
        Me.groupBox2.Controls.Add(Me.cbBlock)
        Me.groupBox2.Controls.Add(Me.btnS7F25)
        Me.groupBox2.Controls.Add(Me.btnS7F23)
        Me.groupBox2.Location = New System.Drawing.Point(8, 379)
        Me.groupBox2.Name = "groupBox2"
        Me.groupBox2.Size = New System.Drawing.Size(338, 86)
        Me.groupBox2.TabIndex = 176
        Me.groupBox2.TabStop = False
        Me.groupBox2.Text = "メッセージ送信"
        ' 
        ' btnS7F25
        ' 
        Me.btnS7F25.Location = New System.Drawing.Point(229, 47)
        Me.btnS7F25.Name = "btnS7F25"
        Me.btnS7F25.Size = New System.Drawing.Size(104, 23)
        Me.btnS7F25.TabIndex = 176
        Me.btnS7F25.Text = "S7F25送信"
        ' 
        ' btnS7F23
        ' 
        Me.btnS7F23.Location = New System.Drawing.Point(5, 47)
        Me.btnS7F23.Name = "btnS7F23"
        Me.btnS7F23.Size = New System.Drawing.Size(104, 23)
        Me.btnS7F23.TabIndex = 169
        Me.btnS7F23.Text = "S7F23送信"
        ' 
        ' groupBox4
        ' 
        Me.groupBox4.Controls.Add(Me.txtSoftrev)
        Me.groupBox4.Controls.Add(Me.label13)
        Me.groupBox4.Controls.Add(Me.txtMdln)
        Me.groupBox4.Controls.Add(Me.label14)
        Me.groupBox4.Location = New System.Drawing.Point(12, 163)
        Me.groupBox4.Name = "groupBox4"
        Me.groupBox4.Size = New System.Drawing.Size(337, 41)
        Me.groupBox4.TabIndex = 179
        Me.groupBox4.TabStop = False
        ' 
        ' txtSoftrev
        ' 
        Me.txtSoftrev.Location = New System.Drawing.Point(216, 16)
        Me.txtSoftrev.Name = "txtSoftrev"
        Me.txtSoftrev.Size = New System.Drawing.Size(104, 19)
        Me.txtSoftrev.TabIndex = 54
        Me.txtSoftrev.Text = "rev-11.1"
        ' 
        ' label13
        ' 
        Me.label13.Location = New System.Drawing.Point(168, 16)
        Me.label13.Name = "label13"
        Me.label13.Size = New System.Drawing.Size(48, 16)
        Me.label13.TabIndex = 53
        Me.label13.Text = "softrev"
        ' 
        ' txtMdln
        ' 
        Me.txtMdln.Location = New System.Drawing.Point(45, 13)
        Me.txtMdln.Name = "txtMdln"
        Me.txtMdln.Size = New System.Drawing.Size(104, 19)
        Me.txtMdln.TabIndex = 52
        Me.txtMdln.Text = "model100"
        ' 
        ' label14
        ' 
        Me.label14.Location = New System.Drawing.Point(8, 16)
        Me.label14.Name = "label14"
        Me.label14.Size = New System.Drawing.Size(48, 16)
        Me.label14.TabIndex = 51
        Me.label14.Text = "mdln"
        ' 
        ' groupBox5
        ' 
        Me.groupBox5.Controls.Add(Me.label11)
        Me.groupBox5.Controls.Add(Me.txtPpara_2_3)
        Me.groupBox5.Controls.Add(Me.label3)
        Me.groupBox5.Controls.Add(Me.txtCcode_2)
        Me.groupBox5.Controls.Add(Me.label2)
        Me.groupBox5.Controls.Add(Me.txtPpara_2_2)
        Me.groupBox5.Controls.Add(Me.label7)
        Me.groupBox5.Controls.Add(Me.txtPpara_2_1)
        Me.groupBox5.Controls.Add(Me.label9)
        Me.groupBox5.Location = New System.Drawing.Point(191, 218)
        Me.groupBox5.Name = "groupBox5"
        Me.groupBox5.Size = New System.Drawing.Size(158, 155)
        Me.groupBox5.TabIndex = 180
        Me.groupBox5.TabStop = False
        Me.groupBox5.Text = "CCODE - 2"
        ' 
        ' label11
        ' 
        Me.label11.Location = New System.Drawing.Point(4, 140)
        Me.label11.Name = "label11"
        Me.label11.Size = New System.Drawing.Size(56, 18)
        Me.label11.TabIndex = 65
        Me.label11.Text = "(U4整数)"
        ' 
        ' txtPpara_2_3
        ' 
        Me.txtPpara_2_3.Location = New System.Drawing.Point(48, 126)
        Me.txtPpara_2_3.Name = "txtPpara_2_3"
        Me.txtPpara_2_3.Size = New System.Drawing.Size(95, 19)
        Me.txtPpara_2_3.TabIndex = 64
        Me.txtPpara_2_3.Text = "2000"
        Me.txtPpara_2_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' label3
        ' 
        Me.label3.Location = New System.Drawing.Point(6, 126)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(48, 16)
        Me.label3.TabIndex = 63
        Me.label3.Text = "para2"
        ' 
        ' txtCcode_2
        ' 
        Me.txtCcode_2.Location = New System.Drawing.Point(51, 25)
        Me.txtCcode_2.Name = "txtCcode_2"
        Me.txtCcode_2.Size = New System.Drawing.Size(95, 19)
        Me.txtCcode_2.TabIndex = 62
        Me.txtCcode_2.Text = "ccode_2"
        Me.txtCcode_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' label2
        ' 
        Me.label2.Location = New System.Drawing.Point(12, 25)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(48, 16)
        Me.label2.TabIndex = 61
        Me.label2.Text = "ccode"
        ' 
        ' txtPpara_2_2
        ' 
        Me.txtPpara_2_2.Location = New System.Drawing.Point(50, 93)
        Me.txtPpara_2_2.Name = "txtPpara_2_2"
        Me.txtPpara_2_2.Size = New System.Drawing.Size(95, 19)
        Me.txtPpara_2_2.TabIndex = 58
        Me.txtPpara_2_2.Text = "para-2-2"
        Me.txtPpara_2_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' label7
        ' 
        Me.label7.Location = New System.Drawing.Point(8, 93)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(48, 16)
        Me.label7.TabIndex = 57
        Me.label7.Text = "para2"
        ' 
        ' txtPpara_2_1
        ' 
        Me.txtPpara_2_1.Location = New System.Drawing.Point(50, 61)
        Me.txtPpara_2_1.Name = "txtPpara_2_1"
        Me.txtPpara_2_1.Size = New System.Drawing.Size(95, 19)
        Me.txtPpara_2_1.TabIndex = 52
        Me.txtPpara_2_1.Text = "para-2-1"
        Me.txtPpara_2_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' label9
        ' 
        Me.label9.Location = New System.Drawing.Point(8, 61)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(48, 16)
        Me.label9.TabIndex = 51
        Me.label9.Text = "para1"
        ' 
        ' btnSendS7F23_big
        ' 
        Me.btnSendS7F23_big.Location = New System.Drawing.Point(119, 47)
        Me.btnSendS7F23_big.Name = "btnSendS7F23_big"
        Me.btnSendS7F23_big.Size = New System.Drawing.Size(104, 23)
        Me.btnSendS7F23_big.TabIndex = 189
        Me.btnSendS7F23_big.Text = "S7F23送信-BIG"
        ' 
        ' formFPP
        ' 
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(361, 498)
        Me.Controls.Add(Me.groupBox5)
        Me.Controls.Add(Me.groupBox4)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.cbId)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.groupBox3)
        Me.Controls.Add(Me.groupBox2)
        Me.Name = "formFPP"
        Me.Text = "formFPP"
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.groupBox3.ResumeLayout(False)
        Me.groupBox3.PerformLayout()
        Me.groupBox2.ResumeLayout(False)
        Me.groupBox4.ResumeLayout(False)
        Me.groupBox4.PerformLayout()
        Me.groupBox5.ResumeLayout(False)
        Me.groupBox5.PerformLayout()
        Me.ResumeLayout(False)
    End Sub
    
    Friend WithEvents label17 As System.Windows.Forms.Label
    Friend WithEvents cbBlock As System.Windows.Forms.ComboBox
    Friend WithEvents label4 As System.Windows.Forms.Label
    Friend WithEvents btnGetState As System.Windows.Forms.Button
    Friend WithEvents btnSetState As System.Windows.Forms.Button
    Friend WithEvents btnAlloc As System.Windows.Forms.Button
    Friend WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPpara_1_2 As System.Windows.Forms.TextBox
    Friend WithEvents label5 As System.Windows.Forms.Label
    Friend WithEvents txtPpara_1_1 As System.Windows.Forms.TextBox
    Friend WithEvents label6 As System.Windows.Forms.Label
    Friend WithEvents btnGetInfo As System.Windows.Forms.Button
    Friend WithEvents cbId As System.Windows.Forms.ComboBox
    Friend WithEvents btnDelIno As System.Windows.Forms.Button
    Friend WithEvents btnGetList As System.Windows.Forms.Button
    Private WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents groupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnSetInfo As System.Windows.Forms.Button
    Private WithEvents groupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnS7F25 As System.Windows.Forms.Button
    Friend WithEvents btnS7F23 As System.Windows.Forms.Button
    Friend WithEvents groupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtSoftrev As System.Windows.Forms.TextBox
    Friend WithEvents label13 As System.Windows.Forms.Label
    Friend WithEvents txtMdln As System.Windows.Forms.TextBox
    Friend WithEvents label14 As System.Windows.Forms.Label
    Friend WithEvents txtCcode_1 As System.Windows.Forms.TextBox
    Friend WithEvents label8 As System.Windows.Forms.Label
    Friend WithEvents groupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents txtCcode_2 As System.Windows.Forms.TextBox
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents txtPpara_2_2 As System.Windows.Forms.TextBox
    Friend WithEvents label7 As System.Windows.Forms.Label
    Friend WithEvents txtPpara_2_1 As System.Windows.Forms.TextBox
    Friend WithEvents label9 As System.Windows.Forms.Label
    Friend WithEvents txtPpara_2_3 As System.Windows.Forms.TextBox
    Friend WithEvents label3 As System.Windows.Forms.Label
    Friend WithEvents txtState As System.Windows.Forms.TextBox
    Friend WithEvents label10 As System.Windows.Forms.Label
    Friend WithEvents label11 As System.Windows.Forms.Label
    Friend WithEvents btnSendS7F23_big As System.Windows.Forms.Button
End Class
