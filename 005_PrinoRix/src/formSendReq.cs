/*
 * Builds sample SECS messages from button clicks, sends them and logs the decoded replies. Each
 * send fills a DSHMSG with HSMS.D_InitItemPut and D_PutItem into a CoTaskMem buffer. The value of
 * formMain.fm.get_send_mode() then picks one of two paths: SendReqSxFy.SendRequest with a static
 * callback, or a blocking SendRequest_wait that decodes the reply inline. Both paths reach the
 * same static disp_ method. The alarm and recipe lists come from EngAPI in the Load handler and
 * back the S5F1 and S7F5 combo boxes by index. The repeating S6F11 send is driven by static flags
 * shared by the timer, the reply handler and the stop button.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;

using CYVADOR;

namespace PrinoRix
{
    public partial class formSendReq : Form
    {
        /// <summary>
        /// Capacity of the alarm and recipe arrays, and the maximum passed to the EngAPI list
        /// calls, so those calls can return at most 256 entries.
        /// </summary>
        const int MAX_ID = 256;

        /// <summary>
        /// Window message numbers handled in WndProc; bump_count_and_send posts WM_btn to form_h to
        /// trigger the next S6F11 send from static code.
        /// </summary>
        const int WM_btn        = 3000;
        const int WM_s6f11_count = 3002;

        /// <summary>
        /// Main form captured in the Load handler; used for positioning and for re-enabling its
        /// send button on close.
        /// </summary>
        private formMain fm;

        //AL message setup
        uint[] alid_list =new uint[MAX_ID];
        /// <summary>
        /// Parallel to alid_list: index i of the combo box, alid_list and alname_list refer to the
        /// same alarm, so the selected index selects the ALID to send.
        /// </summary>
        string[] alname_list =new string[MAX_ID];
        /// <summary>
        /// Number of valid entries in the two alarm arrays, as returned by get_id_name_list.
        /// </summary>
        int alid_count;
        /// <summary>
        /// Filled by EngAPI.M_AL.get just before each S5F1 build; its alcd and altx go into the
        /// message.
        /// </summary>
        CYVADOR.TAL_INFO al_class;
        
        //ppid message setup
        string[] ppid_list =new string[MAX_ID];
        /// <summary>
        /// Declared alongside ppid_list but not filled by setup_pp_list, which only loads IDs.
        /// </summary>
        string[] ppname_list =new string[MAX_ID];
        /// <summary>
        /// Number of valid entries in ppid_list, as returned by get_id_list.
        /// </summary>
        int ppid_count;
        /// <summary>
        /// Filled by EngAPI.M_PP.get for the selected recipe; only its ppid is put into S7F5.
        /// </summary>
        CYVADOR.TPP_INFO pp_class;

        //s6f11 message setup
        static private int busy_flag=0;
        /// <summary>
        /// Window handle saved in the Load handler so static code can address this form with
        /// SendMessage.
        /// </summary>
        static private IntPtr form_h;
        /// <summary>
        /// Set to 1 by the stop button or by an unreadable S6F12, and set to 0 by the start button;
        /// the next timer tick then stops the loop.
        /// </summary>
        static private int stop_flag;
        /// <summary>
        /// 1 selects the timer-driven S6F11 loop; 0 selects the WM_btn path in bump_count_and_send.
        /// Nothing shown here changes it from 1.
        /// </summary>
        static private int timer_mode = 1;
        /// <summary>
        /// Counts S6F12 replies received since the last start; incremented in bump_count_and_send,
        /// not at send time.
        /// </summary>
        static private int s6f11_count=0;

        /// <summary>
        /// Callback delegates held in static fields, so each delegate instance lives as long as the
        /// class and the same instance is passed on every asynchronous send.
        /// </summary>
        private static CYVADOR.class_CALLBACK.callback_send_request cback_request_s5f1
            = new CYVADOR.class_CALLBACK.callback_send_request(callback_send_request_s5f1);
        private static CYVADOR.class_CALLBACK.callback_send_request cback_request_s7f5
            = new CYVADOR.class_CALLBACK.callback_send_request(callback_send_request_s7f5);
        private static CYVADOR.class_CALLBACK.callback_send_request cback_request_s6f11
            = new CYVADOR.class_CALLBACK.callback_send_request(callback_send_request_s6f11);
        private static CYVADOR.class_CALLBACK.callback_send_request cback_request_s1f1
            = new CYVADOR.class_CALLBACK.callback_send_request(callback_send_request_s1f1);
        private static CYVADOR.class_CALLBACK.callback_send_request cback_request_s2f17
            = new CYVADOR.class_CALLBACK.callback_send_request(callback_send_request_s2f17);
        /// <summary>
        /// Wait bit used for S1F13; msg.wbit and the S1F13 callback both read it to decide whether
        /// a reply is expected. At 0 no S1F14 is decoded.
        /// </summary>
        private static int WBIT = 0;
        private static CYVADOR.class_CALLBACK.callback_send_request cback_request_s1f13
            = new CYVADOR.class_CALLBACK.callback_send_request(callback_send_request_s1f13);
        private static CYVADOR.class_CALLBACK.callback_send_request cback_request_s2f31
            = new CYVADOR.class_CALLBACK.callback_send_request(callback_send_request_s2f31);
        private static CYVADOR.class_CALLBACK.callback_send_request cback_request_S1F65
            = new CYVADOR.class_CALLBACK.callback_send_request(callback_send_request_S1F65);

        public formSendReq()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Places this form at the top of the screen, directly right of the main form, then loads
        /// the lists the send buttons depend on.
        /// </summary>
        private void formSendReq_Load(object sender, EventArgs e)
        {
            this.Top = 0;
            fm = formMain.fm;
            this.Left = fm.Left + fm.Width;

            // Reading Handle forces the window handle to exist; the static send loop uses it as
            // its SendMessage target.
            form_h=this.Handle ;

            al_class = new CYVADOR.TAL_INFO();
            pp_class = new CYVADOR.TPP_INFO();

            // Defaults the state combo to its second item, which btnMsgSend_Click turns into the
            // 128 offset.
            cbOnOff.SelectedIndex = 1;

            // Must run after al_class is created, and before any click, because the click handlers
            // index these arrays by combo selection.
            setup_al_list();
            setup_pp_list();

        }

        /// <summary>
        /// Clears the registrations kept by class_formid and class_form_info and re-enables the
        /// main form's btnMsgSend, undoing state that lives outside this form.
        /// </summary>
        private void formSendReq_FormClosing(object sender, FormClosingEventArgs e)
        {
            class_formid.fSendReq = null;
            fm.btnMsgSend.Enabled = true;
            class_form_info.reset_form_info(class_form_info.FX_SEND_REQ);
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        //---------------------------------------------------------------------
        static private void OutLog(string str)
        {
            // Static so the static reply decoders and callbacks can log; each entry is followed by
            // a line break on the main form.
            DshLog.log(str);
            formMain.fm.CrLf();
        }


        //---------------------------------------------------------------------
        //S5F1 message setup
        //---------------------------------------------------------------------
        private void setup_al_list()
        {
            // The list call fills both arrays and returns the count. With no alarms, the combo
            // stays empty with SelectedIndex -1, which btnMsgSend_Click checks before indexing.
            alid_count = EngAPI.M_AL.get_id_name_list(alid_list, alname_list, MAX_ID);
            cbAlid.Items.Clear();
            if (alid_count > 0)
            {
                for (int i = 0; i < alid_count; i++)
                {
                    cbAlid.Items.Add(alname_list[i]);
                }
                // Selecting the first entry means a non-empty list always has a valid index for
                // the send.
                cbAlid.SelectedIndex = 0;
            }
        }
        
        //---------------------------------------------------------------------
        private void setup_pp_list()
        {
            // Only IDs are loaded; the combo items are the IDs themselves, so the selected index
            // maps straight into ppid_list.
            ppid_count = EngAPI.M_PP.get_id_list(ppid_list, MAX_ID);
            cbPpid.Items.Clear();
            // Placeholder shown when the list is empty; with entries, setting SelectedIndex to 0
            // replaces it.
            cbPpid.Text = "----";
            if (ppid_count > 0)
            {
                for (int i = 0; i < ppid_count; i++)
                {
                    cbPpid.Items.Add(ppid_list[i]);
                }
                cbPpid.SelectedIndex = 0;
            }
        }

        //---------------------------------------------------------------------
        // S5F1 message send
        //---------------------------------------------------------------------
        private void btnMsgSend_Click(object sender, EventArgs e)
        {
            // An empty alarm list leaves SelectedIndex at -1, so the send is refused instead of
            // indexing alid_list with -1.
            if (cbAlid.SelectedIndex == -1)
            {
                OutLog(" no alid");
                return;
            }
            // Loads the alarm's code and text for the selected ALID into al_class, which the B and
            // A items below read.
            EngAPI.M_AL.get(alid_list[cbAlid.SelectedIndex], ref al_class);
            int onoff = cbOnOff.SelectedIndex;
            // Index 0 adds nothing and index 1 adds 128. For example, alcd 5 with the second item
            // selected gives 133, which has bit 7 set when alcd is below 128.
            if (onoff == 1) onoff = 128;

            int stat = 0;
            CYVADOR.DSHMSG msg;
            msg = default(CYVADOR.DSHMSG);
            CYVADOR.DSHMSG rmsg;  //rcv data
            rmsg = default(CYVADOR.DSHMSG);

            // One 1024-byte buffer holds the encoded body; it is freed on the error path and after
            // either send path.
            IntPtr ptr = Marshal.AllocCoTaskMem(1024);
            msg.wbit = 1;
            msg.stream = 5;
            msg.function = 1;
            // Single-pass loop: a break after any failed D_PutItem skips the remaining items and
            // leaves stat negative for the check below.
            for(;;){
                msg.buffer = ptr;
                msg.length =1024;
                HSMS.D_InitItemPut(ref msg);
                // Opens a three-element list; the B, U4 and A items that follow must total exactly
                // three.
                stat = HSMS.D_PutItem(ref msg, DataItem.L, IntPtr.Zero, 3); if (stat < 0) break;

                // The code and state offset are combined into one value written as a single B
                // byte.
                int b1 = (int)al_class.alcd + onoff;
                stat = HSMS.D_PutItem(ref msg, DataItem.B, ref b1, 1); if (stat < 0) break;
                uint ui = alid_list[cbAlid.SelectedIndex];
                HSMS.D_PutItem(ref msg, DataItem.U4, ref ui, 1);

                // The alarm text is put with a fixed length of 40, and the loop always ends here.
                stat = HSMS.D_PutItem(ref msg, DataItem.A, al_class.altx, 40); break;
            }
            if (stat < 0)
            {
                Marshal.FreeCoTaskMem(ptr);
                DshLog.log("  !! Message setup error\n");
            }
            else
            {
                // Mode 0 sends asynchronously and decodes in the callback; any other value blocks
                // until the reply arrives.
                if (formMain.fm.get_send_mode() == 0)
                {
                    // The last argument is passed as upara and follows stream*100+function (S5F1
                    // gives 501); the callbacks shown do not read it.
                    stat = SendReqSxFy.SendRequest(ref msg, cback_request_s5f1, 501);
                    if (stat < 0)
                    {
                        OutLog("  !! SendRequest() error\n");
                    }
                }
                else
                {
                    // A return of 0 means rmsg holds the reply, which must be freed with
                    // free_DSHMSG after decoding.
                    stat = SendReqSxFy.SendRequest_wait(ref msg, ref rmsg);
                    OutLog("  S5F1 SendRequest_wait() ei=" + stat.ToString()); 
                    if (stat == 0)
                    {
                        disp_s5f2(ref rmsg);
                        HSMS_LIB.free_DSHMSG(ref rmsg);
                    }
                }

                Marshal.FreeCoTaskMem(ptr);
            }
        }

        //---------------------------------------------------------------------
        static private int callback_send_request_s5f1(int end_status, ref CYVADOR.DSHMSG rmsg, uint upara)
        {
            DshLog.log("  ! send_request callback() end_status = " + end_status + "\r\n"); // ### デバッグ用 debug
            // A nonzero end_status skips decoding, so only the status line is logged.
            if (end_status == 0)
            {
                disp_s5f2(ref rmsg);
            }
            return 0;
        }

        //---------------------------------------------------------------------
        static private void disp_s5f2(ref CYVADOR.DSHMSG rmsg)
        {
            formMain fm;
            fm = formMain.fm;
            fm.OutLog(" APP S" + rmsg.stream.ToString() + "F" + rmsg.function.ToString() + " rcvd");
            fm.OutLog("     length=" +rmsg.length.ToString() +"  buffer=" + rmsg.buffer.ToString());

            // Resets the read position so the first D_GetItem reads the first item of the body.
            HSMS.D_InitItemGet(ref rmsg);
            int stat = 0;
            int item = 0;
            // The S5F2 body is read as a single B item into item; a negative return means the body
            // did not match.
            stat = HSMS.D_GetItem(ref rmsg, DataItem.B, ref item, 1);
            fm.OutLog("   n = " + stat.ToString()+"\n");
            if (stat >= 0)
            {
                fm.OutLog("   ackc5 = " + item.ToString() + "\n");
            }
            else
            {
                fm.OutLog("   D_GetItem Error\n");
            }
        }

        //---------------------------------------------------------------------
        // S7F5 message send
        //---------------------------------------------------------------------
        private void btnS7F5_Click(object sender, EventArgs e)
        {
            if (cbPpid.SelectedIndex == -1)
            {
                OutLog(" no ppid");
                return;
            }
            // Loads the record for the selected recipe ID; its ppid string becomes the only item
            // of S7F5.
            EngAPI.M_PP.get(ppid_list[cbPpid.SelectedIndex], ref pp_class);

            int stat = 0;
            CYVADOR.DSHMSG msg;
            msg = default(CYVADOR.DSHMSG);
            CYVADOR.DSHMSG rmsg;  //rcv data
            rmsg = default(CYVADOR.DSHMSG);

            IntPtr ptr = Marshal.AllocCoTaskMem(1024);
            msg.wbit = 1;
            msg.stream = 7;
            msg.function = 5;
            for(;;){
                msg.buffer = ptr;
                msg.length =1024;
                HSMS.D_InitItemPut(ref msg);
                // The ID string is copied to unmanaged ANSI memory for D_PutItem and freed right
                // after, so it only has to live during the put.
                IntPtr ptr1 = Marshal.StringToCoTaskMemAnsi(pp_class.ppid);
                stat = HSMS.D_PutItem(ref msg, DataItem.A, ptr1, pp_class.ppid.Length);
                Marshal.FreeCoTaskMem(ptr1);
                // Single-pass loop; the unconditional break keeps the same error-check shape as
                // the other builders.
                break;
            }
            if (stat < 0)
            {
                Marshal.FreeCoTaskMem(ptr);
                DshLog.log("  !! Message setup error\n");
            }
            else
            {
                if (formMain.fm.get_send_mode() == 0)
                {
                    // Asynchronous send whose reply is decoded by callback_send_request_s7f5;
                    // upara is 705 (stream 7, function 5).
                    stat = SendReqSxFy.SendRequest(ref msg, cback_request_s7f5, 705);
                    if (stat < 0)
                    {
                        DshLog.log("  !! SendRequest() error\n");
                    }
                }
                else
                {
                    stat = SendReqSxFy.SendRequest_wait(ref msg, ref rmsg);
                    OutLog("  S7F5 SendRequest_wait() ei=" + stat.ToString() + "\n"); 
                    if (stat == 0)
                    {
                        disp_s7f6(ref rmsg);
                        HSMS_LIB.free_DSHMSG(ref rmsg);
                    }
                }
                Marshal.FreeCoTaskMem(ptr);
            }
        }

        //---------------------------------------------------------------------
        static private int callback_send_request_s7f5(int end_status, ref CYVADOR.DSHMSG rmsg, uint upara)
        {
            DshLog.log("  ! send_request callback() end_status = " + end_status + "\r\n"); // ### デバッグ用 debug
            if (end_status == 0)
            {
                disp_s7f6(ref rmsg);
            }
            return 0;
        }

        //---------------------------------------------------------------------
        static private void disp_s7f6(ref CYVADOR.DSHMSG rmsg)
        {
            // Expects S7F6 as a list of exactly two A items, the recipe ID and its body, each read
            // into one reused 1024-byte buffer.
            string ppid="";
            string ppbody="";
            IntPtr ptr = Marshal.AllocCoTaskMem(1024);

            formMain fm;
            fm = formMain.fm;
            fm.OutLog(" APP S" + rmsg.stream.ToString() + "F" + rmsg.function.ToString() + " rcvd");
            fm.OutLog("     length=" +rmsg.length.ToString() +"  buffer=" + rmsg.buffer.ToString());

            HSMS.D_InitItemGet(ref rmsg);
            int stat=0;
            int ret_code = 0;
            for(;;){
                // The code treats the return of a list read as its element count, so anything
                // other than 2 marks the format as wrong.
                stat = HSMS.D_GetItem(ref rmsg, DataItem.L, IntPtr.Zero, 0); 
                if( stat != 2 ){ ret_code = -1; break; }

                // Items longer than 1024 bytes cannot fit the buffer; a negative return ends
                // parsing with ret_code -1.
                stat = HSMS.D_GetItem(ref rmsg, DataItem.A, ptr, 1024); 
                if( stat < 0 ){ ret_code = -1; break; }
                // The returned count is passed as the length, so the string is built from exactly
                // the bytes read rather than up to a terminator.
                ppid = class_dsh_lib.DshPtrToString(ptr,1024,stat);

                stat = HSMS.D_GetItem(ref rmsg, DataItem.A, ptr, 1024); 
                if( stat < 0 ){ ret_code = -1; break; }
                ppbody = class_dsh_lib.DshPtrToString(ptr,1024,stat);
                break;
            }
            // Both strings are logged only when all three reads succeeded; any failure logs one
            // format error instead.
            if( ret_code == 0 ){
                DshLog.log("    ppid     = "+ppid+"\n");
                DshLog.log("    ppbody   = "+ppbody+"\n");
            }else{
                DshLog.log("  !! Message format error\n");
            }
            Marshal.FreeCoTaskMem(ptr);
        }


        //---------------------------------------------------------------------
        // S6F11 message send
        //---------------------------------------------------------------------
        private void button1_Click(object sender, EventArgs e)
        {
            // Resets the shared loop state: clears the stop request and zeroes the reply counter
            // and its display.
            stop_flag = 0;
            s6f11_count = 0;
            txtCount.Text = "0";

            button1.Enabled = false;
            button2.Enabled = true;
            // Stops any earlier loop before choosing a mode, so at most one timer-driven loop
            // runs.
            timer1.Enabled = false;

            // Asynchronous mode with timer_mode 1 uses the timer. Otherwise a single send is made
            // here, and in blocking mode send_s6f11 ends the loop itself.
            if (formMain.fm.get_send_mode() == 0 && timer_mode == 1)
            {
                busy_flag=0;
                // Every 100 ms the tick handler sends only if busy_flag is 0, so each send waits
                // for the previous reply.
                timer1.Interval=100;
                timer1.Enabled = true;
            }
            else
            { 
                // Blocking mode: one S6F11 per click.
                send_s6f11();
            }
        }

        //---------------------------------------------------------------------
        private void send_s6f11()
        {
            // Fixed DATAID, CEID and RPTID values put as U4 items.
            uint dataid = 1100;
            uint ceid = 15794;
            uint rptid = 15792;
            string carrierid;
            byte temp;
            int stat;
            CYVADOR.DSHMSG msg;
            msg = default(CYVADOR.DSHMSG);
            CYVADOR.DSHMSG rmsg;  //rcv data
            rmsg = default(CYVADOR.DSHMSG);

            IntPtr ptr = Marshal.AllocCoTaskMem(1024);

            msg.wbit = 1;
            msg.stream = 6;
            msg.function = 11;
            msg.buffer = ptr;
            msg.length = 1024;
            HSMS.D_InitItemPut(ref msg);

            // Body shape: L3{U4 dataid, U4 ceid, L1{L2{U4 rptid, L8{A16, U1, U1, A8, U1, U1, U1,
            // U1}}}}. Each list count must match the items that follow it.
            stat = HSMS.D_PutItem(ref msg, DataItem.L, IntPtr.Zero, 3);
            // Return codes are ORed rather than checked one by one. A negative return sets the
            // sign bit, so for example 0 | -1 = -1, and any failure makes stat negative.
            // Non-negative returns only ever OR into non-negative values.
            stat |= HSMS.D_PutItem(ref msg, DataItem.U4, ref dataid, 1);
            stat |= HSMS.D_PutItem(ref msg, DataItem.U4, ref ceid, 1);
            stat |= HSMS.D_PutItem(ref msg, DataItem.L, IntPtr.Zero, 1);

            stat |= HSMS.D_PutItem(ref msg, DataItem.L, IntPtr.Zero, 2);
            stat |= HSMS.D_PutItem(ref msg, DataItem.U4, ref rptid, 1);
            // Eight items follow: the two A strings and six U1 bytes.
            stat |= HSMS.D_PutItem(ref msg, DataItem.L, IntPtr.Zero, 8);

            // The string lengths passed below (16 and 8) match these literals exactly.
            carrierid = "2010102722500352";
            stat |= HSMS.D_PutItem(ref msg, DataItem.A, carrierid, 16);

            temp = 2;
            stat |= HSMS.D_PutItem(ref msg, DataItem.U1, ref temp, 1);
            temp = 1;
            stat |= HSMS.D_PutItem(ref msg, DataItem.U1, ref temp, 1);

            carrierid = "CARID_01";
            stat |= HSMS.D_PutItem(ref msg, DataItem.A, carrierid, 8);
            temp = 0;
            stat |= HSMS.D_PutItem(ref msg, DataItem.U1, ref temp, 1);
            stat |= HSMS.D_PutItem(ref msg, DataItem.U1, ref temp, 1);
            stat |= HSMS.D_PutItem(ref msg, DataItem.U1, ref temp, 1);
            stat |= HSMS.D_PutItem(ref msg, DataItem.U1, ref temp, 1);

            // Unlike the other builders, the buffer is freed once at the end of the method on
            // every path.
            if (stat < 0)
            {
                DshLog.log("  !! Message setup error\n");
            }
            else
            {
                if (formMain.fm.get_send_mode() == 0)
                {
                    stat = SendReqSxFy.SendRequest(ref msg, cback_request_s6f11, 611);
                    if (stat < 0)
                    {
                        DshLog.log("  !! SendRequest() error\n");
                    }
                    else
                    {
                        // Shows the count of replies received so far; the count itself is only
                        // bumped when an S6F12 is decoded.
                        txtCount.Text = s6f11_count.ToString();
                    }
                }
                else
                {
                    // Blocking mode resets the buttons before waiting, because the loop does not
                    // continue after this single send.
                    timer1.Enabled = false;
                    button1.Enabled = true;
                    button2.Enabled = false;
                    // The reply is decoded inline. bump_count_and_send still runs through
                    // disp_s6f12 and increments the count, but with timer_mode 1 it sends nothing
                    // further.
                    stat = SendReqSxFy.SendRequest_wait(ref msg, ref rmsg);
                    OutLog("  S6F11 SendRequest_wait() ei=" + stat.ToString() + "\n"); 
                    if (stat == 0)
                    {
                        disp_s6f12(ref rmsg);
                        HSMS_LIB.free_DSHMSG(ref rmsg);
                    }
                }
            }
            Marshal.FreeCoTaskMem(ptr);
        }

        //---------------------------------------------------------------------
        static private int callback_send_request_s6f11(int end_status, ref CYVADOR.DSHMSG rmsg, uint upara)
        {
            // Failed replies are not logged here and leave busy_flag at 1, so later timer ticks
            // send nothing until Stop or Start is pressed.
            if (end_status == 0)
            {
                disp_s6f12(ref rmsg);
            }
            return 0;
        }

        //---------------------------------------------------------------------
        static private void disp_s6f12(ref CYVADOR.DSHMSG rmsg)
        {
            HSMS.D_InitItemGet(ref rmsg);
            int stat = 0;
            int item = 0;
            // S6F12 must be exactly one B byte. A return of 1 continues the loop; anything else
            // stops it.
            stat = HSMS.D_GetItem(ref rmsg, DataItem.B, ref item, 1);
            if (stat == 1)
            {
                formMain.fm.OutLog("    ackc6 = " + item.ToString());
                // Counts the reply and, if no stop was requested, clears busy_flag so the next
                // timer tick may send.
                bump_count_and_send();      //loop
            }
            else
            {
                // Forces the loop to end; the next timer tick disables the timer and re-enables
                // the start button.
                stop_flag = 1;
                formMain.fm.OutLog("   D_GetItem Error\n");
            }
        }

        //---------------------------------------------------------------------
        static private void bump_count_and_send()
        {
            // Incremented even after a stop request, so a reply arriving after Stop is still
            // counted.
            s6f11_count++;
            if (stop_flag == 0)
            {
                // Releases the one-in-flight guard that timer1_Tick sets before each send.
                busy_flag = 0;  
                // With timer_mode 0 the next send is triggered at once through WndProc instead of
                // waiting for a tick.
                if (timer_mode == 0)
                {
                    WinAPI.SendMessage(form_h, WM_btn, 1, 0);
                }
            }
        }

        //---------------------------------------------------------------------
        [System.Security.Permissions.PermissionSet(
            System.Security.Permissions.SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref Message m)
        {
            // Custom message numbers are handled first; every message, custom or not, still
            // reaches base.WndProc.
            switch( m.Msg)
            {
                case WM_btn:
                    send_s6f11();
                    break;
                case WM_s6f11_count:
                    txtCount.Text = s6f11_count.ToString();
                    break;
                default:
                    break;
            }
            // Passing every message on keeps normal window handling intact.
            base.WndProc(ref m);
        }

        //---------------------------------------------------------------------
        private void button2_Click(object sender, EventArgs e)
        {
            // Only requests a stop: a reply already on its way is still counted by
            // bump_count_and_send.
            stop_flag=1;
            timer1.Enabled = false;
            button2.Enabled = false;
            button1.Enabled = true;
        }

        //---------------------------------------------------------------------
        private void timer1_Tick(object sender, EventArgs e)
        {
            // Checked each tick, so a stop set by the Stop button or by a bad reply takes effect
            // within one interval.
            if (stop_flag == 0)
            {
                if (busy_flag == 0)
                {
                    // Set before sending so that ticks firing while the reply is pending skip the
                    // send.
                    busy_flag = 1;
                    send_s6f11();
                }
            }
            else { 
                // Ends the loop started by button1_Click and lets the user start again.
                timer1.Enabled = false;
                button1.Enabled = true;
            }
        }

        // S1F1
        //---------------------------------------------------------------------
        //  S1F1 Are You There Request 
        //---------------------------------------------------------------------
        private void btnS1F1_Click(object sender, EventArgs e)
        {
            CYVADOR.DSHMSG msg;
            msg = default(CYVADOR.DSHMSG);
            CYVADOR.DSHMSG rmsg;
            rmsg = default(CYVADOR.DSHMSG);

            IntPtr ptr = Marshal.AllocCoTaskMem(1024);

            int stat = 0;
            msg.wbit = 1;
            msg.stream = 1;
            msg.function = 1;
            // S1F1 has no body: a zero length and a null buffer mean no D_PutItem calls are
            // needed.
            msg.length = 0;
            msg.buffer = IntPtr.Zero;

            if (formMain.fm.get_send_mode() == 0)
            {
                // Asynchronous send whose reply is decoded by callback_send_request_s1f1; upara is
                // 101.
                stat = SendReqSxFy.SendRequest(ref msg, cback_request_s1f1, 101);
                if (stat < 0)
                {
                    OutLog("  !! S1F1 SendRequest() error\n");
                }
            }
            else
            {
                stat = SendReqSxFy.SendRequest_wait(ref msg, ref rmsg);
                OutLog("  S1F1 SendRequest_wait() ei=" + stat.ToString());
                if (stat == 0)
                {
                    disp_s1f2(ref rmsg);
                    HSMS_LIB.free_DSHMSG(ref rmsg);
                }
            }
        }

        //---------------------------------------------------------------------
        static private int callback_send_request_s1f1(int end_status, ref CYVADOR.DSHMSG rmsg, uint upara)
        {
            DshLog.log("  ! send_request callback() end_status = " + end_status + "\r\n"); // ### デバッグ用 debug
            if (end_status == 0)
            {
                disp_s1f2(ref rmsg);
            }
            return 0;
        }

        //---------------------------------------------------------------------
        static private void disp_s1f2(ref CYVADOR.DSHMSG rmsg)
        {
            OutLog(" APP S" + rmsg.stream.ToString() + "F" + rmsg.function.ToString() + " rcvd");

            // Expects S1F2 as a list of two A items. A list of any other size is logged as a read
            // error, and a zero or negative count as a format error.
            HSMS.D_InitItemGet(ref rmsg);
            int stat=0;
            stat=HSMS.D_GetItem(ref rmsg,DataItem.L, IntPtr.Zero, 0);
            if (stat > 0)
            {
                if (stat == 2)
                {
                    IntPtr ptr = Marshal.AllocCoTaskMem(64);
                    for(;;){
                        // Each string is read into the same 64-byte buffer; the second read
                        // overwrites the first after it has been logged.
                        stat = HSMS.D_GetItem(ref rmsg, DataItem.A, ptr, 64); 
                        if( stat < 0 ){
                            OutLog("S1F2  msg format error");
                            break;
                        }
                        // PtrToStringAnsi reads up to the first zero byte in the buffer.
                        OutLog("   Mdln    = " + Marshal.PtrToStringAnsi(ptr)+"\n");

                        stat = HSMS.D_GetItem(ref rmsg, DataItem.A, ptr, 64);
                        if (stat < 0)
                        {
                            OutLog("S1F2  msg format error");
                            break;
                        }
                        formMain.fm.OutLog("   SoftRev = " + Marshal.PtrToStringAnsi(ptr) + "\n");
                        break;
                    }
                    Marshal.FreeCoTaskMem(ptr);
                }
                else
                {
                    OutLog("   D_GetItem Error\n");
                }
            }else{
                OutLog("   S1F2 msg format error\n");
            }
        }

        // S2F17
        //---------------------------------------------------------------------
        //  S2F17 Date Time request
        //---------------------------------------------------------------------
        private void btnS2F17_Click(object sender, EventArgs e)
        {
            CYVADOR.DSHMSG msg;
            msg = default(CYVADOR.DSHMSG);
            CYVADOR.DSHMSG rmsg;
            rmsg = default(CYVADOR.DSHMSG);

            IntPtr ptr = Marshal.AllocCoTaskMem(1024);

            int stat = 0;

            msg.wbit = 1;
            msg.stream = 2;
            msg.function = 17;
            msg.length = 0;
            msg.buffer = IntPtr.Zero;

            if (formMain.fm.get_send_mode() == 0)
            {
                stat = SendReqSxFy.SendRequest(ref msg, cback_request_s2f17, 217);
                if (stat < 0)
                {
                    OutLog("  !! S2F17 SendRequest() error\n");
                }
            }
            else
            {
                stat = SendReqSxFy.SendRequest_wait(ref msg, ref rmsg);
                OutLog("  S2F17 SendRequest_wait() ei=" + stat.ToString());
                if (stat == 0)
                {
                    disp_s2f18(ref rmsg);
                    HSMS_LIB.free_DSHMSG(ref rmsg);
                }
            }
        }

        //---------------------------------------------------------------------
        static private int callback_send_request_s2f17(int end_status, ref CYVADOR.DSHMSG rmsg, uint upara)
        {
            DshLog.log("  ! send_request callback() end_status = " + end_status + "\r\n"); // ### デバッグ用 debug
            if (end_status == 0)
            {
                disp_s2f18(ref rmsg);
            }
            return 0;
        }

        //---------------------------------------------------------------------
        static private void disp_s2f18(ref CYVADOR.DSHMSG rmsg)
        {
            OutLog(" APP S" + rmsg.stream.ToString() + "F" + rmsg.function.ToString() + " rcvd");

            HSMS.D_InitItemGet(ref rmsg);

            IntPtr ptr = Marshal.AllocCoTaskMem(64);
            // S2F18 is a single A item of up to 64 bytes; a negative return means it was missing
            // or did not fit.
            int stat = HSMS.D_GetItem(ref rmsg, DataItem.A, ptr, 64);
            if (stat < 0){
                OutLog("S2F18  msg format error");
            }else{
                formMain.fm.OutLog("   DateTime = " + Marshal.PtrToStringAnsi(ptr));
            }
            Marshal.FreeCoTaskMem(ptr);

        }

        // S1F13
        //---------------------------------------------------------------------
        //  S1F13 Connection request
        //---------------------------------------------------------------------
        private void btnS1F13_Click(object sender, EventArgs e)
        {
            CYVADOR.DSHMSG msg;
            msg = default(CYVADOR.DSHMSG);
            CYVADOR.DSHMSG rmsg;
            rmsg = default(CYVADOR.DSHMSG);
            IntPtr ptr = Marshal.AllocCoTaskMem(32);

            int stat = 0;

            // With WBIT at 0, S1F13 is sent without expecting a reply, and both send paths check
            // this bit before decoding.
            msg.wbit = WBIT;
            msg.stream = 1;
            msg.function = 13;
            msg.length = 32;
            msg.buffer = ptr;
            for(;;){
                HSMS.D_InitItemPut(ref msg);
                // S1F13 carries an empty list, so its 32-byte buffer only needs room for the list
                // header.
                stat = HSMS.D_PutItem(ref msg, DataItem.L, IntPtr.Zero, 0);
                if( stat<0 ){ OutLog("  !! S1F13 D_PutItem() error\n"); break; }

                if (formMain.fm.get_send_mode() == 0)
                {
                    stat = SendReqSxFy.SendRequest(ref msg, cback_request_s1f13, 113);
                    if (stat < 0)
                    {
                        OutLog("  !! S1F13 SendRequest() error\n");
                    }
                }
                else
                {
                    stat = SendReqSxFy.SendRequest_wait(ref msg, ref rmsg);
                    OutLog("  S1F13 SendRequest_wait() ei=" + stat.ToString());
                    if (stat == 0)
                    {
                        // Without the wait bit no reply was requested, so rmsg is neither decoded
                        // nor freed.
                        if(msg.wbit != 0){
                            disp_s1f14(ref rmsg);
                            HSMS_LIB.free_DSHMSG(ref rmsg);
                        } else {
                            OutLog("  S1F13 send OK");
                        }
                    }
                }
                break;
            }
            Marshal.FreeCoTaskMem(ptr);
        }

        //---------------------------------------------------------------------
        static private int callback_send_request_s1f13(int end_status, ref CYVADOR.DSHMSG rmsg, uint upara)
        {
            DshLog.log("  ! send_request callback() end_status = " + end_status + "\r\n"); // ### デバッグ用 debug
            if (end_status == 0)
            {
                // Reads the static WBIT, which must match the msg.wbit the message was sent with.
                if(WBIT == 1){
                    disp_s1f14(ref rmsg);
                }else{
                    DshLog.log("S1F13 send ok");
                }
            }
            return 0;
        }

        //---------------------------------------------------------------------
        static private void disp_s1f14(ref CYVADOR.DSHMSG rmsg)
        {
            byte temp = 0;
            OutLog(" APP S" + rmsg.stream.ToString() + "F" + rmsg.function.ToString() + " rcvd");

            HSMS.D_InitItemGet(ref rmsg);
            int stat=0;
            // Expected S1F14 shape: L2{B ack, L2{A, A}}. Each step checks its exact count and
            // stops at the first mismatch.
            stat=HSMS.D_GetItem(ref rmsg,DataItem.L, IntPtr.Zero, 0);
            if (stat > 0)
            {
                if (stat == 2)
                {
                    IntPtr ptr = Marshal.AllocCoTaskMem(64);
                    for(;;){
                        // The ack must be exactly one byte; any other count ends parsing before
                        // the inner list.
                        stat = HSMS.D_GetItem(ref rmsg, DataItem.B, ref temp, 1); if (stat != 1) { OutLog("S1F14  msg format error - ack"); break; }
                        OutLog("S1F14 ack = " + temp.ToString() );

                        // The inner list must hold exactly the two strings read next.
                        stat = HSMS.D_GetItem(ref rmsg, DataItem.L, IntPtr.Zero, 0); if (stat != 2) { OutLog("S1F14  msg format error - L2"); break; }

                        stat = HSMS.D_GetItem(ref rmsg, DataItem.A, ptr, 64);
                        if( stat < 0 ){
                            OutLog("S1F14  msg format error");
                            break;
                        }
                        OutLog("   Mdln    = " + Marshal.PtrToStringAnsi(ptr));

                        stat = HSMS.D_GetItem(ref rmsg, DataItem.A, ptr, 64);
                        if (stat < 0)
                        {
                            OutLog("S1F14  msg format error");
                            break;
                        }
                        formMain.fm.OutLog("   SoftRev = " + Marshal.PtrToStringAnsi(ptr));
                        break;
                    }
                    Marshal.FreeCoTaskMem(ptr);
                }
                else
                {
                    OutLog("   D_GetItem Error\n");
                }
            }else{
                OutLog("   S1F14 msg format error\n");
            }
        }

        // S2F31
        //---------------------------------------------------------------------
        //  S2F31 Date Time set request
        //---------------------------------------------------------------------
        private void btnS2F31_Click(object sender, EventArgs e)
        {
            CYVADOR.DSHMSG msg;
            msg = default(CYVADOR.DSHMSG);
            CYVADOR.DSHMSG rmsg;
            rmsg = default(CYVADOR.DSHMSG);
            IntPtr ptr = Marshal.AllocCoTaskMem(32);

            int stat = 0;
            msg.wbit = 1;
            msg.stream = 2;
            msg.function = 31;
            msg.length = 32;
            msg.buffer = ptr;
            DateTime dt = DateTime.Now;
            // This format yields exactly 16 characters (4+2+2+2+2+2+2), matching the length passed
            // to D_PutItem.
            String date_now = dt.ToString("yyyyMMddHHmmssff");
            for(;;){
                HSMS.D_InitItemPut(ref msg);

                // The local time string is the only item of S2F31.
                stat = HSMS.D_PutItem(ref msg, DataItem.A, date_now, 16);
                if( stat<0 ){ OutLog("  !! S2F31 D_PutItem() error\n"); break; }

                if (formMain.fm.get_send_mode() == 0)
                {
                    stat = SendReqSxFy.SendRequest(ref msg, cback_request_s2f31, 231);
                    if (stat < 0)
                    {
                        OutLog("  !! S2F31 SendRequest() error\n");
                    }
                }
                else
                {
                    stat = SendReqSxFy.SendRequest_wait(ref msg, ref rmsg);
                    OutLog("  S2F31 SendRequest_wait() ei=" + stat.ToString());
                    if (stat == 0)
                    {
                        disp_s2f32(ref rmsg);
                        HSMS_LIB.free_DSHMSG(ref rmsg);
                    }
                }
                break;
            }
            Marshal.FreeCoTaskMem(ptr);
        }

        //---------------------------------------------------------------------
        static private int callback_send_request_s2f31(int end_status, ref CYVADOR.DSHMSG rmsg, uint upara)
        {
            DshLog.log("  ! send_request callback() end_status = " + end_status + "\r\n"); // ### デバッグ用 debug
            if (end_status == 0)
            {
                disp_s2f32(ref rmsg);
            }
            return 0;
        }

        //---------------------------------------------------------------------
        static private void disp_s2f32(ref CYVADOR.DSHMSG rmsg)
        {
            byte TIACK = 0;
            OutLog(" APP S" + rmsg.stream.ToString() + "F" + rmsg.function.ToString() + " rcvd");

            HSMS.D_InitItemGet(ref rmsg);
            // S2F32 must be exactly one B byte, read into TIACK.
            int stat=HSMS.D_GetItem(ref rmsg, DataItem.B, ref TIACK, 1);
            if (stat != 1)
            {
                OutLog("S2F32  msg format error - ack");
            }
            else
            {
                OutLog("S2F32 ack = " + TIACK.ToString());
            }
        }

        //---------------------------------------------------------------------
        //  S1F65 Connection Mode Change Request
        //---------------------------------------------------------------------
        private void btnS1F65_Click(object sender, EventArgs e)
        {

            CYVADOR.DSHMSG msg;
            msg = default(CYVADOR.DSHMSG);
            CYVADOR.DSHMSG rmsg;
            rmsg = default(CYVADOR.DSHMSG);
            IntPtr ptr = Marshal.AllocCoTaskMem(32);

            // Single B byte put as the only item of S1F65.
            byte CMODE = 12;
            int stat = 0;
            msg.wbit = 1;
            msg.stream = 1;
            msg.function = 65;
            msg.length = 32;
            msg.buffer = ptr;

            HSMS.D_InitItemPut(ref msg);

            stat = HSMS.D_PutItem(ref msg, DataItem.B, ref CMODE, 1);
            if (stat < 0) { OutLog("  !! S1F65 D_PutItem() error\n"); }

            // Sends even if the put above failed, since that failure is only logged.
            if (formMain.fm.get_send_mode() == 0)
            {
                // Asynchronous send whose reply is decoded by callback_send_request_S1F65; upara
                // is 165.
                stat = SendReqSxFy.SendRequest(ref msg, cback_request_S1F65, 165);
                if (stat < 0)
                {
                    OutLog("  !! S1F65 SendRequest() error\n");
                }
            }
            else
            {
                stat = SendReqSxFy.SendRequest_wait(ref msg, ref rmsg);
                OutLog("  S1F65 SendRequest_wait() ei=" + stat.ToString());

                if (stat == 0)
                {
                    disp_s1f66(ref rmsg);
                    HSMS_LIB.free_DSHMSG(ref rmsg);
                }
            }

            Marshal.FreeCoTaskMem(ptr);
        }

        //---------------------------------------------------------------------
        //  callback S1F65 request and receive S1F66
        //---------------------------------------------------------------------
        static private int callback_send_request_S1F65(int end_status, ref CYVADOR.DSHMSG rmsg, uint upara)
        {
            DshLog.log("  ! send_request callback() end_status = " + end_status + "\r\n"); // ### デバッグ用 debug
            if (end_status == 0)
            {
                disp_s1f66(ref rmsg);
            }
            return 0;
        }

        //---------------------------------------------------------------------
        static private void disp_s1f66(ref CYVADOR.DSHMSG rmsg)
        {
            IntPtr ptr = Marshal.AllocCoTaskMem(128);
            byte[] temp2 = new byte[2];
            string str_temp;

            OutLog(" APP S" + rmsg.stream.ToString() + "F" + rmsg.function.ToString() + " rcvd");

            HSMS.D_InitItemGet(ref rmsg);
            // Expected S1F66 shape: L3{A of 2 characters, B of 1 byte, A of 2 characters}. Each
            // item is checked separately, and reading continues after a mismatch.
            int stat = HSMS.D_GetItem(ref rmsg, DataItem.L, IntPtr.Zero, 0); 
            if( stat != 3 ){
                OutLog("s1f66  msg format error - L");
            }
            // Only an A item of exactly two characters is accepted.
            stat = HSMS.D_GetItem(ref rmsg, DataItem.A, ptr, 128); 
            if( stat != 2 ){ 
                OutLog("s1f66  msg format error - Item-1"); 
            }else{
                str_temp = Marshal.PtrToStringAnsi(ptr);
                // PtrToStringAnsi reads up to a zero byte, so the result is cut to the two
                // characters the item held.
                str_temp = str_temp.Substring(0, 2);
                OutLog("s1f66 Item-1 = "+str_temp);
            }
            // The array holds two bytes but exactly one must be returned; only temp2[0] is logged.
            stat = HSMS.D_GetItem(ref rmsg, DataItem.B, temp2, temp2.Length); 
            if( stat != 1 ){ 
                OutLog("s1f66  msg format error - Item-2"); 
            }else{
                OutLog("s1f66 Item-2 = " + temp2[0].ToString()); 
            }
            stat = HSMS.D_GetItem(ref rmsg, DataItem.A, ptr, 128); 
            if( stat != 2 ){ 
                OutLog("s1f66  msg format error - Item-3"); 
            }else{
                str_temp = Marshal.PtrToStringAnsi(ptr);
                str_temp = str_temp.Substring(0, 2);
                OutLog("s1f66 Item-3 = " + str_temp);
            }

            Marshal.FreeCoTaskMem(ptr);
        }
    }
}
