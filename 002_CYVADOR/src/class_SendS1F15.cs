/*
 * Sends an S1F15 request that has no body and reports the single item read from the reply as an
 * int, ofla. The reply arrives either through a callback or by blocking in SendS1F15_wait. Only
 * the header is set, with HSMS_LIB.setup_DSHMSG, so there is no encode step and no early -1
 * return. The callback overloads pass the message to SendS1F15_go, which registers cback_S1F15 and
 * an unmanaged TS1F15_save block with MsgSendReq.send_req. callback_S1F15 then reads the item,
 * calls the application or class handler and frees the block.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    public class class_SendS1F15
    {
        /// <summary>
        /// save_ptr must point to a TS1F15_save; callback_S1F15 reads it with that layout and frees
        /// it with DSH_Malloc.FreeMemory once the handler returns.
        /// </summary>
        public int SendS1F15(IntPtr save_ptr)
        {

            DSHMSG smsg = new DSHMSG();
            HSMS_LIB.setup_DSHMSG(ref smsg, 1, 15, 1, 0);
            int res = SendS1F15_go(ref smsg, save_ptr);
            return res;
        }

        public int SendS1F15(class_CALLBACK.callback_S1F16 callback, uint upara)
        {

            DSHMSG smsg = new DSHMSG();
            HSMS_LIB.setup_DSHMSG(ref smsg, 1, 15, 1, 0);
            class_struct.TS1F15_save save_data = new class_struct.TS1F15_save();
            // A null callback_class makes the callback use callback_app with upara.
            save_data.callback_class = null;
            save_data.callback_app = callback;
            save_data.upara = upara;
            // Ownership of this unmanaged copy passes to callback_S1F15, which frees it.
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_data), 9610);
            Marshal.StructureToPtr(save_data, save_ptr, false);
            int res = SendS1F15_go(ref smsg, save_ptr);
            return res;
        }

        /// <summary>
        /// A static field keeps this delegate referenced for every pending request.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S1F15 = callback_S1F15;
        public int SendS1F15_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int res = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S1F15, save_ptr);
            // smsg is released as soon as send_req returns, whatever its result.
            HSMS_LIB.free_DSHMSG (ref smsg);
            return res ;
        }

        static int callback_S1F15(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int res = 0;
            // Starts at 1, so a handler sees ofla = 1 whenever end_status is negative and no item
            // is read.
            int ofla = 1;
            class_struct.TS1F15_save save_data;
            save_data = (class_struct.TS1F15_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS1F15_save));

            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                // Reads one ICODE_B item from the reply body into ofla; a read failure is reported
                // as end_status -1.
                res = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref ofla, 1);
                if (res < 0) end_status = -1;
            }

            // Exactly one handler runs, with upara for the application delegate or save_ptr for
            // the class delegate.
            if (save_data.callback_class == null)
            {
                save_data.callback_app(end_status, ofla, save_data.upara);
            }
            else
            {
                save_data.callback_class(end_status, ofla, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        /// <summary>
        /// ofla reaches the decoder only when send_req succeeds; otherwise it keeps the caller's
        /// value and the negative send result is returned.
        /// </summary>
        public int SendS1F15_wait(ref int ofla)
        {

            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            // The header is set up here the same way as in the callback form, which calls
            // setup_DSHMSG.
            HSMS_LIB.setup_DSHMSG(ref smsg, 1, 15, 1, 0);
            // This buffer receives the reply message from send_req and is freed after both
            // messages.
            IntPtr rsp_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9612);
            int res = MsgSendReq.send_req(ref smsg, rsp_ptr, 9, null, IntPtr.Zero);
            if (res >= 0)
            {
                rsmsg = (DSHMSG)Marshal.PtrToStructure(rsp_ptr, typeof(DSHMSG));
                res = class_S7F3.DecodeS7F4(ref rsmsg, ref ofla);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG (ref smsg);

            DSH_Malloc.FreeMemory(rsp_ptr);
            return res;
        }
    }
}
