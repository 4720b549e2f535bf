<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formRCP
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.label1 = New System.Windows.Forms.Label()
        Me.cbId = New System.Windows.Forms.ComboBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.txtRcpbody = New System.Windows.Forms.TextBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.txtParaName = New System.Windows.Forms.TextBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.txtParaVal = New System.Windows.Forms.TextBox()
        Me.btnAlloc = New System.Windows.Forms.Button()
        Me.btnGetList = New System.Windows.Forms.Button()
        Me.btnSetInfo = New System.Windows.Forms.Button()
        Me.btnGetInfo = New System.Windows.Forms.Button()
        Me.btnDelIno = New System.Windows.Forms.Button()
        Me.label5 = New System.Windows.Forms.Label()
        Me.cbState = New System.Windows.Forms.ComboBox()
        Me.btnSetState = New System.Windows.Forms.Button()
        Me.btnGetState = New System.Windows.Forms.Button()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(8, 10)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(64, 16)
        Me.label1.TabIndex = 0
        Me.label1.Text = "RCPID選択"
        '
        'cbId
        '
        Me.cbId.FormattingEnabled = True
        Me.cbId.Location = New System.Drawing.Point(76, 7)
        Me.cbId.Name = "cbId"
        Me.cbId.Size = New System.Drawing.Size(160, 20)
        Me.cbId.TabIndex = 1
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(8, 39)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(64, 16)
        Me.label2.TabIndex = 2
        Me.label2.Text = "rcpbody"
        '
        'txtRcpbody
        '
        Me.txtRcpbody.Location = New System.Drawing.Point(76, 36)
        Me.txtRcpbody.Name = "txtRcpbody"
        Me.txtRcpbody.Size = New System.Drawing.Size(160, 19)
        Me.txtRcpbody.TabIndex = 3
        '
        'label3
        '
        Me.label3.Location = New System.Drawing.Point(8, 64)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(64, 16)
        Me.label3.TabIndex = 4
        Me.label3.Text = "ﾊﾟﾗﾒｰﾀ名"
        '
        'txtParaName
        '
        Me.txtParaName.Location = New System.Drawing.Point(76, 61)
        Me.txtParaName.Name = "txtParaName"
        Me.txtParaName.Size = New System.Drawing.Size(160, 19)
        Me.txtParaName.TabIndex = 5
        '
        'label4
        '
        Me.label4.Location = New System.Drawing.Point(8, 89)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(64, 16)
        Me.label4.TabIndex = 6
        Me.label4.Text = "ﾊﾟﾗﾒｰﾀ値"
        '
        'txtParaVal
        '
        Me.txtParaVal.Location = New System.Drawing.Point(76, 86)
        Me.txtParaVal.Name = "txtParaVal"
        Me.txtParaVal.Size = New System.Drawing.Size(160, 19)
        Me.txtParaVal.TabIndex = 7
        '
        'btnAlloc
        '
        Me.btnAlloc.Location = New System.Drawing.Point(8, 116)
        Me.btnAlloc.Name = "btnAlloc"
        Me.btnAlloc.Size = New System.Drawing.Size(104, 23)
        Me.btnAlloc.TabIndex = 8
        Me.btnAlloc.Text = "新規ID割り当て"
        Me.btnAlloc.UseVisualStyleBackColor = True
        '
        'btnGetList
        '
        Me.btnGetList.Location = New System.Drawing.Point(128, 116)
        Me.btnGetList.Name = "btnGetList"
        Me.btnGetList.Size = New System.Drawing.Size(104, 23)
        Me.btnGetList.TabIndex = 9
        Me.btnGetList.Text = "IDﾘｽﾄ表示"
        Me.btnGetList.UseVisualStyleBackColor = True
        '
        'btnSetInfo
        '
        Me.btnSetInfo.Location = New System.Drawing.Point(8, 145)
        Me.btnSetInfo.Name = "btnSetInfo"
        Me.btnSetInfo.Size = New System.Drawing.Size(104, 23)
        Me.btnSetInfo.TabIndex = 10
        Me.btnSetInfo.Text = "RCP情報設定"
        Me.btnSetInfo.UseVisualStyleBackColor = True
        '
        'btnGetInfo
        '
        Me.btnGetInfo.Location = New System.Drawing.Point(128, 145)
        Me.btnGetInfo.Name = "btnGetInfo"
        Me.btnGetInfo.Size = New System.Drawing.Size(104, 23)
        Me.btnGetInfo.TabIndex = 11
        Me.btnGetInfo.Text = "RCP情報取得"
        Me.btnGetInfo.UseVisualStyleBackColor = True
        '
        'btnDelIno
        '
        Me.btnDelIno.Location = New System.Drawing.Point(8, 174)
        Me.btnDelIno.Name = "btnDelIno"
        Me.btnDelIno.Size = New System.Drawing.Size(104, 23)
        Me.btnDelIno.TabIndex = 12
        Me.btnDelIno.Text = "RCPID削除"
        Me.btnDelIno.UseVisualStyleBackColor = True
        '
        'label5
        '
        Me.label5.Location = New System.Drawing.Point(8, 206)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(64, 16)
        Me.label5.TabIndex = 13
        Me.label5.Text = "state"
        '
        'cbState
        '
        Me.cbState.FormattingEnabled = True
        Me.cbState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbState.Items.AddRange(New Object() {"0 SETUP", "1 READY", "2 SELECTING", "3 STOP"})
        Me.cbState.Location = New System.Drawing.Point(76, 203)
        Me.cbState.Name = "cbState"
        Me.cbState.Size = New System.Drawing.Size(160, 20)
        Me.cbState.TabIndex = 14
        '
        'btnSetState
        '
        Me.btnSetState.Location = New System.Drawing.Point(8, 230)
        Me.btnSetState.Name = "btnSetState"
        Me.btnSetState.Size = New System.Drawing.Size(104, 23)
        Me.btnSetState.TabIndex = 15
        Me.btnSetState.Text = "State設定"
        Me.btnSetState.UseVisualStyleBackColor = True
        '
        'btnGetState
        '
        Me.btnGetState.Location = New System.Drawing.Point(128, 230)
        Me.btnGetState.Name = "btnGetState"
        Me.btnGetState.Size = New System.Drawing.Size(104, 23)
        Me.btnGetState.TabIndex = 16
        Me.btnGetState.Text = "State取得"
        Me.btnGetState.UseVisualStyleBackColor = True
        '
        'btnQuit
        '
        Me.btnQuit.Location = New System.Drawing.Point(185, 266)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(51, 23)
        Me.btnQuit.TabIndex = 17
        Me.btnQuit.Text = "閉じる"
        Me.btnQuit.UseVisualStyleBackColor = True
        '
        'formRCP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(244, 296)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnGetState)
        Me.Controls.Add(Me.btnSetState)
        Me.Controls.Add(Me.cbState)
        Me.Controls.Add(Me.label5)
        Me.Controls.Add(Me.btnDelIno)
        Me.Controls.Add(Me.btnGetInfo)
        Me.Controls.Add(Me.btnSetInfo)
        Me.Controls.Add(Me.btnGetList)
        Me.Controls.Add(Me.btnAlloc)
        Me.Controls.Add(Me.txtParaVal)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.txtParaName)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.txtRcpbody)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.cbId)
        Me.Controls.Add(Me.label1)
        Me.Name = "formRCP"
        Me.Text = "RCP"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents cbId As System.Windows.Forms.ComboBox
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents txtRcpbody As System.Windows.Forms.TextBox
    Friend WithEvents label3 As System.Windows.Forms.Label
    Friend WithEvents txtParaName As System.Windows.Forms.TextBox
    Friend WithEvents label4 As System.Windows.Forms.Label
    Friend WithEvents txtParaVal As System.Windows.Forms.TextBox
    Friend WithEvents btnAlloc As System.Windows.Forms.Button
    Friend WithEvents btnGetList As System.Windows.Forms.Button
    Friend WithEvents btnSetInfo As System.Windows.Forms.Button
    Friend WithEvents btnGetInfo As System.Windows.Forms.Button
    Friend WithEvents btnDelIno As System.Windows.Forms.Button
    Friend WithEvents label5 As System.Windows.Forms.Label
    Friend WithEvents cbState As System.Windows.Forms.ComboBox
    Friend WithEvents btnSetState As System.Windows.Forms.Button
    Friend WithEvents btnGetState As System.Windows.Forms.Button
    Friend WithEvents btnQuit As System.Windows.Forms.Button
End Class
