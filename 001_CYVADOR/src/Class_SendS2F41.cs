/*
 * Sends a request encoded from a TRCMD_INFO and returns a decoded error record rather than a
 * single acknowledge. The two asynchronous overloads reach send_req through SendS2F41_go, and
 * callback_S2F41 decodes the reply into a TRCMD_ERR_INFO with DecodeS2F42. It then passes that
 * record to the stored callback and frees the save block. SendS2F41_wait decodes the same reply
 * synchronously from a response buffer. Encoding errors return -1 before sending.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace CYVADOR
{
    public class class_SendS2F41
    {
        // --------------------------------------------------------
        // send func
        // --------------------------------------------------------
        public int SendS2F41(
            TRCMD_INFO info,
            IntPtr save_ptr)           // int index[1], IntPtr callback 
        {
            // The caller's save_ptr is later read as a TS2F41_save and freed by callback_S2F41, so
            // it must have that layout and stay allocated until then.
            DSHMSG smsg;
            smsg = new DSHMSG();
            int rc;

            rc = class_S2F41.EncodeS2F41(
                ref smsg,
                info);

            if (rc < 0)
            {
                return -1;
            }

            rc = SendS2F41_go(
                    ref smsg,
                    save_ptr);

            return rc;
        }
        // --------------------------------------------------------
        // SendS2F41 non_block
        // --------------------------------------------------------
        public int SendS2F41(
            TRCMD_INFO info,
            class_CALLBACK.callback_S2F42 callback,
            UInt32 upara)
        {
            DSHMSG smsg;
            smsg = new DSHMSG();
            class_struct.TS2F41_save ts2f41_save;
            int rc;
            IntPtr tsave_ptr;

            rc = class_S2F41.EncodeS2F41(
                ref smsg,
                info);

            if (rc < 0)
            {
                return -1;
            }

            // Only callback_app and upara are set, so callback_class stays null and callback_S2F41
            // takes the callback_app branch for requests made here.
            ts2f41_save = new class_struct.TS2F41_save();

            ts2f41_save.callback_app = callback;

            ts2f41_save.upara = upara;

            // 20190731 MSG free ???œì ë©”ëª¨ë¦??‚¬?©ë˜?? ê²½í—¨ê°€?¬습?ˆë‹¤. ?¬ê¸°??ê°’ì„ ëª…í™•?˜ê²Œ ì£¼ì—ˆ?µë‹ˆ?? callback???‘ì„±?˜ì?? ?Šì„ ê²½ìš°??free_DSHMSG?„요?©니??

            tsave_ptr = PRILAVEL_Malloc.AllocMem(
                            Marshal.SizeOf(ts2f41_save),
                            9321);

            Marshal.StructureToPtr(ts2f41_save,
                    tsave_ptr,
                    false);


            rc = SendS2F41_go(
                    ref smsg,
                    tsave_ptr);

            // A failed send leaves nothing for the callback to free, so the record is freed here.
            if (rc < 0)
            {
                PRILAVEL_Malloc.FreeMemory(tsave_ptr);
            }

            return rc;
        }

        /// <summary>
        /// Frees smsg after send_req regardless of its result; the reply is handled only through
        /// cback_S2F41.
        /// </summary>
        public int SendS2F41_go(
            ref DSHMSG smsg,
            IntPtr save_ptr)           // int index[1], IntPtr callback 
        {
            int rc;

            rc = MsgSendReq.send_req(
                    ref smsg,
                    IntPtr.Zero,                 // ref TRSPS rsps,
                    PRILAVEL.SECOND_9,    // int to_sec,
                    cback_S2F41,    // send_rsp_callback callback, 
                    save_ptr);

            HSMS_LIB.free_DSHMSG(ref smsg);

            return rc;
        }

        /// <summary>
        /// Every path returns 0; failures reach the application only as a negative end_status.
        /// </summary>
        static int callback_S2F41(
            ref DSHMSG rsmsg,
            int end_status,
            IntPtr save_ptr)           // int index[1], IntPtr callback 
        {
            int rc;
            // A fresh record, so a failed transfer or decode hands the callback an empty
            // TRCMD_ERR_INFO.
            TRCMD_ERR_INFO err_info = new TRCMD_ERR_INFO();
            class_struct.TS2F41_save tsave;

            rc = 0;
            // Read back with the same TS2F41_save type that the non-blocking overload wrote.
            tsave = (class_struct.TS2F41_save)Marshal.PtrToStructure(
                                    save_ptr,
                                    typeof(class_struct.TS2F41_save));

            if (end_status >= 0)
            {
                // The whole reply is decoded at once; a decode failure turns end_status into -1.
                rc = class_S2F41.DecodeS2F42(ref rsmsg, ref err_info);

                if (rc < 0)
                {
                    end_status = -1;
                }
            }


            // callback_app gets upara and callback_class gets save_ptr, with the decoded error
            // record either way.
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

            // Freed after the callback returns, so the pointer is not valid later.
            PRILAVEL_Malloc.FreeMemory(save_ptr);

            return 0;
        }

        // ---------------------------
        // wait
        // ---------------------------
        public int SendS2F41_wait(
                TRCMD_INFO info,
                ref TRCMD_ERR_INFO erinfo)
        {
            int rc;
            DSHMSG smsg;
            DSHMSG rsmsg;
            // The only null check on info; the asynchronous overloads pass it straight to
            // EncodeS2F41.
            if (info == null)
            {
                return -1;
            }
            rc = 0;

            // This reads info.list[0] only when the list is not empty, and the string it
            // returns is discarded.
            if (info.count > 0)
            {
                Marshal.PtrToStringAnsi(info.list[0].val_data.value);
            }

            smsg = new DSHMSG();
            rsmsg = new DSHMSG();

            rc = class_S2F41.EncodeS2F41(
                ref smsg,
                info);

            if (rc < 0)
            {
                return -1;
            }

            IntPtr res_ptr;
            int size;

            // The buffer fits one DSHMSG, the form in which the reply is copied back out.
            size = Marshal.SizeOf(smsg);

            // MSG_TIME_INDEX ì¡°?.. async?? ë©”ì„¸ì§€ ë‚´ë¶€?? ë²„ë‚‘?¥í•˜ë„ë¡ ?˜ì? ?Šìœ¼ë¯€ë¡?ë¯¸ë¦¬ ?¬ê¸°?ë‹¹
            res_ptr = PRILAVEL_Malloc.AllocMem(size, 9605);

            rc = MsgSendReq.send_req(
                        ref smsg,          // ref DSHMSG smsg,
                        res_ptr,                // ref TRSPS rsps,
                        PRILAVEL.SECOND_9,  // int to_sec, 
                        (class_CALLBACK.callback_send_rsp)null,           // send_rsp_callback callback, 
                        IntPtr.Zero);

            // erinfo is filled only when the send succeeds; rc is then DecodeS2F42's result.
            if (rc >= 0)
            {
                rsmsg = (DSHMSG)Marshal.PtrToStructure(res_ptr, typeof(DSHMSG));

                rc = class_S2F41.DecodeS2F42(
                    ref rsmsg,
                    ref erinfo);

                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }

            // Both buffers are released on every path that got past encoding.
            HSMS_LIB.free_DSHMSG(ref smsg);

            PRILAVEL_Malloc.FreeMemory(res_ptr);

            return rc;
        }




        /// <summary>
        /// One static delegate shared by all asynchronous sends and kept referenced as long as the
        /// type is loaded.
        /// </summary>
        static class_CALLBACK.callback_send_rsp cback_S2F41 = new class_CALLBACK.callback_send_rsp(callback_S2F41);
    }

}
