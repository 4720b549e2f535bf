using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    /// <summary>
    /// Formatted pp transfer to host Class
    /// </summary>
    public class class_SendS7F23
    {
        /// <summary>
        /// Formatted pp transfer to host 함수 - function used to request
        /// </summary>
        /// <param name="fppid">formatted pp id</param>
        /// <param name="save_ptr"></param>
        /// <returns></returns>
        public int SendS7F23(string fppid, IntPtr save_ptr)
        {
            TFPP_INFO fpp_info = new TFPP_INFO();
            // An unknown fppid returns -1; the stored formatted program is what gets encoded.
            fpp_info = EngAPI.M_FPP.get_TFPP_INFO(fppid);
            if (fpp_info == null) return -1;

            DSHMSG SMsg = new DSHMSG();

            int ret = class_S7F23.EncodeS7F23(ref SMsg, fpp_info);
            if (ret < 0) return -1;

            // save_ptr is owned by callback_S7F23 from here on, which frees it after the reply.
            ret = SendS7F23_go(ref SMsg, save_ptr);
            return ret;
        }

        /// <summary>
        /// Formatted pp transfer to host 함수 - function used to request(with callback function)
        /// </summary>
        /// <param name="fppid">formatted pp id</param>
        /// <param name="callback">callback function</param>
        /// <param name="upara">user parameter</param>
        /// <returns></returns>
        public int SendS7F23(string fppid, class_CALLBACK.callback_S7F24 callback, UInt32 upara)
        {
            TFPP_INFO fpp_info = new TFPP_INFO();
            // The id is looked up first, then sending goes through the TFPP_INFO overload below.
            fpp_info = EngAPI.M_FPP.get_TFPP_INFO(fppid);
            if (fpp_info == null) return -1;

            return SendS7F23(fpp_info, callback, upara);            
        }

        /// <summary>
        /// Formatted pp transfer to host 함수 - function used to request(with callback function)
        /// </summary>
        /// <param name="info"></param>
        /// <param name="callback">callback function</param>
        /// <param name="upara">user parameter</param>
        /// <returns></returns>
        public int SendS7F23(TFPP_INFO info, class_CALLBACK.callback_S7F24 callback, UInt32 upara)
        {
            // Takes program data directly, so it can send a formatted program that is not looked
            // up by id.
            DSHMSG SMsg = new DSHMSG();

            int ret = class_S7F23.EncodeS7F23(ref SMsg, info);
            if (ret < 0) return -1;

            class_struct.TS7F23_save save_struct = new class_struct.TS7F23_save();
            save_struct.callback_app = callback;
            save_struct.upara = upara;


            // Holds the callback and user parameter until callback_S7F23 frees it after the user
            // call.
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_struct), 9360);
            Marshal.StructureToPtr(save_struct, save_ptr, false);

            ret = SendS7F23_go(ref SMsg, save_ptr);

            return ret;
        }



        public int SendS7F23_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            // The send message is freed as soon as send_req returns; the reply goes to
            // cback_S7F23.
            int ret = MsgSendReq.send_req(ref smsg, (IntPtr)0, 9, cback_S7F23, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);

            return ret;
        }

        /// <summary>
        /// Static field keeps the delegate referenced for as long as replies can arrive.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S7F23 = new class_CALLBACK.callback_send_rsp(callback_S7F23);
        /// <summary>
        /// MsgSendReq.send_req으로 주어지는 callback 함수
        /// </summary>
        /// <param name="rsmsg"></param>
        /// <param name="end_status"></param>
        /// <param name="save_ptr"></param>
        /// <returns></returns>
        private static int callback_S7F23(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int ret = 0;

            // Starts at 1 so a failed send or failed read passes a nonzero code rather than 0.
            int ack = 1;
            class_struct.TS7F23_save save = (class_struct.TS7F23_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS7F23_save));
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                ret = HSMS.D_GetItem(ref rsmsg, (int)class_DEF.itemFormat.Bnr, ref ack, 1);
                // A failed read is reported as end_status -1.
                if (ret < 0) end_status = -1;
            }

            if (save.callback_class == null) save.callback_app(end_status, ack, save.upara);
            else save.callback_class(end_status, ack, save_ptr);

            // Freed after the user callback, so the callback must not keep save_ptr.
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        /// <summary>
        /// 문제시 락이 걸리므로 주의 요구
        /// </summary>
        /// <param name="fppid">formatted pp id</param>
        /// <param name="ack7"></param>
        /// <returns></returns>
        public int SendS7F23_wait(string fppid, ref int ack7)
        {
            TFPP_INFO fpp_info = new TFPP_INFO();
            // An unknown id returns -1 before any message is built.
            fpp_info = EngAPI.M_FPP.get_TFPP_INFO(fppid);
            if (fpp_info == null) return -1;

            return SendS7F23_wait(fpp_info, ref ack7);
        }

        /// <summary>
        /// 문제시 락이 걸리므로 주의 요구
        /// </summary>
        /// <param name="info"></param>
        /// <param name="ack7"></param>
        /// <returns></returns>
        public int SendS7F23_wait(TFPP_INFO info, ref int ack7)
        {            
            DSHMSG SMsg = new DSHMSG();
            DSHMSG RMsg = new DSHMSG();

            int ret = class_S7F23.EncodeS7F23(ref SMsg, info);
            if (ret < 0) return -1;

            // Reply buffer for the waiting send, since no callback is passed.
            IntPtr send_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(SMsg), 9361);
            ret = MsgSendReq.send_req(ref SMsg, send_ptr, 9, (class_CALLBACK.callback_send_rsp)null, (IntPtr)0);

            if (ret >= 0)
            {
                RMsg = (DSHMSG)Marshal.PtrToStructure(send_ptr, typeof(DSHMSG));
                // The acknowledge code goes straight into the caller's reference; it is not
                // written if the send failed.
                ret = class_S7F23.DecodeS7F24(ref RMsg, ref ack7);
                HSMS_LIB.free_DSHMSG(ref RMsg);
            }
            
            // Both buffers are freed on success and failure alike.
            HSMS_LIB.free_DSHMSG(ref SMsg);
            DSH_Malloc.FreeMemory(send_ptr);

            return ret;
        }
    }
}
