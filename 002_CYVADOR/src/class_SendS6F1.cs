/*
 * Sends trace information to the host and reports the one-item acknowledge it returns. Encoding
 * turns a TTRACE_MON into a DSHMSG, which SendS6F1_go hands to MsgSendReq.send_req with the shared
 * static callback before freeing it. The callback overload, named Send2F15, stores the app
 * callback and upara in a TS6F1_save block in DSH_Malloc memory. callback_S6F1 reads that block
 * back, reads the acknowledge, calls the caller and frees the block. SendS6F1_wait gets the reply
 * through its own buffer instead of a callback.
 */
using System;
using System.Runtime.InteropServices;
using System.Diagnostics;

namespace CYVADOR
{
    /// <summary>
    /// Trace 인가 Class - Trace application class
    /// </summary>
    public class class_SendS6F1
    {
        /// <summary>
        /// Trace 인가 함수 - function used to apply Trace
        /// </summary>
        /// <param name="info">trace information</param>
        /// <param name="save_ptr"></param>
        /// <returns></returns>
        public int SendS6F1(TTRACE_MON info, IntPtr save_ptr)
        {
            // callback_S6F1 reads save_ptr as a TS6F1_save and frees it afterwards, so it must
            // have that layout and come from DSH_Malloc.AllocMem.
            DSHMSG SMsg = new DSHMSG();

            int ret = class_S6F1.EncodeS6F1(ref SMsg, info);
            if (ret < 0) return -1;

            ret = SendS6F1_go(ref SMsg, save_ptr);
            return ret;
        }

        /// <summary>
        /// Trace 인가 함수 - function used to apply trace(with callback function)
        /// </summary>
        /// <param name="info">trace information</param>
        /// <param name="callback">callback function(S6F2)</param>
        /// <param name="upara">user parameter</param>
        /// <returns></returns>
        public int Send2F15(TTRACE_MON info, class_CALLBACK.callback_ack callback, UInt32 upara)
        {
            DSHMSG SMsg = new DSHMSG();

            int ret = class_S6F1.EncodeS6F1(ref SMsg, info);
            if (ret < 0) return -1;

            class_struct.TS6F1_save save_struct = new class_struct.TS6F1_save();
            save_struct.callback_app = callback;
            save_struct.upara = upara;


            // The block is released by callback_S6F1 after the reply or failure is reported, not
            // here.
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_struct), 9639);
            Marshal.StructureToPtr(save_struct, save_ptr, false);

            ret = SendS6F1_go(ref SMsg, save_ptr);

            return ret;
        }

       

        public int SendS6F1_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            // A zero reply buffer selects the callback path. The request is freed as soon as
            // send_req returns.
            int ret = MsgSendReq.send_req(ref smsg, (IntPtr)0, 9, cback_S6F1, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);

            return ret;
        }

        private static class_CALLBACK.callback_send_rsp cback_S6F1 = new class_CALLBACK.callback_send_rsp(callback_S6F1);
        /// <summary>
        /// MsgSendReq.send_req으로 주어지는 callback 함수
        /// </summary>
        /// <param name="rsmsg"></param>
        /// <param name="end_status"></param>
        /// <param name="save_ptr"></param>
        /// <returns></returns>
        public static int callback_S6F1(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int ret = 0;

            // ack starts at 1, so when end_status is negative the caller receives ack 1 with that
            // status.
            int ack = 1;
            class_struct.TS6F1_save save = (class_struct.TS6F1_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS6F1_save));
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                ret = HSMS.D_GetItem(ref rsmsg, class_DEF.itemFormat.Bnr, ref ack, 1);
                if (ret < 0) end_status = -1;
            }

            // The app callback gets upara. A class callback gets save_ptr, which is freed right
            // after it returns, so it must not keep it.
            if (save.callback_class == null)
            {
                save.callback_app(end_status, ack, save.upara);
            }
            else save.callback_class(end_status, ack, save_ptr);

            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        /// <summary>
        /// 문제시 락이 걸리므로 주의 요구
        /// </summary>
        /// <param name="info">trace information</param>
        /// <param name="ack">0 : trace approval, 1. no approval</param>
        /// <returns></returns>
        public int SendS6F1_wait(TTRACE_MON info, ref int ack)
        {
            // ack is reset to 0 first, so a null info or a failed encode returns -1 with ack at 0.
            ack = 0;

            int ret = 0;

            if (info == null) return -1;

            DSHMSG SMsg = new DSHMSG();
            DSHMSG RMsg = new DSHMSG();

            ret = class_S6F1.EncodeS6F1(ref SMsg, info);
            if (ret < 0) return -1;

            // send_req writes the reply into this DSHMSG-sized buffer. Its single binary item is
            // read into ack, then both messages and the buffer are freed.
            IntPtr send_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(SMsg), 9609);
            ret = MsgSendReq.send_req(ref SMsg, send_ptr, 9, null, (IntPtr)0);

            if(ret >= 0)
            {
                RMsg = (DSHMSG)Marshal.PtrToStructure(send_ptr, typeof(DSHMSG));
                HSMS.D_InitItemGet(ref RMsg);
                ret = HSMS.D_GetItem(ref RMsg, class_DEF.itemFormat.Bnr, ref ack, 1);
                HSMS_LIB.free_DSHMSG(ref RMsg);
            }

            HSMS_LIB.free_DSHMSG(ref SMsg);
            DSH_Malloc.FreeMemory(send_ptr);

            return ret;
        }
    }
}
