/*
 * Sends an S1F11 request encoded from a TVID_LIST and returns the S1F12 reply decoded into a
 * TSV_NAME_LIST. The reply arrives either through a callback or by blocking in SendS1F11_wait. The
 * callback overloads both funnel into SendS1F11_go, which registers the static delegate
 * cback_S1F11 and an unmanaged TS1F11_save block with MsgSendReq.send_req. callback_S1F11 later
 * decodes the reply, passes it to the application or class handler and then frees the block. The
 * blocking form instead passes a DSHMSG-sized buffer that send_req fills with the reply.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    public class class_SendS1F11
    {
        /// <summary>
        /// The caller's save_ptr must hold a TS1F11_save, because callback_S1F11 reads it with that
        /// layout and then frees it with DSH_Malloc.FreeMemory.
        /// </summary>
        public int SendS1F11(TVID_LIST list, IntPtr save_ptr)
        {

            DSHMSG smsg = new DSHMSG();
            int res = class_S1F11.EncodeS1F11(ref smsg, list);
            if (res < 0) return -1;
            res = SendS1F11_go(ref smsg, save_ptr);
            return res;
        }

        public int SendS1F11(TVID_LIST list,
           class_CALLBACK.callback_S1F12 callback, uint upara)
        {

            DSHMSG smsg = new DSHMSG();
            int res = class_S1F11.EncodeS1F11(ref smsg, list);
            if (res < 0) return -1;

            class_struct.TS1F11_save save_data;
            // With callback_class null, the callback sends the result to callback_app and passes
            // upara back unchanged.
            save_data.callback_class = null;
            save_data.callback_app = callback;
            save_data.upara = upara;
            // The copy in unmanaged memory is owned by the callback from here on; this method
            // never frees it.
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_data), 9600);
            Marshal.StructureToPtr(save_data, save_ptr, false);
            res = SendS1F11_go(ref smsg, save_ptr);

            return res;
        }

        /// <summary>
        /// A single static delegate instance serves every request and stays referenced while
        /// replies are outstanding.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S1F11 = callback_S1F11;
        public int SendS1F11_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int res = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S1F11, save_ptr);
            // The request is released right after send_req returns, on success or failure alike.
            HSMS_LIB.free_DSHMSG (ref smsg);
            return res ;
        }

        /// <summary>
        /// On a negative end_status no decoding happens, and the handler receives an empty
        /// TSV_NAME_LIST.
        /// </summary>
        static int callback_S1F11(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int res = 0;
            class_struct.TS1F11_save save_data;
            save_data = (class_struct.TS1F11_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS1F11_save));
            TSV_NAME_LIST name_list = new TSV_NAME_LIST();
            if (end_status >= 0)
            {
                res = class_S1F11.DecodeS1F12(ref rsmsg, ref name_list);
                // A reply that fails to decode is reported as end_status -1.
                if (res < 0) end_status = -1;
            }

            // The class handler receives save_ptr itself rather than upara, and the block is freed
            // once that handler returns.
            if (save_data.callback_class == null)
            {
                save_data.callback_app(end_status, name_list, save_data.upara);
            } else
            {
                save_data.callback_class(end_status, name_list, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }


        public int SendS1F11_wait(TVID_LIST list, ref TSV_NAME_LIST vlist)
        {

            // Both arguments are checked before any encoding or allocation, so a null returns -1
            // with nothing to clean up.
            if (list == null || vlist == null) return -1;

            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            int res = class_S1F11.EncodeS1F11(ref smsg, list);
            if (res < 0) return -1;

            // send_req writes the reply message into this buffer, so it is sized as one DSHMSG.
            IntPtr rsp_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9601);
            res = MsgSendReq.send_req(ref smsg, rsp_ptr, 9, null, IntPtr.Zero);

            // On a failed send the negative send_req result is returned and vlist is not touched;
            // on success the DecodeS1F12 result is returned.
            if (res >= 0)
            {
                rsmsg = (DSHMSG)Marshal.PtrToStructure(rsp_ptr, typeof(DSHMSG));
                res = class_S1F11.DecodeS1F12(ref rsmsg, ref vlist);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG (ref smsg);

            DSH_Malloc.FreeMemory(rsp_ptr);
            return res;
        }
    }
}
