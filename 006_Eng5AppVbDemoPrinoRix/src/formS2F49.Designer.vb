<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formS2F49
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
        Me.label9 = New System.Windows.Forms.Label
        Me.label8 = New System.Windows.Forms.Label
        Me.label7 = New System.Windows.Forms.Label
        Me.txtCountX = New System.Windows.Forms.TextBox
        Me.label6 = New System.Windows.Forms.Label
        Me.groupBox1 = New System.Windows.Forms.GroupBox
        Me.labV6 = New System.Windows.Forms.Label
        Me.txtCpVal6 = New System.Windows.Forms.TextBox
        Me.txtCpVal5 = New System.Windows.Forms.TextBox
        Me.labV5 = New System.Windows.Forms.Label
        Me.txtCpVal4 = New System.Windows.Forms.TextBox
        Me.labV4 = New System.Windows.Forms.Label
        Me.labV3 = New System.Windows.Forms.Label
        Me.txtCpVal3 = New System.Windows.Forms.TextBox
        Me.txtCpVal2 = New System.Windows.Forms.TextBox
        Me.labV2 = New System.Windows.Forms.Label
        Me.txtCpVal = New System.Windows.Forms.TextBox
        Me.labV = New System.Windows.Forms.Label
        Me.btnQuit = New System.Windows.Forms.Button
        Me.btnSend = New System.Windows.Forms.Button
        Me.label5 = New System.Windows.Forms.Label
        Me.cbCarid = New System.Windows.Forms.ComboBox
        Me.txtObjSpec = New System.Windows.Forms.TextBox
        Me.cbCpName = New System.Windows.Forms.ComboBox
        Me.btnCmdSet = New System.Windows.Forms.Button
        Me.label1 = New System.Windows.Forms.Label
        Me.cbCmd = New System.Windows.Forms.ComboBox
        Me.label4 = New System.Windows.Forms.Label
        Me.label3 = New System.Windows.Forms.Label
        Me.txtCount = New System.Windows.Forms.TextBox
        Me.btnCpName = New System.Windows.Forms.Button
        Me.label2 = New System.Windows.Forms.Label
        Me.groupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'label9
        '
        Me.label9.AutoSize = True
        Me.label9.Location = New System.Drawing.Point(220, 181)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(104, 12)
        Me.label9.TabIndex = 53
        Me.label9.Text = "（自動的に進みます）"
        '
        'label8
        '
        Me.label8.AutoSize = True
        Me.label8.Location = New System.Drawing.Point(29, 70)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(299, 12)
        Me.label8.TabIndex = 52
        Me.label8.Text = "Remote Commandを選択し、順にﾊﾟﾗﾒｰﾀを設定してください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'label7
        '
        Me.label7.AutoSize = True
        Me.label7.Location = New System.Drawing.Point(147, 135)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(102, 12)
        Me.label7.TabIndex = 51
        Me.label7.Text = "設定済みﾊﾟﾗﾒｰﾀ数"
        '
        'txtCountX
        '
        Me.txtCountX.Location = New System.Drawing.Point(255, 132)
        Me.txtCountX.Name = "txtCountX"
        Me.txtCountX.Size = New System.Drawing.Size(29, 19)
        Me.txtCountX.TabIndex = 50
        '
        'label6
        '
        Me.label6.AutoSize = True
        Me.label6.Location = New System.Drawing.Point(91, 181)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(109, 12)
        Me.label6.TabIndex = 49
        Me.label6.Text = "（変えないでください。）"
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.labV6)
        Me.groupBox1.Controls.Add(Me.txtCpVal6)
        Me.groupBox1.Controls.Add(Me.txtCpVal5)
        Me.groupBox1.Controls.Add(Me.labV5)
        Me.groupBox1.Controls.Add(Me.txtCpVal4)
        Me.groupBox1.Controls.Add(Me.labV4)
        Me.groupBox1.Controls.Add(Me.labV3)
        Me.groupBox1.Controls.Add(Me.txtCpVal3)
        Me.groupBox1.Controls.Add(Me.txtCpVal2)
        Me.groupBox1.Controls.Add(Me.labV2)
        Me.groupBox1.Controls.Add(Me.txtCpVal)
        Me.groupBox1.Controls.Add(Me.labV)
        Me.groupBox1.Location = New System.Drawing.Point(10, 206)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(318, 214)
        Me.groupBox1.TabIndex = 48
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "CpName CpVal"
        '
        'labV6
        '
        Me.labV6.AutoSize = True
        Me.labV6.Location = New System.Drawing.Point(7, 176)
        Me.labV6.Name = "labV6"
        Me.labV6.Size = New System.Drawing.Size(39, 12)
        Me.labV6.TabIndex = 37
        Me.labV6.Text = "CpVa6"
        '
        'txtCpVal6
        '
        Me.txtCpVal6.Location = New System.Drawing.Point(99, 176)
        Me.txtCpVal6.Name = "txtCpVal6"
        Me.txtCpVal6.Size = New System.Drawing.Size(198, 19)
        Me.txtCpVal6.TabIndex = 36
        '
        'txtCpVal5
        '
        Me.txtCpVal5.Location = New System.Drawing.Point(99, 144)
        Me.txtCpVal5.Name = "txtCpVal5"
        Me.txtCpVal5.Size = New System.Drawing.Size(198, 19)
        Me.txtCpVal5.TabIndex = 35
        '
        'labV5
        '
        Me.labV5.AutoSize = True
        Me.labV5.Location = New System.Drawing.Point(7, 146)
        Me.labV5.Name = "labV5"
        Me.labV5.Size = New System.Drawing.Size(39, 12)
        Me.labV5.TabIndex = 34
        Me.labV5.Text = "CpVa5"
        '
        'txtCpVal4
        '
        Me.txtCpVal4.Location = New System.Drawing.Point(99, 112)
        Me.txtCpVal4.Name = "txtCpVal4"
        Me.txtCpVal4.Size = New System.Drawing.Size(198, 19)
        Me.txtCpVal4.TabIndex = 33
        '
        'labV4
        '
        Me.labV4.AutoSize = True
        Me.labV4.Location = New System.Drawing.Point(7, 115)
        Me.labV4.Name = "labV4"
        Me.labV4.Size = New System.Drawing.Size(42, 12)
        Me.labV4.TabIndex = 32
        Me.labV4.Text = "CpVal4"
        '
        'labV3
        '
        Me.labV3.AutoSize = True
        Me.labV3.Location = New System.Drawing.Point(7, 82)
        Me.labV3.Name = "labV3"
        Me.labV3.Size = New System.Drawing.Size(39, 12)
        Me.labV3.TabIndex = 31
        Me.labV3.Text = "CpVa3"
        '
        'txtCpVal3
        '
        Me.txtCpVal3.Location = New System.Drawing.Point(99, 80)
        Me.txtCpVal3.Name = "txtCpVal3"
        Me.txtCpVal3.Size = New System.Drawing.Size(198, 19)
        Me.txtCpVal3.TabIndex = 30
        '
        'txtCpVal2
        '
        Me.txtCpVal2.Location = New System.Drawing.Point(99, 49)
        Me.txtCpVal2.Name = "txtCpVal2"
        Me.txtCpVal2.Size = New System.Drawing.Size(198, 19)
        Me.txtCpVal2.TabIndex = 29
        '
        'labV2
        '
        Me.labV2.AutoSize = True
        Me.labV2.Location = New System.Drawing.Point(7, 51)
        Me.labV2.Name = "labV2"
        Me.labV2.Size = New System.Drawing.Size(42, 12)
        Me.labV2.TabIndex = 28
        Me.labV2.Text = "CpVal2"
        '
        'txtCpVal
        '
        Me.txtCpVal.Location = New System.Drawing.Point(99, 19)
        Me.txtCpVal.Name = "txtCpVal"
        Me.txtCpVal.Size = New System.Drawing.Size(198, 19)
        Me.txtCpVal.TabIndex = 27
        '
        'labV
        '
        Me.labV.AutoSize = True
        Me.labV.Location = New System.Drawing.Point(7, 23)
        Me.labV.Name = "labV"
        Me.labV.Size = New System.Drawing.Size(36, 12)
        Me.labV.TabIndex = 26
        Me.labV.Text = "CpVal"
        '
        'btnQuit
        '
        Me.btnQuit.Location = New System.Drawing.Point(243, 426)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(61, 21)
        Me.btnQuit.TabIndex = 47
        Me.btnQuit.Text = "閉じる"
        Me.btnQuit.UseVisualStyleBackColor = True
        '
        'btnSend
        '
        Me.btnSend.Location = New System.Drawing.Point(68, 426)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(78, 21)
        Me.btnSend.TabIndex = 46
        Me.btnSend.Text = "S2F49送信"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Location = New System.Drawing.Point(3, 7)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(49, 12)
        Me.label5.TabIndex = 45
        Me.label5.Text = "CarrierId"
        '
        'cbCarid
        '
        Me.cbCarid.FormattingEnabled = True
        Me.cbCarid.Items.AddRange(New Object() {"PP-Select", "PP-Start"})
        Me.cbCarid.Location = New System.Drawing.Point(87, 4)
        Me.cbCarid.Name = "cbCarid"
        Me.cbCarid.Size = New System.Drawing.Size(162, 20)
        Me.cbCarid.TabIndex = 44
        '
        'txtObjSpec
        '
        Me.txtObjSpec.Location = New System.Drawing.Point(86, 34)
        Me.txtObjSpec.Name = "txtObjSpec"
        Me.txtObjSpec.Size = New System.Drawing.Size(163, 19)
        Me.txtObjSpec.TabIndex = 43
        '
        'cbCpName
        '
        Me.cbCpName.FormattingEnabled = True
        Me.cbCpName.Items.AddRange(New Object() {"ABORT", "CANCEL", "INFOUPDATE", "PAUSE", "RESUME", "STAGE", "STAGEDELETE", "TRANSFER"})
        Me.cbCpName.Location = New System.Drawing.Point(86, 158)
        Me.cbCpName.Name = "cbCpName"
        Me.cbCpName.Size = New System.Drawing.Size(128, 20)
        Me.cbCpName.TabIndex = 37
        '
        'btnCmdSet
        '
        Me.btnCmdSet.Location = New System.Drawing.Point(230, 97)
        Me.btnCmdSet.Name = "btnCmdSet"
        Me.btnCmdSet.Size = New System.Drawing.Size(74, 19)
        Me.btnCmdSet.TabIndex = 36
        Me.btnCmdSet.Text = "ｺﾏﾝﾄﾞ確定"
        Me.btnCmdSet.UseVisualStyleBackColor = True
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(0, 98)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(67, 24)
        Me.label1.TabIndex = 35
        Me.label1.Text = "Remote " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "   Command" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'cbCmd
        '
        Me.cbCmd.FormattingEnabled = True
        Me.cbCmd.Items.AddRange(New Object() {"ABORT", "CANCEL", "INFOUPDATE", "PAUSE", "RESUME", "STAGE", "STAGEDELETE", "TRANSFER", "PP_SELECT", "START", "STOP"})
        Me.cbCmd.Location = New System.Drawing.Point(86, 94)
        Me.cbCmd.Name = "cbCmd"
        Me.cbCmd.Size = New System.Drawing.Size(128, 20)
        Me.cbCmd.TabIndex = 34
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(4, 35)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(47, 12)
        Me.label4.TabIndex = 42
        Me.label4.Text = "ObjSpec"
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(38, 132)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(55, 12)
        Me.label3.TabIndex = 41
        Me.label3.Text = "ﾊﾟﾗﾒｰﾀ数"
        '
        'txtCount
        '
        Me.txtCount.Location = New System.Drawing.Point(99, 129)
        Me.txtCount.Name = "txtCount"
        Me.txtCount.Size = New System.Drawing.Size(29, 19)
        Me.txtCount.TabIndex = 40
        '
        'btnCpName
        '
        Me.btnCpName.Location = New System.Drawing.Point(230, 159)
        Me.btnCpName.Name = "btnCpName"
        Me.btnCpName.Size = New System.Drawing.Size(85, 19)
        Me.btnCpName.TabIndex = 39
        Me.btnCpName.Text = "ﾊﾟﾗﾒｰﾀ追加"
        Me.btnCpName.UseVisualStyleBackColor = True
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(1, 166)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(48, 12)
        Me.label2.TabIndex = 38
        Me.label2.Text = "CpName"
        '
        'formS2F49
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(330, 450)
        Me.Controls.Add(Me.label9)
        Me.Controls.Add(Me.label8)
        Me.Controls.Add(Me.label7)
        Me.Controls.Add(Me.txtCountX)
        Me.Controls.Add(Me.label6)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnSend)
        Me.Controls.Add(Me.label5)
        Me.Controls.Add(Me.cbCarid)
        Me.Controls.Add(Me.txtObjSpec)
        Me.Controls.Add(Me.cbCpName)
        Me.Controls.Add(Me.btnCmdSet)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.cbCmd)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.txtCount)
        Me.Controls.Add(Me.btnCpName)
        Me.Controls.Add(Me.label2)
        Me.Name = "formS2F49"
        Me.Text = "formS2F49"
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents label9 As System.Windows.Forms.Label
    Private WithEvents label8 As System.Windows.Forms.Label
    Private WithEvents label7 As System.Windows.Forms.Label
    Private WithEvents txtCountX As System.Windows.Forms.TextBox
    Private WithEvents label6 As System.Windows.Forms.Label
    Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents labV6 As System.Windows.Forms.Label
    Private WithEvents txtCpVal6 As System.Windows.Forms.TextBox
    Private WithEvents txtCpVal5 As System.Windows.Forms.TextBox
    Private WithEvents labV5 As System.Windows.Forms.Label
    Private WithEvents txtCpVal4 As System.Windows.Forms.TextBox
    Private WithEvents labV4 As System.Windows.Forms.Label
    Private WithEvents labV3 As System.Windows.Forms.Label
    Private WithEvents txtCpVal3 As System.Windows.Forms.TextBox
    Private WithEvents txtCpVal2 As System.Windows.Forms.TextBox
    Private WithEvents labV2 As System.Windows.Forms.Label
    Private WithEvents txtCpVal As System.Windows.Forms.TextBox
    Private WithEvents labV As System.Windows.Forms.Label
    Private WithEvents btnQuit As System.Windows.Forms.Button
    Private WithEvents btnSend As System.Windows.Forms.Button
    Private WithEvents label5 As System.Windows.Forms.Label
    Private WithEvents cbCarid As System.Windows.Forms.ComboBox
    Private WithEvents txtObjSpec As System.Windows.Forms.TextBox
    Private WithEvents cbCpName As System.Windows.Forms.ComboBox
    Private WithEvents btnCmdSet As System.Windows.Forms.Button
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents cbCmd As System.Windows.Forms.ComboBox
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents txtCount As System.Windows.Forms.TextBox
    Private WithEvents btnCpName As System.Windows.Forms.Button
    Private WithEvents label2 As System.Windows.Forms.Label
End Class
