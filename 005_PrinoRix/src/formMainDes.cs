/*
 * Builds the main form's controls and wires each Click, SelectedIndexChanged, Load and FormClosing
 * handler to the logic in formMain. The controls are the communication lamps, engine control, the
 * send mode and S6F11 display combos, the backup check, the information buttons, the WP scenario
 * group and the diagnostics. The order of combo items carries meaning in code: cbSide lists host
 * then equipment, matching SIDE_HOST 0 and SIDE_EQ 1; cbFormat lists U4 then U2 for VID sizes 4
 * and 2; cbBackup lists none then present as restore switch 0 and 1. The lamps are disabled
 * buttons whose BackColor shows state, and load replaces their designer colours with black.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace PrinoRix
{
	partial class formMain
	{
		/// <summary>
		/// 必要なデザイナ変数です。
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// 使用中のリソースをすべてクリーンアップします。
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Disposes the designer container that holds the timers and the tooltip, then lets the
			// base form release its controls.
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code

		/// <summary>
		/// フォーム デザイナ サポートに必要なメソッドです。
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formMain));
			this.grboxComm = new System.Windows.Forms.GroupBox();
			this.label2 = new System.Windows.Forms.Label();
			this.lampGEMconnection = new System.Windows.Forms.Button();
			this.label1 = new System.Windows.Forms.Label();
			this.lampHSMS = new System.Windows.Forms.Button();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.btnRestore = new System.Windows.Forms.Button();
			this.btnFocusLog = new System.Windows.Forms.Button();
			this.btnStop = new System.Windows.Forms.Button();
			this.btnStart = new System.Windows.Forms.Button();
			this.label4 = new System.Windows.Forms.Label();
			this.label10 = new System.Windows.Forms.Label();
			this.cbFormat = new System.Windows.Forms.ComboBox();
			this.cbSide = new System.Windows.Forms.ComboBox();
			this.label6 = new System.Windows.Forms.Label();
			this.cbBackup = new System.Windows.Forms.ComboBox();
			this.groupBox3 = new System.Windows.Forms.GroupBox();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.cbCeDisp = new System.Windows.Forms.ComboBox();
			this.cbBlock = new System.Windows.Forms.ComboBox();
			this.label3 = new System.Windows.Forms.Label();
			this.label5 = new System.Windows.Forms.Label();
			this.groupBox4 = new System.Windows.Forms.GroupBox();
			this.groupBox13 = new System.Windows.Forms.GroupBox();
			this.btnCkBackup = new System.Windows.Forms.Button();
			this.cbInfo = new System.Windows.Forms.ComboBox();
			this.btnAck = new System.Windows.Forms.Button();
			this.btnDebug = new System.Windows.Forms.Button();
			this.btnGC = new System.Windows.Forms.Button();
			this.btnSN = new System.Windows.Forms.Button();
			this.grbOperation = new System.Windows.Forms.GroupBox();
			this.btnS9FxBtn = new System.Windows.Forms.Button();
			this.btnFreeTrid = new System.Windows.Forms.Button();
			this.btnFpp = new System.Windows.Forms.Button();
			this.btnPort = new System.Windows.Forms.Button();
			this.btnS2F49 = new System.Windows.Forms.Button();
			this.btnS3F17 = new System.Windows.Forms.Button();
			this.btnS2F41 = new System.Windows.Forms.Button();
			this.btnMsgSend = new System.Windows.Forms.Button();
			this.btnTermMsg = new System.Windows.Forms.Button();
			this.btnSpool = new System.Windows.Forms.Button();
			this.btnSubst = new System.Windows.Forms.Button();
			this.btnPrj = new System.Windows.Forms.Button();
			this.btnCj = new System.Windows.Forms.Button();
			this.btnCar = new System.Windows.Forms.Button();
			this.btnRcp = new System.Windows.Forms.Button();
			this.btnPp = new System.Windows.Forms.Button();
			this.btnRp = new System.Windows.Forms.Button();
			this.btnDv = new System.Windows.Forms.Button();
			this.btnSv = new System.Windows.Forms.Button();
			this.btnEc = new System.Windows.Forms.Button();
			this.btnLimit = new System.Windows.Forms.Button();
			this.btnTrace = new System.Windows.Forms.Button();
			this.btnV = new System.Windows.Forms.Button();
			this.btnAl = new System.Windows.Forms.Button();
			this.btnCe = new System.Windows.Forms.Button();
			this.grbScienario = new System.Windows.Forms.GroupBox();
			this.btnMonitor = new System.Windows.Forms.Button();
			this.btnState = new System.Windows.Forms.Button();
			this.btnWpStop = new System.Windows.Forms.Button();
			this.btnLoadStop = new System.Windows.Forms.Button();
			this.label7 = new System.Windows.Forms.Label();
			this.label8 = new System.Windows.Forms.Label();
			this.label9 = new System.Windows.Forms.Label();
			this.lampUnload = new System.Windows.Forms.Button();
			this.lampProc = new System.Windows.Forms.Button();
			this.lampLoad = new System.Windows.Forms.Button();
			this.btnWpStart = new System.Windows.Forms.Button();
			this.grbComm = new System.Windows.Forms.GroupBox();
			this.btnDisable = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnEnable = new System.Windows.Forms.Button();
			this.timer2 = new System.Windows.Forms.Timer(this.components);
			this.timer_hsms = new System.Windows.Forms.Timer(this.components);
			this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
			this.btnHSMSMon = new System.Windows.Forms.Button();
			this.timerGC = new System.Windows.Forms.Timer(this.components);
			this.btnGetMemBusyCount = new System.Windows.Forms.Button();
			this.btnToPtr64 = new System.Windows.Forms.Button();
			this.btnEng5Info = new System.Windows.Forms.Button();
			this.timer1 = new System.Windows.Forms.Timer(this.components);
			this.btnDshdr2Check = new System.Windows.Forms.Button();
			this.grboxComm.SuspendLayout();
			this.groupBox2.SuspendLayout();
			this.groupBox3.SuspendLayout();
			this.groupBox4.SuspendLayout();
			this.groupBox13.SuspendLayout();
			this.grbOperation.SuspendLayout();
			this.grbScienario.SuspendLayout();
			this.grbComm.SuspendLayout();
			this.SuspendLayout();
			// 
			// grboxComm
			// 
			this.grboxComm.Controls.Add(this.label2);
			this.grboxComm.Controls.Add(this.lampGEMconnection);
			this.grboxComm.Controls.Add(this.label1);
			this.grboxComm.Controls.Add(this.lampHSMS);
			this.grboxComm.Location = new System.Drawing.Point(4, 3);
			this.grboxComm.Name = "grboxComm";
			this.grboxComm.Size = new System.Drawing.Size(114, 53);
			this.grboxComm.TabIndex = 7;
			this.grboxComm.TabStop = false;
			this.grboxComm.Text = "通信接続状態";
			// 
			// label2
			// 
			this.label2.AutoSize = true;
			this.label2.Location = new System.Drawing.Point(26, 33);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(77, 12);
			this.label2.TabIndex = 9;
			this.label2.Text = "GEM通信確立";
			// 
			// lampGEMconnection
			// 
			this.lampGEMconnection.BackColor = System.Drawing.Color.Yellow;
			this.lampGEMconnection.Enabled = false;
			this.lampGEMconnection.Location = new System.Drawing.Point(7, 31);
			this.lampGEMconnection.Name = "lampGEMconnection";
			this.lampGEMconnection.Size = new System.Drawing.Size(13, 13);
			this.lampGEMconnection.TabIndex = 8;
			this.lampGEMconnection.UseVisualStyleBackColor = false;
			// 
			// label1
			// 
			this.label1.AutoSize = true;
			this.label1.Location = new System.Drawing.Point(25, 17);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(83, 12);
			this.label1.TabIndex = 7;
			this.label1.Text = "HSMS selected";
			// 
			// lampHSMS
			// 
			this.lampHSMS.BackColor = System.Drawing.Color.Lime;
			this.lampHSMS.Enabled = false;
			this.lampHSMS.Location = new System.Drawing.Point(7, 16);
			this.lampHSMS.Name = "lampHSMS";
			this.lampHSMS.Size = new System.Drawing.Size(13, 13);
			this.lampHSMS.TabIndex = 6;
			this.lampHSMS.UseVisualStyleBackColor = false;
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.btnRestore);
			this.groupBox2.Controls.Add(this.btnFocusLog);
			this.groupBox2.Controls.Add(this.btnStop);
			this.groupBox2.Controls.Add(this.btnStart);
			this.groupBox2.Controls.Add(this.label4);
			this.groupBox2.Controls.Add(this.label10);
			this.groupBox2.Controls.Add(this.cbFormat);
			this.groupBox2.Controls.Add(this.cbSide);
			this.groupBox2.Controls.Add(this.label6);
			this.groupBox2.Controls.Add(this.cbBackup);
			this.groupBox2.Location = new System.Drawing.Point(118, 3);
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.Size = new System.Drawing.Size(207, 127);
			this.groupBox2.TabIndex = 9;
			this.groupBox2.TabStop = false;
			this.groupBox2.Text = "エンジン制御";
			// 
			// btnRestore
			// 
			this.btnRestore.BackColor = System.Drawing.SystemColors.Control;
			this.btnRestore.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnRestore.Location = new System.Drawing.Point(9, 60);
			this.btnRestore.Name = "btnRestore";
			this.btnRestore.Size = new System.Drawing.Size(102, 23);
			this.btnRestore.TabIndex = 117;
			this.btnRestore.Text = "BKUP復元設定";
			this.btnRestore.UseVisualStyleBackColor = false;
			this.btnRestore.Click += new System.EventHandler(this.btnRestore_Click);
			// 
			// btnFocusLog
			// 
			this.btnFocusLog.BackColor = System.Drawing.SystemColors.Control;
			this.btnFocusLog.Font = new System.Drawing.Font("ＭＳ 明朝", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnFocusLog.Location = new System.Drawing.Point(5, 102);
			this.btnFocusLog.Name = "btnFocusLog";
			this.btnFocusLog.Size = new System.Drawing.Size(56, 23);
			this.btnFocusLog.TabIndex = 116;
			this.btnFocusLog.Text = "LOG表示";
			this.btnFocusLog.UseVisualStyleBackColor = false;
			this.btnFocusLog.Click += new System.EventHandler(this.btnFocusLog_Click);
			// 
			// btnStop
			// 
			this.btnStop.BackColor = System.Drawing.SystemColors.Control;
			this.btnStop.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnStop.Location = new System.Drawing.Point(128, 94);
			this.btnStop.Name = "btnStop";
			this.btnStop.Size = new System.Drawing.Size(75, 23);
			this.btnStop.TabIndex = 30;
			this.btnStop.Text = "ｴﾝｼﾞﾝ停止";
			this.btnStop.UseVisualStyleBackColor = false;
			this.btnStop.Click += new System.EventHandler(this.btnStop_Click);
			// 
			// btnStart
			// 
			this.btnStart.BackColor = System.Drawing.SystemColors.Control;
			this.btnStart.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnStart.ForeColor = System.Drawing.Color.Black;
			this.btnStart.Location = new System.Drawing.Point(128, 63);
			this.btnStart.Name = "btnStart";
			this.btnStart.Size = new System.Drawing.Size(75, 23);
			this.btnStart.TabIndex = 1;
			this.btnStart.Text = "ｴﾝｼﾞﾝ開始";
			this.btnStart.UseVisualStyleBackColor = false;
			this.btnStart.Click += new System.EventHandler(this.btnStart_Click);
			// 
			// label4
			// 
			this.label4.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.label4.Location = new System.Drawing.Point(34, 20);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(53, 13);
			this.label4.TabIndex = 27;
			this.label4.Text = "情報復元";
			// 
			// label10
			// 
			this.label10.Font = new System.Drawing.Font("MS UI Gothic", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.label10.Location = new System.Drawing.Point(65, 89);
			this.label10.Name = "label10";
			this.label10.Size = new System.Drawing.Size(48, 14);
			this.label10.TabIndex = 26;
			this.label10.Text = "VID FMT";
			// 
			// cbFormat
			// 
			this.cbFormat.Items.AddRange(new object[] {
            "U4",
            "U2"});
			this.cbFormat.Location = new System.Drawing.Point(67, 103);
			this.cbFormat.Name = "cbFormat";
			this.cbFormat.Size = new System.Drawing.Size(41, 20);
			this.cbFormat.TabIndex = 25;
			this.cbFormat.Text = "U4";
			// 
			// cbSide
			// 
			this.cbSide.Items.AddRange(new object[] {
            "ﾎｽﾄ",
            "装置"});
			this.cbSide.Location = new System.Drawing.Point(125, 33);
			this.cbSide.Name = "cbSide";
			this.cbSide.Size = new System.Drawing.Size(59, 20);
			this.cbSide.TabIndex = 24;
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(127, 18);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(57, 15);
			this.label6.TabIndex = 23;
			this.label6.Text = "装置/ﾎｽﾄ";
			// 
			// cbBackup
			// 
			this.cbBackup.Items.AddRange(new object[] {
            "なし",
            "あり"});
			this.cbBackup.Location = new System.Drawing.Point(38, 34);
			this.cbBackup.Name = "cbBackup";
			this.cbBackup.Size = new System.Drawing.Size(41, 20);
			this.cbBackup.TabIndex = 19;
			// 
			// groupBox3
			// 
			this.groupBox3.Controls.Add(this.groupBox1);
			this.groupBox3.Controls.Add(this.cbCeDisp);
			this.groupBox3.Controls.Add(this.cbBlock);
			this.groupBox3.Controls.Add(this.label3);
			this.groupBox3.Controls.Add(this.label5);
			this.groupBox3.Location = new System.Drawing.Point(4, 55);
			this.groupBox3.Name = "groupBox3";
			this.groupBox3.Size = new System.Drawing.Size(124, 75);
			this.groupBox3.TabIndex = 10;
			this.groupBox3.TabStop = false;
			// 
			// groupBox1
			// 
			this.groupBox1.Location = new System.Drawing.Point(2, 78);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(320, 25);
			this.groupBox1.TabIndex = 87;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "groupBox1";
			// 
			// cbCeDisp
			// 
			this.cbCeDisp.Font = new System.Drawing.Font("ＭＳ 明朝", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.cbCeDisp.Items.AddRange(new object[] {
            " 簡単",
            " 詳細(V)"});
			this.cbCeDisp.Location = new System.Drawing.Point(5, 52);
			this.cbCeDisp.Name = "cbCeDisp";
			this.cbCeDisp.Size = new System.Drawing.Size(109, 20);
			this.cbCeDisp.TabIndex = 93;
			this.cbCeDisp.SelectedIndexChanged += new System.EventHandler(this.cbCeDisp_SelectedIndexChanged);
			// 
			// cbBlock
			// 
			this.cbBlock.Items.AddRange(new object[] {
            "非ﾌﾞﾛｯｸﾓｰﾄﾞ(callback)",
            "ﾌﾞﾛｯｸﾓｰﾄﾞ(wait)"});
			this.cbBlock.Location = new System.Drawing.Point(5, 18);
			this.cbBlock.Name = "cbBlock";
			this.cbBlock.Size = new System.Drawing.Size(109, 20);
			this.cbBlock.TabIndex = 92;
			this.cbBlock.SelectedIndexChanged += new System.EventHandler(this.cbBlock_SelectedIndexChanged);
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(10, 40);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(96, 11);
			this.label3.TabIndex = 91;
			this.label3.Text = "S6F11表示指定";
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(3, 5);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(111, 17);
			this.label5.TabIndex = 90;
			this.label5.Text = "ﾒｯｾｰｼﾞ送信ﾓｰﾄﾞ";
			// 
			// groupBox4
			// 
			this.groupBox4.Controls.Add(this.groupBox13);
			this.groupBox4.Controls.Add(this.btnAck);
			this.groupBox4.Controls.Add(this.btnDebug);
			this.groupBox4.Controls.Add(this.btnGC);
			this.groupBox4.Controls.Add(this.btnSN);
			this.groupBox4.Location = new System.Drawing.Point(4, 174);
			this.groupBox4.Name = "groupBox4";
			this.groupBox4.Size = new System.Drawing.Size(321, 78);
			this.groupBox4.TabIndex = 11;
			this.groupBox4.TabStop = false;
			// 
			// groupBox13
			// 
			this.groupBox13.Controls.Add(this.btnCkBackup);
			this.groupBox13.Controls.Add(this.cbInfo);
			this.groupBox13.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.groupBox13.Location = new System.Drawing.Point(212, 6);
			this.groupBox13.Name = "groupBox13";
			this.groupBox13.Size = new System.Drawing.Size(104, 68);
			this.groupBox13.TabIndex = 116;
			this.groupBox13.TabStop = false;
			this.groupBox13.Text = "ﾊﾞｯｸｱｯﾌﾟ情報";
			// 
			// btnCkBackup
			// 
			this.btnCkBackup.BackColor = System.Drawing.SystemColors.Control;
			this.btnCkBackup.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnCkBackup.Location = new System.Drawing.Point(3, 39);
			this.btnCkBackup.Name = "btnCkBackup";
			this.btnCkBackup.Size = new System.Drawing.Size(96, 23);
			this.btnCkBackup.TabIndex = 79;
			this.btnCkBackup.Text = "BKUP確認";
			this.btnCkBackup.UseVisualStyleBackColor = false;
			this.btnCkBackup.Click += new System.EventHandler(this.btnCkBackup_Click_1);
			// 
			// cbInfo
			// 
			this.cbInfo.Font = new System.Drawing.Font("ＭＳ 明朝", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.cbInfo.Items.AddRange(new object[] {
            "ALL",
            "EC",
            "SV",
            "DVVAL",
            "REPORT",
            "CE",
            "PP",
            "RECIPE",
            "CARRIER",
            "SUBSTRATE",
            "PRJ",
            "CJ"});
			this.cbInfo.Location = new System.Drawing.Point(3, 13);
			this.cbInfo.Name = "cbInfo";
			this.cbInfo.Size = new System.Drawing.Size(98, 20);
			this.cbInfo.TabIndex = 80;
			// 
			// btnAck
			// 
			this.btnAck.BackColor = System.Drawing.SystemColors.Control;
			this.btnAck.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnAck.Location = new System.Drawing.Point(4, 12);
			this.btnAck.Name = "btnAck";
			this.btnAck.Size = new System.Drawing.Size(96, 23);
			this.btnAck.TabIndex = 112;
			this.btnAck.Text = "SxFy Ack設定";
			this.btnAck.UseVisualStyleBackColor = false;
			this.btnAck.Click += new System.EventHandler(this.btnAck_Click);
			// 
			// btnDebug
			// 
			this.btnDebug.BackColor = System.Drawing.SystemColors.Control;
			this.btnDebug.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnDebug.Location = new System.Drawing.Point(4, 41);
			this.btnDebug.Name = "btnDebug";
			this.btnDebug.Size = new System.Drawing.Size(96, 23);
			this.btnDebug.TabIndex = 114;
			this.btnDebug.Text = "ｸﾗｽ情報参照";
			this.btnDebug.UseVisualStyleBackColor = false;
			this.btnDebug.Click += new System.EventHandler(this.btnDebug_Click);
			// 
			// btnGC
			// 
			this.btnGC.BackColor = System.Drawing.SystemColors.Control;
			this.btnGC.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnGC.Location = new System.Drawing.Point(110, 42);
			this.btnGC.Name = "btnGC";
			this.btnGC.Size = new System.Drawing.Size(96, 23);
			this.btnGC.TabIndex = 115;
			this.btnGC.Text = "GC実行";
			this.btnGC.UseVisualStyleBackColor = false;
			this.btnGC.Click += new System.EventHandler(this.btnGC_Click);
			// 
			// btnSN
			// 
			this.btnSN.BackColor = System.Drawing.SystemColors.Control;
			this.btnSN.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnSN.Location = new System.Drawing.Point(110, 12);
			this.btnSN.Name = "btnSN";
			this.btnSN.Size = new System.Drawing.Size(96, 23);
			this.btnSN.TabIndex = 113;
			this.btnSN.Text = "製品情報";
			this.btnSN.UseVisualStyleBackColor = false;
			this.btnSN.Click += new System.EventHandler(this.btnSN_Click);
			// 
			// grbOperation
			// 
			this.grbOperation.Controls.Add(this.btnS9FxBtn);
			this.grbOperation.Controls.Add(this.btnFreeTrid);
			this.grbOperation.Controls.Add(this.btnFpp);
			this.grbOperation.Controls.Add(this.btnPort);
			this.grbOperation.Controls.Add(this.btnS2F49);
			this.grbOperation.Controls.Add(this.btnS3F17);
			this.grbOperation.Controls.Add(this.btnS2F41);
			this.grbOperation.Controls.Add(this.btnMsgSend);
			this.grbOperation.Controls.Add(this.btnTermMsg);
			this.grbOperation.Controls.Add(this.btnSpool);
			this.grbOperation.Controls.Add(this.btnSubst);
			this.grbOperation.Controls.Add(this.btnPrj);
			this.grbOperation.Controls.Add(this.btnCj);
			this.grbOperation.Controls.Add(this.btnCar);
			this.grbOperation.Controls.Add(this.btnRcp);
			this.grbOperation.Controls.Add(this.btnPp);
			this.grbOperation.Controls.Add(this.btnRp);
			this.grbOperation.Controls.Add(this.btnDv);
			this.grbOperation.Controls.Add(this.btnSv);
			this.grbOperation.Controls.Add(this.btnEc);
			this.grbOperation.Controls.Add(this.btnLimit);
			this.grbOperation.Controls.Add(this.btnTrace);
			this.grbOperation.Controls.Add(this.btnV);
			this.grbOperation.Controls.Add(this.btnAl);
			this.grbOperation.Controls.Add(this.btnCe);
			this.grbOperation.Location = new System.Drawing.Point(5, 254);
			this.grbOperation.Name = "grbOperation";
			this.grbOperation.Size = new System.Drawing.Size(321, 242);
			this.grbOperation.TabIndex = 68;
			this.grbOperation.TabStop = false;
			this.grbOperation.Text = "管理情報操作 / 関連ﾒｯｾｰｼﾞ送信";
			// 
			// btnS9FxBtn
			// 
			this.btnS9FxBtn.BackColor = System.Drawing.SystemColors.Control;
			this.btnS9FxBtn.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnS9FxBtn.Location = new System.Drawing.Point(215, 131);
			this.btnS9FxBtn.Name = "btnS9FxBtn";
			this.btnS9FxBtn.Size = new System.Drawing.Size(96, 23);
			this.btnS9FxBtn.TabIndex = 108;
			this.btnS9FxBtn.Text = "S9Fx polling";
			this.btnS9FxBtn.UseVisualStyleBackColor = false;
			this.btnS9FxBtn.Click += new System.EventHandler(this.btnS9FxBtn_Click);
			// 
			// btnFreeTrid
			// 
			this.btnFreeTrid.Location = new System.Drawing.Point(218, 160);
			this.btnFreeTrid.Name = "btnFreeTrid";
			this.btnFreeTrid.Size = new System.Drawing.Size(97, 23);
			this.btnFreeTrid.TabIndex = 107;
			this.btnFreeTrid.Text = "Free Trid";
			this.btnFreeTrid.UseVisualStyleBackColor = true;
			this.btnFreeTrid.Click += new System.EventHandler(this.btnFreeTrid_Click);
			// 
			// btnFpp
			// 
			this.btnFpp.BackColor = System.Drawing.SystemColors.Control;
			this.btnFpp.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnFpp.Location = new System.Drawing.Point(113, 102);
			this.btnFpp.Name = "btnFpp";
			this.btnFpp.Size = new System.Drawing.Size(96, 23);
			this.btnFpp.TabIndex = 106;
			this.btnFpp.Text = "FPP情報";
			this.btnFpp.UseVisualStyleBackColor = false;
			this.btnFpp.Click += new System.EventHandler(this.btnFpp_Click);
			// 
			// btnPort
			// 
			this.btnPort.BackColor = System.Drawing.SystemColors.Control;
			this.btnPort.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnPort.Location = new System.Drawing.Point(239, 216);
			this.btnPort.Name = "btnPort";
			this.btnPort.Size = new System.Drawing.Size(73, 23);
			this.btnPort.TabIndex = 105;
			this.btnPort.Text = "ﾎﾟｰﾄ制御";
			this.btnPort.UseVisualStyleBackColor = false;
			this.btnPort.Click += new System.EventHandler(this.btnPort_Click);
			// 
			// btnS2F49
			// 
			this.btnS2F49.BackColor = System.Drawing.SystemColors.Control;
			this.btnS2F49.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnS2F49.Location = new System.Drawing.Point(83, 216);
			this.btnS2F49.Name = "btnS2F49";
			this.btnS2F49.Size = new System.Drawing.Size(73, 23);
			this.btnS2F49.TabIndex = 103;
			this.btnS2F49.Text = "S2F49送信";
			this.btnS2F49.UseVisualStyleBackColor = false;
			this.btnS2F49.Click += new System.EventHandler(this.btnS2F49_Click);
			// 
			// btnS3F17
			// 
			this.btnS3F17.BackColor = System.Drawing.SystemColors.Control;
			this.btnS3F17.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnS3F17.Location = new System.Drawing.Point(162, 216);
			this.btnS3F17.Name = "btnS3F17";
			this.btnS3F17.Size = new System.Drawing.Size(73, 23);
			this.btnS3F17.TabIndex = 104;
			this.btnS3F17.Text = "S3F17送信";
			this.btnS3F17.UseVisualStyleBackColor = false;
			this.btnS3F17.Click += new System.EventHandler(this.btnS3F17_Click);
			// 
			// btnS2F41
			// 
			this.btnS2F41.BackColor = System.Drawing.SystemColors.Control;
			this.btnS2F41.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnS2F41.Location = new System.Drawing.Point(7, 216);
			this.btnS2F41.Name = "btnS2F41";
			this.btnS2F41.Size = new System.Drawing.Size(73, 23);
			this.btnS2F41.TabIndex = 102;
			this.btnS2F41.Text = "S2F41送信";
			this.btnS2F41.UseVisualStyleBackColor = false;
			this.btnS2F41.Click += new System.EventHandler(this.btnS2F41_Click);
			// 
			// btnMsgSend
			// 
			this.btnMsgSend.BackColor = System.Drawing.SystemColors.Control;
			this.btnMsgSend.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnMsgSend.Location = new System.Drawing.Point(218, 185);
			this.btnMsgSend.Name = "btnMsgSend";
			this.btnMsgSend.Size = new System.Drawing.Size(96, 23);
			this.btnMsgSend.TabIndex = 99;
			this.btnMsgSend.Text = "1次Msg送信";
			this.btnMsgSend.UseVisualStyleBackColor = false;
			this.btnMsgSend.Click += new System.EventHandler(this.btnMsgSend_Click);
			// 
			// btnTermMsg
			// 
			this.btnTermMsg.BackColor = System.Drawing.SystemColors.Control;
			this.btnTermMsg.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnTermMsg.Location = new System.Drawing.Point(7, 185);
			this.btnTermMsg.Name = "btnTermMsg";
			this.btnTermMsg.Size = new System.Drawing.Size(96, 23);
			this.btnTermMsg.TabIndex = 101;
			this.btnTermMsg.Text = "S10F1, 3, 5";
			this.btnTermMsg.UseVisualStyleBackColor = false;
			this.btnTermMsg.Click += new System.EventHandler(this.btnTermMsg_Click);
			// 
			// btnSpool
			// 
			this.btnSpool.BackColor = System.Drawing.SystemColors.Control;
			this.btnSpool.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnSpool.Location = new System.Drawing.Point(113, 185);
			this.btnSpool.Name = "btnSpool";
			this.btnSpool.Size = new System.Drawing.Size(96, 23);
			this.btnSpool.TabIndex = 100;
			this.btnSpool.Text = "ｽﾌﾟｰﾙ情報";
			this.btnSpool.UseVisualStyleBackColor = false;
			this.btnSpool.Click += new System.EventHandler(this.btnSpool_Click);
			// 
			// btnSubst
			// 
			this.btnSubst.BackColor = System.Drawing.SystemColors.Control;
			this.btnSubst.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnSubst.Location = new System.Drawing.Point(113, 160);
			this.btnSubst.Name = "btnSubst";
			this.btnSubst.Size = new System.Drawing.Size(96, 23);
			this.btnSubst.TabIndex = 99;
			this.btnSubst.Text = "Substrate情報";
			this.btnSubst.UseVisualStyleBackColor = false;
			this.btnSubst.Click += new System.EventHandler(this.btnSubst_Click);
			// 
			// btnPrj
			// 
			this.btnPrj.BackColor = System.Drawing.SystemColors.Control;
			this.btnPrj.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnPrj.Location = new System.Drawing.Point(113, 131);
			this.btnPrj.Name = "btnPrj";
			this.btnPrj.Size = new System.Drawing.Size(96, 23);
			this.btnPrj.TabIndex = 97;
			this.btnPrj.Text = "PRJ情報";
			this.btnPrj.UseVisualStyleBackColor = false;
			this.btnPrj.Click += new System.EventHandler(this.btnPrj_Click);
			// 
			// btnCj
			// 
			this.btnCj.BackColor = System.Drawing.SystemColors.Control;
			this.btnCj.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnCj.Location = new System.Drawing.Point(7, 131);
			this.btnCj.Name = "btnCj";
			this.btnCj.Size = new System.Drawing.Size(96, 23);
			this.btnCj.TabIndex = 96;
			this.btnCj.Text = "CJ情報";
			this.btnCj.UseVisualStyleBackColor = false;
			this.btnCj.Click += new System.EventHandler(this.btnCj_Click);
			// 
			// btnCar
			// 
			this.btnCar.BackColor = System.Drawing.SystemColors.Control;
			this.btnCar.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnCar.Location = new System.Drawing.Point(7, 160);
			this.btnCar.Name = "btnCar";
			this.btnCar.Size = new System.Drawing.Size(96, 23);
			this.btnCar.TabIndex = 95;
			this.btnCar.Text = "CARｷｬﾘｱ情報";
			this.btnCar.UseVisualStyleBackColor = false;
			this.btnCar.Click += new System.EventHandler(this.btnCar_Click);
			// 
			// btnRcp
			// 
			this.btnRcp.BackColor = System.Drawing.SystemColors.Control;
			this.btnRcp.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnRcp.Location = new System.Drawing.Point(214, 102);
			this.btnRcp.Name = "btnRcp";
			this.btnRcp.Size = new System.Drawing.Size(96, 23);
			this.btnRcp.TabIndex = 94;
			this.btnRcp.Text = "RCPﾚｼﾋﾟ情報";
			this.btnRcp.UseVisualStyleBackColor = false;
			this.btnRcp.Click += new System.EventHandler(this.btnRcp_Click);
			// 
			// btnPp
			// 
			this.btnPp.BackColor = System.Drawing.SystemColors.Control;
			this.btnPp.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnPp.Location = new System.Drawing.Point(7, 102);
			this.btnPp.Name = "btnPp";
			this.btnPp.Size = new System.Drawing.Size(96, 23);
			this.btnPp.TabIndex = 93;
			this.btnPp.Text = "PP情報(S7F3)";
			this.btnPp.UseVisualStyleBackColor = false;
			this.btnPp.Click += new System.EventHandler(this.btnPp_Click);
			// 
			// btnRp
			// 
			this.btnRp.BackColor = System.Drawing.SystemColors.Control;
			this.btnRp.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnRp.Location = new System.Drawing.Point(113, 73);
			this.btnRp.Name = "btnRp";
			this.btnRp.Size = new System.Drawing.Size(96, 23);
			this.btnRp.TabIndex = 92;
			this.btnRp.Text = "RPﾚﾎﾟｰﾄ情報";
			this.btnRp.UseVisualStyleBackColor = false;
			this.btnRp.Click += new System.EventHandler(this.btnRp_Click);
			// 
			// btnDv
			// 
			this.btnDv.BackColor = System.Drawing.SystemColors.Control;
			this.btnDv.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnDv.Location = new System.Drawing.Point(218, 18);
			this.btnDv.Name = "btnDv";
			this.btnDv.Size = new System.Drawing.Size(96, 23);
			this.btnDv.TabIndex = 91;
			this.btnDv.Text = "DVデータ変数";
			this.btnDv.UseVisualStyleBackColor = false;
			this.btnDv.Click += new System.EventHandler(this.btnDv_Click);
			// 
			// btnSv
			// 
			this.btnSv.BackColor = System.Drawing.SystemColors.Control;
			this.btnSv.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnSv.Location = new System.Drawing.Point(113, 18);
			this.btnSv.Name = "btnSv";
			this.btnSv.Size = new System.Drawing.Size(96, 23);
			this.btnSv.TabIndex = 90;
			this.btnSv.Text = "SV状態変数";
			this.btnSv.UseVisualStyleBackColor = false;
			this.btnSv.Click += new System.EventHandler(this.btnSv_Click);
			// 
			// btnEc
			// 
			this.btnEc.BackColor = System.Drawing.SystemColors.Control;
			this.btnEc.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnEc.Location = new System.Drawing.Point(7, 18);
			this.btnEc.Name = "btnEc";
			this.btnEc.Size = new System.Drawing.Size(96, 23);
			this.btnEc.TabIndex = 89;
			this.btnEc.Text = "EC装置定数";
			this.btnEc.UseVisualStyleBackColor = false;
			this.btnEc.Click += new System.EventHandler(this.btnEc_Click);
			// 
			// btnLimit
			// 
			this.btnLimit.BackColor = System.Drawing.SystemColors.Control;
			this.btnLimit.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnLimit.Location = new System.Drawing.Point(218, 45);
			this.btnLimit.Name = "btnLimit";
			this.btnLimit.Size = new System.Drawing.Size(96, 23);
			this.btnLimit.TabIndex = 88;
			this.btnLimit.Text = "変数ﾘﾐｯﾄ情報";
			this.btnLimit.UseVisualStyleBackColor = false;
			this.btnLimit.Click += new System.EventHandler(this.btnLimit_Click);
			// 
			// btnTrace
			// 
			this.btnTrace.BackColor = System.Drawing.SystemColors.Control;
			this.btnTrace.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnTrace.Location = new System.Drawing.Point(113, 45);
			this.btnTrace.Name = "btnTrace";
			this.btnTrace.Size = new System.Drawing.Size(96, 23);
			this.btnTrace.TabIndex = 87;
			this.btnTrace.Text = "SVﾄﾚｰｽ情報";
			this.btnTrace.UseVisualStyleBackColor = false;
			this.btnTrace.Click += new System.EventHandler(this.btnTrace_Click);
			// 
			// btnV
			// 
			this.btnV.BackColor = System.Drawing.SystemColors.Control;
			this.btnV.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnV.Location = new System.Drawing.Point(7, 45);
			this.btnV.Name = "btnV";
			this.btnV.Size = new System.Drawing.Size(96, 23);
			this.btnV.TabIndex = 86;
			this.btnV.Text = "V変数情報(全)";
			this.btnV.UseVisualStyleBackColor = false;
			this.btnV.Click += new System.EventHandler(this.btnV_Click);
			// 
			// btnAl
			// 
			this.btnAl.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnAl.Location = new System.Drawing.Point(218, 73);
			this.btnAl.Name = "btnAl";
			this.btnAl.Size = new System.Drawing.Size(96, 23);
			this.btnAl.TabIndex = 84;
			this.btnAl.Text = "ALｱﾗｰﾑ情報";
			this.btnAl.Click += new System.EventHandler(this.btnAl_Click);
			// 
			// btnCe
			// 
			this.btnCe.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnCe.Location = new System.Drawing.Point(7, 73);
			this.btnCe.Name = "btnCe";
			this.btnCe.Size = new System.Drawing.Size(96, 23);
			this.btnCe.TabIndex = 83;
			this.btnCe.Text = "CEｲﾍﾞﾝﾄ情報";
			this.btnCe.Click += new System.EventHandler(this.btnCe_Click);
			// 
			// grbScienario
			// 
			this.grbScienario.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(255)))), ((int)(((byte)(255)))));
			this.grbScienario.Controls.Add(this.btnMonitor);
			this.grbScienario.Controls.Add(this.btnState);
			this.grbScienario.Controls.Add(this.btnWpStop);
			this.grbScienario.Controls.Add(this.btnLoadStop);
			this.grbScienario.Controls.Add(this.label7);
			this.grbScienario.Controls.Add(this.label8);
			this.grbScienario.Controls.Add(this.label9);
			this.grbScienario.Controls.Add(this.lampUnload);
			this.grbScienario.Controls.Add(this.lampProc);
			this.grbScienario.Controls.Add(this.lampLoad);
			this.grbScienario.Controls.Add(this.btnWpStart);
			this.grbScienario.Location = new System.Drawing.Point(4, 502);
			this.grbScienario.Name = "grbScienario";
			this.grbScienario.Size = new System.Drawing.Size(321, 102);
			this.grbScienario.TabIndex = 86;
			this.grbScienario.TabStop = false;
			this.grbScienario.Text = "WP処理シナリオ操作";
			// 
			// btnMonitor
			// 
			this.btnMonitor.BackColor = System.Drawing.SystemColors.Control;
			this.btnMonitor.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnMonitor.Location = new System.Drawing.Point(207, 47);
			this.btnMonitor.Name = "btnMonitor";
			this.btnMonitor.Size = new System.Drawing.Size(96, 23);
			this.btnMonitor.TabIndex = 104;
			this.btnMonitor.Text = "ﾓﾆﾀｰ画面";
			this.btnMonitor.UseVisualStyleBackColor = false;
			this.btnMonitor.Click += new System.EventHandler(this.btnMonitor_Click);
			// 
			// btnState
			// 
			this.btnState.BackColor = System.Drawing.SystemColors.Control;
			this.btnState.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnState.Location = new System.Drawing.Point(106, 72);
			this.btnState.Name = "btnState";
			this.btnState.Size = new System.Drawing.Size(96, 23);
			this.btnState.TabIndex = 103;
			this.btnState.Text = "状況表示";
			this.btnState.UseVisualStyleBackColor = false;
			this.btnState.Click += new System.EventHandler(this.btnState_Click);
			// 
			// btnWpStop
			// 
			this.btnWpStop.BackColor = System.Drawing.SystemColors.Control;
			this.btnWpStop.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnWpStop.Location = new System.Drawing.Point(105, 47);
			this.btnWpStop.Name = "btnWpStop";
			this.btnWpStop.Size = new System.Drawing.Size(96, 23);
			this.btnWpStop.TabIndex = 102;
			this.btnWpStop.Text = "WP停止";
			this.btnWpStop.UseVisualStyleBackColor = false;
			this.btnWpStop.Click += new System.EventHandler(this.btnWpStop_Click);
			// 
			// btnLoadStop
			// 
			this.btnLoadStop.BackColor = System.Drawing.SystemColors.Control;
			this.btnLoadStop.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnLoadStop.Location = new System.Drawing.Point(207, 18);
			this.btnLoadStop.Name = "btnLoadStop";
			this.btnLoadStop.Size = new System.Drawing.Size(96, 23);
			this.btnLoadStop.TabIndex = 99;
			this.btnLoadStop.Text = "終了予約";
			this.btnLoadStop.UseVisualStyleBackColor = false;
			this.btnLoadStop.Click += new System.EventHandler(this.btnLoadStop_Click);
			// 
			// label7
			// 
			this.label7.AutoSize = true;
			this.label7.Location = new System.Drawing.Point(26, 76);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(68, 12);
			this.label7.TabIndex = 98;
			this.label7.Text = "Unload busy";
			// 
			// label8
			// 
			this.label8.AutoSize = true;
			this.label8.Location = new System.Drawing.Point(26, 50);
			this.label8.Name = "label8";
			this.label8.Size = new System.Drawing.Size(74, 12);
			this.label8.TabIndex = 97;
			this.label8.Text = "Process busy";
			// 
			// label9
			// 
			this.label9.AutoSize = true;
			this.label9.Location = new System.Drawing.Point(25, 23);
			this.label9.Name = "label9";
			this.label9.Size = new System.Drawing.Size(57, 12);
			this.label9.TabIndex = 96;
			this.label9.Text = "Load busy";
			// 
			// lampUnload
			// 
			this.lampUnload.BackColor = System.Drawing.Color.Lime;
			this.lampUnload.Enabled = false;
			this.lampUnload.Location = new System.Drawing.Point(7, 75);
			this.lampUnload.Name = "lampUnload";
			this.lampUnload.Size = new System.Drawing.Size(13, 13);
			this.lampUnload.TabIndex = 95;
			this.lampUnload.UseVisualStyleBackColor = false;
			// 
			// lampProc
			// 
			this.lampProc.BackColor = System.Drawing.Color.Lime;
			this.lampProc.Enabled = false;
			this.lampProc.Location = new System.Drawing.Point(7, 49);
			this.lampProc.Name = "lampProc";
			this.lampProc.Size = new System.Drawing.Size(13, 13);
			this.lampProc.TabIndex = 94;
			this.lampProc.UseVisualStyleBackColor = false;
			// 
			// lampLoad
			// 
			this.lampLoad.BackColor = System.Drawing.Color.Lime;
			this.lampLoad.Enabled = false;
			this.lampLoad.Location = new System.Drawing.Point(7, 22);
			this.lampLoad.Name = "lampLoad";
			this.lampLoad.Size = new System.Drawing.Size(13, 13);
			this.lampLoad.TabIndex = 93;
			this.lampLoad.UseVisualStyleBackColor = false;
			// 
			// btnWpStart
			// 
			this.btnWpStart.BackColor = System.Drawing.SystemColors.Control;
			this.btnWpStart.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnWpStart.Location = new System.Drawing.Point(105, 18);
			this.btnWpStart.Name = "btnWpStart";
			this.btnWpStart.Size = new System.Drawing.Size(96, 23);
			this.btnWpStart.TabIndex = 90;
			this.btnWpStart.Text = "WP開始";
			this.btnWpStart.UseVisualStyleBackColor = false;
			this.btnWpStart.Click += new System.EventHandler(this.btnWpStart_Click);
			// 
			// grbComm
			// 
			this.grbComm.Controls.Add(this.btnDisable);
			this.grbComm.Controls.Add(this.btnCancel);
			this.grbComm.Controls.Add(this.btnEnable);
			this.grbComm.Location = new System.Drawing.Point(5, 133);
			this.grbComm.Name = "grbComm";
			this.grbComm.Size = new System.Drawing.Size(322, 41);
			this.grbComm.TabIndex = 87;
			this.grbComm.TabStop = false;
			this.grbComm.Text = "通信確立制御";
			// 
			// btnDisable
			// 
			this.btnDisable.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnDisable.Location = new System.Drawing.Point(218, 12);
			this.btnDisable.Name = "btnDisable";
			this.btnDisable.Size = new System.Drawing.Size(97, 23);
			this.btnDisable.TabIndex = 5;
			this.btnDisable.Text = "通信Disable";
			this.btnDisable.Click += new System.EventHandler(this.btnDisable_Click);
			// 
			// btnCancel
			// 
			this.btnCancel.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnCancel.Location = new System.Drawing.Point(109, 12);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(96, 23);
			this.btnCancel.TabIndex = 4;
			this.btnCancel.Text = "Enable取消し";
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// btnEnable
			// 
			this.btnEnable.BackColor = System.Drawing.SystemColors.Control;
			this.btnEnable.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnEnable.Location = new System.Drawing.Point(6, 12);
			this.btnEnable.Name = "btnEnable";
			this.btnEnable.Size = new System.Drawing.Size(93, 23);
			this.btnEnable.TabIndex = 3;
			this.btnEnable.Text = "通信Enable";
			this.btnEnable.UseVisualStyleBackColor = false;
			this.btnEnable.Click += new System.EventHandler(this.btnEnable_Click);
			// 
			// timer2
			// 
			this.timer2.Interval = 10;
			this.timer2.Tick += new System.EventHandler(this.timer2_Tick);
			// 
			// timer_hsms
			// 
			this.timer_hsms.Tick += new System.EventHandler(this.timer_hsms_Tick);
			// 
			// toolTip1
			// 
			this.toolTip1.ShowAlways = true;
			// 
			// btnHSMSMon
			// 
			this.btnHSMSMon.BackColor = System.Drawing.SystemColors.Control;
			this.btnHSMSMon.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnHSMSMon.Location = new System.Drawing.Point(6, 608);
			this.btnHSMSMon.Name = "btnHSMSMon";
			this.btnHSMSMon.Size = new System.Drawing.Size(122, 23);
			this.btnHSMSMon.TabIndex = 107;
			this.btnHSMSMon.Text = "HSMSﾛｸﾞﾓﾆﾀｰ起動";
			this.btnHSMSMon.UseVisualStyleBackColor = false;
			this.btnHSMSMon.Click += new System.EventHandler(this.btnHSMSMon_Click);
			// 
			// timerGC
			// 
			this.timerGC.Interval = 6000;
			this.timerGC.Tick += new System.EventHandler(this.timerGC_Tick);
			// 
			// btnGetMemBusyCount
			// 
			this.btnGetMemBusyCount.Location = new System.Drawing.Point(212, 609);
			this.btnGetMemBusyCount.Name = "btnGetMemBusyCount";
			this.btnGetMemBusyCount.Size = new System.Drawing.Size(109, 21);
			this.btnGetMemBusyCount.TabIndex = 109;
			this.btnGetMemBusyCount.Text = "mem busy count";
			this.btnGetMemBusyCount.UseVisualStyleBackColor = true;
			this.btnGetMemBusyCount.Click += new System.EventHandler(this.btnGetMemBusyCount_Click);
			// 
			// btnToPtr64
			// 
			this.btnToPtr64.Location = new System.Drawing.Point(134, 608);
			this.btnToPtr64.Name = "btnToPtr64";
			this.btnToPtr64.Size = new System.Drawing.Size(75, 23);
			this.btnToPtr64.TabIndex = 110;
			this.btnToPtr64.Text = "to_ptr64";
			this.btnToPtr64.UseVisualStyleBackColor = true;
			this.btnToPtr64.Click += new System.EventHandler(this.btnToPtr64_Click);
			// 
			// btnEng5Info
			// 
			this.btnEng5Info.BackColor = System.Drawing.SystemColors.Control;
			this.btnEng5Info.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.btnEng5Info.Location = new System.Drawing.Point(6, 637);
			this.btnEng5Info.Name = "btnEng5Info";
			this.btnEng5Info.Size = new System.Drawing.Size(96, 23);
			this.btnEng5Info.TabIndex = 111;
			this.btnEng5Info.Text = "Eng5-Info";
			this.btnEng5Info.UseVisualStyleBackColor = false;
			this.btnEng5Info.Click += new System.EventHandler(this.btnEng5Info_Click);
			// 
			// timer1
			// 
			this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
			// 
			// btnDshdr2Check
			// 
			this.btnDshdr2Check.Location = new System.Drawing.Point(114, 639);
			this.btnDshdr2Check.Name = "btnDshdr2Check";
			this.btnDshdr2Check.Size = new System.Drawing.Size(150, 20);
			this.btnDshdr2Check.TabIndex = 112;
			this.btnDshdr2Check.Text = "DSHDR2-FD_Close Test";
			this.btnDshdr2Check.UseVisualStyleBackColor = true;
			this.btnDshdr2Check.Click += new System.EventHandler(this.btnDshdr2Check_Click);
			// 
			// formMain
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(326, 664);
			this.Controls.Add(this.btnDshdr2Check);
			this.Controls.Add(this.btnEng5Info);
			this.Controls.Add(this.btnToPtr64);
			this.Controls.Add(this.btnGetMemBusyCount);
			this.Controls.Add(this.btnHSMSMon);
			this.Controls.Add(this.grbComm);
			this.Controls.Add(this.grbScienario);
			this.Controls.Add(this.grbOperation);
			this.Controls.Add(this.groupBox4);
			this.Controls.Add(this.groupBox3);
			this.Controls.Add(this.grboxComm);
			this.Controls.Add(this.groupBox2);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Name = "formMain";
			this.Text = "CyvaDor5-64Bit  C# デモプログラム";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formMain_FormClosing);
			this.Load += new System.EventHandler(this.formMain_Load);
			this.grboxComm.ResumeLayout(false);
			this.grboxComm.PerformLayout();
			this.groupBox2.ResumeLayout(false);
			this.groupBox3.ResumeLayout(false);
			this.groupBox4.ResumeLayout(false);
			this.groupBox13.ResumeLayout(false);
			this.grbOperation.ResumeLayout(false);
			this.grbScienario.ResumeLayout(false);
			this.grbScienario.PerformLayout();
			this.grbComm.ResumeLayout(false);
			this.ResumeLayout(false);

		}

		#endregion

		private System.Windows.Forms.GroupBox grboxComm;
		private System.Windows.Forms.Label label2;
		/// <summary>
		/// An indicator only, disabled so it cannot be clicked; callbacks and WndProc set its
		/// colour.
		/// </summary>
		private System.Windows.Forms.Button lampGEMconnection;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Button lampHSMS;
		private System.Windows.Forms.GroupBox groupBox2;
		internal System.Windows.Forms.Label label4;
		internal System.Windows.Forms.Label label10;
		internal System.Windows.Forms.ComboBox cbFormat;
		internal System.Windows.Forms.ComboBox cbSide;
		internal System.Windows.Forms.Label label6;
		internal System.Windows.Forms.ComboBox cbBackup;
		internal System.Windows.Forms.Button btnStop;
		/// <summary>
		/// Its Enabled state doubles as the running flag that formMain_FormClosing checks.
		/// </summary>
		internal System.Windows.Forms.Button btnStart;
		private System.Windows.Forms.GroupBox groupBox3;
		internal System.Windows.Forms.ComboBox cbCeDisp;
		internal System.Windows.Forms.ComboBox cbBlock;
		internal System.Windows.Forms.Label label3;
		internal System.Windows.Forms.Label label5;
		private System.Windows.Forms.GroupBox groupBox4;
		internal System.Windows.Forms.GroupBox groupBox13;
		internal System.Windows.Forms.Button btnCkBackup;
		internal System.Windows.Forms.ComboBox cbInfo;
		internal System.Windows.Forms.Button btnAck;
		internal System.Windows.Forms.Button btnDebug;
		internal System.Windows.Forms.Button btnGC;
		internal System.Windows.Forms.Button btnSN;
		private System.Windows.Forms.GroupBox grbOperation;
		internal System.Windows.Forms.Button btnSpool;
		internal System.Windows.Forms.Button btnSubst;
		internal System.Windows.Forms.Button btnPrj;
		internal System.Windows.Forms.Button btnCj;
		internal System.Windows.Forms.Button btnCar;
		internal System.Windows.Forms.Button btnRcp;
		internal System.Windows.Forms.Button btnPp;
		internal System.Windows.Forms.Button btnRp;
		internal System.Windows.Forms.Button btnDv;
		internal System.Windows.Forms.Button btnSv;
		internal System.Windows.Forms.Button btnEc;
		internal System.Windows.Forms.Button btnLimit;
		internal System.Windows.Forms.Button btnTrace;
		internal System.Windows.Forms.Button btnV;
		internal System.Windows.Forms.Button btnAl;
		internal System.Windows.Forms.Button btnCe;
		private System.Windows.Forms.GroupBox grbScienario;
		internal System.Windows.Forms.Button btnMonitor;
		internal System.Windows.Forms.Button btnState;
		internal System.Windows.Forms.Button btnWpStop;
		internal System.Windows.Forms.Button btnLoadStop;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.Label label8;
		private System.Windows.Forms.Label label9;
		private System.Windows.Forms.Button lampUnload;
		private System.Windows.Forms.Button lampProc;
		private System.Windows.Forms.Button lampLoad;
		internal System.Windows.Forms.Button btnWpStart;
		internal System.Windows.Forms.Button btnMsgSend;
		internal System.Windows.Forms.Button btnPort;
		internal System.Windows.Forms.Button btnS2F49;
		internal System.Windows.Forms.Button btnS3F17;
		internal System.Windows.Forms.Button btnS2F41;
		internal System.Windows.Forms.Button btnTermMsg;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.GroupBox grbComm;
        
		/// <summary>
		/// Has a 10 ms interval in the designer and is stopped by control_disable; its Tick handler
		/// is empty.
		/// </summary>
		internal System.Windows.Forms.Timer timer2;


		internal System.Windows.Forms.Button btnDisable;
		internal System.Windows.Forms.Button btnCancel;
		internal System.Windows.Forms.Button btnEnable;

		/// <summary>
		/// No interval is set here; control_enable_by_H_E sets 50 ms when it enables the timer.
		/// </summary>
		internal System.Windows.Forms.Timer timer_hsms;

		private System.Windows.Forms.ToolTip toolTip1;

		internal System.Windows.Forms.Button btnFocusLog;

		internal System.Windows.Forms.Button btnFpp;
		internal System.Windows.Forms.Button btnHSMSMon;

		private System.Windows.Forms.Button btnFreeTrid;
		
		internal System.Windows.Forms.Button btnRestore;

		/// <summary>
		/// The designer interval of 6000 ms is replaced by 60000 at engine start and by 1000 once
		/// the engine is up.
		/// </summary>
		private System.Windows.Forms.Timer timerGC;

		private System.Windows.Forms.Button btnGetMemBusyCount;

		internal System.Windows.Forms.Button btnS9FxBtn;
		private System.Windows.Forms.Button btnToPtr64;
		internal System.Windows.Forms.Button btnEng5Info;
		private System.Windows.Forms.Timer timer1;
		private System.Windows.Forms.Button btnDshdr2Check;
	}
}
