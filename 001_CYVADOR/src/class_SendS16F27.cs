/*
 * Sends an S16F27 request encoded from a TCJ_CMD_INFO and returns the decoded S16F28 reply as a
 * TCJ_CMD_ERR_INFO, through a callback or by waiting. The callback overload packs the delegate and
 * upara into a DSH_Malloc block. SendS16F27_go passes that block and callback_S16F27 to
 * MsgSendReq.send_req, then frees the request. callback_S16F27 decodes the reply, calls a delegate
 * and frees the block. SendS16F27_wait gives send_req a reply buffer in place of a callback.
 */
namespace CYVADOR
{
    using System;
    using System.Runtime.InteropServices;

    public class class_SendS16F27
    {
        /// <summary>
        /// Static, so one delegate is reused by each send and stays reachable while replies are
        /// pending.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S16F27 = new class_CALLBACK.callback_send_rsp(class_SendS16F27.callback_S16F27);

        /// <summary>
        /// save_ptr must be a DSH_Malloc block in TS16F27_save layout, since the callback
        /// reads and frees it.
        /// </summary>
        public int SendS16F27(TCJ_CMD_INFO info, IntPtr save_ptr)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            // The caller keeps ownership of save_ptr when encoding fails or SendS16F27_go returns
            // a negative value, since neither path frees it.
            if ((ret = class_S16F27.EncodeS16F27(ref smsg, info)) < 0)
            {
                return -1;
            }
            return this.SendS16F27_go(ref smsg, save_ptr);
        }

        public int SendS16F27(TCJ_CMD_INFO info, class_CALLBACK.callback_S16F28 callback, uint upara)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            if ((ret = class_S16F27.EncodeS16F27(ref smsg, info)) < 0)
            {
                return -1;
            }
            class_struct.TS16F27_save save = new class_struct.TS16F27_save();
            save.callback_app = callback;
            save.upara = upara;
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 0x2422);
            // false because the freshly allocated block holds no earlier structure.
            Marshal.StructureToPtr(save, save_ptr, false);
            // The block is freed here only after a failed send; a successful send hands it to
            // callback_S16F27.
            if ((ret = this.SendS16F27_go(ref smsg, save_ptr)) < 0)
            {
                DSH_Malloc.FreeMemory(save_ptr);
            }
            return ret;
        }

        public int SendS16F27_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 14, cback_S16F27, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        private static int callback_S16F27(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            class_struct.TS16F27_save save = (class_struct.TS16F27_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS16F27_save));
            TCJ_CMD_ERR_INFO tcj_cmd_err_info = new TCJ_CMD_ERR_INFO();
            // A negative end_status skips decoding, and the delegate gets an empty
            // TCJ_CMD_ERR_INFO with that status.
            if (end_status >= 0)
            {
                int ret;
                HSMS.D_InitItemGet(ref rsmsg);
                if ((ret = class_S16F27.DecodeS16F28(ref rsmsg, ref tcj_cmd_err_info)) < 0)
                {
                    // Decode errors become end_status -1; the callback always returns 0.
                    end_status = -1;
                }
            }
            if (save.callback_class == null)
            {
                save.callback_app(end_status, tcj_cmd_err_info, save.upara);
            }
            else
            {
                save.callback_class(end_status, tcj_cmd_err_info, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        public int SendS16F27_wait(TCJ_CMD_INFO info, ref TCJ_CMD_ERR_INFO rsp_info)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            if ((ret = class_S16F27.EncodeS16F27(ref smsg, info)) < 0)
            {
                return -1;
            }
            // A DSHMSG-sized buffer that send_req receives with no callback; the reply is copied
            // out of it only on a non-negative result.
            IntPtr ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x242c);
            if ((ret = MsgSendReq.send_req(ref smsg, ptr, 14, null, IntPtr.Zero)) >= 0)
            {
                rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                ret = class_S16F27.DecodeS16F28(ref rsmsg, ref rsp_info);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            // The request and the buffer are freed on every path past encoding; a failed send
            // returns send_req's own negative value.
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(ptr);
            return ret;
        }
    }
}
