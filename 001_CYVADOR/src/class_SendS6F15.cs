/*
 * Sends an S6F15 request for a collection event and delivers the TCE_CONTENT decoded from the
 * S6F16 reply. The asynchronous overloads encode with class_S6F15.EncodeS6F15 and send through
 * SendS6F15_go. They leave the caller's callback and upara in an unmanaged TS6F15_save block.
 * callback_S6F15 decodes the reply, calls back and frees that block. SendS6F15_wait instead blocks
 * and decodes into the caller's object.
 */
namespace CYVADOR
{
    using System;
    using System.Runtime.InteropServices;

    public class class_SendS6F15
    {
        public const int BUFF_SIZE = 1024;
        /// <summary>
        /// Static, so the same delegate instance is reused and stays referenced while replies are
        /// pending.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S6F15 = new class_CALLBACK.callback_send_rsp(class_SendS6F15.callback_S6F15);

        /// <summary>
        /// No event lookup is done before encoding. save_ptr must hold a TS6F15_save layout, since
        /// callback_S6F15 reads and frees it.
        /// </summary>
        public int SendS6F15(uint ceid, nint save_ptr)
        {
            DSHMSG smsg = new DSHMSG();
            int ret = class_S6F15.EncodeS6F15(ref smsg, ceid);
            if (ret < 0)
            {
                return -1;
            }
            ret = this.SendS6F15_go(ref smsg, save_ptr);
            return ret;
        }

        public int SendS6F15(uint ceid, class_CALLBACK.callback_S6F16 callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG();
            int ret = class_S6F15.EncodeS6F15(ref smsg, ceid);
            if (ret < 0)
            {
                return -1;
            }
            class_struct.TS6F15_save save = new class_struct.TS6F15_save();
            save.callback_app = callback;
            save.upara = upara;
            nint save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 0x25A7);
            Marshal.StructureToPtr(save, save_ptr, false);
            // If send_req refuses the message no reply callback will free the block, so it is
            // freed here.
            ret = this.SendS6F15_go(ref smsg, save_ptr);
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(save_ptr);
            }
            return ret;
        }

        public int SendS6F15_go(ref DSHMSG smsg, nint save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S6F15, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        public static int callback_S6F15(ref DSHMSG rsmsg, int end_status, nint save_ptr)
        {
            int ret = 0;
            TCE_CONTENT info = new TCE_CONTENT();
            class_struct.TS6F15_save save = (class_struct.TS6F15_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS6F15_save));
            // On a failed exchange the callback still runs, with the negative status and a freshly
            // constructed TCE_CONTENT. A decode failure turns the status into -1.
            if (end_status >= 0)
            {
                ret = class_S6F15.DecodeS6F16(ref rsmsg, ref info);
                if (ret < 0)
                {
                    end_status = -1;
                }
            }
            if (save.callback_class == null)
            {
                save.callback_app(end_status, info, save.upara);
            }
            else
            {
                save.callback_class(end_status, info, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        public int SendS6F15_wait(uint ceid, ref TCE_CONTENT info)
        {
            int ret = 0;
            // A null info is rejected with -1 before anything is encoded, since the reply is
            // decoded into it.
            if (info == null)
            {
                return -1;
            }
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            ret = class_S6F15.EncodeS6F15(ref smsg, ceid);
            if (ret < 0)
            {
                return -1;
            }
            // On success send_req leaves the reply message in this buffer. It is decoded into
            // info, and then the reply, smsg and the buffer are freed.
            nint ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x2589);
            ret = MsgSendReq.send_req(ref smsg, ptr, 9, null, IntPtr.Zero);
            if (ret >= 0)
            {
                rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                ret = class_S6F15.DecodeS6F16(ref rsmsg, ref info);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(ptr);
            return ret;
        }
    }
}
