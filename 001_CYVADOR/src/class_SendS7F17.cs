/*
 * Sends an S7F17 message carrying a TPPID_LIST and reports the acknowledge decoded from the S7F18
 * reply. The asynchronous overloads encode with class_S7F17.EncodeS7F17 and send through
 * SendS7F17_go. callback_rsp decodes the acknowledge, calls the stored callback and frees the
 * unmanaged save block. SendS7F17_wait blocks for the reply instead.
 */
namespace CYVADOR
{
    using System.Runtime.InteropServices;

    public class class_SendS7F17
    {
        /// <summary>
        /// Static so one delegate instance is reused and stays referenced while replies are
        /// pending.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S7F17 = new class_CALLBACK.callback_send_rsp(class_SendS7F17.callback_rsp);

        /// <summary>
        /// save_ptr must be readable by callback_rsp as a TTYPE_ACK_save, since it reads the block
        /// and then frees it.
        /// </summary>
        public int SendS7F17(TPPID_LIST list, nint save_ptr)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            class_S7F17.EncodeS7F17(ref smsg, list);
            ret = this.SendS7F17_go(ref smsg, save_ptr);
            return ret;
        }

        public int SendS7F17(TPPID_LIST list, class_CALLBACK.callback_S7F18 callback, uint upara)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            class_S7F17.EncodeS7F17(ref smsg, list);
            class_struct.TS7F17_save save = new class_struct.TS7F17_save();
            save.callback_app = callback;
            save.upara = upara;
            // From here callback_rsp frees the block. It is freed below only if send_req refuses
            // the message.
            nint save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 0x2490);
            Marshal.StructureToPtr(save, save_ptr, false);
            ret = this.SendS7F17_go(ref smsg, save_ptr);
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(save_ptr);
            }
            return ret;
        }

        public int SendS7F17_go(ref DSHMSG smsg, nint save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, (nint) 0, 9, cback_S7F17, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        private static int callback_rsp(ref DSHMSG rsmsg, int end_status, nint save_ptr)
        {
            // Written as TS7F17_save but read as TTYPE_ACK_save, so the fields used depend on both
            // layouts agreeing.
            class_struct.TTYPE_ACK_save save = (class_struct.TTYPE_ACK_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TTYPE_ACK_save));
            int ret = 0;
            int ack = 0;
            // A failed exchange reports ack 0 with the negative status, and a decode failure
            // reports -1.
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                ret = class_S7F17.DecodeS7F18(ref rsmsg, ref ack);
                if (ret < 0)
                {
                    end_status = -1;
                }
            }
            if (save.callback_class == null)
            {
                save.callback_app(end_status, ack, save.upara);
            }
            else
            {
                save.callback_class(end_status, ack, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        public int SendS7F17_wait(TPPID_LIST list, ref int ack7)
        {
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            // An encode failure returns -1 before the reply buffer is allocated.
            int ret = class_S7F17.EncodeS7F17(ref smsg, list);
            if (ret < 0)
            {
                return -1;
            }
            // On success send_req leaves the reply here. It is decoded into ack7, and then the
            // reply, smsg and the buffer are all freed.
            nint ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x24B9);
            ret = MsgSendReq.send_req(ref smsg, ptr, 9, null, (nint) 0);
            if (ret >= 0)
            {
                rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                ret = class_S7F17.DecodeS7F18(ref rsmsg, ref ack7);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(ptr);
            return ret;
        }
    }
}
