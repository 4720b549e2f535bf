/*
 * Sends an S6F11 event report for a collection event, either asynchronously or by blocking for the
 * reply. Every path looks the event up with EngAPI.M_CE and returns -1 for an unknown event. A
 * disabled event returns 1 and nothing is sent. Otherwise the path encodes with
 * class_S6F11.EncodeS6F11 and passes the message to MsgSendReq.send_req. The asynchronous paths
 * share callback_S6F11, which reads the acknowledge byte, calls the stored callback and frees the
 * unmanaged save block.
 */
namespace CYVADOR
{
    using System.Runtime.InteropServices;
    using System;

    public class class_SendS6F11
    {
        /// <summary>
        /// A static field, so each asynchronous send passes the same delegate instance and it stays
        /// referenced while replies are outstanding.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S6F11 = new class_CALLBACK.callback_send_rsp(class_SendS6F11.callback_S6F11);

        /// <summary>
        /// save_ptr must point to a TS6F11_save layout, because callback_S6F11 reads and frees it.
        /// On the early returns, and when the send is refused, this overload leaves the block to
        /// the caller.
        /// </summary>
        public int SendS6F11(uint ceid, nint save_ptr)
        {
            int ret = 0;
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
            ret = class_S6F11.EncodeS6F11(ref smsg, ceid);
            if (ret < 0)
            {
                return -1;
            }
            ret = this.SendS6F11_go(ref smsg, save_ptr);
            return ret;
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
            int ret = class_S6F11.EncodeS6F11(ref smsg, ceid);
            if (ret < 0)
            {
                return -1;
            }
            class_struct.TS6F11_save save = new class_struct.TS6F11_save();
            save.callback_app = callback;
            save.upara = upara;
            save.ceid = ceid;
            // From here the block belongs to the pending request and callback_S6F11 frees it, so
            // it is freed below only when send_req refuses the message.
            nint save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 9340);
            Marshal.StructureToPtr(save, save_ptr, false);
            ret = this.SendS6F11_go(ref smsg, save_ptr);
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(save_ptr);
            }
            return ret;
        }

        /// <summary>
        /// smsg is freed right after send_req whatever the result, so callers must not reuse it.
        /// </summary>
        public int SendS6F11_go(ref DSHMSG smsg, nint save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 8, cback_S6F11, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        private static int callback_S6F11(ref DSHMSG rsmsg, int end_status, nint save_ptr)
        {
            // Unlike the other callbacks, the acknowledge is read even when end_status is already
            // negative, so ack stays 0 on a failed send.
            class_struct.TS6F11_save save = (class_struct.TS6F11_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS6F11_save));
            HSMS.D_InitItemGet(ref rsmsg);
            int ret = 0;
            int ack = 0;
            ret = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref ack, 1);
            if (ret < 0)
            {
                end_status = -1;
            }
            // The class callback receives the raw save_ptr, which is freed as soon as it returns,
            // so it must not keep the pointer.
            if (save.callback_class == null)
            {
                save.callback_app(end_status, ack, save.ceid, save.upara);
            }
            else
            {
                save.callback_class(end_status, ack, save.ceid, save_ptr);
            }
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
            int ret = class_S6F11.EncodeS6F11(ref smsg, ceid);
            if (ret < 0)
            {
                return -1;
            }
            // Reply buffer: send_req with no callback leaves the reply message here on success,
            // and it is copied out and decoded into ack6. The result is the decode result, or
            // send_req's negative result on failure.
            nint ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9341);
            ret = MsgSendReq.send_req(ref smsg, ptr, 8, null, IntPtr.Zero);
            if (ret >= 0)
            {
                rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                ret = class_S5F1.DecodeS5F2(ref rsmsg, ref ack6);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(ptr);
            return ret;
        }
    }
}
