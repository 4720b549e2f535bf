/*
 * Sends an S2F15 request encoded from a TVID_VAL_LIST and reports the single item read from the
 * reply as an int, ack. The reply arrives either through a callback or by blocking in
 * SendS2F15_wait. The callback entry points, SendS2F15 and Send2F15, both pass the message to
 * SendS2F15_go. That method registers the static delegate cback_S2F15 and an unmanaged TS2F15_save
 * block with MsgSendReq.send_req. callback_S2F15 reads one ICODE_B item, calls the application or
 * class handler and frees the block. Here the reply is read with HSMS.D_GetItem directly rather
 * than through a decoder.
 */
using System;
using System.Runtime.InteropServices;


namespace CYVADOR
{
    public class class_SendS2F15
    {
        /// <summary>
        /// save_ptr must point to a TS2F15_save, because callback_S2F15 reads that layout and frees
        /// it with DSH_Malloc.FreeMemory.
        /// </summary>
        public int SendS2F15(TVID_VAL_LIST list, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();
            int res = class_S2F15.EncodeS2F15(ref smsg, list);
            if (res < 0) return -1;
            res = SendS2F15_go(ref smsg, save_ptr);
            return res;
        }

        /// <summary>
        /// Unlike the other overload, it builds the save block itself, with callback_class null so
        /// that the callback and upara are used.
        /// </summary>
        public int Send2F15(TVID_VAL_LIST list,
           class_CALLBACK.callback_S2F16 callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG();
            int res = class_S2F15.EncodeS2F15(ref smsg, list);
            if (res < 0) return -1;

            class_struct.TS2F15_save save_data;
            save_data.callback_class = null;
            save_data.callback_app = callback;
            save_data.upara = upara;
            // This unmanaged copy is freed by callback_S2F15 after the handler returns.
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_data), 9639);
            Marshal.StructureToPtr(save_data, save_ptr, false);
            res = SendS2F15_go(ref smsg, save_ptr);
            return res;
        }
        /// <summary>
        /// The one static delegate instance is kept referenced for every pending request.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S2F15 =callback_S2F15;
        public int SendS2F15_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int res = MsgSendReq.send_req(ref smsg,IntPtr.Zero,9,cback_S2F15, save_ptr);
            // smsg is released as soon as send_req returns, whatever the outcome.
            HSMS_LIB.free_DSHMSG (ref smsg);
            return res ;
        }
        /// <summary>
        /// The callback is public static, so it can be called directly, but save_ptr must then be a
        /// TS2F15_save block that this method frees.
        /// </summary>
        public static int callback_S2F15(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int res = 0;
            // Starts at 1, so the handler receives ack = 1 when end_status is negative.
            int ack = 1;
            class_struct.TS2F15_save save_data;
            save_data = (class_struct.TS2F15_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS2F15_save));

            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                // Reads one ICODE_B item from the start of the body; a failed read turns
                // end_status into -1.
                res = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref ack, 1);
                if (res < 0) end_status = -1;
            }

            // Exactly one handler runs; the class handler receives save_ptr rather than upara.
            if (save_data.callback_class == null)
            {
                save_data.callback_app(end_status, ack, save_data.upara);
            } else
            {
                save_data.callback_class(end_status, ack, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        public int SendS2F15_wait(TVID_VAL_LIST list, ref int ack)
        {

            // ack is cleared first, so a null list or a failed encoding returns -1 with ack set to
            // 0.
            ack = 0;
            int res = 0;
            if (list == null) return -1;

            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            res = class_S2F15.EncodeS2F15(ref smsg, list);
            if (res < 0) return -1;

            // send_req places the reply message in this DSHMSG-sized buffer.
            IntPtr rsp_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9609);
            res = MsgSendReq.send_req(ref smsg, rsp_ptr, 9, null, IntPtr.Zero);

            if (res >= 0)
            {
                rsmsg = (DSHMSG)Marshal.PtrToStructure(rsp_ptr, typeof(DSHMSG));
                // The reader is positioned at the start of the reply body before the single ack
                // item is read.
                HSMS.D_InitItemGet(ref rsmsg);
                res = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref ack, 1);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
                // A failed item read is returned as is; otherwise a successful send returns 0.
                if (res >= 0) res = 0;
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(rsp_ptr);
            return res;
        }
    }
}
