namespace CalvoNor
{
    partial class formVSet
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.btnRefresh = new System.Windows.Forms.Button();
            this.btnDel = new System.Windows.Forms.Button();
            this.btnRestore = new System.Windows.Forms.Button();
            this.btnNew = new System.Windows.Forms.Button();
            this.btnEdit = new System.Windows.Forms.Button();
            this.dgvList = new System.Windows.Forms.DataGridView();
            this.clmNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmItem = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnReset = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.gbID = new System.Windows.Forms.GroupBox();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.edtName = new System.Windows.Forms.TextBox();
            this.edtID = new System.Windows.Forms.TextBox();
            this.grpLV = new System.Windows.Forms.GroupBox();
            this.btnVDel = new System.Windows.Forms.Button();
            this.btnVIns = new System.Windows.Forms.Button();
            this.btnReplace = new System.Windows.Forms.Button();
            this.btnLCancel = new System.Windows.Forms.Button();
            this.btnDV = new System.Windows.Forms.Button();
            this.btnSV = new System.Windows.Forms.Button();
            this.btnEC = new System.Windows.Forms.Button();
            this.dgvDef = new System.Windows.Forms.DataGridView();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvNest = new System.Windows.Forms.DataGridView();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.textBox1 = new System.Windows.Forms.TextBox();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.btnFormat = new System.Windows.Forms.Button();
            this.btnCE = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.dgvList)).BeginInit();
            this.gbID.SuspendLayout();
            this.grpLV.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvDef)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dgvNest)).BeginInit();
            this.SuspendLayout();
            // 
            // btnRefresh
            // 
            this.btnRefresh.Location = new System.Drawing.Point(8, 5);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(48, 23);
            this.btnRefresh.TabIndex = 0;
            this.btnRefresh.Text = "更新";
            this.btnRefresh.UseVisualStyleBackColor = true;
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            // 
            // btnDel
            // 
            this.btnDel.Location = new System.Drawing.Point(62, 5);
            this.btnDel.Name = "btnDel";
            this.btnDel.Size = new System.Drawing.Size(48, 23);
            this.btnDel.TabIndex = 1;
            this.btnDel.Text = "削除";
            this.btnDel.UseVisualStyleBackColor = true;
            this.btnDel.Click += new System.EventHandler(this.btnDel_Click);
            // 
            // btnRestore
            // 
            this.btnRestore.Location = new System.Drawing.Point(116, 5);
            this.btnRestore.Name = "btnRestore";
            this.btnRestore.Size = new System.Drawing.Size(48, 23);
            this.btnRestore.TabIndex = 2;
            this.btnRestore.Text = "復活";
            this.btnRestore.UseVisualStyleBackColor = true;
            this.btnRestore.Click += new System.EventHandler(this.btnRestore_Click);
            // 
            // btnNew
            // 
            this.btnNew.Location = new System.Drawing.Point(170, 5);
            this.btnNew.Name = "btnNew";
            this.btnNew.Size = new System.Drawing.Size(48, 23);
            this.btnNew.TabIndex = 3;
            this.btnNew.Text = "新規";
            this.btnNew.UseVisualStyleBackColor = true;
            this.btnNew.Click += new System.EventHandler(this.btnNew_Click);
            // 
            // btnEdit
            // 
            this.btnEdit.Location = new System.Drawing.Point(224, 5);
            this.btnEdit.Name = "btnEdit";
            this.btnEdit.Size = new System.Drawing.Size(48, 23);
            this.btnEdit.TabIndex = 4;
            this.btnEdit.Text = "編集";
            this.btnEdit.UseVisualStyleBackColor = true;
            this.btnEdit.Click += new System.EventHandler(this.btnEdit_Click);
            // 
            // dgvList
            // 
            this.dgvList.BackgroundColor = System.Drawing.SystemColors.Control;
            this.dgvList.ColumnHeadersHeight = 18;
            this.dgvList.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.clmNumber,
            this.clmItem});
            this.dgvList.Location = new System.Drawing.Point(5, 34);
            this.dgvList.Name = "dgvList";
            this.dgvList.ReadOnly = true;
            this.dgvList.RowHeadersVisible = false;
            this.dgvList.RowTemplate.Height = 21;
            this.dgvList.Size = new System.Drawing.Size(284, 564);
            this.dgvList.TabIndex = 5;
            this.toolTip1.SetToolTip(this.dgvList, "登録済みの変数ID表です。");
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
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(337, 5);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(48, 23);
            this.btnOK.TabIndex = 6;
            this.btnOK.Text = "確定";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnReset
            // 
            this.btnReset.Location = new System.Drawing.Point(412, 5);
            this.btnReset.Name = "btnReset";
            this.btnReset.Size = new System.Drawing.Size(76, 23);
            this.btnReset.TabIndex = 7;
            this.btnReset.Text = "全ﾃﾞｰﾀﾘｾｯﾄ";
            this.btnReset.UseVisualStyleBackColor = true;
            this.btnReset.Click += new System.EventHandler(this.btnReset_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(650, 5);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(48, 23);
            this.btnCancel.TabIndex = 8;
            this.btnCancel.Text = "閉じる";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // gbID
            // 
            this.gbID.Controls.Add(this.label2);
            this.gbID.Controls.Add(this.label1);
            this.gbID.Controls.Add(this.edtName);
            this.gbID.Controls.Add(this.edtID);
            this.gbID.Location = new System.Drawing.Point(302, 36);
            this.gbID.Name = "gbID";
            this.gbID.Size = new System.Drawing.Size(312, 73);
            this.gbID.TabIndex = 9;
            this.gbID.TabStop = false;
            this.gbID.Text = "EC";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(9, 51);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(41, 12);
            this.label2.TabIndex = 3;
            this.label2.Text = "変数名";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(9, 21);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(40, 12);
            this.label1.TabIndex = 2;
            this.label1.Text = "変数ID";
            // 
            // edtName
            // 
            this.edtName.Location = new System.Drawing.Point(50, 48);
            this.edtName.Name = "edtName";
            this.edtName.Size = new System.Drawing.Size(241, 19);
            this.edtName.TabIndex = 1;
            // 
            // edtID
            // 
            this.edtID.Location = new System.Drawing.Point(50, 18);
            this.edtID.Name = "edtID";
            this.edtID.Size = new System.Drawing.Size(100, 19);
            this.edtID.TabIndex = 0;
            // 
            // grpLV
            // 
            this.grpLV.Controls.Add(this.btnVDel);
            this.grpLV.Controls.Add(this.btnVIns);
            this.grpLV.Controls.Add(this.btnReplace);
            this.grpLV.Controls.Add(this.btnLCancel);
            this.grpLV.Controls.Add(this.btnDV);
            this.grpLV.Controls.Add(this.btnSV);
            this.grpLV.Controls.Add(this.btnEC);
            this.grpLV.Location = new System.Drawing.Point(739, 16);
            this.grpLV.Name = "grpLV";
            this.grpLV.Size = new System.Drawing.Size(337, 92);
            this.grpLV.TabIndex = 10;
            this.grpLV.TabStop = false;
            this.grpLV.Text = "LISTｱｲﾃﾑに含める変数ID設定操作";
            // 
            // btnVDel
            // 
            this.btnVDel.Location = new System.Drawing.Point(162, 59);
            this.btnVDel.Name = "btnVDel";
            this.btnVDel.Size = new System.Drawing.Size(59, 23);
            this.btnVDel.TabIndex = 13;
            this.btnVDel.Text = "削除";
            this.btnVDel.UseVisualStyleBackColor = true;
            this.btnVDel.Click += new System.EventHandler(this.btnVDel_Click);
            // 
            // btnVIns
            // 
            this.btnVIns.Location = new System.Drawing.Point(84, 59);
            this.btnVIns.Name = "btnVIns";
            this.btnVIns.Size = new System.Drawing.Size(59, 23);
            this.btnVIns.TabIndex = 12;
            this.btnVIns.Text = "挿入";
            this.btnVIns.UseVisualStyleBackColor = true;
            this.btnVIns.Click += new System.EventHandler(this.btnVIns_Click);
            // 
            // btnReplace
            // 
            this.btnReplace.Location = new System.Drawing.Point(6, 59);
            this.btnReplace.Name = "btnReplace";
            this.btnReplace.Size = new System.Drawing.Size(59, 23);
            this.btnReplace.TabIndex = 11;
            this.btnReplace.Text = "上書き";
            this.btnReplace.UseVisualStyleBackColor = true;
            this.btnReplace.Click += new System.EventHandler(this.btnReplace_Click);
            // 
            // btnLCancel
            // 
            this.btnLCancel.Location = new System.Drawing.Point(238, 20);
            this.btnLCancel.Name = "btnLCancel";
            this.btnLCancel.Size = new System.Drawing.Size(92, 23);
            this.btnLCancel.TabIndex = 10;
            this.btnLCancel.Text = "一覧表を閉じる";
            this.btnLCancel.UseVisualStyleBackColor = true;
            this.btnLCancel.Click += new System.EventHandler(this.btnLCancel_Click);
            // 
            // btnDV
            // 
            this.btnDV.Location = new System.Drawing.Point(162, 21);
            this.btnDV.Name = "btnDV";
            this.btnDV.Size = new System.Drawing.Size(59, 23);
            this.btnDV.TabIndex = 9;
            this.btnDV.Text = "DV参照";
            this.btnDV.UseVisualStyleBackColor = true;
            this.btnDV.Click += new System.EventHandler(this.btnDV_Click);
            // 
            // btnSV
            // 
            this.btnSV.Location = new System.Drawing.Point(84, 21);
            this.btnSV.Name = "btnSV";
            this.btnSV.Size = new System.Drawing.Size(59, 23);
            this.btnSV.TabIndex = 8;
            this.btnSV.Text = "SV参照";
            this.btnSV.UseVisualStyleBackColor = true;
            this.btnSV.Click += new System.EventHandler(this.btnSV_Click);
            // 
            // btnEC
            // 
            this.btnEC.Location = new System.Drawing.Point(6, 21);
            this.btnEC.Name = "btnEC";
            this.btnEC.Size = new System.Drawing.Size(59, 23);
            this.btnEC.TabIndex = 7;
            this.btnEC.Text = "EC参照";
            this.btnEC.UseVisualStyleBackColor = true;
            this.btnEC.Click += new System.EventHandler(this.btnEC_Click);
            // 
            // dgvDef
            // 
            this.dgvDef.BackgroundColor = System.Drawing.SystemColors.Control;
            this.dgvDef.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvDef.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.dataGridViewTextBoxColumn1,
            this.dataGridViewTextBoxColumn2});
            this.dgvDef.Location = new System.Drawing.Point(302, 114);
            this.dgvDef.Name = "dgvDef";
            this.dgvDef.RowHeadersVisible = false;
            this.dgvDef.RowTemplate.Height = 21;
            this.dgvDef.Size = new System.Drawing.Size(508, 408);
            this.dgvDef.TabIndex = 11;
            this.dgvDef.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvDef_CellDoubleClick);
            this.dgvDef.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvDef_CellClick);
            // 
            // dataGridViewTextBoxColumn1
            // 
            this.dataGridViewTextBoxColumn1.HeaderText = "番号";
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            this.dataGridViewTextBoxColumn1.Width = 40;
            // 
            // dataGridViewTextBoxColumn2
            // 
            this.dataGridViewTextBoxColumn2.HeaderText = "項目名";
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            // 
            // dgvNest
            // 
            this.dgvNest.BackgroundColor = System.Drawing.SystemColors.Control;
            this.dgvNest.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvNest.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.dataGridViewTextBoxColumn3,
            this.dataGridViewTextBoxColumn4});
            this.dgvNest.Location = new System.Drawing.Point(821, 114);
            this.dgvNest.Name = "dgvNest";
            this.dgvNest.ReadOnly = true;
            this.dgvNest.RowHeadersVisible = false;
            this.dgvNest.RowTemplate.Height = 21;
            this.dgvNest.Size = new System.Drawing.Size(284, 484);
            this.dgvNest.TabIndex = 12;
            this.dgvNest.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvNest_CellClick);
            // 
            // dataGridViewTextBoxColumn3
            // 
            this.dataGridViewTextBoxColumn3.HeaderText = "番号";
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            this.dataGridViewTextBoxColumn3.ReadOnly = true;
            this.dataGridViewTextBoxColumn3.Width = 40;
            // 
            // dataGridViewTextBoxColumn4
            // 
            this.dataGridViewTextBoxColumn4.HeaderText = "項目名";
            this.dataGridViewTextBoxColumn4.Name = "dataGridViewTextBoxColumn4";
            this.dataGridViewTextBoxColumn4.ReadOnly = true;
            // 
            // textBox1
            // 
            this.textBox1.BackColor = System.Drawing.SystemColors.Control;
            this.textBox1.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.textBox1.Location = new System.Drawing.Point(302, 548);
            this.textBox1.Multiline = true;
            this.textBox1.Name = "textBox1";
            this.textBox1.Size = new System.Drawing.Size(502, 50);
            this.textBox1.TabIndex = 13;
            this.textBox1.Text = "Formatの設定値行のｾﾙをﾀﾞﾌﾞﾙｸﾘｯｸするとﾃﾞｰﾀｱｲﾃﾑ選択画面がﾎﾟｯﾌﾟｱｯﾌﾟされます。\r\nFormat Aの場合、Nominal値設定の後、Sizeが更新されます。\r\nSV設定画面でCEID行のｾﾙをﾀﾞﾌﾞﾙｸﾘｯｸするとCEID選択画面がﾎﾟｯﾌﾟｱｯﾌﾟされます。";
            // 
            // btnFormat
            // 
            this.btnFormat.Location = new System.Drawing.Point(631, 57);
            this.btnFormat.Name = "btnFormat";
            this.btnFormat.Size = new System.Drawing.Size(85, 23);
            this.btnFormat.TabIndex = 14;
            this.btnFormat.Text = "format選択";
            this.btnFormat.UseVisualStyleBackColor = true;
            this.btnFormat.Click += new System.EventHandler(this.btnFormat_Click);
            // 
            // btnCE
            // 
            this.btnCE.Location = new System.Drawing.Point(631, 87);
            this.btnCE.Name = "btnCE";
            this.btnCE.Size = new System.Drawing.Size(85, 23);
            this.btnCE.TabIndex = 15;
            this.btnCE.Text = "CE選択";
            this.btnCE.UseVisualStyleBackColor = true;
            this.btnCE.Click += new System.EventHandler(this.btnCE_Click);
            // 
            // formVSet
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1107, 603);
            this.Controls.Add(this.btnCE);
            this.Controls.Add(this.btnFormat);
            this.Controls.Add(this.textBox1);
            this.Controls.Add(this.dgvNest);
            this.Controls.Add(this.dgvDef);
            this.Controls.Add(this.grpLV);
            this.Controls.Add(this.gbID);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnReset);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.dgvList);
            this.Controls.Add(this.btnEdit);
            this.Controls.Add(this.btnNew);
            this.Controls.Add(this.btnRestore);
            this.Controls.Add(this.btnDel);
            this.Controls.Add(this.btnRefresh);
            this.Name = "formVSet";
            this.Text = "formVSet";
            this.Load += new System.EventHandler(this.formVSet_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formVSet_FormClosing);
            ((System.ComponentModel.ISupportInitialize)(this.dgvList)).EndInit();
            this.gbID.ResumeLayout(false);
            this.gbID.PerformLayout();
            this.grpLV.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvDef)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dgvNest)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Button btnRefresh;
        private System.Windows.Forms.Button btnDel;
        private System.Windows.Forms.Button btnRestore;
        private System.Windows.Forms.Button btnNew;
        private System.Windows.Forms.Button btnEdit;
        private System.Windows.Forms.DataGridView dgvList;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmNumber;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmItem;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnReset;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Timer timer1;
        private System.Windows.Forms.GroupBox gbID;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox edtName;
        private System.Windows.Forms.TextBox edtID;
        private System.Windows.Forms.GroupBox grpLV;
        private System.Windows.Forms.Button btnEC;
        private System.Windows.Forms.Button btnLCancel;
        private System.Windows.Forms.Button btnDV;
        private System.Windows.Forms.Button btnSV;
        private System.Windows.Forms.Button btnReplace;
        private System.Windows.Forms.Button btnVDel;
        private System.Windows.Forms.Button btnVIns;
        private System.Windows.Forms.DataGridView dgvDef;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private System.Windows.Forms.DataGridView dgvNest;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn4;
        private System.Windows.Forms.TextBox textBox1;
        private System.Windows.Forms.ToolTip toolTip1;
        private System.Windows.Forms.Button btnFormat;
        private System.Windows.Forms.Button btnCE;
    }
}
