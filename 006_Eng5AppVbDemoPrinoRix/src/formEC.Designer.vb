<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formEC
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
        Me.cbSelMsg = New System.Windows.Forms.ComboBox()
        Me.label5 = New System.Windows.Forms.Label()
        Me.txtListSize = New System.Windows.Forms.TextBox()
        Me.label6 = New System.Windows.Forms.Label()
        Me.txtVidCount = New System.Windows.Forms.TextBox()
        Me.btnVidListSizeZero = New System.Windows.Forms.Button()
        Me.btnSetListOne = New System.Windows.Forms.Button()
        Me.btnEnable = New System.Windows.Forms.Button()
        Me.btnDisable = New System.Windows.Forms.Button()
        Me.btnSetListAll = New System.Windows.Forms.Button()
        Me.timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btnVidListSize = New System.Windows.Forms.Button()
        Me.btnChangeSizeZero = New System.Windows.Forms.Button()
        Me.btnChangeSize = New System.Windows.Forms.Button()
        Me.txtCount = New System.Windows.Forms.TextBox()
        Me.btnSetArrayVal = New System.Windows.Forms.Button()
        Me.btnGetArrayVal = New System.Windows.Forms.Button()
        Me.btnShowDgv = New System.Windows.Forms.Button()
        Me.label4 = New System.Windows.Forms.Label()
        Me.gbS2Fx = New System.Windows.Forms.GroupBox()
        Me.btnS2F29 = New System.Windows.Forms.Button()
        Me.label3 = New System.Windows.Forms.Label()
        Me.lstId = New System.Windows.Forms.ListBox()
        Me.btnS2F15 = New System.Windows.Forms.Button()
        Me.btnS2F13 = New System.Windows.Forms.Button()
        Me.label10 = New System.Windows.Forms.Label()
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
        Me.btnGetList = New System.Windows.Forms.Button()
        Me.txtVal = New System.Windows.Forms.TextBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.cbId = New System.Windows.Forms.ComboBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.gbS2Fx.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbSelMsg
        '
        Me.cbSelMsg.Items.AddRange(New Object() {"S2F13", "S2F15", "S2F29"})
        Me.cbSelMsg.Location = New System.Drawing.Point(105, 262)
        Me.cbSelMsg.Name = "cbSelMsg"
        Me.cbSelMsg.Size = New System.Drawing.Size(95, 20)
        Me.cbSelMsg.TabIndex = 107
        Me.cbSelMsg.Text = "comboBox1"
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.label5.Location = New System.Drawing.Point(68, 326)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(46, 11)
        Me.label5.TabIndex = 146
        Me.label5.Text = "ﾘｽﾄｻｲｽﾞ"
        '
        'txtListSize
        '
        Me.txtListSize.Location = New System.Drawing.Point(71, 340)
        Me.txtListSize.Name = "txtListSize"
        Me.txtListSize.Size = New System.Drawing.Size(28, 19)
        Me.txtListSize.TabIndex = 145
        Me.txtListSize.Text = "8"
        Me.txtListSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'label6
        '
        Me.label6.AutoSize = True
        Me.label6.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.label6.Location = New System.Drawing.Point(127, 326)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(33, 11)
        Me.label6.TabIndex = 144
        Me.label6.Text = "VID数"
        '
        'txtVidCount
        '
        Me.txtVidCount.Location = New System.Drawing.Point(130, 340)
        Me.txtVidCount.Name = "txtVidCount"
        Me.txtVidCount.Size = New System.Drawing.Size(28, 19)
        Me.txtVidCount.TabIndex = 143
        Me.txtVidCount.Text = "8"
        Me.txtVidCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnVidListSizeZero
        '
        Me.btnVidListSizeZero.Location = New System.Drawing.Point(122, 365)
        Me.btnVidListSizeZero.Name = "btnVidListSizeZero"
        Me.btnVidListSizeZero.Size = New System.Drawing.Size(104, 23)
        Me.btnVidListSizeZero.TabIndex = 142
        Me.btnVidListSizeZero.Text = "Listｻｲｽﾞ 0"
        '
        'btnSetListOne
        '
        Me.btnSetListOne.Location = New System.Drawing.Point(2, 394)
        Me.btnSetListOne.Name = "btnSetListOne"
        Me.btnSetListOne.Size = New System.Drawing.Size(104, 23)
        Me.btnSetListOne.TabIndex = 141
        Me.btnSetListOne.Text = "List vid1個設定"
        '
        'btnEnable
        '
        Me.btnEnable.Location = New System.Drawing.Point(105, 233)
        Me.btnEnable.Name = "btnEnable"
        Me.btnEnable.Size = New System.Drawing.Size(95, 23)
        Me.btnEnable.TabIndex = 105
        Me.btnEnable.Text = "連続送信開始"
        '
        'btnDisable
        '
        Me.btnDisable.Location = New System.Drawing.Point(9, 233)
        Me.btnDisable.Name = "btnDisable"
        Me.btnDisable.Size = New System.Drawing.Size(90, 23)
        Me.btnDisable.TabIndex = 104
        Me.btnDisable.Text = "連続送信停止"
        '
        'btnSetListAll
        '
        Me.btnSetListAll.Location = New System.Drawing.Point(122, 394)
        Me.btnSetListAll.Name = "btnSetListAll"
        Me.btnSetListAll.Size = New System.Drawing.Size(104, 23)
        Me.btnSetListAll.TabIndex = 140
        Me.btnSetListAll.Text = "List 全vid設定"
        '
        'btnVidListSize
        '
        Me.btnVidListSize.Location = New System.Drawing.Point(2, 365)
        Me.btnVidListSize.Name = "btnVidListSize"
        Me.btnVidListSize.Size = New System.Drawing.Size(104, 23)
        Me.btnVidListSize.TabIndex = 139
        Me.btnVidListSize.Text = "Listｻｲｽﾞ変更"
        '
        'btnChangeSizeZero
        '
        Me.btnChangeSizeZero.Location = New System.Drawing.Point(122, 300)
        Me.btnChangeSizeZero.Name = "btnChangeSizeZero"
        Me.btnChangeSizeZero.Size = New System.Drawing.Size(104, 23)
        Me.btnChangeSizeZero.TabIndex = 138
        Me.btnChangeSizeZero.Text = "配列ｻｲｽﾞ=0"
        '
        'btnChangeSize
        '
        Me.btnChangeSize.Location = New System.Drawing.Point(2, 300)
        Me.btnChangeSize.Name = "btnChangeSize"
        Me.btnChangeSize.Size = New System.Drawing.Size(104, 23)
        Me.btnChangeSize.TabIndex = 137
        Me.btnChangeSize.Text = "配列ｻｲｽﾞ変更"
        '
        'txtCount
        '
        Me.txtCount.Location = New System.Drawing.Point(208, 234)
        Me.txtCount.Name = "txtCount"
        Me.txtCount.Size = New System.Drawing.Size(44, 19)
        Me.txtCount.TabIndex = 106
        Me.txtCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnSetArrayVal
        '
        Me.btnSetArrayVal.Location = New System.Drawing.Point(122, 271)
        Me.btnSetArrayVal.Name = "btnSetArrayVal"
        Me.btnSetArrayVal.Size = New System.Drawing.Size(104, 23)
        Me.btnSetArrayVal.TabIndex = 136
        Me.btnSetArrayVal.Text = "配列ﾃﾞｰﾀ設定"
        '
        'btnGetArrayVal
        '
        Me.btnGetArrayVal.Location = New System.Drawing.Point(10, 271)
        Me.btnGetArrayVal.Name = "btnGetArrayVal"
        Me.btnGetArrayVal.Size = New System.Drawing.Size(104, 23)
        Me.btnGetArrayVal.TabIndex = 135
        Me.btnGetArrayVal.Text = "配列ﾃﾞｰﾀ取得"
        '
        'btnShowDgv
        '
        Me.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnShowDgv.Location = New System.Drawing.Point(2, 427)
        Me.btnShowDgv.Name = "btnShowDgv"
        Me.btnShowDgv.Size = New System.Drawing.Size(104, 23)
        Me.btnShowDgv.TabIndex = 134
        Me.btnShowDgv.Text = "情報一覧表"
        Me.btnShowDgv.UseVisualStyleBackColor = False
        '
        'label4
        '
        Me.label4.Location = New System.Drawing.Point(177, 21)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(59, 14)
        Me.label4.TabIndex = 99
        Me.label4.Text = "IDﾘｽﾄ"
        '
        'gbS2Fx
        '
        Me.gbS2Fx.Controls.Add(Me.cbSelMsg)
        Me.gbS2Fx.Controls.Add(Me.txtCount)
        Me.gbS2Fx.Controls.Add(Me.btnEnable)
        Me.gbS2Fx.Controls.Add(Me.btnDisable)
        Me.gbS2Fx.Controls.Add(Me.label4)
        Me.gbS2Fx.Controls.Add(Me.btnS2F29)
        Me.gbS2Fx.Controls.Add(Me.label3)
        Me.gbS2Fx.Controls.Add(Me.lstId)
        Me.gbS2Fx.Controls.Add(Me.btnS2F15)
        Me.gbS2Fx.Controls.Add(Me.btnS2F13)
        Me.gbS2Fx.Controls.Add(Me.label10)
        Me.gbS2Fx.Controls.Add(Me.btnAdd)
        Me.gbS2Fx.Controls.Add(Me.label7)
        Me.gbS2Fx.Controls.Add(Me.btnReset)
        Me.gbS2Fx.Location = New System.Drawing.Point(2, 460)
        Me.gbS2Fx.Name = "gbS2Fx"
        Me.gbS2Fx.Size = New System.Drawing.Size(263, 288)
        Me.gbS2Fx.TabIndex = 133
        Me.gbS2Fx.TabStop = False
        Me.gbS2Fx.Text = "EC S2F13, S2F15, S2F29送信"
        '
        'btnS2F29
        '
        Me.btnS2F29.Location = New System.Drawing.Point(8, 196)
        Me.btnS2F29.Name = "btnS2F29"
        Me.btnS2F29.Size = New System.Drawing.Size(104, 23)
        Me.btnS2F29.TabIndex = 98
        Me.btnS2F29.Text = "S2F29送信"
        '
        'label3
        '
        Me.label3.Location = New System.Drawing.Point(21, 181)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(68, 19)
        Me.label3.TabIndex = 97
        Me.label3.Text = "一覧要求"
        '
        'lstId
        '
        Me.lstId.FormattingEnabled = True
        Me.lstId.ItemHeight = 12
        Me.lstId.Location = New System.Drawing.Point(132, 38)
        Me.lstId.Name = "lstId"
        Me.lstId.Size = New System.Drawing.Size(120, 184)
        Me.lstId.TabIndex = 96
        '
        'btnS2F15
        '
        Me.btnS2F15.Location = New System.Drawing.Point(8, 145)
        Me.btnS2F15.Name = "btnS2F15"
        Me.btnS2F15.Size = New System.Drawing.Size(104, 23)
        Me.btnS2F15.TabIndex = 94
        Me.btnS2F15.Text = "S2F15送信"
        '
        'btnS2F13
        '
        Me.btnS2F13.Location = New System.Drawing.Point(8, 96)
        Me.btnS2F13.Name = "btnS2F13"
        Me.btnS2F13.Size = New System.Drawing.Size(104, 23)
        Me.btnS2F13.TabIndex = 93
        Me.btnS2F13.Text = "S2F13送信"
        '
        'label10
        '
        Me.label10.Location = New System.Drawing.Point(21, 130)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(68, 19)
        Me.label10.TabIndex = 88
        Me.label10.Text = "EC送信"
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(8, 48)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(104, 23)
        Me.btnAdd.TabIndex = 85
        Me.btnAdd.Text = "ECIDﾘｽﾄAdd"
        '
        'label7
        '
        Me.label7.Location = New System.Drawing.Point(21, 81)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(59, 18)
        Me.label7.TabIndex = 83
        Me.label7.Text = "EC要求"
        '
        'btnReset
        '
        Me.btnReset.Location = New System.Drawing.Point(8, 19)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(104, 23)
        Me.btnReset.TabIndex = 80
        Me.btnReset.Text = "ECIDﾘｽﾄReset"
        '
        'btnGetAll
        '
        Me.btnGetAll.Location = New System.Drawing.Point(122, 69)
        Me.btnGetAll.Name = "btnGetAll"
        Me.btnGetAll.Size = New System.Drawing.Size(104, 24)
        Me.btnGetAll.TabIndex = 132
        Me.btnGetAll.Text = "ID全情報取得"
        '
        'btnQuit
        '
        Me.btnQuit.Location = New System.Drawing.Point(202, 754)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(52, 23)
        Me.btnQuit.TabIndex = 131
        Me.btnQuit.Text = "閉じる"
        '
        'btnGetUnits
        '
        Me.btnGetUnits.Location = New System.Drawing.Point(122, 239)
        Me.btnGetUnits.Name = "btnGetUnits"
        Me.btnGetUnits.Size = New System.Drawing.Size(104, 23)
        Me.btnGetUnits.TabIndex = 130
        Me.btnGetUnits.Text = "物理単位名取得"
        '
        'btnCheckVal
        '
        Me.btnCheckVal.Location = New System.Drawing.Point(2, 237)
        Me.btnCheckVal.Name = "btnCheckVal"
        Me.btnCheckVal.Size = New System.Drawing.Size(104, 23)
        Me.btnCheckVal.TabIndex = 129
        Me.btnCheckVal.Text = "値の妥当性ﾁｪｯｸ"
        '
        'btnGetArraySize
        '
        Me.btnGetArraySize.Location = New System.Drawing.Point(122, 205)
        Me.btnGetArraySize.Name = "btnGetArraySize"
        Me.btnGetArraySize.Size = New System.Drawing.Size(104, 23)
        Me.btnGetArraySize.TabIndex = 128
        Me.btnGetArraySize.Text = "配列ｻｲｽﾞ取得"
        '
        'btnGetMax
        '
        Me.btnGetMax.Location = New System.Drawing.Point(2, 205)
        Me.btnGetMax.Name = "btnGetMax"
        Me.btnGetMax.Size = New System.Drawing.Size(104, 23)
        Me.btnGetMax.TabIndex = 127
        Me.btnGetMax.Text = "最大値取得"
        '
        'btnGetFormat
        '
        Me.btnGetFormat.Location = New System.Drawing.Point(122, 173)
        Me.btnGetFormat.Name = "btnGetFormat"
        Me.btnGetFormat.Size = New System.Drawing.Size(104, 23)
        Me.btnGetFormat.TabIndex = 126
        Me.btnGetFormat.Text = "ﾃﾞｰﾀﾌｫｰﾏｯﾄ取得"
        '
        'btnGetMin
        '
        Me.btnGetMin.Location = New System.Drawing.Point(2, 173)
        Me.btnGetMin.Name = "btnGetMin"
        Me.btnGetMin.Size = New System.Drawing.Size(104, 23)
        Me.btnGetMin.TabIndex = 125
        Me.btnGetMin.Text = "最小値取得"
        '
        'btnGetName
        '
        Me.btnGetName.Location = New System.Drawing.Point(122, 141)
        Me.btnGetName.Name = "btnGetName"
        Me.btnGetName.Size = New System.Drawing.Size(104, 23)
        Me.btnGetName.TabIndex = 124
        Me.btnGetName.Text = "変数名取得"
        '
        'btnGetNominal
        '
        Me.btnGetNominal.Location = New System.Drawing.Point(2, 141)
        Me.btnGetNominal.Name = "btnGetNominal"
        Me.btnGetNominal.Size = New System.Drawing.Size(104, 23)
        Me.btnGetNominal.TabIndex = 123
        Me.btnGetNominal.Text = "ﾃﾞﾌｫﾙﾄ値取得"
        '
        'btnGetVal
        '
        Me.btnGetVal.Location = New System.Drawing.Point(122, 109)
        Me.btnGetVal.Name = "btnGetVal"
        Me.btnGetVal.Size = New System.Drawing.Size(104, 23)
        Me.btnGetVal.TabIndex = 122
        Me.btnGetVal.Text = "変数値取得"
        '
        'btnSetVal
        '
        Me.btnSetVal.Location = New System.Drawing.Point(2, 109)
        Me.btnSetVal.Name = "btnSetVal"
        Me.btnSetVal.Size = New System.Drawing.Size(104, 23)
        Me.btnSetVal.TabIndex = 121
        Me.btnSetVal.Text = "変数値設定"
        '
        'btnGetList
        '
        Me.btnGetList.Location = New System.Drawing.Point(2, 69)
        Me.btnGetList.Name = "btnGetList"
        Me.btnGetList.Size = New System.Drawing.Size(104, 23)
        Me.btnGetList.TabIndex = 120
        Me.btnGetList.Text = "IDﾘｽﾄ表示"
        '
        'txtVal
        '
        Me.txtVal.Location = New System.Drawing.Point(58, 37)
        Me.txtVal.Name = "txtVal"
        Me.txtVal.Size = New System.Drawing.Size(168, 19)
        Me.txtVal.TabIndex = 119
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(2, 37)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(48, 16)
        Me.label2.TabIndex = 118
        Me.label2.Text = "値入力"
        '
        'cbId
        '
        Me.cbId.Location = New System.Drawing.Point(58, 5)
        Me.cbId.Name = "cbId"
        Me.cbId.Size = New System.Drawing.Size(168, 20)
        Me.cbId.TabIndex = 117
        Me.cbId.Text = "comboBox1"
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(2, 5)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(56, 16)
        Me.label1.TabIndex = 116
        Me.label1.Text = "ECID選択"
        '
        'formEC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(258, 780)
        Me.Controls.Add(Me.label5)
        Me.Controls.Add(Me.txtListSize)
        Me.Controls.Add(Me.label6)
        Me.Controls.Add(Me.txtVidCount)
        Me.Controls.Add(Me.btnVidListSizeZero)
        Me.Controls.Add(Me.btnSetListOne)
        Me.Controls.Add(Me.btnSetListAll)
        Me.Controls.Add(Me.btnVidListSize)
        Me.Controls.Add(Me.btnChangeSizeZero)
        Me.Controls.Add(Me.btnChangeSize)
        Me.Controls.Add(Me.btnSetArrayVal)
        Me.Controls.Add(Me.btnGetArrayVal)
        Me.Controls.Add(Me.btnShowDgv)
        Me.Controls.Add(Me.gbS2Fx)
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
        Me.Controls.Add(Me.btnGetList)
        Me.Controls.Add(Me.txtVal)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.cbId)
        Me.Controls.Add(Me.label1)
        Me.Name = "formEC"
        Me.Text = "formEC"
        Me.gbS2Fx.ResumeLayout(False)
        Me.gbS2Fx.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbSelMsg As System.Windows.Forms.ComboBox
    Private WithEvents label5 As System.Windows.Forms.Label
    Private WithEvents txtListSize As System.Windows.Forms.TextBox
    Private WithEvents label6 As System.Windows.Forms.Label
    Private WithEvents txtVidCount As System.Windows.Forms.TextBox
    Friend WithEvents btnVidListSizeZero As System.Windows.Forms.Button
    Friend WithEvents btnSetListOne As System.Windows.Forms.Button
    Friend WithEvents btnEnable As System.Windows.Forms.Button
    Friend WithEvents btnDisable As System.Windows.Forms.Button
    Friend WithEvents btnSetListAll As System.Windows.Forms.Button
    Private WithEvents timer1 As System.Windows.Forms.Timer
    Friend WithEvents btnVidListSize As System.Windows.Forms.Button
    Friend WithEvents btnChangeSizeZero As System.Windows.Forms.Button
    Friend WithEvents btnChangeSize As System.Windows.Forms.Button
    Friend WithEvents txtCount As System.Windows.Forms.TextBox
    Friend WithEvents btnSetArrayVal As System.Windows.Forms.Button
    Friend WithEvents btnGetArrayVal As System.Windows.Forms.Button
    Friend WithEvents btnShowDgv As System.Windows.Forms.Button
    Friend WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents gbS2Fx As System.Windows.Forms.GroupBox
    Friend WithEvents btnS2F29 As System.Windows.Forms.Button
    Friend WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents lstId As System.Windows.Forms.ListBox
    Friend WithEvents btnS2F15 As System.Windows.Forms.Button
    Friend WithEvents btnS2F13 As System.Windows.Forms.Button
    Friend WithEvents label10 As System.Windows.Forms.Label
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents label7 As System.Windows.Forms.Label
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents btnGetAll As System.Windows.Forms.Button
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents btnGetUnits As System.Windows.Forms.Button
    Friend WithEvents btnCheckVal As System.Windows.Forms.Button
    Friend WithEvents btnGetArraySize As System.Windows.Forms.Button
    Friend WithEvents btnGetMax As System.Windows.Forms.Button
    Friend WithEvents btnGetFormat As System.Windows.Forms.Button
    Friend WithEvents btnGetMin As System.Windows.Forms.Button
    Friend WithEvents btnGetName As System.Windows.Forms.Button
    Friend WithEvents btnGetNominal As System.Windows.Forms.Button
    Friend WithEvents btnGetVal As System.Windows.Forms.Button
    Friend WithEvents btnSetVal As System.Windows.Forms.Button
    Friend WithEvents btnGetList As System.Windows.Forms.Button
    Friend WithEvents txtVal As System.Windows.Forms.TextBox
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents cbId As System.Windows.Forms.ComboBox
    Friend WithEvents label1 As System.Windows.Forms.Label
End Class
