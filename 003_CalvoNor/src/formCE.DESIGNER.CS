using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;

namespace CalvoNor
{
    public partial class formCE : System.Windows.Forms.Form
    {
        #region Windows フォーム デザイナで生成されたコード

        /// <summary> 
        /// 必要なデザイナ変数です。
        /// </summary>
        private IContainer components = null;
        private DataGridView dgvList;
        private DataGridViewTextBoxColumn clmNumber;
        private DataGridViewTextBoxColumn clmItem;
        private ToolTip toolTip1;
        private Button btnEdit;
        private Button btnNew;
        private Button btnDel;
        private Button btnRefresh;
        private DataGridView dgvRpt;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn4;
        private GroupBox gbID;
        private Label label2;
        private Label label1;
        private TextBox edtName;
        private TextBox edtID;
        private Button btnCancel;
        private Button btnReset;
        private Button btnOK;
        private GroupBox grpLV;
        private Button btnRpDel;
        private Button btnRpIns;
        private Button btnReplace;
        private DataGridView dgvSelRpid;
        private Button btnRestore;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.dgvList = new System.Windows.Forms.DataGridView();
            this.clmNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmItem = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.btnEdit = new System.Windows.Forms.Button();
            this.btnNew = new System.Windows.Forms.Button();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.btnDel = new System.Windows.Forms.Button();
            this.btnRefresh = new System.Windows.Forms.Button();
            this.dgvRpt = new System.Windows.Forms.DataGridView();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.gbID = new System.Windows.Forms.GroupBox();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.edtName = new System.Windows.Forms.TextBox();
            this.edtID = new System.Windows.Forms.TextBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnReset = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.grpLV = new System.Windows.Forms.GroupBox();
            this.btnRpDel = new System.Windows.Forms.Button();
            this.btnRpIns = new System.Windows.Forms.Button();
            this.btnReplace = new System.Windows.Forms.Button();
            this.dgvSelRpid = new System.Windows.Forms.DataGridView();
            this.btnRestore = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.dgvList)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dgvRpt)).BeginInit();
            this.gbID.SuspendLayout();
            this.grpLV.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvSelRpid)).BeginInit();
            this.SuspendLayout();
            // 
            // dgvList
            // 
            this.dgvList.BackgroundColor = System.Drawing.SystemColors.Control;
            this.dgvList.ColumnHeadersHeight = 18;
            this.dgvList.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.clmNumber,
            this.clmItem});
            this.dgvList.Location = new System.Drawing.Point(2, 34);
            this.dgvList.Name = "dgvList";
            this.dgvList.ReadOnly = true;
            this.dgvList.RowHeadersVisible = false;
            this.dgvList.RowTemplate.Height = 21;
            this.dgvList.Size = new System.Drawing.Size(284, 567);
            this.dgvList.TabIndex = 10;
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
            // btnEdit
            // 
            this.btnEdit.Location = new System.Drawing.Point(224, 5);
            this.btnEdit.Name = "btnEdit";
            this.btnEdit.Size = new System.Drawing.Size(48, 23);
            this.btnEdit.TabIndex = 9;
            this.btnEdit.Text = "編集";
            this.btnEdit.UseVisualStyleBackColor = true;
            this.btnEdit.Click += new System.EventHandler(this.btnEdit_Click);
            // 
            // btnNew
            // 
            this.btnNew.Location = new System.Drawing.Point(169, 5);
            this.btnNew.Name = "btnNew";
            this.btnNew.Size = new System.Drawing.Size(48, 23);
            this.btnNew.TabIndex = 8;
            this.btnNew.Text = "新規";
            this.btnNew.UseVisualStyleBackColor = true;
            this.btnNew.Click += new System.EventHandler(this.btnNew_Click);
            // 
            // btnDel
            // 
            this.btnDel.Location = new System.Drawing.Point(59, 5);
            this.btnDel.Name = "btnDel";
            this.btnDel.Size = new System.Drawing.Size(48, 23);
            this.btnDel.TabIndex = 7;
            this.btnDel.Text = "削除";
            this.btnDel.UseVisualStyleBackColor = true;
            this.btnDel.Click += new System.EventHandler(this.btnDel_Click);
            // 
            // btnRefresh
            // 
            this.btnRefresh.Location = new System.Drawing.Point(5, 5);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(48, 23);
            this.btnRefresh.TabIndex = 6;
            this.btnRefresh.Text = "更新";
            this.btnRefresh.UseVisualStyleBackColor = true;
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            // 
            // dgvRpt
            // 
            this.dgvRpt.BackgroundColor = System.Drawing.SystemColors.Control;
            this.dgvRpt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvRpt.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.dataGridViewTextBoxColumn3,
            this.dataGridViewTextBoxColumn4});
            this.dgvRpt.Location = new System.Drawing.Point(292, 100);
            this.dgvRpt.Name = "dgvRpt";
            this.dgvRpt.RowHeadersVisible = false;
            this.dgvRpt.RowTemplate.Height = 21;
            this.dgvRpt.Size = new System.Drawing.Size(284, 501);
            this.dgvRpt.TabIndex = 13;
            this.dgvRpt.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvRpt_CellClick);
            this.dgvRpt.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvRpt_CellDoubleClick);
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
            // gbID
            // 
            this.gbID.Controls.Add(this.label2);
            this.gbID.Controls.Add(this.label1);
            this.gbID.Controls.Add(this.edtName);
            this.gbID.Controls.Add(this.edtID);
            this.gbID.Location = new System.Drawing.Point(292, 30);
            this.gbID.Name = "gbID";
            this.gbID.Size = new System.Drawing.Size(284, 63);
            this.gbID.TabIndex = 14;
            this.gbID.TabStop = false;
            this.gbID.Text = "ｲﾍﾞﾝﾄ";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(6, 47);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(47, 12);
            this.label2.TabIndex = 3;
            this.label2.Text = "ｲﾍﾞﾝﾄ名";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(6, 21);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(31, 12);
            this.label1.TabIndex = 2;
            this.label1.Text = "CEID";
            // 
            // edtName
            // 
            this.edtName.Location = new System.Drawing.Point(57, 44);
            this.edtName.Name = "edtName";
            this.edtName.Size = new System.Drawing.Size(221, 19);
            this.edtName.TabIndex = 1;
            // 
            // edtID
            // 
            this.edtID.Location = new System.Drawing.Point(57, 18);
            this.edtID.Name = "edtID";
            this.edtID.Size = new System.Drawing.Size(73, 19);
            this.edtID.TabIndex = 0;
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(507, 6);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(48, 23);
            this.btnCancel.TabIndex = 17;
            this.btnCancel.Text = "閉じる";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnReset
            // 
            this.btnReset.Location = new System.Drawing.Point(381, 6);
            this.btnReset.Name = "btnReset";
            this.btnReset.Size = new System.Drawing.Size(76, 23);
            this.btnReset.TabIndex = 16;
            this.btnReset.Text = "全ﾃﾞｰﾀﾘｾｯﾄ";
            this.btnReset.UseVisualStyleBackColor = true;
            this.btnReset.Click += new System.EventHandler(this.btnReset_Click);
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(303, 6);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(48, 23);
            this.btnOK.TabIndex = 15;
            this.btnOK.Text = "確定";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // grpLV
            // 
            this.grpLV.Controls.Add(this.btnRpDel);
            this.grpLV.Controls.Add(this.btnRpIns);
            this.grpLV.Controls.Add(this.btnReplace);
            this.grpLV.Location = new System.Drawing.Point(582, 30);
            this.grpLV.Name = "grpLV";
            this.grpLV.Size = new System.Drawing.Size(284, 63);
            this.grpLV.TabIndex = 18;
            this.grpLV.TabStop = false;
            this.grpLV.Text = "CEに含めるﾚﾎﾟｰﾄID設定操作";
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
            // dgvSelRpid
            // 
            this.dgvSelRpid.BackgroundColor = System.Drawing.SystemColors.Control;
            this.dgvSelRpid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvSelRpid.Location = new System.Drawing.Point(582, 100);
            this.dgvSelRpid.MultiSelect = false;
            this.dgvSelRpid.Name = "dgvSelRpid";
            this.dgvSelRpid.RowHeadersVisible = false;
            this.dgvSelRpid.RowTemplate.Height = 21;
            this.dgvSelRpid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
            this.dgvSelRpid.Size = new System.Drawing.Size(284, 501);
            this.dgvSelRpid.TabIndex = 19;
            this.dgvSelRpid.CellContentDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvSelRpid_CellContentDoubleClick);
            this.dgvSelRpid.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvSelRpid_CellClick);            // 
            // btnRestore
            // 
            this.btnRestore.Location = new System.Drawing.Point(114, 5);
            this.btnRestore.Name = "btnRestore";
            this.btnRestore.Size = new System.Drawing.Size(48, 23);
            this.btnRestore.TabIndex = 20;
            this.btnRestore.Text = "復活";
            this.btnRestore.UseVisualStyleBackColor = true;
            this.btnRestore.Click += new System.EventHandler(this.btnRestore_Click);
            // 
            // formCE
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(869, 603);
            this.Controls.Add(this.btnRestore);
            this.Controls.Add(this.dgvSelRpid);
            this.Controls.Add(this.grpLV);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnReset);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.gbID);
            this.Controls.Add(this.dgvRpt);
            this.Controls.Add(this.dgvList);
            this.Controls.Add(this.btnEdit);
            this.Controls.Add(this.btnNew);
            this.Controls.Add(this.btnDel);
            this.Controls.Add(this.btnRefresh);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Name = "formCE";
            this.Text = "CE 収集イベントIDの定義";
            this.Load += new System.EventHandler(this.formCE_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formCE_FormClosing);
            ((System.ComponentModel.ISupportInitialize)(this.dgvList)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dgvRpt)).EndInit();
            this.gbID.ResumeLayout(false);
            this.gbID.PerformLayout();
            this.grpLV.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvSelRpid)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
