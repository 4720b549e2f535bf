/*
 * Sends a prepared message to PROC_MAIN in one of two forms. In the callback form, a TSendReq_save
 * record holding the application callback and upara is marshalled into memory from
 * PRILAVEL_Malloc. Its pointer travels through send_req to callback_send_req, which unpacks it,
 * calls the stored callback and frees it. In the blocking form, a response buffer is passed
 * instead of a callback, and the reply is copied from it into the caller's rmsg.
 */
using CYVADOR.BelviRen;
using System;
using System.Runtime.InteropServices;
using System.Text;
using Encoding = System.Text.Encoding;
using HANDLE = System.IntPtr;

namespace CYVADOR
{
    public class SendReqSxFy
    {
        /// <summary>
        /// Holding the delegate in a static field keeps it referenced for as long as the class is
        /// loaded, while send_req holds it.
        /// </summary>
        static class_CALLBACK.callback_send_rsp cback_send_req = callback_send_req;
        public struct TSxFy_save
        {
            public UInt32 upara;
            public class_CALLBACK.callback_send_request callback;
        }

        /// <summary>
        /// The caller builds the record at save_ptr. It must be laid out as TSendReq_save, because
        /// callback_send_req reads it that way and then frees it.
        /// </summary>
        public static int SendRequest(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int rett = 0;

            rett = MsgSendReq.send_req(ref smsg, IntPtr.Zero, ENG_PROC_ID.PROC_MAIN, cback_send_req, save_ptr); //送信要求発行
            return rett;
        }

        public static int SendRequest(ref DSHMSG smsg, class_CALLBACK.callback_send_request callback, UInt32 upara)
        {
            int rett = 0;

            class_struct.TSendReq_save save = new class_struct.TSendReq_save();
            save.callback_app = callback;
            save.upara = upara;

            // This copy stays outside the managed heap until callback_send_req frees it after the
            // response.
            IntPtr save_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(save), MEM_KIND.MEM_SEND_REQ_SAVE); //セーブコピーメモリ獲得
            Marshal.StructureToPtr(save, save_ptr, false);

            rett = MsgSendReq.send_req(ref smsg, IntPtr.Zero, ENG_PROC_ID.PROC_MAIN, cback_send_req, save_ptr); //送信要求発行
            return rett;
        }

        private static int callback_send_req(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr) //送信要求応答後処理関数
        {
            class_struct.TSendReq_save save = (class_struct.TSendReq_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TSendReq_save));

            // A record built by the overload above leaves callback_class unset, so the application
            // callback runs with upara. A record with callback_class set receives the raw pointer
            // instead.
            if (save.callback_class == null)
            {
                save.callback_app.Invoke(end_status, ref rsmsg, save.upara);
            }
            else
            {
                save.callback_class.Invoke(end_status, ref rsmsg, save_ptr);
            }
            // The block is freed after the callback returns, so the callback must not keep
            // save_ptr.
            PRILAVEL_Malloc.FreeMemory(save_ptr);
            return 0;
        }


        public static int SendRequest_wait(ref DSHMSG smsg, ref DSHMSG rmsg)
        {
            IntPtr rsp_mem = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(smsg), MEM_KIND.MEM_SXFY_MSG);

            // rmsg is freed first so that the copy below replaces its old contents.
            HSMS_LIB.free_DSHMSG(ref rmsg);

            // A response buffer with a null callback is the blocking form. On a non-negative
            // result, the reply is read from rsp_mem.
            int rett = MsgSendReq.send_req(ref smsg, rsp_mem, ENG_PROC_ID.PROC_MAIN, null, IntPtr.Zero);

            if (rett >= 0)
            {
                DSHMSG rep = (DSHMSG)Marshal.PtrToStructure(rsp_mem, typeof(DSHMSG));

                // rmsg receives a copy, so the structure read from rsp_mem can be freed right
                // after.
                HSMS_LIB.copy_DSHMSG(ref rmsg, rep);

                HSMS_LIB.free_DSHMSG(ref rep);
            }

            // The buffer is freed on success and on failure alike. rett is send_req's result.
            PRILAVEL_Malloc.FreeMemory(rsp_mem);

            return rett;
        }
    }
}
