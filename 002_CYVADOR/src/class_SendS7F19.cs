using System;
using System.Linq;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    /// <summary>
    /// recipe list request Class from user application
    /// </summary>
    public class class_SendS7F19
    {
        /// <summary>
        /// recipe list 요청 함수 - function to request recipe list (without callback)
        /// </summary>
        /// <param name="save_ptr"></param>
        /// <returns></returns>
        public int SendS7F19(IntPtr save_ptr)
        {
            int ret = 0;
            DSHMSG SMsg = new DSHMSG();

            // The encode result is ignored, so a failed encode is still sent.
            class_S7F19.EncodeS7F19(ref SMsg);

            // save_ptr passes through to callback_rsp, which frees it after calling the user.
            ret = SendS7F19_go(ref SMsg, save_ptr);

            return ret;
        }

        /// <summary>
        /// recipe list 요청 함수 - function to request recipe list (with callback)
        /// </summary>
        /// <param name="callback">callback function</param>
        /// <param name="upara">user parameter</param>
        /// <returns></returns>
        public int SendS7F19(class_CALLBACK.callback_S7F20 callback, UInt32 upara)
        {
            int ret = 0;
            DSHMSG SMsg = new DSHMSG();

            // The encode result is not checked before the save block is allocated.
            class_S7F19.EncodeS7F19(ref SMsg);

            class_struct.TS7F19_save save_struct = new class_struct.TS7F19_save();
            save_struct.callback_app = callback;
            save_struct.upara = upara;


            // Holds the callback and user parameter until callback_rsp frees it.
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_struct), 9360);
            Marshal.StructureToPtr(save_struct, save_ptr, false);

            ret = SendS7F19_go(ref SMsg, save_ptr);

            return ret;
        }

        public int SendS7F19_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            // The send message is freed as soon as send_req returns; the reply goes to
            // cback_S7F19.
            int ret = MsgSendReq.send_req(ref smsg, (IntPtr)0, 9, cback_S7F19, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);

            return ret;
        }

        /// <summary>
        /// Static field keeps the delegate referenced while replies can arrive.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S7F19 = new class_CALLBACK.callback_send_rsp(callback_rsp);
        /// <summary>
        /// MsgSendReq.send_req으로 주어지는 callback 함수
        /// </summary>
        /// <param name="rsmsg"></param>
        /// <param name="end_status"></param>
        /// <param name="save_ptr"></param>
        /// <returns></returns>
        private static int callback_rsp(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            class_struct.TS7F19_save save = (class_struct.TS7F19_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS7F19_save));
            int ret = 0;
            // Passed to the user as an empty list if the send or decode failed.
            TPPID_LIST ppidlist = new TPPID_LIST();
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                ret = class_S7F19.DecodeS7F20(ref rsmsg, ref ppidlist);
                // A decode failure is reported as end_status -1.
                if (ret < 0) end_status = -1;
            }

            if (save.callback_class == null) save.callback_app(end_status, ppidlist, save.upara);
            else save.callback_class(end_status, ppidlist, save_ptr);

            // Freed after the user callback, so the callback must not keep save_ptr.
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        /// <summary>
        /// recipe list 요청 함수 - function to request recipe list
        /// </summary>
        /// <param name="list">recipe list</param>
        /// <returns></returns>
        public int SendS7F19_wait(ref TPPID_LIST list)
        {
            DSHMSG SMsg = new DSHMSG();
            DSHMSG RMsg = new DSHMSG();

            // This waiting variant, unlike the others in this class, stops on an encode failure.
            int ret = class_S7F19.EncodeS7F19(ref SMsg);
            if (ret < 0) return -1;

            // Reply buffer filled by send_req, which waits because no callback is passed.
            IntPtr send_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(SMsg), 9401);
            ret = MsgSendReq.send_req(ref SMsg, send_ptr, 9, (class_CALLBACK.callback_send_rsp)null, (IntPtr)0);

            if (ret >= 0)
            {
                RMsg = (DSHMSG)Marshal.PtrToStructure(send_ptr, typeof(DSHMSG));
                // The decoded list goes straight into the caller's reference.
                ret = class_S7F19.DecodeS7F20(ref RMsg, ref list);
                HSMS_LIB.free_DSHMSG(ref RMsg);
            }

            // Both buffers are freed however send_req ends.
            HSMS_LIB.free_DSHMSG(ref SMsg);
            DSH_Malloc.FreeMemory(send_ptr);

            return ret;
        }
    }
}
