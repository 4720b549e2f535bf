<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formDV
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
        Me.label4 = New System.Windows.Forms.Label
        Me.txtListSize = New System.Windows.Forms.TextBox
        Me.label3 = New System.Windows.Forms.Label
        Me.txtVidCount = New System.Windows.Forms.TextBox
        Me.btnVidListSizeZero = New System.Windows.Forms.Button
        Me.btnSetListOne = New System.Windows.Forms.Button
        Me.btnSetListAll = New System.Windows.Forms.Button
        Me.btnVidListSize = New System.Windows.Forms.Button
        Me.btnChangeSizeZero = New System.Windows.Forms.Button
        Me.btnChangeSize = New System.Windows.Forms.Button
        Me.btnSetArrayVal = New System.Windows.Forms.Button
        Me.btnGetArrayVal = New System.Windows.Forms.Button
        Me.btnShowDgv = New System.Windows.Forms.Button
        Me.btnGetAll = New System.Windows.Forms.Button
        Me.btnQuit = New System.Windows.Forms.Button
        Me.btnGetUnits = New System.Windows.Forms.Button
        Me.btnCheckVal = New System.Windows.Forms.Button
        Me.btnGetArraySize = New System.Windows.Forms.Button
        Me.btnGetMax = New System.Windows.Forms.Button
        Me.btnGetFormat = New System.Windows.Forms.Button
        Me.btnGetMin = New System.Windows.Forms.Button
        Me.btnGetName = New System.Windows.Forms.Button
        Me.btnGetNominal = New System.Windows.Forms.Button
        Me.btnGetVal = New System.Windows.Forms.Button
        Me.btnSetVal = New System.Windows.Forms.Button
        Me.btnGetList = New System.Windows.Forms.Button
        Me.txtVal = New System.Windows.Forms.TextBox
        Me.label2 = New System.Windows.Forms.Label
        Me.cbId = New System.Windows.Forms.ComboBox
        Me.label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.label4.Location = New System.Drawing.Point(60, 339)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(46, 11)
        Me.label4.TabIndex = 146
        Me.label4.Text = "ﾘｽﾄｻｲｽﾞ"
        '
        'txtListSize
        '
        Me.txtListSize.Location = New System.Drawing.Point(63, 353)
        Me.txtListSize.Name = "txtListSize"
        Me.txtListSize.Size = New System.Drawing.Size(28, 19)
        Me.txtListSize.TabIndex = 145
        Me.txtListSize.Text = "8"
        Me.txtListSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.label3.Location = New System.Drawing.Point(119, 339)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(33, 11)
        Me.label3.TabIndex = 144
        Me.label3.Text = "VID数"
        '
        'txtVidCount
        '
        Me.txtVidCount.Location = New System.Drawing.Point(122, 353)
        Me.txtVidCount.Name = "txtVidCount"
        Me.txtVidCount.Size = New System.Drawing.Size(28, 19)
        Me.txtVidCount.TabIndex = 143
        Me.txtVidCount.Text = "8"
        Me.txtVidCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnVidListSizeZero
        '
        Me.btnVidListSizeZero.Location = New System.Drawing.Point(122, 372)
        Me.btnVidListSizeZero.Name = "btnVidListSizeZero"
        Me.btnVidListSizeZero.Size = New System.Drawing.Size(104, 23)
        Me.btnVidListSizeZero.TabIndex = 142
        Me.btnVidListSizeZero.Text = "Listｻｲｽﾞ 0"
        '
        'btnSetListOne
        '
        Me.btnSetListOne.Location = New System.Drawing.Point(2, 401)
        Me.btnSetListOne.Name = "btnSetListOne"
        Me.btnSetListOne.Size = New System.Drawing.Size(104, 23)
        Me.btnSetListOne.TabIndex = 141
        Me.btnSetListOne.Text = "List vid1個設定"
        '
        'btnSetListAll
        '
        Me.btnSetListAll.Location = New System.Drawing.Point(122, 401)
        Me.btnSetListAll.Name = "btnSetListAll"
        Me.btnSetListAll.Size = New System.Drawing.Size(104, 23)
        Me.btnSetListAll.TabIndex = 140
        Me.btnSetListAll.Text = "List 全vid設定"
        '
        'btnVidListSize
        '
        Me.btnVidListSize.Location = New System.Drawing.Point(2, 372)
        Me.btnVidListSize.Name = "btnVidListSize"
        Me.btnVidListSize.Size = New System.Drawing.Size(104, 23)
        Me.btnVidListSize.TabIndex = 139
        Me.btnVidListSize.Text = "Listｻｲｽﾞ変更"
        '
        'btnChangeSizeZero
        '
        Me.btnChangeSizeZero.Location = New System.Drawing.Point(122, 304)
        Me.btnChangeSizeZero.Name = "btnChangeSizeZero"
        Me.btnChangeSizeZero.Size = New System.Drawing.Size(104, 23)
        Me.btnChangeSizeZero.TabIndex = 138
        Me.btnChangeSizeZero.Text = "配列ｻｲｽﾞ=0"
        '
        'btnChangeSize
        '
        Me.btnChangeSize.Location = New System.Drawing.Point(2, 304)
        Me.btnChangeSize.Name = "btnChangeSize"
        Me.btnChangeSize.Size = New System.Drawing.Size(104, 23)
        Me.btnChangeSize.TabIndex = 137
        Me.btnChangeSize.Text = "配列ｻｲｽﾞ変更"
        '
        'btnSetArrayVal
        '
        Me.btnSetArrayVal.Location = New System.Drawing.Point(122, 275)
        Me.btnSetArrayVal.Name = "btnSetArrayVal"
        Me.btnSetArrayVal.Size = New System.Drawing.Size(104, 23)
        Me.btnSetArrayVal.TabIndex = 136
        Me.btnSetArrayVal.Text = "配列ﾃﾞｰﾀ設定"
        '
        'btnGetArrayVal
        '
        Me.btnGetArrayVal.Location = New System.Drawing.Point(2, 275)
        Me.btnGetArrayVal.Name = "btnGetArrayVal"
        Me.btnGetArrayVal.Size = New System.Drawing.Size(104, 23)
        Me.btnGetArrayVal.TabIndex = 135
        Me.btnGetArrayVal.Text = "配列ﾃﾞｰﾀ取得"
        '
        'btnShowDgv
        '
        Me.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnShowDgv.Location = New System.Drawing.Point(2, 432)
        Me.btnShowDgv.Name = "btnShowDgv"
        Me.btnShowDgv.Size = New System.Drawing.Size(104, 23)
        Me.btnShowDgv.TabIndex = 134
        Me.btnShowDgv.Text = "情報一覧表"
        Me.btnShowDgv.UseVisualStyleBackColor = False
        '
        'btnGetAll
        '
        Me.btnGetAll.Location = New System.Drawing.Point(122, 68)
        Me.btnGetAll.Name = "btnGetAll"
        Me.btnGetAll.Size = New System.Drawing.Size(104, 24)
        Me.btnGetAll.TabIndex = 133
        Me.btnGetAll.Text = "ID全情報取得"
        '
        'btnQuit
        '
        Me.btnQuit.Location = New System.Drawing.Point(173, 457)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(53, 23)
        Me.btnQuit.TabIndex = 132
        Me.btnQuit.Text = "閉じる"
        '
        'btnGetUnits
        '
        Me.btnGetUnits.Location = New System.Drawing.Point(122, 236)
        Me.btnGetUnits.Name = "btnGetUnits"
        Me.btnGetUnits.Size = New System.Drawing.Size(104, 23)
        Me.btnGetUnits.TabIndex = 131
        Me.btnGetUnits.Text = "物理単位名取得"
        '
        'btnCheckVal
        '
        Me.btnCheckVal.Location = New System.Drawing.Point(2, 236)
        Me.btnCheckVal.Name = "btnCheckVal"
        Me.btnCheckVal.Size = New System.Drawing.Size(104, 23)
        Me.btnCheckVal.TabIndex = 130
        Me.btnCheckVal.Text = "値の妥当性ﾁｪｯｸ"
        '
        'btnGetArraySize
        '
        Me.btnGetArraySize.Location = New System.Drawing.Point(122, 204)
        Me.btnGetArraySize.Name = "btnGetArraySize"
        Me.btnGetArraySize.Size = New System.Drawing.Size(104, 23)
        Me.btnGetArraySize.TabIndex = 129
        Me.btnGetArraySize.Text = "配列ｻｲｽﾞ取得"
        '
        'btnGetMax
        '
        Me.btnGetMax.Location = New System.Drawing.Point(2, 204)
        Me.btnGetMax.Name = "btnGetMax"
        Me.btnGetMax.Size = New System.Drawing.Size(104, 23)
        Me.btnGetMax.TabIndex = 128
        Me.btnGetMax.Text = "最大値取得"
        '
        'btnGetFormat
        '
        Me.btnGetFormat.Location = New System.Drawing.Point(122, 172)
        Me.btnGetFormat.Name = "btnGetFormat"
        Me.btnGetFormat.Size = New System.Drawing.Size(104, 23)
        Me.btnGetFormat.TabIndex = 127
        Me.btnGetFormat.Text = "ﾃﾞｰﾀﾌｫｰﾏｯﾄ取得"
        '
        'btnGetMin
        '
        Me.btnGetMin.Location = New System.Drawing.Point(2, 172)
        Me.btnGetMin.Name = "btnGetMin"
        Me.btnGetMin.Size = New System.Drawing.Size(104, 23)
        Me.btnGetMin.TabIndex = 126
        Me.btnGetMin.Text = "最小値取得"
        '
        'btnGetName
        '
        Me.btnGetName.Location = New System.Drawing.Point(122, 140)
        Me.btnGetName.Name = "btnGetName"
        Me.btnGetName.Size = New System.Drawing.Size(104, 23)
        Me.btnGetName.TabIndex = 125
        Me.btnGetName.Text = "変数名取得"
        '
        'btnGetNominal
        '
        Me.btnGetNominal.Location = New System.Drawing.Point(2, 140)
        Me.btnGetNominal.Name = "btnGetNominal"
        Me.btnGetNominal.Size = New System.Drawing.Size(104, 23)
        Me.btnGetNominal.TabIndex = 124
        Me.btnGetNominal.Text = "ﾃﾞﾌｫﾙﾄ値取得"
        '
        'btnGetVal
        '
        Me.btnGetVal.Location = New System.Drawing.Point(122, 108)
        Me.btnGetVal.Name = "btnGetVal"
        Me.btnGetVal.Size = New System.Drawing.Size(104, 23)
        Me.btnGetVal.TabIndex = 123
        Me.btnGetVal.Text = "変数値取得"
        '
        'btnSetVal
        '
        Me.btnSetVal.Location = New System.Drawing.Point(2, 108)
        Me.btnSetVal.Name = "btnSetVal"
        Me.btnSetVal.Size = New System.Drawing.Size(104, 23)
        Me.btnSetVal.TabIndex = 122
        Me.btnSetVal.Text = "変数値設定"
        '
        'btnGetList
        '
        Me.btnGetList.Location = New System.Drawing.Point(2, 68)
        Me.btnGetList.Name = "btnGetList"
        Me.btnGetList.Size = New System.Drawing.Size(104, 23)
        Me.btnGetList.TabIndex = 121
        Me.btnGetList.Text = "IDﾘｽﾄ表示"
        '
        'txtVal
        '
        Me.txtVal.Location = New System.Drawing.Point(58, 36)
        Me.txtVal.Name = "txtVal"
        Me.txtVal.Size = New System.Drawing.Size(168, 19)
        Me.txtVal.TabIndex = 120
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(2, 36)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(48, 16)
        Me.label2.TabIndex = 119
        Me.label2.Text = "値入力"
        '
        'cbId
        '
        Me.cbId.Location = New System.Drawing.Point(58, 4)
        Me.cbId.Name = "cbId"
        Me.cbId.Size = New System.Drawing.Size(168, 20)
        Me.cbId.TabIndex = 118
        Me.cbId.Text = "comboBox1"
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(2, 4)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(56, 16)
        Me.label1.TabIndex = 117
        Me.label1.Text = "DVID選択"
        '
        'formDV
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(229, 482)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.txtListSize)
        Me.Controls.Add(Me.label3)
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
        Me.Name = "formDV"
        Me.Text = "formDV"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents txtListSize As System.Windows.Forms.TextBox
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents txtVidCount As System.Windows.Forms.TextBox
    Friend WithEvents btnVidListSizeZero As System.Windows.Forms.Button
    Friend WithEvents btnSetListOne As System.Windows.Forms.Button
    Friend WithEvents btnSetListAll As System.Windows.Forms.Button
    Friend WithEvents btnVidListSize As System.Windows.Forms.Button
    Friend WithEvents btnChangeSizeZero As System.Windows.Forms.Button
    Friend WithEvents btnChangeSize As System.Windows.Forms.Button
    Friend WithEvents btnSetArrayVal As System.Windows.Forms.Button
    Friend WithEvents btnGetArrayVal As System.Windows.Forms.Button
    Friend WithEvents btnShowDgv As System.Windows.Forms.Button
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
