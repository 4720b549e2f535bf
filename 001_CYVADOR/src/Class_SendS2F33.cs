/*
 * Sends a request encoded from a TRP_LIST and hands back a one-item acknowledge. The raw-pointer
 * and callback overloads both funnel into SendS2F33_go, which gives send_req the static delegate
 * cback_S2F33 and a save block. callback_S2F33 then extracts the acknowledge, calls the stored
 * callback and frees the block with DSH_Malloc. SendS2F33_wait supplies a response buffer instead
 * and decodes the reply with DecodeS2F34. Encoding failure returns -1 before anything is sent or
 * allocated.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    public class class_SendS2F33
    {
        /// <summary>
        /// The caller's save_ptr ends up freed by callback_S2F33 through DSH_Malloc.FreeMemory, so
        /// it must stay valid until then.
        /// </summary>
        public int SendS2F33(
            TRP_LIST info,
            IntPtr save_ptr)           // int index[1], IntPtr callback 
        {
            DSHMSG smsg;
            smsg = new DSHMSG();
            int rc;

            rc = class_S2F33.EncodeS2F33(
                ref smsg,
                info);

            if (rc < 0)
            {
                return -1;
            }

            rc = SendS2F33_go(
                    ref smsg,
                    save_ptr);

            return rc;
        }
        // --------------------------------------------------------
        // SendS2F33 non_block
        // --------------------------------------------------------
        public int SendS2F33(
            TRP_LIST info,
            class_CALLBACK.callback_ack callback,
            UInt32 upara)
        {
            DSHMSG smsg;
            smsg = new DSHMSG();
            class_struct.TS2F33_save ts2f33_save;
            int rc;
            IntPtr tsave_ptr;

            rc = class_S2F33.EncodeS2F33(
                ref smsg,
                info);

            if (rc < 0)
            {
                return -1;
            }

            // Only the application callback and upara are filled in; the record reaches
            // callback_S2F33 as the IntPtr that send_req carries.
            ts2f33_save = new class_struct.TS2F33_save();

            ts2f33_save.callback_app = callback;

            ts2f33_save.upara = upara;

            tsave_ptr = DSH_Malloc.AllocMem(
                            Marshal.SizeOf(ts2f33_save),
                            9321);

            // The block is new, so there are no old contents to release, hence false.
            Marshal.StructureToPtr(ts2f33_save,
                    tsave_ptr,
                    false);


            rc = SendS2F33_go(
                    ref smsg,
                    tsave_ptr);

            // The record is freed here when sending fails; otherwise callback_S2F33 owns it.
            if (rc < 0)
            {
                DSH_Malloc.FreeMemory(tsave_ptr);
            }

            return rc;
        }

        /// <summary>
        /// smsg is freed right after send_req in both outcomes, so it is single-use.
        /// </summary>
        public int SendS2F33_go(
            ref DSHMSG smsg,
            IntPtr save_ptr)           // int index[1], IntPtr callback 
        {
            int rc;

            rc = MsgSendReq.send_req(
                    ref smsg,
                    IntPtr.Zero,                 // ref TRSPS rsps,
                    PRILAVEL.SECOND_9,    // int to_sec,
                    cback_S2F33,    // send_rsp_callback callback, 
                    save_ptr);

            HSMS_LIB.free_DSHMSG(ref smsg);

            return rc;
        }

        /// <summary>
        /// Returns 0 in every case; the outcome goes to the application only through the stored
        /// callback.
        /// </summary>
        static int callback_S2F33(
            ref DSHMSG rsmsg,
            int end_status,
            IntPtr save_ptr)           // int index[1], IntPtr callback 
        {
            int rc;
            int ack_data;
            class_struct.TTYPE_ACK_save tsave;

            rc = 0;
            // Starts at 1 so that a failed transfer still reports a defined acknowledge of 1.
            ack_data = 1;
            tsave = (class_struct.TTYPE_ACK_save)Marshal.PtrToStructure(
                                    save_ptr,
                                    typeof(class_struct.TTYPE_ACK_save));

            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);

                // One ICODE_B item is read into ack_data; if the read fails, end_status is forced
                // to -1 even though the transfer succeeded.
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


            // callback_class, when set, is given the save pointer rather than upara.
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

            // Released only after the callback returns; nothing may use save_ptr later.
            DSH_Malloc.FreeMemory(save_ptr);

            return 0;
        }

        // ---------------------------
        // wait
        // ---------------------------
        public int SendS2F33_wait(
                TRP_LIST info,
                ref int ack)
        {
            int rc;
            DSHMSG smsg;
            DSHMSG rsmsg;
            // A null list is rejected here; the asynchronous overloads leave null handling to
            // EncodeS2F33.
            if (info == null)
            {
                return -1;
            }
            rc = 0;

            smsg = new DSHMSG();
            rsmsg = new DSHMSG();

            rc = class_S2F33.EncodeS2F33(
                ref smsg,
                info);

            if (rc < 0)
            {
                return -1;
            }

            IntPtr res_ptr;
            int size;

            // The buffer holds exactly one DSHMSG, the type later read back from it.
            size = Marshal.SizeOf(smsg);

            // MSG_TIME_INDEX ì¡°?.. async?? ë©”ì„¸ì§€ ë‚´ë¶€?? ë²„ë‚‘?¥í•˜ë„ë¡ ?˜ì? ?Šìœ¼ë¯€ë¡?ë¯¸ë¦¬ ?¬ê¸°?ë‹¹
            res_ptr = DSH_Malloc.AllocMem(size, 9604);

            // Passing null as the callback means the reply lands in res_ptr instead of going
            // through cback_S2F33.
            rc = MsgSendReq.send_req(
                        ref smsg,          // ref DSHMSG smsg,
                        res_ptr,                // ref TRSPS rsps,
                        PRILAVEL.SECOND_9,  // int to_sec, 
                        null,           // send_rsp_callback callback, 
                        IntPtr.Zero);

            // On success the result is DecodeS2F34's return code; on failure it is send_req's, and
            // ack is left as it was.
            if (rc >= 0)
            {
                rsmsg = (DSHMSG)Marshal.PtrToStructure(res_ptr, typeof(DSHMSG));

                rc = class_S2F33.DecodeS2F34(
                    ref rsmsg,
                    ref ack);

                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }

            // Freed whether or not the send succeeded.
            HSMS_LIB.free_DSHMSG(ref smsg);

            DSH_Malloc.FreeMemory(res_ptr);

            return rc;
        }




        /// <summary>
        /// The static field keeps this one delegate referenced and shared by all instances.
        /// </summary>
        static class_CALLBACK.callback_send_rsp cback_S2F33 = new class_CALLBACK.callback_send_rsp(callback_S2F33);
    }

}
