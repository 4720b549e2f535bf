/*
 * Sends an S2F17 message that carries no caller data and delivers the ASCII item of the reply as
 * time_data, through a callback or by blocking. The callback form allocates a native TS2F17_save
 * block for the delegate and upara. SendS2F17_go submits the message with that block and the
 * static handler, and callback_S2F17 reads the text, calls back and frees the block.
 */
namespace CYVADOR
{
    using System;
    using System.Runtime.InteropServices;

    public class class_SendS2F17
    {
        private static class_CALLBACK.callback_send_rsp cback_S2F17 = new class_CALLBACK.callback_send_rsp(class_SendS2F17.callback_S2F17);

        private static int callback_S2F17(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            class_struct.TS2F17_save tmp_s2f17_save = (class_struct.TS2F17_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS2F17_save));
            int ret = 0;
            // Starts empty, so a negative end_status forwards an empty string.
            string time_data = "";
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                ret = HSMS.D_GetITEM_A(ref rsmsg, ref time_data);
                if (ret < 0)
                {
                    end_status = -1;
                }
            }
            if (tmp_s2f17_save.callback_class == null)
            {
                tmp_s2f17_save.callback_app(end_status, time_data, tmp_s2f17_save.upara);
            }
            else
            {
                // The class callback gets save_ptr, which is freed directly afterwards, so it must
                // not keep the pointer.
                tmp_s2f17_save.callback_class(end_status, time_data, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        /// <summary>
        /// save_ptr must be a DSH_Malloc block laid out as TS2F17_save, because callback_S2F17
        /// reads and frees it.
        /// </summary>
        public int SendS2F17(IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();
            int ret = class_S2F17.EncodeS2F17(ref smsg);
            ret = this.SendS2F17_go(ref smsg, save_ptr);
            return ret;
        }

        public int SendS2F17(class_CALLBACK.callback_S2F18 callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG();
            int ret = class_S2F17.EncodeS2F17(ref smsg);
            class_struct.TS2F17_save save = new class_struct.TS2F17_save();
            save.callback_app = callback;
            save.upara = upara;
            IntPtr dst = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 0x2468);
            Marshal.StructureToPtr(save, dst, false);
            ret = this.SendS2F17_go(ref smsg, dst);
            // The block is freed here only when the send fails; otherwise callback_S2F17 frees it.
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(dst);
            }
            return ret;
        }

        public int SendS2F17_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S2F17, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        public int SendS2F17_wait(ref string time_data)
        {
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            int ret = class_S2F17.EncodeS2F17(ref smsg);
            if (ret < 0)
            {
                return -1;
            }
            // This buffer holds the reply written by send_req. After D_GetITEM_A fills time_data,
            // the reply, the request and the buffer are released, and the read's result or
            // send_req's negative code is returned.
            IntPtr ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x2469);
            ret = MsgSendReq.send_req(ref smsg, ptr, 9, null, IntPtr.Zero);
            if (ret >= 0)
            {
                rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                HSMS.D_InitItemGet(ref rsmsg);
                ret = HSMS.D_GetITEM_A(ref rsmsg, ref time_data);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(ptr);
            return ret;
        }
    }
}
