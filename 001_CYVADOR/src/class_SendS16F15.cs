/*
 * Sends an S16F15 request encoded from a TPRJ_LIST and returns the decoded S16F16 reply as a
 * TMPRJ_ERR_INFO, by callback or by waiting. The callback overload saves the delegate and upara in
 * a DSH_Malloc block. SendS16F15_go hands that block with callback_S16F15 to MsgSendReq.send_req
 * and frees the request. callback_S16F15 decodes the reply, calls one delegate and frees the
 * block. SendS16F15_wait supplies a reply buffer instead of a callback.
 */
namespace CYVADOR
{
    using System;
    using System.Runtime.InteropServices;

    public class class_SendS16F15
    {
        /// <summary>
        /// Static, so the same delegate is used for each send and cannot be collected while replies
        /// are pending.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S16F15 = new class_CALLBACK.callback_send_rsp(class_SendS16F15.callback_S16F15);

        /// <summary>
        /// save_ptr must be a DSH_Malloc block in TS16F15_save layout, since the callback
        /// reads and frees it.
        /// </summary>
        public int SendS16F15(TPRJ_LIST list, IntPtr save_ptr)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            // If encoding fails, or SendS16F15_go returns a negative value, the caller still owns
            // save_ptr and must free it.
            if ((ret = class_S16F15.EncodeS16F15(ref smsg, list)) < 0)
            {
                return -1;
            }
            return this.SendS16F15_go(ref smsg, save_ptr);
        }

        public int SendS16F15(TPRJ_LIST list, class_CALLBACK.callback_S16F16 callback, uint upara)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            if ((ret = class_S16F15.EncodeS16F15(ref smsg, list)) < 0)
            {
                return -1;
            }
            class_struct.TS16F15_save save = new class_struct.TS16F15_save();
            save.callback_app = callback;
            save.upara = upara;
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 0x2422);
            Marshal.StructureToPtr(save, save_ptr, false);
            // The block is freed here only if the send fails; on success, callback_S16F15 frees
            // it.
            if ((ret = this.SendS16F15_go(ref smsg, save_ptr)) < 0)
            {
                DSH_Malloc.FreeMemory(save_ptr);
            }
            return ret;
        }

        public int SendS16F15_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 14, cback_S16F15, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        private static int callback_S16F15(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            class_struct.TS16F15_save save = (class_struct.TS16F15_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS16F15_save));
            TMPRJ_ERR_INFO tmprj_err_info = new TMPRJ_ERR_INFO();
            // A negative end_status skips decoding, so the delegate gets an empty TMPRJ_ERR_INFO
            // along with that status.
            if (end_status >= 0)
            {
                int ret;
                HSMS.D_InitItemGet(ref rsmsg);
                if ((ret = class_S16F15.DecodeS16F16(ref rsmsg, ref tmprj_err_info)) < 0)
                {
                    // Decode errors are passed on as end_status -1; the callback itself always
                    // returns 0.
                    end_status = -1;
                }
            }
            if (save.callback_class == null)
            {
                save.callback_app(end_status, tmprj_err_info, save.upara);
            }
            else
            {
                save.callback_class(end_status, tmprj_err_info, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        public int SendS16F15_wait(TPRJ_LIST list, ref TMPRJ_ERR_INFO rsp_info)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            if ((ret = class_S16F15.EncodeS16F15(ref smsg, list)) < 0)
            {
                return -1;
            }
            // send_req gets this DSHMSG-sized buffer and no callback; the reply is read from it
            // only when send_req returns non-negative.
            IntPtr ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x242c);
            if ((ret = MsgSendReq.send_req(ref smsg, ptr, 14, null, IntPtr.Zero)) >= 0)
            {
                rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                ret = class_S16F15.DecodeS16F16(ref rsmsg, ref rsp_info);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            // The request and the buffer are released on every path past encoding, and a failed
            // send returns send_req's own negative value.
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(ptr);
            return ret;
        }
    }
}
