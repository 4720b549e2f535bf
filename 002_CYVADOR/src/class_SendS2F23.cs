/*
 * Sends an S2F23 request encoded from a TTRACE_INFO and reports the single ack item from the reply
 * as an int. The reply arrives either through a callback or by blocking in SendS2F23_wait. The
 * callback overloads funnel into SendS2F23_go, which gives MsgSendReq.send_req the static delegate
 * cback_S2F23 and an unmanaged save block. callback_S2F23 reads that block as a TTYPE_ACK_save,
 * reads one ICODE_B item, invokes the chosen handler and frees the block. The blocking form
 * decodes the reply with DecodeS2F24 into tiaack.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    public class class_SendS2F23
    {
        /// <summary>
        /// Returns -1 if encoding fails. Otherwise save_ptr is read by callback_S2F23 as a
        /// TTYPE_ACK_save and freed with DSH_Malloc.FreeMemory.
        /// </summary>
        public int SendS2F23(TTRACE_INFO info, IntPtr save_ptr)
        {

            DSHMSG smsg = new DSHMSG();
            int res = class_S2F23.EncodeS2F23(ref smsg, info);
            if (res < 0) return -1;
            res = SendS2F23_go(ref smsg, save_ptr);
            return res;
        }

        public int SendS2F23(TTRACE_INFO info,
           class_CALLBACK.callback_S2F24 callback, uint upara)
        {

            DSHMSG smsg = new DSHMSG();
            int res = class_S2F23.EncodeS2F23(ref smsg, info);
            if (res < 0) return -1;

            class_struct.TS2F23_save save_data;
            // A null callback_class routes the reply to callback_app with upara.
            save_data.callback_class = null;
            save_data.callback_app = callback;
            save_data.upara = upara;
            // The unmanaged copy is handed to send_req as an IntPtr and freed by the callback.
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_data), 9321);
            Marshal.StructureToPtr(save_data, save_ptr, false);
            res = SendS2F23_go(ref smsg, save_ptr);
            return res;
        }
        /// <summary>
        /// A static field keeps this single delegate instance referenced while requests are
        /// outstanding.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S2F23 = callback_S2F23;
        public int SendS2F23_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int res = MsgSendReq.send_req(ref smsg, IntPtr.Zero,9, cback_S2F23, save_ptr);
            // The request message is freed right after sending, whether or not it succeeded.
            HSMS_LIB.free_DSHMSG (ref smsg);
            return res ;
        }


       static int callback_S2F23(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int res = 0;
            // The default of 1 is what the handler receives if end_status is negative.
            int ack = 1;
            class_struct.TTYPE_ACK_save save_data;
            save_data = (class_struct.TTYPE_ACK_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TTYPE_ACK_save));

            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                // Reads one ICODE_B item at the start of the body; on failure end_status becomes
                // -1.
                res = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref ack, 1);
                if (res < 0) end_status = -1;
            }

            // The application handler gets upara; the class handler gets save_ptr, which is freed
            // once it returns.
            if (save_data.callback_class == null)
            {
                save_data.callback_app (end_status, ack, save_data.upara);
            } else
            {
                save_data.callback_class(end_status, ack, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        public int SendS2F23_wait(TTRACE_INFO info, ref int tiaack)
        {

            
                int res = 0;
            // A null info returns -1 before anything is encoded or allocated.
            if (info == null) return -1;

                DSHMSG smsg = new DSHMSG();
                DSHMSG rsmsg = new DSHMSG();
                res = class_S2F23.EncodeS2F23(ref smsg, info);
                if (res < 0) return -1;

                // send_req writes the reply message into this one-DSHMSG buffer.
                IntPtr rsp_ptr =DSH_Malloc.AllocMem( Marshal.SizeOf(smsg),9602);
                res = MsgSendReq.send_req(ref smsg, rsp_ptr, 9, null, IntPtr.Zero);

                // A failed send returns its negative value and leaves tiaack as passed in;
                // otherwise the DecodeS2F24 result is returned.
                if (res >= 0)
                {
                    rsmsg = (DSHMSG)Marshal.PtrToStructure(rsp_ptr, typeof(DSHMSG));
                    res = class_S2F23.DecodeS2F24(ref rsmsg, ref tiaack);
                    HSMS_LIB.free_DSHMSG(ref rsmsg);
                }
                HSMS_LIB.free_DSHMSG (ref smsg);

                DSH_Malloc.FreeMemory(rsp_ptr);
                return res;
        }
    }
}
