<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formAckSet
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
        Me.btnDefault = New System.Windows.Forms.Button()
        Me.cbS16F27 = New System.Windows.Forms.ComboBox()
        Me.label20 = New System.Windows.Forms.Label()
        Me.cbS16F17 = New System.Windows.Forms.ComboBox()
        Me.label21 = New System.Windows.Forms.Label()
        Me.cbS16F15 = New System.Windows.Forms.ComboBox()
        Me.label22 = New System.Windows.Forms.Label()
        Me.cbS16F11 = New System.Windows.Forms.ComboBox()
        Me.label23 = New System.Windows.Forms.Label()
        Me.cbS16F5 = New System.Windows.Forms.ComboBox()
        Me.label24 = New System.Windows.Forms.Label()
        Me.cbS15F13 = New System.Windows.Forms.ComboBox()
        Me.label25 = New System.Windows.Forms.Label()
        Me.cbS15F5 = New System.Windows.Forms.ComboBox()
        Me.label26 = New System.Windows.Forms.Label()
        Me.cbS15F3 = New System.Windows.Forms.ComboBox()
        Me.label27 = New System.Windows.Forms.Label()
        Me.cbS14F21 = New System.Windows.Forms.ComboBox()
        Me.label28 = New System.Windows.Forms.Label()
        Me.cbS14F19 = New System.Windows.Forms.ComboBox()
        Me.label29 = New System.Windows.Forms.Label()
        Me.cbS14F11 = New System.Windows.Forms.ComboBox()
        Me.label30 = New System.Windows.Forms.Label()
        Me.cbS14F9 = New System.Windows.Forms.ComboBox()
        Me.label31 = New System.Windows.Forms.Label()
        Me.cbS10F5 = New System.Windows.Forms.ComboBox()
        Me.label32 = New System.Windows.Forms.Label()
        Me.cbS10F3 = New System.Windows.Forms.ComboBox()
        Me.label33 = New System.Windows.Forms.Label()
        Me.cbS7F23 = New System.Windows.Forms.ComboBox()
        Me.label15 = New System.Windows.Forms.Label()
        Me.cbS7F3 = New System.Windows.Forms.ComboBox()
        Me.label16 = New System.Windows.Forms.Label()
        Me.cbS7F1 = New System.Windows.Forms.ComboBox()
        Me.label17 = New System.Windows.Forms.Label()
        Me.cbS3F35 = New System.Windows.Forms.ComboBox()
        Me.label10 = New System.Windows.Forms.Label()
        Me.cbS3F27 = New System.Windows.Forms.ComboBox()
        Me.label11 = New System.Windows.Forms.Label()
        Me.cbS3F25 = New System.Windows.Forms.ComboBox()
        Me.label12 = New System.Windows.Forms.Label()
        Me.cbS3F23 = New System.Windows.Forms.ComboBox()
        Me.label13 = New System.Windows.Forms.Label()
        Me.cbS3F17 = New System.Windows.Forms.ComboBox()
        Me.label6 = New System.Windows.Forms.Label()
        Me.cbS2F49 = New System.Windows.Forms.ComboBox()
        Me.label7 = New System.Windows.Forms.Label()
        Me.cbS2F45 = New System.Windows.Forms.ComboBox()
        Me.label8 = New System.Windows.Forms.Label()
        Me.cbS2F43 = New System.Windows.Forms.ComboBox()
        Me.label9 = New System.Windows.Forms.Label()
        Me.cbS2F41 = New System.Windows.Forms.ComboBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.cbS2F23 = New System.Windows.Forms.ComboBox()
        Me.label5 = New System.Windows.Forms.Label()
        Me.cbS1F17 = New System.Windows.Forms.ComboBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.cbS1F15 = New System.Windows.Forms.ComboBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.btnSet = New System.Windows.Forms.Button()
        Me.label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnDefault
        '
        Me.btnDefault.Location = New System.Drawing.Point(51, 502)
        Me.btnDefault.Name = "btnDefault"
        Me.btnDefault.Size = New System.Drawing.Size(98, 22)
        Me.btnDefault.TabIndex = 125
        Me.btnDefault.Text = "ﾃﾞﾌｫﾙﾄに戻す"
        Me.btnDefault.UseVisualStyleBackColor = True
        '
        'cbS16F27
        '
        Me.cbS16F27.FormattingEnabled = True
        Me.cbS16F27.Items.AddRange(New Object() {"False", "True"})
        Me.cbS16F27.Location = New System.Drawing.Point(286, 431)
        Me.cbS16F27.Name = "cbS16F27"
        Me.cbS16F27.Size = New System.Drawing.Size(66, 20)
        Me.cbS16F27.TabIndex = 124
        Me.cbS16F27.Text = "通常"
        '
        'label20
        '
        Me.label20.AutoSize = True
        Me.label20.Location = New System.Drawing.Point(206, 434)
        Me.label20.Name = "label20"
        Me.label20.Size = New System.Drawing.Size(71, 12)
        Me.label20.TabIndex = 123
        Me.label20.Text = "S16F27 acka"
        '
        'cbS16F17
        '
        Me.cbS16F17.FormattingEnabled = True
        Me.cbS16F17.Items.AddRange(New Object() {"False", "True"})
        Me.cbS16F17.Location = New System.Drawing.Point(286, 401)
        Me.cbS16F17.Name = "cbS16F17"
        Me.cbS16F17.Size = New System.Drawing.Size(66, 20)
        Me.cbS16F17.TabIndex = 122
        Me.cbS16F17.Text = "通常"
        '
        'label21
        '
        Me.label21.AutoSize = True
        Me.label21.Location = New System.Drawing.Point(206, 404)
        Me.label21.Name = "label21"
        Me.label21.Size = New System.Drawing.Size(71, 12)
        Me.label21.TabIndex = 121
        Me.label21.Text = "S16F17 acka"
        '
        'cbS16F15
        '
        Me.cbS16F15.FormattingEnabled = True
        Me.cbS16F15.Items.AddRange(New Object() {"False", "True"})
        Me.cbS16F15.Location = New System.Drawing.Point(286, 371)
        Me.cbS16F15.Name = "cbS16F15"
        Me.cbS16F15.Size = New System.Drawing.Size(66, 20)
        Me.cbS16F15.TabIndex = 120
        Me.cbS16F15.Text = "通常"
        '
        'label22
        '
        Me.label22.AutoSize = True
        Me.label22.Location = New System.Drawing.Point(206, 374)
        Me.label22.Name = "label22"
        Me.label22.Size = New System.Drawing.Size(71, 12)
        Me.label22.TabIndex = 119
        Me.label22.Text = "S16F15 acka"
        '
        'cbS16F11
        '
        Me.cbS16F11.FormattingEnabled = True
        Me.cbS16F11.Items.AddRange(New Object() {"False", "True"})
        Me.cbS16F11.Location = New System.Drawing.Point(286, 341)
        Me.cbS16F11.Name = "cbS16F11"
        Me.cbS16F11.Size = New System.Drawing.Size(66, 20)
        Me.cbS16F11.TabIndex = 118
        Me.cbS16F11.Text = "通常"
        '
        'label23
        '
        Me.label23.AutoSize = True
        Me.label23.Location = New System.Drawing.Point(206, 344)
        Me.label23.Name = "label23"
        Me.label23.Size = New System.Drawing.Size(71, 12)
        Me.label23.TabIndex = 117
        Me.label23.Text = "S16F11 acka"
        '
        'cbS16F5
        '
        Me.cbS16F5.FormattingEnabled = True
        Me.cbS16F5.Items.AddRange(New Object() {"False", "True"})
        Me.cbS16F5.Location = New System.Drawing.Point(286, 310)
        Me.cbS16F5.Name = "cbS16F5"
        Me.cbS16F5.Size = New System.Drawing.Size(66, 20)
        Me.cbS16F5.TabIndex = 116
        Me.cbS16F5.Text = "通常"
        '
        'label24
        '
        Me.label24.AutoSize = True
        Me.label24.Location = New System.Drawing.Point(206, 313)
        Me.label24.Name = "label24"
        Me.label24.Size = New System.Drawing.Size(65, 12)
        Me.label24.TabIndex = 115
        Me.label24.Text = "S16F5 acka"
        '
        'cbS15F13
        '
        Me.cbS15F13.FormattingEnabled = True
        Me.cbS15F13.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS15F13.Location = New System.Drawing.Point(286, 280)
        Me.cbS15F13.Name = "cbS15F13"
        Me.cbS15F13.Size = New System.Drawing.Size(66, 20)
        Me.cbS15F13.TabIndex = 114
        Me.cbS15F13.Text = "通常"
        '
        'label25
        '
        Me.label25.AutoSize = True
        Me.label25.Location = New System.Drawing.Point(206, 283)
        Me.label25.Name = "label25"
        Me.label25.Size = New System.Drawing.Size(78, 12)
        Me.label25.TabIndex = 113
        Me.label25.Text = "S15F13 rmack"
        '
        'cbS15F5
        '
        Me.cbS15F5.FormattingEnabled = True
        Me.cbS15F5.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS15F5.Location = New System.Drawing.Point(286, 251)
        Me.cbS15F5.Name = "cbS15F5"
        Me.cbS15F5.Size = New System.Drawing.Size(66, 20)
        Me.cbS15F5.TabIndex = 112
        Me.cbS15F5.Text = "通常"
        '
        'label26
        '
        Me.label26.AutoSize = True
        Me.label26.Location = New System.Drawing.Point(206, 254)
        Me.label26.Name = "label26"
        Me.label26.Size = New System.Drawing.Size(72, 12)
        Me.label26.TabIndex = 111
        Me.label26.Text = "S15F5 rmack"
        '
        'cbS15F3
        '
        Me.cbS15F3.FormattingEnabled = True
        Me.cbS15F3.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS15F3.Location = New System.Drawing.Point(286, 221)
        Me.cbS15F3.Name = "cbS15F3"
        Me.cbS15F3.Size = New System.Drawing.Size(66, 20)
        Me.cbS15F3.TabIndex = 110
        Me.cbS15F3.Text = "通常"
        '
        'label27
        '
        Me.label27.AutoSize = True
        Me.label27.Location = New System.Drawing.Point(206, 224)
        Me.label27.Name = "label27"
        Me.label27.Size = New System.Drawing.Size(72, 12)
        Me.label27.TabIndex = 109
        Me.label27.Text = "S15F3 rmack"
        '
        'cbS14F21
        '
        Me.cbS14F21.FormattingEnabled = True
        Me.cbS14F21.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS14F21.Location = New System.Drawing.Point(286, 190)
        Me.cbS14F21.Name = "cbS14F21"
        Me.cbS14F21.Size = New System.Drawing.Size(66, 20)
        Me.cbS14F21.TabIndex = 108
        Me.cbS14F21.Text = "通常"
        '
        'label28
        '
        Me.label28.AutoSize = True
        Me.label28.Location = New System.Drawing.Point(202, 193)
        Me.label28.Name = "label28"
        Me.label28.Size = New System.Drawing.Size(87, 12)
        Me.label28.TabIndex = 107
        Me.label28.Text = "S14F21 dataack"
        '
        'cbS14F19
        '
        Me.cbS14F19.FormattingEnabled = True
        Me.cbS14F19.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS14F19.Location = New System.Drawing.Point(286, 160)
        Me.cbS14F19.Name = "cbS14F19"
        Me.cbS14F19.Size = New System.Drawing.Size(66, 20)
        Me.cbS14F19.TabIndex = 106
        Me.cbS14F19.Text = "通常"
        '
        'label29
        '
        Me.label29.AutoSize = True
        Me.label29.Location = New System.Drawing.Point(206, 163)
        Me.label29.Name = "label29"
        Me.label29.Size = New System.Drawing.Size(83, 12)
        Me.label29.TabIndex = 105
        Me.label29.Text = "S14F19 svcack"
        '
        'cbS14F11
        '
        Me.cbS14F11.FormattingEnabled = True
        Me.cbS14F11.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS14F11.Location = New System.Drawing.Point(284, 129)
        Me.cbS14F11.Name = "cbS14F11"
        Me.cbS14F11.Size = New System.Drawing.Size(66, 20)
        Me.cbS14F11.TabIndex = 104
        Me.cbS14F11.Text = "通常"
        '
        'label30
        '
        Me.label30.AutoSize = True
        Me.label30.Location = New System.Drawing.Point(204, 132)
        Me.label30.Name = "label30"
        Me.label30.Size = New System.Drawing.Size(80, 12)
        Me.label30.TabIndex = 103
        Me.label30.Text = "S14F11 objack"
        '
        'cbS14F9
        '
        Me.cbS14F9.FormattingEnabled = True
        Me.cbS14F9.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS14F9.Location = New System.Drawing.Point(284, 99)
        Me.cbS14F9.Name = "cbS14F9"
        Me.cbS14F9.Size = New System.Drawing.Size(66, 20)
        Me.cbS14F9.TabIndex = 102
        Me.cbS14F9.Text = "通常"
        '
        'label31
        '
        Me.label31.AutoSize = True
        Me.label31.Location = New System.Drawing.Point(204, 102)
        Me.label31.Name = "label31"
        Me.label31.Size = New System.Drawing.Size(74, 12)
        Me.label31.TabIndex = 101
        Me.label31.Text = "S14F9 objack"
        '
        'cbS10F5
        '
        Me.cbS10F5.FormattingEnabled = True
        Me.cbS10F5.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS10F5.Location = New System.Drawing.Point(284, 68)
        Me.cbS10F5.Name = "cbS10F5"
        Me.cbS10F5.Size = New System.Drawing.Size(66, 20)
        Me.cbS10F5.TabIndex = 100
        Me.cbS10F5.Text = "通常"
        '
        'label32
        '
        Me.label32.AutoSize = True
        Me.label32.Location = New System.Drawing.Point(204, 71)
        Me.label32.Name = "label32"
        Me.label32.Size = New System.Drawing.Size(77, 12)
        Me.label32.TabIndex = 99
        Me.label32.Text = "S10F5 ackc10"
        '
        'cbS10F3
        '
        Me.cbS10F3.FormattingEnabled = True
        Me.cbS10F3.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS10F3.Location = New System.Drawing.Point(284, 38)
        Me.cbS10F3.Name = "cbS10F3"
        Me.cbS10F3.Size = New System.Drawing.Size(66, 20)
        Me.cbS10F3.TabIndex = 98
        Me.cbS10F3.Text = "通常"
        '
        'label33
        '
        Me.label33.AutoSize = True
        Me.label33.Location = New System.Drawing.Point(204, 41)
        Me.label33.Name = "label33"
        Me.label33.Size = New System.Drawing.Size(77, 12)
        Me.label33.TabIndex = 97
        Me.label33.Text = "S10F3 ackc10"
        '
        'cbS7F23
        '
        Me.cbS7F23.FormattingEnabled = True
        Me.cbS7F23.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS7F23.Location = New System.Drawing.Point(86, 462)
        Me.cbS7F23.Name = "cbS7F23"
        Me.cbS7F23.Size = New System.Drawing.Size(66, 20)
        Me.cbS7F23.TabIndex = 96
        Me.cbS7F23.Text = "通常"
        '
        'label15
        '
        Me.label15.AutoSize = True
        Me.label15.Location = New System.Drawing.Point(6, 465)
        Me.label15.Name = "label15"
        Me.label15.Size = New System.Drawing.Size(71, 12)
        Me.label15.TabIndex = 95
        Me.label15.Text = "S7F23 ackc7"
        '
        'cbS7F3
        '
        Me.cbS7F3.FormattingEnabled = True
        Me.cbS7F3.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS7F3.Location = New System.Drawing.Point(86, 431)
        Me.cbS7F3.Name = "cbS7F3"
        Me.cbS7F3.Size = New System.Drawing.Size(66, 20)
        Me.cbS7F3.TabIndex = 94
        Me.cbS7F3.Text = "通常"
        '
        'label16
        '
        Me.label16.AutoSize = True
        Me.label16.Location = New System.Drawing.Point(6, 434)
        Me.label16.Name = "label16"
        Me.label16.Size = New System.Drawing.Size(65, 12)
        Me.label16.TabIndex = 93
        Me.label16.Text = "S7F3 ackc7"
        '
        'cbS7F1
        '
        Me.cbS7F1.FormattingEnabled = True
        Me.cbS7F1.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS7F1.Location = New System.Drawing.Point(86, 401)
        Me.cbS7F1.Name = "cbS7F1"
        Me.cbS7F1.Size = New System.Drawing.Size(66, 20)
        Me.cbS7F1.TabIndex = 92
        Me.cbS7F1.Text = "通常"
        '
        'label17
        '
        Me.label17.AutoSize = True
        Me.label17.Location = New System.Drawing.Point(6, 404)
        Me.label17.Name = "label17"
        Me.label17.Size = New System.Drawing.Size(65, 12)
        Me.label17.TabIndex = 91
        Me.label17.Text = "S7F1 ackc7"
        '
        'cbS3F35
        '
        Me.cbS3F35.FormattingEnabled = True
        Me.cbS3F35.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS3F35.Location = New System.Drawing.Point(86, 371)
        Me.cbS3F35.Name = "cbS3F35"
        Me.cbS3F35.Size = New System.Drawing.Size(66, 20)
        Me.cbS3F35.TabIndex = 90
        Me.cbS3F35.Text = "通常"
        '
        'label10
        '
        Me.label10.AutoSize = True
        Me.label10.Location = New System.Drawing.Point(6, 374)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(78, 12)
        Me.label10.TabIndex = 89
        Me.label10.Text = "S3F35 rpmack"
        '
        'cbS3F27
        '
        Me.cbS3F27.FormattingEnabled = True
        Me.cbS3F27.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS3F27.Location = New System.Drawing.Point(86, 341)
        Me.cbS3F27.Name = "cbS3F27"
        Me.cbS3F27.Size = New System.Drawing.Size(66, 20)
        Me.cbS3F27.TabIndex = 88
        Me.cbS3F27.Text = "通常"
        '
        'label11
        '
        Me.label11.AutoSize = True
        Me.label11.Location = New System.Drawing.Point(6, 344)
        Me.label11.Name = "label11"
        Me.label11.Size = New System.Drawing.Size(71, 12)
        Me.label11.TabIndex = 87
        Me.label11.Text = "S3F27 caack"
        '
        'cbS3F25
        '
        Me.cbS3F25.FormattingEnabled = True
        Me.cbS3F25.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS3F25.Location = New System.Drawing.Point(86, 310)
        Me.cbS3F25.Name = "cbS3F25"
        Me.cbS3F25.Size = New System.Drawing.Size(66, 20)
        Me.cbS3F25.TabIndex = 86
        Me.cbS3F25.Text = "通常"
        '
        'label12
        '
        Me.label12.AutoSize = True
        Me.label12.Location = New System.Drawing.Point(6, 313)
        Me.label12.Name = "label12"
        Me.label12.Size = New System.Drawing.Size(71, 12)
        Me.label12.TabIndex = 85
        Me.label12.Text = "S3F25 caack"
        '
        'cbS3F23
        '
        Me.cbS3F23.FormattingEnabled = True
        Me.cbS3F23.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS3F23.Location = New System.Drawing.Point(86, 280)
        Me.cbS3F23.Name = "cbS3F23"
        Me.cbS3F23.Size = New System.Drawing.Size(66, 20)
        Me.cbS3F23.TabIndex = 84
        Me.cbS3F23.Text = "通常"
        '
        'label13
        '
        Me.label13.AutoSize = True
        Me.label13.Location = New System.Drawing.Point(6, 283)
        Me.label13.Name = "label13"
        Me.label13.Size = New System.Drawing.Size(71, 12)
        Me.label13.TabIndex = 83
        Me.label13.Text = "S3F23 caack"
        '
        'cbS3F17
        '
        Me.cbS3F17.FormattingEnabled = True
        Me.cbS3F17.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS3F17.Location = New System.Drawing.Point(86, 251)
        Me.cbS3F17.Name = "cbS3F17"
        Me.cbS3F17.Size = New System.Drawing.Size(66, 20)
        Me.cbS3F17.TabIndex = 82
        Me.cbS3F17.Text = "通常"
        '
        'label6
        '
        Me.label6.AutoSize = True
        Me.label6.Location = New System.Drawing.Point(6, 254)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(71, 12)
        Me.label6.TabIndex = 81
        Me.label6.Text = "S3F17 caack"
        '
        'cbS2F49
        '
        Me.cbS2F49.FormattingEnabled = True
        Me.cbS2F49.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS2F49.Location = New System.Drawing.Point(86, 221)
        Me.cbS2F49.Name = "cbS2F49"
        Me.cbS2F49.Size = New System.Drawing.Size(66, 20)
        Me.cbS2F49.TabIndex = 80
        Me.cbS2F49.Text = "通常"
        '
        'label7
        '
        Me.label7.AutoSize = True
        Me.label7.Location = New System.Drawing.Point(6, 224)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(71, 12)
        Me.label7.TabIndex = 79
        Me.label7.Text = "S2F49 hcack"
        '
        'cbS2F45
        '
        Me.cbS2F45.FormattingEnabled = True
        Me.cbS2F45.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS2F45.Location = New System.Drawing.Point(86, 190)
        Me.cbS2F45.Name = "cbS2F45"
        Me.cbS2F45.Size = New System.Drawing.Size(66, 20)
        Me.cbS2F45.TabIndex = 78
        Me.cbS2F45.Text = "通常"
        '
        'label8
        '
        Me.label8.AutoSize = True
        Me.label8.Location = New System.Drawing.Point(6, 193)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(68, 12)
        Me.label8.TabIndex = 77
        Me.label8.Text = "S2F45 lvack"
        '
        'cbS2F43
        '
        Me.cbS2F43.FormattingEnabled = True
        Me.cbS2F43.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS2F43.Location = New System.Drawing.Point(86, 160)
        Me.cbS2F43.Name = "cbS2F43"
        Me.cbS2F43.Size = New System.Drawing.Size(66, 20)
        Me.cbS2F43.TabIndex = 76
        Me.cbS2F43.Text = "通常"
        '
        'label9
        '
        Me.label9.AutoSize = True
        Me.label9.Location = New System.Drawing.Point(6, 163)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(69, 12)
        Me.label9.TabIndex = 75
        Me.label9.Text = "S2F43 rsack"
        '
        'cbS2F41
        '
        Me.cbS2F41.FormattingEnabled = True
        Me.cbS2F41.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS2F41.Location = New System.Drawing.Point(84, 129)
        Me.cbS2F41.Name = "cbS2F41"
        Me.cbS2F41.Size = New System.Drawing.Size(66, 20)
        Me.cbS2F41.TabIndex = 74
        Me.cbS2F41.Text = "通常"
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(4, 132)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(71, 12)
        Me.label4.TabIndex = 73
        Me.label4.Text = "S2F41 hcack"
        '
        'cbS2F23
        '
        Me.cbS2F23.FormattingEnabled = True
        Me.cbS2F23.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS2F23.Location = New System.Drawing.Point(84, 99)
        Me.cbS2F23.Name = "cbS2F23"
        Me.cbS2F23.Size = New System.Drawing.Size(66, 20)
        Me.cbS2F23.TabIndex = 72
        Me.cbS2F23.Text = "通常"
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Location = New System.Drawing.Point(4, 102)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(69, 12)
        Me.label5.TabIndex = 71
        Me.label5.Text = "S2F23 rsack"
        '
        'cbS1F17
        '
        Me.cbS1F17.FormattingEnabled = True
        Me.cbS1F17.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS1F17.Location = New System.Drawing.Point(84, 68)
        Me.cbS1F17.Name = "cbS1F17"
        Me.cbS1F17.Size = New System.Drawing.Size(66, 20)
        Me.cbS1F17.TabIndex = 70
        Me.cbS1F17.Text = "通常"
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(4, 71)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(74, 12)
        Me.label3.TabIndex = 69
        Me.label3.Text = "S1F17 onlack"
        '
        'cbS1F15
        '
        Me.cbS1F15.FormattingEnabled = True
        Me.cbS1F15.Items.AddRange(New Object() {"通常", "  1", "  2", "  3", "  4", "  5", "  6", "  7", "  8", "  9", " 10", " 11", " 12", " 13", " 14", " 15"})
        Me.cbS1F15.Location = New System.Drawing.Point(84, 38)
        Me.cbS1F15.Name = "cbS1F15"
        Me.cbS1F15.Size = New System.Drawing.Size(66, 20)
        Me.cbS1F15.TabIndex = 68
        Me.cbS1F15.Text = "通常"
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(4, 41)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(72, 12)
        Me.label2.TabIndex = 67
        Me.label2.Text = "S1F15 oflack"
        '
        'btnQuit
        '
        Me.btnQuit.Location = New System.Drawing.Point(291, 502)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(61, 23)
        Me.btnQuit.TabIndex = 66
        Me.btnQuit.Text = "閉じる"
        Me.btnQuit.UseVisualStyleBackColor = True
        '
        'btnSet
        '
        Me.btnSet.Location = New System.Drawing.Point(208, 502)
        Me.btnSet.Name = "btnSet"
        Me.btnSet.Size = New System.Drawing.Size(67, 23)
        Me.btnSet.TabIndex = 65
        Me.btnSet.Text = "設定"
        Me.btnSet.UseVisualStyleBackColor = True
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(2, 7)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(298, 12)
        Me.label1.TabIndex = 64
        Me.label1.Text = "受信した１次ﾒｯｾｰｼﾞに対して応答するAckの値を設定します。"
        '
        'formAckSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(354, 528)
        Me.Controls.Add(Me.btnDefault)
        Me.Controls.Add(Me.cbS16F27)
        Me.Controls.Add(Me.label20)
        Me.Controls.Add(Me.cbS16F17)
        Me.Controls.Add(Me.label21)
        Me.Controls.Add(Me.cbS16F15)
        Me.Controls.Add(Me.label22)
        Me.Controls.Add(Me.cbS16F11)
        Me.Controls.Add(Me.label23)
        Me.Controls.Add(Me.cbS16F5)
        Me.Controls.Add(Me.label24)
        Me.Controls.Add(Me.cbS15F13)
        Me.Controls.Add(Me.label25)
        Me.Controls.Add(Me.cbS15F5)
        Me.Controls.Add(Me.label26)
        Me.Controls.Add(Me.cbS15F3)
        Me.Controls.Add(Me.label27)
        Me.Controls.Add(Me.cbS14F21)
        Me.Controls.Add(Me.label28)
        Me.Controls.Add(Me.cbS14F19)
        Me.Controls.Add(Me.label29)
        Me.Controls.Add(Me.cbS14F11)
        Me.Controls.Add(Me.label30)
        Me.Controls.Add(Me.cbS14F9)
        Me.Controls.Add(Me.label31)
        Me.Controls.Add(Me.cbS10F5)
        Me.Controls.Add(Me.label32)
        Me.Controls.Add(Me.cbS10F3)
        Me.Controls.Add(Me.label33)
        Me.Controls.Add(Me.cbS7F23)
        Me.Controls.Add(Me.label15)
        Me.Controls.Add(Me.cbS7F3)
        Me.Controls.Add(Me.label16)
        Me.Controls.Add(Me.cbS7F1)
        Me.Controls.Add(Me.label17)
        Me.Controls.Add(Me.cbS3F35)
        Me.Controls.Add(Me.label10)
        Me.Controls.Add(Me.cbS3F27)
        Me.Controls.Add(Me.label11)
        Me.Controls.Add(Me.cbS3F25)
        Me.Controls.Add(Me.label12)
        Me.Controls.Add(Me.cbS3F23)
        Me.Controls.Add(Me.label13)
        Me.Controls.Add(Me.cbS3F17)
        Me.Controls.Add(Me.label6)
        Me.Controls.Add(Me.cbS2F49)
        Me.Controls.Add(Me.label7)
        Me.Controls.Add(Me.cbS2F45)
        Me.Controls.Add(Me.label8)
        Me.Controls.Add(Me.cbS2F43)
        Me.Controls.Add(Me.label9)
        Me.Controls.Add(Me.cbS2F41)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.cbS2F23)
        Me.Controls.Add(Me.label5)
        Me.Controls.Add(Me.cbS1F17)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.cbS1F15)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnSet)
        Me.Controls.Add(Me.label1)
        Me.Name = "formAckSet"
        Me.Text = "formAckSet"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents btnDefault As System.Windows.Forms.Button
    Private WithEvents cbS16F27 As System.Windows.Forms.ComboBox
    Private WithEvents label20 As System.Windows.Forms.Label
    Private WithEvents cbS16F17 As System.Windows.Forms.ComboBox
    Private WithEvents label21 As System.Windows.Forms.Label
    Private WithEvents cbS16F15 As System.Windows.Forms.ComboBox
    Private WithEvents label22 As System.Windows.Forms.Label
    Private WithEvents cbS16F11 As System.Windows.Forms.ComboBox
    Private WithEvents label23 As System.Windows.Forms.Label
    Private WithEvents cbS16F5 As System.Windows.Forms.ComboBox
    Private WithEvents label24 As System.Windows.Forms.Label
    Private WithEvents cbS15F13 As System.Windows.Forms.ComboBox
    Private WithEvents label25 As System.Windows.Forms.Label
    Private WithEvents cbS15F5 As System.Windows.Forms.ComboBox
    Private WithEvents label26 As System.Windows.Forms.Label
    Private WithEvents cbS15F3 As System.Windows.Forms.ComboBox
    Private WithEvents label27 As System.Windows.Forms.Label
    Private WithEvents cbS14F21 As System.Windows.Forms.ComboBox
    Private WithEvents label28 As System.Windows.Forms.Label
    Private WithEvents cbS14F19 As System.Windows.Forms.ComboBox
    Private WithEvents label29 As System.Windows.Forms.Label
    Private WithEvents cbS14F11 As System.Windows.Forms.ComboBox
    Private WithEvents label30 As System.Windows.Forms.Label
    Private WithEvents cbS14F9 As System.Windows.Forms.ComboBox
    Private WithEvents label31 As System.Windows.Forms.Label
    Private WithEvents cbS10F5 As System.Windows.Forms.ComboBox
    Private WithEvents label32 As System.Windows.Forms.Label
    Private WithEvents cbS10F3 As System.Windows.Forms.ComboBox
    Private WithEvents label33 As System.Windows.Forms.Label
    Private WithEvents cbS7F23 As System.Windows.Forms.ComboBox
    Private WithEvents label15 As System.Windows.Forms.Label
    Private WithEvents cbS7F3 As System.Windows.Forms.ComboBox
    Private WithEvents label16 As System.Windows.Forms.Label
    Private WithEvents cbS7F1 As System.Windows.Forms.ComboBox
    Private WithEvents label17 As System.Windows.Forms.Label
    Private WithEvents cbS3F35 As System.Windows.Forms.ComboBox
    Private WithEvents label10 As System.Windows.Forms.Label
    Private WithEvents cbS3F27 As System.Windows.Forms.ComboBox
    Private WithEvents label11 As System.Windows.Forms.Label
    Private WithEvents cbS3F25 As System.Windows.Forms.ComboBox
    Private WithEvents label12 As System.Windows.Forms.Label
    Private WithEvents cbS3F23 As System.Windows.Forms.ComboBox
    Private WithEvents label13 As System.Windows.Forms.Label
    Private WithEvents cbS3F17 As System.Windows.Forms.ComboBox
    Private WithEvents label6 As System.Windows.Forms.Label
    Private WithEvents cbS2F49 As System.Windows.Forms.ComboBox
    Private WithEvents label7 As System.Windows.Forms.Label
    Private WithEvents cbS2F45 As System.Windows.Forms.ComboBox
    Private WithEvents label8 As System.Windows.Forms.Label
    Private WithEvents cbS2F43 As System.Windows.Forms.ComboBox
    Private WithEvents label9 As System.Windows.Forms.Label
    Private WithEvents cbS2F41 As System.Windows.Forms.ComboBox
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents cbS2F23 As System.Windows.Forms.ComboBox
    Private WithEvents label5 As System.Windows.Forms.Label
    Private WithEvents cbS1F17 As System.Windows.Forms.ComboBox
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents cbS1F15 As System.Windows.Forms.ComboBox
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents btnQuit As System.Windows.Forms.Button
    Private WithEvents btnSet As System.Windows.Forms.Button
    Private WithEvents label1 As System.Windows.Forms.Label
End Class
