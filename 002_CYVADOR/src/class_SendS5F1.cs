using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    /// <summary>
    /// Alarm Set 요청 Class - Alarm Set request class
    /// </summary>
    public class class_SendS5F1
    {
        /// <summary>
        /// Alarm Set 요청 함수 - function used to Request Alarm Set
        /// </summary>
        /// <param name="alid"></param>
        /// <param name="on_off">enabled flag</param>
        /// <param name="save_ptr"></param>
        /// <returns></returns>
        public int SendS5F1(UInt32 alid, int on_off, IntPtr save_ptr)
        {
            int ret = 0;

            // Alarms not registered return -1 and disabled alarms return 1, both without sending;
            // only enabled alarms reach the host.
            TAL_INFO al_info = new TAL_INFO();
            al_info = EngAPI.M_AL.get_TAL_INFO(alid);
            if (al_info == null) return -1; // error
            if (al_info.enabled == 0) return 1; // disabled


            DSHMSG SMsg = new DSHMSG();

            ret = class_S5F1.EncodeS5F1(ref SMsg, alid, on_off);
            if (ret < 0) return -1;

            // save_ptr is owned by callback_S5F1 from here on, which frees it after the reply.
            ret = SendS5F1_go(ref SMsg, save_ptr);
            return ret;
        }

        /// <summary>
        /// Alarm Set 요청 함수 - function used to request Alarm Set (with callback function)
        /// </summary>
        /// <param name="alid"></param>
        /// <param name="on_off">enabled flag</param>
        /// <param name="callback">callback function(S5F2)</param>
        /// <param name="upara">user parameter</param>
        /// <returns></returns>
        public int SendS5F1(UInt32 alid, int on_off, class_CALLBACK.callback_S5F2 callback, UInt32 upara)
        {
            // The same registration and enabled checks run before any memory is allocated, so an
            // early return leaks nothing.
            TAL_INFO al_info = new TAL_INFO();
            al_info = EngAPI.M_AL.get_TAL_INFO(alid);
            if (al_info == null) return -1; // error
            if (al_info.enabled == 0) return 1; // disabled


            DSHMSG SMsg = new DSHMSG();

            int ret = class_S5F1.EncodeS5F1(ref SMsg, alid, on_off);
            if (ret < 0) return -1;

            class_struct.TS5F1_save save_struct = new class_struct.TS5F1_save();
            save_struct.callback_app = callback;
            save_struct.upara = upara;


            // The block is read back as TTYPE_ACK_save in the callback, so the callback and upara
            // fields must lie where that struct expects them.
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_struct), 9330);
            Marshal.StructureToPtr(save_struct, save_ptr, false);

            ret = SendS5F1_go(ref SMsg, save_ptr);

            return ret;
        }
        

        public int SendS5F1_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            // The send message is freed right after send_req; the reply is delivered to
            // cback_S5F1.
            int ret = MsgSendReq.send_req(ref smsg, (IntPtr)0, 7, cback_S5F1, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);

            return ret;
        }

        /// <summary>
        /// Static field keeps the delegate referenced for the lifetime of the class.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S5F1 = new class_CALLBACK.callback_send_rsp(callback_S5F1);
        /// <summary>
        /// MsgSendReq.send_req으로 주어지는 callback 함수
        /// </summary>
        /// <param name="rsmsg"></param>
        /// <param name="end_status"></param>
        /// <param name="save_ptr"></param>
        /// <returns></returns>
        private static int callback_S5F1(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            // Read as TTYPE_ACK_save although TS5F1_save was written, so both layouts must agree
            // on callback_app, callback_class and upara.
            class_struct.TTYPE_ACK_save save = (class_struct.TTYPE_ACK_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TTYPE_ACK_save));

            int ret = 0;
            int ack5 = 0;
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                // Reads one binary byte as the acknowledge code; ack5 stays 0 if the send failed.
                ret = HSMS.D_GetItem(ref rsmsg, class_DEF.itemFormat.Bnr, ref ack5, 1);
                if (ret < 0) end_status = -1;
            }

            if (save.callback_class == null) save.callback_app(end_status, ack5, save.upara);
            else save.callback_class(end_status, ack5, save_ptr);

            // Freed only after the user callback returns.
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        /// <summary>
        /// 문제시 락이 걸리므로 주의 요구
        /// </summary>
        /// <param name="alid"></param>
        /// <param name="on_off">enabled flag</param>
        /// <param name="ack5"></param>
        /// <returns></returns>
        public int SendS5F1_wait(UInt32 alid, int on_off, ref int ack5)
        {
            TAL_INFO al_info = new TAL_INFO();
            al_info = EngAPI.M_AL.get_TAL_INFO(alid);
            if (al_info == null) return -1; // error
            // Disabled alarms return 1, which a caller cannot tell apart from a positive result of
            // send_req.
            if (al_info.enabled == 0) return 1; // disabled

            DSHMSG SMsg = new DSHMSG();
            DSHMSG RMsg = new DSHMSG();

            int ret = class_S5F1.EncodeS5F1(ref SMsg, alid, on_off);
            if (ret < 0) return -1;

            // Reply buffer filled by send_req, which waits because no callback is passed.
            IntPtr send_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(SMsg), 9331);
            ret = MsgSendReq.send_req(ref SMsg, send_ptr, 7, null, (IntPtr)0);

            if (ret >= 0)
            {
                RMsg = (DSHMSG)Marshal.PtrToStructure(send_ptr, typeof(DSHMSG));
                ret = class_S5F1.DecodeS5F2(ref RMsg, ref ack5);
                HSMS_LIB.free_DSHMSG(ref RMsg);
            }

            // Cleanup runs for both success and failure of send_req.
            HSMS_LIB.free_DSHMSG(ref SMsg);
            DSH_Malloc.FreeMemory(send_ptr);

            return ret;
        }
    }
}
