/*
 * Sends an S1F15 message with no body and reports one binary item from the reply, named ofla,
 * either through a callback or by blocking. The callback overload copies the delegate and upara
 * into a native TS1F15_save block. SendS1F15_go submits the message with the static handler and
 * that block, and callback_S1F15 reads the item, forwards it and frees the block.
 */
namespace CYVADOR
{
    using System;
    using System.Runtime.InteropServices;

    public class class_SendS1F15
    {
        private static class_CALLBACK.callback_send_rsp cback_S1F15 = new class_CALLBACK.callback_send_rsp(class_SendS1F15.callback_S1F15);

        private static int callback_S1F15(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int ret = 0;
            // Starts at 1, so when end_status is negative and the reply is never read, the
            // callback receives 1.
            int ofla = 1;
            class_struct.TS1F15_save tmp_s1f15_save = (class_struct.TS1F15_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS1F15_save));
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                ret = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref ofla, 1);
                if (ret < 0)
                {
                    end_status = -1;
                }
            }
            if (tmp_s1f15_save.callback_class == null)
            {
                tmp_s1f15_save.callback_app(end_status, ofla, tmp_s1f15_save.upara);
            }
            else
            {
                // save_ptr is freed as soon as this returns, so the class callback must not retain
                // it.
                tmp_s1f15_save.callback_class(end_status, ofla, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        /// <summary>
        /// The supplied block must be a TS1F15_save allocated through DSH_Malloc, because the reply
        /// handler reads and frees it.
        /// </summary>
        public int SendS1F15(IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();
            HSMS_LIB.setup_DSHMSG(ref smsg, 1, 15, 1, 0);
            int ret = this.SendS1F15_go(ref smsg, save_ptr);
            return ret;
        }

        public int SendS1F15(class_CALLBACK.callback_S1F16 callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG();
            HSMS_LIB.setup_DSHMSG(ref smsg, 1, 15, 1, 0);
            class_struct.TS1F15_save save = new class_struct.TS1F15_save();
            save.callback_app = callback;
            save.upara = upara;
            IntPtr dst = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 0x258a);
            Marshal.StructureToPtr(save, dst, false);
            int ret = this.SendS1F15_go(ref smsg, dst);
            // Only after a failed send is the block freed here; otherwise the reply handler frees
            // it.
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(dst);
            }
            return ret;
        }

        public int SendS1F15_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S1F15, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        public int SendS1F15_wait(ref int ofla)
        {
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            HSMS_LIB.setup_DSHMSG(ref smsg, 1, 15, 1, 0);
            // This block receives the reply from send_req. After decoding into ofla, the reply,
            // the request and this block are released, and the decoder's result or send_req's
            // negative code is returned.
            IntPtr ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x258c);
            int ret = MsgSendReq.send_req(ref smsg, ptr, 9, null, IntPtr.Zero);
            if (ret >= 0)
            {
                rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                ret = class_S7F3.DecodeS7F4(ref rsmsg, ref ofla);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(ptr);
            return ret;
        }
    }
}
