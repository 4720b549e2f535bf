/*
 * Requests the time from the host and passes the returned string to the caller. A request is
 * encoded into a DSHMSG and handed to MsgSendReq.send_req by SendS2F17_go, which then frees it. In
 * the callback path, a TS2F17_save block in DSH_Malloc memory carries the app callback and upara
 * to callback_S2F17, which reads the reply's text item, calls back and frees the block.
 * SendS2F17_wait instead receives the reply in a buffer it allocates.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    /// <summary>
    /// 시간 요청 Class - time request class
    /// </summary>
    public class class_SendS2F17
    {
        /// <summary>
        /// 시간 요청 함수 - function used to request time
        /// </summary>
        /// <param name="save_ptr"></param>
        /// <returns></returns>
        public int SendS2F17(IntPtr save_ptr)
        {
            // callback_S2F17 reads save_ptr as a TS2F17_save and frees it, so it must have that
            // layout and come from DSH_Malloc.AllocMem.
            DSHMSG SMsg = new DSHMSG();

            int ret = class_S2F17.EncodeS2F17(ref SMsg);
            ret = SendS2F17_go(ref SMsg, save_ptr);
            return ret;
        }

        /// <summary>
        /// 시간 요청 함수 - function used to request time (with callback funcion)
        /// </summary>
        /// <param name="callback">callback function</param>
        /// <param name="upara">user parameter</param>
        /// <returns></returns>
        public int SendS2F17(class_CALLBACK.callback_S2F18 callback, UInt32 upara)
        {
            DSHMSG SMsg = new DSHMSG();

            int ret = class_S2F17.EncodeS2F17(ref SMsg);

            class_struct.TS2F17_save save_struct = new class_struct.TS2F17_save();
            save_struct.callback_app = callback;
            save_struct.upara = upara;


            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_struct), 9320);
            Marshal.StructureToPtr(save_struct, save_ptr, false);

            ret = SendS2F17_go(ref SMsg, save_ptr);

            return ret;
        }

        
        
        public int SendS2F17_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            // A zero reply buffer selects the callback path. The request is freed once send_req
            // returns, so the caller must not reuse smsg.
            int ret = MsgSendReq.send_req(ref smsg, (IntPtr)0, 9, cback_S2F17, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);

            return ret;
        }

        private static class_CALLBACK.callback_send_rsp cback_S2F17 = new class_CALLBACK.callback_send_rsp(callback_S2F17);
        /// <summary>
        /// MsgSendReq.send_req으로 주어지는 callback 함수
        /// </summary>
        /// <param name="rsmsg"></param>
        /// <param name="end_status"></param>
        /// <param name="save_ptr"></param>
        /// <returns></returns>
        private static int callback_S2F17(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            class_struct.TS2F17_save save = (class_struct.TS2F17_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS2F17_save));
            int ret = 0;
            string time = "";
            // The reply is read as one ASCII item into time. On a negative end_status, the caller
            // gets time at its initial value together with that status. A failed read forces
            // end_status to -1.
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                ret = HSMS.D_GetITEM_A(ref rsmsg, ref time);
                if (ret < 0) end_status = -1;
            }

            // The app callback gets upara. A class callback instead gets save_ptr, which is freed
            // right after it returns.
            if (save.callback_class == null) save.callback_app(end_status, time, save.upara);
            else save.callback_class(end_status, time, save_ptr);

            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        /// <summary>
        /// 문제시 락이 걸리므로 주의 요구
        /// </summary>
        /// <param name="time_data"></param>
        /// <returns></returns>
        public int SendS2F17_wait(ref string time_data)
        {
            DSHMSG SMsg = new DSHMSG();
            DSHMSG RMsg = new DSHMSG();

            int ret = class_S2F17.EncodeS2F17(ref SMsg);
            if (ret < 0) return -1;

            // The reply lands in send_ptr and is copied into RMsg. Its ASCII item is written
            // straight into time_data. Both messages and the buffer are freed before the read
            // result is returned.
            IntPtr send_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(SMsg), 9321);
            ret = MsgSendReq.send_req(ref SMsg, send_ptr, 9, (class_CALLBACK.callback_send_rsp)null, (IntPtr)0);

            if (ret >= 0)
            {
                RMsg = (DSHMSG)Marshal.PtrToStructure(send_ptr, typeof(DSHMSG));
                HSMS.D_InitItemGet(ref RMsg);                
                ret = HSMS.D_GetITEM_A(ref RMsg, ref time_data);
                HSMS_LIB.free_DSHMSG(ref RMsg);
            }

            HSMS_LIB.free_DSHMSG(ref SMsg);
            DSH_Malloc.FreeMemory(send_ptr);

            return ret;
        }
    }
}
