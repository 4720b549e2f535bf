<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formS10F1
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
        Me.btnErase = New System.Windows.Forms.Button()
        Me.txtMsgs = New System.Windows.Forms.TextBox()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnSendS10F5 = New System.Windows.Forms.Button()
        Me.btnSendS10F3 = New System.Windows.Forms.Button()
        Me.label2 = New System.Windows.Forms.Label()
        Me.cbTid = New System.Windows.Forms.ComboBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.txtMsg = New System.Windows.Forms.TextBox()
        Me.btnSendS10F1 = New System.Windows.Forms.Button()
        Me.timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.txtCount = New System.Windows.Forms.TextBox()
        Me.btnEnable = New System.Windows.Forms.Button()
        Me.btnDisable = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnErase
        '
        Me.btnErase.Location = New System.Drawing.Point(1, 129)
        Me.btnErase.Name = "btnErase"
        Me.btnErase.Size = New System.Drawing.Size(61, 21)
        Me.btnErase.TabIndex = 115
        Me.btnErase.Text = "消去"
        Me.btnErase.UseVisualStyleBackColor = True
        '
        'txtMsgs
        '
        Me.txtMsgs.Location = New System.Drawing.Point(66, 79)
        Me.txtMsgs.Multiline = True
        Me.txtMsgs.Name = "txtMsgs"
        Me.txtMsgs.Size = New System.Drawing.Size(328, 155)
        Me.txtMsgs.TabIndex = 114
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(1, 78)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(61, 21)
        Me.btnAdd.TabIndex = 113
        Me.btnAdd.Text = "Msg追加"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnSendS10F5
        '
        Me.btnSendS10F5.Location = New System.Drawing.Point(214, 251)
        Me.btnSendS10F5.Name = "btnSendS10F5"
        Me.btnSendS10F5.Size = New System.Drawing.Size(79, 24)
        Me.btnSendS10F5.TabIndex = 112
        Me.btnSendS10F5.Text = "S10F5送信"
        '
        'btnSendS10F3
        '
        Me.btnSendS10F3.Location = New System.Drawing.Point(118, 251)
        Me.btnSendS10F3.Name = "btnSendS10F3"
        Me.btnSendS10F3.Size = New System.Drawing.Size(79, 24)
        Me.btnSendS10F3.TabIndex = 111
        Me.btnSendS10F3.Text = "S10F3送信"
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(12, 4)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(48, 16)
        Me.label2.TabIndex = 110
        Me.label2.Text = "端末ID"
        '
        'cbTid
        '
        Me.cbTid.FormattingEnabled = True
        Me.cbTid.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
        Me.cbTid.Location = New System.Drawing.Point(66, 4)
        Me.cbTid.Name = "cbTid"
        Me.cbTid.Size = New System.Drawing.Size(71, 20)
        Me.cbTid.TabIndex = 109
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(14, 55)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(48, 16)
        Me.label1.TabIndex = 108
        Me.label1.Text = "ﾒｯｾ-ｼﾞ"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(330, 251)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(64, 24)
        Me.btnCancel.TabIndex = 107
        Me.btnCancel.Text = "閉じる"
        '
        'txtMsg
        '
        Me.txtMsg.Location = New System.Drawing.Point(66, 52)
        Me.txtMsg.Name = "txtMsg"
        Me.txtMsg.Size = New System.Drawing.Size(328, 19)
        Me.txtMsg.TabIndex = 106
        Me.txtMsg.Text = "This is a test message."
        '
        'btnSendS10F1
        '
        Me.btnSendS10F1.Location = New System.Drawing.Point(16, 251)
        Me.btnSendS10F1.Name = "btnSendS10F1"
        Me.btnSendS10F1.Size = New System.Drawing.Size(79, 24)
        Me.btnSendS10F1.TabIndex = 105
        Me.btnSendS10F1.Text = "S10F1送信"
        '
        'timer1
        '
        '
        'txtCount
        '
        Me.txtCount.Location = New System.Drawing.Point(349, 8)
        Me.txtCount.Name = "txtCount"
        Me.txtCount.Size = New System.Drawing.Size(44, 19)
        Me.txtCount.TabIndex = 118
        '
        'btnEnable
        '
        Me.btnEnable.Location = New System.Drawing.Point(247, 6)
        Me.btnEnable.Name = "btnEnable"
        Me.btnEnable.Size = New System.Drawing.Size(96, 23)
        Me.btnEnable.TabIndex = 117
        Me.btnEnable.Text = "S10F3連続送信"
        '
        'btnDisable
        '
        Me.btnDisable.Location = New System.Drawing.Point(143, 6)
        Me.btnDisable.Name = "btnDisable"
        Me.btnDisable.Size = New System.Drawing.Size(98, 23)
        Me.btnDisable.TabIndex = 116
        Me.btnDisable.Text = "S10F3送信停止"
        '
        'formS10F1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(399, 277)
        Me.Controls.Add(Me.btnErase)
        Me.Controls.Add(Me.txtMsgs)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.btnSendS10F5)
        Me.Controls.Add(Me.btnSendS10F3)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.cbTid)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.txtMsg)
        Me.Controls.Add(Me.btnSendS10F1)
        Me.Controls.Add(Me.txtCount)
        Me.Controls.Add(Me.btnEnable)
        Me.Controls.Add(Me.btnDisable)
        Me.Name = "formS10F1"
        Me.Text = "formS10Fx"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents btnErase As System.Windows.Forms.Button
    Private WithEvents txtMsgs As System.Windows.Forms.TextBox
    Private WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnSendS10F5 As System.Windows.Forms.Button
    Friend WithEvents btnSendS10F3 As System.Windows.Forms.Button
    Friend WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents cbTid As System.Windows.Forms.ComboBox
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtMsg As System.Windows.Forms.TextBox
    Friend WithEvents btnSendS10F1 As System.Windows.Forms.Button
    Private WithEvents timer1 As System.Windows.Forms.Timer
    Friend WithEvents txtCount As System.Windows.Forms.TextBox
    Friend WithEvents btnEnable As System.Windows.Forms.Button
    Friend WithEvents btnDisable As System.Windows.Forms.Button

End Class
