/*
 * Sends an S7F1 inquiry for a process program, carrying its ppid and length, and reports the
 * one-byte acknowledge from the reply. Every path first requires the ppid to be known to
 * EngAPI.M_PP and returns -1 otherwise. It then encodes a TPPINQ_INFO with class_S7F1.EncodeS7F1.
 * Asynchronous sends go through SendS7F1_go and end in callback_S7F1, which frees the save block.
 * SendS7F1_wait blocks and decodes the reply into ack7.
 */
namespace CYVADOR
{
    using System.Runtime.InteropServices;

    public class class_SendS7F1
    {
        /// <summary>
        /// Static so every asynchronous send reuses one delegate instance that stays referenced
        /// while replies are pending.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S7F1 = new class_CALLBACK.callback_send_rsp(class_SendS7F1.callback_S7F1);

        /// <summary>
        /// The TPP_INFO lookup only gates the send; the inquiry is built from the ppid and length
        /// arguments. save_ptr must be readable by callback_S7F1, which frees it.
        /// </summary>
        public int SendS7F1(string ppid, uint length, nint save_ptr)
        {
            TPP_INFO tpp_info = EngAPI.M_PP.get_TPP_INFO(ppid);
            if (tpp_info == null)
            {
                return -1;
            }
            DSHMSG smsg = new DSHMSG();
            TPPINQ_INFO info = new TPPINQ_INFO();
            info.ppid = ppid;
            info.length = length;
            int ret = class_S7F1.EncodeS7F1(ref smsg, info);
            if (ret < 0)
            {
                return -1;
            }
            ret = this.SendS7F1_go(ref smsg, save_ptr);
            return ret;
        }

        public int SendS7F1(string ppid, uint length, class_CALLBACK.callback_S7F2 callback, uint upara)
        {
            TPP_INFO tpp_info = EngAPI.M_PP.get_TPP_INFO(ppid);
            if (tpp_info == null)
            {
                return -1;
            }
            DSHMSG smsg = new DSHMSG();
            TPPINQ_INFO info = new TPPINQ_INFO();
            info.ppid = ppid;
            info.length = length;
            int ret = class_S7F1.EncodeS7F1(ref smsg, info);
            if (ret < 0)
            {
                return -1;
            }
            class_struct.TS7F1_save save = new class_struct.TS7F1_save();
            save.callback_app = callback;
            save.upara = upara;
            // Owned by the pending request from here on. It is freed below only when send_req
            // refuses the message.
            nint save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 0x2486);
            Marshal.StructureToPtr(save, save_ptr, false);
            ret = this.SendS7F1_go(ref smsg, save_ptr);
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(save_ptr);
            }
            return ret;
        }

        public int SendS7F1_go(ref DSHMSG smsg, nint save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, (nint) 0, 9, cback_S7F1, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        private static int callback_S7F1(ref DSHMSG rsmsg, int end_status, nint save_ptr)
        {
            // The block written by the sender as TS7F1_save is read back as TTYPE_ACK_save, so the
            // fields used here depend on both layouts agreeing.
            class_struct.TTYPE_ACK_save save = (class_struct.TTYPE_ACK_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TTYPE_ACK_save));
            int ret = 0;
            int ack = 0;
            // A failed exchange skips the read and reports ack 0 with the negative status. A
            // failed item read turns the status into -1.
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                ret = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref ack, 1);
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

        public int SendS7F1_wait(string ppid, uint length, ref int ack7)
        {
            TPP_INFO tpp_info = EngAPI.M_PP.get_TPP_INFO(ppid);
            if (tpp_info == null)
            {
                return -1;
            }
            TPPINQ_INFO info = new TPPINQ_INFO();
            info.ppid = ppid;
            info.length = length;
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            int ret = class_S7F1.EncodeS7F1(ref smsg, info);
            if (ret < 0)
            {
                return -1;
            }
            // Reply buffer: on success send_req leaves the reply message here. It is copied out,
            // decoded into ack7 and freed together with smsg and the buffer.
            nint ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x2487);
            ret = MsgSendReq.send_req(ref smsg, ptr, 9, null, (nint) 0);
            if (ret >= 0)
            {
                rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                ret = class_S7F1.DecodeS7F2(ref rsmsg, ref ack7);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(ptr);
            return ret;
        }
    }
}
