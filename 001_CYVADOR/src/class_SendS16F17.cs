/*
 * Sends an S16F17 request encoded from a TPRJ_DEQ_INFO and returns the decoded S16F18 reply as a
 * TMPRJ_ERR_INFO, through a callback or by waiting. The callback overload packs the delegate and
 * upara into a DSH_Malloc block. SendS16F17_go passes that block and callback_S16F17 to
 * MsgSendReq.send_req, then frees the request. callback_S16F17 decodes the reply, invokes a
 * delegate and frees the block. SendS16F17_wait uses a reply buffer rather than a callback.
 */
namespace CYVADOR
{
    using System;
    using System.Runtime.InteropServices;

    public class class_SendS16F17
    {
        /// <summary>
        /// Held statically so every send shares one delegate, and it stays reachable while replies
        /// are pending.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S16F17 = new class_CALLBACK.callback_send_rsp(class_SendS16F17.callback_S16F17);

        /// <summary>
        /// save_ptr must be a DSH_Malloc block in TS16F17_save layout, because the callback
        /// reads and frees it.
        /// </summary>
        public int SendS16F17(TPRJ_DEQ_INFO list, IntPtr save_ptr)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            // save_ptr is not freed on an encode error or on a negative SendS16F17_go result, so
            // it remains the caller's to free.
            if ((ret = class_S16F17.EncodeS16F17(ref smsg, list)) < 0)
            {
                return -1;
            }
            return this.SendS16F17_go(ref smsg, save_ptr);
        }

        public int SendS16F17(TPRJ_DEQ_INFO list, class_CALLBACK.callback_S16F18 callback, uint upara)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            if ((ret = class_S16F17.EncodeS16F17(ref smsg, list)) < 0)
            {
                return -1;
            }
            class_struct.TS16F17_save save = new class_struct.TS16F17_save();
            save.callback_app = callback;
            save.upara = upara;
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 0x2422);
            // false: the block was just allocated, so there is no old structure to release.
            Marshal.StructureToPtr(save, save_ptr, false);
            // A negative result frees the block here; any other result leaves it to
            // callback_S16F17.
            if ((ret = this.SendS16F17_go(ref smsg, save_ptr)) < 0)
            {
                DSH_Malloc.FreeMemory(save_ptr);
            }
            return ret;
        }

        public int SendS16F17_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 14, cback_S16F17, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        private static int callback_S16F17(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            class_struct.TS16F17_save save = (class_struct.TS16F17_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS16F17_save));
            TMPRJ_ERR_INFO tmprj_err_info = new TMPRJ_ERR_INFO();
            if (end_status >= 0)
            {
                int ret;
                HSMS.D_InitItemGet(ref rsmsg);
                if ((ret = class_S16F17.DecodeS16F18(ref rsmsg, ref tmprj_err_info)) < 0)
                {
                    // A decode failure becomes end_status -1, and the delegate still runs with
                    // tmprj_err_info.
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

        public int SendS16F17_wait(TPRJ_DEQ_INFO list, ref TMPRJ_ERR_INFO rsp_info)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            if ((ret = class_S16F17.EncodeS16F17(ref smsg, list)) < 0)
            {
                return -1;
            }
            IntPtr ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x242c);
            if ((ret = MsgSendReq.send_req(ref smsg, ptr, 14, null, IntPtr.Zero)) >= 0)
            {
                rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                ret = class_S16F17.DecodeS16F18(ref rsmsg, ref rsp_info);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            // The request and the reply buffer are both released whether or not send_req
            // succeeded; the reply message is freed only when one was read.
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(ptr);
            return ret;
        }
    }
}
