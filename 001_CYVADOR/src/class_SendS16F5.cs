/*
 * Sends an S16F5 request encoded from a TPRJ_CMD_INFO and returns the decoded S16F6 reply as a
 * TPRJ_ERR_INFO, by callback or by waiting. The callback overload saves the delegate and upara in
 * a DSH_Malloc block. SendS16F5_go gives that block with callback_S16F5 to MsgSendReq.send_req and
 * releases the request. callback_S16F5 decodes the reply, calls a delegate and frees the block.
 * SendS16F5_wait supplies a reply buffer rather than a callback.
 */
namespace CYVADOR
{
    using System;
    using System.Runtime.InteropServices;

    public class class_SendS16F5
    {
        /// <summary>
        /// Kept static so the same delegate serves every send and is not collected while replies
        /// are pending.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S16F5 = new class_CALLBACK.callback_send_rsp(class_SendS16F5.callback_S16F5);

        /// <summary>
        /// save_ptr must be a DSH_Malloc block in TS16F5_save layout, since the callback reads
        /// and frees it.
        /// </summary>
        public int SendS16F5(TPRJ_CMD_INFO info, IntPtr save_ptr)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            // Neither an encode error nor a negative SendS16F5_go result frees save_ptr, so the
            // caller must free it then.
            if ((ret = class_S16F5.EncodeS16F5(ref smsg, info)) < 0)
            {
                return -1;
            }
            return this.SendS16F5_go(ref smsg, save_ptr);
        }

        public int SendS16F5(TPRJ_CMD_INFO info, class_CALLBACK.callback_S16F6 callback, uint upara)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            if ((ret = class_S16F5.EncodeS16F5(ref smsg, info)) < 0)
            {
                return -1;
            }
            class_struct.TS16F5_save save = new class_struct.TS16F5_save();
            save.callback_app = callback;
            save.upara = upara;
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 0x2422);
            Marshal.StructureToPtr(save, save_ptr, false);
            // Only a negative send result frees the block here; on success, callback_S16F5 frees
            // it.
            if ((ret = this.SendS16F5_go(ref smsg, save_ptr)) < 0)
            {
                DSH_Malloc.FreeMemory(save_ptr);
            }
            return ret;
        }

        public int SendS16F5_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 14, cback_S16F5, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        private static int callback_S16F5(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            class_struct.TS16F5_save save = (class_struct.TS16F5_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS16F5_save));
            TPRJ_ERR_INFO prj_info = new TPRJ_ERR_INFO();
            if (end_status >= 0)
            {
                int ret;
                HSMS.D_InitItemGet(ref rsmsg);
                if ((ret = class_S16F5.DecodeS16F6(ref rsmsg, ref prj_info)) < 0)
                {
                    // A reply that fails to decode is reported as end_status -1, and the delegate
                    // is still called.
                    end_status = -1;
                }
            }
            // Without callback_class, callback_app gets the saved upara; otherwise callback_class
            // gets the block pointer, which is freed once it returns.
            if (save.callback_class == null)
            {
                save.callback_app(end_status, prj_info, save.upara);
            }
            else
            {
                save.callback_class(end_status, prj_info, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        public int SendS16F5_wait(TPRJ_CMD_INFO info, ref TPRJ_ERR_INFO rsp_info)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            if ((ret = class_S16F5.EncodeS16F5(ref smsg, info)) < 0)
            {
                return -1;
            }
            IntPtr ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x242c);
            if ((ret = MsgSendReq.send_req(ref smsg, ptr, 14, null, IntPtr.Zero)) >= 0)
            {
                rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                // ret is the decoder's result after a successful send, so an undecodable reply
                // still returns negative.
                ret = class_S16F5.DecodeS16F6(ref rsmsg, ref rsp_info);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(ptr);
            return ret;
        }
    }
}
