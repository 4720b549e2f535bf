/*
 * Sends an S16F19 request that carries no caller data and returns the decoded S16F20 reply as a
 * TPRJ_STATE_LIST, by callback or by waiting. The callback overload stores the delegate and upara
 * in a DSH_Malloc block. SendS16F19_go gives that block and callback_S16F19 to MsgSendReq.send_req
 * and then frees the request. callback_S16F19 decodes the reply, calls a delegate and frees the
 * block. SendS16F19_wait passes a reply buffer instead.
 */
namespace CYVADOR
{
    using System;
    using System.Runtime.InteropServices;

    public class class_SendS16F19
    {
        /// <summary>
        /// Static, so one delegate covers every send and is not collected while replies are
        /// pending.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S16F19 = new class_CALLBACK.callback_send_rsp(class_SendS16F19.callback_S16F19);

        /// <summary>
        /// save_ptr must be a DSH_Malloc block in TS16F19_save layout, since the callback
        /// reads and frees it.
        /// </summary>
        public int SendS16F19(IntPtr save_ptr)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            // Only an encode error stops the send here; save_ptr then stays with the caller, as it
            // also does after a failed SendS16F19_go.
            if ((ret = class_S16F19.EncodeS16F19(ref smsg)) < 0)
            {
                return -1;
            }
            return this.SendS16F19_go(ref smsg, save_ptr);
        }

        public int SendS16F19(class_CALLBACK.callback_S16F20 callback, uint upara)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            if ((ret = class_S16F19.EncodeS16F19(ref smsg)) < 0)
            {
                return -1;
            }
            class_struct.TS16F19_save save = new class_struct.TS16F19_save();
            save.callback_app = callback;
            save.upara = upara;
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 0x2422);
            Marshal.StructureToPtr(save, save_ptr, false);
            if ((ret = this.SendS16F19_go(ref smsg, save_ptr)) < 0)
            {
                // Freed here only on a negative send result, because after a successful send
                // callback_S16F19 frees the block.
                DSH_Malloc.FreeMemory(save_ptr);
            }
            return ret;
        }

        public int SendS16F19_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 14, cback_S16F19, save_ptr);
            // smsg is freed after every send_req call, so each send needs a newly encoded message.
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        private static int callback_S16F19(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            class_struct.TS16F19_save save = (class_struct.TS16F19_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS16F19_save));
            TPRJ_STATE_LIST prj_state_list = new TPRJ_STATE_LIST();
            // Decoding runs only for a non-negative end_status; a decode failure sets end_status
            // to -1, and the delegate still runs.
            if (end_status >= 0)
            {
                int ret;
                HSMS.D_InitItemGet(ref rsmsg);
                if ((ret = class_S16F19.DecodeS16F20(ref rsmsg, ref prj_state_list)) < 0)
                {
                    end_status = -1;
                }
            }
            if (save.callback_class == null)
            {
                save.callback_app(end_status, prj_state_list, save.upara);
            }
            else
            {
                save.callback_class(end_status, prj_state_list, save_ptr);
            }
            // The block is freed after either delegate returns, so neither may keep save_ptr.
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        public int SendS16F19_wait(ref TPRJ_STATE_LIST rsp_info)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            if ((ret = class_S16F19.EncodeS16F19(ref smsg)) < 0)
            {
                return -1;
            }
            IntPtr ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x242c);
            if ((ret = MsgSendReq.send_req(ref smsg, ptr, 14, null, IntPtr.Zero)) >= 0)
            {
                rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                // ret is the decoder's result when the send succeeded, and otherwise send_req's
                // negative value.
                ret = class_S16F19.DecodeS16F20(ref rsmsg, ref rsp_info);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(ptr);
            return ret;
        }
    }
}
