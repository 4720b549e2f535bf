namespace CalvoNor
{
    partial class formTrace
    {
        /// <summary>
        /// 必要なデザイナー変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースが破棄される場合 true、破棄されない場合は false です。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region フォーム デザイナーで生成されたコード

        /// <summary>
        /// デザイナー サポートに必要なメソッドです。このメソッドの内容を
        /// コード エディターで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.btnRestore = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnReset = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.dgvVar = new System.Windows.Forms.DataGridView();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvList = new System.Windows.Forms.DataGridView();
            this.clmNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmItem = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.btnEdit = new System.Windows.Forms.Button();
            this.btnNew = new System.Windows.Forms.Button();
            this.btnDel = new System.Windows.Forms.Button();
            this.btnRefresh = new System.Windows.Forms.Button();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.label4 = new System.Windows.Forms.Label();
            this.labCeon = new System.Windows.Forms.Label();
            this.edtRepgsz = new System.Windows.Forms.TextBox();
            this.label7 = new System.Windows.Forms.Label();
            this.edtTotSmp = new System.Windows.Forms.TextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.edtDsper = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.edtName = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.edtID = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.dgvSelVid = new System.Windows.Forms.DataGridView();
            this.grpLV = new System.Windows.Forms.GroupBox();
            this.btnRpDel = new System.Windows.Forms.Button();
            this.btnRpIns = new System.Windows.Forms.Button();
            this.btnReplace = new System.Windows.Forms.Button();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.dgvVar)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dgvList)).BeginInit();
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvSelVid)).BeginInit();
            this.grpLV.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnRestore
            // 
            this.btnRestore.Location = new System.Drawing.Point(113, 7);
            this.btnRestore.Name = "btnRestore";
            this.btnRestore.Size = new System.Drawing.Size(48, 23);
            this.btnRestore.TabIndex = 30;
            this.btnRestore.Text = "復活";
            this.btnRestore.UseVisualStyleBackColor = true;
            this.btnRestore.Click += new System.EventHandler(this.btnRestore_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(506, 7);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(48, 23);
            this.btnCancel.TabIndex = 29;
            this.btnCancel.Text = "閉じる";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnReset
            // 
            this.btnReset.Location = new System.Drawing.Point(380, 7);
            this.btnReset.Name = "btnReset";
            this.btnReset.Size = new System.Drawing.Size(76, 23);
            this.btnReset.TabIndex = 28;
            this.btnReset.Text = "全ﾃﾞｰﾀﾘｾｯﾄ";
            this.btnReset.UseVisualStyleBackColor = true;
            this.btnReset.Click += new System.EventHandler(this.btnReset_Click);
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(302, 7);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(48, 23);
            this.btnOK.TabIndex = 27;
            this.btnOK.Text = "確定";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // dgvVar
            // 
            this.dgvVar.BackgroundColor = System.Drawing.SystemColors.Control;
            this.dgvVar.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvVar.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.dataGridViewTextBoxColumn3,
            this.dataGridViewTextBoxColumn4});
            this.dgvVar.Location = new System.Drawing.Point(291, 180);
            this.dgvVar.Name = "dgvVar";
            this.dgvVar.RowHeadersVisible = false;
            this.dgvVar.RowTemplate.Height = 21;
            this.dgvVar.Size = new System.Drawing.Size(284, 422);
            this.dgvVar.TabIndex = 26;
            this.dgvVar.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvVid_CellDoubleClick);
            this.dgvVar.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvVid_CellClick);
            // 
            // dataGridViewTextBoxColumn3
            // 
            this.dataGridViewTextBoxColumn3.HeaderText = "番号";
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            this.dataGridViewTextBoxColumn3.Width = 40;
            // 
            // dataGridViewTextBoxColumn4
            // 
            this.dataGridViewTextBoxColumn4.HeaderText = "項目名";
            this.dataGridViewTextBoxColumn4.Name = "dataGridViewTextBoxColumn4";
            // 
            // dgvList
            // 
            this.dgvList.BackgroundColor = System.Drawing.SystemColors.Control;
            this.dgvList.ColumnHeadersHeight = 18;
            this.dgvList.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.clmNumber,
            this.clmItem});
            this.dgvList.Location = new System.Drawing.Point(2, 37);
            this.dgvList.Name = "dgvList";
            this.dgvList.ReadOnly = true;
            this.dgvList.RowHeadersVisible = false;
            this.dgvList.RowTemplate.Height = 21;
            this.dgvList.Size = new System.Drawing.Size(284, 565);
            this.dgvList.TabIndex = 25;
            this.dgvList.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvList_CellDoubleClick);
            this.dgvList.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvList_CellClick);
            // 
            // clmNumber
            // 
            this.clmNumber.HeaderText = "番号";
            this.clmNumber.Name = "clmNumber";
            this.clmNumber.ReadOnly = true;
            this.clmNumber.Width = 40;
            // 
            // clmItem
            // 
            this.clmItem.HeaderText = "項目名";
            this.clmItem.Name = "clmItem";
            this.clmItem.ReadOnly = true;
            // 
            // btnEdit
            // 
            this.btnEdit.Location = new System.Drawing.Point(223, 7);
            this.btnEdit.Name = "btnEdit";
            this.btnEdit.Size = new System.Drawing.Size(48, 23);
            this.btnEdit.TabIndex = 24;
            this.btnEdit.Text = "編集";
            this.btnEdit.UseVisualStyleBackColor = true;
            this.btnEdit.Click += new System.EventHandler(this.btnEdit_Click);
            // 
            // btnNew
            // 
            this.btnNew.Location = new System.Drawing.Point(168, 7);
            this.btnNew.Name = "btnNew";
            this.btnNew.Size = new System.Drawing.Size(48, 23);
            this.btnNew.TabIndex = 23;
            this.btnNew.Text = "新規";
            this.btnNew.UseVisualStyleBackColor = true;
            this.btnNew.Click += new System.EventHandler(this.btnNew_Click);
            // 
            // btnDel
            // 
            this.btnDel.Location = new System.Drawing.Point(58, 7);
            this.btnDel.Name = "btnDel";
            this.btnDel.Size = new System.Drawing.Size(48, 23);
            this.btnDel.TabIndex = 22;
            this.btnDel.Text = "削除";
            this.btnDel.UseVisualStyleBackColor = true;
            this.btnDel.Click += new System.EventHandler(this.btnDel_Click);
            // 
            // btnRefresh
            // 
            this.btnRefresh.Location = new System.Drawing.Point(4, 7);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(48, 23);
            this.btnRefresh.TabIndex = 21;
            this.btnRefresh.Text = "更新";
            this.btnRefresh.UseVisualStyleBackColor = true;
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.label4);
            this.groupBox1.Controls.Add(this.labCeon);
            this.groupBox1.Controls.Add(this.edtRepgsz);
            this.groupBox1.Controls.Add(this.label7);
            this.groupBox1.Controls.Add(this.edtTotSmp);
            this.groupBox1.Controls.Add(this.label6);
            this.groupBox1.Controls.Add(this.edtDsper);
            this.groupBox1.Controls.Add(this.label3);
            this.groupBox1.Controls.Add(this.edtName);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Controls.Add(this.edtID);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Location = new System.Drawing.Point(291, 33);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(284, 143);
            this.groupBox1.TabIndex = 31;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "トレース";
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(50, 128);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(31, 12);
            this.label4.TabIndex = 15;
            this.label4.Text = "ｻｲｽﾞ";
            // 
            // labCeon
            // 
            this.labCeon.AutoSize = true;
            this.labCeon.Location = new System.Drawing.Point(185, 65);
            this.labCeon.Name = "labCeon";
            this.labCeon.Size = new System.Drawing.Size(95, 12);
            this.labCeon.TabIndex = 14;
            this.labCeon.Text = "HHMMSSCC(8桁)";
            // 
            // edtRepgsz
            // 
            this.edtRepgsz.Location = new System.Drawing.Point(87, 114);
            this.edtRepgsz.Name = "edtRepgsz";
            this.edtRepgsz.Size = new System.Drawing.Size(96, 19);
            this.edtRepgsz.TabIndex = 13;
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(9, 115);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(72, 12);
            this.label7.TabIndex = 12;
            this.label7.Text = "ﾚﾎﾟｰﾄｸﾞﾙｰﾌﾟ";
            // 
            // edtTotSmp
            // 
            this.edtTotSmp.Location = new System.Drawing.Point(87, 88);
            this.edtTotSmp.Name = "edtTotSmp";
            this.edtTotSmp.Size = new System.Drawing.Size(96, 19);
            this.edtTotSmp.TabIndex = 11;
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(8, 93);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(74, 12);
            this.label6.TabIndex = 10;
            this.label6.Text = "合計ｻﾝﾌﾟﾙ数";
            // 
            // edtDsper
            // 
            this.edtDsper.Location = new System.Drawing.Point(86, 62);
            this.edtDsper.Name = "edtDsper";
            this.edtDsper.Size = new System.Drawing.Size(96, 19);
            this.edtDsper.TabIndex = 5;
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(9, 67);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(53, 12);
            this.label3.TabIndex = 4;
            this.label3.Text = "時間周期";
            // 
            // edtName
            // 
            this.edtName.Location = new System.Drawing.Point(58, 38);
            this.edtName.Name = "edtName";
            this.edtName.Size = new System.Drawing.Size(139, 19);
            this.edtName.TabIndex = 3;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(7, 41);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(29, 12);
            this.label2.TabIndex = 2;
            this.label2.Text = "名前";
            // 
            // edtID
            // 
            this.edtID.Location = new System.Drawing.Point(58, 14);
            this.edtID.Name = "edtID";
            this.edtID.Size = new System.Drawing.Size(139, 19);
            this.edtID.TabIndex = 1;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(7, 17);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(45, 12);
            this.label1.TabIndex = 0;
            this.label1.Text = "ﾄﾚｰｽID";
            // 
            // dgvSelVid
            // 
            this.dgvSelVid.BackgroundColor = System.Drawing.SystemColors.Control;
            this.dgvSelVid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvSelVid.Location = new System.Drawing.Point(581, 71);
            this.dgvSelVid.MultiSelect = false;
            this.dgvSelVid.Name = "dgvSelVid";
            this.dgvSelVid.RowHeadersVisible = false;
            this.dgvSelVid.RowTemplate.Height = 21;
            this.dgvSelVid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
            this.dgvSelVid.Size = new System.Drawing.Size(284, 531);
            this.dgvSelVid.TabIndex = 33;
            this.dgvSelVid.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvSelVid_CellClick);
            this.dgvSelVid.CellContentDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvSelVid_CellContentDoubleClick);
            // 
            // grpLV
            // 
            this.grpLV.Controls.Add(this.btnRpDel);
            this.grpLV.Controls.Add(this.btnRpIns);
            this.grpLV.Controls.Add(this.btnReplace);
            this.grpLV.Location = new System.Drawing.Point(581, 6);
            this.grpLV.Name = "grpLV";
            this.grpLV.Size = new System.Drawing.Size(284, 60);
            this.grpLV.TabIndex = 32;
            this.grpLV.TabStop = false;
            this.grpLV.Text = "ﾄﾚｰｽ対象にするSVIDの選択";
            // 
            // btnRpDel
            // 
            this.btnRpDel.Location = new System.Drawing.Point(162, 27);
            this.btnRpDel.Name = "btnRpDel";
            this.btnRpDel.Size = new System.Drawing.Size(59, 23);
            this.btnRpDel.TabIndex = 13;
            this.btnRpDel.Text = "削除";
            this.btnRpDel.UseVisualStyleBackColor = true;
            this.btnRpDel.Click += new System.EventHandler(this.btnRpDel_Click);
            // 
            // btnRpIns
            // 
            this.btnRpIns.Location = new System.Drawing.Point(84, 27);
            this.btnRpIns.Name = "btnRpIns";
            this.btnRpIns.Size = new System.Drawing.Size(59, 23);
            this.btnRpIns.TabIndex = 12;
            this.btnRpIns.Text = "挿入";
            this.btnRpIns.UseVisualStyleBackColor = true;
            this.btnRpIns.Click += new System.EventHandler(this.btnRpIns_Click);
            // 
            // btnReplace
            // 
            this.btnReplace.Location = new System.Drawing.Point(6, 27);
            this.btnReplace.Name = "btnReplace";
            this.btnReplace.Size = new System.Drawing.Size(59, 23);
            this.btnReplace.TabIndex = 11;
            this.btnReplace.Text = "上書き";
            this.btnReplace.UseVisualStyleBackColor = true;
            this.btnReplace.Click += new System.EventHandler(this.btnReplace_Click);
            // 
            // formTrace
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(867, 603);
            this.Controls.Add(this.dgvSelVid);
            this.Controls.Add(this.grpLV);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.btnRestore);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnReset);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.dgvVar);
            this.Controls.Add(this.dgvList);
            this.Controls.Add(this.btnEdit);
            this.Controls.Add(this.btnNew);
            this.Controls.Add(this.btnDel);
            this.Controls.Add(this.btnRefresh);
            this.Name = "formTrace";
            this.Text = "Trace　トレースIDの定義";
            this.Load += new System.EventHandler(this.formTrace_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formTrace_FormClosing);
            ((System.ComponentModel.ISupportInitialize)(this.dgvVar)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dgvList)).EndInit();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvSelVid)).EndInit();
            this.grpLV.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Button btnRestore;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnReset;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.DataGridView dgvVar;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn4;
        private System.Windows.Forms.DataGridView dgvList;
        private System.Windows.Forms.Button btnEdit;
        private System.Windows.Forms.Button btnNew;
        private System.Windows.Forms.Button btnDel;
        private System.Windows.Forms.Button btnRefresh;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Label labCeon;
        private System.Windows.Forms.TextBox edtRepgsz;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.TextBox edtTotSmp;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.TextBox edtDsper;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox edtName;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TextBox edtID;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.DataGridView dgvSelVid;
        private System.Windows.Forms.GroupBox grpLV;
        private System.Windows.Forms.Button btnRpDel;
        private System.Windows.Forms.Button btnRpIns;
        private System.Windows.Forms.Button btnReplace;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmNumber;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmItem;
        private System.Windows.Forms.ToolTip toolTip1;
    }
}
