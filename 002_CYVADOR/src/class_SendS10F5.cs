/*
 * Sends S10F5 built from a TTERM_MULTI_INFO and handles the S10F6 acknowledge either through a
 * callback or by blocking. Both SendS10F5 overloads encode the message and pass it to SendS10F5_go
 * with a TS10F5_save pointer. callback_S10F5 reads the binary acknowledge, forwards it to the
 * saved callback and frees that pointer. SendS10F5_wait keeps the reply in its own buffer and
 * decodes it directly.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    public class class_SendS10F5
    {
        /// <summary>
        /// save_ptr must hold a TS10F5_save that PRILAVEL_Malloc.FreeMemory can release, because
        /// the reply callback reads it and then frees it.
        /// </summary>
        public int SendS10F5(TTERM_MULTI_INFO info, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();
            int rtn = class_S10F5.EncodeS10F5(ref smsg, info);
            if (rtn < 0) return -1;
            rtn = SendS10F5_go(ref smsg, save_ptr);
            return rtn;
        }

        public int SendS10F5(TTERM_MULTI_INFO info, class_CALLBACK.callback_S10F6 callback, UInt32 upara)
        {
            DSHMSG smsg = new DSHMSG();
            int rtn = class_S10F5.EncodeS10F5(ref smsg, info);
            if (rtn < 0) return -1;
            class_struct.TS10F5_save save = new class_struct.TS10F5_save();
            save.callback_app = callback;
            save.upara = upara;
            // The save block stays allocated until callback_S10F5 frees it after calling
            // callback_app with upara.
            IntPtr save_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(save),9240);
            Marshal.StructureToPtr(save, save_ptr, false);
            rtn = SendS10F5_go(ref smsg, save_ptr);
            return rtn;
        }

        public int SendS10F5_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int rtn = MsgSendReq.send_req(ref smsg, IntPtr.Zero, (int)SECS_FUNCTION.one2, cback_S10F5, save_ptr);
            // The encoded request is freed right after send_req, on success and on failure alike.
            HSMS_LIB.free_DSHMSG(ref smsg);
            return rtn;
        }
        /// <summary>
        /// A single static delegate is shared by all sends.
        /// </summary>
        static class_CALLBACK.callback_send_rsp cback_S10F5 = new class_CALLBACK.callback_send_rsp(callback_S10F5);
        private static int callback_S10F5(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            var save1 = (class_struct.TS10F5_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS10F5_save));
            int rtn = 0;
            int ack = 0;
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                rtn = HSMS.D_GetItem(ref rsmsg, (int)SECS_ELEMENT.B, ref ack);
                // If the acknowledge cannot be read, the callback still runs, but with end_status
                // -1.
                if (rtn < 0) end_status = -1;
            }
            if (save1.callback_class == null)
            {
                save1.callback_app(end_status, ack, save1.upara);
            }
            else
            {
                // callback_class gets save_ptr itself and must not keep it, since it is freed on
                // the next line.
                save1.callback_class(end_status, ack, save_ptr);
            }
            PRILAVEL_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        public int SendS10F5_wait(TTERM_MULTI_INFO info, ref int ack10)
        {
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            int rtn = class_S10F5.EncodeS10F5(ref smsg, info);
            if (rtn < 0) return -1;
            // The reply lands in this DSHMSG-sized block; when send_req fails, the error is
            // returned and ack10 is left untouched.
            IntPtr rsmsg_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(smsg),9241);
            rtn = MsgSendReq.send_req(ref smsg, rsmsg_ptr, (int)SECS_FUNCTION.one2, null, IntPtr.Zero);
            if (rtn >= 0)
            {
                rsmsg = (DSHMSG)Marshal.PtrToStructure(rsmsg_ptr, typeof(DSHMSG));
                rtn = class_S10F5.DecodeS10F6(ref rsmsg, ref ack10);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            PRILAVEL_Malloc.FreeMemory(rsmsg_ptr);
            return rtn;
        }
    }
}
