/*
 * Sends an S2F13 message encoded from a TVID_LIST and returns the TV_VALUE_LIST decoded by
 * DecodeS2F14, through a callback or by blocking. The callback overload allocates a native
 * TS2F13_save block holding the delegate and upara. SendS2F13_go submits the message with that
 * block and the static handler, and callback_S2F13 prepares the reply for item reading, decodes
 * it, calls back and frees the block.
 */
namespace CYVADOR
{
    using System;
    using System.Runtime.InteropServices;

    public class class_SendS2F13
    {
        /// <summary>
        /// Static so a single handler delegate serves all requests and stays reachable.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S2F13 = new class_CALLBACK.callback_send_rsp(class_SendS2F13.callback_S2F13);

        private static int callback_S2F13(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int ret = 0;
            class_struct.TS2F13_save tmp_s2f13_save = (class_struct.TS2F13_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS2F13_save));
            TV_VALUE_LIST vlist = new TV_VALUE_LIST();
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                ret = class_S2F13.DecodeS2F14(ref rsmsg, ref vlist);
                if (ret < 0)
                {
                    end_status = -1;
                }
            }
            if (tmp_s2f13_save.callback_class == null)
            {
                tmp_s2f13_save.callback_app(end_status, vlist, tmp_s2f13_save.upara);
            }
            else
            {
                // The class path gets the raw save_ptr, which is freed immediately after this
                // call, so it must not be stored.
                tmp_s2f13_save.callback_class(end_status, vlist, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        /// <summary>
        /// save_ptr must be a DSH_Malloc block laid out as TS2F13_save, because callback_S2F13
        /// reads and frees it. If encoding fails, it is left untouched and -1 is returned.
        /// </summary>
        public int SendS2F13(TVID_LIST list, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();
            int ret = class_S2F13.EncodeS2F13(ref smsg, list);

            if (ret < 0)
            {
                return -1;
            }
            ret = this.SendS2F13_go(ref smsg, save_ptr);
            return ret;
        }

        public int SendS2F13(TVID_LIST list, class_CALLBACK.callback_S2F14 callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG();
            int ret = class_S2F13.EncodeS2F13(ref smsg, list);

            if (ret < 0)
            {
                return -1;
            }
            class_struct.TS2F13_save save = new class_struct.TS2F13_save();
            save.callback_app = callback;
            save.upara = upara;

            int size = Marshal.SizeOf(save);
            IntPtr dst = DSH_Malloc.AllocMem(size, 0x259e);
            Marshal.StructureToPtr(save, dst, false);
            ret = this.SendS2F13_go(ref smsg, dst);
            // A successful send hands the block to callback_S2F13; only a failed one frees it
            // here.
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(dst);
            }
            return ret;
        }

        public int SendS2F13_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S2F13, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        public int SendS2F13_wait(TVID_LIST list, ref TV_VALUE_LIST vlist)
        {
            // -1 is returned when either argument is null, before any message or buffer exists.
            if ((list != null) && (vlist != null))
            {
                DSHMSG smsg = new DSHMSG();
                DSHMSG rsmsg = new DSHMSG();
                int ret = class_S2F13.EncodeS2F13(ref smsg, list);
                if (ret < 0)
                {
                    return -1;
                }
                // This buffer receives the reply from send_req. The request, the reply and this
                // buffer are freed before returning either send_req's negative code or
                // DecodeS2F14's result.
                IntPtr ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x259f);
                ret = MsgSendReq.send_req(ref smsg, ptr, 9, null, IntPtr.Zero);
                if (ret >= 0)
                {
                    rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                    ret = class_S2F13.DecodeS2F14(ref rsmsg, ref vlist);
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
