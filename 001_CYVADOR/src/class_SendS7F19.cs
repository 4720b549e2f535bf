namespace CYVADOR
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// Requests the list of current process programs from the host and returns the decoded id list.
    /// </summary>
    public class class_SendS7F19
    {
        private static class_CALLBACK.callback_send_rsp cback_S7F19 = new class_CALLBACK.callback_send_rsp(class_SendS7F19.callback_rsp);

        public int SendS7F19(nint save_ptr)
        {
            int num;
            DSHMSG smsg = new DSHMSG();
            class_S7F19.EncodeS7F19(ref smsg);
            num = this.SendS7F19_go(ref smsg, save_ptr);
            return num;
        }

        public int SendS7F19(class_CALLBACK.callback_S7F20 callback, uint upara)
        {
            int num;
            DSHMSG smsg = new DSHMSG();
            class_S7F19.EncodeS7F19(ref smsg);
            class_struct.TS7F19_save ts = new class_struct.TS7F19_save();
            ts.callback_app = callback;
            ts.upara = upara;
            nint p = DSH_Malloc.AllocMem(Marshal.SizeOf(ts), 0x2490);
            Marshal.StructureToPtr(ts, p, false);
            num = this.SendS7F19_go(ref smsg, p);
            if (num < 0)
            {
                DSH_Malloc.FreeMemory(p);
            }
            return num;
        }

        public int SendS7F19_go(ref DSHMSG smsg, nint save_ptr)
        {
            int num = MsgSendReq.send_req(ref smsg, (nint) 0, 9, cback_S7F19, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return num;
        }

        private static int callback_rsp(ref DSHMSG rsmsg, int end_status, nint save_ptr)
        {
            class_struct.TS7F19_save ts = (class_struct.TS7F19_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS7F19_save));
            int num = 0;
            // A new empty list is passed to the callback when the exchange or the decode fails.
            TPPID_LIST lists = new TPPID_LIST();
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                // A decode failure turns the outcome into end_status -1 but the partly filled list
                // is still delivered.
                num = class_S7F19.DecodeS7F20(ref rsmsg, ref lists);
                if (num < 0)
                {
                    end_status = -1;
                }
            }
            if (ts.callback_class == null)
            {
                ts.callback_app(end_status, lists, ts.upara);
            }
            else
            {
                ts.callback_class(end_status, lists, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        /// <summary>
        /// list is overwritten by the decoded reply only when the send succeeds.
        /// </summary>
        public int SendS7F19_wait(ref TPPID_LIST list)
        {
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            int num = class_S7F19.EncodeS7F19(ref smsg);
            if (num < 0)
            {
                return -1;
            }
            nint p = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x24B9);
            num = MsgSendReq.send_req(ref smsg, p, 9, null, (nint) 0);
            if (num >= 0)
            {
                rsmsg = (DSHMSG) Marshal.PtrToStructure(p, typeof(DSHMSG));
                num = class_S7F19.DecodeS7F20(ref rsmsg, ref list);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(p);
            return num;
        }
    }
}
