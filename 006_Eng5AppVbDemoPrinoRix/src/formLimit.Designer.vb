<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formLIMIT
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
        Me.btnEnable = New System.Windows.Forms.Button()
        Me.label9 = New System.Windows.Forms.Label()
        Me.lstId = New System.Windows.Forms.ListBox()
        Me.btnS2F45 = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.label10 = New System.Windows.Forms.Label()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.cbCount = New System.Windows.Forms.ComboBox()
        Me.label5 = New System.Windows.Forms.Label()
        Me.label4 = New System.Windows.Forms.Label()
        Me.label3 = New System.Windows.Forms.Label()
        Me.label8 = New System.Windows.Forms.Label()
        Me.btnS2F47 = New System.Windows.Forms.Button()
        Me.label2 = New System.Windows.Forms.Label()
        Me.btnDisable = New System.Windows.Forms.Button()
        Me.gbS2Fx = New System.Windows.Forms.GroupBox()
        Me.grpSet = New System.Windows.Forms.GroupBox()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.btnDeVLimit = New System.Windows.Forms.Button()
        Me.btnGetVLimt = New System.Windows.Forms.Button()
        Me.btnSetVLimit = New System.Windows.Forms.Button()
        Me.cbId = New System.Windows.Forms.ComboBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.gbS2Fx.SuspendLayout()
        Me.grpSet.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnEnable
        '
        Me.btnEnable.Location = New System.Drawing.Point(11, 207)
        Me.btnEnable.Name = "btnEnable"
        Me.btnEnable.Size = New System.Drawing.Size(119, 23)
        Me.btnEnable.TabIndex = 117
        Me.btnEnable.Text = "Enable LimitEvent"
        '
        'label9
        '
        Me.label9.Location = New System.Drawing.Point(19, 139)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(68, 16)
        Me.label9.TabIndex = 97
        Me.label9.Text = "一覧要求"
        '
        'lstId
        '
        Me.lstId.FormattingEnabled = True
        Me.lstId.ItemHeight = 12
        Me.lstId.Location = New System.Drawing.Point(132, 38)
        Me.lstId.Name = "lstId"
        Me.lstId.Size = New System.Drawing.Size(120, 184)
        Me.lstId.TabIndex = 96
        '
        'btnS2F45
        '
        Me.btnS2F45.Location = New System.Drawing.Point(8, 100)
        Me.btnS2F45.Name = "btnS2F45"
        Me.btnS2F45.Size = New System.Drawing.Size(104, 23)
        Me.btnS2F45.TabIndex = 93
        Me.btnS2F45.Text = "S2F45送信"
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(8, 48)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(104, 23)
        Me.btnAdd.TabIndex = 85
        Me.btnAdd.Text = "VIDﾘｽﾄ 追加"
        '
        'label10
        '
        Me.label10.Location = New System.Drawing.Point(21, 85)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(59, 18)
        Me.label10.TabIndex = 83
        Me.label10.Text = "Limit定義"
        '
        'btnReset
        '
        Me.btnReset.Location = New System.Drawing.Point(8, 19)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(104, 23)
        Me.btnReset.TabIndex = 80
        Me.btnReset.Text = "VIDﾘｽﾄ ﾘｾｯﾄ"
        '
        'cbCount
        '
        Me.cbCount.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
        Me.cbCount.Location = New System.Drawing.Point(84, 15)
        Me.cbCount.Name = "cbCount"
        Me.cbCount.Size = New System.Drawing.Size(51, 20)
        Me.cbCount.TabIndex = 107
        Me.cbCount.Text = "comboBox1"
        '
        'label5
        '
        Me.label5.Location = New System.Drawing.Point(177, 38)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(56, 16)
        Me.label5.TabIndex = 97
        Me.label5.Text = "Upperdb"
        '
        'label4
        '
        Me.label4.Location = New System.Drawing.Point(89, 38)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(56, 16)
        Me.label4.TabIndex = 96
        Me.label4.Text = "Lowerdb"
        '
        'label3
        '
        Me.label3.Location = New System.Drawing.Point(25, 38)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(56, 16)
        Me.label3.TabIndex = 95
        Me.label3.Text = "LimitID"
        '
        'label8
        '
        Me.label8.Location = New System.Drawing.Point(177, 21)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(59, 14)
        Me.label8.TabIndex = 99
        Me.label8.Text = "IDﾘｽﾄ"
        '
        'btnS2F47
        '
        Me.btnS2F47.Location = New System.Drawing.Point(8, 158)
        Me.btnS2F47.Name = "btnS2F47"
        Me.btnS2F47.Size = New System.Drawing.Size(104, 23)
        Me.btnS2F47.TabIndex = 98
        Me.btnS2F47.Text = "S2F47送信"
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(27, 18)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(56, 23)
        Me.label2.TabIndex = 94
        Me.label2.Text = "設定ID数"
        '
        'btnDisable
        '
        Me.btnDisable.Location = New System.Drawing.Point(136, 207)
        Me.btnDisable.Name = "btnDisable"
        Me.btnDisable.Size = New System.Drawing.Size(119, 23)
        Me.btnDisable.TabIndex = 118
        Me.btnDisable.Text = "Disable LimitEvent"
        '
        'gbS2Fx
        '
        Me.gbS2Fx.Controls.Add(Me.label8)
        Me.gbS2Fx.Controls.Add(Me.btnS2F47)
        Me.gbS2Fx.Controls.Add(Me.label9)
        Me.gbS2Fx.Controls.Add(Me.lstId)
        Me.gbS2Fx.Controls.Add(Me.btnS2F45)
        Me.gbS2Fx.Controls.Add(Me.btnAdd)
        Me.gbS2Fx.Controls.Add(Me.label10)
        Me.gbS2Fx.Controls.Add(Me.btnReset)
        Me.gbS2Fx.Location = New System.Drawing.Point(3, 249)
        Me.gbS2Fx.Name = "gbS2Fx"
        Me.gbS2Fx.Size = New System.Drawing.Size(263, 236)
        Me.gbS2Fx.TabIndex = 116
        Me.gbS2Fx.TabStop = False
        Me.gbS2Fx.Text = "Limit情報ｱｸｾｽVIDﾘｽﾄ"
        '
        'grpSet
        '
        Me.grpSet.Controls.Add(Me.cbCount)
        Me.grpSet.Controls.Add(Me.label5)
        Me.grpSet.Controls.Add(Me.label4)
        Me.grpSet.Controls.Add(Me.label3)
        Me.grpSet.Controls.Add(Me.label2)
        Me.grpSet.Location = New System.Drawing.Point(3, 29)
        Me.grpSet.Name = "grpSet"
        Me.grpSet.Size = New System.Drawing.Size(263, 134)
        Me.grpSet.TabIndex = 115
        Me.grpSet.TabStop = False
        Me.grpSet.Text = "設定"
        '
        'btnQuit
        '
        Me.btnQuit.Location = New System.Drawing.Point(182, 491)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(64, 23)
        Me.btnQuit.TabIndex = 114
        Me.btnQuit.Text = "閉じる"
        '
        'btnDeVLimit
        '
        Me.btnDeVLimit.Location = New System.Drawing.Point(178, 169)
        Me.btnDeVLimit.Name = "btnDeVLimit"
        Me.btnDeVLimit.Size = New System.Drawing.Size(90, 23)
        Me.btnDeVLimit.TabIndex = 113
        Me.btnDeVLimit.Text = "ﾘﾐｯﾄ情報削除"
        '
        'btnGetVLimt
        '
        Me.btnGetVLimt.Location = New System.Drawing.Point(89, 169)
        Me.btnGetVLimt.Name = "btnGetVLimt"
        Me.btnGetVLimt.Size = New System.Drawing.Size(86, 23)
        Me.btnGetVLimt.TabIndex = 112
        Me.btnGetVLimt.Text = "ﾘﾐｯﾄ情報取得"
        '
        'btnSetVLimit
        '
        Me.btnSetVLimit.Location = New System.Drawing.Point(-2, 169)
        Me.btnSetVLimit.Name = "btnSetVLimit"
        Me.btnSetVLimit.Size = New System.Drawing.Size(87, 23)
        Me.btnSetVLimit.TabIndex = 111
        Me.btnSetVLimit.Text = "ﾘﾐｯﾄ情報設定"
        '
        'cbId
        '
        Me.cbId.Location = New System.Drawing.Point(57, 3)
        Me.cbId.Name = "cbId"
        Me.cbId.Size = New System.Drawing.Size(168, 20)
        Me.cbId.TabIndex = 110
        Me.cbId.Text = "comboBox1"
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(1, 3)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(48, 16)
        Me.label1.TabIndex = 109
        Me.label1.Text = "VID選択"
        '
        'formLIMIT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(270, 516)
        Me.Controls.Add(Me.btnEnable)
        Me.Controls.Add(Me.btnDisable)
        Me.Controls.Add(Me.gbS2Fx)
        Me.Controls.Add(Me.grpSet)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnDeVLimit)
        Me.Controls.Add(Me.btnGetVLimt)
        Me.Controls.Add(Me.btnSetVLimit)
        Me.Controls.Add(Me.cbId)
        Me.Controls.Add(Me.label1)
        Me.Name = "formLIMIT"
        Me.Text = "formLimit"
        Me.gbS2Fx.ResumeLayout(False)
        Me.grpSet.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnEnable As System.Windows.Forms.Button
    Friend WithEvents label9 As System.Windows.Forms.Label
    Private WithEvents lstId As System.Windows.Forms.ListBox
    Friend WithEvents btnS2F45 As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents label10 As System.Windows.Forms.Label
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents cbCount As System.Windows.Forms.ComboBox
    Friend WithEvents label5 As System.Windows.Forms.Label
    Friend WithEvents label4 As System.Windows.Forms.Label
    Friend WithEvents label3 As System.Windows.Forms.Label
    Friend WithEvents label8 As System.Windows.Forms.Label
    Friend WithEvents btnS2F47 As System.Windows.Forms.Button
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents btnDisable As System.Windows.Forms.Button
    Private WithEvents gbS2Fx As System.Windows.Forms.GroupBox
    Private WithEvents grpSet As System.Windows.Forms.GroupBox
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents btnDeVLimit As System.Windows.Forms.Button
    Friend WithEvents btnGetVLimt As System.Windows.Forms.Button
    Friend WithEvents btnSetVLimit As System.Windows.Forms.Button
    Friend WithEvents cbId As System.Windows.Forms.ComboBox
    Friend WithEvents label1 As System.Windows.Forms.Label
End Class
