/*
 * Sends an S15F17 built from a recipe id and seccode to PROC_RCP, and returns the decoded S15F18
 * as TRCP_S15F18_INFO. The callback and blocking overloads first require EngAPI.M_RCP to return a
 * recipe for the id. The save_ptr overload skips that check. There is no _go helper: each overload
 * calls send_req itself and frees the encoded message right after. callback_S15F17 decodes the
 * reply, passes it to the stored callback and frees the save block.
 */
using CYVADOR.BelviRen;
using System;
using System.Runtime.InteropServices;
using HANDLE = System.IntPtr;

namespace CYVADOR
{
    public class class_SendS15F17
    {
        static class_CALLBACK.callback_send_rsp cback_S15F17 = callback_S15F17;

        public int SendS15F17(string rcpid, int seccode, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();

            TRCP_RETRIEVE_INFO info = new TRCP_RETRIEVE_INFO();
            info.rcpid = rcpid;
            info.seccode = seccode;

            int rett = class_S15F17.EncodeS15F17(ref smsg, info);
            if (rett < 0) return -1;

            // save_ptr is passed as given, so the caller supplies the record that callback_S15F17
            // will read and free.
            rett = MsgSendReq.send_req(ref smsg, IntPtr.Zero, ENG_PROC_ID.PROC_RCP, cback_S15F17, save_ptr); //送信要求発行

            HSMS_LIB.free_DSHMSG(ref smsg);
            // The request info is cleared only after send_req returns, once the message has been
            // built from it.
            info.clear();

            return rett;
        }

        public int SendS15F17(string rcpid, int seccode, class_CALLBACK.callback_S15F18 callback, UInt32 upara)
        {
            TRCP_INFO info = new TRCP_INFO();
            // The looked-up recipe serves only as an existence check. The request itself carries
            // just rcpid and seccode.
            info = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
            if (info == null) return -1;

            TRCP_RETRIEVE_INFO retrieve_info = new TRCP_RETRIEVE_INFO();
            retrieve_info.rcpid = rcpid;
            retrieve_info.seccode = seccode;

            DSHMSG smsg = new DSHMSG();

            int rett = class_S15F17.EncodeS15F17(ref smsg, retrieve_info);
            if (rett < 0) return -1;

            class_struct.TS15F17_save save = new class_struct.TS15F17_save();
            save.callback_app = callback;
            save.upara = upara;

            // From here on the block belongs to the send path, and callback_S15F17 frees it.
            IntPtr save_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(save), MEM_KIND.MEM_S15F17_SAVE); //セーブコピーメモリ獲得
            Marshal.StructureToPtr(save, save_ptr, false);

            rett = MsgSendReq.send_req(ref smsg, IntPtr.Zero, ENG_PROC_ID.PROC_RCP, cback_S15F17, save_ptr); //送信要求発行

            // smsg is freed right after send_req, so callers must not reuse it.
            HSMS_LIB.free_DSHMSG(ref smsg);

            return rett;
        }

        private static int callback_S15F17(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr) //送信要求応答後処理関数
        {
            // The record is read first, because the block is freed at the end.
            class_struct.TS15F17_save save = (class_struct.TS15F17_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS15F17_save));

            TRCP_S15F18_INFO rsp_info = new TRCP_S15F18_INFO();

            // As in the other senders, a negative end_status skips decoding and reaches the app
            // callback with rsp_info as constructed.
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);

                int rett = 0;

                // A decode failure sets end_status to -1, so a completed exchange with an
                // unreadable S15F18 still reports a failure.
                rett = class_S15F17.DecodeS15F18(ref rsmsg, ref rsp_info);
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

        public int SendS15F17_wait(string rcpid, int seccode, ref TRCP_S15F18_INFO rsp_info)
        {
            TRCP_INFO info = new TRCP_INFO();
            info = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
            // An unknown recipe id returns -1 before anything is encoded or allocated.
            if (info == null) return -1;
            
            TRCP_RETRIEVE_INFO retrieve_info = new TRCP_RETRIEVE_INFO();
            retrieve_info.rcpid = rcpid;
            retrieve_info.seccode = seccode;

            DSHMSG smsg = new DSHMSG();
            DSHMSG rmsg = new DSHMSG();

            int rett = class_S15F17.EncodeS15F17(ref smsg, retrieve_info);
            if (rett < 0) return -1;

            // The buffer is sized by DSHMSG, the structure read back from it below.
            IntPtr rsp_mem = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(smsg), MEM_KIND.MEM_S15F17_MSG);

            rett = MsgSendReq.send_req(ref smsg, rsp_mem, ENG_PROC_ID.PROC_RCP, null, IntPtr.Zero);

            if (rett >= 0)
            {
                rmsg = (DSHMSG)Marshal.PtrToStructure(rsp_mem, typeof(DSHMSG));

                // rett becomes the decode result, so a bad reply fails the call even after a good
                // send.
                rett = class_S15F17.DecodeS15F18(ref rmsg, ref rsp_info);

                HSMS_LIB.free_DSHMSG(ref rmsg);
            }

            // Both messages and the buffer are released on every path past encoding.
            HSMS_LIB.free_DSHMSG(ref smsg);
            PRILAVEL_Malloc.FreeMemory(rsp_mem);

            return rett;
        }
    }
}
