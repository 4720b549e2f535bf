/*
 * Sends an S16F5 request built from a TPRJ_CMD_INFO and hands back the S16F6 reply decoded into a
 * TPRJ_ERR_INFO. The reply comes either through a callback or by blocking in SendS16F5_wait. Both
 * callback overloads encode the message and pass it to SendS16F5_go, which gives
 * MsgSendReq.send_req the static delegate cback_S16F5 and an unmanaged save block. When the reply
 * comes, callback_S16F5 reads that block, chooses the application or class handler and then frees
 * the block. The wait form passes a response buffer instead of a callback and decodes the reply
 * itself.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    public class class_SendS16F5
    {

        /// <summary>
        /// Uses a save block supplied by the caller, which callback_S16F5 reads as a TS16F5_save
        /// and frees with DSH_Malloc.FreeMemory. The block must have that layout and should come
        /// from DSH_Malloc.AllocMem. An encoding failure returns -1 before anything is sent.
        /// </summary>
        public int SendS16F5(TPRJ_CMD_INFO info, IntPtr save_ptr)
        {

            DSHMSG smsg = new DSHMSG();
            int res = class_S16F5.EncodeS16F5(ref smsg, info);
            if (res < 0) return -1;
            res = SendS16F5_go(ref smsg, save_ptr);
            return res;
        }

        public int SendS16F5(TPRJ_CMD_INFO info, class_CALLBACK.callback_S16F6 callback, uint upara)
        {

            DSHMSG smsg = new DSHMSG();
            int res = class_S16F5.EncodeS16F5(ref smsg, info);
            if (res < 0) return -1;
            class_struct.TS16F5_save save_data;
            // Leaving callback_class null makes the callback route the reply to callback_app
            // together with upara.
            save_data.callback_class = null;
            save_data.callback_app = callback;
            save_data.upara = upara;
            // The struct is copied into unmanaged memory so it can travel through send_req as an
            // IntPtr. From here on callback_S16F5 owns it and frees it.
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_data), 9250);
            Marshal.StructureToPtr(save_data, save_ptr, false);
            res = SendS16F5_go(ref smsg, save_ptr);
            return res;
        }

        /// <summary>
        /// One static delegate instance is reused for every request, so it stays referenced while
        /// replies are pending.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S16F5 = callback_S16F5;
        public int SendS16F5_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int res = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 14, cback_S16F5, save_ptr);
            // smsg is freed as soon as send_req returns, whatever the result, so callers must not
            // use it after this call.
            HSMS_LIB.free_DSHMSG(ref smsg);
            return res;
        }

        /// <summary>
        /// A negative end_status skips decoding, and the handler then receives an empty
        /// TPRJ_ERR_INFO.
        /// </summary>
        static int callback_S16F5(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            class_struct.TS16F5_save save_data;
            save_data = (class_struct.TS16F5_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS16F5_save));
            TPRJ_ERR_INFO err_info = new TPRJ_ERR_INFO();
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                int res = 0;
                res = class_S16F5.DecodeS16F6(ref rsmsg, ref err_info);
                // A decode failure reaches the handler as end_status -1 even though the exchange
                // itself completed.
                if (res < 0) end_status = -1;
            }

            // Exactly one handler runs: the application delegate with upara when no class delegate
            // is set, otherwise the class delegate with the raw save_ptr.
            if (save_data.callback_class == null)
            {
                save_data.callback_app(end_status, err_info, save_data.upara);
            }
            else
            {
                save_data.callback_class(end_status, err_info, save_ptr);
            }
            // The block is freed only after the handler returns, so a class handler must not keep
            // save_ptr. The method returns 0 whatever the outcome.
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        /// <summary>
        /// Returns -1 on an encoding failure and the negative send_req result if sending fails.
        /// Otherwise it returns the DecodeS16F6 result, with rsp_info filled in.
        /// </summary>
        public int SendS16F5_wait(TPRJ_CMD_INFO info, ref TPRJ_ERR_INFO rsp_info)
        {

            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            int res = class_S16F5.EncodeS16F5(ref smsg, info);
            if (res < 0) return -1;
            // The buffer is DSHMSG-sized because send_req writes the reply message here instead of
            // calling back.
            IntPtr rsp_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9260);
            res = MsgSendReq.send_req(ref smsg, rsp_ptr, 14, null, IntPtr.Zero);
            if (res >= 0)
            {
                // The reply is copied out of the buffer and freed after decoding; the buffer
                // itself is freed last, after smsg.
                rsmsg = (DSHMSG)Marshal.PtrToStructure(rsp_ptr, typeof(DSHMSG));
                res = class_S16F5.DecodeS16F6(ref rsmsg, ref rsp_info);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(rsp_ptr);
            return res;
        }
    }
}
