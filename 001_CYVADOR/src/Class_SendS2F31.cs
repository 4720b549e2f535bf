/*
 * Sends one request built from a date-time string and delivers the reply in one of three ways.
 * Both asynchronous overloads end in SendS2F31_go, which passes the encoded message to
 * MsgSendReq.send_req together with the static delegate cback_S2F31 and a save block. On the
 * reply, callback_S2F31 reads one binary acknowledge item, calls the application back and frees
 * that save block. SendS2F31_wait passes a response buffer and no callback, then decodes the reply
 * itself. Each path encodes first and returns -1 without sending if encoding fails.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    public class class_SendS2F31
    {
        /// <summary>
        /// save_ptr goes through untouched and is handed to callback_S2F31, which reads it and
        /// frees it with PRILAVEL_Malloc.FreeMemory, so it must stay valid until the callback has
        /// run.
        /// </summary>
        public int SendS2F31(
            string date_time,         // yyyymmddhhmmsscc
            IntPtr save_ptr)           // int index[1], IntPtr callback 
        {
            DSHMSG smsg;
            smsg = new DSHMSG();
            int rc;

            rc = class_S2F31.EncodeS2F31(
                ref smsg,
                date_time);

            if (rc < 0)
            {
                return -1;
            }

            rc = SendS2F31_go(
                    ref smsg,
                    save_ptr);

            return rc;
        }
        // --------------------------------------------------------
        // SendS2F31 non_block
        // --------------------------------------------------------
        public int SendS2F31(
            string date_time,         // yyyymmddhhmmsscc
            class_CALLBACK.callback_S2F32 callback,
            UInt32 upara)
        {
            DSHMSG smsg;
            smsg = new DSHMSG();
            class_struct.TS2F31_save ts2f31_save;
            int rc;
            IntPtr tsave_ptr;

            rc = class_S2F31.EncodeS2F31(
                ref smsg,
                date_time);

            if (rc < 0)
            {
                return -1;
            }

            // The application's callback and upara are packed into a record and copied to
            // unmanaged memory because only an IntPtr travels with the request to callback_S2F31.
            ts2f31_save = new class_struct.TS2F31_save();

            ts2f31_save.callback_app = callback;

            ts2f31_save.upara = upara;

            tsave_ptr = PRILAVEL_Malloc.AllocMem(
                            Marshal.SizeOf(ts2f31_save),
                            9323);

            // false keeps the marshaler from releasing old contents, which the freshly allocated
            // block does not have.
            Marshal.StructureToPtr(ts2f31_save,
                    tsave_ptr,
                    false);


            rc = SendS2F31_go(
                    ref smsg,
                    tsave_ptr);

            // A failed send frees the record here; after a successful one callback_S2F31 frees it,
            // so it is never freed twice.
            if (rc < 0)
            {
                PRILAVEL_Malloc.FreeMemory(tsave_ptr);
            }

            return rc;
        }

        /// <summary>
        /// Shared by both asynchronous overloads. smsg is freed as soon as send_req returns,
        /// whatever rc is, so callers must not reuse it. IntPtr.Zero as the response buffer leaves
        /// the reply to cback_S2F31.
        /// </summary>
        public int SendS2F31_go(
            ref DSHMSG smsg,
            IntPtr save_ptr)           // int index[1], IntPtr callback 
        {
            int rc;

            rc = MsgSendReq.send_req(
                    ref smsg,
                    IntPtr.Zero,                 // ref TRSPS rsps,
                    PRILAVEL.SECOND_9,    // int to_sec,
                    cback_S2F31,    // send_rsp_callback callback, 
                    save_ptr);

            HSMS_LIB.free_DSHMSG(ref smsg);

            return rc;
        }

        /// <summary>
        /// Decodes the acknowledge when end_status is non-negative, reports to the callback held in
        /// the save record, then frees the record; it returns 0 on every path.
        /// </summary>
        static int callback_S2F31(
            ref DSHMSG rsmsg,
            int end_status,
            IntPtr save_ptr)           // int index[1], IntPtr callback 
        {
            int rc;
            int ack_data;
            class_struct.TTYPE_ACK_save tsave;

            rc = 0;
            // ack_data starts at 1, so a transfer with negative end_status reports ack 1, e.g.
            // callback_app(-1, 1, upara).
            ack_data = 1;
            // The block is read with the TTYPE_ACK_save layout, whichever overload built it.
            tsave = (class_struct.TTYPE_ACK_save)Marshal.PtrToStructure(
                                    save_ptr,
                                    typeof(class_struct.TTYPE_ACK_save));

            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);

                // Reads one ICODE_B item as the acknowledge; a failed read turns the outcome into
                // end_status -1.
                rc = HSMS.D_GetItem(
                        ref rsmsg,
                        HSMS.ICODE_B,
                        ref ack_data,
                        1);

                if (rc < 0)
                {
                    end_status = -1;
                }
            }


            // With no callback_class the application callback gets upara back; otherwise
            // callback_class receives save_ptr itself, which is still valid because it is freed
            // only afterwards.
            if (tsave.callback_class == null)
            {
                tsave.callback_app(end_status,     // int end_status,       // == rsmsg==NULL)
                    ack_data,        // int ack,
                    tsave.upara);     // void* upara);	
            }
            else
            {
                tsave.callback_class(end_status,     // int end_status,       // == rsmsg==NULL)
                        ack_data,        // int ack,
                        save_ptr);     // void* upara);	
            }

            // Freed after either callback returns, so callbacks must not keep save_ptr.
            PRILAVEL_Malloc.FreeMemory(save_ptr);

            return 0;
        }

        // ---------------------------
        // wait
        // ---------------------------
        public int SendS2F31_wait(
                string date_time,         // yyyymmddhhmmsscc
                ref int ack)
        {
            int rc;
            DSHMSG smsg;
            DSHMSG rsmsg;
            if (date_time == null)
            {
                return -1;
            }
            rc = 0;

            smsg = new DSHMSG();
            rsmsg = new DSHMSG();

            rc = class_S2F31.EncodeS2F31(
                ref smsg,
                date_time);

            if (rc < 0)
            {
                return -1;
            }

            IntPtr res_ptr;
            int size;

            // One DSHMSG's size, because the reply is copied out of res_ptr as a DSHMSG.
            size = Marshal.SizeOf(smsg);

            // MSG_TIME_INDEX ì¡°?.. async?? ë©”ì„¸ì§€ ë‚´ë¶€?? ë²„ë‚‘?¥í•˜ë„ë¡ ?˜ì? ?Šìœ¼ë¯€ë¡?ë¯¸ë¦¬ ?¬ê¸°?ë‹¹
            res_ptr = PRILAVEL_Malloc.AllocMem(size, 9602);

            // With a response buffer and a null callback, the reply is read from res_ptr as soon
            // as send_req returns rc >= 0.
            rc = MsgSendReq.send_req(
                        ref smsg,          // ref DSHMSG smsg,
                        res_ptr,                // ref TRSPS rsps,
                        PRILAVEL.SECOND_9,  // int to_sec, 
                        (class_CALLBACK.callback_send_rsp)null,           // send_rsp_callback callback, 
                        IntPtr.Zero);

            // Only a successful send has a reply to decode; rc then becomes DecodeS2F32's result,
            // and ack is untouched when the send fails.
            if (rc >= 0)
            {
                rsmsg = (DSHMSG)Marshal.PtrToStructure(res_ptr, typeof(DSHMSG));

                rc = class_S2F31.DecodeS2F32(
                    ref rsmsg,
                    ref ack);

                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }

            // Both the sent message and the response buffer are released on every path past
            // encoding.
            HSMS_LIB.free_DSHMSG(ref smsg);

            PRILAVEL_Malloc.FreeMemory(res_ptr);

            return rc;
        }



        /// <summary>
        /// A single delegate instance reused by every send, kept referenced by the static field for
        /// as long as the type is loaded.
        /// </summary>
        static class_CALLBACK.callback_send_rsp cback_S2F31 = new class_CALLBACK.callback_send_rsp(callback_S2F31);
    }

}
