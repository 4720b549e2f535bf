<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formSPOOL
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
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gbSxFy = New System.Windows.Forms.GroupBox()
        Me.label8 = New System.Windows.Forms.Label()
        Me.cbRsdc = New System.Windows.Forms.ComboBox()
        Me.label7 = New System.Windows.Forms.Label()
        Me.label6 = New System.Windows.Forms.Label()
        Me.txtScount = New System.Windows.Forms.TextBox()
        Me.label5 = New System.Windows.Forms.Label()
        Me.btnS6F23 = New System.Windows.Forms.Button()
        Me.btnS2F43 = New System.Windows.Forms.Button()
        Me.btnAddInfo = New System.Windows.Forms.Button()
        Me.btnResetInfo = New System.Windows.Forms.Button()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.btnResetAll = New System.Windows.Forms.Button()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.btnGetAll = New System.Windows.Forms.Button()
        Me.btnSetAll = New System.Windows.Forms.Button()
        Me.btnGet = New System.Windows.Forms.Button()
        Me.btnSet = New System.Windows.Forms.Button()
        Me.btnErase = New System.Windows.Forms.Button()
        Me.label2 = New System.Windows.Forms.Label()
        Me.cbStream = New System.Windows.Forms.ComboBox()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.label4 = New System.Windows.Forms.Label()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.label3 = New System.Windows.Forms.Label()
        Me.lstFunction = New System.Windows.Forms.ListBox()
        Me.cbFunction = New System.Windows.Forms.ComboBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.gbSxFy.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbSxFy
        '
        Me.gbSxFy.Controls.Add(Me.label8)
        Me.gbSxFy.Controls.Add(Me.cbRsdc)
        Me.gbSxFy.Controls.Add(Me.label7)
        Me.gbSxFy.Controls.Add(Me.label6)
        Me.gbSxFy.Controls.Add(Me.txtScount)
        Me.gbSxFy.Controls.Add(Me.label5)
        Me.gbSxFy.Controls.Add(Me.btnS6F23)
        Me.gbSxFy.Controls.Add(Me.btnS2F43)
        Me.gbSxFy.Controls.Add(Me.btnAddInfo)
        Me.gbSxFy.Controls.Add(Me.btnResetInfo)
        Me.gbSxFy.Location = New System.Drawing.Point(3, 236)
        Me.gbSxFy.Name = "gbSxFy"
        Me.gbSxFy.Size = New System.Drawing.Size(260, 213)
        Me.gbSxFy.TabIndex = 87
        Me.gbSxFy.TabStop = False
        Me.gbSxFy.Text = "S2F43(設定） S6F23(要求）送信"
        '
        'label8
        '
        Me.label8.Location = New System.Drawing.Point(25, 153)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(89, 15)
        Me.label8.TabIndex = 108
        Me.label8.Text = "SPOOLﾃﾞｰﾀ要求"
        '
        'cbRsdc
        '
        Me.cbRsdc.Items.AddRange(New Object() {"転送要求", "削除要求"})
        Me.cbRsdc.Location = New System.Drawing.Point(118, 173)
        Me.cbRsdc.Name = "cbRsdc"
        Me.cbRsdc.Size = New System.Drawing.Size(109, 20)
        Me.cbRsdc.TabIndex = 107
        Me.cbRsdc.Text = "comboBox1"
        '
        'label7
        '
        Me.label7.Location = New System.Drawing.Point(28, 100)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(82, 15)
        Me.label7.TabIndex = 106
        Me.label7.Text = "SPOOLの設定"
        '
        'label6
        '
        Me.label6.Location = New System.Drawing.Point(139, 58)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(115, 32)
        Me.label6.TabIndex = 105
        Me.label6.Text = "上の画面のStream," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Function Listの内容"
        '
        'txtScount
        '
        Me.txtScount.Location = New System.Drawing.Point(172, 29)
        Me.txtScount.Name = "txtScount"
        Me.txtScount.Size = New System.Drawing.Size(39, 19)
        Me.txtScount.TabIndex = 104
        Me.txtScount.Text = "1"
        '
        'label5
        '
        Me.label5.Location = New System.Drawing.Point(170, 15)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(61, 18)
        Me.label5.TabIndex = 103
        Me.label5.Text = "Stream数"
        '
        'btnS6F23
        '
        Me.btnS6F23.Location = New System.Drawing.Point(6, 171)
        Me.btnS6F23.Name = "btnS6F23"
        Me.btnS6F23.Size = New System.Drawing.Size(104, 23)
        Me.btnS6F23.TabIndex = 102
        Me.btnS6F23.Text = "S6F23送信"
        '
        'btnS2F43
        '
        Me.btnS2F43.Location = New System.Drawing.Point(6, 115)
        Me.btnS2F43.Name = "btnS2F43"
        Me.btnS2F43.Size = New System.Drawing.Size(104, 23)
        Me.btnS2F43.TabIndex = 101
        Me.btnS2F43.Text = "S2F43送信"
        '
        'btnAddInfo
        '
        Me.btnAddInfo.Location = New System.Drawing.Point(9, 58)
        Me.btnAddInfo.Name = "btnAddInfo"
        Me.btnAddInfo.Size = New System.Drawing.Size(127, 23)
        Me.btnAddInfo.TabIndex = 100
        Me.btnAddInfo.Text = "TSPOOL_INFOへ追加"
        '
        'btnResetInfo
        '
        Me.btnResetInfo.Location = New System.Drawing.Point(9, 25)
        Me.btnResetInfo.Name = "btnResetInfo"
        Me.btnResetInfo.Size = New System.Drawing.Size(127, 23)
        Me.btnResetInfo.TabIndex = 99
        Me.btnResetInfo.Text = "TSPOOL_INFOのﾘｾｯﾄ"
        '
        'btnQuit
        '
        Me.btnQuit.Location = New System.Drawing.Point(208, 455)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(49, 24)
        Me.btnQuit.TabIndex = 86
        Me.btnQuit.Text = "閉じる"
        '
        'btnResetAll
        '
        Me.btnResetAll.Location = New System.Drawing.Point(129, 206)
        Me.btnResetAll.Name = "btnResetAll"
        Me.btnResetAll.Size = New System.Drawing.Size(112, 24)
        Me.btnResetAll.TabIndex = 85
        Me.btnResetAll.Text = "全ｽﾌﾟｰﾙ情報ﾘｾｯﾄ"
        '
        'btnReset
        '
        Me.btnReset.Location = New System.Drawing.Point(9, 206)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(108, 24)
        Me.btnReset.TabIndex = 84
        Me.btnReset.Text = "ｽﾌﾟｰﾙ情報ﾘｾｯﾄ"
        '
        'btnGetAll
        '
        Me.btnGetAll.Location = New System.Drawing.Point(129, 174)
        Me.btnGetAll.Name = "btnGetAll"
        Me.btnGetAll.Size = New System.Drawing.Size(112, 24)
        Me.btnGetAll.TabIndex = 83
        Me.btnGetAll.Text = "全ｽﾌﾟｰﾙ情報取得"
        '
        'btnSetAll
        '
        Me.btnSetAll.Location = New System.Drawing.Point(9, 174)
        Me.btnSetAll.Name = "btnSetAll"
        Me.btnSetAll.Size = New System.Drawing.Size(108, 24)
        Me.btnSetAll.TabIndex = 82
        Me.btnSetAll.Text = "全ｽﾌﾟｰﾙ情報設定"
        '
        'btnGet
        '
        Me.btnGet.Location = New System.Drawing.Point(129, 142)
        Me.btnGet.Name = "btnGet"
        Me.btnGet.Size = New System.Drawing.Size(112, 24)
        Me.btnGet.TabIndex = 81
        Me.btnGet.Text = "ｽﾌﾟｰﾙ情報取得"
        '
        'btnSet
        '
        Me.btnSet.Location = New System.Drawing.Point(9, 142)
        Me.btnSet.Name = "btnSet"
        Me.btnSet.Size = New System.Drawing.Size(108, 24)
        Me.btnSet.TabIndex = 80
        Me.btnSet.Text = "Spool情報設定"
        '
        'btnErase
        '
        Me.btnErase.Location = New System.Drawing.Point(9, 102)
        Me.btnErase.Name = "btnErase"
        Me.btnErase.Size = New System.Drawing.Size(136, 24)
        Me.btnErase.TabIndex = 79
        Me.btnErase.Text = "Func List消去"
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(1, 38)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(56, 16)
        Me.label2.TabIndex = 72
        Me.label2.Text = "Function"
        '
        'cbStream
        '
        Me.cbStream.Items.AddRange(New Object() {"5", "6", "7", "15"})
        Me.cbStream.Location = New System.Drawing.Point(49, 6)
        Me.cbStream.Name = "cbStream"
        Me.cbStream.Size = New System.Drawing.Size(40, 20)
        Me.cbStream.TabIndex = 71
        Me.cbStream.Text = "comboBox1"
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(9, 70)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(136, 24)
        Me.btnRefresh.TabIndex = 78
        Me.btnRefresh.Text = "取込済みFunc List表示"
        '
        'label4
        '
        Me.label4.Location = New System.Drawing.Point(161, 46)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(24, 16)
        Me.label4.TabIndex = 77
        Me.label4.Text = "==>"
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(97, 38)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(64, 24)
        Me.btnAdd.TabIndex = 76
        Me.btnAdd.Text = "Add Func"
        '
        'label3
        '
        Me.label3.Location = New System.Drawing.Point(169, 6)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(72, 16)
        Me.label3.TabIndex = 75
        Me.label3.Text = "Function list"
        '
        'lstFunction
        '
        Me.lstFunction.ItemHeight = 12
        Me.lstFunction.Location = New System.Drawing.Point(185, 22)
        Me.lstFunction.Name = "lstFunction"
        Me.lstFunction.ScrollAlwaysVisible = True
        Me.lstFunction.Size = New System.Drawing.Size(56, 112)
        Me.lstFunction.TabIndex = 74
        '
        'cbFunction
        '
        Me.cbFunction.Items.AddRange(New Object() {"1", "3", "5", "7", "9", "11", "13", "15", "17", "19", "21", "23", "25", "27", "29", "31", "33", "35", "37", "39", "41", "43", "45", "47", "49", "51", "53", "55", "57", "59"})
        Me.cbFunction.Location = New System.Drawing.Point(49, 38)
        Me.cbFunction.Name = "cbFunction"
        Me.cbFunction.Size = New System.Drawing.Size(40, 20)
        Me.cbFunction.TabIndex = 73
        Me.cbFunction.Text = "comboBox1"
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(1, 6)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(48, 16)
        Me.label1.TabIndex = 70
        Me.label1.Text = "Stream"
        '
        'formSPOOL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(262, 481)
        Me.Controls.Add(Me.gbSxFy)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnResetAll)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.btnGetAll)
        Me.Controls.Add(Me.btnSetAll)
        Me.Controls.Add(Me.btnGet)
        Me.Controls.Add(Me.btnSet)
        Me.Controls.Add(Me.btnErase)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.cbStream)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.lstFunction)
        Me.Controls.Add(Me.cbFunction)
        Me.Controls.Add(Me.label1)
        Me.Name = "formSPOOL"
        Me.Text = "formSPOOL"
        Me.gbSxFy.ResumeLayout(False)
        Me.gbSxFy.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents gbSxFy As System.Windows.Forms.GroupBox
    Friend WithEvents label8 As System.Windows.Forms.Label
    Friend WithEvents cbRsdc As System.Windows.Forms.ComboBox
    Friend WithEvents label7 As System.Windows.Forms.Label
    Friend WithEvents label6 As System.Windows.Forms.Label
    Private WithEvents txtScount As System.Windows.Forms.TextBox
    Friend WithEvents label5 As System.Windows.Forms.Label
    Friend WithEvents btnS6F23 As System.Windows.Forms.Button
    Friend WithEvents btnS2F43 As System.Windows.Forms.Button
    Friend WithEvents btnAddInfo As System.Windows.Forms.Button
    Friend WithEvents btnResetInfo As System.Windows.Forms.Button
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents btnResetAll As System.Windows.Forms.Button
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents btnGetAll As System.Windows.Forms.Button
    Friend WithEvents btnSetAll As System.Windows.Forms.Button
    Friend WithEvents btnGet As System.Windows.Forms.Button
    Friend WithEvents btnSet As System.Windows.Forms.Button
    Friend WithEvents btnErase As System.Windows.Forms.Button
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents cbStream As System.Windows.Forms.ComboBox
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents label4 As System.Windows.Forms.Label
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents label3 As System.Windows.Forms.Label
    Friend WithEvents lstFunction As System.Windows.Forms.ListBox
    Friend WithEvents cbFunction As System.Windows.Forms.ComboBox
    Friend WithEvents label1 As System.Windows.Forms.Label
End Class
