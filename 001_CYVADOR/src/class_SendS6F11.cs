namespace CYVADOR
{
    using System.Runtime.InteropServices;
    using System;

    /// <summary>
    /// Sends an event report for a collection event and delivers the host's acknowledge either to a
    /// callback or to the waiting caller.
    /// </summary>
    public class class_SendS6F11
    {
        /// <summary>
        /// Held in a static field so the delegate passed to the sender stays reachable until every
        /// pending reply has been delivered.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S6F11 = new class_CALLBACK.callback_send_rsp(class_SendS6F11.callback_S6F11);

        /// <summary>
        /// Caller supplies its own save block, so the callback frees that block; returns -1 for an
        /// unknown event, 1 when the event is disabled and nothing is sent.
        /// </summary>
        public int SendS6F11(uint ceid, nint save_ptr)
        {
            int num = 0;
            TCE_INFO tce_info = EngAPI.M_CE.get_TCE_INFO(ceid);
            if (tce_info == null)
            {
                return -1;
            }
            // A disabled event is not an error: 1 tells the caller the report was skipped.
            if (!tce_info.enabled)
            {
                return 1;
            }
            DSHMSG smsg = new DSHMSG();
            num = class_S6F11.EncodeS6F11(ref smsg, ceid);
            if (num < 0)
            {
                return -1;
            }
            num = this.SendS6F11_go(ref smsg, save_ptr);
            return num;
        }

        public int SendS6F11(uint ceid, class_CALLBACK.callback_S6F12 callback, uint upara)
        {
            TCE_INFO tce_info = EngAPI.M_CE.get_TCE_INFO(ceid);
            if (tce_info == null)
            {
                return -1;
            }
            if (!tce_info.enabled)
            {
                return 1;
            }
            DSHMSG smsg = new DSHMSG();
            int num = class_S6F11.EncodeS6F11(ref smsg, ceid);
            if (num < 0)
            {
                return -1;
            }
            // The callback and its user value are copied into unmanaged memory so they survive
            // until the reply arrives on another call path.
            class_struct.TS6F11_save ts = new class_struct.TS6F11_save();
            ts.callback_app = callback;
            ts.upara = upara;
            ts.ceid = ceid;
            nint p = DSH_Malloc.AllocMem(Marshal.SizeOf(ts), 9340);
            Marshal.StructureToPtr(ts, p, false);
            num = this.SendS6F11_go(ref smsg, p);
            // The callback frees the block only after a send is accepted, so a rejected send must
            // free it here or it leaks.
            if (num < 0)
            {
                DSH_Malloc.FreeMemory(p);
            }
            return num;
        }

        /// <summary>
        /// The encoded message is freed right after the send request in both outcomes, so the
        /// caller must not reuse smsg afterwards.
        /// </summary>
        public int SendS6F11_go(ref DSHMSG smsg, nint save_ptr)
        {
            int num = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 8, cback_S6F11, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return num;
        }

        private static int callback_S6F11(ref DSHMSG rsmsg, int end_status, nint save_ptr)
        {
            // Unlike the other callbacks, the acknowledge is read even when end_status is already
            // negative, so p stays 0 on a failed send.
            class_struct.TS6F11_save ts = (class_struct.TS6F11_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS6F11_save));
            HSMS.D_InitItemGet(ref rsmsg);
            int num = 0;
            int p = 0;
            num = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref p, 1);
            if (num < 0)
            {
                end_status = -1;
            }
            // callback_class takes precedence; callback_app is used only when no class callback
            // was stored.
            if (ts.callback_class == null)
            {
                ts.callback_app(end_status, p, ts.ceid, ts.upara);
            }
            else
            {
                ts.callback_class(end_status, p, ts.ceid, save_ptr);
            }
            // The save block is freed after the application callback returns, so the callback must
            // not keep save_ptr.
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        public int SendS6F11_wait(uint ceid, ref int ack6)
        {
            TCE_INFO tce_info = EngAPI.M_CE.get_TCE_INFO(ceid);
            if (tce_info == null)
            {
                return -1;
            }
            if (!tce_info.enabled)
            {
                return 1;
            }
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            int num = class_S6F11.EncodeS6F11(ref smsg, ceid);
            if (num < 0)
            {
                return -1;
            }
            // Buffer for the reply message; the reply is copied out, decoded, and both messages
            // and the buffer are freed before returning.
            nint p = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9341);
            num = MsgSendReq.send_req(ref smsg, p, 8, null, (nint) IntPtr.Zero);
            if (num >= 0)
            {
                rsmsg = (DSHMSG) Marshal.PtrToStructure(p, typeof(DSHMSG));
                // The reply acknowledge is decoded with the S5F2 decoder.
                num = class_S5F1.DecodeS5F2(ref rsmsg, ref ack6);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(p);
            return num;
        }
    }
}
