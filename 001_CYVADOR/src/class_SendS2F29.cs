/*
 * Sends an S2F29 message encoded from a TVID_LIST and returns the TEC_NAME_LIST decoded from the
 * reply, either through a callback or by blocking. The callback overload places the delegate and
 * upara in a native TS2F29_save block. SendS2F29_go submits the message with that block and the
 * static handler, and callback_S2F29 decodes the reply, calls back and frees the block.
 */
namespace CYVADOR
{
    using System;
    using System.Runtime.InteropServices;

    public class class_SendS2F29
    {
        private static class_CALLBACK.callback_send_rsp cback_S2F29 = new class_CALLBACK.callback_send_rsp(class_SendS2F29.callback_S2F29);

        private static int callback_S2F29(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int ret = 0;
            class_struct.TS2F29_save tmp_s2f29_save = (class_struct.TS2F29_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS2F29_save));
            // The callback receives a list object even when the exchange failed.
            TEC_NAME_LIST vlist = new TEC_NAME_LIST();
            if (end_status >= 0)
            {
                ret = class_S2F29.DecodeS2F30(ref rsmsg, ref vlist);
                if (ret < 0)
                {
                    end_status = -1;
                }
            }
            if (tmp_s2f29_save.callback_class == null)
            {
                tmp_s2f29_save.callback_app(end_status, vlist, tmp_s2f29_save.upara);
            }
            else
            {
                // save_ptr is freed straight after callback_class returns, so it must not be kept.
                tmp_s2f29_save.callback_class(end_status, vlist, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            // Returns the decoder's result, or 0 when end_status was negative and nothing was
            // decoded.
            return ret;
        }

        /// <summary>
        /// save_ptr must be a DSH_Malloc block in TS2F29_save layout, which the handler reads and
        /// frees. On encode failure it stays with the caller.
        /// </summary>
        public int SendS2F29(TVID_LIST list, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();
            int ret = class_S2F29.EncodeS2F29(ref smsg, list);
            if (ret < 0)
            {
                return -1;
            }
            ret = this.SendS2F29_go(ref smsg, save_ptr);
            return ret;
        }

        public int SendS2F29(TVID_LIST list, class_CALLBACK.callback_S2F30 callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG();
            int ret = class_S2F29.EncodeS2F29(ref smsg, list);
            if (ret < 0)
            {
                return -1;
            }
            class_struct.TS2F29_save save = new class_struct.TS2F29_save();
            save.callback_app = callback;
            save.upara = upara;

            int size = Marshal.SizeOf(save);
            IntPtr dst = DSH_Malloc.AllocMem(size, 0x2580);
            Marshal.StructureToPtr(save, dst, false);
            ret = this.SendS2F29_go(ref smsg, dst);
            // Only a failed send frees the block here; after success callback_S2F29 frees it.
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(dst);
            }
            return ret;
        }

        public int SendS2F29_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S2F29, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        public int SendS2F29_wait(TVID_LIST list, ref TEC_NAME_LIST vlist)
        {
            // Only list is required; a null list returns -1 before anything is allocated.
            if (list != null)
            {
                DSHMSG smsg = new DSHMSG();
                DSHMSG rsmsg = new DSHMSG();
                int ret = class_S2F29.EncodeS2F29(ref smsg, list);
                if (ret < 0)
                {
                    return -1;
                }
                IntPtr ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x258b);
                ret = MsgSendReq.send_req(ref smsg, ptr, 9, null, IntPtr.Zero);
                if (ret >= 0)
                {
                    // A null vlist is replaced only after a successful send, and the new list
                    // reaches the caller through the ref parameter.
                    if (vlist == null)
                    {
                        vlist = new TEC_NAME_LIST();
                    }
                    rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                    ret = class_S2F29.DecodeS2F30(ref rsmsg, ref vlist);
                    HSMS_LIB.free_DSHMSG(ref rsmsg);
                }
                HSMS_LIB.free_DSHMSG(ref smsg);
                // The reply buffer is freed on every path after encoding, after the request has
                // been released.
                DSH_Malloc.FreeMemory(ptr);
                return ret;
            }
            return -1;
        }
    }
}
