/*
 * Sends a recipe held by EngAPI.M_RCP as an S15F13 to PROC_RCP, with updt_flag passed to
 * EncodeS15F13, and returns the decoded S15F14 as TRCP_ERR_INFO. Overloads that take a recipe id
 * look it up and pass the result on. The overloads that take a TRCP_INFO return -1 for a null one.
 * The callback form stores callback and upara in a TS15F13_save block, which callback_S15F13
 * reads, calls back with and frees. SendS15F13_wait blocks on a response buffer and decodes the
 * reply into the caller's rsp_info.
 */
using CYVADOR.BelviRen;
using System;
using System.Runtime.InteropServices;
using HANDLE = System.IntPtr;

namespace CYVADOR
{
    public class class_SendS15F13
    {
        static class_CALLBACK.callback_send_rsp cback_S15F13 = callback_S15F13;

        public int SendS15F13(string rcpid, bool updt_flag, IntPtr save_ptr)
        {
            // The new object is replaced by the lookup result, and a null result ends the call
            // with -1.
            TRCP_INFO info = new TRCP_INFO();
            info = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
            if (info == null) return -1;

            DSHMSG smsg = new DSHMSG();

            int rett = class_S15F13.EncodeS15F13(ref smsg, info, updt_flag);
            if (rett < 0) return -1;

            // save_ptr is passed on unchanged, so the caller supplies the record that
            // callback_S15F13 will read and free.
            rett = SendS15F13_go(ref smsg, save_ptr);

            return rett;
        }

        public int SendS15F13(string rcpid, bool updt_flag, class_CALLBACK.callback_S15F14 callback, UInt32 upara)
        {
            TRCP_INFO info = new TRCP_INFO();
            // There is no null check here, because the TRCP_INFO overload below returns -1 for a
            // null lookup result.
            info = EngAPI.M_RCP.get_TRCP_INFO(rcpid);

            int rett = SendS15F13(info, updt_flag, callback, upara);

            return rett;
        }

        public int SendS15F13(TRCP_INFO info, bool updt_flag, class_CALLBACK.callback_S15F14 callback, UInt32 upara)
        {
            if (info == null) return -1;

            DSHMSG smsg = new DSHMSG();

            int rett = class_S15F13.EncodeS15F13(ref smsg, info, updt_flag);
            if (rett < 0) return -1;

            class_struct.TS15F13_save save = new class_struct.TS15F13_save();
            save.callback_app = callback;
            save.upara = upara;

            // From here on the block belongs to the send path, and callback_S15F13 frees it.
            IntPtr save_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(save), MEM_KIND.MEM_S15F13_SAVE); //セーブコピーメモリ獲得
            Marshal.StructureToPtr(save, save_ptr, false);

            rett = SendS15F13_go(ref smsg, save_ptr);

            return rett;
        }

        public int SendS15F13_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int rett = MsgSendReq.send_req(ref smsg, IntPtr.Zero, ENG_PROC_ID.PROC_RCP, cback_S15F13, save_ptr); //送信要求発行

            // smsg is freed right after send_req, so callers must not reuse it.
            HSMS_LIB.free_DSHMSG(ref smsg);
            return rett;
        }

        private static int callback_S15F13(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr) //送信要求応答後処理関数
        {
            // The record is read before anything else, since the block is freed at the end.
            class_struct.TS15F13_save save = (class_struct.TS15F13_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS15F13_save));
            TRCP_ERR_INFO rsp_info = new TRCP_ERR_INFO();

            if (end_status >= 0)
            {
                // The cursor is reset before DecodeS15F14 reads. A decode failure sets end_status
                // to -1, and the callback still runs.
                HSMS.D_InitItemGet(ref rsmsg);

                int rett = 0;
                
                rett = class_S15F13.DecodeS15F14(ref rsmsg, ref rsp_info);
                if (rett < 0) end_status = -1;
            }

            // A block built by the callback overload leaves callback_class unset, so the
            // application callback receives upara. Otherwise the class callback receives the raw
            // pointer.
            if (save.callback_class == null)
            {
                save.callback_app.Invoke(end_status, rsp_info, save.upara);
            }
            else
            {
                save.callback_class.Invoke(end_status, rsp_info, save_ptr);
            }

            // The block is freed after the callback, so the callback must not keep save_ptr.
            PRILAVEL_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        public int SendS15F13_wait(string rcpid, bool updt_flag, ref TRCP_ERR_INFO rsp_info)
        {
            TRCP_INFO info = new TRCP_INFO();
            info = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
            
            // The lookup result goes straight on, and a null result becomes -1 in the next
            // overload.
            int rett = SendS15F13_wait(info, updt_flag, ref rsp_info);
            return rett;
        }
        
        public int SendS15F13_wait(TRCP_INFO info, bool updt_flag, ref TRCP_ERR_INFO rsp_info)
        {
            if (info == null) return -1;
            
            DSHMSG smsg = new DSHMSG();
            DSHMSG rmsg = new DSHMSG();

            int rett = class_S15F13.EncodeS15F13(ref smsg, info, updt_flag);
            if (rett < 0) return -1;

            // The response buffer is sized by DSHMSG, the structure read back from it below.
            IntPtr rsp_mem = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(smsg), MEM_KIND.MEM_S15F13_MSG);

            rett = MsgSendReq.send_req(ref smsg, rsp_mem, ENG_PROC_ID.PROC_RCP, null, IntPtr.Zero);

            if (rett >= 0)
            {
                rmsg = (DSHMSG)Marshal.PtrToStructure(rsp_mem, typeof(DSHMSG));

                // rett becomes the decode result, so an unreadable S15F14 fails the call even when
                // the send succeeded.
                rett = class_S15F13.DecodeS15F14(ref rmsg, ref rsp_info);

                HSMS_LIB.free_DSHMSG(ref rmsg);
            }

            // Both messages and the buffer are released on every path past encoding.
            HSMS_LIB.free_DSHMSG(ref smsg);
            PRILAVEL_Malloc.FreeMemory(rsp_mem);

            return rett;
        }
    }
}
