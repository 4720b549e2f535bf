/*
 * Sends an S2F15 message encoded from a TVID_VAL_LIST and reports the single binary ack item of
 * the reply, either to a callback or to a blocking caller. Send2F15 stores the delegate and upara
 * in a native TS2F15_save block. SendS2F15_go submits the message with that block and the static
 * handler, and callback_S2F15 reads ack, forwards it and frees the block.
 */
namespace CYVADOR
{
    using System;
    using System.Runtime.InteropServices;

    public class class_SendS2F15
    {
        private static class_CALLBACK.callback_send_rsp cback_S2F15 = new class_CALLBACK.callback_send_rsp(class_SendS2F15.callback_S2F15);

        public static int callback_S2F15(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int ret = 0;
            // The initial 1 is what the callback receives when end_status is negative and the
            // reply is never read.
            int ack = 1;
            class_struct.TS2F15_save tmp_s2f15_save = (class_struct.TS2F15_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS2F15_save));
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                ret = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref ack, 1);
                if (ret < 0)
                {
                    end_status = -1;
                }
            }
            if (tmp_s2f15_save.callback_class == null)
            {
                tmp_s2f15_save.callback_app(end_status, ack, tmp_s2f15_save.upara);
            }
            else
            {
                // save_ptr is released right after callback_class returns, so the class callback
                // must not keep it.
                tmp_s2f15_save.callback_class(end_status, ack, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        /// <summary>
        /// Encode failure returns -1 before any block is allocated; after a successful send the
        /// block belongs to callback_S2F15.
        /// </summary>
        public int Send2F15(TVID_VAL_LIST list, class_CALLBACK.callback_S2F16 callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG();
            int ret = class_S2F15.EncodeS2F15(ref smsg, list);
            if (ret < 0)
            {
                return -1;
            }
            class_struct.TS2F15_save save = new class_struct.TS2F15_save();
            save.callback_app = callback;
            save.upara = upara;
            IntPtr dst = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 0x25a7);
            Marshal.StructureToPtr(save, dst, false);
            ret = this.SendS2F15_go(ref smsg, dst);
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(dst);
            }
            return ret;
        }

        /// <summary>
        /// The caller's save_ptr must be a DSH_Malloc block in TS2F15_save layout, since the
        /// handler reads and frees it. Encode failure leaves it with the caller.
        /// </summary>
        public int SendS2F15(TVID_VAL_LIST list, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();
            int ret = class_S2F15.EncodeS2F15(ref smsg, list);
            if (ret < 0)
            {
                return -1;
            }
            ret = this.SendS2F15_go(ref smsg, save_ptr);
            return ret;
        }

        public int SendS2F15_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S2F15, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        public int SendS2F15_wait(TVID_VAL_LIST list, ref int ack)
        {
            // ack is reset first, so every early -1 return, whether from a null list, an encode
            // failure or a send failure, leaves it at 0.
            ack = 0;
            int ret = 0;
            if (list == null)
            {
                return -1;
            }
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            ret = class_S2F15.EncodeS2F15(ref smsg, list);
            if (ret < 0)
            {
                return -1;
            }
            // send_req places the reply in this buffer; the request and the buffer are freed on
            // every path after encoding.
            IntPtr ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x2589);
            ret = MsgSendReq.send_req(ref smsg, ptr, 9, null, IntPtr.Zero);
            if (ret >= 0)
            {
                rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                HSMS.D_InitItemGet(ref rsmsg);
                // A reply that was received returns 0 only if ack could be read, else -1.
                ret = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref ack, 1);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
                ret = (ret < 0) ? -1 : 0;
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(ptr);
            return ret;
        }
    }
}
