<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formTRACE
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
    Me.txtRepgsz = New System.Windows.Forms.TextBox()
    Me.txtDsper_time = New System.Windows.Forms.TextBox()
    Me.txtSvCount = New System.Windows.Forms.TextBox()
    Me.label3 = New System.Windows.Forms.Label()
    Me.btn3IDSet = New System.Windows.Forms.Button()
    Me.btn_AllSet = New System.Windows.Forms.Button()
    Me.gbS2F23 = New System.Windows.Forms.GroupBox()
    Me.btnS2F23_M = New System.Windows.Forms.Button()
    Me.btnS2F23_1 = New System.Windows.Forms.Button()
    Me.btnS2F23_2 = New System.Windows.Forms.Button()
    Me.btnS2F23 = New System.Windows.Forms.Button()
    Me.btnQuit = New System.Windows.Forms.Button()
    Me.txtIndex = New System.Windows.Forms.TextBox()
    Me.btnGetList = New System.Windows.Forms.Button()
    Me.btnEnable = New System.Windows.Forms.Button()
    Me.btnDel = New System.Windows.Forms.Button()
    Me.btnGet = New System.Windows.Forms.Button()
    Me.btnSet = New System.Windows.Forms.Button()
    Me.btnAlloc = New System.Windows.Forms.Button()
    Me.lstSvId = New System.Windows.Forms.ListBox()
    Me.lstSvIdName = New System.Windows.Forms.ListBox()
    Me.label8 = New System.Windows.Forms.Label()
    Me.btnAddSvid = New System.Windows.Forms.Button()
    Me.label7 = New System.Windows.Forms.Label()
    Me.cbSvId = New System.Windows.Forms.ComboBox()
    Me.groupBox1 = New System.Windows.Forms.GroupBox()
    Me.txtTotSmp = New System.Windows.Forms.TextBox()
    Me.label2 = New System.Windows.Forms.Label()
    Me.txtDsper = New System.Windows.Forms.TextBox()
    Me.cbId = New System.Windows.Forms.ComboBox()
    Me.label1 = New System.Windows.Forms.Label()
    Me.label4 = New System.Windows.Forms.Label()
    Me.label6 = New System.Windows.Forms.Label()
    Me.label5 = New System.Windows.Forms.Label()
    Me.label9 = New System.Windows.Forms.Label()
    Me.btnReset = New System.Windows.Forms.Button()
    Me.gbS2F23.SuspendLayout()
    Me.groupBox1.SuspendLayout()
    Me.SuspendLayout()
    '
    'txtRepgsz
    '
    Me.txtRepgsz.Location = New System.Drawing.Point(248, 69)
    Me.txtRepgsz.Name = "txtRepgsz"
    Me.txtRepgsz.Size = New System.Drawing.Size(72, 19)
    Me.txtRepgsz.TabIndex = 16
    Me.txtRepgsz.Text = "textBox5"
    Me.txtRepgsz.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtDsper_time
    '
    Me.txtDsper_time.Location = New System.Drawing.Point(248, 45)
    Me.txtDsper_time.Name = "txtDsper_time"
    Me.txtDsper_time.Size = New System.Drawing.Size(72, 19)
    Me.txtDsper_time.TabIndex = 14
    Me.txtDsper_time.Text = "textBox4"
    Me.txtDsper_time.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtSvCount
    '
    Me.txtSvCount.Location = New System.Drawing.Point(96, 93)
    Me.txtSvCount.Name = "txtSvCount"
    Me.txtSvCount.Size = New System.Drawing.Size(72, 19)
    Me.txtSvCount.TabIndex = 12
    Me.txtSvCount.Text = "textBox3"
    Me.txtSvCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'label3
    '
    Me.label3.Location = New System.Drawing.Point(4, 69)
    Me.label3.Name = "label3"
    Me.label3.Size = New System.Drawing.Size(52, 16)
    Me.label3.TabIndex = 11
    Me.label3.Text = "TOTSMP"
    '
    'btn3IDSet
    '
    Me.btn3IDSet.Location = New System.Drawing.Point(98, 61)
    Me.btn3IDSet.Name = "btn3IDSet"
    Me.btn3IDSet.Size = New System.Drawing.Size(88, 24)
    Me.btn3IDSet.TabIndex = 100
    Me.btn3IDSet.Text = "3個trid設定"
    '
    'btn_AllSet
    '
    Me.btn_AllSet.Location = New System.Drawing.Point(24, 191)
    Me.btn_AllSet.Name = "btn_AllSet"
    Me.btn_AllSet.Size = New System.Drawing.Size(106, 23)
    Me.btn_AllSet.TabIndex = 112
    Me.btn_AllSet.Text = "全SVID設定"
    '
    'gbS2F23
    '
    Me.gbS2F23.Controls.Add(Me.btn3IDSet)
    Me.gbS2F23.Controls.Add(Me.btnS2F23_M)
    Me.gbS2F23.Controls.Add(Me.btnS2F23_1)
    Me.gbS2F23.Controls.Add(Me.btnS2F23_2)
    Me.gbS2F23.Controls.Add(Me.btnS2F23)
    Me.gbS2F23.Location = New System.Drawing.Point(133, 393)
    Me.gbS2F23.Name = "gbS2F23"
    Me.gbS2F23.Size = New System.Drawing.Size(189, 150)
    Me.gbS2F23.TabIndex = 111
    Me.gbS2F23.TabStop = false
    Me.gbS2F23.Text = "ﾄﾚｰｽ条件設定S2F23"
    '
    'btnS2F23_M
    '
    Me.btnS2F23_M.Location = New System.Drawing.Point(6, 114)
    Me.btnS2F23_M.Name = "btnS2F23_M"
    Me.btnS2F23_M.Size = New System.Drawing.Size(88, 24)
    Me.btnS2F23_M.TabIndex = 99
    Me.btnS2F23_M.Text = "3個S2F23送信"
    '
    'btnS2F23_1
    '
    Me.btnS2F23_1.Location = New System.Drawing.Point(6, 61)
    Me.btnS2F23_1.Name = "btnS2F23_1"
    Me.btnS2F23_1.Size = New System.Drawing.Size(88, 24)
    Me.btnS2F23_1.TabIndex = 98
    Me.btnS2F23_1.Text = "1個S2F23送信"
    '
    'btnS2F23_2
    '
    Me.btnS2F23_2.Location = New System.Drawing.Point(6, 87)
    Me.btnS2F23_2.Name = "btnS2F23_2"
    Me.btnS2F23_2.Size = New System.Drawing.Size(88, 24)
    Me.btnS2F23_2.TabIndex = 97
    Me.btnS2F23_2.Text = "2個S2F23送信"
    '
    'btnS2F23
    '
    Me.btnS2F23.Location = New System.Drawing.Point(49, 18)
    Me.btnS2F23.Name = "btnS2F23"
    Me.btnS2F23.Size = New System.Drawing.Size(88, 24)
    Me.btnS2F23.TabIndex = 87
    Me.btnS2F23.Text = "S2F23送信"
    '
    'btnQuit
    '
    Me.btnQuit.Location = New System.Drawing.Point(260, 549)
    Me.btnQuit.Name = "btnQuit"
    Me.btnQuit.Size = New System.Drawing.Size(56, 24)
    Me.btnQuit.TabIndex = 110
    Me.btnQuit.Text = "閉じる"
    '
    'txtIndex
    '
    Me.txtIndex.Location = New System.Drawing.Point(120, 361)
    Me.txtIndex.Name = "txtIndex"
    Me.txtIndex.Size = New System.Drawing.Size(32, 19)
    Me.txtIndex.TabIndex = 108
    Me.txtIndex.Text = "0"
    Me.txtIndex.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'btnGetList
    '
    Me.btnGetList.Location = New System.Drawing.Point(216, 361)
    Me.btnGetList.Name = "btnGetList"
    Me.btnGetList.Size = New System.Drawing.Size(88, 24)
    Me.btnGetList.TabIndex = 107
    Me.btnGetList.Text = "IDﾘｽﾄ表示"
    '
    'btnEnable
    '
    Me.btnEnable.Location = New System.Drawing.Point(8, 489)
    Me.btnEnable.Name = "btnEnable"
    Me.btnEnable.Size = New System.Drawing.Size(106, 24)
    Me.btnEnable.TabIndex = 106
    Me.btnEnable.Text = "ﾄﾚｰｽ開始（Man)"
    '
    'btnDel
    '
    Me.btnDel.Location = New System.Drawing.Point(8, 457)
    Me.btnDel.Name = "btnDel"
    Me.btnDel.Size = New System.Drawing.Size(106, 24)
    Me.btnDel.TabIndex = 105
    Me.btnDel.Text = "TRID削除"
    '
    'btnGet
    '
    Me.btnGet.Location = New System.Drawing.Point(8, 425)
    Me.btnGet.Name = "btnGet"
    Me.btnGet.Size = New System.Drawing.Size(106, 24)
    Me.btnGet.TabIndex = 104
    Me.btnGet.Text = "ﾄﾚｰｽ情報取得"
    '
    'btnSet
    '
    Me.btnSet.Location = New System.Drawing.Point(8, 393)
    Me.btnSet.Name = "btnSet"
    Me.btnSet.Size = New System.Drawing.Size(106, 24)
    Me.btnSet.TabIndex = 103
    Me.btnSet.Text = "ﾄﾚｰｽ情報設定"
    '
    'btnAlloc
    '
    Me.btnAlloc.Location = New System.Drawing.Point(8, 361)
    Me.btnAlloc.Name = "btnAlloc"
    Me.btnAlloc.Size = New System.Drawing.Size(106, 24)
    Me.btnAlloc.TabIndex = 102
    Me.btnAlloc.Text = "新規TRID登録"
    '
    'lstSvId
    '
    Me.lstSvId.ItemHeight = 12
    Me.lstSvId.Location = New System.Drawing.Point(208, 217)
    Me.lstSvId.Name = "lstSvId"
    Me.lstSvId.Size = New System.Drawing.Size(88, 124)
    Me.lstSvId.TabIndex = 101
    '
    'lstSvIdName
    '
    Me.lstSvIdName.ItemHeight = 12
    Me.lstSvIdName.Location = New System.Drawing.Point(24, 217)
    Me.lstSvIdName.Name = "lstSvIdName"
    Me.lstSvIdName.Size = New System.Drawing.Size(184, 124)
    Me.lstSvIdName.TabIndex = 100
    '
    'label8
    '
    Me.label8.Location = New System.Drawing.Point(154, 198)
    Me.label8.Name = "label8"
    Me.label8.Size = New System.Drawing.Size(112, 16)
    Me.label8.TabIndex = 99
    Me.label8.Text = "SVID ﾘｽﾄ(設定用）"
    '
    'btnAddSvid
    '
    Me.btnAddSvid.Location = New System.Drawing.Point(24, 163)
    Me.btnAddSvid.Name = "btnAddSvid"
    Me.btnAddSvid.Size = New System.Drawing.Size(106, 23)
    Me.btnAddSvid.TabIndex = 97
    Me.btnAddSvid.Text = "SVIDをﾘｽﾄに追加"
    '
    'label7
    '
    Me.label7.Location = New System.Drawing.Point(8, 137)
    Me.label7.Name = "label7"
    Me.label7.Size = New System.Drawing.Size(56, 16)
    Me.label7.TabIndex = 95
    Me.label7.Text = "SVID選択"
    '
    'cbSvId
    '
    Me.cbSvId.Location = New System.Drawing.Point(72, 137)
    Me.cbSvId.Name = "cbSvId"
    Me.cbSvId.Size = New System.Drawing.Size(168, 20)
    Me.cbSvId.TabIndex = 96
    Me.cbSvId.Text = "comboBox1"
    '
    'groupBox1
    '
    Me.groupBox1.Controls.Add(Me.txtRepgsz)
    Me.groupBox1.Controls.Add(Me.txtDsper_time)
    Me.groupBox1.Controls.Add(Me.txtSvCount)
    Me.groupBox1.Controls.Add(Me.label3)
    Me.groupBox1.Controls.Add(Me.txtTotSmp)
    Me.groupBox1.Controls.Add(Me.label2)
    Me.groupBox1.Controls.Add(Me.txtDsper)
    Me.groupBox1.Controls.Add(Me.cbId)
    Me.groupBox1.Controls.Add(Me.label1)
    Me.groupBox1.Controls.Add(Me.label4)
    Me.groupBox1.Controls.Add(Me.label6)
    Me.groupBox1.Controls.Add(Me.label5)
    Me.groupBox1.Location = New System.Drawing.Point(2, 9)
    Me.groupBox1.Name = "groupBox1"
    Me.groupBox1.Size = New System.Drawing.Size(326, 120)
    Me.groupBox1.TabIndex = 94
    Me.groupBox1.TabStop = false
    Me.groupBox1.Text = "Trace情報"
    '
    'txtTotSmp
    '
    Me.txtTotSmp.Location = New System.Drawing.Point(96, 69)
    Me.txtTotSmp.Name = "txtTotSmp"
    Me.txtTotSmp.Size = New System.Drawing.Size(72, 19)
    Me.txtTotSmp.TabIndex = 10
    Me.txtTotSmp.Text = "textBox2"
    Me.txtTotSmp.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'label2
    '
    Me.label2.Location = New System.Drawing.Point(4, 45)
    Me.label2.Name = "label2"
    Me.label2.Size = New System.Drawing.Size(90, 19)
    Me.label2.TabIndex = 9
    Me.label2.Text = "DSPER(x 10ms)"
    '
    'txtDsper
    '
    Me.txtDsper.Location = New System.Drawing.Point(96, 45)
    Me.txtDsper.Name = "txtDsper"
    Me.txtDsper.Size = New System.Drawing.Size(72, 19)
    Me.txtDsper.TabIndex = 8
    Me.txtDsper.Text = "222222"
    Me.txtDsper.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'cbId
    '
    Me.cbId.Location = New System.Drawing.Point(72, 13)
    Me.cbId.Name = "cbId"
    Me.cbId.Size = New System.Drawing.Size(168, 20)
    Me.cbId.TabIndex = 7
    Me.cbId.Text = "comboBox1"
    '
    'label1
    '
    Me.label1.Location = New System.Drawing.Point(8, 13)
    Me.label1.Name = "label1"
    Me.label1.Size = New System.Drawing.Size(56, 16)
    Me.label1.TabIndex = 6
    Me.label1.Text = "TRID選択"
    '
    'label4
    '
    Me.label4.Location = New System.Drawing.Point(4, 93)
    Me.label4.Name = "label4"
    Me.label4.Size = New System.Drawing.Size(68, 16)
    Me.label4.TabIndex = 13
    Me.label4.Text = "SV-COUNT"
    '
    'label6
    '
    Me.label6.Location = New System.Drawing.Point(176, 69)
    Me.label6.Name = "label6"
    Me.label6.Size = New System.Drawing.Size(72, 16)
    Me.label6.TabIndex = 17
    Me.label6.Text = "REPGSZ"
    '
    'label5
    '
    Me.label5.Location = New System.Drawing.Point(176, 45)
    Me.label5.Name = "label5"
    Me.label5.Size = New System.Drawing.Size(88, 16)
    Me.label5.TabIndex = 15
    Me.label5.Text = "DSPER_TIME"
    '
    'label9
    '
    Me.label9.Location = New System.Drawing.Point(120, 345)
    Me.label9.Name = "label9"
    Me.label9.Size = New System.Drawing.Size(40, 16)
    Me.label9.TabIndex = 109
    Me.label9.Text = "index"
    '
    'btnReset
    '
    Me.btnReset.Location = New System.Drawing.Point(178, 165)
    Me.btnReset.Name = "btnReset"
    Me.btnReset.Size = New System.Drawing.Size(105, 23)
    Me.btnReset.TabIndex = 98
    Me.btnReset.Text = "SVIDﾘｽﾄのﾘｾｯﾄ"
    '
    'formTRACE
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 12!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(328, 575)
    Me.Controls.Add(Me.btn_AllSet)
    Me.Controls.Add(Me.gbS2F23)
    Me.Controls.Add(Me.btnQuit)
    Me.Controls.Add(Me.txtIndex)
    Me.Controls.Add(Me.btnGetList)
    Me.Controls.Add(Me.btnEnable)
    Me.Controls.Add(Me.btnDel)
    Me.Controls.Add(Me.btnGet)
    Me.Controls.Add(Me.btnSet)
    Me.Controls.Add(Me.btnAlloc)
    Me.Controls.Add(Me.lstSvId)
    Me.Controls.Add(Me.lstSvIdName)
    Me.Controls.Add(Me.label8)
    Me.Controls.Add(Me.btnAddSvid)
    Me.Controls.Add(Me.label7)
    Me.Controls.Add(Me.cbSvId)
    Me.Controls.Add(Me.groupBox1)
    Me.Controls.Add(Me.label9)
    Me.Controls.Add(Me.btnReset)
    Me.Name = "formTRACE"
    Me.Text = "formTRACE"
    Me.gbS2F23.ResumeLayout(false)
    Me.groupBox1.ResumeLayout(false)
    Me.groupBox1.PerformLayout
    Me.ResumeLayout(false)
    Me.PerformLayout

End Sub
    Friend WithEvents txtRepgsz As System.Windows.Forms.TextBox
    Friend WithEvents txtDsper_time As System.Windows.Forms.TextBox
    Friend WithEvents txtSvCount As System.Windows.Forms.TextBox
    Friend WithEvents label3 As System.Windows.Forms.Label
    Friend WithEvents btn3IDSet As System.Windows.Forms.Button
    Friend WithEvents btn_AllSet As System.Windows.Forms.Button
    Private WithEvents gbS2F23 As System.Windows.Forms.GroupBox
    Friend WithEvents btnS2F23_M As System.Windows.Forms.Button
    Friend WithEvents btnS2F23_1 As System.Windows.Forms.Button
    Friend WithEvents btnS2F23_2 As System.Windows.Forms.Button
    Friend WithEvents btnS2F23 As System.Windows.Forms.Button
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents txtIndex As System.Windows.Forms.TextBox
    Friend WithEvents btnGetList As System.Windows.Forms.Button
    Friend WithEvents btnEnable As System.Windows.Forms.Button
    Friend WithEvents btnDel As System.Windows.Forms.Button
    Friend WithEvents btnGet As System.Windows.Forms.Button
    Friend WithEvents btnSet As System.Windows.Forms.Button
    Friend WithEvents btnAlloc As System.Windows.Forms.Button
    Friend WithEvents lstSvId As System.Windows.Forms.ListBox
    Friend WithEvents lstSvIdName As System.Windows.Forms.ListBox
    Friend WithEvents label8 As System.Windows.Forms.Label
    Friend WithEvents btnAddSvid As System.Windows.Forms.Button
    Friend WithEvents label7 As System.Windows.Forms.Label
    Friend WithEvents cbSvId As System.Windows.Forms.ComboBox
    Friend WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtTotSmp As System.Windows.Forms.TextBox
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents txtDsper As System.Windows.Forms.TextBox
    Friend WithEvents cbId As System.Windows.Forms.ComboBox
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents label4 As System.Windows.Forms.Label
    Friend WithEvents label6 As System.Windows.Forms.Label
    Friend WithEvents label5 As System.Windows.Forms.Label
    Friend WithEvents label9 As System.Windows.Forms.Label
    Friend WithEvents btnReset As System.Windows.Forms.Button
End Class
