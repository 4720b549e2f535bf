/*
 * Reports an event by ceid and passes on the host's acknowledge. Every send first looks up the
 * event: an unknown ceid returns -1, and a disabled one returns 1 without sending. The request is
 * then encoded and passed by SendS6F11_go to MsgSendReq.send_req, which is given the shared static
 * callback. In the callback path, a TS6F11_save block holds the app callback, upara and the ceid.
 * callback_S6F11 returns these to the caller with the acknowledge, then frees the block.
 * SendS6F11_wait reads the acknowledge from its own reply buffer.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    /// <summary>
    /// 이벤트 보고 Class - Event reporting Class
    /// </summary>
    public class class_SendS6F11
    {
        /// <summary>
        /// 이벤트 보고 함수 - function used to report event
        /// </summary>
        /// <param name="ceid">event number</param>
        /// <param name="save_ptr"></param>
        /// <returns></returns>
        public int SendS6F11(UInt32 ceid, IntPtr save_ptr)
        {
            int ret = 0;

            TCE_INFO ce_info = new TCE_INFO();
            ce_info = EngAPI.M_CE.get_TCE_INFO(ceid);
            // Returning 1 for a disabled event lets callers tell a skipped report from an error
            // (-1); nothing is encoded or allocated in either case.
            if (ce_info == null) return -1; // error
            else if (ce_info.enabled == false) return 1; // disabled

            DSHMSG SMsg = new DSHMSG();

            ret = class_S6F11.EncodeS6F11(ref SMsg, ceid);
            if (ret < 0) return -1;

            // callback_S6F11 reads save_ptr as a TS6F11_save, ceid included, and frees it, so it
            // must have that layout and come from DSH_Malloc.AllocMem.
            ret = SendS6F11_go(ref SMsg, save_ptr);
            return ret;
        }

        /// <summary>
        /// 이벤트 보고 함수 - function used to report event (with callback function)
        /// </summary>
        /// <param name="ceid">event number</param>
        /// <param name="callback">callback function</param>
        /// <param name="upara">user parameter</param>
        /// <returns></returns>
        public int SendS6F11(UInt32 ceid, class_CALLBACK.callback_S6F12 callback, UInt32 upara)
        {
            TCE_INFO ce_info = new TCE_INFO();
            ce_info = EngAPI.M_CE.get_TCE_INFO(ceid);
            if (ce_info == null) return -1; // error
            else if (ce_info.enabled == false) return 1; // disabled

            DSHMSG SMsg = new DSHMSG();

            int ret = class_S6F11.EncodeS6F11(ref SMsg, ceid);
            if (ret < 0) return -1;

            class_struct.TS6F11_save save_struct = new class_struct.TS6F11_save();
            save_struct.callback_app = callback;
            save_struct.upara = upara;
            // The ceid travels with the block, so one handler can tell which event each reply
            // belongs to.
            save_struct.ceid = ceid;

            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_struct), 9340);
            Marshal.StructureToPtr(save_struct, save_ptr, false);

            ret = SendS6F11_go(ref SMsg, save_ptr);

            return ret;
        }



        public int SendS6F11_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            // A zero reply buffer selects the callback path. The request is freed once send_req
            // returns.
            int ret = MsgSendReq.send_req(ref smsg, (IntPtr)0, 8, cback_S6F11, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);

            return ret;
        }

        private static class_CALLBACK.callback_send_rsp cback_S6F11 = new class_CALLBACK.callback_send_rsp(callback_S6F11);
        /// <summary>
        /// MsgSendReq.send_req으로 주어지는 callback 함수
        /// </summary>
        /// <param name="rsmsg"></param>
        /// <param name="end_status"></param>
        /// <param name="save_ptr"></param>
        /// <returns></returns>
        private static int callback_S6F11(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            class_struct.TS6F11_save save = (class_struct.TS6F11_save)Marshal.PtrToStructure(save_ptr,typeof(class_struct.TS6F11_save));

            // The acknowledge item is read whatever end_status is; a failed read forces end_status
            // to -1.
            HSMS.D_InitItemGet(ref rsmsg);
            int ret = 0;
            int ack6 = 0;
            ret = HSMS.D_GetItem(ref rsmsg, (int)class_DEF.itemFormat.Bnr, ref ack6, 1);
            if (ret < 0) end_status = -1;

            // Both callbacks receive the stored ceid. The app callback also gets upara, the class
            // callback gets save_ptr, which is freed right after it returns.
            if (save.callback_class == null) save.callback_app(end_status, ack6, save.ceid, save.upara);
            else save.callback_class(end_status, ack6, save.ceid, save_ptr);

            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        /// <summary>
        /// 문제시 락이 걸리므로 주의 요구
        /// </summary>
        /// <param name="ceid">event number</param>
        /// <param name="ack6"></param>
        /// <returns></returns>
        public int SendS6F11_wait(UInt32 ceid, ref int ack6)
        {
            TCE_INFO ce_info = new TCE_INFO();
            ce_info = EngAPI.M_CE.get_TCE_INFO(ceid);
            // The same checks as the sending overloads apply; a disabled event returns 1 with ack6
            // untouched.
            if (ce_info == null) return -1; // error
            else if (ce_info.enabled == false) return 1; // disabled

            DSHMSG SMsg = new DSHMSG();
            DSHMSG RMsg = new DSHMSG();

            int ret = class_S6F11.EncodeS6F11(ref SMsg, ceid);
            if (ret < 0) return -1;

            // The reply arrives in this DSHMSG-sized buffer and is decoded into ack6. Both
            // messages and the buffer are freed before the decode result is returned.
            IntPtr send_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(SMsg), 9341);
            ret = MsgSendReq.send_req(ref SMsg, send_ptr, 8, (class_CALLBACK.callback_send_rsp)null, (IntPtr)0);

            if (ret >= 0)
            {
                RMsg = (DSHMSG)Marshal.PtrToStructure(send_ptr, typeof(DSHMSG));
                ret = class_S5F1.DecodeS5F2(ref RMsg, ref ack6);
                HSMS_LIB.free_DSHMSG(ref RMsg);
            }

            HSMS_LIB.free_DSHMSG(ref SMsg);
            DSH_Malloc.FreeMemory(send_ptr);

            return ret;
        }
    }
}
