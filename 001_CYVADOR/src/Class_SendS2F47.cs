/*
 * Sends a request encoded from a TVID_LIST and returns the reply decoded into a TLIMIT_RSP_LIST.
 * The asynchronous overloads share SendS2F47_go, which passes cback_S2F47 and a save block to
 * send_req. callback_S2F47 decodes the reply with DecodeS2F48, hands the list to the stored
 * callback and frees the block. SendS2F47_wait decodes the reply from a response buffer instead.
 * Encoding failure returns -1 before sending.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace CYVADOR
{
    public class class_SendS2F47
    {
        // --------------------------------------------------------
        // send func
        // --------------------------------------------------------
        public int SendS2F47(
            TVID_LIST info,
            IntPtr save_ptr)           // int index[1], IntPtr callback 
        {
            // save_ptr is later read as a TS2F47_save and freed by callback_S2F47, so it must stay
            // allocated until then.
            DSHMSG smsg;
            smsg = new DSHMSG();
            int rc;

            rc = class_S2F47.EncodeS2F47(
                ref smsg,
                info);

            if (rc < 0)
            {
                return -1;
            }

            rc = SendS2F47_go(
                    ref smsg,
                    save_ptr);

            return rc;
        }
        // --------------------------------------------------------
        // SendS2F47 non_block
        // --------------------------------------------------------
        public int SendS2F47(
            TVID_LIST info,
            class_CALLBACK.callback_S2F48 callback,
            UInt32 upara)
        {
            DSHMSG smsg;
            smsg = new DSHMSG();
            class_struct.TS2F47_save ts2f47_save;
            int rc;
            IntPtr tsave_ptr;

            rc = class_S2F47.EncodeS2F47(
                ref smsg,
                info);

            if (rc < 0)
            {
                return -1;
            }

            // With callback_class left unset, replies to requests made here go to callback_app
            // along with upara.
            ts2f47_save = new class_struct.TS2F47_save();

            ts2f47_save.callback_app = callback;

            ts2f47_save.upara = upara;

            // 20190731 MSG free ???œì ë©”ëª¨ë¦??‚¬?©ë˜?? ê²½í—¨ê°€?¬습?ˆë‹¤. ?¬ê¸°??ê°’ì„ ëª…í™•?˜ê²Œ ì£¼ì—ˆ?µë‹ˆ?? callback???‘ì„±?˜ì?? ?Šì„ ê²½ìš°??free_DSHMSG?„요?©니??

            tsave_ptr = PRILAVEL_Malloc.AllocMem(
                            Marshal.SizeOf(ts2f47_save),
                            9321);

            // false is used because the new block has no earlier contents to release.
            Marshal.StructureToPtr(ts2f47_save,
                    tsave_ptr,
                    false);


            rc = SendS2F47_go(
                    ref smsg,
                    tsave_ptr);

            // No callback will free the record after a failed send, so it is freed here.
            if (rc < 0)
            {
                PRILAVEL_Malloc.FreeMemory(tsave_ptr);
            }

            return rc;
        }

        /// <summary>
        /// smsg is freed as soon as send_req returns, on success and failure alike.
        /// </summary>
        public int SendS2F47_go(
            ref DSHMSG smsg,
            IntPtr save_ptr)           // int index[1], IntPtr callback 
        {
            int rc;

            rc = MsgSendReq.send_req(
                    ref smsg,
                    IntPtr.Zero,                 // ref TRSPS rsps,
                    PRILAVEL.SECOND_9,    // int to_sec,
                    cback_S2F47,    // send_rsp_callback callback, 
                    save_ptr);

            HSMS_LIB.free_DSHMSG(ref smsg);

            return rc;
        }

        /// <summary>
        /// Decodes the reply, calls one stored callback, frees the save block and returns 0 on
        /// every path.
        /// </summary>
        static int callback_S2F47(
            ref DSHMSG rsmsg,
            int end_status,
            IntPtr save_ptr)           // int index[1], IntPtr callback 
        {
            int rc;
            // Left empty when the transfer or the decode fails, and passed to the callback that
            // way.
            TLIMIT_RSP_LIST err_info = new TLIMIT_RSP_LIST();
            class_struct.TS2F47_save tsave;

            rc = 0;
            tsave = (class_struct.TS2F47_save)Marshal.PtrToStructure(
                                    save_ptr,
                                    typeof(class_struct.TS2F47_save));

            if (end_status >= 0)
            {
                // A decode failure is reported to the callback as end_status -1.
                rc = class_S2F47.DecodeS2F48(ref rsmsg, ref err_info);

                if (rc < 0)
                {
                    end_status = -1;
                }
            }


            // callback_class is called with save_ptr in place of upara; the pointer is freed only
            // afterwards.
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

            // Freed after the callback returns, so it must not be kept.
            PRILAVEL_Malloc.FreeMemory(save_ptr);

            return 0;
        }

        // ---------------------------
        // wait
        // ---------------------------
        public int SendS2F47_wait(
                TVID_LIST info,
                ref TLIMIT_RSP_LIST erinfo)
        {
            int rc;
            DSHMSG smsg;
            DSHMSG rsmsg;
            if (info == null)
            {
                // The null check exists only on this blocking path.
                return -1;
            }
            rc = 0;

            smsg = new DSHMSG();
            rsmsg = new DSHMSG();

            rc = class_S2F47.EncodeS2F47(
                ref smsg,
                info);

            if (rc < 0)
            {
                return -1;
            }

            IntPtr res_ptr;
            int size;

            // Space for exactly one DSHMSG, which is copied back out after the send.
            size = Marshal.SizeOf(smsg);

            // MSG_TIME_INDEX ì¡°?.. async?? ë©”ì„¸ì§€ ë‚´ë¶€?? ë²„ë‚‘?¥í•˜ë„ë¡ ?˜ì? ?Šìœ¼ë¯€ë¡?ë¯¸ë¦¬ ?¬ê¸°?ë‹¹
            res_ptr = PRILAVEL_Malloc.AllocMem(size, 9605);

            rc = MsgSendReq.send_req(
                        ref smsg,          // ref DSHMSG smsg,
                        res_ptr,                // ref TRSPS rsps,
                        PRILAVEL.SECOND_9,  // int to_sec, 
                        (class_CALLBACK.callback_send_rsp)null,           // send_rsp_callback callback, 
                        IntPtr.Zero);

            // erinfo is written only when send_req succeeds; the result is then DecodeS2F48's
            // return.
            if (rc >= 0)
            {
                rsmsg = (DSHMSG)Marshal.PtrToStructure(res_ptr, typeof(DSHMSG));

                rc = class_S2F47.DecodeS2F48(
                    ref rsmsg,
                    ref erinfo);

                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }

            // Both buffers are released on every path past encoding.
            HSMS_LIB.free_DSHMSG(ref smsg);

            PRILAVEL_Malloc.FreeMemory(res_ptr);

            return rc;
        }




        /// <summary>
        /// One static delegate instance shared by all asynchronous sends of this type.
        /// </summary>
        static class_CALLBACK.callback_send_rsp cback_S2F47 = new class_CALLBACK.callback_send_rsp(callback_S2F47);
    }

}
