<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formCAR
    Inherits System.Windows.Forms.Form
    
    Friend WithEvents txtSlotPos As TextBox
    Friend WithEvents label12 As Label
    Friend WithEvents label11 As Label
    Friend WithEvents btnQuit As Button
    Friend WithEvents btnGetAccStatus As Button
    Friend WithEvents btnSetAccStatus As Button
    Friend WithEvents btnGetSlotMap As Button
    Friend WithEvents btnSetSlotMap As Button
    Friend WithEvents btnGetUsage As Button
    Friend WithEvents btnSetUsage As Button
    Friend WithEvents btnGetLocation As Button
    Friend WithEvents btnSetLocation As Button
    Friend WithEvents btnGetMapStatus As Button
    Friend WithEvents btnSetMapStatus As Button
    Friend WithEvents btnGetState As Button
    Friend WithEvents btnSetIdState As Button
    Friend WithEvents btnDelIno As Button
    Friend WithEvents btnGetInfo As Button
    Friend WithEvents btnSetInfo As Button
    Friend WithEvents btnAlloc As Button
    Friend WithEvents btnGetList As Button
    Friend WithEvents cbId As ComboBox
    Friend WithEvents label1 As Label
    Private WithEvents groupBox1 As GroupBox
    Friend WithEvents txtSubstid As TextBox
    Friend WithEvents txtMid As TextBox
    Friend WithEvents txtSlotCount As TextBox
    Friend WithEvents txtUsage As TextBox
    Friend WithEvents txtLocation As TextBox
    Friend WithEvents txtAccStatus As TextBox
    Friend WithEvents txtMapStatus As TextBox
    Friend WithEvents txtIdStatus As TextBox
    Friend WithEvents label8 As Label
    Friend WithEvents label9 As Label
    Friend WithEvents label10 As Label
    Friend WithEvents label7 As Label
    Friend WithEvents label6 As Label
    Friend WithEvents label5 As Label
    Friend WithEvents label4 As Label
    Friend WithEvents label2 As Label
    Private components As System.ComponentModel.IContainer
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Me.components IsNot Nothing Then
            Me.components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtSlotPos = New TextBox()
        Me.label12 = New Label()
        Me.label11 = New Label()
        Me.btnQuit = New Button()
        Me.btnGetAccStatus = New Button()
        Me.btnSetAccStatus = New Button()
        Me.btnGetSlotMap = New Button()
        Me.btnSetSlotMap = New Button()
        Me.btnGetUsage = New Button()
        Me.btnSetUsage = New Button()
        Me.btnGetLocation = New Button()
        Me.btnSetLocation = New Button()
        Me.btnGetMapStatus = New Button()
        Me.btnSetMapStatus = New Button()
        Me.btnGetState = New Button()
        Me.btnSetIdState = New Button()
        Me.btnDelIno = New Button()
        Me.btnGetInfo = New Button()
        Me.btnSetInfo = New Button()
        Me.btnAlloc = New Button()
        Me.btnGetList = New Button()
        Me.cbId = New ComboBox()
        Me.label1 = New Label()
        Me.groupBox1 = New GroupBox()
        Me.txtSubstid = New TextBox()
        Me.txtMid = New TextBox()
        Me.txtSlotCount = New TextBox()
        Me.txtUsage = New TextBox()
        Me.txtLocation = New TextBox()
        Me.txtAccStatus = New TextBox()
        Me.txtMapStatus = New TextBox()
        Me.txtIdStatus = New TextBox()
        Me.label8 = New Label()
        Me.label9 = New Label()
        Me.label10 = New Label()
        Me.label7 = New Label()
        Me.label6 = New Label()
        Me.label5 = New Label()
        Me.label4 = New Label()
        Me.label2 = New Label()
        Me.groupBox1.SuspendLayout()
        Me.SuspendLayout()
        Me.txtSlotPos.Location = New Point(112, 482)
        Me.txtSlotPos.Name = "txtSlotPos"
        Me.txtSlotPos.Size = New Size(32, 19)
        Me.txtSlotPos.TabIndex = 387
        Me.txtSlotPos.Text = "0"
        Me.txtSlotPos.TextAlign = HorizontalAlignment.Right
        Me.label12.Location = New Point(16, 482)
        Me.label12.Name = "label12"
        Me.label12.Size = New Size(96, 16)
        Me.label12.TabIndex = 386
        Me.label12.Text = "slot pos(1,2...,25)"
        Me.label11.Location = New Point(285, 174)
        Me.label11.Name = "label11"
        Me.label11.Size = New Size(40, 16)
        Me.label11.TabIndex = 385
        Me.label11.Text = "slot id"
        Me.btnQuit.Location = New Point(311, 482)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New Size(54, 24)
        Me.btnQuit.TabIndex = 384
        Me.btnQuit.Text = "閉じる"
        Me.btnGetAccStatus.Location = New Point(120, 398)
        Me.btnGetAccStatus.Name = "btnGetAccStatus"
        Me.btnGetAccStatus.Size = New Size(104, 23)
        Me.btnGetAccStatus.TabIndex = 353
        Me.btnGetAccStatus.Text = "AccStatus取得"
        Me.btnSetAccStatus.Location = New Point(8, 398)
        Me.btnSetAccStatus.Name = "btnSetAccStatus"
        Me.btnSetAccStatus.Size = New Size(104, 23)
        Me.btnSetAccStatus.TabIndex = 351
        Me.btnSetAccStatus.Text = "AccStatus設定"
        Me.btnGetSlotMap.Location = New Point(120, 438)
        Me.btnGetSlotMap.Name = "btnGetSlotMap"
        Me.btnGetSlotMap.Size = New Size(104, 23)
        Me.btnGetSlotMap.TabIndex = 349
        Me.btnGetSlotMap.Text = "SlotMap取得"
        Me.btnSetSlotMap.Location = New Point(8, 438)
        Me.btnSetSlotMap.Name = "btnSetSlotMap"
        Me.btnSetSlotMap.Size = New Size(104, 23)
        Me.btnSetSlotMap.TabIndex = 347
        Me.btnSetSlotMap.Text = "SlotMap設定"
        Me.btnGetUsage.Location = New Point(120, 365)
        Me.btnGetUsage.Name = "btnGetUsage"
        Me.btnGetUsage.Size = New Size(104, 23)
        Me.btnGetUsage.TabIndex = 345
        Me.btnGetUsage.Text = "Usage取得"
        Me.btnSetUsage.Location = New Point(8, 365)
        Me.btnSetUsage.Name = "btnSetUsage"
        Me.btnSetUsage.Size = New Size(104, 23)
        Me.btnSetUsage.TabIndex = 343
        Me.btnSetUsage.Text = "Usage設定"
        Me.btnGetLocation.Location = New Point(120, 334)
        Me.btnGetLocation.Name = "btnGetLocation"
        Me.btnGetLocation.Size = New Size(104, 23)
        Me.btnGetLocation.TabIndex = 341
        Me.btnGetLocation.Text = "Location取得"
        Me.btnSetLocation.Location = New Point(8, 334)
        Me.btnSetLocation.Name = "btnSetLocation"
        Me.btnSetLocation.Size = New Size(104, 23)
        Me.btnSetLocation.TabIndex = 339
        Me.btnSetLocation.Text = "Location設定"
        Me.btnGetMapStatus.Location = New Point(120, 302)
        Me.btnGetMapStatus.Name = "btnGetMapStatus"
        Me.btnGetMapStatus.Size = New Size(104, 23)
        Me.btnGetMapStatus.TabIndex = 337
        Me.btnGetMapStatus.Text = "MapStatus取得"
        Me.btnSetMapStatus.Location = New Point(8, 302)
        Me.btnSetMapStatus.Name = "btnSetMapStatus"
        Me.btnSetMapStatus.Size = New Size(104, 23)
        Me.btnSetMapStatus.TabIndex = 335
        Me.btnSetMapStatus.Text = "MapStatus設定"
        Me.btnGetState.Location = New Point(120, 270)
        Me.btnGetState.Name = "btnGetState"
        Me.btnGetState.Size = New Size(104, 23)
        Me.btnGetState.TabIndex = 333
        Me.btnGetState.Text = "IdStatus取得"
        Me.btnSetIdState.Location = New Point(8, 270)
        Me.btnSetIdState.Name = "btnSetIdState"
        Me.btnSetIdState.Size = New Size(104, 23)
        Me.btnSetIdState.TabIndex = 331
        Me.btnSetIdState.Text = "IdStatus設定"
        Me.btnDelIno.Location = New Point(8, 238)
        Me.btnDelIno.Name = "btnDelIno"
        Me.btnDelIno.Size = New Size(104, 23)
        Me.btnDelIno.TabIndex = 329
        Me.btnDelIno.Text = "ｷｬﾘｱID削除"
        Me.btnGetInfo.Location = New Point(120, 206)
        Me.btnGetInfo.Name = "btnGetInfo"
        Me.btnGetInfo.Size = New Size(104, 23)
        Me.btnGetInfo.TabIndex = 327
        Me.btnGetInfo.Text = "ｷｬﾘｱ情報取得"
        Me.btnSetInfo.Location = New Point(8, 206)
        Me.btnSetInfo.Name = "btnSetInfo"
        Me.btnSetInfo.Size = New Size(104, 23)
        Me.btnSetInfo.TabIndex = 325
        Me.btnSetInfo.Text = "ｷｬﾘｱ情報設定"
        Me.btnAlloc.Location = New Point(8, 174)
        Me.btnAlloc.Name = "btnAlloc"
        Me.btnAlloc.Size = New Size(104, 24)
        Me.btnAlloc.TabIndex = 324
        Me.btnAlloc.Text = "新規ID登録"
        Me.btnGetList.Location = New Point(120, 174)
        Me.btnGetList.Name = "btnGetList"
        Me.btnGetList.Size = New Size(104, 23)
        Me.btnGetList.TabIndex = 323
        Me.btnGetList.Text = "IDﾘｽﾄ表示"
        Me.cbId.Location = New Point(64, 6)
        Me.cbId.Name = "cbId"
        Me.cbId.Size = New Size(152, 20)
        Me.cbId.TabIndex = 304
        Me.cbId.Text = "comboBox1"
        Me.label1.Location = New Point(7, 6)
        Me.label1.Name = "label1"
        Me.label1.Size = New Size(64, 16)
        Me.label1.TabIndex = 303
        Me.label1.Text = "CarID選択"
        Me.groupBox1.Controls.Add(DirectCast(Me.txtSubstid, Control))
        Me.groupBox1.Controls.Add(DirectCast(Me.txtMid, Control))
        Me.groupBox1.Controls.Add(DirectCast(Me.txtSlotCount, Control))
        Me.groupBox1.Controls.Add(DirectCast(Me.txtUsage, Control))
        Me.groupBox1.Controls.Add(DirectCast(Me.txtLocation, Control))
        Me.groupBox1.Controls.Add(DirectCast(Me.txtAccStatus, Control))
        Me.groupBox1.Controls.Add(DirectCast(Me.txtMapStatus, Control))
        Me.groupBox1.Controls.Add(DirectCast(Me.txtIdStatus, Control))
        Me.groupBox1.Controls.Add(DirectCast(Me.label8, Control))
        Me.groupBox1.Controls.Add(DirectCast(Me.label9, Control))
        Me.groupBox1.Controls.Add(DirectCast(Me.label10, Control))
        Me.groupBox1.Controls.Add(DirectCast(Me.label7, Control))
        Me.groupBox1.Controls.Add(DirectCast(Me.label6, Control))
        Me.groupBox1.Controls.Add(DirectCast(Me.label5, Control))
        Me.groupBox1.Controls.Add(DirectCast(Me.label4, Control))
        Me.groupBox1.Controls.Add(DirectCast(Me.label2, Control))
        Me.groupBox1.Location = New Point(9, 29)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New Size(347, 139)
        Me.groupBox1.TabIndex = 388
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "設定情報"
        Me.txtSubstid.Location = New Point(219, 89)
        Me.txtSubstid.Name = "txtSubstid"
        Me.txtSubstid.Size = New Size(80, 19)
        Me.txtSubstid.TabIndex = 338
        Me.txtSubstid.Text = "K1234"
        Me.txtMid.Location = New Point(67, 89)
        Me.txtMid.Name = "txtMid"
        Me.txtMid.Size = New Size(80, 19)
        Me.txtMid.TabIndex = 336
        Me.txtMid.Text = "K1234"
        Me.txtSlotCount.Location = New Point(67, 114)
        Me.txtSlotCount.Name = "txtSlotCount"
        Me.txtSlotCount.Size = New Size(80, 19)
        Me.txtSlotCount.TabIndex = 334
        Me.txtSlotCount.Text = "0"
        Me.txtSlotCount.TextAlign = HorizontalAlignment.Right
        Me.txtUsage.Location = New Point(67, 64)
        Me.txtUsage.Name = "txtUsage"
        Me.txtUsage.Size = New Size(80, 19)
        Me.txtUsage.TabIndex = 332
        Me.txtUsage.Text = "PRODUCT"
        Me.txtLocation.Location = New Point(219, 67)
        Me.txtLocation.Name = "txtLocation"
        Me.txtLocation.Size = New Size(80, 19)
        Me.txtLocation.TabIndex = 330
        Me.txtLocation.Text = "SOURCE"
        Me.txtAccStatus.Location = New Point(67, 39)
        Me.txtAccStatus.Name = "txtAccStatus"
        Me.txtAccStatus.Size = New Size(80, 19)
        Me.txtAccStatus.TabIndex = 328
        Me.txtAccStatus.Text = "0"
        Me.txtAccStatus.TextAlign = HorizontalAlignment.Right
        Me.txtMapStatus.Location = New Point(219, 14)
        Me.txtMapStatus.Name = "txtMapStatus"
        Me.txtMapStatus.Size = New Size(80, 19)
        Me.txtMapStatus.TabIndex = 326
        Me.txtMapStatus.Text = "0"
        Me.txtMapStatus.TextAlign = HorizontalAlignment.Right
        Me.txtIdStatus.Location = New Point(67, 14)
        Me.txtIdStatus.Name = "txtIdStatus"
        Me.txtIdStatus.Size = New Size(80, 19)
        Me.txtIdStatus.TabIndex = 324
        Me.txtIdStatus.Text = "0"
        Me.txtIdStatus.TextAlign = HorizontalAlignment.Right
        Me.label8.Location = New Point(163, 89)
        Me.label8.Name = "label8"
        Me.label8.Size = New Size(64, 16)
        Me.label8.TabIndex = 337
        Me.label8.Text = "SubstId"
        Me.label9.Location = New Point(11, 89)
        Me.label9.Name = "label9"
        Me.label9.Size = New Size(32, 16)
        Me.label9.TabIndex = 335
        Me.label9.Text = "Mid"
        Me.label10.Location = New Point(11, 114)
        Me.label10.Name = "label10"
        Me.label10.Size = New Size(56, 16)
        Me.label10.TabIndex = 333
        Me.label10.Text = "SlotCount"
        Me.label7.Location = New Point(13, 64)
        Me.label7.Name = "label7"
        Me.label7.Size = New Size(48, 16)
        Me.label7.TabIndex = 331
        Me.label7.Text = "Usage"
        Me.label6.Location = New Point(163, 67)
        Me.label6.Name = "label6"
        Me.label6.Size = New Size(56, 16)
        Me.label6.TabIndex = 329
        Me.label6.Text = "Location"
        Me.label5.Location = New Point(11, 39)
        Me.label5.Name = "label5"
        Me.label5.Size = New Size(64, 16)
        Me.label5.TabIndex = 327
        Me.label5.Text = "AccStatus"
        Me.label4.Location = New Point(163, 14)
        Me.label4.Name = "label4"
        Me.label4.Size = New Size(64, 16)
        Me.label4.TabIndex = 325
        Me.label4.Text = "MapStatus"
        Me.label2.Location = New Point(11, 14)
        Me.label2.Name = "label2"
        Me.label2.Size = New Size(48, 16)
        Me.label2.TabIndex = 323
        Me.label2.Text = "IdStatus"
        Me.AutoScaleDimensions = New SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = AutoScaleMode.Font
        Me.ClientSize = New Size(368, 509)
        Me.Controls.Add(DirectCast(Me.groupBox1, Control))
        Me.Controls.Add(DirectCast(Me.txtSlotPos, Control))
        Me.Controls.Add(DirectCast(Me.label12, Control))
        Me.Controls.Add(DirectCast(Me.label11, Control))
        Me.Controls.Add(DirectCast(Me.btnQuit, Control))
        Me.Controls.Add(DirectCast(Me.btnGetAccStatus, Control))
        Me.Controls.Add(DirectCast(Me.btnSetAccStatus, Control))
        Me.Controls.Add(DirectCast(Me.btnGetSlotMap, Control))
        Me.Controls.Add(DirectCast(Me.btnSetSlotMap, Control))
        Me.Controls.Add(DirectCast(Me.btnGetUsage, Control))
        Me.Controls.Add(DirectCast(Me.btnSetUsage, Control))
        Me.Controls.Add(DirectCast(Me.btnGetLocation, Control))
        Me.Controls.Add(DirectCast(Me.btnSetLocation, Control))
        Me.Controls.Add(DirectCast(Me.btnGetMapStatus, Control))
        Me.Controls.Add(DirectCast(Me.btnSetMapStatus, Control))
        Me.Controls.Add(DirectCast(Me.btnGetState, Control))
        Me.Controls.Add(DirectCast(Me.btnSetIdState, Control))
        Me.Controls.Add(DirectCast(Me.btnDelIno, Control))
        Me.Controls.Add(DirectCast(Me.btnGetInfo, Control))
        Me.Controls.Add(DirectCast(Me.btnSetInfo, Control))
        Me.Controls.Add(DirectCast(Me.btnAlloc, Control))
        Me.Controls.Add(DirectCast(Me.btnGetList, Control))
        Me.Controls.Add(DirectCast(Me.cbId, Control))
        Me.Controls.Add(DirectCast(Me.label1, Control))
        Me.Name = nameof(formCAR)
        Me.Text = nameof(formCAR)
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    
End Class
