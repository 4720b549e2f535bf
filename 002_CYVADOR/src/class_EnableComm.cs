/*
 * Brings GEM communication up and down. Enable or class_EnableCommunication stores a callback and
 * a user value, sets enable_busy and starts EnableThread. When the HSMS state is 0, that thread
 * sends S1F13 and waits for callback_enable to decode the S1F14 ack; an ack of 0 sets the engine
 * to communicating and calls the stored callback, and the loop then ends. Disable and
 * DisableCommunication first cancel a running enable and wait for it to finish, then set the
 * disabled state and call their callback on the caller's thread. All state lives in static fields.
 */
using System ;

namespace CYVADOR
{
    public class class_EnableComm
    {
        /// <summary>
        /// Callback and user value stored by Enable (the style-0 path); callback_enable reads them
        /// when the reply arrives.
        /// </summary>
        public static class_CALLBACK.CallbackDefault callback_x = null;
        public static class_CALLBACK.callback_enable dshcallback_x = null;
        public static uint upara_x;


        /// <summary>
        /// Chooses which stored delegate gets called: 0 means callback_x from Enable, 1 means
        /// dshcallback_x from class_EnableCommunication.
        /// </summary>
        static int callback_style_x = 0;

        /// <summary>
        /// Set to 1 from the start of an enable until EnableThread finishes; while it is set,
        /// Enable returns -1 and CancelEnable keeps waiting.
        /// </summary>
        static int enable_busy = 0;
        /// <summary>
        /// callback_enable sets rsp_flag after handling a reply, and a nonzero stop_flag asks
        /// EnableThread to end.
        /// </summary>
        static int rsp_flag = 0, 
                   stop_flag = 0, 
                   active_flag = 0;
        static System.Threading.Thread thread_enable = null;
        /// <summary>
        /// A single delegate instance, created once and passed to every S1F13 request.
        /// </summary>
        static class_CALLBACK.callback_send_rsp cback_S1F14 = new class_CALLBACK.callback_send_rsp(callback_enable);

        /// <summary>
        /// This is API is to start the OFF-LINE equipment.
        /// </summary>
        /// <param name="callback"> [i] callback function </param>
        /// <param name="upara"> [i] user para </param>
        /// <returns></returns>
        public static int Enable(class_CALLBACK.CallbackDefault callback, uint upara)
        {
            // Returns -1 while an enable is running and 1 when already communicating, with no
            // callback in either case; otherwise returns 0 and any callback comes later from
            // callback_enable.
            if (enable_busy != 0) return -1;

            int comm_state = EngAPI.get_GEM_comm_state();
            if (comm_state == class_const.ST_COMMUNICATING)
            {
                return 1;
            }

            callback_style_x = 0;
            callback_x = callback;
            upara_x = upara;
            enable_busy = 1;
            // The thread starts only after the callback fields and enable_busy are set, so it and
            // callback_enable see them.
            start_enable_thread();
            return 0;
        }

        public static int class_EnableCommunication(class_CALLBACK.callback_enable callback, uint upara)
        {
            int comm_state = EngAPI.get_GEM_comm_state();
            if (comm_state == class_const.ST_COMMUNICATING)
            {
                return 1;
            }

            callback_style_x = 1;
            dshcallback_x = callback;
            upara_x = upara;
            enable_busy = 1;
            start_enable_thread();
            return 0;
        }

        public static int get_enable_busy_flag()
        {
            return enable_busy;
        }

  
        public static void start_enable_thread()
        {
            // Cleared before the thread starts, so an old stop request cannot end the new thread
            // at once.
            stop_flag = 0;
            thread_enable = new System.Threading.Thread(new System.Threading.ThreadStart(EnableThread));
            thread_enable.Start();
        }

        public static void stop_enable_thread()
        {
            // The request is ignored when no enable is running.
            if (enable_busy != 0) stop_flag = 1;
        }

        public static int get_active_flag()
        {
            return active_flag;
        }

        static void EnableThread()
        {
            int cmd_ret = 0;
            int i = 0;

            EngAPI.OutLog(" <thread>  GEM communication thread start");

            // Keeps going until the state is communicating, a stop is requested, or enable_busy
            // clears.
            while (stop_flag == 0 && enable_busy == 1)
            {
                int comm_state = EngAPI.get_GEM_comm_state();
                if (comm_state == class_const.ST_COMMUNICATING)
                {
                    break;
                }
                // While the HSMS state is nonzero, it polls every 50 ms and sends nothing.
                if (EngAPI.get_HSMS_state() != 0)
                {
                    System.Threading.Thread.Sleep(50);
                    continue;
                }

                DSHMSG smsg = new DSHMSG();
                class_S1F13.EncodeS1F13(ref smsg);

                // Cleared before sending, so only a reply to this attempt ends the wait below.
                rsp_flag = 0;
                MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S1F14, (IntPtr)0x1234);
                HSMS_LIB.free_DSHMSG(ref smsg);

                // Waits up to 4500 × 10 ms = 45 s for a reply. After a timeout, or a reply with a
                // nonzero ack, the outer loop sends S1F13 again.
                for (i = 0; i < 4500; i++)
                {
                    if (rsp_flag == 1)
                    {
                        cmd_ret = 0;
                        break;
                    }
                    if (stop_flag != 0)
                    {
                        cmd_ret = -1;
                        break;
                    }
                    System.Threading.Thread.Sleep(10);
                }
            }
            // A stop that lands during the HSMS wait still gives -1.
            if (stop_flag != 0) cmd_ret = -1;
            enable_busy = 0;
            stop_flag = 0;

            // Only the dshcallback_x style is notified here, and only on failure; success and the
            // Enable style are notified from callback_enable.
            if (callback_style_x == 1 && cmd_ret != 0 && dshcallback_x != null)
            {
                dshcallback_x(cmd_ret, upara_x);
            }


            EngAPI.OutLog(" <thread>  GEM communication thread end");
        }

        /// <summary>
        /// Reads a two-item list and then one binary ack; ack stays 0 unless the item is read. If
        /// the enable was cancelled, only the Enable style is told, with -1, and rsp_flag is left
        /// alone. An ack of 0 sets communicating and calls the stored callback with 0; any other
        /// ack calls nothing, and the thread retries.
        /// </summary>
        static int callback_enable(ref DSHMSG smsg, int end_status, IntPtr upara)
        {
            int ret;
            int ack = 0;
            ret = 0;

            if (end_status == 0)
            {
                while (true)
                {
                    HSMS.D_InitItemGet(ref smsg);
                    ret = HSMS.D_GetITEM_LX(ref smsg, 2);
                    if (ret < 0) break;

                    ret = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref ack, 1);
                    break;
                }

                HSMS_LIB.free_DSHMSG(ref smsg);
                if (enable_busy == 0)
                {
                    /*--- comm is disabled. wait callback ---*/
                    if (callback_style_x == 0) callback_x(-1, upara_x);
                    return 0;
                }
                if (ret >= 0 && ack == 0)
                {
                    /*--- set enable ---*/
                    EngAPI.set_engine_comm_state(class_const.ST_COMMUNICATING);

                    if (callback_style_x == 0)
                    {
                        callback_x(0, upara_x);
                    }
                    else
                    {
                        dshcallback_x(0, upara_x);
                    }

                }

            }
            HSMS_LIB.free_DSHMSG(ref smsg);

            // Set on every path that gets here, failed decodes included, so the thread stops
            // waiting and loops.
            rsp_flag = 1;
            return 0;
        }


        /// <summary>
        /// Blocks the caller, polling every 3 ms, until EnableThread clears enable_busy; the thread
        /// checks stop_flag every 10 ms while waiting for a reply and every 50 ms while HSMS is not
        /// ready.
        /// </summary>
        public static void CancelEnable()
        {
            stop_enable_thread();

            while (enable_busy == 1)
            {
                System.Threading.Thread.Sleep(3);
            }
        }


        public static class_CALLBACK.CallbackDefault callback_y = null;
        public static class_CALLBACK.callback_disable dshcallback_y = null;
        public static uint upara_y;
        /// <summary>
        /// Calls the callback with 0 before returning.
        /// </summary>
        public static void Disable(class_CALLBACK.CallbackDefault callback, uint upara)
        {
            callback_y = callback;
            upara_y = upara;
            callback_style_y = 0;

            // If an enable is still running, it is cancelled first; the disable is then finished
            // on the caller's thread.
            if (enable_busy == 1)
            {
                CancelEnable();
            }
            /*--- set disable ---*/
            EngAPI.set_engine_comm_state(class_const.ST_COMM_DISABLED);
            callback_y(0, upara_y);

        }

        /// <summary>
        /// Same steps as Disable, but reports through a callback_disable delegate.
        /// </summary>
        public static void DisableCommunication(class_CALLBACK.callback_disable callback, uint upara)
        {
            dshcallback_y = callback;
            upara_y = upara;
            callback_style_y = 1;

            if (enable_busy == 1)
            {
                CancelEnable();
            }
            /*--- set disable ---*/
            EngAPI.set_engine_comm_state(class_const.ST_COMM_DISABLED);
            dshcallback_y(0, upara_y);

        }



        /// <summary>
        /// Chooses between callback_y (0) and dshcallback_y (1) in DisableThread.
        /// </summary>
        static int callback_style_y = 0;
        static int disable_stop_flag = 0;
        static int active_flag2 = 0;
        static System.Threading.Thread thread_disable = null;

        public static void start_disable_thread()
        {
            // Does nothing when no enable is running.
            if (enable_busy == 0) return;

            disable_stop_flag = 0;
            thread_disable = new System.Threading.Thread(new System.Threading.ThreadStart(DisableThread));

            EngAPI.OutLog(" <thread>  stop_disable_thread() start");
            thread_disable.Start();
        }

        public static void stop_disable_thread()
        {
            disable_stop_flag = 1;
        }

        public static int get_active_flag2()
        {
            return active_flag2;
        }

        /// <summary>
        /// Never asks the enable to stop: it polls every 5 ms until the enable ends by itself or
        /// stop_disable_thread is called, then sets the disabled state and reports 0 through the
        /// stored style.
        /// </summary>
        static void DisableThread()
        {
            
            // Reads as 1 through get_active_flag2 while this thread runs.
            active_flag2 = 1;

            while (disable_stop_flag == 0)
            {
                if (enable_busy == 0)
                {
                    break;
                }
                System.Threading.Thread.Sleep(5);
            }

            disable_stop_flag = 0;

            /*--- set disable ---*/
            EngAPI.set_engine_comm_state(class_const.ST_COMM_DISABLED);
            if (callback_style_y == 0)
            {
                callback_y(0, upara_y);
            }
            else
            {
                dshcallback_y(0, upara_y);
            }

            active_flag2 = 0;
        }
    }
}
