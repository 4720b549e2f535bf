Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class formS2F41
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso (components IsNot Nothing) Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.cbPara = New System.Windows.Forms.ComboBox()
        Me.cbCarid = New System.Windows.Forms.ComboBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.label2 = New System.Windows.Forms.Label()
        Me.label1 = New System.Windows.Forms.Label()
        Me.cbCmd = New System.Windows.Forms.ComboBox()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.groupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.cbPara)
        Me.groupBox1.Controls.Add(Me.cbCarid)
        Me.groupBox1.Controls.Add(Me.label3)
        Me.groupBox1.Controls.Add(Me.label2)
        Me.groupBox1.Location = New System.Drawing.Point(6, 45)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(262, 110)
        Me.groupBox1.TabIndex = 12
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "ﾊﾟﾗﾒｰﾀ名と値"
        '
        'cbPara
        '
        Me.cbPara.FormattingEnabled = True
        Me.cbPara.Items.AddRange(New Object() {"param1", "param2", "param3"})
        Me.cbPara.Location = New System.Drawing.Point(86, 64)
        Me.cbPara.Name = "cbPara"
        Me.cbPara.Size = New System.Drawing.Size(163, 20)
        Me.cbPara.TabIndex = 12
        '
        'cbCarid
        '
        Me.cbCarid.FormattingEnabled = True
        Me.cbCarid.Items.AddRange(New Object() {"PP-Select", "PP-Start"})
        Me.cbCarid.Location = New System.Drawing.Point(86, 26)
        Me.cbCarid.Name = "cbCarid"
        Me.cbCarid.Size = New System.Drawing.Size(163, 20)
        Me.cbCarid.TabIndex = 11
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(25, 67)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(55, 12)
        Me.label3.TabIndex = 2
        Me.label3.Text = "ﾊﾟﾗﾒｰﾀ名"
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(25, 29)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(50, 12)
        Me.label2.TabIndex = 1
        Me.label2.Text = "キャリアID"
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(7, 8)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(56, 12)
        Me.label1.TabIndex = 11
        Me.label1.Text = "ﾎｽﾄｺﾏﾝﾄﾞ"
        '
        'cbCmd
        '
        Me.cbCmd.FormattingEnabled = True
        Me.cbCmd.Items.AddRange(New Object() {"PP-Select", "PP-Start"})
        Me.cbCmd.Location = New System.Drawing.Point(90, 4)
        Me.cbCmd.Name = "cbCmd"
        Me.cbCmd.Size = New System.Drawing.Size(147, 20)
        Me.cbCmd.TabIndex = 15
        '
        'btnQuit
        '
        Me.btnQuit.Location = New System.Drawing.Point(194, 161)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(61, 21)
        Me.btnQuit.TabIndex = 14
        Me.btnQuit.Text = "閉じる"
        Me.btnQuit.UseVisualStyleBackColor = True
        '
        'btnSend
        '
        Me.btnSend.Location = New System.Drawing.Point(33, 161)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(78, 21)
        Me.btnSend.TabIndex = 13
        Me.btnSend.Text = "S2F41送信"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'formS2F41
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(271, 184)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.cbCmd)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnSend)
        Me.Name = "formS2F41"
        Me.Text = "formS2F41"
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

    Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents cbPara As System.Windows.Forms.ComboBox
    Private WithEvents cbCarid As System.Windows.Forms.ComboBox
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents cbCmd As System.Windows.Forms.ComboBox
    Private WithEvents btnQuit As System.Windows.Forms.Button
    Private WithEvents btnSend As System.Windows.Forms.Button
End Class
