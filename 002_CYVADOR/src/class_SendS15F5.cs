/*
 * Sends an S15F5 to PROC_RCP, carrying rcpid as rmnsspec and new_rcpid as rmnewns, and returns the
 * decoded S15F6 as TRCP_ERR_INFO. The two callback overloads encode the request and go through
 * SendS15F5_go, which frees the message after send_req. callback_S15F5 decodes the reply, passes
 * it to the stored callback and frees the save block. Only SendS15F5_wait checks rcpid against
 * EngAPI.M_RCP before it sends.
 */
using CYVADOR.BelviRen;
using System;
using System.Runtime.InteropServices;
using HANDLE = System.IntPtr;

namespace CYVADOR
{
    public class class_SendS15F5
    {
        static class_CALLBACK.callback_send_rsp cback_S15F5 = callback_S15F5;

        /// <summary>
        /// No lookup is made here, so rcpid is sent as given.
        /// </summary>
        public int SendS15F5(string rcpid, string new_rcpid, IntPtr save_ptr)
        {
            TRCP_RENAME_INFO info = new TRCP_RENAME_INFO();
            info.rmnsspec = rcpid;
            info.rmnewns = new_rcpid;

            DSHMSG smsg = new DSHMSG();

            int rett = class_S15F5.EncodeS15F5(ref smsg, info);
            if (rett < 0) return -1;

            // save_ptr is passed on unchanged, so the caller supplies the record that
            // callback_S15F5 will read and free.
            rett = SendS15F5_go(ref smsg, save_ptr);

            return rett;
        }

        public int SendS15F5(string rcpid, string new_rcpid, class_CALLBACK.callback_S15F6 callback, UInt32 upara)
        {
            TRCP_RENAME_INFO info = new TRCP_RENAME_INFO();
            info.rmnsspec = rcpid;
            info.rmnewns = new_rcpid;

            DSHMSG smsg = new DSHMSG();

            int rett = class_S15F5.EncodeS15F5(ref smsg, info);
            if (rett < 0) return -1;

            class_struct.TS15F5_save save = new class_struct.TS15F5_save();
            save.callback_app = callback;
            save.upara = upara;

            // From here on the block belongs to the send path, and callback_S15F5 frees it.
            IntPtr save_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(save), MEM_KIND.MEM_S15F5_SAVE); //セーブコピーメモリ獲得
            Marshal.StructureToPtr(save, save_ptr, false);

            rett = SendS15F5_go(ref smsg, save_ptr);

            return rett;
        }


        public int SendS15F5_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int rett = MsgSendReq.send_req(ref smsg, IntPtr.Zero, ENG_PROC_ID.PROC_RCP, cback_S15F5, save_ptr); //送信要求発行

            // smsg is freed right after send_req, so callers must not reuse it.
            HSMS_LIB.free_DSHMSG(ref smsg);
            return rett;
        }

        private static int callback_S15F5(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr) //送信要求応答後処理関数
        {
            // The record is read first, because the block is freed at the end.
            class_struct.TS15F13_save save = (class_struct.TS15F13_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS15F13_save));
            int rett = 0;
            TRCP_ERR_INFO rsp_info = new TRCP_ERR_INFO();

            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);

                // A decode failure sets end_status to -1, and the callback still runs with
                // rsp_info.
                rett = class_S15F5.DecodeS15F6(ref rsmsg, ref rsp_info);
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


        public int SendS15F5_wait(string rcpid, string new_rcpid, ref TRCP_ERR_INFO rsp_info)
        {
            TRCP_INFO info = new TRCP_INFO();
            info = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
            // An unknown rcpid returns -1 before anything is encoded or allocated.
            if (info == null) return -1;

            TRCP_RENAME_INFO rename_info = new TRCP_RENAME_INFO();
            rename_info.rmnsspec = rcpid;
            rename_info.rmnewns = new_rcpid;

            DSHMSG smsg = new DSHMSG();
            DSHMSG rmsg = new DSHMSG();

            int rett = class_S15F5.EncodeS15F5(ref smsg, rename_info);
            if (rett < 0) return -1;

            // The buffer is sized by DSHMSG, the structure read back from it below.
            IntPtr rsp_mem = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(smsg), MEM_KIND.MEM_S15F5_MSG);

            rett = MsgSendReq.send_req(ref smsg, rsp_mem, ENG_PROC_ID.PROC_RCP, null, IntPtr.Zero);

            if (rett >= 0)
            {
                rmsg = (DSHMSG)Marshal.PtrToStructure(rsp_mem, typeof(DSHMSG));

                // rett becomes the decode result, so an unreadable S15F6 fails the call even after
                // a good send.
                rett = class_S15F5.DecodeS15F6(ref rmsg, ref rsp_info);

                HSMS_LIB.free_DSHMSG(ref rmsg);
            }

            // Both messages and the buffer are released on every path past encoding.
            HSMS_LIB.free_DSHMSG(ref smsg);
            PRILAVEL_Malloc.FreeMemory(rsp_mem);

            return rett;
        }
    }
}
