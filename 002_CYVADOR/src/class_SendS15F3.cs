/*
 * Sends an S15F3 to PROC_RCP, carrying the recipe id as rmnsspec and the rmnscmd code, and returns
 * the decoded S15F4 as TRCP_ERR_INFO. Every overload first requires EngAPI.M_RCP to return a
 * recipe for that id. The two callback overloads go through SendS15F3_go, which frees the encoded
 * message after send_req. callback_S15F3 decodes the reply, calls the stored callback and frees
 * the save block. SendS15F3_wait blocks on a response buffer and decodes the reply into the
 * caller's rsp_info.
 */
using CYVADOR.BelviRen;
using System;
using System.Runtime.InteropServices;

using HANDLE = System.IntPtr;

namespace CYVADOR
{
    public class class_SendS15F3
    {
        static class_CALLBACK.callback_send_rsp cback_S15F3 = callback_S15F3;

        public int SendS15F3(string rcpid, int rmnscmd, IntPtr save_ptr)
        {
            TRCP_INFO info = new TRCP_INFO();
            info = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
            // An unknown recipe id returns -1 before anything is encoded or allocated.
            if (info == null) return -1;

            TRCP_ACT_INFO act_info = new TRCP_ACT_INFO();
            act_info.rmnsspec = rcpid;
            act_info.rmnscmd = rmnscmd;

            DSHMSG smsg = new DSHMSG();

            int rett = class_S15F3.EncodeS15F3(ref smsg, act_info);
            if (rett < 0) return -1;

            // save_ptr is passed on unchanged, so the caller supplies the record that
            // callback_S15F3 will read and free.
            rett = SendS15F3_go(ref smsg, save_ptr); //送信要求発行

            return rett;
        }

        public int SendS15F3(string rcpid, int rmnscmd, class_CALLBACK.callback_S15F4 callback, UInt32 upara)
        {
            TRCP_INFO info = new TRCP_INFO();
            info = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
            if (info == null) return -1;

            TRCP_ACT_INFO act_info = new TRCP_ACT_INFO();
            act_info.rmnsspec = rcpid;
            act_info.rmnscmd = rmnscmd;

            DSHMSG smsg = new DSHMSG();

            int rett = class_S15F3.EncodeS15F3(ref smsg, act_info);
            if (rett < 0) return -1;

            class_struct.TS15F3_save save = new class_struct.TS15F3_save();
            save.callback_app = callback;
            save.upara = upara;

            // From here on the block belongs to the send path, and callback_S15F3 frees it.
            IntPtr save_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(save), MEM_KIND.MEM_S15F3_SAVE); //セーブコピーメモリ獲得
            Marshal.StructureToPtr(save, save_ptr, false);

            rett = SendS15F3_go(ref smsg, save_ptr); //送信要求発行

            return rett;
        }

        public int SendS15F3_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int rett = MsgSendReq.send_req(ref smsg, IntPtr.Zero, ENG_PROC_ID.PROC_RCP, cback_S15F3, save_ptr); //送信要求発行

            // smsg is freed right after send_req, so callers must not reuse it.
            HSMS_LIB.free_DSHMSG(ref smsg);

            return rett;
        }

        private static int callback_S15F3(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr) //送信要求応答後処理関数
        {                                                       //rsmsg:探求メッセージ ,end_status:終了ステータス >=0正常 <0エラー
            // The record is read first, because the block is freed at the end.
            class_struct.TS15F13_save save = (class_struct.TS15F13_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS15F13_save));
            int rett = 0;
            TRCP_ERR_INFO rep_info = new TRCP_ERR_INFO();

            // On a negative status, decoding is skipped and rep_info reaches the callback as
            // constructed.
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);

                rett = class_S15F3.DecodeS15F4(ref rsmsg, ref rep_info);
                if (rett < 0) end_status = -1;
            }

            // A block from the callback overload leaves callback_class unset, so the application
            // callback receives upara.
            if (save.callback_class == null)
            {
                save.callback_app.Invoke(end_status, rep_info, save.upara);
            }
            else
            {
                save.callback_class.Invoke(end_status, rep_info, save_ptr);
            }

            // The block is freed after the callback, so the callback must not keep save_ptr.
            PRILAVEL_Malloc.FreeMemory(save_ptr);

            return 0;
        }

        public int SendS15F3_wait(string rcpid, int rmnscmd, ref TRCP_ERR_INFO rsp_info)
        {

            TRCP_INFO info = new TRCP_INFO();
            info = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
            if (info == null) return -1;

            TRCP_ACT_INFO act_info = new TRCP_ACT_INFO();
            act_info.rmnsspec = rcpid;
            act_info.rmnscmd = rmnscmd;

            DSHMSG smsg = new DSHMSG();
            DSHMSG rmsg = new DSHMSG();

            int rett = class_S15F3.EncodeS15F3(ref smsg, act_info);
            if (rett < 0) return -1;

            // The buffer is sized by DSHMSG, the structure read back from it below.
            IntPtr rsp_mem = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(smsg), MEM_KIND.MEM_S15F3_MSG);

            rett = MsgSendReq.send_req(ref smsg, rsp_mem, ENG_PROC_ID.PROC_RCP, null, IntPtr.Zero);

            if (rett >= 0)
            {
                rmsg = (DSHMSG)Marshal.PtrToStructure(rsp_mem, typeof(DSHMSG));

                // rett becomes the decode result, so an unreadable S15F4 fails the call even after
                // a good send.
                rett = class_S15F3.DecodeS15F4(ref rmsg, ref rsp_info);

                HSMS_LIB.free_DSHMSG(ref rmsg);
            }

            // Both messages and the buffer are released on every path past encoding.
            HSMS_LIB.free_DSHMSG(ref smsg);
            PRILAVEL_Malloc.FreeMemory(rsp_mem);

            return rett;
        }
    }
}
