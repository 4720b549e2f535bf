<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formDgv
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
        Me.dgvx = New System.Windows.Forms.DataGridView()
        Me.menuMain = New System.Windows.Forms.MenuStrip()
        Me.menuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuView = New System.Windows.Forms.ToolStripMenuItem()
        Me.mrenuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuTimerOn = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuTimerOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuTimerInterval = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuHtml = New System.Windows.Forms.ToolStripMenuItem()
        Me.timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.dgvx, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.menuMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvx
        '
        Me.dgvx.AllowUserToResizeRows = False
        Me.dgvx.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvx.Location = New System.Drawing.Point(12, 113)
        Me.dgvx.Name = "dgvx"
        Me.dgvx.RowTemplate.Height = 21
        Me.dgvx.Size = New System.Drawing.Size(152, 90)
        Me.dgvx.TabIndex = 3
        '
        'menuMain
        '
        Me.menuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuFile, Me.menuView, Me.menuHtml})
        Me.menuMain.Location = New System.Drawing.Point(0, 0)
        Me.menuMain.Name = "menuMain"
        Me.menuMain.Size = New System.Drawing.Size(338, 24)
        Me.menuMain.TabIndex = 4
        Me.menuMain.Text = "menuStrip1"
        '
        'menuFile
        '
        Me.menuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuExit})
        Me.menuFile.Name = "menuFile"
        Me.menuFile.Size = New System.Drawing.Size(57, 20)
        Me.menuFile.Text = "ﾌｧｲﾙ(&F)"
        '
        'menuExit
        '
        Me.menuExit.Name = "menuExit"
        Me.menuExit.Size = New System.Drawing.Size(152, 22)
        Me.menuExit.Text = "終了(&X)"
        '
        'menuView
        '
        Me.menuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mrenuRefresh, Me.menuTimerOn, Me.menuTimerOff, Me.menuTimerInterval})
        Me.menuView.Name = "menuView"
        Me.menuView.Size = New System.Drawing.Size(58, 20)
        Me.menuView.Text = "表示(&V)"
        '
        'mrenuRefresh
        '
        Me.mrenuRefresh.Name = "mrenuRefresh"
        Me.mrenuRefresh.Size = New System.Drawing.Size(161, 22)
        Me.mrenuRefresh.Text = "表示更新(&R)"
        '
        'menuTimerOn
        '
        Me.menuTimerOn.Name = "menuTimerOn"
        Me.menuTimerOn.Size = New System.Drawing.Size(161, 22)
        Me.menuTimerOn.Text = "周期更新On(&N)"
        '
        'menuTimerOff
        '
        Me.menuTimerOff.Name = "menuTimerOff"
        Me.menuTimerOff.Size = New System.Drawing.Size(161, 22)
        Me.menuTimerOff.Text = "周期更新Off(&F)"
        '
        'menuTimerInterval
        '
        Me.menuTimerInterval.Name = "menuTimerInterval"
        Me.menuTimerInterval.Size = New System.Drawing.Size(161, 22)
        Me.menuTimerInterval.Text = "周期時間設定(P)"
        '
        'menuHtml
        '
        Me.menuHtml.Name = "menuHtml"
        Me.menuHtml.Size = New System.Drawing.Size(92, 20)
        Me.menuHtml.Text = "HTML表示(&H)"
        '
        'timer1
        '
        '
        'formDgv
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(338, 289)
        Me.Controls.Add(Me.dgvx)
        Me.Controls.Add(Me.menuMain)
        Me.Name = "formDgv"
        Me.Text = "FformDgv"
        CType(Me.dgvx, System.ComponentModel.ISupportInitialize).EndInit()
        Me.menuMain.ResumeLayout(False)
        Me.menuMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents dgvx As System.Windows.Forms.DataGridView
    Private WithEvents menuMain As System.Windows.Forms.MenuStrip
    Private WithEvents menuFile As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menuExit As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menuView As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mrenuRefresh As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menuTimerOn As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menuTimerOff As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menuTimerInterval As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menuHtml As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents timer1 As System.Windows.Forms.Timer
End Class
