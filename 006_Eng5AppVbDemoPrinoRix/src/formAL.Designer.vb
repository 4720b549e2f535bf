<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formAL
    Inherits System.Windows.Forms.Form
    
    Friend WithEvents btnCeOff As System.Windows.Forms.Button
    Friend WithEvents btnCeOn As System.Windows.Forms.Button
    Friend WithEvents btnAltx As System.Windows.Forms.Button
    Friend WithEvents btnAlcd As System.Windows.Forms.Button
    Friend WithEvents cbOnOff As System.Windows.Forms.ComboBox
    Friend WithEvents btnGetEnabled As System.Windows.Forms.Button
    Friend WithEvents btnSetEnable As System.Windows.Forms.Button
    Friend WithEvents btnName As System.Windows.Forms.Button
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents btnGetList As System.Windows.Forms.Button
    Friend WithEvents cbId As System.Windows.Forms.ComboBox
    Friend WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents gbS5F5 As System.Windows.Forms.GroupBox
    Private WithEvents lstAlid As System.Windows.Forms.ListBox
    Friend WithEvents btnS5F5 As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Private WithEvents gbS5F3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnS5F3 As System.Windows.Forms.Button
    Friend WithEvents cbTarget As System.Windows.Forms.ComboBox
    Friend WithEvents label3 As System.Windows.Forms.Label
    Friend WithEvents gbS5F1 As System.Windows.Forms.GroupBox
    Private WithEvents txtS5F1Count As System.Windows.Forms.TextBox
    Friend WithEvents btnContS5F1 As System.Windows.Forms.Button
    Friend WithEvents btnNAlarm As System.Windows.Forms.Button
    Friend WithEvents timer1 As System.Windows.Forms.Timer
    Private WithEvents txtAltx As System.Windows.Forms.TextBox
    Private WithEvents txtAlcd As System.Windows.Forms.TextBox
    Friend WithEvents label8 As System.Windows.Forms.Label
    Friend WithEvents label6 As System.Windows.Forms.Label
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents cbAlFlag As System.Windows.Forms.ComboBox
    Friend WithEvents btnShowDgv As System.Windows.Forms.Button
    Private components As System.ComponentModel.IContainer
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso (components IsNot Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.btnCeOff = New System.Windows.Forms.Button()
        Me.btnCeOn = New System.Windows.Forms.Button()
        Me.btnAltx = New System.Windows.Forms.Button()
        Me.btnAlcd = New System.Windows.Forms.Button()
        Me.cbOnOff = New System.Windows.Forms.ComboBox()
        Me.btnGetEnabled = New System.Windows.Forms.Button()
        Me.btnSetEnable = New System.Windows.Forms.Button()
        Me.btnName = New System.Windows.Forms.Button()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.btnGetList = New System.Windows.Forms.Button()
        Me.cbId = New System.Windows.Forms.ComboBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.gbS5F5 = New System.Windows.Forms.GroupBox()
        Me.lstAlid = New System.Windows.Forms.ListBox()
        Me.btnS5F5 = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.gbS5F3 = New System.Windows.Forms.GroupBox()
        Me.btnS5F3 = New System.Windows.Forms.Button()
        Me.cbTarget = New System.Windows.Forms.ComboBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.gbS5F1 = New System.Windows.Forms.GroupBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.cbAlFlag = New System.Windows.Forms.ComboBox()
        Me.txtS5F1Count = New System.Windows.Forms.TextBox()
        Me.btnContS5F1 = New System.Windows.Forms.Button()
        Me.btnNAlarm = New System.Windows.Forms.Button()
        Me.timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.txtAltx = New System.Windows.Forms.TextBox()
        Me.txtAlcd = New System.Windows.Forms.TextBox()
        Me.label8 = New System.Windows.Forms.Label()
        Me.label6 = New System.Windows.Forms.Label()
        Me.btnShowDgv = New System.Windows.Forms.Button()
        Me.gbS5F5.SuspendLayout()
        Me.gbS5F3.SuspendLayout()
        Me.gbS5F1.SuspendLayout()
        Me.SuspendLayout()
        ' 
        ' btnCeOff
        ' 
        Me.btnCeOff.Location = New System.Drawing.Point(10, 326)
        Me.btnCeOff.Name = "btnCeOff"
        Me.btnCeOff.Size = New System.Drawing.Size(104, 23)
        Me.btnCeOff.TabIndex = 73
        Me.btnCeOff.Text = "OFF時CEID取得"
        ' 
        ' btnCeOn
        ' 
        Me.btnCeOn.Location = New System.Drawing.Point(10, 297)
        Me.btnCeOn.Name = "btnCeOn"
        Me.btnCeOn.Size = New System.Drawing.Size(104, 23)
        Me.btnCeOn.TabIndex = 72
        Me.btnCeOn.Text = "ON時CEID取得"
        ' 
        ' btnAltx
        ' 
        Me.btnAltx.Location = New System.Drawing.Point(189, 108)
        Me.btnAltx.Name = "btnAltx"
        Me.btnAltx.Size = New System.Drawing.Size(104, 23)
        Me.btnAltx.TabIndex = 71
        Me.btnAltx.Text = "ALTX 取得"
        ' 
        ' btnAlcd
        ' 
        Me.btnAlcd.Location = New System.Drawing.Point(10, 109)
        Me.btnAlcd.Name = "btnAlcd"
        Me.btnAlcd.Size = New System.Drawing.Size(104, 23)
        Me.btnAlcd.TabIndex = 70
        Me.btnAlcd.Text = "ALCD 取得"
        ' 
        ' cbOnOff
        ' 
        Me.cbOnOff.Items.AddRange(New Object() {"無効(0)", "有効(1)"})
        Me.cbOnOff.Location = New System.Drawing.Point(126, 241)
        Me.cbOnOff.Name = "cbOnOff"
        Me.cbOnOff.Size = New System.Drawing.Size(80, 20)
        Me.cbOnOff.TabIndex = 69
        Me.cbOnOff.Text = "無効(0)"
        ' 
        ' btnGetEnabled
        ' 
        Me.btnGetEnabled.Location = New System.Drawing.Point(10, 268)
        Me.btnGetEnabled.Name = "btnGetEnabled"
        Me.btnGetEnabled.Size = New System.Drawing.Size(104, 23)
        Me.btnGetEnabled.TabIndex = 68
        Me.btnGetEnabled.Text = "有効/無効取得"
        ' 
        ' btnSetEnable
        ' 
        Me.btnSetEnable.Location = New System.Drawing.Point(10, 239)
        Me.btnSetEnable.Name = "btnSetEnable"
        Me.btnSetEnable.Size = New System.Drawing.Size(104, 23)
        Me.btnSetEnable.TabIndex = 67
        Me.btnSetEnable.Text = "有効/無効設定"
        ' 
        ' btnName
        ' 
        Me.btnName.Location = New System.Drawing.Point(189, 83)
        Me.btnName.Name = "btnName"
        Me.btnName.Size = New System.Drawing.Size(104, 23)
        Me.btnName.TabIndex = 66
        Me.btnName.Text = "ｱﾗｰﾑ名取得"
        ' 
        ' btnQuit
        ' 
        Me.btnQuit.Location = New System.Drawing.Point(236, 497)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(57, 23)
        Me.btnQuit.TabIndex = 65
        Me.btnQuit.Text = "閉じる"
        ' 
        ' btnGetList
        ' 
        Me.btnGetList.Location = New System.Drawing.Point(10, 82)
        Me.btnGetList.Name = "btnGetList"
        Me.btnGetList.Size = New System.Drawing.Size(104, 23)
        Me.btnGetList.TabIndex = 64
        Me.btnGetList.Text = "IDﾘｽﾄ表示"
        ' 
        ' cbId
        ' 
        Me.cbId.Location = New System.Drawing.Point(63, 7)
        Me.cbId.Name = "cbId"
        Me.cbId.Size = New System.Drawing.Size(168, 20)
        Me.cbId.TabIndex = 63
        Me.cbId.Text = "comboBox1"
        ' 
        ' label1
        ' 
        Me.label1.Location = New System.Drawing.Point(4, 9)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(56, 16)
        Me.label1.TabIndex = 62
        Me.label1.Text = "ALID選択"
        ' 
        ' gbS5F5
        ' 
        Me.gbS5F5.Controls.Add(Me.lstAlid)
        Me.gbS5F5.Controls.Add(Me.btnS5F5)
        Me.gbS5F5.Controls.Add(Me.btnAdd)
        Me.gbS5F5.Controls.Add(Me.btnReset)
        Me.gbS5F5.Location = New System.Drawing.Point(10, 360)
        Me.gbS5F5.Name = "gbS5F5"
        Me.gbS5F5.Size = New System.Drawing.Size(283, 131)
        Me.gbS5F5.TabIndex = 83
        Me.gbS5F5.TabStop = False
        Me.gbS5F5.Text = "S5F5 Alarm List取得"
        ' 
        ' lstAlid
        ' 
        Me.lstAlid.FormattingEnabled = True
        Me.lstAlid.ItemHeight = 12
        Me.lstAlid.Location = New System.Drawing.Point(116, 23)
        Me.lstAlid.Name = "lstAlid"
        Me.lstAlid.Size = New System.Drawing.Size(158, 100)
        Me.lstAlid.TabIndex = 74
        ' 
        ' btnS5F5
        ' 
        Me.btnS5F5.Location = New System.Drawing.Point(6, 88)
        Me.btnS5F5.Name = "btnS5F5"
        Me.btnS5F5.Size = New System.Drawing.Size(104, 23)
        Me.btnS5F5.TabIndex = 73
        Me.btnS5F5.Text = "S5F5送信"
        ' 
        ' btnAdd
        ' 
        Me.btnAdd.Location = New System.Drawing.Point(6, 55)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(104, 23)
        Me.btnAdd.TabIndex = 72
        Me.btnAdd.Text = "要求ALID追加"
        ' 
        ' btnReset
        ' 
        Me.btnReset.Location = New System.Drawing.Point(6, 23)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(104, 23)
        Me.btnReset.TabIndex = 71
        Me.btnReset.Text = "要求ALIDﾘｾｯﾄ"
        ' 
        ' gbS5F3
        ' 
        Me.gbS5F3.Controls.Add(Me.btnS5F3)
        Me.gbS5F3.Controls.Add(Me.cbTarget)
        Me.gbS5F3.Controls.Add(Me.label3)
        Me.gbS5F3.Location = New System.Drawing.Point(126, 261)
        Me.gbS5F3.Name = "gbS5F3"
        Me.gbS5F3.Size = New System.Drawing.Size(167, 97)
        Me.gbS5F3.TabIndex = 84
        Me.gbS5F3.TabStop = False
        Me.gbS5F3.Text = "S5F3 有効/無効"
        ' 
        ' btnS5F3
        ' 
        Me.btnS5F3.Location = New System.Drawing.Point(22, 65)
        Me.btnS5F3.Name = "btnS5F3"
        Me.btnS5F3.Size = New System.Drawing.Size(104, 23)
        Me.btnS5F3.TabIndex = 85
        Me.btnS5F3.Text = "S5F3送信"
        ' 
        ' cbTarget
        ' 
        Me.cbTarget.Items.AddRange(New Object() {"個別ALID", "全ALID"})
        Me.cbTarget.Location = New System.Drawing.Point(22, 39)
        Me.cbTarget.Name = "cbTarget"
        Me.cbTarget.Size = New System.Drawing.Size(89, 20)
        Me.cbTarget.TabIndex = 84
        Me.cbTarget.Text = "comboBox1"
        ' 
        ' label3
        ' 
        Me.label3.Location = New System.Drawing.Point(15, 20)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(119, 20)
        Me.label3.TabIndex = 83
        Me.label3.Text = "対象ALID(個別/全部)"
        ' 
        ' gbS5F1
        ' 
        Me.gbS5F1.Controls.Add(Me.label2)
        Me.gbS5F1.Controls.Add(Me.cbAlFlag)
        Me.gbS5F1.Controls.Add(Me.txtS5F1Count)
        Me.gbS5F1.Controls.Add(Me.btnContS5F1)
        Me.gbS5F1.Controls.Add(Me.btnNAlarm)
        Me.gbS5F1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, 128)
        Me.gbS5F1.Location = New System.Drawing.Point(10, 171)
        Me.gbS5F1.Name = "gbS5F1"
        Me.gbS5F1.Size = New System.Drawing.Size(283, 64)
        Me.gbS5F1.TabIndex = 85
        Me.gbS5F1.TabStop = False
        Me.gbS5F1.Text = "ｱﾗｰﾑ通知"
        ' 
        ' label2
        ' 
        Me.label2.Location = New System.Drawing.Point(129, 19)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(64, 16)
        Me.label2.TabIndex = 21
        Me.label2.Text = "復旧/発生"
        ' 
        ' cbAlFlag
        ' 
        Me.cbAlFlag.Items.AddRange(New Object() {"復旧(0)", "発生(1)"})
        Me.cbAlFlag.Location = New System.Drawing.Point(196, 16)
        Me.cbAlFlag.Name = "cbAlFlag"
        Me.cbAlFlag.Size = New System.Drawing.Size(72, 20)
        Me.cbAlFlag.TabIndex = 20
        ' 
        ' txtS5F1Count
        ' 
        Me.txtS5F1Count.Location = New System.Drawing.Point(128, 40)
        Me.txtS5F1Count.Name = "txtS5F1Count"
        Me.txtS5F1Count.Size = New System.Drawing.Size(62, 19)
        Me.txtS5F1Count.TabIndex = 19
        Me.txtS5F1Count.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' btnContS5F1
        ' 
        Me.btnContS5F1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 128)
        Me.btnContS5F1.Location = New System.Drawing.Point(8, 38)
        Me.btnContS5F1.Name = "btnContS5F1"
        Me.btnContS5F1.Size = New System.Drawing.Size(114, 23)
        Me.btnContS5F1.TabIndex = 8
        Me.btnContS5F1.Text = "連続送信開始"
        ' 
        ' btnNAlarm
        ' 
        Me.btnNAlarm.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 128)
        Me.btnNAlarm.Location = New System.Drawing.Point(8, 14)
        Me.btnNAlarm.Name = "btnNAlarm"
        Me.btnNAlarm.Size = New System.Drawing.Size(114, 23)
        Me.btnNAlarm.TabIndex = 0
        Me.btnNAlarm.Text = "ｱﾗｰﾑ通知(S5F1)"
        ' 
        ' timer1
        ' 
        ' 
        ' txtAltx
        ' 
        Me.txtAltx.BackColor = System.Drawing.Color.Silver
        Me.txtAltx.Location = New System.Drawing.Point(46, 58)
        Me.txtAltx.Name = "txtAltx"
        Me.txtAltx.[ReadOnly] = True
        Me.txtAltx.Size = New System.Drawing.Size(257, 19)
        Me.txtAltx.TabIndex = 97
        Me.txtAltx.Text = "1234567890123456789012345678901234567890"
        ' 
        ' txtAlcd
        ' 
        Me.txtAlcd.BackColor = System.Drawing.Color.Silver
        Me.txtAlcd.Location = New System.Drawing.Point(46, 33)
        Me.txtAlcd.Name = "txtAlcd"
        Me.txtAlcd.[ReadOnly] = True
        Me.txtAlcd.Size = New System.Drawing.Size(49, 19)
        Me.txtAlcd.TabIndex = 96
        Me.txtAlcd.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ' 
        ' label8
        ' 
        Me.label8.Location = New System.Drawing.Point(3, 60)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(36, 14)
        Me.label8.TabIndex = 95
        Me.label8.Text = "ALTX"
        ' 
        ' label6
        ' 
        Me.label6.Location = New System.Drawing.Point(3, 35)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(45, 17)
        Me.label6.TabIndex = 94
        Me.label6.Text = "ＡＬＣD"
        ' 
        ' btnShowDgv
        ' 
        Me.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(192, 255, 192)
        Me.btnShowDgv.Location = New System.Drawing.Point(10, 137)
        Me.btnShowDgv.Name = "btnShowDgv"
        Me.btnShowDgv.Size = New System.Drawing.Size(104, 23)
        Me.btnShowDgv.TabIndex = 107
        Me.btnShowDgv.Text = "情報一覧表"
        Me.btnShowDgv.UseVisualStyleBackColor = False
        ' 
        ' formAL
        ' 
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(305, 521)
        Me.Controls.Add(Me.btnShowDgv)
        Me.Controls.Add(Me.txtAltx)
        Me.Controls.Add(Me.txtAlcd)
        Me.Controls.Add(Me.label8)
        Me.Controls.Add(Me.label6)
        Me.Controls.Add(Me.gbS5F1)
        Me.Controls.Add(Me.gbS5F3)
        Me.Controls.Add(Me.gbS5F5)
        Me.Controls.Add(Me.btnCeOff)
        Me.Controls.Add(Me.btnCeOn)
        Me.Controls.Add(Me.btnAltx)
        Me.Controls.Add(Me.btnAlcd)
        Me.Controls.Add(Me.cbOnOff)
        Me.Controls.Add(Me.btnGetEnabled)
        Me.Controls.Add(Me.btnSetEnable)
        Me.Controls.Add(Me.btnName)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnGetList)
        Me.Controls.Add(Me.cbId)
        Me.Controls.Add(Me.label1)
        Me.Name = "formAL"
        Me.Text = "formAL"
        Me.gbS5F5.ResumeLayout(False)
        Me.gbS5F3.ResumeLayout(False)
        Me.gbS5F1.ResumeLayout(False)
        Me.gbS5F1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    
End Class
