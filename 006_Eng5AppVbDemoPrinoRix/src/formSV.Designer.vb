<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formSV
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
        Me.cbSelMsg = New System.Windows.Forms.ComboBox()
        Me.cbInterval = New System.Windows.Forms.ComboBox()
        Me.txtCount = New System.Windows.Forms.TextBox()
        Me.btnCont = New System.Windows.Forms.Button()
        Me.btnS1F11 = New System.Windows.Forms.Button()
        Me.timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.label4 = New System.Windows.Forms.Label()
        Me.btnSetArrayPos = New System.Windows.Forms.Button()
        Me.btnGetArrayPos = New System.Windows.Forms.Button()
        Me.btnGetArray = New System.Windows.Forms.Button()
        Me.label5 = New System.Windows.Forms.Label()
        Me.label6 = New System.Windows.Forms.Label()
        Me.btnVidListSizeZero = New System.Windows.Forms.Button()
        Me.btnSetListOne = New System.Windows.Forms.Button()
        Me.btnSetListAll = New System.Windows.Forms.Button()
        Me.btnVidListSize = New System.Windows.Forms.Button()
        Me.txtListSize = New System.Windows.Forms.TextBox()
        Me.txtVidCount = New System.Windows.Forms.TextBox()
        Me.btnSetupEventEnabled = New System.Windows.Forms.Button()
        Me.btnChangeSizeZero = New System.Windows.Forms.Button()
        Me.btnChangeSize = New System.Windows.Forms.Button()
        Me.btnSetArrayVal = New System.Windows.Forms.Button()
        Me.btnGetArrayVal = New System.Windows.Forms.Button()
        Me.btnShowDgv = New System.Windows.Forms.Button()
        Me.label3 = New System.Windows.Forms.Label()
        Me.btnSetArray = New System.Windows.Forms.Button()
        Me.gbS1Fx = New System.Windows.Forms.GroupBox()
        Me.lstId = New System.Windows.Forms.ListBox()
        Me.btnS1f3 = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.label7 = New System.Windows.Forms.Label()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.btnGetAll = New System.Windows.Forms.Button()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.btnGetUnits = New System.Windows.Forms.Button()
        Me.btnCheckVal = New System.Windows.Forms.Button()
        Me.btnGetArraySize = New System.Windows.Forms.Button()
        Me.btnGetMax = New System.Windows.Forms.Button()
        Me.btnGetFormat = New System.Windows.Forms.Button()
        Me.btnGetMin = New System.Windows.Forms.Button()
        Me.btnGetName = New System.Windows.Forms.Button()
        Me.btnGetNominal = New System.Windows.Forms.Button()
        Me.btnGetVal = New System.Windows.Forms.Button()
        Me.btnSetVal = New System.Windows.Forms.Button()
        Me.txtVal = New System.Windows.Forms.TextBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.cbId = New System.Windows.Forms.ComboBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.btnGetList = New System.Windows.Forms.Button()
        Me.gbS1Fx.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbSelMsg
        '
        Me.cbSelMsg.Items.AddRange(New Object() {"S1F3", "S1F11"})
        Me.cbSelMsg.Location = New System.Drawing.Point(9, 208)
        Me.cbSelMsg.Name = "cbSelMsg"
        Me.cbSelMsg.Size = New System.Drawing.Size(73, 20)
        Me.cbSelMsg.TabIndex = 103
        Me.cbSelMsg.Text = "comboBox1"
        '
        'cbInterval
        '
        Me.cbInterval.Items.AddRange(New Object() {"10", "50", "100", "500", "1000", "2000", "3000", "4000", "5000"})
        Me.cbInterval.Location = New System.Drawing.Point(8, 235)
        Me.cbInterval.Name = "cbInterval"
        Me.cbInterval.Size = New System.Drawing.Size(73, 20)
        Me.cbInterval.TabIndex = 101
        Me.cbInterval.Text = "comboBox1"
        '
        'txtCount
        '
        Me.txtCount.Location = New System.Drawing.Point(87, 235)
        Me.txtCount.Name = "txtCount"
        Me.txtCount.Size = New System.Drawing.Size(48, 19)
        Me.txtCount.TabIndex = 84
        Me.txtCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnCont
        '
        Me.btnCont.Location = New System.Drawing.Point(8, 182)
        Me.btnCont.Name = "btnCont"
        Me.btnCont.Size = New System.Drawing.Size(104, 23)
        Me.btnCont.TabIndex = 100
        Me.btnCont.Text = "連続送信"
        '
        'btnS1F11
        '
        Me.btnS1F11.Location = New System.Drawing.Point(8, 150)
        Me.btnS1F11.Name = "btnS1F11"
        Me.btnS1F11.Size = New System.Drawing.Size(104, 23)
        Me.btnS1F11.TabIndex = 98
        Me.btnS1F11.Text = "S1F11送信"
        '
        'timer1
        '
        Me.timer1.Interval = 1000
        '
        'label4
        '
        Me.label4.Location = New System.Drawing.Point(177, 21)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(59, 14)
        Me.label4.TabIndex = 99
        Me.label4.Text = "IDﾘｽﾄ"
        '
        'btnSetArrayPos
        '
        Me.btnSetArrayPos.Location = New System.Drawing.Point(259, 142)
        Me.btnSetArrayPos.Name = "btnSetArrayPos"
        Me.btnSetArrayPos.Size = New System.Drawing.Size(104, 23)
        Me.btnSetArrayPos.TabIndex = 157
        Me.btnSetArrayPos.Text = "変数値設定 pos"
        '
        'btnGetArrayPos
        '
        Me.btnGetArrayPos.Location = New System.Drawing.Point(259, 171)
        Me.btnGetArrayPos.Name = "btnGetArrayPos"
        Me.btnGetArrayPos.Size = New System.Drawing.Size(104, 23)
        Me.btnGetArrayPos.TabIndex = 155
        Me.btnGetArrayPos.Text = "変数値取得 - pos"
        '
        'btnGetArray
        '
        Me.btnGetArray.Location = New System.Drawing.Point(259, 100)
        Me.btnGetArray.Name = "btnGetArray"
        Me.btnGetArray.Size = New System.Drawing.Size(104, 23)
        Me.btnGetArray.TabIndex = 154
        Me.btnGetArray.Text = "変数値取得 size"
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.label5.Location = New System.Drawing.Point(43, 329)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(46, 11)
        Me.label5.TabIndex = 153
        Me.label5.Text = "ﾘｽﾄｻｲｽﾞ"
        '
        'label6
        '
        Me.label6.AutoSize = True
        Me.label6.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.label6.Location = New System.Drawing.Point(166, 329)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(33, 11)
        Me.label6.TabIndex = 152
        Me.label6.Text = "VID数"
        '
        'btnVidListSizeZero
        '
        Me.btnVidListSizeZero.Location = New System.Drawing.Point(131, 365)
        Me.btnVidListSizeZero.Name = "btnVidListSizeZero"
        Me.btnVidListSizeZero.Size = New System.Drawing.Size(104, 23)
        Me.btnVidListSizeZero.TabIndex = 151
        Me.btnVidListSizeZero.Text = "Listｻｲｽﾞ 0"
        '
        'btnSetListOne
        '
        Me.btnSetListOne.Location = New System.Drawing.Point(11, 394)
        Me.btnSetListOne.Name = "btnSetListOne"
        Me.btnSetListOne.Size = New System.Drawing.Size(104, 23)
        Me.btnSetListOne.TabIndex = 150
        Me.btnSetListOne.Text = "List vid1個設定"
        '
        'btnSetListAll
        '
        Me.btnSetListAll.Location = New System.Drawing.Point(131, 394)
        Me.btnSetListAll.Name = "btnSetListAll"
        Me.btnSetListAll.Size = New System.Drawing.Size(104, 23)
        Me.btnSetListAll.TabIndex = 149
        Me.btnSetListAll.Text = "List 全vid設定"
        '
        'btnVidListSize
        '
        Me.btnVidListSize.Location = New System.Drawing.Point(11, 365)
        Me.btnVidListSize.Name = "btnVidListSize"
        Me.btnVidListSize.Size = New System.Drawing.Size(104, 23)
        Me.btnVidListSize.TabIndex = 148
        Me.btnVidListSize.Text = "Listｻｲｽﾞ変更"
        '
        'txtListSize
        '
        Me.txtListSize.Location = New System.Drawing.Point(45, 343)
        Me.txtListSize.Name = "txtListSize"
        Me.txtListSize.Size = New System.Drawing.Size(28, 19)
        Me.txtListSize.TabIndex = 147
        Me.txtListSize.Text = "8"
        Me.txtListSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtVidCount
        '
        Me.txtVidCount.Location = New System.Drawing.Point(168, 343)
        Me.txtVidCount.Name = "txtVidCount"
        Me.txtVidCount.Size = New System.Drawing.Size(28, 19)
        Me.txtVidCount.TabIndex = 146
        Me.txtVidCount.Text = "8"
        Me.txtVidCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnSetupEventEnabled
        '
        Me.btnSetupEventEnabled.Enabled = False
        Me.btnSetupEventEnabled.Location = New System.Drawing.Point(131, 423)
        Me.btnSetupEventEnabled.Name = "btnSetupEventEnabled"
        Me.btnSetupEventEnabled.Size = New System.Drawing.Size(104, 23)
        Me.btnSetupEventEnabled.TabIndex = 145
        Me.btnSetupEventEnabled.Text = "VList CE設定例"
        '
        'btnChangeSizeZero
        '
        Me.btnChangeSizeZero.Location = New System.Drawing.Point(142, 298)
        Me.btnChangeSizeZero.Name = "btnChangeSizeZero"
        Me.btnChangeSizeZero.Size = New System.Drawing.Size(104, 23)
        Me.btnChangeSizeZero.TabIndex = 144
        Me.btnChangeSizeZero.Text = "配列ｻｲｽﾞ=0"
        '
        'btnChangeSize
        '
        Me.btnChangeSize.Location = New System.Drawing.Point(10, 298)
        Me.btnChangeSize.Name = "btnChangeSize"
        Me.btnChangeSize.Size = New System.Drawing.Size(104, 23)
        Me.btnChangeSize.TabIndex = 143
        Me.btnChangeSize.Text = "配列ｻｲｽﾞ変更"
        '
        'btnSetArrayVal
        '
        Me.btnSetArrayVal.Location = New System.Drawing.Point(130, 269)
        Me.btnSetArrayVal.Name = "btnSetArrayVal"
        Me.btnSetArrayVal.Size = New System.Drawing.Size(104, 23)
        Me.btnSetArrayVal.TabIndex = 142
        Me.btnSetArrayVal.Text = "配列ﾃﾞｰﾀ設定"
        '
        'btnGetArrayVal
        '
        Me.btnGetArrayVal.Location = New System.Drawing.Point(10, 269)
        Me.btnGetArrayVal.Name = "btnGetArrayVal"
        Me.btnGetArrayVal.Size = New System.Drawing.Size(104, 23)
        Me.btnGetArrayVal.TabIndex = 141
        Me.btnGetArrayVal.Text = "配列ﾃﾞｰﾀ取得"
        '
        'btnShowDgv
        '
        Me.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnShowDgv.Location = New System.Drawing.Point(11, 423)
        Me.btnShowDgv.Name = "btnShowDgv"
        Me.btnShowDgv.Size = New System.Drawing.Size(104, 23)
        Me.btnShowDgv.TabIndex = 140
        Me.btnShowDgv.Text = "情報一覧表"
        Me.btnShowDgv.UseVisualStyleBackColor = False
        '
        'label3
        '
        Me.label3.Location = New System.Drawing.Point(19, 131)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(68, 16)
        Me.label3.TabIndex = 97
        Me.label3.Text = "一覧要求"
        '
        'btnSetArray
        '
        Me.btnSetArray.Location = New System.Drawing.Point(259, 71)
        Me.btnSetArray.Name = "btnSetArray"
        Me.btnSetArray.Size = New System.Drawing.Size(104, 23)
        Me.btnSetArray.TabIndex = 156
        Me.btnSetArray.Text = "変数値設定 size"
        '
        'gbS1Fx
        '
        Me.gbS1Fx.Controls.Add(Me.cbSelMsg)
        Me.gbS1Fx.Controls.Add(Me.cbInterval)
        Me.gbS1Fx.Controls.Add(Me.txtCount)
        Me.gbS1Fx.Controls.Add(Me.btnCont)
        Me.gbS1Fx.Controls.Add(Me.label4)
        Me.gbS1Fx.Controls.Add(Me.btnS1F11)
        Me.gbS1Fx.Controls.Add(Me.label3)
        Me.gbS1Fx.Controls.Add(Me.lstId)
        Me.gbS1Fx.Controls.Add(Me.btnS1f3)
        Me.gbS1Fx.Controls.Add(Me.btnAdd)
        Me.gbS1Fx.Controls.Add(Me.label7)
        Me.gbS1Fx.Controls.Add(Me.btnReset)
        Me.gbS1Fx.Location = New System.Drawing.Point(10, 452)
        Me.gbS1Fx.Name = "gbS1Fx"
        Me.gbS1Fx.Size = New System.Drawing.Size(255, 268)
        Me.gbS1Fx.TabIndex = 139
        Me.gbS1Fx.TabStop = False
        Me.gbS1Fx.Text = "SV S1F3, S1F11送信"
        '
        'lstId
        '
        Me.lstId.FormattingEnabled = True
        Me.lstId.ItemHeight = 12
        Me.lstId.Location = New System.Drawing.Point(121, 38)
        Me.lstId.Name = "lstId"
        Me.lstId.Size = New System.Drawing.Size(120, 184)
        Me.lstId.TabIndex = 96
        '
        'btnS1f3
        '
        Me.btnS1f3.Location = New System.Drawing.Point(8, 100)
        Me.btnS1f3.Name = "btnS1f3"
        Me.btnS1f3.Size = New System.Drawing.Size(104, 23)
        Me.btnS1f3.TabIndex = 93
        Me.btnS1f3.Text = "S1F3送信"
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(8, 48)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(104, 23)
        Me.btnAdd.TabIndex = 85
        Me.btnAdd.Text = "SVIDﾘｽﾄAdd"
        '
        'label7
        '
        Me.label7.Location = New System.Drawing.Point(21, 85)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(59, 18)
        Me.label7.TabIndex = 83
        Me.label7.Text = "SV要求"
        '
        'btnReset
        '
        Me.btnReset.Location = New System.Drawing.Point(8, 19)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(104, 23)
        Me.btnReset.TabIndex = 80
        Me.btnReset.Text = "SVIDﾘｽﾄReset"
        '
        'btnGetAll
        '
        Me.btnGetAll.Location = New System.Drawing.Point(131, 70)
        Me.btnGetAll.Name = "btnGetAll"
        Me.btnGetAll.Size = New System.Drawing.Size(104, 24)
        Me.btnGetAll.TabIndex = 138
        Me.btnGetAll.Text = "ID全情報取得"
        '
        'btnQuit
        '
        Me.btnQuit.Location = New System.Drawing.Point(205, 724)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(59, 23)
        Me.btnQuit.TabIndex = 137
        Me.btnQuit.Text = "閉じる"
        '
        'btnGetUnits
        '
        Me.btnGetUnits.Location = New System.Drawing.Point(131, 238)
        Me.btnGetUnits.Name = "btnGetUnits"
        Me.btnGetUnits.Size = New System.Drawing.Size(104, 23)
        Me.btnGetUnits.TabIndex = 136
        Me.btnGetUnits.Text = "物理単位名取得"
        '
        'btnCheckVal
        '
        Me.btnCheckVal.Location = New System.Drawing.Point(11, 238)
        Me.btnCheckVal.Name = "btnCheckVal"
        Me.btnCheckVal.Size = New System.Drawing.Size(104, 23)
        Me.btnCheckVal.TabIndex = 135
        Me.btnCheckVal.Text = "値の妥当性ﾁｪｯｸ"
        '
        'btnGetArraySize
        '
        Me.btnGetArraySize.Location = New System.Drawing.Point(131, 206)
        Me.btnGetArraySize.Name = "btnGetArraySize"
        Me.btnGetArraySize.Size = New System.Drawing.Size(104, 23)
        Me.btnGetArraySize.TabIndex = 134
        Me.btnGetArraySize.Text = "配列ｻｲｽﾞ取得"
        '
        'btnGetMax
        '
        Me.btnGetMax.Location = New System.Drawing.Point(11, 206)
        Me.btnGetMax.Name = "btnGetMax"
        Me.btnGetMax.Size = New System.Drawing.Size(104, 23)
        Me.btnGetMax.TabIndex = 133
        Me.btnGetMax.Text = "最大値取得"
        '
        'btnGetFormat
        '
        Me.btnGetFormat.Location = New System.Drawing.Point(131, 174)
        Me.btnGetFormat.Name = "btnGetFormat"
        Me.btnGetFormat.Size = New System.Drawing.Size(104, 23)
        Me.btnGetFormat.TabIndex = 132
        Me.btnGetFormat.Text = "ﾃﾞｰﾀﾌｫｰﾏｯﾄ取得"
        '
        'btnGetMin
        '
        Me.btnGetMin.Location = New System.Drawing.Point(11, 174)
        Me.btnGetMin.Name = "btnGetMin"
        Me.btnGetMin.Size = New System.Drawing.Size(104, 23)
        Me.btnGetMin.TabIndex = 131
        Me.btnGetMin.Text = "最小値取得"
        '
        'btnGetName
        '
        Me.btnGetName.Location = New System.Drawing.Point(131, 142)
        Me.btnGetName.Name = "btnGetName"
        Me.btnGetName.Size = New System.Drawing.Size(104, 23)
        Me.btnGetName.TabIndex = 130
        Me.btnGetName.Text = "変数名取得"
        '
        'btnGetNominal
        '
        Me.btnGetNominal.Location = New System.Drawing.Point(11, 142)
        Me.btnGetNominal.Name = "btnGetNominal"
        Me.btnGetNominal.Size = New System.Drawing.Size(104, 23)
        Me.btnGetNominal.TabIndex = 129
        Me.btnGetNominal.Text = "ﾃﾞﾌｫﾙﾄ値取得"
        '
        'btnGetVal
        '
        Me.btnGetVal.Location = New System.Drawing.Point(131, 110)
        Me.btnGetVal.Name = "btnGetVal"
        Me.btnGetVal.Size = New System.Drawing.Size(104, 23)
        Me.btnGetVal.TabIndex = 128
        Me.btnGetVal.Text = "変数値取得"
        '
        'btnSetVal
        '
        Me.btnSetVal.Location = New System.Drawing.Point(11, 110)
        Me.btnSetVal.Name = "btnSetVal"
        Me.btnSetVal.Size = New System.Drawing.Size(104, 23)
        Me.btnSetVal.TabIndex = 127
        Me.btnSetVal.Text = "変数値設定"
        '
        'txtVal
        '
        Me.txtVal.Location = New System.Drawing.Point(67, 38)
        Me.txtVal.Name = "txtVal"
        Me.txtVal.Size = New System.Drawing.Size(168, 19)
        Me.txtVal.TabIndex = 125
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(11, 38)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(48, 16)
        Me.label2.TabIndex = 124
        Me.label2.Text = "値入力"
        '
        'cbId
        '
        Me.cbId.Location = New System.Drawing.Point(67, 6)
        Me.cbId.Name = "cbId"
        Me.cbId.Size = New System.Drawing.Size(168, 20)
        Me.cbId.TabIndex = 123
        Me.cbId.Text = "comboBox1"
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(11, 6)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(56, 16)
        Me.label1.TabIndex = 122
        Me.label1.Text = "SVID選択"
        '
        'btnGetList
        '
        Me.btnGetList.Location = New System.Drawing.Point(11, 70)
        Me.btnGetList.Name = "btnGetList"
        Me.btnGetList.Size = New System.Drawing.Size(104, 23)
        Me.btnGetList.TabIndex = 126
        Me.btnGetList.Text = "IDﾘｽﾄ表示"
        '
        'formSV
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(366, 751)
        Me.Controls.Add(Me.btnSetArrayPos)
        Me.Controls.Add(Me.btnGetArrayPos)
        Me.Controls.Add(Me.btnGetArray)
        Me.Controls.Add(Me.label5)
        Me.Controls.Add(Me.label6)
        Me.Controls.Add(Me.btnVidListSizeZero)
        Me.Controls.Add(Me.btnSetListOne)
        Me.Controls.Add(Me.btnSetListAll)
        Me.Controls.Add(Me.btnVidListSize)
        Me.Controls.Add(Me.txtListSize)
        Me.Controls.Add(Me.txtVidCount)
        Me.Controls.Add(Me.btnSetupEventEnabled)
        Me.Controls.Add(Me.btnChangeSizeZero)
        Me.Controls.Add(Me.btnChangeSize)
        Me.Controls.Add(Me.btnSetArrayVal)
        Me.Controls.Add(Me.btnGetArrayVal)
        Me.Controls.Add(Me.btnShowDgv)
        Me.Controls.Add(Me.btnSetArray)
        Me.Controls.Add(Me.gbS1Fx)
        Me.Controls.Add(Me.btnGetAll)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnGetUnits)
        Me.Controls.Add(Me.btnCheckVal)
        Me.Controls.Add(Me.btnGetArraySize)
        Me.Controls.Add(Me.btnGetMax)
        Me.Controls.Add(Me.btnGetFormat)
        Me.Controls.Add(Me.btnGetMin)
        Me.Controls.Add(Me.btnGetName)
        Me.Controls.Add(Me.btnGetNominal)
        Me.Controls.Add(Me.btnGetVal)
        Me.Controls.Add(Me.btnSetVal)
        Me.Controls.Add(Me.txtVal)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.cbId)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.btnGetList)
        Me.Name = "formSV"
        Me.Text = "formSV"
        Me.gbS1Fx.ResumeLayout(False)
        Me.gbS1Fx.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbSelMsg As ComboBox
    Friend WithEvents cbInterval As ComboBox
    Friend WithEvents txtCount As TextBox
    Friend WithEvents btnCont As Button
    Friend WithEvents btnS1F11 As Button
    Friend WithEvents timer1 As Timer
    Friend WithEvents label4 As Label
    Friend WithEvents btnSetArrayPos As Button
    Friend WithEvents btnGetArrayPos As Button
    Friend WithEvents btnGetArray As Button
    Private WithEvents label5 As Label
    Private WithEvents label6 As Label
    Friend WithEvents btnVidListSizeZero As Button
    Friend WithEvents btnSetListOne As Button
    Friend WithEvents btnSetListAll As Button
    Friend WithEvents btnVidListSize As Button
    Private WithEvents txtListSize As TextBox
    Private WithEvents txtVidCount As TextBox
    Friend WithEvents btnSetupEventEnabled As Button
    Friend WithEvents btnChangeSizeZero As Button
    Friend WithEvents btnChangeSize As Button
    Friend WithEvents btnSetArrayVal As Button
    Friend WithEvents btnGetArrayVal As Button
    Friend WithEvents btnShowDgv As Button
    Friend WithEvents label3 As Label
    Friend WithEvents btnSetArray As Button
    Private WithEvents gbS1Fx As GroupBox
    Private WithEvents lstId As ListBox
    Friend WithEvents btnS1f3 As Button
    Friend WithEvents btnAdd As Button
    Friend WithEvents label7 As Label
    Friend WithEvents btnReset As Button
    Friend WithEvents btnGetAll As Button
    Friend WithEvents btnQuit As Button
    Friend WithEvents btnGetUnits As Button
    Friend WithEvents btnCheckVal As Button
    Friend WithEvents btnGetArraySize As Button
    Friend WithEvents btnGetMax As Button
    Friend WithEvents btnGetFormat As Button
    Friend WithEvents btnGetMin As Button
    Friend WithEvents btnGetName As Button
    Friend WithEvents btnGetNominal As Button
    Friend WithEvents btnGetVal As Button
    Friend WithEvents btnSetVal As Button
    Friend WithEvents txtVal As TextBox
    Friend WithEvents label2 As Label
    Friend WithEvents cbId As ComboBox
    Friend WithEvents label1 As Label
    Friend WithEvents btnGetList As Button
End Class
