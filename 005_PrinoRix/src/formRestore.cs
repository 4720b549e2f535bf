/*
 * Lets the user choose which of twelve backup items to restore, one checkbox per item. On Load the
 * form places itself beside the main form fm, loads the current choices from
 * class_backup.get_restore_flag into option_info, and shows them as check states. The OK button
 * reads the checkboxes back into option_info and passes it to class_backup.restore_flag, but
 * leaves the form open. Closing it, whether by the return button or otherwise, clears
 * class_formid.fRestore, re-enables the main form's restore button and resets this form's entry in
 * the form info table. fm must be assigned before the form is shown, because both Load and
 * FormClosing read it.
 */
namespace PrinoRix
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
    using CYVADOR;

    /// <summary>
    /// バックアップファイル復元画面のフォーム
    /// </summary>
    public class formRestore : Form
    {
        //主画面のフォーム
        public formMain fm = null;

        //復元項目情報
        private class_backup.T_RESTORE_OPTION option_info = new class_backup.T_RESTORE_OPTION();

        /// <summary>
        /// バックアップファイル復元画面のコンストラクタ(初期化)
        /// </summary>
        public formRestore()
        {
            // The constructor only builds the controls and wires their handlers. fm is first read
            // in Load, so the caller can set it after construction as long as it does so before
            // showing the form.
            InitializeComponent();
        }
    
        /// <summary>
        /// バックアップファイル復元画面を開く時に呼ばれる処理
        /// </summary>
        private void formRestore_Load(object sender, EventArgs e)
        {
            // Lines up the top edges with the main form, and the next line puts this form flush
            // against the main form's right edge. For example, fm at Left 100 with Width 400 gives
            // this form Left 500.
            this.Top  = fm.Top;
            this.Left = fm.Left + fm.Width;
            //復元項目情報を取得する
            class_backup.get_restore_flag(
                ref option_info);
            //項目チェック状態を表示する
            display_flag();
        }

        /// <summary>
        /// バックアップファイル復元画面を閉じる前に呼ばれる処理
        /// </summary>
        private void formRestore_FormClosing(object sender, FormClosingEventArgs e)
        {
            //フォームクローズ前処理

            //バックアップファイル復元画面インスタンスをクリアする
            class_formid.fRestore = null;

            //バックアップファイル復元ボタンを有効にする
            fm.btnRestore.Enabled = true;

            //フォーム情報テーブルを初期化する
            class_form_info.reset_form_info((int)class_formid.T_FORM_ID.restore);
        }

        /// <summary>
        /// 確定ボタンを押した時に呼ばれる処理
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            //チェックボックスの状態を設定する
            set_flag();
            //復元情報を新しい情報に更新する
            class_backup.restore_flag = option_info;
        }

        /// <summary>
        /// 戻るボタンを押した時に呼ばれる処理
        /// </summary>
        private void btnReturn_Click(object sender, EventArgs e)
        {
            //フォームを閉じる
            Close();
        }

        /// <summary>
        /// 項目のチェック状態を表示する
        /// </summary>
        private void display_flag()
        {
            // A flag shows as checked only when it equals exactly 1. Any other stored value, such
            // as 2 or -1, shows as unchecked.
            ckbEC.Checked = option_info.EC_flag == 1 ? true : false;
            ckbSV.Checked = option_info.SV_flag == 1 ? true : false;
            ckbDV.Checked = option_info.DV_flag == 1 ? true : false;
            ckbRP.Checked = option_info.RP_flag == 1 ? true : false;
            ckbCE.Checked = option_info.CE_flag == 1 ? true : false;
            ckbPP.Checked = option_info.PP_flag == 1 ? true : false;
            ckbFPP.Checked = option_info.FPP_flag == 1 ? true : false;
            ckbRCP.Checked = option_info.RCP_flag == 1 ? true : false;
            ckbPRJ.Checked = option_info.PRJ_flag == 1 ? true : false;
            ckbCJ.Checked = option_info.CJ_flag == 1 ? true : false;
            ckbCAR.Checked = option_info.CAR_flag == 1 ? true : false;
            ckbSUBST.Checked = option_info.SUBST_flag == 1 ? true : false;
        }

        /// <summary>
        /// 項目のチェック状態を保存する
        /// </summary>
        private void set_flag()
        {
            // Writes only 0 or 1, so a flag loaded as 2 that the user leaves unchecked comes back
            // as 0 after OK. Each checkbox maps to the flag of the same name, as in display_flag,
            // so adding an item means editing both methods and InitializeComponent.
            option_info.EC_flag = ckbEC.Checked ? 1 : 0;
            option_info.SV_flag = ckbSV.Checked ? 1 : 0;
            option_info.DV_flag = ckbDV.Checked ? 1 : 0;
            option_info.RP_flag = ckbRP.Checked ? 1 : 0;
            option_info.CE_flag = ckbCE.Checked ? 1 : 0;
            option_info.PP_flag = ckbPP.Checked ? 1 : 0;
            option_info.FPP_flag = ckbFPP.Checked ? 1 : 0;
            option_info.RCP_flag = ckbRCP.Checked ? 1 : 0;
            option_info.PRJ_flag = ckbPRJ.Checked ? 1 : 0;
            option_info.CJ_flag = ckbCJ.Checked ? 1 : 0;
            option_info.CAR_flag = ckbCAR.Checked ? 1 : 0;
            option_info.SUBST_flag = ckbSUBST.Checked ? 1 : 0;
        }

        /// <summary>
        /// バックアップファイル復元画面を閉じる時に呼ばれる処理
        /// </summary>
        ///<param name="disposing">リソースが破棄される場合はtrue、破棄されない場合はfalseです</param>
        protected override void Dispose(bool disposing)
        {
            // components stays null unless something assigns it, so this check guards the call.
            // Managed cleanup runs only when disposing is true.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            // Called whatever the value of disposing, so the base form can release its own
            // resources.
            base.Dispose(disposing);
        }

        /// <summary>
        /// バックアップファイル復元画面の画面設定を行います
        /// </summary>
        private void InitializeComponent()
        {
            this.label1 = new System.Windows.Forms.Label();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnReturn = new System.Windows.Forms.Button();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.ckbSUBST = new System.Windows.Forms.CheckBox();
            this.ckbCAR = new System.Windows.Forms.CheckBox();
            this.ckbCJ = new System.Windows.Forms.CheckBox();
            this.ckbPRJ = new System.Windows.Forms.CheckBox();
            this.ckbRCP = new System.Windows.Forms.CheckBox();
            this.ckbFPP = new System.Windows.Forms.CheckBox();
            this.ckbPP = new System.Windows.Forms.CheckBox();
            this.ckbCE = new System.Windows.Forms.CheckBox();
            this.ckbRP = new System.Windows.Forms.CheckBox();
            this.ckbDV = new System.Windows.Forms.CheckBox();
            this.ckbSV = new System.Windows.Forms.CheckBox();
            this.ckbEC = new System.Windows.Forms.CheckBox();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(22, 25);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(223, 12);
            this.label1.TabIndex = 0;
            this.label1.Text = "復元したいバックアップ情報を選択してください。";
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(80, 351);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(56, 30);
            this.btnOK.TabIndex = 2;
            this.btnOK.Text = "確定";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnReturn
            // 
            this.btnReturn.Location = new System.Drawing.Point(189, 351);
            this.btnReturn.Name = "btnReturn";
            this.btnReturn.Size = new System.Drawing.Size(56, 30);
            this.btnReturn.TabIndex = 3;
            this.btnReturn.Text = "戻る";
            this.btnReturn.UseVisualStyleBackColor = true;
            this.btnReturn.Click += new System.EventHandler(this.btnReturn_Click);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.ckbSUBST);
            this.groupBox1.Controls.Add(this.ckbCAR);
            this.groupBox1.Controls.Add(this.ckbCJ);
            this.groupBox1.Controls.Add(this.ckbPRJ);
            this.groupBox1.Controls.Add(this.ckbRCP);
            this.groupBox1.Controls.Add(this.ckbFPP);
            this.groupBox1.Controls.Add(this.ckbPP);
            this.groupBox1.Controls.Add(this.ckbCE);
            this.groupBox1.Controls.Add(this.ckbRP);
            this.groupBox1.Controls.Add(this.ckbDV);
            this.groupBox1.Controls.Add(this.ckbSV);
            this.groupBox1.Controls.Add(this.ckbEC);
            this.groupBox1.Location = new System.Drawing.Point(35, 49);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(180, 297);
            this.groupBox1.TabIndex = 4;
            this.groupBox1.TabStop = false;
            // 
            // ckbSUBST
            // 
            this.ckbSUBST.AutoSize = true;
            this.ckbSUBST.Location = new System.Drawing.Point(65, 264);
            this.ckbSUBST.Name = "ckbSUBST";
            this.ckbSUBST.Size = new System.Drawing.Size(73, 16);
            this.ckbSUBST.TabIndex = 11;
            this.ckbSUBST.Text = "Substrate";
            this.ckbSUBST.UseVisualStyleBackColor = true;
            // 
            // ckbCAR
            // 
            this.ckbCAR.AutoSize = true;
            this.ckbCAR.Location = new System.Drawing.Point(65, 242);
            this.ckbCAR.Name = "ckbCAR";
            this.ckbCAR.Size = new System.Drawing.Size(59, 16);
            this.ckbCAR.TabIndex = 10;
            this.ckbCAR.Text = "Carrier";
            this.ckbCAR.UseVisualStyleBackColor = true;
            // 
            // ckbCJ
            // 
            this.ckbCJ.AutoSize = true;
            this.ckbCJ.Location = new System.Drawing.Point(65, 220);
            this.ckbCJ.Name = "ckbCJ";
            this.ckbCJ.Size = new System.Drawing.Size(39, 16);
            this.ckbCJ.TabIndex = 9;
            this.ckbCJ.Text = "CJ";
            this.ckbCJ.UseVisualStyleBackColor = true;
            // 
            // ckbPRJ
            // 
            this.ckbPRJ.AutoSize = true;
            this.ckbPRJ.Location = new System.Drawing.Point(65, 198);
            this.ckbPRJ.Name = "ckbPRJ";
            this.ckbPRJ.Size = new System.Drawing.Size(46, 16);
            this.ckbPRJ.TabIndex = 8;
            this.ckbPRJ.Text = "PRJ";
            this.ckbPRJ.UseVisualStyleBackColor = true;
            // 
            // ckbRCP
            // 
            this.ckbRCP.AutoSize = true;
            this.ckbRCP.Location = new System.Drawing.Point(65, 176);
            this.ckbRCP.Name = "ckbRCP";
            this.ckbRCP.Size = new System.Drawing.Size(59, 16);
            this.ckbRCP.TabIndex = 7;
            this.ckbRCP.Text = "Recipe";
            this.ckbRCP.UseVisualStyleBackColor = true;
            // 
            // ckbFPP
            // 
            this.ckbFPP.AutoSize = true;
            this.ckbFPP.Location = new System.Drawing.Point(65, 154);
            this.ckbFPP.Name = "ckbFPP";
            this.ckbFPP.Size = new System.Drawing.Size(45, 16);
            this.ckbFPP.TabIndex = 6;
            this.ckbFPP.Text = "FPP";
            this.ckbFPP.UseVisualStyleBackColor = true;
            // 
            // ckbPP
            // 
            this.ckbPP.AutoSize = true;
            this.ckbPP.Location = new System.Drawing.Point(65, 132);
            this.ckbPP.Name = "ckbPP";
            this.ckbPP.Size = new System.Drawing.Size(38, 16);
            this.ckbPP.TabIndex = 5;
            this.ckbPP.Text = "PP";
            this.ckbPP.UseVisualStyleBackColor = true;
            // 
            // ckbCE
            // 
            this.ckbCE.AutoSize = true;
            this.ckbCE.Location = new System.Drawing.Point(65, 110);
            this.ckbCE.Name = "ckbCE";
            this.ckbCE.Size = new System.Drawing.Size(39, 16);
            this.ckbCE.TabIndex = 4;
            this.ckbCE.Text = "CE";
            this.ckbCE.UseVisualStyleBackColor = true;
            // 
            // ckbRP
            // 
            this.ckbRP.AutoSize = true;
            this.ckbRP.Location = new System.Drawing.Point(65, 88);
            this.ckbRP.Name = "ckbRP";
            this.ckbRP.Size = new System.Drawing.Size(58, 16);
            this.ckbRP.TabIndex = 3;
            this.ckbRP.Text = "Report";
            this.ckbRP.UseVisualStyleBackColor = true;
            // 
            // ckbDV
            // 
            this.ckbDV.AutoSize = true;
            this.ckbDV.Location = new System.Drawing.Point(65, 66);
            this.ckbDV.Name = "ckbDV";
            this.ckbDV.Size = new System.Drawing.Size(40, 16);
            this.ckbDV.TabIndex = 2;
            this.ckbDV.Text = "DV";
            this.ckbDV.UseVisualStyleBackColor = true;
            // 
            // ckbSV
            // 
            this.ckbSV.AutoSize = true;
            this.ckbSV.Location = new System.Drawing.Point(65, 44);
            this.ckbSV.Name = "ckbSV";
            this.ckbSV.Size = new System.Drawing.Size(39, 16);
            this.ckbSV.TabIndex = 1;
            this.ckbSV.Text = "SV";
            this.ckbSV.UseVisualStyleBackColor = true;
            // 
            // ckbEC
            // 
            this.ckbEC.AutoSize = true;
            this.ckbEC.Location = new System.Drawing.Point(65, 22);
            this.ckbEC.Name = "ckbEC";
            this.ckbEC.Size = new System.Drawing.Size(39, 16);
            this.ckbEC.TabIndex = 0;
            this.ckbEC.Text = "EC";
            this.ckbEC.UseVisualStyleBackColor = true;
            // 
            // formRestore
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(264, 384);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.btnReturn);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.label1);
            this.Name = "formRestore";
            this.Text = "復元情報の選択";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formRestore_FormClosing);
            this.Load += new System.EventHandler(this.formRestore_Load);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnReturn;
        private System.Windows.Forms.GroupBox groupBox1;
        /// <summary>
        /// The twelve item checkboxes, one per flag of option_info. Their on-screen order comes
        /// from Location in InitializeComponent, not from this declaration order.
        /// </summary>
        private System.Windows.Forms.CheckBox ckbEC;
        private System.Windows.Forms.CheckBox ckbSUBST;
        private System.Windows.Forms.CheckBox ckbCAR;
        private System.Windows.Forms.CheckBox ckbCJ;
        private System.Windows.Forms.CheckBox ckbPRJ;
        private System.Windows.Forms.CheckBox ckbRCP;
        private System.Windows.Forms.CheckBox ckbFPP;
        private System.Windows.Forms.CheckBox ckbPP;
        private System.Windows.Forms.CheckBox ckbCE;
        private System.Windows.Forms.CheckBox ckbRP;
        private System.Windows.Forms.CheckBox ckbDV;
        private System.Windows.Forms.CheckBox ckbSV;

        /// <summary>
        ///  ビジュアルコンポーネントデザイナに必要なデザイナ変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;
    }
}
