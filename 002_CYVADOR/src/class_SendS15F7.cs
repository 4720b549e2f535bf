/*
 * Sends an S15F7 built from a recipe id to PROC_RCP and returns the decoded S15F8 as
 * TRCP_S15F8_INFO. The callback overloads go through SendS15F7_go, which frees the encoded message
 * after send_req. callback_S15F7 decodes the reply, calls the stored callback and frees the save
 * block. SendS15F7_wait first requires EngAPI.M_RCP to return a recipe for the id, then blocks on
 * a response buffer and decodes the reply into the caller's rsp_info.
 */
using CYVADOR.BelviRen;
using System;
using System.Runtime.InteropServices;
using HANDLE = System.IntPtr;

namespace CYVADOR
{
    public class class_SendS15F7
    {
        static class_CALLBACK.callback_send_rsp cback_S15F7 = callback_S15F7;

        public int SendS15F7(string rcpid, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();

            int rett = class_S15F7.EncodeS15F7(ref smsg, rcpid);
            if (rett < 0) return -1;

            // save_ptr is passed on unchanged, so the caller supplies the record that
            // callback_S15F7 will read and free.
            rett = SendS15F7_go(ref smsg, save_ptr);

            return rett;
        }

        public int SendS15F7(string rcpid, class_CALLBACK.callback_S15F8 callback, UInt32 upara)
        {
            DSHMSG smsg = new DSHMSG();

            int rett = class_S15F7.EncodeS15F7(ref smsg, rcpid);
            if (rett < 0) return -1;

            class_struct.TS15F7_save save = new class_struct.TS15F7_save();
            save.callback_app = callback;
            save.upara = upara;

            // From here on the block belongs to the send path, and callback_S15F7 frees it.
            IntPtr save_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(save), MEM_KIND.MEM_S15F7_SAVE); //セーブコピーメモリ獲得
            Marshal.StructureToPtr(save, save_ptr, false);

            rett = SendS15F7_go(ref smsg, save_ptr);

            return rett;
        }

        public int SendS15F7_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            // The callback forms send to PROC_RCP, as SendS15F7_wait does.
            int rett = MsgSendReq.send_req(ref smsg, IntPtr.Zero, ENG_PROC_ID.PROC_RCP, cback_S15F7, save_ptr); //送信要求発行

            // smsg is freed right after send_req, so callers must not reuse it.
            HSMS_LIB.free_DSHMSG(ref smsg);
            return rett;
        }

        private static int callback_S15F7(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr) //送信要求応答後処理関数
        {
            // The record is read first, because the block is freed at the end.
            class_struct.TS15F7_save save = (class_struct.TS15F7_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS15F7_save));
            TRCP_S15F8_INFO rsp_info = new TRCP_S15F8_INFO();

            int rett = 0;

            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);

                // This runs only on a non-negative status. A decode failure sets end_status to -1,
                // and the callback still runs.
                rett = class_S15F7.DecodeS15F8(ref rsmsg, ref rsp_info);
                if (rett < 0) end_status = -1;
            }

            // A block from the callback overload leaves callback_class unset, so the application
            // callback receives upara.
            if (save.callback_class == null)
            {
                save.callback_app.Invoke(end_status, rsp_info, save.upara);
            }
            else
            {
                save.callback_class.Invoke(end_status, rsp_info, save_ptr);
            }

            // The block is freed after the callback returns, so the callback must not keep
            // save_ptr.
            PRILAVEL_Malloc.FreeMemory(save_ptr);
            return 0;
        }


        public int SendS15F7_wait(string rcpid, ref TRCP_S15F8_INFO rsp_info)
        {
            TRCP_INFO info = new TRCP_INFO();
            info = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
            // An unknown recipe id returns -1 before anything is encoded or allocated.
            if (info == null) return -1;

            TRCP_S15F8_INFO rep_info = new TRCP_S15F8_INFO();
            DSHMSG smsg = new DSHMSG();
            DSHMSG rmsg = new DSHMSG();

            int rett = class_S15F7.EncodeS15F7(ref smsg, rcpid);
            if (rett < 0) return -1;

            // The buffer is sized by DSHMSG, the structure read back from it below.
            IntPtr rsp_mem = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(smsg), MEM_KIND.MEM_S15F7_MSG);

            rett = MsgSendReq.send_req(ref smsg, rsp_mem, ENG_PROC_ID.PROC_RCP, null, IntPtr.Zero);

            if (rett >= 0)
            {
                rmsg = (DSHMSG)Marshal.PtrToStructure(rsp_mem, typeof(DSHMSG));

                // The reply is decoded straight into the caller's rsp_info, and rett becomes the
                // decode result.
                rett = class_S15F7.DecodeS15F8(ref rmsg, ref rsp_info);

                HSMS_LIB.free_DSHMSG(ref rmsg);
            }

            // Both messages and the buffer are released on every path past encoding.
            HSMS_LIB.free_DSHMSG(ref smsg);
            PRILAVEL_Malloc.FreeMemory(rsp_mem);

            return rett;
        }
    }
}
