<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formHsmsState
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
        Me.timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.txtState = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'timer1
        '
        Me.timer1.Interval = 3000
        '
        'txtState
        '
        Me.txtState.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtState.ForeColor = System.Drawing.Color.Green
        Me.txtState.Location = New System.Drawing.Point(12, 12)
        Me.txtState.Name = "txtState"
        Me.txtState.Size = New System.Drawing.Size(268, 23)
        Me.txtState.TabIndex = 1
        Me.txtState.TabStop = False
        '
        'formHsmsState
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(289, 98)
        Me.Controls.Add(Me.txtState)
        Me.Name = "formHsmsState"
        Me.Text = "formHsmsState"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents timer1 As System.Windows.Forms.Timer
    Private WithEvents txtState As System.Windows.Forms.TextBox
End Class
