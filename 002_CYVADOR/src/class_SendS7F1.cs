/*
 * Asks the host about a recipe by ppid and length and passes on its one-item acknowledge. Each
 * send first checks that ppid is known to EngAPI.M_PP, returning -1 if not. It then builds a
 * TPPINQ_INFO from ppid and length and encodes it. SendS7F1_go passes the message to
 * MsgSendReq.send_req with the shared static callback and then frees it. The callback overload
 * stores the app callback and upara in DSH_Malloc memory for callback_S7F1, which reads the
 * acknowledge, calls back and frees that memory. SendS7F1_wait receives the reply in its own
 * buffer.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    /// <summary>
    /// recipe transfer to host Class
    /// </summary>
    public class class_SendS7F1
    {
        /// <summary>
        /// recipe transfer to host 함수 - function used to request to host
        /// </summary>
        /// <param name="ppid">pp id</param>
        /// <param name="length">recipe length</param>
        /// <param name="save_ptr"></param>
        /// <returns></returns>
        public int SendS7F1(string ppid, UInt32 length, IntPtr save_ptr)
        {
            TPP_INFO pp_info = new TPP_INFO();
            pp_info = EngAPI.M_PP.get_TPP_INFO(ppid);
            // The lookup only decides whether to send; the request is built from ppid and length
            // exactly as passed.
            if (pp_info == null) return -1;


            DSHMSG SMsg = new DSHMSG();

            TPPINQ_INFO ppinq_info = new TPPINQ_INFO();
            ppinq_info.ppid = ppid;
            ppinq_info.length = length;

            int ret = class_S7F1.EncodeS7F1(ref SMsg, ppinq_info);
            if (ret < 0) return -1;

            // callback_S7F1 reads save_ptr back and frees it with DSH_Malloc.FreeMemory, so it
            // must come from DSH_Malloc.AllocMem.
            ret = SendS7F1_go(ref SMsg, save_ptr);
            return ret;
        }

        /// <summary>
        /// recipe transfer to host 함수 - function used to request to host (with callback function)
        /// </summary>
        /// <param name="ppid">pp id</param>
        /// <param name="length">recipe length</param>
        /// <param name="callback">callback function</param>
        /// <param name="upara">user parameter</param>
        /// <returns></returns>
        public int SendS7F1(string ppid, UInt32 length, class_CALLBACK.callback_S7F2 callback, UInt32 upara)
        {
            TPP_INFO pp_info = new TPP_INFO();
            pp_info = EngAPI.M_PP.get_TPP_INFO(ppid);
            if (pp_info == null) return -1;


            DSHMSG SMsg = new DSHMSG();

            TPPINQ_INFO ppinq_info = new TPPINQ_INFO();
            ppinq_info.ppid = ppid;
            ppinq_info.length = length;

            int ret = class_S7F1.EncodeS7F1(ref SMsg, ppinq_info);
            if (ret < 0) return -1;

            class_struct.TS7F1_save save_struct = new class_struct.TS7F1_save();
            save_struct.callback_app = callback;
            save_struct.upara = upara;


            // The block outlives this call and is freed by callback_S7F1 once the reply or failure
            // is reported.
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_struct), 9350);
            Marshal.StructureToPtr(save_struct, save_ptr, false);

            ret = SendS7F1_go(ref SMsg, save_ptr);

            return ret;
        }

        

        public int SendS7F1_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            // A zero reply buffer selects the callback path. The request is freed right after
            // send_req returns, so the caller must not reuse smsg.
            int ret = MsgSendReq.send_req(ref smsg, (IntPtr)0, 9, cback_S7F1, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);

            return ret;
        }

        private static class_CALLBACK.callback_send_rsp cback_S7F1 = new class_CALLBACK.callback_send_rsp(callback_S7F1);
        /// <summary>
        /// MsgSendReq.send_req으로 주어지는 callback 함수
        /// </summary>
        /// <param name="rsmsg"></param>
        /// <param name="end_status"></param>
        /// <param name="save_ptr"></param>
        /// <returns></returns>
        private static int callback_S7F1(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            class_struct.TTYPE_ACK_save save = (class_struct.TTYPE_ACK_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TTYPE_ACK_save));

            int ret = 0;
            int ack7 = 0;
            // The acknowledge is read only when end_status is non-negative; otherwise the caller
            // gets ack7 0 with the negative status. A failed read forces end_status to -1.
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                ret = HSMS.D_GetItem(ref rsmsg, (int)class_DEF.itemFormat.Bnr, ref ack7, 1);
                if (ret < 0) end_status = -1;
            }

            // The app callback gets upara. A class callback gets save_ptr, which is freed as soon
            // as it returns.
            if (save.callback_class == null) save.callback_app(end_status, ack7, save.upara);
            else save.callback_class(end_status, ack7, save_ptr);

            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        /// <summary>
        /// 문제시 락이 걸리므로 주의 요구
        /// </summary>
        /// <param name="ppid">pp id</param>
        /// <param name="length">recipe length</param>
        /// <param name="ack7"></param>
        /// <returns></returns>
        public int SendS7F1_wait(string ppid, UInt32 length, ref int ack7)
        {
            TPP_INFO pp_info = new TPP_INFO();
            pp_info = EngAPI.M_PP.get_TPP_INFO(ppid);
            // An unknown ppid returns -1 before any message is built.
            if (pp_info == null) return -1;

            TPPINQ_INFO ppinq_info = new TPPINQ_INFO();
            ppinq_info.ppid = ppid;
            ppinq_info.length = length;

            DSHMSG SMsg = new DSHMSG();
            DSHMSG RMsg = new DSHMSG();

            int ret = class_S7F1.EncodeS7F1(ref SMsg, ppinq_info);
            if (ret < 0) return -1;

            // send_req fills this DSHMSG-sized buffer with the reply, which is decoded into ack7.
            // Both messages and the buffer are then freed.
            IntPtr send_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(SMsg), 9351);
            ret = MsgSendReq.send_req(ref SMsg, send_ptr, 9, (class_CALLBACK.callback_send_rsp)null, (IntPtr)0);

            if (ret >= 0)
            {
                RMsg = (DSHMSG)Marshal.PtrToStructure(send_ptr, typeof(DSHMSG));
                ret = class_S7F1.DecodeS7F2(ref RMsg, ref ack7);
                HSMS_LIB.free_DSHMSG(ref RMsg);
            }
            
            HSMS_LIB.free_DSHMSG(ref SMsg);
            DSH_Malloc.FreeMemory(send_ptr);

            // Returns the decode result, or send_req's value when sending failed.
            return ret;
        }
    }
}
