Imports CYVADOR

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formSUBST
    Inherits System.Windows.Forms.Form

    'Form は dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
        Me.cbDest = New System.Windows.Forms.ComboBox()
        Me.cbSource = New System.Windows.Forms.ComboBox()
        Me.cbSubstLoc = New System.Windows.Forms.ComboBox()
        Me.cbUsage = New System.Windows.Forms.ComboBox()
        Me.cbType = New System.Windows.Forms.ComboBox()
        Me.cbLocState = New System.Windows.Forms.ComboBox()
        Me.cbProcState = New System.Windows.Forms.ComboBox()
        Me.cbMaterialStatus = New System.Windows.Forms.ComboBox()
        Me.txtBatchLocID = New System.Windows.Forms.TextBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.label4 = New System.Windows.Forms.Label()
        Me.btnAddLocHist = New System.Windows.Forms.Button()
        Me.cbIdStatus = New System.Windows.Forms.ComboBox()
        Me.cbStatus = New System.Windows.Forms.ComboBox()
        Me.label10 = New System.Windows.Forms.Label()
        Me.txtPosInBatch = New System.Windows.Forms.TextBox()
        Me.txtLotId = New System.Windows.Forms.TextBox()
        Me.label5 = New System.Windows.Forms.Label()
        Me.cbHLocId = New System.Windows.Forms.ComboBox()
        Me.txtTimeOut = New System.Windows.Forms.TextBox()
        Me.label17 = New System.Windows.Forms.Label()
        Me.txtTimeIn = New System.Windows.Forms.TextBox()
        Me.label18 = New System.Windows.Forms.Label()
        Me.label19 = New System.Windows.Forms.Label()
        Me.btnUpdateOut = New System.Windows.Forms.Button()
        Me.btnUpdateIn = New System.Windows.Forms.Button()
        Me.btnGetHistCount = New System.Windows.Forms.Button()
        Me.btnGetLocHist = New System.Windows.Forms.Button()
        Me.btnResetLocHist = New System.Windows.Forms.Button()
        Me.groupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnSetUsage = New System.Windows.Forms.Button()
        Me.btnGetType = New System.Windows.Forms.Button()
        Me.btnSetType = New System.Windows.Forms.Button()
        Me.btnSetLocStat = New System.Windows.Forms.Button()
        Me.btnGetProcState = New System.Windows.Forms.Button()
        Me.btnGetLotId = New System.Windows.Forms.Button()
        Me.label16 = New System.Windows.Forms.Label()
        Me.btnSetProcState = New System.Windows.Forms.Button()
        Me.btnSetLocId = New System.Windows.Forms.Button()
        Me.label14 = New System.Windows.Forms.Label()
        Me.btnGetAcqID = New System.Windows.Forms.Button()
        Me.label15 = New System.Windows.Forms.Label()
        Me.btnGetLocId = New System.Windows.Forms.Button()
        Me.btnSetLotId = New System.Windows.Forms.Button()
        Me.btnGetLocStat = New System.Windows.Forms.Button()
        Me.btnGetMateStat = New System.Windows.Forms.Button()
        Me.btnAlloc = New System.Windows.Forms.Button()
        Me.cbId = New System.Windows.Forms.ComboBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.label11 = New System.Windows.Forms.Label()
        Me.label12 = New System.Windows.Forms.Label()
        Me.label13 = New System.Windows.Forms.Label()
        Me.btnGetBatchLoc = New System.Windows.Forms.Button()
        Me.btnGetList = New System.Windows.Forms.Button()
        Me.label7 = New System.Windows.Forms.Label()
        Me.btnSetMateStat = New System.Windows.Forms.Button()
        Me.btnSetAcqID = New System.Windows.Forms.Button()
        Me.btnGetState = New System.Windows.Forms.Button()
        Me.btnGetInfo = New System.Windows.Forms.Button()
        Me.label9 = New System.Windows.Forms.Label()
        Me.label6 = New System.Windows.Forms.Label()
        Me.btnSetState = New System.Windows.Forms.Button()
        Me.btnSetInfo = New System.Windows.Forms.Button()
        Me.txtAcqID = New System.Windows.Forms.TextBox()
        Me.btnDelIno = New System.Windows.Forms.Button()
        Me.btnGetIdStatus = New System.Windows.Forms.Button()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.btnGetUsage = New System.Windows.Forms.Button()
        Me.btnSetPosInBat = New System.Windows.Forms.Button()
        Me.btnGetDest = New System.Windows.Forms.Button()
        Me.btnSetIdStatus = New System.Windows.Forms.Button()
        Me.btnGetPosInBat = New System.Windows.Forms.Button()
        Me.btnSetDest = New System.Windows.Forms.Button()
        Me.btnGetSource = New System.Windows.Forms.Button()
        Me.btnSetSource = New System.Windows.Forms.Button()
        Me.btnSetBatchLoc = New System.Windows.Forms.Button()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.label8 = New System.Windows.Forms.Label()
        Me.groupBox3.SuspendLayout()
        Me.groupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbDest
        '
        Me.cbDest.Location = New System.Drawing.Point(72, 112)
        Me.cbDest.Name = "cbDest"
        Me.cbDest.Size = New System.Drawing.Size(80, 20)
        Me.cbDest.TabIndex = 128
        Me.cbDest.Text = "comboBox1"
        '
        'cbSource
        '
        Me.cbSource.Location = New System.Drawing.Point(72, 87)
        Me.cbSource.Name = "cbSource"
        Me.cbSource.Size = New System.Drawing.Size(80, 20)
        Me.cbSource.TabIndex = 127
        Me.cbSource.Text = "comboBox1"
        '
        'cbSubstLoc
        '
        Me.cbSubstLoc.Location = New System.Drawing.Point(72, 62)
        Me.cbSubstLoc.Name = "cbSubstLoc"
        Me.cbSubstLoc.Size = New System.Drawing.Size(80, 20)
        Me.cbSubstLoc.TabIndex = 126
        Me.cbSubstLoc.Text = "comboBox1"
        '
        'cbUsage
        '
        Me.cbUsage.Location = New System.Drawing.Point(216, 160)
        Me.cbUsage.Name = "cbUsage"
        Me.cbUsage.Size = New System.Drawing.Size(88, 20)
        Me.cbUsage.TabIndex = 125
        Me.cbUsage.Text = "comboBox7"
        '
        'cbType
        '
        Me.cbType.Location = New System.Drawing.Point(216, 136)
        Me.cbType.Name = "cbType"
        Me.cbType.Size = New System.Drawing.Size(88, 20)
        Me.cbType.TabIndex = 124
        Me.cbType.Text = "comboBox5"
        '
        'cbLocState
        '
        Me.cbLocState.Location = New System.Drawing.Point(216, 112)
        Me.cbLocState.Name = "cbLocState"
        Me.cbLocState.Size = New System.Drawing.Size(88, 20)
        Me.cbLocState.TabIndex = 123
        Me.cbLocState.Text = "comboBox6"
        '
        'cbProcState
        '
        Me.cbProcState.Location = New System.Drawing.Point(216, 88)
        Me.cbProcState.Name = "cbProcState"
        Me.cbProcState.Size = New System.Drawing.Size(88, 20)
        Me.cbProcState.TabIndex = 122
        Me.cbProcState.Text = "comboBox3"
        '
        'cbMaterialStatus
        '
        Me.cbMaterialStatus.Location = New System.Drawing.Point(216, 64)
        Me.cbMaterialStatus.Name = "cbMaterialStatus"
        Me.cbMaterialStatus.Size = New System.Drawing.Size(88, 20)
        Me.cbMaterialStatus.TabIndex = 121
        Me.cbMaterialStatus.Text = "comboBox4"
        '
        'txtBatchLocID
        '
        Me.txtBatchLocID.Location = New System.Drawing.Point(72, 136)
        Me.txtBatchLocID.Name = "txtBatchLocID"
        Me.txtBatchLocID.Size = New System.Drawing.Size(80, 19)
        Me.txtBatchLocID.TabIndex = 100
        Me.txtBatchLocID.Text = "BLOC-01"
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(8, 88)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(64, 16)
        Me.label2.TabIndex = 97
        Me.label2.Text = "Source"
        '
        'label4
        '
        Me.label4.Location = New System.Drawing.Point(8, 64)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(64, 16)
        Me.label4.TabIndex = 95
        Me.label4.Text = "SubstLocID"
        '
        'btnAddLocHist
        '
        Me.btnAddLocHist.BackColor = System.Drawing.SystemColors.Control
        Me.btnAddLocHist.Location = New System.Drawing.Point(341, 375)
        Me.btnAddLocHist.Name = "btnAddLocHist"
        Me.btnAddLocHist.Size = New System.Drawing.Size(88, 23)
        Me.btnAddLocHist.TabIndex = 430
        Me.btnAddLocHist.Text = "LocHist追加"
        Me.btnAddLocHist.UseVisualStyleBackColor = False
        '
        'cbIdStatus
        '
        Me.cbIdStatus.Location = New System.Drawing.Point(216, 40)
        Me.cbIdStatus.Name = "cbIdStatus"
        Me.cbIdStatus.Size = New System.Drawing.Size(88, 20)
        Me.cbIdStatus.TabIndex = 120
        Me.cbIdStatus.Text = "comboBox2"
        '
        'cbStatus
        '
        Me.cbStatus.Location = New System.Drawing.Point(216, 16)
        Me.cbStatus.Name = "cbStatus"
        Me.cbStatus.Size = New System.Drawing.Size(88, 20)
        Me.cbStatus.TabIndex = 119
        Me.cbStatus.Text = "comboBox1"
        '
        'label10
        '
        Me.label10.Location = New System.Drawing.Point(160, 160)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(64, 16)
        Me.label10.TabIndex = 118
        Me.label10.Text = "Usage"
        '
        'txtPosInBatch
        '
        Me.txtPosInBatch.Location = New System.Drawing.Point(72, 160)
        Me.txtPosInBatch.Name = "txtPosInBatch"
        Me.txtPosInBatch.Size = New System.Drawing.Size(80, 19)
        Me.txtPosInBatch.TabIndex = 101
        Me.txtPosInBatch.Text = "POS-001"
        '
        'txtLotId
        '
        Me.txtLotId.Location = New System.Drawing.Point(72, 40)
        Me.txtLotId.Name = "txtLotId"
        Me.txtLotId.Size = New System.Drawing.Size(80, 19)
        Me.txtLotId.TabIndex = 94
        Me.txtLotId.Text = "LOT-111"
        '
        'label5
        '
        Me.label5.Location = New System.Drawing.Point(8, 16)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(64, 16)
        Me.label5.TabIndex = 91
        Me.label5.Text = "AcquiredID"
        '
        'cbHLocId
        '
        Me.cbHLocId.Location = New System.Drawing.Point(56, 13)
        Me.cbHLocId.Name = "cbHLocId"
        Me.cbHLocId.Size = New System.Drawing.Size(120, 20)
        Me.cbHLocId.TabIndex = 120
        Me.cbHLocId.Text = "comboBox1"
        '
        'txtTimeOut
        '
        Me.txtTimeOut.Location = New System.Drawing.Point(56, 64)
        Me.txtTimeOut.Name = "txtTimeOut"
        Me.txtTimeOut.Size = New System.Drawing.Size(120, 19)
        Me.txtTimeOut.TabIndex = 102
        Me.txtTimeOut.Text = "TEXT2"
        '
        'label17
        '
        Me.label17.Location = New System.Drawing.Point(8, 64)
        Me.label17.Name = "label17"
        Me.label17.Size = New System.Drawing.Size(64, 16)
        Me.label17.TabIndex = 101
        Me.label17.Text = "TimeOut"
        '
        'txtTimeIn
        '
        Me.txtTimeIn.Location = New System.Drawing.Point(56, 40)
        Me.txtTimeIn.Name = "txtTimeIn"
        Me.txtTimeIn.Size = New System.Drawing.Size(120, 19)
        Me.txtTimeIn.TabIndex = 100
        Me.txtTimeIn.Text = "TEXT2"
        '
        'label18
        '
        Me.label18.Location = New System.Drawing.Point(8, 40)
        Me.label18.Name = "label18"
        Me.label18.Size = New System.Drawing.Size(64, 16)
        Me.label18.TabIndex = 99
        Me.label18.Text = "TimeIn"
        '
        'label19
        '
        Me.label19.Location = New System.Drawing.Point(8, 16)
        Me.label19.Name = "label19"
        Me.label19.Size = New System.Drawing.Size(64, 16)
        Me.label19.TabIndex = 97
        Me.label19.Text = "locID"
        '
        'btnUpdateOut
        '
        Me.btnUpdateOut.BackColor = System.Drawing.SystemColors.Control
        Me.btnUpdateOut.Location = New System.Drawing.Point(341, 346)
        Me.btnUpdateOut.Name = "btnUpdateOut"
        Me.btnUpdateOut.Size = New System.Drawing.Size(88, 23)
        Me.btnUpdateOut.TabIndex = 434
        Me.btnUpdateOut.Text = "TimeOut更新"
        Me.btnUpdateOut.UseVisualStyleBackColor = False
        '
        'btnUpdateIn
        '
        Me.btnUpdateIn.BackColor = System.Drawing.SystemColors.Control
        Me.btnUpdateIn.Location = New System.Drawing.Point(250, 346)
        Me.btnUpdateIn.Name = "btnUpdateIn"
        Me.btnUpdateIn.Size = New System.Drawing.Size(88, 23)
        Me.btnUpdateIn.TabIndex = 433
        Me.btnUpdateIn.Text = "TimeIn更新"
        Me.btnUpdateIn.UseVisualStyleBackColor = False
        '
        'btnGetHistCount
        '
        Me.btnGetHistCount.BackColor = System.Drawing.SystemColors.Control
        Me.btnGetHistCount.Location = New System.Drawing.Point(341, 434)
        Me.btnGetHistCount.Name = "btnGetHistCount"
        Me.btnGetHistCount.Size = New System.Drawing.Size(88, 23)
        Me.btnGetHistCount.TabIndex = 432
        Me.btnGetHistCount.Text = "HistCount取得"
        Me.btnGetHistCount.UseVisualStyleBackColor = False
        '
        'btnGetLocHist
        '
        Me.btnGetLocHist.BackColor = System.Drawing.SystemColors.Control
        Me.btnGetLocHist.Location = New System.Drawing.Point(341, 405)
        Me.btnGetLocHist.Name = "btnGetLocHist"
        Me.btnGetLocHist.Size = New System.Drawing.Size(88, 23)
        Me.btnGetLocHist.TabIndex = 431
        Me.btnGetLocHist.Text = "LocHist取得"
        Me.btnGetLocHist.UseVisualStyleBackColor = False
        '
        'btnResetLocHist
        '
        Me.btnResetLocHist.BackColor = System.Drawing.SystemColors.Control
        Me.btnResetLocHist.Location = New System.Drawing.Point(250, 375)
        Me.btnResetLocHist.Name = "btnResetLocHist"
        Me.btnResetLocHist.Size = New System.Drawing.Size(88, 23)
        Me.btnResetLocHist.TabIndex = 429
        Me.btnResetLocHist.Text = "LocHistﾘｾｯﾄ"
        Me.btnResetLocHist.UseVisualStyleBackColor = False
        '
        'groupBox3
        '
        Me.groupBox3.BackColor = System.Drawing.SystemColors.Control
        Me.groupBox3.Controls.Add(Me.cbHLocId)
        Me.groupBox3.Controls.Add(Me.txtTimeOut)
        Me.groupBox3.Controls.Add(Me.label17)
        Me.groupBox3.Controls.Add(Me.txtTimeIn)
        Me.groupBox3.Controls.Add(Me.label18)
        Me.groupBox3.Controls.Add(Me.label19)
        Me.groupBox3.Location = New System.Drawing.Point(249, 252)
        Me.groupBox3.Name = "groupBox3"
        Me.groupBox3.Size = New System.Drawing.Size(180, 88)
        Me.groupBox3.TabIndex = 428
        Me.groupBox3.TabStop = False
        Me.groupBox3.Text = "Loc History"
        '
        'btnSetUsage
        '
        Me.btnSetUsage.Location = New System.Drawing.Point(131, 644)
        Me.btnSetUsage.Name = "btnSetUsage"
        Me.btnSetUsage.Size = New System.Drawing.Size(104, 23)
        Me.btnSetUsage.TabIndex = 425
        Me.btnSetUsage.Text = "Usage設定"
        '
        'btnGetType
        '
        Me.btnGetType.Location = New System.Drawing.Point(131, 612)
        Me.btnGetType.Name = "btnGetType"
        Me.btnGetType.Size = New System.Drawing.Size(104, 23)
        Me.btnGetType.TabIndex = 424
        Me.btnGetType.Text = "Type取得"
        '
        'btnSetType
        '
        Me.btnSetType.Location = New System.Drawing.Point(131, 588)
        Me.btnSetType.Name = "btnSetType"
        Me.btnSetType.Size = New System.Drawing.Size(104, 23)
        Me.btnSetType.TabIndex = 423
        Me.btnSetType.Text = "Type設定"
        '
        'btnSetLocStat
        '
        Me.btnSetLocStat.Location = New System.Drawing.Point(131, 532)
        Me.btnSetLocStat.Name = "btnSetLocStat"
        Me.btnSetLocStat.Size = New System.Drawing.Size(104, 23)
        Me.btnSetLocStat.TabIndex = 421
        Me.btnSetLocStat.Text = "LocStat設定"
        '
        'btnGetProcState
        '
        Me.btnGetProcState.Location = New System.Drawing.Point(131, 500)
        Me.btnGetProcState.Name = "btnGetProcState"
        Me.btnGetProcState.Size = New System.Drawing.Size(104, 23)
        Me.btnGetProcState.TabIndex = 420
        Me.btnGetProcState.Text = "ProcStat取得"
        '
        'btnGetLotId
        '
        Me.btnGetLotId.Location = New System.Drawing.Point(10, 447)
        Me.btnGetLotId.Name = "btnGetLotId"
        Me.btnGetLotId.Size = New System.Drawing.Size(104, 23)
        Me.btnGetLotId.TabIndex = 406
        Me.btnGetLotId.Text = "SubstLotId取得"
        '
        'label16
        '
        Me.label16.Location = New System.Drawing.Point(160, 16)
        Me.label16.Name = "label16"
        Me.label16.Size = New System.Drawing.Size(64, 16)
        Me.label16.TabIndex = 105
        Me.label16.Text = "State"
        '
        'btnSetProcState
        '
        Me.btnSetProcState.Location = New System.Drawing.Point(131, 476)
        Me.btnSetProcState.Name = "btnSetProcState"
        Me.btnSetProcState.Size = New System.Drawing.Size(104, 23)
        Me.btnSetProcState.TabIndex = 419
        Me.btnSetProcState.Text = "ProcStat設定"
        '
        'btnSetLocId
        '
        Me.btnSetLocId.Location = New System.Drawing.Point(10, 479)
        Me.btnSetLocId.Name = "btnSetLocId"
        Me.btnSetLocId.Size = New System.Drawing.Size(104, 23)
        Me.btnSetLocId.TabIndex = 403
        Me.btnSetLocId.Text = "SubstLocId設定"
        '
        'label14
        '
        Me.label14.Location = New System.Drawing.Point(160, 64)
        Me.label14.Name = "label14"
        Me.label14.Size = New System.Drawing.Size(64, 16)
        Me.label14.TabIndex = 109
        Me.label14.Text = "Material"
        '
        'btnGetAcqID
        '
        Me.btnGetAcqID.Location = New System.Drawing.Point(10, 391)
        Me.btnGetAcqID.Name = "btnGetAcqID"
        Me.btnGetAcqID.Size = New System.Drawing.Size(104, 23)
        Me.btnGetAcqID.TabIndex = 402
        Me.btnGetAcqID.Text = "AcquiredId取得"
        '
        'label15
        '
        Me.label15.Location = New System.Drawing.Point(160, 40)
        Me.label15.Name = "label15"
        Me.label15.Size = New System.Drawing.Size(64, 16)
        Me.label15.TabIndex = 107
        Me.label15.Text = "IDStatus"
        '
        'btnGetLocId
        '
        Me.btnGetLocId.Location = New System.Drawing.Point(10, 503)
        Me.btnGetLocId.Name = "btnGetLocId"
        Me.btnGetLocId.Size = New System.Drawing.Size(104, 23)
        Me.btnGetLocId.TabIndex = 404
        Me.btnGetLocId.Text = "SubstLocId取得"
        '
        'btnSetLotId
        '
        Me.btnSetLotId.Location = New System.Drawing.Point(10, 423)
        Me.btnSetLotId.Name = "btnSetLotId"
        Me.btnSetLotId.Size = New System.Drawing.Size(104, 23)
        Me.btnSetLotId.TabIndex = 405
        Me.btnSetLotId.Text = "SubstLotId設定"
        '
        'btnGetLocStat
        '
        Me.btnGetLocStat.Location = New System.Drawing.Point(131, 556)
        Me.btnGetLocStat.Name = "btnGetLocStat"
        Me.btnGetLocStat.Size = New System.Drawing.Size(104, 23)
        Me.btnGetLocStat.TabIndex = 422
        Me.btnGetLocStat.Text = "LocStat取得"
        '
        'btnGetMateStat
        '
        Me.btnGetMateStat.Location = New System.Drawing.Point(131, 444)
        Me.btnGetMateStat.Name = "btnGetMateStat"
        Me.btnGetMateStat.Size = New System.Drawing.Size(104, 23)
        Me.btnGetMateStat.TabIndex = 408
        Me.btnGetMateStat.Text = "MaterialStat取得"
        '
        'btnAlloc
        '
        Me.btnAlloc.Location = New System.Drawing.Point(11, 221)
        Me.btnAlloc.Name = "btnAlloc"
        Me.btnAlloc.Size = New System.Drawing.Size(104, 24)
        Me.btnAlloc.TabIndex = 394
        Me.btnAlloc.Text = "新規ID登録"
        '
        'cbId
        '
        Me.cbId.Location = New System.Drawing.Point(83, 6)
        Me.cbId.Name = "cbId"
        Me.cbId.Size = New System.Drawing.Size(152, 20)
        Me.cbId.TabIndex = 392
        Me.cbId.Text = "comboBox1"
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(11, 6)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(88, 16)
        Me.label1.TabIndex = 391
        Me.label1.Text = "SubstID選択"
        '
        'label11
        '
        Me.label11.Location = New System.Drawing.Point(160, 136)
        Me.label11.Name = "label11"
        Me.label11.Size = New System.Drawing.Size(64, 16)
        Me.label11.TabIndex = 117
        Me.label11.Text = "Type"
        '
        'label12
        '
        Me.label12.Location = New System.Drawing.Point(160, 112)
        Me.label12.Name = "label12"
        Me.label12.Size = New System.Drawing.Size(64, 16)
        Me.label12.TabIndex = 116
        Me.label12.Text = "LocState"
        '
        'label13
        '
        Me.label13.Location = New System.Drawing.Point(160, 88)
        Me.label13.Name = "label13"
        Me.label13.Size = New System.Drawing.Size(64, 16)
        Me.label13.TabIndex = 111
        Me.label13.Text = "ProcState"
        '
        'btnGetBatchLoc
        '
        Me.btnGetBatchLoc.Location = New System.Drawing.Point(10, 669)
        Me.btnGetBatchLoc.Name = "btnGetBatchLoc"
        Me.btnGetBatchLoc.Size = New System.Drawing.Size(104, 23)
        Me.btnGetBatchLoc.TabIndex = 410
        Me.btnGetBatchLoc.Text = "BatchLoc取得"
        '
        'btnGetList
        '
        Me.btnGetList.Location = New System.Drawing.Point(131, 223)
        Me.btnGetList.Name = "btnGetList"
        Me.btnGetList.Size = New System.Drawing.Size(104, 23)
        Me.btnGetList.TabIndex = 393
        Me.btnGetList.Text = "IDﾘｽﾄ表示"
        '
        'label7
        '
        Me.label7.Location = New System.Drawing.Point(8, 160)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(64, 16)
        Me.label7.TabIndex = 104
        Me.label7.Text = "PosInBatch"
        '
        'btnSetMateStat
        '
        Me.btnSetMateStat.Location = New System.Drawing.Point(131, 420)
        Me.btnSetMateStat.Name = "btnSetMateStat"
        Me.btnSetMateStat.Size = New System.Drawing.Size(104, 23)
        Me.btnSetMateStat.TabIndex = 407
        Me.btnSetMateStat.Text = "MaterialStat設定"
        '
        'btnSetAcqID
        '
        Me.btnSetAcqID.Location = New System.Drawing.Point(10, 367)
        Me.btnSetAcqID.Name = "btnSetAcqID"
        Me.btnSetAcqID.Size = New System.Drawing.Size(104, 23)
        Me.btnSetAcqID.TabIndex = 401
        Me.btnSetAcqID.Text = "AcquiredId設定"
        '
        'btnGetState
        '
        Me.btnGetState.Location = New System.Drawing.Point(131, 332)
        Me.btnGetState.Name = "btnGetState"
        Me.btnGetState.Size = New System.Drawing.Size(104, 23)
        Me.btnGetState.TabIndex = 400
        Me.btnGetState.Text = "State取得"
        '
        'btnGetInfo
        '
        Me.btnGetInfo.Location = New System.Drawing.Point(10, 278)
        Me.btnGetInfo.Name = "btnGetInfo"
        Me.btnGetInfo.Size = New System.Drawing.Size(104, 23)
        Me.btnGetInfo.TabIndex = 397
        Me.btnGetInfo.Text = "Subst情報取得"
        '
        'label9
        '
        Me.label9.Location = New System.Drawing.Point(8, 112)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(64, 16)
        Me.label9.TabIndex = 102
        Me.label9.Text = "Destination"
        '
        'label6
        '
        Me.label6.Location = New System.Drawing.Point(8, 40)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(64, 16)
        Me.label6.TabIndex = 93
        Me.label6.Text = "LotID"
        '
        'btnSetState
        '
        Me.btnSetState.Location = New System.Drawing.Point(131, 308)
        Me.btnSetState.Name = "btnSetState"
        Me.btnSetState.Size = New System.Drawing.Size(104, 23)
        Me.btnSetState.TabIndex = 399
        Me.btnSetState.Text = "State設定"
        '
        'btnSetInfo
        '
        Me.btnSetInfo.Location = New System.Drawing.Point(11, 252)
        Me.btnSetInfo.Name = "btnSetInfo"
        Me.btnSetInfo.Size = New System.Drawing.Size(104, 23)
        Me.btnSetInfo.TabIndex = 396
        Me.btnSetInfo.Text = "Subst情報設定"
        '
        'txtAcqID
        '
        Me.txtAcqID.Location = New System.Drawing.Point(72, 16)
        Me.txtAcqID.Name = "txtAcqID"
        Me.txtAcqID.Size = New System.Drawing.Size(80, 19)
        Me.txtAcqID.TabIndex = 92
        Me.txtAcqID.Text = "SUBST100"
        '
        'btnDelIno
        '
        Me.btnDelIno.Location = New System.Drawing.Point(11, 307)
        Me.btnDelIno.Name = "btnDelIno"
        Me.btnDelIno.Size = New System.Drawing.Size(104, 23)
        Me.btnDelIno.TabIndex = 398
        Me.btnDelIno.Text = "SubstID削除"
        '
        'btnGetIdStatus
        '
        Me.btnGetIdStatus.Location = New System.Drawing.Point(131, 388)
        Me.btnGetIdStatus.Name = "btnGetIdStatus"
        Me.btnGetIdStatus.Size = New System.Drawing.Size(104, 23)
        Me.btnGetIdStatus.TabIndex = 418
        Me.btnGetIdStatus.Text = "IdStatus取得"
        '
        'btnQuit
        '
        Me.btnQuit.Location = New System.Drawing.Point(370, 657)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(54, 24)
        Me.btnQuit.TabIndex = 427
        Me.btnQuit.Text = "閉じる"
        '
        'btnGetUsage
        '
        Me.btnGetUsage.Location = New System.Drawing.Point(131, 668)
        Me.btnGetUsage.Name = "btnGetUsage"
        Me.btnGetUsage.Size = New System.Drawing.Size(104, 23)
        Me.btnGetUsage.TabIndex = 426
        Me.btnGetUsage.Text = "Usage取得"
        '
        'btnSetPosInBat
        '
        Me.btnSetPosInBat.Location = New System.Drawing.Point(131, 252)
        Me.btnSetPosInBat.Name = "btnSetPosInBat"
        Me.btnSetPosInBat.Size = New System.Drawing.Size(104, 23)
        Me.btnSetPosInBat.TabIndex = 415
        Me.btnSetPosInBat.Text = "PosInBat設定"
        '
        'btnGetDest
        '
        Me.btnGetDest.Location = New System.Drawing.Point(10, 613)
        Me.btnGetDest.Name = "btnGetDest"
        Me.btnGetDest.Size = New System.Drawing.Size(104, 23)
        Me.btnGetDest.TabIndex = 414
        Me.btnGetDest.Text = "DestLoc取得"
        '
        'btnSetIdStatus
        '
        Me.btnSetIdStatus.Location = New System.Drawing.Point(131, 364)
        Me.btnSetIdStatus.Name = "btnSetIdStatus"
        Me.btnSetIdStatus.Size = New System.Drawing.Size(104, 23)
        Me.btnSetIdStatus.TabIndex = 417
        Me.btnSetIdStatus.Text = "IdStatus設定"
        '
        'btnGetPosInBat
        '
        Me.btnGetPosInBat.Location = New System.Drawing.Point(131, 276)
        Me.btnGetPosInBat.Name = "btnGetPosInBat"
        Me.btnGetPosInBat.Size = New System.Drawing.Size(104, 23)
        Me.btnGetPosInBat.TabIndex = 416
        Me.btnGetPosInBat.Text = "PosInBat取得"
        '
        'btnSetDest
        '
        Me.btnSetDest.Location = New System.Drawing.Point(10, 589)
        Me.btnSetDest.Name = "btnSetDest"
        Me.btnSetDest.Size = New System.Drawing.Size(104, 22)
        Me.btnSetDest.TabIndex = 413
        Me.btnSetDest.Text = "DestLoc設定"
        '
        'btnGetSource
        '
        Me.btnGetSource.Location = New System.Drawing.Point(10, 558)
        Me.btnGetSource.Name = "btnGetSource"
        Me.btnGetSource.Size = New System.Drawing.Size(104, 23)
        Me.btnGetSource.TabIndex = 412
        Me.btnGetSource.Text = "SourceLoc取得"
        '
        'btnSetSource
        '
        Me.btnSetSource.Location = New System.Drawing.Point(10, 534)
        Me.btnSetSource.Name = "btnSetSource"
        Me.btnSetSource.Size = New System.Drawing.Size(104, 23)
        Me.btnSetSource.TabIndex = 411
        Me.btnSetSource.Text = "SourceLoc設定"
        '
        'btnSetBatchLoc
        '
        Me.btnSetBatchLoc.Location = New System.Drawing.Point(10, 645)
        Me.btnSetBatchLoc.Name = "btnSetBatchLoc"
        Me.btnSetBatchLoc.Size = New System.Drawing.Size(104, 23)
        Me.btnSetBatchLoc.TabIndex = 409
        Me.btnSetBatchLoc.Text = "BatchLoc設定"
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.cbDest)
        Me.groupBox1.Controls.Add(Me.cbSource)
        Me.groupBox1.Controls.Add(Me.cbSubstLoc)
        Me.groupBox1.Controls.Add(Me.cbUsage)
        Me.groupBox1.Controls.Add(Me.cbType)
        Me.groupBox1.Controls.Add(Me.cbLocState)
        Me.groupBox1.Controls.Add(Me.cbProcState)
        Me.groupBox1.Controls.Add(Me.cbMaterialStatus)
        Me.groupBox1.Controls.Add(Me.cbIdStatus)
        Me.groupBox1.Controls.Add(Me.cbStatus)
        Me.groupBox1.Controls.Add(Me.label10)
        Me.groupBox1.Controls.Add(Me.label11)
        Me.groupBox1.Controls.Add(Me.label12)
        Me.groupBox1.Controls.Add(Me.label13)
        Me.groupBox1.Controls.Add(Me.label14)
        Me.groupBox1.Controls.Add(Me.label15)
        Me.groupBox1.Controls.Add(Me.label16)
        Me.groupBox1.Controls.Add(Me.label7)
        Me.groupBox1.Controls.Add(Me.label8)
        Me.groupBox1.Controls.Add(Me.label9)
        Me.groupBox1.Controls.Add(Me.txtPosInBatch)
        Me.groupBox1.Controls.Add(Me.txtBatchLocID)
        Me.groupBox1.Controls.Add(Me.label2)
        Me.groupBox1.Controls.Add(Me.label4)
        Me.groupBox1.Controls.Add(Me.txtLotId)
        Me.groupBox1.Controls.Add(Me.label6)
        Me.groupBox1.Controls.Add(Me.txtAcqID)
        Me.groupBox1.Controls.Add(Me.label5)
        Me.groupBox1.Location = New System.Drawing.Point(3, 30)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(312, 184)
        Me.groupBox1.TabIndex = 395
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "設定情報"
        '
        'label8
        '
        Me.label8.Location = New System.Drawing.Point(8, 136)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(64, 16)
        Me.label8.TabIndex = 103
        Me.label8.Text = "BachLocID"
        '
        'formSUBST
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(433, 695)
        Me.Controls.Add(Me.btnAddLocHist)
        Me.Controls.Add(Me.btnUpdateOut)
        Me.Controls.Add(Me.btnUpdateIn)
        Me.Controls.Add(Me.btnGetHistCount)
        Me.Controls.Add(Me.btnGetLocHist)
        Me.Controls.Add(Me.btnResetLocHist)
        Me.Controls.Add(Me.groupBox3)
        Me.Controls.Add(Me.btnSetUsage)
        Me.Controls.Add(Me.btnGetType)
        Me.Controls.Add(Me.btnSetType)
        Me.Controls.Add(Me.btnSetLocStat)
        Me.Controls.Add(Me.btnGetProcState)
        Me.Controls.Add(Me.btnGetLotId)
        Me.Controls.Add(Me.btnSetProcState)
        Me.Controls.Add(Me.btnSetLocId)
        Me.Controls.Add(Me.btnGetAcqID)
        Me.Controls.Add(Me.btnGetLocId)
        Me.Controls.Add(Me.btnSetLotId)
        Me.Controls.Add(Me.btnGetLocStat)
        Me.Controls.Add(Me.btnGetMateStat)
        Me.Controls.Add(Me.btnAlloc)
        Me.Controls.Add(Me.cbId)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.btnGetBatchLoc)
        Me.Controls.Add(Me.btnGetList)
        Me.Controls.Add(Me.btnSetMateStat)
        Me.Controls.Add(Me.btnSetAcqID)
        Me.Controls.Add(Me.btnGetState)
        Me.Controls.Add(Me.btnGetInfo)
        Me.Controls.Add(Me.btnSetState)
        Me.Controls.Add(Me.btnSetInfo)
        Me.Controls.Add(Me.btnDelIno)
        Me.Controls.Add(Me.btnGetIdStatus)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnGetUsage)
        Me.Controls.Add(Me.btnSetPosInBat)
        Me.Controls.Add(Me.btnGetDest)
        Me.Controls.Add(Me.btnSetIdStatus)
        Me.Controls.Add(Me.btnGetPosInBat)
        Me.Controls.Add(Me.btnSetDest)
        Me.Controls.Add(Me.btnGetSource)
        Me.Controls.Add(Me.btnSetSource)
        Me.Controls.Add(Me.btnSetBatchLoc)
        Me.Controls.Add(Me.groupBox1)
        Me.Name = "formSUBST"
        Me.Text = "formSUBST"
        Me.groupBox3.ResumeLayout(False)
        Me.groupBox3.PerformLayout()
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cbDest As System.Windows.Forms.ComboBox
    Friend WithEvents cbSource As System.Windows.Forms.ComboBox
    Friend WithEvents cbSubstLoc As System.Windows.Forms.ComboBox
    Friend WithEvents cbUsage As System.Windows.Forms.ComboBox
    Friend WithEvents cbType As System.Windows.Forms.ComboBox
    Friend WithEvents cbLocState As System.Windows.Forms.ComboBox
    Friend WithEvents cbProcState As System.Windows.Forms.ComboBox
    Friend WithEvents cbMaterialStatus As System.Windows.Forms.ComboBox
    Friend WithEvents txtBatchLocID As System.Windows.Forms.TextBox
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents label4 As System.Windows.Forms.Label
    Friend WithEvents btnAddLocHist As System.Windows.Forms.Button
    Friend WithEvents cbIdStatus As System.Windows.Forms.ComboBox
    Friend WithEvents cbStatus As System.Windows.Forms.ComboBox
    Friend WithEvents label10 As System.Windows.Forms.Label
    Friend WithEvents txtPosInBatch As System.Windows.Forms.TextBox
    Friend WithEvents txtLotId As System.Windows.Forms.TextBox
    Friend WithEvents label5 As System.Windows.Forms.Label
    Friend WithEvents cbHLocId As System.Windows.Forms.ComboBox
    Friend WithEvents txtTimeOut As System.Windows.Forms.TextBox
    Friend WithEvents label17 As System.Windows.Forms.Label
    Friend WithEvents txtTimeIn As System.Windows.Forms.TextBox
    Friend WithEvents label18 As System.Windows.Forms.Label
    Friend WithEvents label19 As System.Windows.Forms.Label
    Friend WithEvents btnUpdateOut As System.Windows.Forms.Button
    Friend WithEvents btnUpdateIn As System.Windows.Forms.Button
    Friend WithEvents btnGetHistCount As System.Windows.Forms.Button
    Friend WithEvents btnGetLocHist As System.Windows.Forms.Button
    Friend WithEvents btnResetLocHist As System.Windows.Forms.Button
    Friend WithEvents groupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnSetUsage As System.Windows.Forms.Button
    Friend WithEvents btnGetType As System.Windows.Forms.Button
    Friend WithEvents btnSetType As System.Windows.Forms.Button
    Friend WithEvents btnSetLocStat As System.Windows.Forms.Button
    Friend WithEvents btnGetProcState As System.Windows.Forms.Button
    Friend WithEvents btnGetLotId As System.Windows.Forms.Button
    Friend WithEvents label16 As System.Windows.Forms.Label
    Friend WithEvents btnSetProcState As System.Windows.Forms.Button
    Friend WithEvents btnSetLocId As System.Windows.Forms.Button
    Friend WithEvents label14 As System.Windows.Forms.Label
    Friend WithEvents btnGetAcqID As System.Windows.Forms.Button
    Friend WithEvents label15 As System.Windows.Forms.Label
    Friend WithEvents btnGetLocId As System.Windows.Forms.Button
    Friend WithEvents btnSetLotId As System.Windows.Forms.Button
    Friend WithEvents btnGetLocStat As System.Windows.Forms.Button
    Friend WithEvents btnGetMateStat As System.Windows.Forms.Button
    Friend WithEvents btnAlloc As System.Windows.Forms.Button
    Friend WithEvents cbId As System.Windows.Forms.ComboBox
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents label11 As System.Windows.Forms.Label
    Friend WithEvents label12 As System.Windows.Forms.Label
    Friend WithEvents label13 As System.Windows.Forms.Label
    Friend WithEvents btnGetBatchLoc As System.Windows.Forms.Button
    Friend WithEvents btnGetList As System.Windows.Forms.Button
    Friend WithEvents label7 As System.Windows.Forms.Label
    Friend WithEvents btnSetMateStat As System.Windows.Forms.Button
    Friend WithEvents btnSetAcqID As System.Windows.Forms.Button
    Friend WithEvents btnGetState As System.Windows.Forms.Button
    Friend WithEvents btnGetInfo As System.Windows.Forms.Button
    Friend WithEvents label9 As System.Windows.Forms.Label
    Friend WithEvents label6 As System.Windows.Forms.Label
    Friend WithEvents btnSetState As System.Windows.Forms.Button
    Friend WithEvents btnSetInfo As System.Windows.Forms.Button
    Friend WithEvents txtAcqID As System.Windows.Forms.TextBox
    Friend WithEvents btnDelIno As System.Windows.Forms.Button
    Friend WithEvents btnGetIdStatus As System.Windows.Forms.Button
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents btnGetUsage As System.Windows.Forms.Button
    Friend WithEvents btnSetPosInBat As System.Windows.Forms.Button
    Friend WithEvents btnGetDest As System.Windows.Forms.Button
    Friend WithEvents btnSetIdStatus As System.Windows.Forms.Button
    Friend WithEvents btnGetPosInBat As System.Windows.Forms.Button
    Friend WithEvents btnSetDest As System.Windows.Forms.Button
    Friend WithEvents btnGetSource As System.Windows.Forms.Button
    Friend WithEvents btnSetSource As System.Windows.Forms.Button
    Friend WithEvents btnSetBatchLoc As System.Windows.Forms.Button
    Friend WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents label8 As System.Windows.Forms.Label
End Class
