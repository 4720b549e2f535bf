/*
 * Sends an S15F9 request for a recipe id and returns the decoded S15F10 reply either to a callback
 * or to a waiting caller. On the callback route, the caller's delegate and upara go into a
 * DSH_Malloc block, and SendS15F9_go passes that block with callback_S15F9 to MsgSendReq.send_req.
 * callback_S15F9 later decodes the reply, calls the delegate and frees the block. SendS15F9_wait
 * instead gives send_req a reply buffer and no callback.
 */
namespace CYVADOR
{
    using System;
    using System.Runtime.InteropServices;

    public class class_SendS15F9
    {
        /// <summary>
        /// Static, so one delegate is reused by every send and stays reachable while replies are
        /// pending.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S15F9 = new class_CALLBACK.callback_send_rsp(class_SendS15F9.callback_S15F9);

        /// <summary>
        /// The caller supplies save_ptr, which the callback reads as a TS15F9_save block and frees,
        /// so it must point to memory from DSH_Malloc.
        /// </summary>
        public int SendS15F9(string rcpid, IntPtr save_ptr)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            // After an encode error, or a negative result from SendS15F9_go, save_ptr is not
            // freed, so the caller still owns it.
            if ((ret = class_S15F9.EncodeS15F9(ref smsg, rcpid)) < 0)
            {
                return -1;
            }
            return this.SendS15F9_go(ref smsg, save_ptr);
        }

        public int SendS15F9(string rcpid, class_CALLBACK.callback_S15F10 callback, uint upara)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            if ((ret = class_S15F9.EncodeS15F9(ref smsg, rcpid)) < 0)
            {
                return -1;
            }
            class_struct.TS15F9_save save = new class_struct.TS15F9_save();
            save.callback_app = callback;
            save.upara = upara;
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 0x245e);
            // false because the newly allocated block holds no earlier structure to release.
            Marshal.StructureToPtr(save, save_ptr, false);
            // The block is freed here only on a negative result; otherwise callback_S15F9 frees
            // it.
            if ((ret = this.SendS15F9_go(ref smsg, save_ptr)) < 0)
            {
                DSH_Malloc.FreeMemory(save_ptr);
            }
            return ret;
        }

        public int SendS15F9_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 15, cback_S15F9, save_ptr);
            // smsg is released whatever send_req returned.
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        private static int callback_S15F9(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            class_struct.TS15F9_save save = (class_struct.TS15F9_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS15F9_save));
            int ret = 0;
            TRCP_S15F10_INFO rcp_info = new TRCP_S15F10_INFO();
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                if ((ret = class_S15F9.DecodeS15F10(ref rsmsg, ref rcp_info)) < 0)
                {
                    // A decode failure reaches the delegate as end_status -1 instead of skipping
                    // the call.
                    end_status = -1;
                }
            }
            // When callback_class is set, it gets the block pointer itself, which is freed as soon
            // as it returns.
            if (save.callback_class == null)
            {
                save.callback_app(end_status, rcp_info, save.upara);
            }
            else
            {
                save.callback_class(end_status, rcp_info, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        public int SendS15F9_wait(string rcpid, ref TRCP_S15F10_INFO rsp_info)
        {
            int ret;
            TRCP_INFO rcp_info = new TRCP_INFO();
            // An unknown recipe id ends the call with -1 before anything is encoded.
            rcp_info = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
            if (rcp_info == null)
            {
                return -1;
            }
            new TRCP_S15F10_INFO();
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            if ((ret = class_S15F9.EncodeS15F9(ref smsg, rcpid)) < 0)
            {
                return -1;
            }
            // Buffer sized for one DSHMSG; the reply is read from it only when send_req returns
            // non-negative.
            IntPtr ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x245f);
            if ((ret = MsgSendReq.send_req(ref smsg, ptr, 15, null, IntPtr.Zero)) >= 0)
            {
                rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                // ret takes the decoder's result, so a reply that cannot be decoded still yields a
                // negative return.
                ret = class_S15F9.DecodeS15F10(ref rsmsg, ref rsp_info);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(ptr);
            return ret;
        }
    }
}
