/*
 * Collects a flag and a list of CEIDs into a TEDER_INFO, and sends a request encoded from a
 * TEDER_INFO, returning a one-item acknowledge. The builder state belongs to each instance, but
 * the send methods encode only the info argument. Asynchronous sends go through SendS2F37_go,
 * whose reply reaches callback_S2F37. That callback reads the acknowledge, notifies the stored
 * callback and frees the save block. SendS2F37_wait waits on a response buffer and decodes with
 * DecodeS2F38.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace CYVADOR
{
    public class class_SendS2F37
    {
        /// <summary>
        /// Created on the first set_ceed or add_ceid and null until then.
        /// </summary>
        TEDER_INFO s2f37_info;


        /// <summary>
        /// No effect before the object exists. Otherwise ceed is set back to true and the id list
        /// emptied, so a later set_ceed(false) is needed to keep it false.
        /// </summary>
        public void clear()
        {
            if (s2f37_info == null)
            {
                return;
            }

            s2f37_info.ceed = true;

            s2f37_info.id_list = new UInt32[0];
            s2f37_info.count = 0;
        }

        

        /// <summary>
        /// Creates the info object if needed, so it may be called before or after add_ceid.
        /// </summary>
        public void set_ceed(
            bool ceed)
        {
            if (s2f37_info == null)
            {
                s2f37_info = new TEDER_INFO();
            }

            s2f37_info.ceed = ceed;
        }

        /// <summary>
        /// Always returns 0. Each call copies the array into one a single element longer, so n
        /// calls cost n resizes.
        /// </summary>
        public int add_ceid(
            UInt32 ceid)
        {
            if (s2f37_info == null)
            {
                s2f37_info = new TEDER_INFO();
            }
            // Array.Resize also covers a null id_list by allocating a new array.
            Array.Resize(ref s2f37_info.id_list, s2f37_info.count + 1);

            s2f37_info.id_list[s2f37_info.count++] = ceid;

            return 0;
        }

        /// <summary>
        /// The callback later frees save_ptr with PRILAVEL_Malloc.FreeMemory, so the caller must
        /// not free it or reuse it afterwards.
        /// </summary>
        public int SendS2F37(
            TEDER_INFO info,
            IntPtr save_ptr)           // int index[1], IntPtr callback 
        {
            DSHMSG smsg;
            smsg = new DSHMSG();
            int rc;

            rc = class_S2F37.EncodeS2F37(
                ref smsg,
                info);

            if (rc < 0)
            {
                return -1;
            }

            rc = SendS2F37_go(
                    ref smsg,
                    save_ptr);

            return rc;
        }
        // --------------------------------------------------------
        // SendS2F37 non_block
        // --------------------------------------------------------
        public int SendS2F37(
            TEDER_INFO info,
            class_CALLBACK.callback_S2F38 callback,
            UInt32 upara)
        {
            DSHMSG smsg;
            smsg = new DSHMSG();
            class_struct.TS2F37_save ts2f37_save;
            int rc;
            IntPtr tsave_ptr;

            rc = class_S2F37.EncodeS2F37(
                ref smsg,
                info);

            if (rc < 0)
            {
                return -1;
            }

            // The callback and upara are packed into a record and passed as an IntPtr, the only
            // value carried to callback_S2F37.
            ts2f37_save = new class_struct.TS2F37_save();

            ts2f37_save.callback_app = callback;

            ts2f37_save.upara = upara;

            tsave_ptr = PRILAVEL_Malloc.AllocMem(
                            Marshal.SizeOf(ts2f37_save),
                            9321);

            Marshal.StructureToPtr(ts2f37_save,
                    tsave_ptr,
                    false);


            rc = SendS2F37_go(
                    ref smsg,
                    tsave_ptr);

            // Freed here only when sending fails; otherwise the callback releases it.
            if (rc < 0)
            {
                PRILAVEL_Malloc.FreeMemory(tsave_ptr);
            }

            return rc;
        }

        /// <summary>
        /// smsg is released as soon as send_req returns, in either outcome.
        /// </summary>
        public int SendS2F37_go(
            ref DSHMSG smsg,
            IntPtr save_ptr)           // int index[1], IntPtr callback 
        {
            int rc;

            rc = MsgSendReq.send_req(
                    ref smsg,
                    IntPtr.Zero,                 // ref TRSPS rsps,
                    PRILAVEL.SECOND_9,    // int to_sec,
                    cback_S2F37,    // send_rsp_callback callback, 
                    save_ptr);

            HSMS_LIB.free_DSHMSG(ref smsg);

            return rc;
        }

        /// <summary>
        /// Maps the reply to one acknowledge code, reports it, frees the save block and returns 0.
        /// </summary>
        static int callback_S2F37(
            ref DSHMSG rsmsg,
            int end_status,
            IntPtr save_ptr)           // int index[1], IntPtr callback 
        {
            int rc;
            int ack_data;
            class_struct.TTYPE_ACK_save tsave;

            rc = 0;
            // Preset to 1 so that a failed exchange still reports a defined acknowledge.
            ack_data = 1;
            tsave = (class_struct.TTYPE_ACK_save)Marshal.PtrToStructure(
                                    save_ptr,
                                    typeof(class_struct.TTYPE_ACK_save));

            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);

                // Only one ICODE_B item is read; if that fails, the callback sees end_status -1.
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


            // Which callback runs is decided by whether callback_class is set in the stored
            // record.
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

            // Released after the callback; callbacks must not hold on to save_ptr.
            PRILAVEL_Malloc.FreeMemory(save_ptr);

            return 0;
        }

        // ---------------------------
        // wait
        // ---------------------------
        public int SendS2F37_wait(
                TEDER_INFO info,
                ref int ack)
        {
            int rc;
            DSHMSG smsg;
            DSHMSG rsmsg;
            // A null info returns -1 here before any encoding or allocation.
            if (info == null)
            {
                return -1;
            }
            rc = 0;

            smsg = new DSHMSG();
            rsmsg = new DSHMSG();

            rc = class_S2F37.EncodeS2F37(
                ref smsg,
                info);

            if (rc < 0)
            {
                return -1;
            }

            IntPtr res_ptr;
            int size;

            // Matches the size of the DSHMSG later marshaled back out of res_ptr.
            size = Marshal.SizeOf(smsg);

            // MSG_TIME_INDEX ì¡°?.. async?? ë©”ì„¸ì§€ ë‚´ë¶€?? ë²„ë‚‘?¥í•˜ë„ë¡ ?˜ì? ?Šìœ¼ë¯€ë¡?ë¯¸ë¦¬ ?¬ê¸°?ë‹¹
            res_ptr = PRILAVEL_Malloc.AllocMem(size, 9605);

            rc = MsgSendReq.send_req(
                        ref smsg,          // ref DSHMSG smsg,
                        res_ptr,                // ref TRSPS rsps,
                        PRILAVEL.SECOND_9,  // int to_sec, 
                        (class_CALLBACK.callback_send_rsp)null,           // send_rsp_callback callback, 
                        IntPtr.Zero);

            // ack is decoded only after a successful send; otherwise rc keeps send_req's negative
            // result.
            if (rc >= 0)
            {
                rsmsg = (DSHMSG)Marshal.PtrToStructure(res_ptr, typeof(DSHMSG));

                rc = class_S2F37.DecodeS2F38(
                    ref rsmsg,
                    ref ack);

                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }

            HSMS_LIB.free_DSHMSG(ref smsg);

            PRILAVEL_Malloc.FreeMemory(res_ptr);

            return rc;
        }




        /// <summary>
        /// The static field holds one delegate used by every asynchronous send of this type.
        /// </summary>
        static class_CALLBACK.callback_send_rsp cback_S2F37 = new class_CALLBACK.callback_send_rsp(callback_S2F37);
    }

}
