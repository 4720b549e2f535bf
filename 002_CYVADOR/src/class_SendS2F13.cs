/*
 * Sends an S2F13 request encoded from a TVID_LIST and returns the S2F14 reply decoded into a
 * TV_VALUE_LIST. The reply arrives either through a callback or by blocking in SendS2F13_wait. The
 * callback overloads go through SendS2F13_go, which hands MsgSendReq.send_req the static delegate
 * cback_S2F13 and an unmanaged TS2F13_save block. callback_S2F13 resets the item reader, decodes
 * the reply, calls the application or class handler and frees the block. The blocking form
 * receives the reply in a caller-side buffer and decodes it into vlist.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    public class class_SendS2F13
    {
        /// <summary>
        /// The caller's save_ptr must hold a TS2F13_save, which callback_S2F13 reads and then frees
        /// with DSH_Malloc.FreeMemory.
        /// </summary>
        public int SendS2F13(TVID_LIST list, IntPtr save_ptr)
        {

            DSHMSG smsg = new DSHMSG();
            int res = class_S2F13.EncodeS2F13(ref smsg, list);
            if (res < 0) return -1;
            res = SendS2F13_go(ref smsg, save_ptr);
            return res;
        }

        public int SendS2F13(TVID_LIST list,
           class_CALLBACK.callback_S2F14 callback, uint upara)
        {

            DSHMSG smsg = new DSHMSG();
            int res = class_S2F13.EncodeS2F13(ref smsg, list);
            if (res < 0) return -1;

            class_struct.TS2F13_save save_data;
            // A null callback_class selects callback_app, which receives upara back.
            save_data.callback_class = null;
            save_data.callback_app = callback;
            save_data.upara = upara;
            // Unmanaged copy owned by callback_S2F13 from here on; it is freed there.
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_data), 9630);
            Marshal.StructureToPtr(save_data, save_ptr, false);
            res = SendS2F13_go(ref smsg, save_ptr);
            return res;
        }
        /// <summary>
        /// Static so the one delegate instance stays referenced while any request is pending.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S2F13 = callback_S2F13;
        public int SendS2F13_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int res = MsgSendReq.send_req(ref smsg,IntPtr.Zero,9,cback_S2F13, save_ptr);
            // The request message is freed as soon as send_req returns, success or failure.
            HSMS_LIB.free_DSHMSG (ref smsg);
            return res ;

        }


       static int callback_S2F13(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int res = 0;
            class_struct.TS2F13_save save_data;
            save_data = (class_struct.TS2F13_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS2F13_save));
            TV_VALUE_LIST val_list = new TV_VALUE_LIST();
            // A negative end_status skips decoding, and the handler gets an empty value list.
            if (end_status >= 0)
            {
                // Resets the item reader to the start of the reply body before DecodeS2F14 reads
                // from it.
                HSMS.D_InitItemGet(ref rsmsg);
                res = class_S2F13.DecodeS2F14(ref rsmsg, ref val_list);
                // If decoding fails, the handler sees end_status -1.
                if (res < 0) end_status = -1;
            }

            // Exactly one handler runs; the class handler receives save_ptr, which is freed right
            // after it returns.
            if (save_data.callback_class == null)
            {
                save_data.callback_app (end_status, val_list, save_data.upara);
            }
            else
            {
                save_data.callback_class (end_status, val_list, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0 ;
        }

        public int SendS2F13_wait(TVID_LIST list, ref TV_VALUE_LIST vlist)
        {

                // Null arguments return -1 before encoding, so nothing has been allocated yet.
                if (list == null || vlist == null ) return -1;

                DSHMSG smsg = new DSHMSG();
                DSHMSG rsmsg = new DSHMSG();
                int res = class_S2F13.EncodeS2F13(ref smsg, list);
                if (res < 0) return -1;

                // send_req writes the reply message here, so the buffer is one DSHMSG in size.
                IntPtr rsp_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9631);
                res = MsgSendReq.send_req(ref smsg, rsp_ptr, 9, null, IntPtr.Zero);

                // On failure the negative send_req result is returned and vlist is untouched;
                // otherwise the DecodeS2F14 result is returned.
                if (res >= 0)
                {
                    rsmsg = (DSHMSG)Marshal.PtrToStructure(rsp_ptr, typeof(DSHMSG));
                    res = class_S2F13.DecodeS2F14(ref rsmsg, ref vlist);
                    HSMS_LIB.free_DSHMSG(ref rsmsg);
                }
                HSMS_LIB.free_DSHMSG (ref smsg);

                DSH_Malloc.FreeMemory(rsp_ptr);
                return res;
        }
    }
}
