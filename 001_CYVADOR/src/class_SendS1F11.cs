/*
 * Sends an S1F11 message encoded from a TVID_LIST and delivers the TSV_NAME_LIST decoded from the
 * reply, either through a callback or by blocking. The callback overload packs the delegate and
 * upara into a native save block. SendS1F11_go passes the encoded message and that block to
 * MsgSendReq.send_req with the static reply handler. callback_S1F11 later unpacks the block,
 * decodes and forwards the reply, then frees the block.
 */
namespace CYVADOR
{
    using System;
    using System.Runtime.InteropServices;

    public class class_SendS1F11
    {
        /// <summary>
        /// A static field keeps this single delegate reachable for all pending requests.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S1F11 = new class_CALLBACK.callback_send_rsp(class_SendS1F11.callback_S1F11);

        /// <summary>
        /// A negative end_status skips decoding and forwards the freshly constructed list; a decode
        /// failure becomes end_status -1. save_ptr is freed right after callback_class returns, so
        /// that callback must not keep it.
        /// </summary>
        private static int callback_S1F11(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int ret = 0;
            class_struct.TS1F11_save tmp_s1f11_save = (class_struct.TS1F11_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS1F11_save));
            TSV_NAME_LIST vlist = new TSV_NAME_LIST();
            if (end_status >= 0)
            {
                ret = class_S1F11.DecodeS1F12(ref rsmsg, ref vlist);
                if (ret < 0)
                {
                    end_status = -1;
                }
            }
            if (tmp_s1f11_save.callback_class == null)
            {
                tmp_s1f11_save.callback_app(end_status, vlist, tmp_s1f11_save.upara);
            }
            else
            {
                tmp_s1f11_save.callback_class(end_status, vlist, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        /// <summary>
        /// The reply handler reads save_ptr as TS1F11_save and frees it through DSH_Malloc, so the
        /// block must have that layout. On encode failure it stays with the caller.
        /// </summary>
        public int SendS1F11(TVID_LIST list, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();
            int ret = class_S1F11.EncodeS1F11(ref smsg, list);
            if (ret >= 0)
            {
                ret = this.SendS1F11_go(ref smsg, save_ptr);
                return ret;
            }
            return -1;
        }

        public int SendS1F11(TVID_LIST list, class_CALLBACK.callback_S1F12 callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG();
            int ret = class_S1F11.EncodeS1F11(ref smsg, list);
            if (ret < 0)
            {
                return -1;
            }
            class_struct.TS1F11_save save = new class_struct.TS1F11_save();
            save.callback_app = callback;
            save.upara = upara;

            int size = Marshal.SizeOf(save);
            IntPtr dst = DSH_Malloc.AllocMem(size, 0x2580);
            Marshal.StructureToPtr(save, dst, false);
            ret = this.SendS1F11_go(ref smsg, dst);
            // Only a failed send leaves the block here to free; after a successful send the reply
            // handler frees it.
            if (ret< 0)
            {
                DSH_Malloc.FreeMemory(dst);
            }
            return ret;
        }

        public int SendS1F11_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S1F11, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        public int SendS1F11_wait(TVID_LIST list, ref TSV_NAME_LIST vlist)
        {
            if ((list != null) && (vlist != null))
            {
                DSHMSG smsg = new DSHMSG();
                DSHMSG rsmsg = new DSHMSG();
                int ret = class_S1F11.EncodeS1F11(ref smsg, list);
                if (ret < 0)
                {
                    return -1;
                }
                // send_req writes the reply into this DSHMSG-sized block. The request, the reply
                // and this block are all released before returning, and the result is send_req's
                // negative code or the decoder's.
                IntPtr ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x2581);
                ret = MsgSendReq.send_req(ref smsg, ptr, 9, null, IntPtr.Zero);
                if (ret >= 0)
                {
                    rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                    ret = class_S1F11.DecodeS1F12(ref rsmsg, ref vlist);
                    HSMS_LIB.free_DSHMSG(ref rsmsg);
                }
                HSMS_LIB.free_DSHMSG(ref smsg);
                DSH_Malloc.FreeMemory(ptr);
                return ret;
            }
            return -1;
        }
    }
}
