/*
 * Sends a request encoded from a TSPOOL_INFO and returns a TSPOOL_ERR_INFO decoded from the reply.
 * The asynchronous overloads both call SendS2F43_go, which registers cback_S2F43 with send_req
 * along with a save block. callback_S2F43 decodes the reply with DecodeS2F44, passes the result to
 * the stored callback and frees the block. SendS2F43_wait decodes the same reply directly from a
 * response buffer.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace CYVADOR
{
    public class class_SendS2F43
    {
        // --------------------------------------------------------
        // send func
        // --------------------------------------------------------
        public int SendS2F43(
            TSPOOL_INFO info,
            IntPtr save_ptr)           // int index[1], IntPtr callback 
        {
            // save_ptr is read as a TS2F43_save by callback_S2F43 and freed there, so it must
            // outlive the request.
            DSHMSG smsg;
            smsg = new DSHMSG();
            int rc;

            rc = class_S2F43.EncodeS2F43(
                ref smsg,
                info);

            if (rc < 0)
            {
                return -1;
            }

            rc = SendS2F43_go(
                    ref smsg,
                    save_ptr);

            return rc;
        }
        // --------------------------------------------------------
        // SendS2F43 non_block
        // --------------------------------------------------------
        public int SendS2F43(
            TSPOOL_INFO info,
            class_CALLBACK.callback_S2F44 callback,
            UInt32 upara)
        {
            DSHMSG smsg;
            smsg = new DSHMSG();
            class_struct.TS2F43_save ts2f43_save;
            int rc;
            IntPtr tsave_ptr;

            rc = class_S2F43.EncodeS2F43(
                ref smsg,
                info);

            if (rc < 0)
            {
                return -1;
            }

            // callback_class is left unset here, so the callback later calls callback_app with
            // upara.
            ts2f43_save = new class_struct.TS2F43_save();

            ts2f43_save.callback_app = callback;

            ts2f43_save.upara = upara;

            // 20190731 MSG free ???œì ë©”ëª¨ë¦??‚¬?©ë˜?? ê²½í—¨ê°€?¬습?ˆë‹¤. ?¬ê¸°??ê°’ì„ ëª…í™•?˜ê²Œ ì£¼ì—ˆ?µë‹ˆ?? callback???‘ì„±?˜ì?? ?Šì„ ê²½ìš°??free_DSHMSG?„요?©니??

            tsave_ptr = PRILAVEL_Malloc.AllocMem(
                            Marshal.SizeOf(ts2f43_save),
                            9321);

            // false skips releasing old contents, which the freshly allocated block does not have.
            Marshal.StructureToPtr(ts2f43_save,
                    tsave_ptr,
                    false);


            rc = SendS2F43_go(
                    ref smsg,
                    tsave_ptr);

            // On failure no callback will free the record, so it is freed here.
            if (rc < 0)
            {
                PRILAVEL_Malloc.FreeMemory(tsave_ptr);
            }

            return rc;
        }

        /// <summary>
        /// smsg is consumed by this call and freed whether or not send_req succeeded.
        /// </summary>
        public int SendS2F43_go(
            ref DSHMSG smsg,
            IntPtr save_ptr)           // int index[1], IntPtr callback 
        {
            int rc;

            rc = MsgSendReq.send_req(
                    ref smsg,
                    IntPtr.Zero,                 // ref TRSPS rsps,
                    PRILAVEL.SECOND_9,    // int to_sec,
                    cback_S2F43,    // send_rsp_callback callback, 
                    save_ptr);

            HSMS_LIB.free_DSHMSG(ref smsg);

            return rc;
        }

        /// <summary>
        /// Decodes, reports, frees the save block and returns 0, in that order, on every path.
        /// </summary>
        static int callback_S2F43(
            ref DSHMSG rsmsg,
            int end_status,
            IntPtr save_ptr)           // int index[1], IntPtr callback 
        {
            int rc;
            // Starts empty, which is what the callback sees if the transfer or the decode fails.
            TSPOOL_ERR_INFO err_info = new TSPOOL_ERR_INFO();
            class_struct.TS2F43_save tsave;

            rc = 0;
            tsave = (class_struct.TS2F43_save)Marshal.PtrToStructure(
                                    save_ptr,
                                    typeof(class_struct.TS2F43_save));

            if (end_status >= 0)
            {
                // A negative decode result is reported to the application as end_status -1.
                rc = class_S2F43.DecodeS2F44(ref rsmsg, ref err_info);

                if (rc < 0)
                {
                    end_status = -1;
                }
            }


            // Either callback receives the decoded record; only callback_class also receives the
            // raw save pointer.
            if (tsave.callback_class == null)
            {
                tsave.callback_app(end_status,     // int end_status,       // == rsmsg==NULL)
                    err_info,
                    tsave.upara);     // void* upara);	
            }
            else
            {
                tsave.callback_class(end_status,     // int end_status,       // == rsmsg==NULL)
                        err_info,
                        save_ptr);     // void* upara);	
            }

            // Freed only after the callback has finished with it.
            PRILAVEL_Malloc.FreeMemory(save_ptr);

            return 0;
        }

        // ---------------------------
        // wait
        // ---------------------------
        public int SendS2F43_wait(
                TSPOOL_INFO info,
                ref TSPOOL_ERR_INFO erinfo)
        {
            int rc;
            DSHMSG smsg;
            DSHMSG rsmsg;
            // A null info returns -1 here; the asynchronous overloads do not check it.
            if (info == null)
            {
                return -1;
            }
            rc = 0;

            smsg = new DSHMSG();
            rsmsg = new DSHMSG();

            rc = class_S2F43.EncodeS2F43(
                ref smsg,
                info);

            if (rc < 0)
            {
                return -1;
            }

            IntPtr res_ptr;
            int size;

            // One DSHMSG's worth of space, matching how the reply is read back.
            size = Marshal.SizeOf(smsg);

            // MSG_TIME_INDEX ì¡°?.. async?? ë©”ì„¸ì§€ ë‚´ë¶€?? ë²„ë‚‘?¥í•˜ë„ë¡ ?˜ì? ?Šìœ¼ë¯€ë¡?ë¯¸ë¦¬ ?¬ê¸°?ë‹¹
            res_ptr = PRILAVEL_Malloc.AllocMem(size, 9605);

            rc = MsgSendReq.send_req(
                        ref smsg,          // ref DSHMSG smsg,
                        res_ptr,                // ref TRSPS rsps,
                        PRILAVEL.SECOND_9,  // int to_sec, 
                        (class_CALLBACK.callback_send_rsp)null,           // send_rsp_callback callback, 
                        IntPtr.Zero);

            // erinfo is filled only on a successful send, and DecodeS2F44's result becomes the
            // return code.
            if (rc >= 0)
            {
                rsmsg = (DSHMSG)Marshal.PtrToStructure(res_ptr, typeof(DSHMSG));

                rc = class_S2F43.DecodeS2F44(
                    ref rsmsg,
                    ref erinfo);

                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }

            // The sent message and the response buffer are freed on both outcomes.
            HSMS_LIB.free_DSHMSG(ref smsg);

            PRILAVEL_Malloc.FreeMemory(res_ptr);

            return rc;
        }




        /// <summary>
        /// A single delegate instance reused by every asynchronous send in this class.
        /// </summary>
        static class_CALLBACK.callback_send_rsp cback_S2F43 = new class_CALLBACK.callback_send_rsp(callback_S2F43);
    }

}
