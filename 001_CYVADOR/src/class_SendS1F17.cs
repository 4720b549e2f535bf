/*
 * Sends an S1F17 message with no body and delivers one binary reply item, ofla, to a callback or
 * to a blocking caller. The asynchronous path stores the delegate and upara in a natively
 * allocated TS1F17_save block. It submits the message through SendS1F17_go together with the
 * static handler and that block, and callback_S1F17 reads the reply, calls back and frees the
 * block.
 */
namespace CYVADOR
{
    using System;
    using System.Runtime.InteropServices;

    public class class_SendS1F17
    {
        private static class_CALLBACK.callback_send_rsp cback_S1F17 = new class_CALLBACK.callback_send_rsp(class_SendS1F17.callback_S1F17);

        private static int callback_S1F17(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int ret = 0;
            // The default of 1 is what the callback gets when end_status is negative and no item
            // is read.
            int ofla = 1;
            class_struct.TS1F17_save tmp_s1f17_save = (class_struct.TS1F17_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS1F17_save));
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                ret = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref ofla, 1);
                if (ret < 0)
                {
                    end_status = -1;
                }
            }
            // callback_class takes precedence over callback_app when set; it receives save_ptr,
            // which is freed directly afterwards.
            if (tmp_s1f17_save.callback_class == null)
            {
                tmp_s1f17_save.callback_app(end_status, ofla, tmp_s1f17_save.upara);
            }
            else
            {
                tmp_s1f17_save.callback_class(end_status, ofla, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        /// <summary>
        /// Ownership of save_ptr passes to the reply handler, which reads it as TS1F17_save and
        /// frees it through DSH_Malloc.
        /// </summary>
        public int SendS1F17(IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();
            HSMS_LIB.setup_DSHMSG(ref smsg, 1, 0x11, 1, 0);
            int ret = this.SendS1F17_go(ref smsg, save_ptr);
            return ret;
        }

        public int SendS1F17(class_CALLBACK.callback_S1F18 callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG();
            HSMS_LIB.setup_DSHMSG(ref smsg, 1, 0x11, 1, 0);
            class_struct.TS1F17_save save = new class_struct.TS1F17_save();
            save.callback_app = callback;
            save.upara = upara;
            IntPtr dst = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 0x258f);
            Marshal.StructureToPtr(save, dst, false);
            int ret = this.SendS1F17_go(ref smsg, dst);
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(dst);
            }
            return ret;
        }

        public int SendS1F17_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            // The request is released after submission whether or not send_req succeeded, so smsg
            // cannot be resent by the caller.
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S1F17, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        public int SendS1F17_wait(ref int ofla)
        {
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            HSMS_LIB.setup_DSHMSG(ref smsg, 1, 0x11, 1, 0);
            IntPtr ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x2590);
            // With no handler given, the reply is read back from ptr once send_req succeeds. The
            // request, the reply and ptr are released before the result is returned.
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
