/*
 * Sends an S1F3 request encoded from a TVID_LIST and returns the S1F4 reply decoded into a
 * TV_VALUE_LIST. The reply arrives either through a callback or by blocking in SendS1F3_wait. The
 * callback overloads both use SendS1F3_go, which registers the static delegate cback_S1F3 and an
 * unmanaged TS1F3_save block with MsgSendReq.send_req. callback_S1F3 decodes the reply, hands it
 * to the application or class handler and then frees the block. The blocking form passes a
 * DSHMSG-sized response buffer and decodes straight into the caller's list.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    public class class_SendS1F3
    {
        /// <summary>
        /// Encoding failure returns -1 before sending. Otherwise save_ptr goes to callback_S1F3,
        /// which reads it as a TS1F3_save and frees it with DSH_Malloc.FreeMemory.
        /// </summary>
        public int SendS1F3(TVID_LIST list,IntPtr save_ptr)
        {

            DSHMSG smsg = new DSHMSG();
            int res = class_S1F3.EncodeS1F3(ref smsg, list);
            if (res < 0) return -1;
            res = SendS1F3_go(ref smsg, save_ptr);
            return res;
        }

        public int SendS1F3(TVID_LIST list,
           class_CALLBACK.callback_S1F4 callback, uint upara)
        {

            DSHMSG smsg = new DSHMSG();
            int res = class_S1F3.EncodeS1F3(ref smsg, list);
            if (res < 0) return -1;

            class_struct.TS1F3_save save_data;
            // With callback_class null, the callback delivers the value list to callback_app with
            // upara.
            save_data.callback_class = null;
            save_data.callback_app = callback;
            save_data.upara = upara;
            // The unmanaged copy carries the handler through send_req as an IntPtr and is freed by
            // the callback.
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_data), 9600);
            Marshal.StructureToPtr(save_data, save_ptr, false);
            res = SendS1F3_go(ref smsg, save_ptr);

            return res;
        }

        /// <summary>
        /// A single static delegate instance is shared by all requests and remains referenced.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S1F3 = callback_S1F3;
        public int SendS1F3_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int res = MsgSendReq.send_req(ref smsg,IntPtr.Zero,9,cback_S1F3, save_ptr);
            // smsg is freed whether or not send_req succeeded, so it is unusable after this call.
            HSMS_LIB.free_DSHMSG (ref smsg);
            return res ;
        }

        /// <summary>
        /// When end_status is negative the handler receives an empty TV_VALUE_LIST with no decoding
        /// attempted.
        /// </summary>
        static int callback_S1F3(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int res = 0;
            class_struct.TS1F3_save save_data;
            save_data = (class_struct.TS1F3_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS1F3_save));
            TV_VALUE_LIST val_list = new TV_VALUE_LIST();
            if (end_status >= 0)
            {
                res = class_S1F3.DecodeS1F4(ref rsmsg, ref val_list);
                // A decoding failure is passed on as end_status -1.
                if (res < 0) end_status = -1;
            }

            // Exactly one handler runs; the class handler gets save_ptr, which is freed
            // immediately after it returns.
            if (save_data.callback_class == null)
            {
                save_data.callback_app(end_status, val_list ,save_data.upara);
            } else
            {
                save_data.callback_class(end_status, val_list, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }
        
        public int SendS1F3_wait(TVID_LIST list, ref TV_VALUE_LIST vlist)
        {

                // The null checks come before any allocation, so returning -1 here leaks nothing.
                if (list == null || vlist == null ) return -1;

                DSHMSG smsg = new DSHMSG();
                DSHMSG rsmsg = new DSHMSG();
                int res = class_S1F3.EncodeS1F3(ref smsg, list);
                if (res < 0) return -1;

                // Sized as one DSHMSG because send_req copies the reply message into it.
                IntPtr rsp_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9601);
                res = MsgSendReq.send_req(ref smsg, rsp_ptr, 9, null, IntPtr.Zero);

                // A failed send returns its negative result and leaves vlist unchanged; a
                // successful one returns the DecodeS1F4 result.
                if (res >= 0)
                {
                    rsmsg = (DSHMSG)Marshal.PtrToStructure(rsp_ptr, typeof(DSHMSG));
                    res = class_S1F3.DecodeS1F4(ref rsmsg, ref vlist);
                    HSMS_LIB.free_DSHMSG(ref rsmsg);
                }
            HSMS_LIB.free_DSHMSG (ref smsg);

                DSH_Malloc.FreeMemory(rsp_ptr);
                return res;
            
        }


    }
}
