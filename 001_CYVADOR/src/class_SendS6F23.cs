/*
 * Sends an S6F23 request carrying rsdc and reports the one-byte acknowledge from the S6F24 reply.
 * It does this either asynchronously through callback_S6F23 or by blocking in SendS6F23_wait. The
 * asynchronous paths keep the callback and upara in an unmanaged TS6F23_save block, which the
 * callback reads, passes on and frees.
 */
namespace CYVADOR
{
    using System;
    using System.Runtime.InteropServices;

    public class class_SendS6F23
    {
        private static class_CALLBACK.callback_send_rsp cback_S6F23 = new class_CALLBACK.callback_send_rsp(class_SendS6F23.callback_S6F23);

        /// <summary>
        /// save_ptr must hold a TS6F23_save layout, since callback_S6F23 reads and frees it.
        /// </summary>
        public int SendS6F23(int rsdc, nint save_ptr)
        {
            DSHMSG smsg = new DSHMSG();
            class_S6F23.EncodeS6F23(ref smsg, rsdc);
            int ret = this.SendS6F23_go(ref smsg, save_ptr);
            return ret;
        }

        public int SendS6F23(int rsdc, class_CALLBACK.callback_S6F24 callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG();
            class_S6F23.EncodeS6F23(ref smsg, rsdc);
            class_struct.TS6F23_save save = new class_struct.TS6F23_save();
            save.callback_app = callback;
            save.upara = upara;
            // Owned by the pending request from here. It is freed below only if send_req refuses
            // the message, because no callback will then run.
            nint save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 0x258A);
            Marshal.StructureToPtr(save, save_ptr, false);
            int ret = this.SendS6F23_go(ref smsg, save_ptr);
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(save_ptr);
            }
            return ret;
        }

        public int SendS6F23_go(ref DSHMSG smsg, nint save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S6F23, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        private static int callback_S6F23(ref DSHMSG rsmsg, int end_status, nint save_ptr)
        {
            int status = 0;
            // Starts at 1, so a failed exchange reports ack 1 together with the negative
            // end_status.
            int ack = 1;
            class_struct.TS6F23_save save = (class_struct.TS6F23_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS6F23_save));
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                status = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref ack, 1);
                if (status < 0)
                {
                    end_status = -1;
                }
            }
            // Without a class callback, the application callback gets upara. Otherwise the class
            // callback gets save_ptr, which is freed right after it returns.
            if (save.callback_class == null)
            {
                save.callback_app(end_status, ack, save.upara);
            }
            else
            {
                save.callback_class(end_status, ack, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        public int SendS6F23_wait(int rsdc, ref int ack)
        {
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            class_S6F23.EncodeS6F23(ref smsg, rsdc);
            // send_req with no callback leaves the reply message in this buffer on success. The
            // result is DecodeS6F24's result there, else send_req's negative result.
            nint ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x258C);
            int ret = MsgSendReq.send_req(ref smsg, ptr, 9, null, IntPtr.Zero);
            if (ret >= 0)
            {
                rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                ret = class_S6F23.DecodeS6F24(ref rsmsg, ref ack);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(ptr);
            return ret;
        }
    }
}
