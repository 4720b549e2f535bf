/*
 * Sends an S7F23 message built from a TFPP_INFO and reports the one-byte acknowledge from the
 * reply, asynchronously or by blocking. The fppid overloads look the entry up with EngAPI.M_FPP
 * and return -1 when it is missing. Otherwise they pass the TFPP_INFO to the matching overload,
 * which encodes with class_S7F23.EncodeS7F23. callback_S7F23 reads the acknowledge, calls the
 * stored callback and frees the unmanaged save block.
 */
namespace CYVADOR
{
    using System.Runtime.InteropServices;

    public class class_SendS7F23
    {
        /// <summary>
        /// Static so one delegate instance is reused and stays referenced while replies are
        /// pending.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S7F23 = new class_CALLBACK.callback_send_rsp(class_SendS7F23.callback_S7F23);

        /// <summary>
        /// save_ptr must hold a TS7F23_save layout, since callback_S7F23 reads and frees it. On the
        /// early returns it stays with the caller.
        /// </summary>
        public int SendS7F23(string fppid, nint save_ptr)
        {
            TFPP_INFO tfpp_info = EngAPI.M_FPP.get_TFPP_INFO(fppid);
            if (tfpp_info == null)
            {
                return -1;
            }
            DSHMSG smsg = new DSHMSG();
            int ret = class_S7F23.EncodeS7F23(ref smsg, tfpp_info);
            if (ret < 0)
            {
                return -1;
            }
            ret = this.SendS7F23_go(ref smsg, save_ptr);
            return ret;
        }

        public int SendS7F23(string fppid, class_CALLBACK.callback_S7F24 callback, uint upara)
        {
            TFPP_INFO info = EngAPI.M_FPP.get_TFPP_INFO(fppid);
            if (info == null)
            {
                return -1;
            }
            return this.SendS7F23(info, callback, upara);
        }

        /// <summary>
        /// Takes the TFPP_INFO directly, so callers that already hold one skip the lookup. An
        /// encode failure returns -1 before any block is allocated.
        /// </summary>
        public int SendS7F23(TFPP_INFO info, class_CALLBACK.callback_S7F24 callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG();
            int ret = class_S7F23.EncodeS7F23(ref smsg, info);
            if (ret < 0)
            {
                return -1;
            }
            class_struct.TS7F23_save save = new class_struct.TS7F23_save();
            save.callback_app = callback;
            save.upara = upara;
            // Owned by the pending request from here. It is freed below only if send_req refuses
            // the message, because no callback will then run.
            nint save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 0x2490);
            Marshal.StructureToPtr(save, save_ptr, false);
            ret = this.SendS7F23_go(ref smsg, save_ptr);
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(save_ptr);
            }
            return ret;
        }

        public int SendS7F23_go(ref DSHMSG smsg, nint save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, (nint) 0, 9, cback_S7F23, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        private static int callback_S7F23(ref DSHMSG rsmsg, int end_status, nint save_ptr)
        {
            int ret = 0;
            // Starts at 1, so a failed exchange reports ack 1 with the negative status. A failed
            // item read turns the status into -1.
            int ack = 1;
            class_struct.TS7F23_save save = (class_struct.TS7F23_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS7F23_save));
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

        public int SendS7F23_wait(string fppid, ref int ack7)
        {
            TFPP_INFO tfpp_info = EngAPI.M_FPP.get_TFPP_INFO(fppid);
            if (tfpp_info == null)
            {
                return -1;
            }
            return this.SendS7F23_wait(tfpp_info, ref ack7);
        }

        /// <summary>
        /// On success send_req leaves the reply message in the buffer at ptr. It is decoded into
        /// ack7, and then the reply, smsg and buffer are freed. Returns the decode result, or
        /// send_req's negative result.
        /// </summary>
        public int SendS7F23_wait(TFPP_INFO info, ref int ack7)
        {
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            int ret = class_S7F23.EncodeS7F23(ref smsg, info);
            if (ret < 0)
            {
                return -1;
            }
            nint ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x2491);
            ret = MsgSendReq.send_req(ref smsg, ptr, 9, null, (nint) 0);
            if (ret >= 0)
            {
                rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                ret = class_S7F23.DecodeS7F24(ref rsmsg, ref ack7);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(ptr);
            return ret;
        }
    }
}
