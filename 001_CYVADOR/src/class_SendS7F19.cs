/*
 * Sends an S7F19 request, which carries no arguments, and returns the TPPID_LIST decoded from the
 * S7F20 reply. The asynchronous overloads send through SendS7F19_go and leave an unmanaged
 * TS7F19_save block for callback_rsp. callback_rsp decodes the list, calls the stored callback and
 * frees the block. SendS7F19_wait blocks and decodes into the caller's list.
 */
namespace CYVADOR
{
    using System.Runtime.InteropServices;

    public class class_SendS7F19
    {
        /// <summary>
        /// Static so one delegate instance is reused and stays referenced while replies are
        /// pending.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S7F19 = new class_CALLBACK.callback_send_rsp(class_SendS7F19.callback_rsp);

        /// <summary>
        /// save_ptr must hold a TS7F19_save layout, since callback_rsp reads and frees it.
        /// </summary>
        public int SendS7F19(nint save_ptr)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            class_S7F19.EncodeS7F19(ref smsg);
            ret = this.SendS7F19_go(ref smsg, save_ptr);
            return ret;
        }

        public int SendS7F19(class_CALLBACK.callback_S7F20 callback, uint upara)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            class_S7F19.EncodeS7F19(ref smsg);
            class_struct.TS7F19_save save = new class_struct.TS7F19_save();
            save.callback_app = callback;
            save.upara = upara;
            // Freed below only if send_req refuses the message; otherwise callback_rsp frees it
            // after the reply.
            nint save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 0x2490);
            Marshal.StructureToPtr(save, save_ptr, false);
            ret = this.SendS7F19_go(ref smsg, save_ptr);
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(save_ptr);
            }
            return ret;
        }

        public int SendS7F19_go(ref DSHMSG smsg, nint save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, (nint) 0, 9, cback_S7F19, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        private static int callback_rsp(ref DSHMSG rsmsg, int end_status, nint save_ptr)
        {
            class_struct.TS7F19_save save = (class_struct.TS7F19_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS7F19_save));
            int ret = 0;
            TPPID_LIST lists = new TPPID_LIST();
            // A failed exchange skips decoding, so the callback gets a newly constructed
            // TPPID_LIST with the negative status. A decode failure reports -1.
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                ret = class_S7F19.DecodeS7F20(ref rsmsg, ref lists);
                if (ret < 0)
                {
                    end_status = -1;
                }
            }
            if (save.callback_class == null)
            {
                save.callback_app(end_status, lists, save.upara);
            }
            else
            {
                // The class callback gets save_ptr itself, which is freed right after it returns.
                save.callback_class(end_status, lists, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        public int SendS7F19_wait(ref TPPID_LIST list)
        {
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            int ret = class_S7F19.EncodeS7F19(ref smsg);
            if (ret < 0)
            {
                return -1;
            }
            // On success send_req leaves the reply message in this buffer. It is decoded into
            // list, and then the reply, smsg and buffer are freed.
            nint ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x24B9);
            ret = MsgSendReq.send_req(ref smsg, ptr, 9, null, (nint) 0);
            if (ret >= 0)
            {
                rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                ret = class_S7F19.DecodeS7F20(ref rsmsg, ref list);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(ptr);
            return ret;
        }
    }
}
