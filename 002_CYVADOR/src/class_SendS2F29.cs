/*
 * Sends an S2F29 request encoded from a TVID_LIST and returns the S2F30 reply decoded into a
 * TEC_NAME_LIST. The reply arrives either through a callback or by blocking in SendS2F29_wait. The
 * callback overloads pass the message to SendS2F29_go, which registers the static delegate
 * cback_S2F29 and an unmanaged TS2F29_save block with MsgSendReq.send_req. callback_S2F29 decodes
 * the reply, calls the application or class handler and frees the block. The blocking form decodes
 * into the caller's list, creating one when none is passed.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    public class class_SendS2F29
    {
        /// <summary>
        /// save_ptr must hold a TS2F29_save, since callback_S2F29 reads that layout and frees the
        /// block with DSH_Malloc.FreeMemory.
        /// </summary>
        public int SendS2F29(TVID_LIST list,IntPtr save_ptr)
        {

            DSHMSG smsg = new DSHMSG();
            int res = class_S2F29.EncodeS2F29(ref smsg, list);
            if (res < 0) return -1;
            res = SendS2F29_go(ref smsg, save_ptr);
            return res;
        }

        public int SendS2F29(TVID_LIST list,
           class_CALLBACK.callback_S2F30 callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG();
            int res = class_S2F29.EncodeS2F29(ref smsg, list);
            if (res < 0) return -1;

            class_struct.TS2F29_save save_data;
            // callback_class is null, so the decoded names go to callback_app with upara.
            save_data.callback_class = null;
            save_data.callback_app = callback;
            save_data.upara = upara;
            // From here on callback_S2F29 owns this unmanaged copy and frees it.
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_data), 9600);
            Marshal.StructureToPtr(save_data, save_ptr, false);
            res = SendS2F29_go(ref smsg, save_ptr);
            return res;
        }

        /// <summary>
        /// One static delegate instance is shared across requests and kept referenced.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S2F29 = callback_S2F29;
        public int SendS2F29_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int res = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S2F29, save_ptr);
            // smsg is freed as soon as send_req returns, on any result.
            HSMS_LIB.free_DSHMSG (ref smsg);
            return res ;
        }

        /// <summary>
        /// This callback returns res: 0 when no decoding happened, otherwise the DecodeS2F30
        /// result, which may be negative.
        /// </summary>
        static int callback_S2F29(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int res = 0;
            class_struct.TS2F29_save save_data;
            save_data = (class_struct.TS2F29_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS2F29_save));
            TEC_NAME_LIST name_list = new TEC_NAME_LIST();
            // On a negative end_status the handler receives an empty TEC_NAME_LIST.
            if (end_status >= 0)
            {
                res = class_S2F29.DecodeS2F30(ref rsmsg, ref name_list);
                // A decode failure reaches the handler as end_status -1.
                if (res < 0) end_status = -1;
            }

            // Exactly one handler runs; save_ptr is freed right after it returns, so it must not
            // be kept.
            if (save_data.callback_class == null)
            {
                save_data.callback_app(end_status, name_list, save_data.upara);
            } else
            {
                save_data.callback_class(end_status, name_list, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return res;
        }

        public  int SendS2F29_wait(TVID_LIST list, ref TEC_NAME_LIST vlist)
        {
                // Only list is checked; a null vlist is accepted and replaced once the send
                // succeeds.
                if (list == null) return -1;

                DSHMSG smsg = new DSHMSG();
                DSHMSG rsmsg = new DSHMSG();
                int res = class_S2F29.EncodeS2F29(ref smsg, list);
                if (res < 0) return -1;

                // send_req copies the reply message into this DSHMSG-sized buffer.
                IntPtr rsp_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9611);
                res = MsgSendReq.send_req(ref smsg, rsp_ptr, 9, null, IntPtr.Zero);

                if (res >= 0)
                {
                    // The new list is created only after a successful send, so on a failed send a
                    // null vlist stays null.
                    if (vlist == null) vlist = new TEC_NAME_LIST();
                    rsmsg = (DSHMSG)Marshal.PtrToStructure(rsp_ptr, typeof(DSHMSG));
                    res = class_S2F29.DecodeS2F30(ref rsmsg, ref vlist);
                    HSMS_LIB.free_DSHMSG(ref rsmsg);
                }
                HSMS_LIB.free_DSHMSG (ref smsg);

                DSH_Malloc.FreeMemory(rsp_ptr);
                return res;
        }
    }
}
