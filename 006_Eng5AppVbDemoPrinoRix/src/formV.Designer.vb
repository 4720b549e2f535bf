<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formV
    Inherits System.Windows.Forms.Form
    
    ''' <summary>
    ''' 必要なデザイナー変数です。
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' 使用中のリソースをすべてクリーンアップします。
    ''' </summary>
    ''' <param name="disposing">マネージ リソースを破棄する場合は true を指定し、その他の場合は false を指定します。</param>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso (components IsNot Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    
    ''' <summary>
    ''' デザイナー サポートに必要なメソッドです。このメソッドの内容を
    ''' コード エディターで変更しないでください。
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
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
        Me.btnShowDgv = New System.Windows.Forms.Button()
        Me.label4 = New System.Windows.Forms.Label()
        Me.txtListSize = New System.Windows.Forms.TextBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.txtVidCount = New System.Windows.Forms.TextBox()
        Me.btnVidListSizeZero = New System.Windows.Forms.Button()
        Me.btnSetListOne = New System.Windows.Forms.Button()
        Me.btnSetListAll = New System.Windows.Forms.Button()
        Me.btnVidListSize = New System.Windows.Forms.Button()
        Me.btnChangeSizeZero = New System.Windows.Forms.Button()
        Me.btnChangeSize = New System.Windows.Forms.Button()
        Me.btnSetArrayVal = New System.Windows.Forms.Button()
        Me.btnGetArrayVal = New System.Windows.Forms.Button()
        Me.btnVset = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        ' 
        ' btnGetAll
        ' 
        Me.btnGetAll.Location = New System.Drawing.Point(128, 71)
        Me.btnGetAll.Name = "btnGetAll"
        Me.btnGetAll.Size = New System.Drawing.Size(104, 24)
        Me.btnGetAll.TabIndex = 67
        Me.btnGetAll.Text = "ID全情報取得"
        ' 
        ' btnQuit
        ' 
        Me.btnQuit.Location = New System.Drawing.Point(180, 470)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(52, 23)
        Me.btnQuit.TabIndex = 66
        Me.btnQuit.Text = "閉じる"
        ' 
        ' btnGetUnits
        ' 
        Me.btnGetUnits.Location = New System.Drawing.Point(128, 239)
        Me.btnGetUnits.Name = "btnGetUnits"
        Me.btnGetUnits.Size = New System.Drawing.Size(104, 23)
        Me.btnGetUnits.TabIndex = 65
        Me.btnGetUnits.Text = "物理単位名取得"
        ' 
        ' btnCheckVal
        ' 
        Me.btnCheckVal.Location = New System.Drawing.Point(8, 239)
        Me.btnCheckVal.Name = "btnCheckVal"
        Me.btnCheckVal.Size = New System.Drawing.Size(104, 23)
        Me.btnCheckVal.TabIndex = 64
        Me.btnCheckVal.Text = "値の妥当性ﾁｪｯｸ"
        ' 
        ' btnGetArraySize
        ' 
        Me.btnGetArraySize.Location = New System.Drawing.Point(128, 207)
        Me.btnGetArraySize.Name = "btnGetArraySize"
        Me.btnGetArraySize.Size = New System.Drawing.Size(104, 23)
        Me.btnGetArraySize.TabIndex = 63
        Me.btnGetArraySize.Text = "配列ｻｲｽﾞ取得"
        ' 
        ' btnGetMax
        ' 
        Me.btnGetMax.Location = New System.Drawing.Point(8, 207)
        Me.btnGetMax.Name = "btnGetMax"
        Me.btnGetMax.Size = New System.Drawing.Size(104, 23)
        Me.btnGetMax.TabIndex = 62
        Me.btnGetMax.Text = "最大値取得"
        ' 
        ' btnGetFormat
        ' 
        Me.btnGetFormat.Location = New System.Drawing.Point(128, 175)
        Me.btnGetFormat.Name = "btnGetFormat"
        Me.btnGetFormat.Size = New System.Drawing.Size(104, 23)
        Me.btnGetFormat.TabIndex = 61
        Me.btnGetFormat.Text = "ﾃﾞｰﾀﾌｫｰﾏｯﾄ取得"
        ' 
        ' btnGetMin
        ' 
        Me.btnGetMin.Location = New System.Drawing.Point(8, 175)
        Me.btnGetMin.Name = "btnGetMin"
        Me.btnGetMin.Size = New System.Drawing.Size(104, 23)
        Me.btnGetMin.TabIndex = 60
        Me.btnGetMin.Text = "最小値取得"
        ' 
        ' btnGetName
        ' 
        Me.btnGetName.Location = New System.Drawing.Point(128, 143)
        Me.btnGetName.Name = "btnGetName"
        Me.btnGetName.Size = New System.Drawing.Size(104, 23)
        Me.btnGetName.TabIndex = 59
        Me.btnGetName.Text = "変数名取得"
        ' 
        ' btnGetNominal
        ' 
        Me.btnGetNominal.Location = New System.Drawing.Point(8, 143)
        Me.btnGetNominal.Name = "btnGetNominal"
        Me.btnGetNominal.Size = New System.Drawing.Size(104, 23)
        Me.btnGetNominal.TabIndex = 58
        Me.btnGetNominal.Text = "ﾃﾞﾌｫﾙﾄ値取得"
        ' 
        ' btnGetVal
        ' 
        Me.btnGetVal.Location = New System.Drawing.Point(128, 111)
        Me.btnGetVal.Name = "btnGetVal"
        Me.btnGetVal.Size = New System.Drawing.Size(104, 23)
        Me.btnGetVal.TabIndex = 57
        Me.btnGetVal.Text = "変数値取得"
        ' 
        ' btnSetVal
        ' 
        Me.btnSetVal.Location = New System.Drawing.Point(8, 111)
        Me.btnSetVal.Name = "btnSetVal"
        Me.btnSetVal.Size = New System.Drawing.Size(104, 23)
        Me.btnSetVal.TabIndex = 56
        Me.btnSetVal.Text = "変数値設定"
        ' 
        ' btnGetList
        ' 
        Me.btnGetList.Location = New System.Drawing.Point(8, 71)
        Me.btnGetList.Name = "btnGetList"
        Me.btnGetList.Size = New System.Drawing.Size(104, 23)
        Me.btnGetList.TabIndex = 55
        Me.btnGetList.Text = "IDﾘｽﾄ表示"
        ' 
        ' txtVal
        ' 
        Me.txtVal.Location = New System.Drawing.Point(64, 39)
        Me.txtVal.Name = "txtVal"
        Me.txtVal.Size = New System.Drawing.Size(168, 19)
        Me.txtVal.TabIndex = 54
        ' 
        ' label2
        ' 
        Me.label2.Location = New System.Drawing.Point(8, 39)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(48, 16)
        Me.label2.TabIndex = 53
        Me.label2.Text = "値入力"
        ' 
        ' cbId
        ' 
        Me.cbId.Location = New System.Drawing.Point(64, 7)
        Me.cbId.Name = "cbId"
        Me.cbId.Size = New System.Drawing.Size(168, 20)
        Me.cbId.TabIndex = 52
        Me.cbId.Text = "comboBox1"
        ' 
        ' label1
        ' 
        Me.label1.Location = New System.Drawing.Point(8, 7)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(48, 16)
        Me.label1.TabIndex = 51
        Me.label1.Text = "VID選択"
        ' 
        ' btnShowDgv
        ' 
        Me.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(CInt(CByte(192)), CInt(CByte(255)), CInt(CByte(192)))
        Me.btnShowDgv.Location = New System.Drawing.Point(4, 432)
        Me.btnShowDgv.Name = "btnShowDgv"
        Me.btnShowDgv.Size = New System.Drawing.Size(104, 23)
        Me.btnShowDgv.TabIndex = 105
        Me.btnShowDgv.Text = "情報一覧表"
        Me.btnShowDgv.UseVisualStyleBackColor = False
        ' 
        ' label4
        ' 
        Me.label4.AutoSize = True
        Me.label4.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(128))
        Me.label4.Location = New System.Drawing.Point(75, 334)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(46, 11)
        Me.label4.TabIndex = 117
        Me.label4.Text = "ﾘｽﾄｻｲｽﾞ"
        ' 
        ' txtListSize
        ' 
        Me.txtListSize.Location = New System.Drawing.Point(78, 348)
        Me.txtListSize.Name = "txtListSize"
        Me.txtListSize.Size = New System.Drawing.Size(28, 19)
        Me.txtListSize.TabIndex = 116
        Me.txtListSize.Text = "8"
        Me.txtListSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        ' 
        ' label3
        ' 
        Me.label3.AutoSize = True
        Me.label3.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(128))
        Me.label3.Location = New System.Drawing.Point(134, 334)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(33, 11)
        Me.label3.TabIndex = 115
        Me.label3.Text = "VID数"
        ' 
        ' txtVidCount
        ' 
        Me.txtVidCount.Location = New System.Drawing.Point(137, 348)
        Me.txtVidCount.Name = "txtVidCount"
        Me.txtVidCount.Size = New System.Drawing.Size(28, 19)
        Me.txtVidCount.TabIndex = 114
        Me.txtVidCount.Text = "8"
        Me.txtVidCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        ' 
        ' btnVidListSizeZero
        ' 
        Me.btnVidListSizeZero.Location = New System.Drawing.Point(128, 369)
        Me.btnVidListSizeZero.Name = "btnVidListSizeZero"
        Me.btnVidListSizeZero.Size = New System.Drawing.Size(104, 23)
        Me.btnVidListSizeZero.TabIndex = 113
        Me.btnVidListSizeZero.Text = "Listｻｲｽﾞ 0"
        ' 
        ' btnSetListOne
        ' 
        Me.btnSetListOne.Location = New System.Drawing.Point(8, 398)
        Me.btnSetListOne.Name = "btnSetListOne"
        Me.btnSetListOne.Size = New System.Drawing.Size(104, 23)
        Me.btnSetListOne.TabIndex = 112
        Me.btnSetListOne.Text = "List vid1個設定"
        ' 
        ' btnSetListAll
        ' 
        Me.btnSetListAll.Location = New System.Drawing.Point(128, 398)
        Me.btnSetListAll.Name = "btnSetListAll"
        Me.btnSetListAll.Size = New System.Drawing.Size(104, 23)
        Me.btnSetListAll.TabIndex = 111
        Me.btnSetListAll.Text = "List 全vid設定"
        ' 
        ' btnVidListSize
        ' 
        Me.btnVidListSize.Location = New System.Drawing.Point(8, 369)
        Me.btnVidListSize.Name = "btnVidListSize"
        Me.btnVidListSize.Size = New System.Drawing.Size(104, 23)
        Me.btnVidListSize.TabIndex = 110
        Me.btnVidListSize.Text = "Listｻｲｽﾞ変更"
        ' 
        ' btnChangeSizeZero
        ' 
        Me.btnChangeSizeZero.Location = New System.Drawing.Point(128, 301)
        Me.btnChangeSizeZero.Name = "btnChangeSizeZero"
        Me.btnChangeSizeZero.Size = New System.Drawing.Size(104, 23)
        Me.btnChangeSizeZero.TabIndex = 109
        Me.btnChangeSizeZero.Text = "配列ｻｲｽﾞ=0"
        ' 
        ' btnChangeSize
        ' 
        Me.btnChangeSize.Location = New System.Drawing.Point(8, 301)
        Me.btnChangeSize.Name = "btnChangeSize"
        Me.btnChangeSize.Size = New System.Drawing.Size(104, 23)
        Me.btnChangeSize.TabIndex = 108
        Me.btnChangeSize.Text = "配列ｻｲｽﾞ変更"
        ' 
        ' btnSetArrayVal
        ' 
        Me.btnSetArrayVal.Location = New System.Drawing.Point(128, 272)
        Me.btnSetArrayVal.Name = "btnSetArrayVal"
        Me.btnSetArrayVal.Size = New System.Drawing.Size(104, 23)
        Me.btnSetArrayVal.TabIndex = 107
        Me.btnSetArrayVal.Text = "配列ﾃﾞｰﾀ設定"
        ' 
        ' btnGetArrayVal
        ' 
        Me.btnGetArrayVal.Location = New System.Drawing.Point(4, 272)
        Me.btnGetArrayVal.Name = "btnGetArrayVal"
        Me.btnGetArrayVal.Size = New System.Drawing.Size(104, 23)
        Me.btnGetArrayVal.TabIndex = 106
        Me.btnGetArrayVal.Text = "配列ﾃﾞｰﾀ取得"
        ' 
        ' btnVset
        ' 
        Me.btnVset.Location = New System.Drawing.Point(128, 432)
        Me.btnVset.Name = "btnVset"
        Me.btnVset.Size = New System.Drawing.Size(104, 23)
        Me.btnVset.TabIndex = 118
        Me.btnVset.Text = "Vset"
        Me.btnVset.UseVisualStyleBackColor = True
        ' 
        ' formV
        ' 
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(240, 497)
        Me.Controls.Add(Me.btnVset)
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
        Me.Name = "formV"
        Me.Text = "formV"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    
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
    Friend WithEvents btnShowDgv As System.Windows.Forms.Button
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
    Private WithEvents btnVset As System.Windows.Forms.Button
End Class
