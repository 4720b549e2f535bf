/*
 * Requests the content of one report ID with an S6F19 message and returns the TRP_CONTENT decoded
 * from the S6F20 reply. The asynchronous overloads encode with class_S6F19.EncodeS6F19 and send
 * through SendS6F19_go. They leave an unmanaged TS6F19_save block, which callback_S6F19 uses to
 * decode, call back and then free. SendS6F19_wait sends, waits and decodes into the caller's
 * object.
 */
namespace CYVADOR
{
    using System;
    using System.Runtime.InteropServices;

    public class class_SendS6F19
    {
        public const int BUFF_SIZE = 1024;
        /// <summary>
        /// Static so every send reuses one delegate instance that stays referenced while replies
        /// are pending.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S6F19 = new class_CALLBACK.callback_send_rsp(class_SendS6F19.callback_S6F19);

        /// <summary>
        /// save_ptr must hold a TS6F19_save layout including rpid, since callback_S6F19 decodes
        /// with the stored rpid and then frees the block.
        /// </summary>
        public int SendS6F19(uint rpid, nint save_ptr)
        {
            DSHMSG smsg = new DSHMSG();
            int ret = class_S6F19.EncodeS6F19(ref smsg, rpid);
            if (ret < 0)
            {
                return -1;
            }
            ret = this.SendS6F19_go(ref smsg, save_ptr);
            return ret;
        }

        public int SendS6F19(uint rpid, class_CALLBACK.callback_S6F20 callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG();
            int ret = class_S6F19.EncodeS6F19(ref smsg, rpid);
            if (ret < 0)
            {
                return -1;
            }
            class_struct.TS6F19_save save = new class_struct.TS6F19_save();
            save.callback_app = callback;
            save.upara = upara;
            // Stored because the reply is decoded against the requested rpid, which the callback
            // can only get from this block.
            save.rpid = rpid;
            nint save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 0x25A7);
            Marshal.StructureToPtr(save, save_ptr, false);
            ret = this.SendS6F19_go(ref smsg, save_ptr);
            // A refused send means no callback will run to free the block, so it is freed here.
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(save_ptr);
            }
            return ret;
        }

        public int SendS6F19_go(ref DSHMSG smsg, nint save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S6F19, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        public static int callback_S6F19(ref DSHMSG rsmsg, int end_status, nint save_ptr)
        {
            int ret = 0;
            TRP_CONTENT info = new TRP_CONTENT();
            class_struct.TS6F19_save save = (class_struct.TS6F19_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS6F19_save));
            // A failed exchange skips decoding, and the callback gets the negative status and a
            // newly constructed TRP_CONTENT. A decode failure is reported as -1.
            if (end_status >= 0)
            {
                ret = class_S6F19.DecodeS6F20(ref rsmsg, save.rpid, ref info);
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

        public int SendS6F19_wait(uint rpid, ref TRP_CONTENT info)
        {
            int ret = 0;
            // A null info is rejected with -1 before encoding, since the reply is decoded into it.
            if (info == null)
            {
                return -1;
            }
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            ret = class_S6F19.EncodeS6F19(ref smsg, rpid);
            if (ret < 0)
            {
                return -1;
            }
            // On success send_req leaves the reply message here. It is decoded for the same rpid,
            // and then the reply, smsg and buffer are freed.
            nint ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x2589);
            ret = MsgSendReq.send_req(ref smsg, ptr, 9, null, IntPtr.Zero);
            if (ret >= 0)
            {
                rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                ret = class_S6F19.DecodeS6F20(ref rsmsg, rpid, ref info);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(ptr);
            return ret;
        }
    }
}
