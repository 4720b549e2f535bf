<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formSendReq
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
        Me.components = New System.ComponentModel.Container()
        Me.btnS2F31 = New System.Windows.Forms.Button()
        Me.btnS1F13 = New System.Windows.Forms.Button()
        Me.btnS1F1 = New System.Windows.Forms.Button()
        Me.groupBox4 = New System.Windows.Forms.GroupBox()
        Me.btnS2F17 = New System.Windows.Forms.Button()
        Me.timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.button1 = New System.Windows.Forms.Button()
        Me.label3 = New System.Windows.Forms.Label()
        Me.cbOnOff = New System.Windows.Forms.ComboBox()
        Me.cbAlid = New System.Windows.Forms.ComboBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.label4 = New System.Windows.Forms.Label()
        Me.txtCount = New System.Windows.Forms.TextBox()
        Me.btnMsgSend = New System.Windows.Forms.Button()
        Me.groupBox3 = New System.Windows.Forms.GroupBox()
        Me.button2 = New System.Windows.Forms.Button()
        Me.groupBox2 = New System.Windows.Forms.GroupBox()
        Me.cbPpid = New System.Windows.Forms.ComboBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.btnS7F5 = New System.Windows.Forms.Button()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.groupBox4.SuspendLayout()
        Me.groupBox3.SuspendLayout()
        Me.groupBox2.SuspendLayout()
        Me.groupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnS2F31
        '
        Me.btnS2F31.BackColor = System.Drawing.SystemColors.Control
        Me.btnS2F31.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnS2F31.Location = New System.Drawing.Point(96, 52)
        Me.btnS2F31.Name = "btnS2F31"
        Me.btnS2F31.Size = New System.Drawing.Size(83, 23)
        Me.btnS2F31.TabIndex = 80
        Me.btnS2F31.Text = "S2F31送信"
        Me.btnS2F31.UseVisualStyleBackColor = False
        '
        'btnS1F13
        '
        Me.btnS1F13.BackColor = System.Drawing.SystemColors.Control
        Me.btnS1F13.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnS1F13.Location = New System.Drawing.Point(95, 18)
        Me.btnS1F13.Name = "btnS1F13"
        Me.btnS1F13.Size = New System.Drawing.Size(83, 23)
        Me.btnS1F13.TabIndex = 79
        Me.btnS1F13.Text = "S1F13送信"
        Me.btnS1F13.UseVisualStyleBackColor = False
        '
        'btnS1F1
        '
        Me.btnS1F1.BackColor = System.Drawing.SystemColors.Control
        Me.btnS1F1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnS1F1.Location = New System.Drawing.Point(6, 18)
        Me.btnS1F1.Name = "btnS1F1"
        Me.btnS1F1.Size = New System.Drawing.Size(83, 23)
        Me.btnS1F1.TabIndex = 77
        Me.btnS1F1.Text = "S1F1送信"
        Me.btnS1F1.UseVisualStyleBackColor = False
        '
        'groupBox4
        '
        Me.groupBox4.Controls.Add(Me.btnS2F31)
        Me.groupBox4.Controls.Add(Me.btnS1F13)
        Me.groupBox4.Controls.Add(Me.btnS2F17)
        Me.groupBox4.Controls.Add(Me.btnS1F1)
        Me.groupBox4.Location = New System.Drawing.Point(275, 6)
        Me.groupBox4.Name = "groupBox4"
        Me.groupBox4.Size = New System.Drawing.Size(185, 188)
        Me.groupBox4.TabIndex = 112
        Me.groupBox4.TabStop = False
        Me.groupBox4.Text = "S1F1送信例"
        '
        'btnS2F17
        '
        Me.btnS2F17.BackColor = System.Drawing.SystemColors.Control
        Me.btnS2F17.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnS2F17.Location = New System.Drawing.Point(6, 52)
        Me.btnS2F17.Name = "btnS2F17"
        Me.btnS2F17.Size = New System.Drawing.Size(83, 23)
        Me.btnS2F17.TabIndex = 78
        Me.btnS2F17.Text = "S2F17送信"
        Me.btnS2F17.UseVisualStyleBackColor = False
        '
        'timer1
        '
        '
        'button1
        '
        Me.button1.BackColor = System.Drawing.SystemColors.Control
        Me.button1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.button1.Location = New System.Drawing.Point(168, 18)
        Me.button1.Name = "button1"
        Me.button1.Size = New System.Drawing.Size(83, 23)
        Me.button1.TabIndex = 104
        Me.button1.Text = "S6F11送信"
        Me.button1.UseVisualStyleBackColor = False
        '
        'label3
        '
        Me.label3.Location = New System.Drawing.Point(6, 43)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(64, 16)
        Me.label3.TabIndex = 110
        Me.label3.Text = "復旧/発生"
        '
        'cbOnOff
        '
        Me.cbOnOff.Items.AddRange(New Object() {"復旧(0)", "発生(1)"})
        Me.cbOnOff.Location = New System.Drawing.Point(76, 40)
        Me.cbOnOff.Name = "cbOnOff"
        Me.cbOnOff.Size = New System.Drawing.Size(72, 20)
        Me.cbOnOff.TabIndex = 109
        '
        'cbAlid
        '
        Me.cbAlid.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbAlid.Items.AddRange(New Object() {"Off(0)", "On (1)"})
        Me.cbAlid.Location = New System.Drawing.Point(74, 15)
        Me.cbAlid.Name = "cbAlid"
        Me.cbAlid.Size = New System.Drawing.Size(186, 20)
        Me.cbAlid.TabIndex = 79
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(33, 15)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(32, 16)
        Me.label2.TabIndex = 78
        Me.label2.Text = "ALID"
        '
        'label4
        '
        Me.label4.Location = New System.Drawing.Point(72, 31)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(44, 16)
        Me.label4.TabIndex = 108
        Me.label4.Text = "回数"
        '
        'txtCount
        '
        Me.txtCount.Location = New System.Drawing.Point(58, 50)
        Me.txtCount.Name = "txtCount"
        Me.txtCount.Size = New System.Drawing.Size(58, 19)
        Me.txtCount.TabIndex = 107
        Me.txtCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnMsgSend
        '
        Me.btnMsgSend.BackColor = System.Drawing.SystemColors.Control
        Me.btnMsgSend.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMsgSend.Location = New System.Drawing.Point(168, 52)
        Me.btnMsgSend.Name = "btnMsgSend"
        Me.btnMsgSend.Size = New System.Drawing.Size(83, 23)
        Me.btnMsgSend.TabIndex = 77
        Me.btnMsgSend.Text = "S5F1送信"
        Me.btnMsgSend.UseVisualStyleBackColor = False
        '
        'groupBox3
        '
        Me.groupBox3.Controls.Add(Me.button2)
        Me.groupBox3.Controls.Add(Me.label4)
        Me.groupBox3.Controls.Add(Me.txtCount)
        Me.groupBox3.Controls.Add(Me.button1)
        Me.groupBox3.Location = New System.Drawing.Point(3, 200)
        Me.groupBox3.Name = "groupBox3"
        Me.groupBox3.Size = New System.Drawing.Size(266, 91)
        Me.groupBox3.TabIndex = 111
        Me.groupBox3.TabStop = False
        Me.groupBox3.Text = "S6F11送信例"
        '
        'button2
        '
        Me.button2.BackColor = System.Drawing.SystemColors.Control
        Me.button2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.button2.Location = New System.Drawing.Point(168, 50)
        Me.button2.Name = "button2"
        Me.button2.Size = New System.Drawing.Size(83, 23)
        Me.button2.TabIndex = 109
        Me.button2.Text = "停止"
        Me.button2.UseVisualStyleBackColor = False
        '
        'groupBox2
        '
        Me.groupBox2.Controls.Add(Me.label3)
        Me.groupBox2.Controls.Add(Me.cbOnOff)
        Me.groupBox2.Controls.Add(Me.cbAlid)
        Me.groupBox2.Controls.Add(Me.label2)
        Me.groupBox2.Controls.Add(Me.btnMsgSend)
        Me.groupBox2.Location = New System.Drawing.Point(3, 6)
        Me.groupBox2.Name = "groupBox2"
        Me.groupBox2.Size = New System.Drawing.Size(266, 91)
        Me.groupBox2.TabIndex = 110
        Me.groupBox2.TabStop = False
        Me.groupBox2.Text = "S5F1送信例"
        '
        'cbPpid
        '
        Me.cbPpid.Location = New System.Drawing.Point(74, 16)
        Me.cbPpid.Name = "cbPpid"
        Me.cbPpid.Size = New System.Drawing.Size(186, 20)
        Me.cbPpid.TabIndex = 106
        Me.cbPpid.Text = "comboBox1"
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(33, 16)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(44, 20)
        Me.label1.TabIndex = 105
        Me.label1.Text = "PPID"
        '
        'btnS7F5
        '
        Me.btnS7F5.BackColor = System.Drawing.SystemColors.Control
        Me.btnS7F5.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnS7F5.Location = New System.Drawing.Point(168, 50)
        Me.btnS7F5.Name = "btnS7F5"
        Me.btnS7F5.Size = New System.Drawing.Size(83, 23)
        Me.btnS7F5.TabIndex = 104
        Me.btnS7F5.Text = "S7F5送信"
        Me.btnS7F5.UseVisualStyleBackColor = False
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.cbPpid)
        Me.groupBox1.Controls.Add(Me.label1)
        Me.groupBox1.Controls.Add(Me.btnS7F5)
        Me.groupBox1.Location = New System.Drawing.Point(3, 103)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(266, 91)
        Me.groupBox1.TabIndex = 109
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "S7F5送信例"
        '
        'btnQuit
        '
        Me.btnQuit.Location = New System.Drawing.Point(197, 297)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(72, 20)
        Me.btnQuit.TabIndex = 108
        Me.btnQuit.Text = "閉じる"
        Me.btnQuit.UseVisualStyleBackColor = True
        '
        'formSendReq
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(467, 320)
        Me.Controls.Add(Me.groupBox4)
        Me.Controls.Add(Me.groupBox3)
        Me.Controls.Add(Me.groupBox2)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.btnQuit)
        Me.Name = "formSendReq"
        Me.Text = "formSendReq"
        Me.groupBox4.ResumeLayout(False)
        Me.groupBox3.ResumeLayout(False)
        Me.groupBox3.PerformLayout()
        Me.groupBox2.ResumeLayout(False)
        Me.groupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnS2F31 As System.Windows.Forms.Button
    Friend WithEvents btnS1F13 As System.Windows.Forms.Button
    Friend WithEvents btnS1F1 As System.Windows.Forms.Button
    Private WithEvents groupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents btnS2F17 As System.Windows.Forms.Button
    Private WithEvents timer1 As System.Windows.Forms.Timer
    Friend WithEvents button1 As System.Windows.Forms.Button
    Friend WithEvents label3 As System.Windows.Forms.Label
    Friend WithEvents cbOnOff As System.Windows.Forms.ComboBox
    Friend WithEvents cbAlid As System.Windows.Forms.ComboBox
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents txtCount As System.Windows.Forms.TextBox
    Friend WithEvents btnMsgSend As System.Windows.Forms.Button
    Private WithEvents groupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents button2 As System.Windows.Forms.Button
    Private WithEvents groupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cbPpid As System.Windows.Forms.ComboBox
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents btnS7F5 As System.Windows.Forms.Button
    Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents btnQuit As System.Windows.Forms.Button
End Class
