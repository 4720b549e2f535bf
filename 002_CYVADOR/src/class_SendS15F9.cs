/*
 * Sends a request for a recipe id and hands the decoded reply back to the caller. Each send
 * encodes the request into a DSHMSG. SendS15F9_go then passes it to MsgSendReq.send_req together
 * with the shared static callback, and frees the request. The callback overload packs the app
 * callback and upara into a TS15F9_save block in DSH_Malloc memory; callback_S15F9 reads that
 * block back, decodes the reply, calls the caller and frees the block. SendS15F9_wait passes no
 * callback and reads the reply from a buffer it allocates itself.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    /// <summary>
    /// /// ENG의 rcp를 host로 전송 함수 - this class sends rcp to host
    /// </summary>
    public class class_SendS15F9
    {
        /// <summary>
        /// 파일을 삽입하는 함수 - function used to enter file
        /// </summary>
        /// <param name="rcpid">rcp id</param>
        /// <param name="save_ptr"></param>
        /// <returns></returns>
        public int SendS15F9(string rcpid, IntPtr save_ptr)
        {
            // save_ptr reaches callback_S15F9 unchanged, which reads it as a TS15F9_save and frees
            // it with DSH_Malloc.FreeMemory. It must therefore have that layout and come from
            // DSH_Malloc.AllocMem.
            DSHMSG SMsg = new DSHMSG();

            int ret = class_S15F9.EncodeS15F9(ref SMsg, rcpid);
            if (ret < 0) return -1;

            ret = SendS15F9_go(ref SMsg, save_ptr);
            return ret;
        }

        /// <summary>
        /// 파일을 삽입하는 함수 - function used to enter file(with callback function)
        /// </summary>
        /// <param name="rcpid">rcp id</param>
        /// <param name="callback">callback function</param>
        /// <param name="upara">user parameter</param>
        /// <returns></returns>
        public int SendS15F9(string rcpid, class_CALLBACK.callback_S15F10 callback, uint upara)
        {
            DSHMSG SMsg = new DSHMSG();

            int ret = class_S15F9.EncodeS15F9(ref SMsg, rcpid);
            if (ret < 0) return -1;


            class_struct.TS15F9_save save_struct = new class_struct.TS15F9_save();
            save_struct.callback_app = callback;
            save_struct.upara = upara;


            // The block outlives this call; callback_S15F9 frees it once the reply or failure
            // arrives.
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_struct), 9310);
            Marshal.StructureToPtr(save_struct, save_ptr, false);

            ret = SendS15F9_go(ref SMsg, save_ptr);

            return ret;
        }

        

        public int SendS15F9_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            // A zero reply buffer marks the callback path. The request is freed right after
            // send_req returns, so the caller must not reuse smsg.
            int ret = MsgSendReq.send_req(ref smsg, (IntPtr)0, 15, cback_S15F9, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);

            return ret;
        }

        private static class_CALLBACK.callback_send_rsp cback_S15F9 = new class_CALLBACK.callback_send_rsp(callback_S15F9);
        /// <summary>
        /// MsgSendReq.send_req으로 주어지는 callback 함수
        /// </summary>
        /// <param name="rsmsg"></param>
        /// <param name="end_status"></param>
        /// <param name="save_ptr"></param>
        /// <returns></returns>
        private static int callback_S15F9(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            class_struct.TS15F9_save save = (class_struct.TS15F9_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS15F9_save));

            int ret = 0;
            TRCP_S15F10_INFO rsp_info = new TRCP_S15F10_INFO();
            // The reply is decoded only when end_status is non-negative. Otherwise rsp_info stays
            // as constructed and the caller is still called with the negative status. A failed
            // decode turns end_status into -1.
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                ret = class_S15F9.DecodeS15F10(ref rsmsg, ref rsp_info);
                if (ret < 0) end_status = -1;
            }

            // With no class callback, the app callback gets upara. Otherwise the class callback
            // gets save_ptr itself, which is freed as soon as it returns, so it must not keep the
            // pointer.
            if (save.callback_class == null) save.callback_app(end_status, rsp_info, save.upara);
            else save.callback_class(end_status, rsp_info, save_ptr);

            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        /// <summary>
        /// 문제시 락이 걸리므로 주의 요구
        /// </summary>
        /// <param name="rcpid"></param>
        /// <param name="rsp_info"></param>
        /// <returns></returns>
        public int SendS15F9_wait(string rcpid, ref TRCP_S15F10_INFO rsp_info)
        {
            TRCP_INFO rcp_info = new TRCP_INFO();
            rcp_info = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
            // An unknown rcpid returns -1 before encoding; the looked-up info is only checked for
            // null.
            if (rcp_info == null) return -1;

            TRCP_S15F10_INFO rsp = new TRCP_S15F10_INFO();

            DSHMSG SMsg = new DSHMSG();
            DSHMSG RMsg = new DSHMSG();

            int ret = class_S15F9.EncodeS15F9(ref SMsg, rcpid);
            if (ret < 0) return -1;

            // send_ptr is sized for one DSHMSG that send_req fills with the reply. The reply is
            // copied out and freed before send_ptr is released. The method returns the decode
            // result, or send_req's value if sending failed.
            IntPtr send_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(SMsg), 9311);
            ret = MsgSendReq.send_req(ref SMsg, send_ptr, 15, (class_CALLBACK.callback_send_rsp)null, (IntPtr)0);

            if (ret >= 0)
            {
                RMsg = (DSHMSG)Marshal.PtrToStructure(send_ptr, typeof(DSHMSG));
                ret = class_S15F9.DecodeS15F10(ref RMsg, ref rsp_info);
                HSMS_LIB.free_DSHMSG(ref RMsg);
            }

            HSMS_LIB.free_DSHMSG(ref SMsg);
            DSH_Malloc.FreeMemory(send_ptr);

            return ret;
        }
    }
}
