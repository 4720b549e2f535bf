/*
 * Builds a list of CEIDs, each with RPIDs attached, and sends a request encoded from a TCE_LIST,
 * receiving a one-item acknowledge. The builder methods work on one static list shared by every
 * instance, but the send methods encode only the TCE_LIST passed to them. Both asynchronous
 * overloads go through SendS2F35_go, whose reply lands in callback_S2F35. That callback reads the
 * acknowledge, notifies the stored callback and frees the save block. SendS2F35_wait blocks on a
 * response buffer and decodes with DecodeS2F36.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace CYVADOR
{
    public class class_SendS2F35
    {
        /// <summary>
        /// Static, so clear, add_ceid and add_rpid on any instance act on the same list; it stays
        /// null until the first add_ceid.
        /// </summary>
        static TCE_LIST tce_list;

        /// <summary>
        /// Does nothing before the first add_ceid. Otherwise it clears each link and sets count to
        /// 0 without shrinking the array.
        /// </summary>
        public void clear()
        {
            if (tce_list == null)
            {
                return;
            }

            // Only the first count entries are cleared; slots past count are left alone.
            for(int i = 0; i < tce_list.count; i++)
            {
                tce_list.ce_list[i].clear();
            }

            tce_list.count = 0;
        }

        /// <summary>
        /// Each call grows the array to exactly count + 1. After three adds and a clear, the next
        /// add resizes it to length 1 and writes index 0.
        /// </summary>
        public void add_ceid(
            UInt32 ceid)
        {
            if (tce_list == null)
            {
                tce_list = new TCE_LIST();
            };

            // Array.Resize allocates a new array when ce_list is null, so the first add needs no
            // separate allocation.
            Array.Resize(ref tce_list.ce_list, tce_list.count + 1);

            tce_list.ce_list[tce_list.count++] = new TCE_LINK(ceid);
        }

        /// <summary>
        /// index picks a CEID by its position among the add_ceid calls: after two adds, 0 and 1 are
        /// valid. Any other index, or no list yet, returns -1.
        /// </summary>
        public int add_rpid(
            int index,
            UInt32 rpid)
        {

            if (tce_list == null)
            {
                return -1;
            }

            if (index < 0 || index >= tce_list.count)
            {
                return -1;
            }

            tce_list.ce_list[index].add_rpid(rpid);

            return 0;
        }

        /// <summary>
        /// save_ptr is read by callback_S2F35 and freed there with PRILAVEL_Malloc.FreeMemory after
        /// the reply is handled.
        /// </summary>
        public int SendS2F35(
            TCE_LIST info,
            IntPtr save_ptr)           // int index[1], IntPtr callback 
        {
            DSHMSG smsg;
            smsg = new DSHMSG();
            int rc;

            rc = class_S2F35.EncodeS2F35(
                ref smsg,
                info);

            if (rc < 0)
            {
                return -1;
            }

            rc = SendS2F35_go(
                    ref smsg,
                    save_ptr);

            return rc;
        }
        // --------------------------------------------------------
        // SendS2F35 non_block
        // --------------------------------------------------------
        public int SendS2F35(
            TCE_LIST info,
            class_CALLBACK.callback_ack callback,
            UInt32 upara)
        {
            DSHMSG smsg;
            smsg = new DSHMSG();
            class_struct.TS2F35_save ts2f35_save;
            int rc;
            IntPtr tsave_ptr;

            rc = class_S2F35.EncodeS2F35(
                ref smsg,
                info);

            if (rc < 0)
            {
                return -1;
            }

            // Records the callback and upara so that callback_S2F35 can find them from the IntPtr
            // that travels with the request.
            ts2f35_save = new class_struct.TS2F35_save();

            ts2f35_save.callback_app = callback;

            ts2f35_save.upara = upara;

            tsave_ptr = PRILAVEL_Malloc.AllocMem(
                            Marshal.SizeOf(ts2f35_save),
                            9321);

            Marshal.StructureToPtr(ts2f35_save,
                    tsave_ptr,
                    false);


            rc = SendS2F35_go(
                    ref smsg,
                    tsave_ptr);

            // The record is freed here only when sending fails; on success callback_S2F35 frees
            // it.
            if (rc < 0)
            {
                PRILAVEL_Malloc.FreeMemory(tsave_ptr);
            }

            return rc;
        }

        /// <summary>
        /// The message is released straight after send_req, whether or not the send succeeded.
        /// </summary>
        public int SendS2F35_go(
            ref DSHMSG smsg,
            IntPtr save_ptr)           // int index[1], IntPtr callback 
        {
            int rc;

            rc = MsgSendReq.send_req(
                    ref smsg,
                    IntPtr.Zero,                 // ref TRSPS rsps,
                    PRILAVEL.SECOND_9,    // int to_sec,
                    cback_S2F35,    // send_rsp_callback callback, 
                    save_ptr);

            HSMS_LIB.free_DSHMSG(ref smsg);

            return rc;
        }

        /// <summary>
        /// Whatever the outcome, it calls exactly one stored callback, frees the save block and
        /// returns 0.
        /// </summary>
        static int callback_S2F35(
            ref DSHMSG rsmsg,
            int end_status,
            IntPtr save_ptr)           // int index[1], IntPtr callback 
        {
            int rc;
            int ack_data;
            class_struct.TTYPE_ACK_save tsave;

            rc = 0;
            // ack_data defaults to 1, so a negative end_status is reported with ack 1.
            ack_data = 1;
            tsave = (class_struct.TTYPE_ACK_save)Marshal.PtrToStructure(
                                    save_ptr,
                                    typeof(class_struct.TTYPE_ACK_save));

            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);

                // A failed read of the single ICODE_B item marks the whole exchange as failed with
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


            // callback_class gets save_ptr and callback_app gets upara; save_ptr is still
            // allocated during either call.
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

            // The block is freed last, after the callback has returned.
            PRILAVEL_Malloc.FreeMemory(save_ptr);

            return 0;
        }

        // ---------------------------
        // wait
        // ---------------------------
        public int SendS2F35_wait(
                TCE_LIST info,
                ref int ack)
        {
            int rc;
            DSHMSG smsg;
            DSHMSG rsmsg;
            // Unlike the asynchronous overloads, this one checks for a null list before encoding.
            if (info == null)
            {
                return -1;
            }
            rc = 0;

            smsg = new DSHMSG();
            rsmsg = new DSHMSG();

            rc = class_S2F35.EncodeS2F35(
                ref smsg,
                info);

            if (rc < 0)
            {
                return -1;
            }

            IntPtr res_ptr;
            int size;

            // Sized for the DSHMSG that is copied out of res_ptr after a successful send.
            size = Marshal.SizeOf(smsg);

            // MSG_TIME_INDEX ì¡°?.. async?? ë©”ì„¸ì§€ ë‚´ë¶€?? ë²„ë‚‘?¥í•˜ë„ë¡ ?˜ì? ?Šìœ¼ë¯€ë¡?ë¯¸ë¦¬ ?¬ê¸°?ë‹¹
            res_ptr = PRILAVEL_Malloc.AllocMem(size, 9605);

            rc = MsgSendReq.send_req(
                        ref smsg,          // ref DSHMSG smsg,
                        res_ptr,                // ref TRSPS rsps,
                        PRILAVEL.SECOND_9,  // int to_sec, 
                        (class_CALLBACK.callback_send_rsp)null,           // send_rsp_callback callback, 
                        IntPtr.Zero);

            // rc is send_req's value when sending fails and DecodeS2F36's when it succeeds; ack is
            // written only on success.
            if (rc >= 0)
            {
                rsmsg = (DSHMSG)Marshal.PtrToStructure(res_ptr, typeof(DSHMSG));

                rc = class_S2F35.DecodeS2F36(
                    ref rsmsg,
                    ref ack);

                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }

            HSMS_LIB.free_DSHMSG(ref smsg);

            PRILAVEL_Malloc.FreeMemory(res_ptr);

            return rc;
        }




        /// <summary>
        /// Shared static delegate for every asynchronous SendS2F35, kept referenced as long as the
        /// type is loaded.
        /// </summary>
        static class_CALLBACK.callback_send_rsp cback_S2F35 = new class_CALLBACK.callback_send_rsp(callback_S2F35);
    }

}
