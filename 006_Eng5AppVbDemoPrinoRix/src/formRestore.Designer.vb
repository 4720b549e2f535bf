<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formRestore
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
        Me.groupBox1 = New System.Windows.Forms.GroupBox
        Me.ckbSUBST = New System.Windows.Forms.CheckBox
        Me.ckbCAR = New System.Windows.Forms.CheckBox
        Me.ckbCJ = New System.Windows.Forms.CheckBox
        Me.ckbPRJ = New System.Windows.Forms.CheckBox
        Me.ckbRCP = New System.Windows.Forms.CheckBox
        Me.ckbFPP = New System.Windows.Forms.CheckBox
        Me.ckbPP = New System.Windows.Forms.CheckBox
        Me.ckbCE = New System.Windows.Forms.CheckBox
        Me.ckbRP = New System.Windows.Forms.CheckBox
        Me.ckbDV = New System.Windows.Forms.CheckBox
        Me.ckbSV = New System.Windows.Forms.CheckBox
        Me.ckbEC = New System.Windows.Forms.CheckBox
        Me.btnReturn = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.label1 = New System.Windows.Forms.Label
        Me.groupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.ckbSUBST)
        Me.groupBox1.Controls.Add(Me.ckbCAR)
        Me.groupBox1.Controls.Add(Me.ckbCJ)
        Me.groupBox1.Controls.Add(Me.ckbPRJ)
        Me.groupBox1.Controls.Add(Me.ckbRCP)
        Me.groupBox1.Controls.Add(Me.ckbFPP)
        Me.groupBox1.Controls.Add(Me.ckbPP)
        Me.groupBox1.Controls.Add(Me.ckbCE)
        Me.groupBox1.Controls.Add(Me.ckbRP)
        Me.groupBox1.Controls.Add(Me.ckbDV)
        Me.groupBox1.Controls.Add(Me.ckbSV)
        Me.groupBox1.Controls.Add(Me.ckbEC)
        Me.groupBox1.Location = New System.Drawing.Point(39, 33)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(180, 297)
        Me.groupBox1.TabIndex = 8
        Me.groupBox1.TabStop = False
        '
        'ckbSUBST
        '
        Me.ckbSUBST.AutoSize = True
        Me.ckbSUBST.Location = New System.Drawing.Point(65, 264)
        Me.ckbSUBST.Name = "ckbSUBST"
        Me.ckbSUBST.Size = New System.Drawing.Size(73, 16)
        Me.ckbSUBST.TabIndex = 11
        Me.ckbSUBST.Text = "Substrate"
        Me.ckbSUBST.UseVisualStyleBackColor = True
        '
        'ckbCAR
        '
        Me.ckbCAR.AutoSize = True
        Me.ckbCAR.Location = New System.Drawing.Point(65, 242)
        Me.ckbCAR.Name = "ckbCAR"
        Me.ckbCAR.Size = New System.Drawing.Size(59, 16)
        Me.ckbCAR.TabIndex = 10
        Me.ckbCAR.Text = "Carrier"
        Me.ckbCAR.UseVisualStyleBackColor = True
        '
        'ckbCJ
        '
        Me.ckbCJ.AutoSize = True
        Me.ckbCJ.Location = New System.Drawing.Point(65, 220)
        Me.ckbCJ.Name = "ckbCJ"
        Me.ckbCJ.Size = New System.Drawing.Size(39, 16)
        Me.ckbCJ.TabIndex = 9
        Me.ckbCJ.Text = "CJ"
        Me.ckbCJ.UseVisualStyleBackColor = True
        '
        'ckbPRJ
        '
        Me.ckbPRJ.AutoSize = True
        Me.ckbPRJ.Location = New System.Drawing.Point(65, 198)
        Me.ckbPRJ.Name = "ckbPRJ"
        Me.ckbPRJ.Size = New System.Drawing.Size(46, 16)
        Me.ckbPRJ.TabIndex = 8
        Me.ckbPRJ.Text = "PRJ"
        Me.ckbPRJ.UseVisualStyleBackColor = True
        '
        'ckbRCP
        '
        Me.ckbRCP.AutoSize = True
        Me.ckbRCP.Location = New System.Drawing.Point(65, 176)
        Me.ckbRCP.Name = "ckbRCP"
        Me.ckbRCP.Size = New System.Drawing.Size(59, 16)
        Me.ckbRCP.TabIndex = 7
        Me.ckbRCP.Text = "Recipe"
        Me.ckbRCP.UseVisualStyleBackColor = True
        '
        'ckbFPP
        '
        Me.ckbFPP.AutoSize = True
        Me.ckbFPP.Location = New System.Drawing.Point(65, 154)
        Me.ckbFPP.Name = "ckbFPP"
        Me.ckbFPP.Size = New System.Drawing.Size(45, 16)
        Me.ckbFPP.TabIndex = 6
        Me.ckbFPP.Text = "FPP"
        Me.ckbFPP.UseVisualStyleBackColor = True
        '
        'ckbPP
        '
        Me.ckbPP.AutoSize = True
        Me.ckbPP.Location = New System.Drawing.Point(65, 132)
        Me.ckbPP.Name = "ckbPP"
        Me.ckbPP.Size = New System.Drawing.Size(38, 16)
        Me.ckbPP.TabIndex = 5
        Me.ckbPP.Text = "PP"
        Me.ckbPP.UseVisualStyleBackColor = True
        '
        'ckbCE
        '
        Me.ckbCE.AutoSize = True
        Me.ckbCE.Location = New System.Drawing.Point(65, 110)
        Me.ckbCE.Name = "ckbCE"
        Me.ckbCE.Size = New System.Drawing.Size(39, 16)
        Me.ckbCE.TabIndex = 4
        Me.ckbCE.Text = "CE"
        Me.ckbCE.UseVisualStyleBackColor = True
        '
        'ckbRP
        '
        Me.ckbRP.AutoSize = True
        Me.ckbRP.Location = New System.Drawing.Point(65, 88)
        Me.ckbRP.Name = "ckbRP"
        Me.ckbRP.Size = New System.Drawing.Size(58, 16)
        Me.ckbRP.TabIndex = 3
        Me.ckbRP.Text = "Report"
        Me.ckbRP.UseVisualStyleBackColor = True
        '
        'ckbDV
        '
        Me.ckbDV.AutoSize = True
        Me.ckbDV.Location = New System.Drawing.Point(65, 66)
        Me.ckbDV.Name = "ckbDV"
        Me.ckbDV.Size = New System.Drawing.Size(40, 16)
        Me.ckbDV.TabIndex = 2
        Me.ckbDV.Text = "DV"
        Me.ckbDV.UseVisualStyleBackColor = True
        '
        'ckbSV
        '
        Me.ckbSV.AutoSize = True
        Me.ckbSV.Location = New System.Drawing.Point(65, 44)
        Me.ckbSV.Name = "ckbSV"
        Me.ckbSV.Size = New System.Drawing.Size(39, 16)
        Me.ckbSV.TabIndex = 1
        Me.ckbSV.Text = "SV"
        Me.ckbSV.UseVisualStyleBackColor = True
        '
        'ckbEC
        '
        Me.ckbEC.AutoSize = True
        Me.ckbEC.Location = New System.Drawing.Point(65, 22)
        Me.ckbEC.Name = "ckbEC"
        Me.ckbEC.Size = New System.Drawing.Size(39, 16)
        Me.ckbEC.TabIndex = 0
        Me.ckbEC.Text = "EC"
        Me.ckbEC.UseVisualStyleBackColor = True
        '
        'btnReturn
        '
        Me.btnReturn.Location = New System.Drawing.Point(193, 335)
        Me.btnReturn.Name = "btnReturn"
        Me.btnReturn.Size = New System.Drawing.Size(56, 30)
        Me.btnReturn.TabIndex = 7
        Me.btnReturn.Text = "戻る"
        Me.btnReturn.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(84, 335)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(56, 30)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "確定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(26, 9)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(223, 12)
        Me.label1.TabIndex = 5
        Me.label1.Text = "復元したいバックアップ情報を選択してください。"
        '
        'formRestore
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(267, 368)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.btnReturn)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.label1)
        Me.Name = "formRestore"
        Me.Text = "formRestore"
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents ckbSUBST As System.Windows.Forms.CheckBox
    Private WithEvents ckbCAR As System.Windows.Forms.CheckBox
    Private WithEvents ckbCJ As System.Windows.Forms.CheckBox
    Private WithEvents ckbPRJ As System.Windows.Forms.CheckBox
    Private WithEvents ckbRCP As System.Windows.Forms.CheckBox
    Private WithEvents ckbFPP As System.Windows.Forms.CheckBox
    Private WithEvents ckbPP As System.Windows.Forms.CheckBox
    Private WithEvents ckbCE As System.Windows.Forms.CheckBox
    Private WithEvents ckbRP As System.Windows.Forms.CheckBox
    Private WithEvents ckbDV As System.Windows.Forms.CheckBox
    Private WithEvents ckbSV As System.Windows.Forms.CheckBox
    Private WithEvents ckbEC As System.Windows.Forms.CheckBox
    Private WithEvents btnReturn As System.Windows.Forms.Button
    Private WithEvents btnOK As System.Windows.Forms.Button
    Private WithEvents label1 As System.Windows.Forms.Label
End Class
