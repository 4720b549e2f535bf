/*
 * Windows Forms test panel that edits FPP records, stores them through EngAPI.M_FPP and sends them
 * as S7F23 or requests them with S7F25. On load it fills the ID combo from get_id_list, and most
 * handlers read the chosen ID through get_id, stopping when it returns "". The handlers share
 * fpp_class as a working record: Set fills it from the text boxes via set_fppinfo, Get and the
 * S7F23 sends load it by ID, and it is cleared before each fill. Both send handlers branch on
 * cbBlock, using a static callback delegate in mode 0 and a blocking wait in mode 1.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using CYVADOR;

namespace PrinoRix
{
  public partial class formFPP : Form
  {
        public int eqid = 0; // EQID

        /// <summary>
        /// Sizes both arrays and is passed to get_id_list as their capacity.
        /// </summary>
        const int MAX_ID = 256;
        /// <summary>
        /// Taken from formMain.fm on load; used to place this form and to re-enable the main form's
        /// btnFpp on close.
        /// </summary>
        private formMain fm;

        // -------
        // FPP
        private int id_count;
        /// <summary>
        /// Filled by get_id_list; only the first id_count entries belong to the current list.
        /// </summary>
        private string[] id_list = new string[MAX_ID];
        private string[] name_list = new string[MAX_ID];
        private TFPP_INFO fpp_class = new TFPP_INFO();
        public formFPP()
        {
            InitializeComponent();
        }

        //--------------------------------------
        // Event
        private void formFPP_Load(object sender, EventArgs e)
        {
            // Puts the form at the top of the screen, directly to the right of the main window.
            this.Top = 0;
            fm = formMain.fm;
            this.Left = fm.Left + fm.Width; ;
            fpp_class = new TFPP_INFO();
            setup_list();
            // Index 0 is non-block mode (callback send), index 1 is block mode (wait send); both
            // send handlers branch on this index.
            cbBlock.SelectedIndex = 0;
        }

        private void formFPP_FormClosing(object sender, FormClosingEventArgs e)
        {
          // fpp_class is disposed here, so no handler may use it after closing; btnFpp is
          // re-enabled so the main form can open the panel again.
          fpp_class.Dispose();
          fm.btnFpp.Enabled = true;
          class_form_info.reset_form_info(class_form_info.FX_FPP);
        }


        // =============================================================
        // quit
        private void btnQuit_Click(object sender, EventArgs e)
        {
          Close();
        }



        //---------------------------------------------------------------
        // ID listを更新、表示する
        private void setup_list()
        {
          // Rebuilds the combo from scratch; with zero IDs it shows "----" and leaves nothing
          // selected, so get_id returns "" and most handlers stop.
          id_count = EngAPI.M_FPP.get_id_list(id_list, MAX_ID);
          cbId.Items.Clear();
          cbId.Text = "----";
          if (id_count > 0)
          {
            for (int i = 0; i < id_count; i++)
            {
              cbId.Items.Add(id_list[i]);
            }
            // Selecting the first entry makes get_id usable straight after a refresh.
            cbId.SelectedIndex = 0;
          }
        }

        void OutLog(string str)
        {
          // Adds a newline so each call ends its own log line.
          formMain.fm.OutLog(str + "\n");
        }

        
        private void disp_fpp_class()
        {
          disp_fpp_info.disp_class_FPP(fpp_class);
          OutLog("");
        }

        // ----------------------------------------------------------------
      
        // 新しいFPP IDを作る
        private void btnAlloc_Click(object sender, EventArgs e)
        {
          string str = "";

          // A return of 0 is taken as acceptance, with the typed ID placed in str; the dialog
          // offers "FPPID001" as default.
          int ret = dlg_id.DlgBox("Allocate FPPID ", "AllocateするFPPIDを入力してください。","FPPID001" ,ref str);

          if (ret == 0)
          {
            // The allocate result is only logged; the list is refreshed either way.
            ret = EngAPI.M_FPP.allocate_id(str);
            OutLog("  fpp_class.alloc_id() ei = " + ret.ToString());
            setup_list();  // ID listを更新、表示する
            // Selects the new ID in the refreshed list; if it is not found, the first entry stays
            // selected.
            for (int i = 0; i < id_count; i++)
            {
              if (id_list[i] == str)
              {
                cbId.SelectedIndex = i;
                break;
              }
            }
          }
        }

        // id コンボ値を返す
        string get_id()
        {
          // Index -1 means no list item is chosen, even if text was typed; callers treat "" as a
          // reason to abort.
          if (cbId.SelectedIndex == -1)
          {
            OutLog(" no FPP ID found");
            return "";
          }
          else
          {
            return cbId.Text;
          }
        }

       // =========================================================================
       // ID list を表示
       private void btnGetList_Click(object sender, EventArgs e)
        {
          OutLog("----- ID List ------");

          // For i = 5 the line reads "    5. = " plus the ID, since PadLeft(3) gives "  5"; the
          // added "\n" and the one from OutLog leave a blank line between entries.
          id_count = EngAPI.M_FPP.get_id_list(id_list, MAX_ID);

            if (id_count == 0)
            {
                OutLog("   No ID available");
            }
            else
            {
                for (int i = 0; i < id_count; i++)
                {
                    OutLog("   " + i.ToString().PadLeft(3) + ". = " + id_list[i] + "\n");
                }
            }

            // Queries the list again and rebuilds the combo so it matches what was just logged.
            setup_list();
        }

        // ==========================================================================
        // cbId.SelectedIndexが示すFPPIDに、エディット上のFPP情報を記録する。
        private void btnSetInfo_Click(object sender, EventArgs e)

          {
          string id = get_id();
          if (id == "") return;
          int ret = 0;
         
          // Clearing first keeps CCODE entries from an earlier Get out of the record that is
          // stored.
          fpp_class.clear();
          fpp_class.fppid = id;

          //  編集画面からClassに値を取得する。
          ret = set_fppinfo();
          // set_fppinfo returns 0 in every path shown; bad numeric text throws from
          // Convert.ToInt32 before anything is stored.
          if (ret != 0) return;

          ret = EngAPI.M_FPP.set(id, fpp_class);
          OutLog("  fpp_class.set()  ei=" + ret.ToString());
          disp_fpp_class();
        }

        // fpp_class に読み込んだ値を、編集画面に表示する
        private void btnGetInfo_Click(object sender, EventArgs e)
        {
          // Cleared before the ID check, so an aborted Get still leaves the record empty.
          fpp_class.clear(); // 内容を初期化しておく

          string id = get_id();
          if (id == "") return;

          // Negative results count as errors and show nothing; zero or positive shows the loaded
          // record.
          int ret = EngAPI.M_FPP.get(id, ref fpp_class);
          OutLog("  fpp_class.get() ei=" + ret.ToString());
          if (ret >= 0)   // エラーでなければ部品リストを表示する
          {
            disp_fpp_class(); // 表示する
          }
          else
          {
            return;
          }
        }


        private void btnDelIno_Click(object sender, EventArgs e)
        {
          string id = get_id();
          if (id == "") return;
          // The delete result is not checked; the rebuilt list shows whether the ID is gone.
          EngAPI.M_FPP.delete(id);
          OutLog("  fpp_class.delete()=");
          setup_list();     // ID listを更新、表示する
        }

    


        // =========================
        // state
        // 設定シーケンス
        private void btnSetState_Click(object sender, EventArgs e)
        {
          // Changes only the local fpp_class.state, nothing in EngAPI; non-numeric text throws
          // FormatException.
          fpp_class.state = Convert.ToInt32(txtState.Text);
        }

       /// <summary>
       ///  state取得
       /// </summary>
        private void btnGetState_Click(object sender, EventArgs e)
        {
          // Logs the local value, whether set above or loaded by the last Get.
          OutLog(" state = " + fpp_class.state.ToString());
        }

        private void btnRefresh_Click(object sender, EventArgs e)
        {
          setup_list();
        }


        /// <summary>
        /// Builds two CCODE entries from the edit boxes: entry 0 gets a string and an I4 parameter,
        /// entry 1 two strings and a U4; mdln and softrev come from their boxes.
        /// </summary>
        int set_fppinfo()
        {
          int ccode_no = 0; // 配列番号

          IntPtr ud;
          int i_value = 0;
          fpp_class.mdln = txtMdln.Text;
          fpp_class.softrev = txtSoftrev.Text;

          // ccode_count must match the array length of two.
          fpp_class.ccode_list = new TFPP_CCODE[2];
          fpp_class.ccode_count = 2;

          ccode_no = 0;
          fpp_class.ccode_list[ccode_no] = new TFPP_CCODE();
          fpp_class.ccode_list[ccode_no].ccode_fmt = 0x10; // list
          fpp_class.ccode_list[ccode_no].ccode_size = class_str.get_str_byte_length(txtCcode_1.Text);
          // The CCODE text goes into unmanaged ANSI memory; ccode_size is taken from the same
          // text.
          fpp_class.ccode_list[ccode_no].ccode = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(txtCcode_1.Text);
          // An empty parameter array lets add_para append each parameter in order.
          fpp_class.ccode_list[ccode_no].para_list = new TFPP_PARA[0]; // 配列数 0は

          fpp_class.ccode_list[ccode_no].add_para(txtPpara_1_1.Text);

          i_value = Convert.ToInt32(txtPpara_1_2.Text);
          // The integer is placed in unmanaged memory, handed to add_para as kind I4 with count 1,
          // and released right after.
          ud = class_dsh_lib.set_value_to_ptr(i_value);
          fpp_class.ccode_list[ccode_no].add_para(TKIND.I4, 1, ud);
          System.Runtime.InteropServices.Marshal.FreeCoTaskMem(ud);

          ccode_no = 1;
          fpp_class.ccode_list[ccode_no] = new TFPP_CCODE();
          fpp_class.ccode_list[ccode_no].ccode_fmt = 0x10; // list
          fpp_class.ccode_list[ccode_no].ccode_size = class_str.get_str_byte_length(txtCcode_2.Text);
          fpp_class.ccode_list[ccode_no].ccode = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(txtCcode_2.Text);
          fpp_class.ccode_list[ccode_no].para_list = new TFPP_PARA[0]; // 配列数 0は

          // パラ 3つ分
          fpp_class.ccode_list[ccode_no].add_para(txtPpara_2_1.Text);
          fpp_class.ccode_list[ccode_no].add_para(txtPpara_2_2.Text);

          // For example "2000" becomes 2000 and is added as a U4 value through the same pointer
          // steps.
          i_value = Convert.ToInt32(txtPpara_2_3.Text);
          ud = class_dsh_lib.set_value_to_ptr(i_value);
          fpp_class.ccode_list[ccode_no].add_para(TKIND.U4, 1, ud);
          System.Runtime.InteropServices.Marshal.FreeCoTaskMem(ud);

          return 0;
        }



        // エディットの情報でS7F23 を送信
        void btnS7F23_Click(object sender, EventArgs e)
        {
          // FPP情報ロード
          string id = get_id();
          // The record sent is the one stored under the selected ID, loaded with M_FPP.get, not
          // the edit boxes; press Set first to send edited values.
          if (id == "") return;
          fpp_class.clear();
          int ret = EngAPI.M_FPP.get(id, ref fpp_class);

          if (ret < 0)
          {
            OutLog(" fpp info get error");
            return;
          }

          if(cbBlock.SelectedIndex == 0)
          {
            class_SendS7F23 ss = new class_SendS7F23();
            // Returns once the send is started; 723 is passed as upara and the outcome arrives
            // later in callback_S7F23.
            ret = ss.SendS7F23(fpp_class, cback_s7f23, 723);
            OutLog("  s7f23_class.send() ei = " + ret.ToString());
          }
          else
          {
             class_SendS7F23 ss = new class_SendS7F23();
             // Blocks until the reply; ackc7 receives its value by reference.
             ret =  ss.SendS7F23_wait(fpp_class, ref ackc7 );
             OutLog("  S7F23 send_wait(block mode) ei=" + ret.ToString());
          }

          fpp_class.clear();
        }

        // CALLBACK for S7F23  send
        static int ackc7 = 0;
        /// <summary>
        /// The ackc7 parameter hides the static field; the value is logged only when end_status is
        /// 0.
        /// </summary>
        static int callback_S7F23(int end_status, int ackc7, uint upara)
        {
          formMain.fm.OutLog("  ! send s7f23 Callback() end_status = " + end_status.ToString() + "\n");
          if (end_status == 0)
          {
            formMain.fm.OutLog("     ackc7 = " + ackc7.ToString() + "\n");
          }
          return 0;
        }
        /// <summary>
        /// Held in a static field so the same delegate instance stays referenced for every send and
        /// until the callback fires.
        /// </summary>
        static class_CALLBACK.callback_S7F24 cback_s7f23
          = new class_CALLBACK.callback_S7F24(callback_S7F23);


        // =========================================================
        // S7F25を送信する
        // =========================================================
        void btnS7F25_Click(object sender, EventArgs e)
        {
          // FPPID取得
          string id = get_id();
          if (id == "") return;

          // fpp_rsp is only filled and shown in block mode; in non-block mode the reply goes to
          // callback_S7F25.
          class_SendS7F25 s7f25 = new class_SendS7F25();
          fpp_rsp = new TFPP_INFO();

          int ret;

          if (cbBlock.SelectedIndex == 0)
          {
            ret = s7f25.SendS7F25(id, cback_s7f25, 725);          // コールバックを使って送信
            OutLog("  s7f25_class.send() ei = " + ret.ToString());
          }
          else
          {
             // wait
            ret = s7f25.SendS7F25_wait(id, ref fpp_rsp);
            OutLog("  S7F25 send_wait(block mode) ei=" + ret.ToString());
            // The reply is shown and disposed only on a zero result.
            if (ret == 0)
            {
              disp_fpp_info.disp_class_FPP(fpp_rsp);
              OutLog("");
              fpp_rsp.Dispose();
            }
          }
        }

        static TFPP_INFO fpp_rsp;  // wait 処理用、グローバル変数

        /// <summary>
        /// info is disposed whatever end_status is, after it has been shown on success.
        /// </summary>
        static int callback_S7F25(int end_status, TFPP_INFO info,uint upara)
        {
          formMain.fm.OutLog("  ! s7f25_send callback() end_status = " + end_status.ToString() + "\n");
          if (end_status == 0)
          {
            disp_fpp_info.disp_class_FPP(info);
          }
          info.Dispose(); // これも必要
          return 0;
        }


        /// <summary>
        /// Static for the same reason as cback_s7f23.
        /// </summary>
        static class_CALLBACK.callback_S7F26 cback_s7f25
          = new class_CALLBACK.callback_S7F26(callback_S7F25);



        //-----------------------------------------------------------
        // CCODEパラメータのバイナリが大きく、通信境界を超える場合、送れなくなるのを確認する
        // -----------------------------
        void btnSendS7F23_big_Click(object sender, EventArgs e)
        {
            // Builds a synthetic record with large parameters, stores it as "DEMO-ENG-SAMPLE",
            // then sends it; the selected ID plays no part.
            fpp_class.clear();
            set_fppinfo_big();

            int ret;

            if (cbBlock.SelectedIndex == 0)
            {
                class_SendS7F23 ss = new class_SendS7F23();
                ret = ss.SendS7F23(fpp_class, cback_s7f23, 723);
                OutLog("  s7f23_class.send() ei = " + ret.ToString());
            }
            else
            {
                class_SendS7F23 ss = new class_SendS7F23();
                ret = ss.SendS7F23_wait(fpp_class, ref ackc7);
                OutLog("  S7F23 send_wait(block mode) ei=" + ret.ToString());
            }


            fpp_class.clear();

        }



        /// <summary>
        /// Counts of 4-character hex groups: 4000 gives a 16000-character parameter, 1000 gives
        /// 4000 characters.
        /// </summary>
        int big_para_data_size1 = 4000;
        int big_para_data_size2 = 1000;
        string big_para_data = "";
        int set_fppinfo_big()
        {
            // (4000 + 1000) * 4 + 64 = 20064; it is a static on class_S7F23, so it stays set for
            // later S7F23 sends.
            class_S7F23.S7F23_MSG_size = (big_para_data_size1 + big_para_data_size2) * 4 + 64;



            int ccode_no = 0; // 配列番号

            fpp_class.clear();
            fpp_class.fppid = "DEMO-ENG-SAMPLE";
            fpp_class.mdln = "AAB6";
            fpp_class.softrev = "1.00";

            fpp_class.ccode_list = new TFPP_CCODE[2];
            fpp_class.ccode_count = 2;

            ccode_no = 0;
            // make_big_para_data overwrites big_para_data, so entry 0 must take its parameter
            // before the second call.
            make_big_para_data(big_para_data_size1); // 4000 * 4 = 16000 byte

            fpp_class.ccode_list[ccode_no] = new TFPP_CCODE();
            fpp_class.ccode_list[ccode_no].ccode_fmt = 0x10; // list
            // 3 is the length of the literal "C10".
            fpp_class.ccode_list[ccode_no].ccode_size = 3;
            fpp_class.ccode_list[ccode_no].ccode = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi("C10");
            fpp_class.ccode_list[ccode_no].para_list = new TFPP_PARA[0];

            fpp_class.ccode_list[ccode_no].add_para(big_para_data);            

            //------------------------------------------------
            // バイナリ長を変えて、200番が送れるか確認する
            //-------------
            ccode_no = 1;
            make_big_para_data(big_para_data_size2); // 1000 * 4 = 4000 byte

            fpp_class.ccode_list[ccode_no] = new TFPP_CCODE();
            fpp_class.ccode_list[ccode_no].ccode_fmt = 0x10; // list
            fpp_class.ccode_list[ccode_no].ccode_size = 3;
            fpp_class.ccode_list[ccode_no].ccode = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi("C11");
            fpp_class.ccode_list[ccode_no].para_list = new TFPP_PARA[1];
            fpp_class.ccode_list[ccode_no].add_para(big_para_data);            

            int ret = 0;
            // Stores the record under its own fppid, so the ID appears in the list after a
            // refresh.
            ret = EngAPI.M_FPP.set(fpp_class.fppid, fpp_class);
            OutLog("  fpp_class.set()  ei=" + ret.ToString());
            disp_fpp_class();

            return 0;
        }


        //バイナリの長さを変更して、電文レンジャ等で確認する
        void make_big_para_data(int max)
        {
          // Each index adds four lowercase, zero-padded hex digits: 0 gives "0000", 255 gives
          // "00ff", so the length is max * 4.
          big_para_data = "";
          for (int i = 0; i < max; i++ )
            {
              big_para_data += i.ToString("x04");
            }
        }
    }
}
