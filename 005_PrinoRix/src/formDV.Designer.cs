namespace PrinoRix
{
    partial class formDV
    {
        private System.ComponentModel.IContainer components = null;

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
            this.btnGetAll = new System.Windows.Forms.Button();
            this.btnQuit = new System.Windows.Forms.Button();
            this.btnGetUnits = new System.Windows.Forms.Button();
            this.btnCheckVal = new System.Windows.Forms.Button();
            this.btnGetArraySize = new System.Windows.Forms.Button();
            this.btnGetMax = new System.Windows.Forms.Button();
            this.btnGetFormat = new System.Windows.Forms.Button();
            this.btnGetMin = new System.Windows.Forms.Button();
            this.btnGetName = new System.Windows.Forms.Button();
            this.btnGetNominal = new System.Windows.Forms.Button();
            this.btnGetVal = new System.Windows.Forms.Button();
            this.btnSetVal = new System.Windows.Forms.Button();
            this.btnGetList = new System.Windows.Forms.Button();
            this.txtVal = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.cbId = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.btnShowDgv = new System.Windows.Forms.Button();
            this.label4 = new System.Windows.Forms.Label();
            this.txtListSize = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.txtVidCount = new System.Windows.Forms.TextBox();
            this.btnVidListSizeZero = new System.Windows.Forms.Button();
            this.btnSetListOne = new System.Windows.Forms.Button();
            this.btnSetListAll = new System.Windows.Forms.Button();
            this.btnVidListSize = new System.Windows.Forms.Button();
            this.btnChangeSizeZero = new System.Windows.Forms.Button();
            this.btnChangeSize = new System.Windows.Forms.Button();
            this.btnSetArrayVal = new System.Windows.Forms.Button();
            this.btnGetArrayVal = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // btnGetAll
            // 
            this.btnGetAll.Location = new System.Drawing.Point(128, 71);
            this.btnGetAll.Name = "btnGetAll";
            this.btnGetAll.Size = new System.Drawing.Size(104, 24);
            this.btnGetAll.TabIndex = 67;
            this.btnGetAll.Text = "ID全情報取得";
            this.btnGetAll.Click += new System.EventHandler(this.btnGetAll_Click);
            // 
            // btnQuit
            // 
            this.btnQuit.Location = new System.Drawing.Point(179, 460);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new System.Drawing.Size(53, 23);
            this.btnQuit.TabIndex = 66;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
            // 
            // btnGetUnits
            // 
            this.btnGetUnits.Location = new System.Drawing.Point(128, 239);
            this.btnGetUnits.Name = "btnGetUnits";
            this.btnGetUnits.Size = new System.Drawing.Size(104, 23);
            this.btnGetUnits.TabIndex = 65;
            this.btnGetUnits.Text = "物理単位名取得";
            this.btnGetUnits.Click += new System.EventHandler(this.btnGetUnits_Click);
            // 
            // btnCheckVal
            // 
            this.btnCheckVal.Location = new System.Drawing.Point(8, 239);
            this.btnCheckVal.Name = "btnCheckVal";
            this.btnCheckVal.Size = new System.Drawing.Size(104, 23);
            this.btnCheckVal.TabIndex = 64;
            this.btnCheckVal.Text = "値の妥当性ﾁｪｯｸ";
            this.btnCheckVal.Click += new System.EventHandler(this.btnCheckVal_Click);
            // 
            // btnGetArraySize
            // 
            this.btnGetArraySize.Location = new System.Drawing.Point(128, 207);
            this.btnGetArraySize.Name = "btnGetArraySize";
            this.btnGetArraySize.Size = new System.Drawing.Size(104, 23);
            this.btnGetArraySize.TabIndex = 63;
            this.btnGetArraySize.Text = "配列ｻｲｽﾞ取得";
            this.btnGetArraySize.Click += new System.EventHandler(this.btnGetArraySize_Click);
            // 
            // btnGetMax
            // 
            this.btnGetMax.Location = new System.Drawing.Point(8, 207);
            this.btnGetMax.Name = "btnGetMax";
            this.btnGetMax.Size = new System.Drawing.Size(104, 23);
            this.btnGetMax.TabIndex = 62;
            this.btnGetMax.Text = "最大値取得";
            this.btnGetMax.Click += new System.EventHandler(this.btnGetMax_Click);
            // 
            // btnGetFormat
            // 
            this.btnGetFormat.Location = new System.Drawing.Point(128, 175);
            this.btnGetFormat.Name = "btnGetFormat";
            this.btnGetFormat.Size = new System.Drawing.Size(104, 23);
            this.btnGetFormat.TabIndex = 61;
            this.btnGetFormat.Text = "ﾃﾞｰﾀﾌｫｰﾏｯﾄ取得";
            this.btnGetFormat.Click += new System.EventHandler(this.btnGetFormat_Click);
            // 
            // btnGetMin
            // 
            this.btnGetMin.Location = new System.Drawing.Point(8, 175);
            this.btnGetMin.Name = "btnGetMin";
            this.btnGetMin.Size = new System.Drawing.Size(104, 23);
            this.btnGetMin.TabIndex = 60;
            this.btnGetMin.Text = "最小値取得";
            this.btnGetMin.Click += new System.EventHandler(this.btnGetMin_Click);
            // 
            // btnGetName
            // 
            this.btnGetName.Location = new System.Drawing.Point(128, 143);
            this.btnGetName.Name = "btnGetName";
            this.btnGetName.Size = new System.Drawing.Size(104, 23);
            this.btnGetName.TabIndex = 59;
            this.btnGetName.Text = "変数名取得";
            this.btnGetName.Click += new System.EventHandler(this.btnGetName_Click);
            // 
            // btnGetNominal
            // 
            this.btnGetNominal.Location = new System.Drawing.Point(8, 143);
            this.btnGetNominal.Name = "btnGetNominal";
            this.btnGetNominal.Size = new System.Drawing.Size(104, 23);
            this.btnGetNominal.TabIndex = 58;
            this.btnGetNominal.Text = "ﾃﾞﾌｫﾙﾄ値取得";
            this.btnGetNominal.Click += new System.EventHandler(this.btnGetNominal_Click);
            // 
            // btnGetVal
            // 
            this.btnGetVal.Location = new System.Drawing.Point(128, 111);
            this.btnGetVal.Name = "btnGetVal";
            this.btnGetVal.Size = new System.Drawing.Size(104, 23);
            this.btnGetVal.TabIndex = 57;
            this.btnGetVal.Text = "変数値取得";
            this.btnGetVal.Click += new System.EventHandler(this.btnGetVal_Click);
            // 
            // btnSetVal
            // 
            this.btnSetVal.Location = new System.Drawing.Point(8, 111);
            this.btnSetVal.Name = "btnSetVal";
            this.btnSetVal.Size = new System.Drawing.Size(104, 23);
            this.btnSetVal.TabIndex = 56;
            this.btnSetVal.Text = "変数値設定";
            this.btnSetVal.Click += new System.EventHandler(this.btnSetVal_Click);
            // 
            // btnGetList
            // 
            this.btnGetList.Location = new System.Drawing.Point(8, 71);
            this.btnGetList.Name = "btnGetList";
            this.btnGetList.Size = new System.Drawing.Size(104, 23);
            this.btnGetList.TabIndex = 55;
            this.btnGetList.Text = "IDﾘｽﾄ表示";
            this.btnGetList.Click += new System.EventHandler(this.btnGetList_Click);
            // 
            // txtVal
            // 
            this.txtVal.Location = new System.Drawing.Point(64, 39);
            this.txtVal.Name = "txtVal";
            this.txtVal.Size = new System.Drawing.Size(168, 19);
            this.txtVal.TabIndex = 54;
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(8, 39);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(48, 16);
            this.label2.TabIndex = 53;
            this.label2.Text = "値入力";
            // 
            // cbId
            // 
            this.cbId.Location = new System.Drawing.Point(64, 7);
            this.cbId.Name = "cbId";
            this.cbId.Size = new System.Drawing.Size(168, 20);
            this.cbId.TabIndex = 52;
            this.cbId.Text = "comboBox1";
            this.cbId.SelectedIndexChanged += new System.EventHandler(this.cbId_SelectedIndexChanged);
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(8, 7);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(56, 16);
            this.label1.TabIndex = 51;
            this.label1.Text = "DVID選択";
            // 
            // btnShowDgv
            // 
            this.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(192, 255, 192);
            this.btnShowDgv.Location = new System.Drawing.Point(8, 435);
            this.btnShowDgv.Name = "btnShowDgv";
            this.btnShowDgv.Size = new System.Drawing.Size(104, 23);
            this.btnShowDgv.TabIndex = 104;
            this.btnShowDgv.Text = "情報一覧表";
            this.btnShowDgv.UseVisualStyleBackColor = false;
            this.btnShowDgv.Click += new System.EventHandler(this.btnShowDgv_Click);
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Font = new System.Drawing.Font("MS UI Gothic", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.label4.Location = new System.Drawing.Point(66, 342);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(46, 11);
            this.label4.TabIndex = 116;
            this.label4.Text = "ﾘｽﾄｻｲｽﾞ";
            // 
            // txtListSize
            // 
            this.txtListSize.Location = new System.Drawing.Point(69, 356);
            this.txtListSize.Name = "txtListSize";
            this.txtListSize.Size = new System.Drawing.Size(28, 19);
            this.txtListSize.TabIndex = 115;
            this.txtListSize.Text = "8";
            this.txtListSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Font = new System.Drawing.Font("MS UI Gothic", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.label3.Location = new System.Drawing.Point(125, 342);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(33, 11);
            this.label3.TabIndex = 114;
            this.label3.Text = "VID数";
            // 
            // txtVidCount
            // 
            this.txtVidCount.Location = new System.Drawing.Point(128, 356);
            this.txtVidCount.Name = "txtVidCount";
            this.txtVidCount.Size = new System.Drawing.Size(28, 19);
            this.txtVidCount.TabIndex = 113;
            this.txtVidCount.Text = "8";
            this.txtVidCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // btnVidListSizeZero
            // 
            this.btnVidListSizeZero.Location = new System.Drawing.Point(128, 375);
            this.btnVidListSizeZero.Name = "btnVidListSizeZero";
            this.btnVidListSizeZero.Size = new System.Drawing.Size(104, 23);
            this.btnVidListSizeZero.TabIndex = 112;
            this.btnVidListSizeZero.Text = "Listｻｲｽﾞ 0";
            this.btnVidListSizeZero.Click += new System.EventHandler(this.btnVidListSizeZero_Click);
            // 
            // btnSetListOne
            // 
            this.btnSetListOne.Location = new System.Drawing.Point(8, 404);
            this.btnSetListOne.Name = "btnSetListOne";
            this.btnSetListOne.Size = new System.Drawing.Size(104, 23);
            this.btnSetListOne.TabIndex = 111;
            this.btnSetListOne.Text = "List vid1個設定";
            this.btnSetListOne.Click += new System.EventHandler(this.btnSetListOne_Click);
            // 
            // btnSetListAll
            // 
            this.btnSetListAll.Location = new System.Drawing.Point(128, 404);
            this.btnSetListAll.Name = "btnSetListAll";
            this.btnSetListAll.Size = new System.Drawing.Size(104, 23);
            this.btnSetListAll.TabIndex = 110;
            this.btnSetListAll.Text = "List 全vid設定";
            this.btnSetListAll.Click += new System.EventHandler(this.btnSetListAll_Click);
            // 
            // btnVidListSize
            // 
            this.btnVidListSize.Location = new System.Drawing.Point(8, 375);
            this.btnVidListSize.Name = "btnVidListSize";
            this.btnVidListSize.Size = new System.Drawing.Size(104, 23);
            this.btnVidListSize.TabIndex = 109;
            this.btnVidListSize.Text = "Listｻｲｽﾞ変更";
            this.btnVidListSize.Click += new System.EventHandler(this.btnVidListSize_Click);
            // 
            // btnChangeSizeZero
            // 
            this.btnChangeSizeZero.Location = new System.Drawing.Point(128, 307);
            this.btnChangeSizeZero.Name = "btnChangeSizeZero";
            this.btnChangeSizeZero.Size = new System.Drawing.Size(104, 23);
            this.btnChangeSizeZero.TabIndex = 108;
            this.btnChangeSizeZero.Text = "配列ｻｲｽﾞ=0";
            this.btnChangeSizeZero.Click += new System.EventHandler(this.btnChangeSizeZero_Click);
            // 
            // btnChangeSize
            // 
            this.btnChangeSize.Location = new System.Drawing.Point(8, 307);
            this.btnChangeSize.Name = "btnChangeSize";
            this.btnChangeSize.Size = new System.Drawing.Size(104, 23);
            this.btnChangeSize.TabIndex = 107;
            this.btnChangeSize.Text = "配列ｻｲｽﾞ変更";
            this.btnChangeSize.Click += new System.EventHandler(this.btnChangeSize_Click);
            // 
            // btnSetArrayVal
            // 
            this.btnSetArrayVal.Location = new System.Drawing.Point(128, 278);
            this.btnSetArrayVal.Name = "btnSetArrayVal";
            this.btnSetArrayVal.Size = new System.Drawing.Size(104, 23);
            this.btnSetArrayVal.TabIndex = 106;
            this.btnSetArrayVal.Text = "配列ﾃﾞｰﾀ設定";
            this.btnSetArrayVal.Click += new System.EventHandler(this.btnSetArrayVal_Click);
            // 
            // btnGetArrayVal
            // 
            this.btnGetArrayVal.Location = new System.Drawing.Point(8, 278);
            this.btnGetArrayVal.Name = "btnGetArrayVal";
            this.btnGetArrayVal.Size = new System.Drawing.Size(104, 23);
            this.btnGetArrayVal.TabIndex = 105;
            this.btnGetArrayVal.Text = "配列ﾃﾞｰﾀ取得";
            this.btnGetArrayVal.Click += new System.EventHandler(this.btnGetArrayVal_Click);
            // 
            // formDV
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(240, 488);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.txtListSize);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.txtVidCount);
            this.Controls.Add(this.btnVidListSizeZero);
            this.Controls.Add(this.btnSetListOne);
            this.Controls.Add(this.btnSetListAll);
            this.Controls.Add(this.btnVidListSize);
            this.Controls.Add(this.btnChangeSizeZero);
            this.Controls.Add(this.btnChangeSize);
            this.Controls.Add(this.btnSetArrayVal);
            this.Controls.Add(this.btnGetArrayVal);
            this.Controls.Add(this.btnShowDgv);
            this.Controls.Add(this.btnGetAll);
            this.Controls.Add(this.btnQuit);
            this.Controls.Add(this.btnGetUnits);
            this.Controls.Add(this.btnCheckVal);
            this.Controls.Add(this.btnGetArraySize);
            this.Controls.Add(this.btnGetMax);
            this.Controls.Add(this.btnGetFormat);
            this.Controls.Add(this.btnGetMin);
            this.Controls.Add(this.btnGetName);
            this.Controls.Add(this.btnGetNominal);
            this.Controls.Add(this.btnGetVal);
            this.Controls.Add(this.btnSetVal);
            this.Controls.Add(this.btnGetList);
            this.Controls.Add(this.txtVal);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.cbId);
            this.Controls.Add(this.label1);
            this.Name = "formDV";
            this.Text = "formDV";
            this.Load += new System.EventHandler(this.formDV_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formDV_FormClosing);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        internal System.Windows.Forms.Button btnGetAll;
        internal System.Windows.Forms.Button btnQuit;
        internal System.Windows.Forms.Button btnGetUnits;
        internal System.Windows.Forms.Button btnCheckVal;
        internal System.Windows.Forms.Button btnGetArraySize;
        internal System.Windows.Forms.Button btnGetMax;
        internal System.Windows.Forms.Button btnGetFormat;
        internal System.Windows.Forms.Button btnGetMin;
        internal System.Windows.Forms.Button btnGetName;
        internal System.Windows.Forms.Button btnGetNominal;
        internal System.Windows.Forms.Button btnGetVal;
        internal System.Windows.Forms.Button btnSetVal;
        internal System.Windows.Forms.Button btnGetList;
        internal System.Windows.Forms.TextBox txtVal;
        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.ComboBox cbId;
        internal System.Windows.Forms.Label label1;
        internal System.Windows.Forms.Button btnShowDgv;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.TextBox txtListSize;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox txtVidCount;
        internal System.Windows.Forms.Button btnVidListSizeZero;
        internal System.Windows.Forms.Button btnSetListOne;
        internal System.Windows.Forms.Button btnSetListAll;
        internal System.Windows.Forms.Button btnVidListSize;
        internal System.Windows.Forms.Button btnChangeSizeZero;
        internal System.Windows.Forms.Button btnChangeSize;
        internal System.Windows.Forms.Button btnSetArrayVal;
        internal System.Windows.Forms.Button btnGetArrayVal;
    }
}
