/*
 * Sends an S16F11 request built from a TPRJ_INFO and returns the decoded S16F12 reply as a
 * TPRJ_ERR_INFO, either to a callback or to a waiting caller. Each overload taking a prjid string
 * looks the record up through EngAPI.M_PRJ.get_TPRJ_INFO and returns -1 if none is found.
 * Otherwise it calls the matching TPRJ_INFO overload. On the callback route, a DSH_Malloc block
 * carries the delegate and upara through send_req to callback_S16F11, which decodes the reply,
 * calls the delegate and frees the block. SendS16F11_wait reads the reply from a buffer handed to
 * send_req.
 */
namespace CYVADOR
{
    using System;
    using System.Runtime.InteropServices;

    public class class_SendS16F11
    {
        /// <summary>
        /// One static delegate instance serves every send and remains reachable while replies are
        /// outstanding.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S16F11 = new class_CALLBACK.callback_send_rsp(class_SendS16F11.callback_S16F11);

        public int SendS16F11(string prjid, IntPtr save_ptr)
        {
            TPRJ_INFO prj_info = new TPRJ_INFO();
            prj_info = EngAPI.M_PRJ.get_TPRJ_INFO(prjid);
            // An unknown prjid fails with -1 before anything is encoded, so save_ptr stays with
            // the caller.
            if (prj_info == null)
            {
                return -1;
            }
            return this.SendS16F11(prj_info, save_ptr);
        }

        /// <summary>
        /// save_ptr must be a DSH_Malloc block laid out as TS16F11_save, since the callback
        /// reads and frees it.
        /// </summary>
        public int SendS16F11(TPRJ_INFO info, IntPtr save_ptr)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            // Neither an encode error nor a negative SendS16F11_go result frees save_ptr, which
            // leaves it to the caller in both cases.
            if ((ret = class_S16F11.EncodeS16F11(ref smsg, info)) < 0)
            {
                return -1;
            }
            return this.SendS16F11_go(ref smsg, save_ptr);
        }

        public int SendS16F11(string prjid, class_CALLBACK.callback_S16F12 callback, uint upara)
        {
            TPRJ_INFO prj_info = new TPRJ_INFO();
            prj_info = EngAPI.M_PRJ.get_TPRJ_INFO(prjid);
            if (prj_info == null)
            {
                return -1;
            }
            return this.SendS16F11(prj_info, callback, upara);
        }

        public int SendS16F11(TPRJ_INFO info, class_CALLBACK.callback_S16F12 callback, uint upara)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            if ((ret = class_S16F11.EncodeS16F11(ref smsg, info)) < 0)
            {
                return -1;
            }
            class_struct.TS16F11_save save = new class_struct.TS16F11_save();
            save.callback_app = callback;
            save.upara = upara;
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 0x2422);
            // false since the fresh block has no earlier structure to release.
            Marshal.StructureToPtr(save, save_ptr, false);
            // Only a negative send result frees the block here; after a successful send, the
            // callback owns it.
            if ((ret = this.SendS16F11_go(ref smsg, save_ptr)) < 0)
            {
                DSH_Malloc.FreeMemory(save_ptr);
            }
            return ret;
        }

        public int SendS16F11_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 14, cback_S16F11, save_ptr);
            // The request is released on every result, so smsg cannot be sent again.
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        private static int callback_S16F11(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            class_struct.TS16F11_save save = (class_struct.TS16F11_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS16F11_save));
            TPRJ_ERR_INFO prj_info = new TPRJ_ERR_INFO();
            if (end_status >= 0)
            {
                int ret;
                HSMS.D_InitItemGet(ref rsmsg);
                // If decoding fails, the delegate is still called, with end_status set to -1.
                if ((ret = class_S16F11.DecodeS16F12(ref rsmsg, ref prj_info)) < 0)
                {
                    end_status = -1;
                }
            }
            // Without callback_class, the app delegate gets the saved upara. callback_class
            // instead receives the block pointer, which is freed right after it returns, and the
            // method returns 0 either way.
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

        public int SendS16F11_wait(string prjid, ref TPRJ_ERR_INFO rsp_info)
        {
            TPRJ_INFO prj_info = new TPRJ_INFO();
            prj_info = EngAPI.M_PRJ.get_TPRJ_INFO(prjid);
            if (prj_info == null)
            {
                return -1;
            }
            return this.SendS16F11_wait(prj_info, ref rsp_info);
        }

        public int SendS16F11_wait(TPRJ_INFO info, ref TPRJ_ERR_INFO rsp_info)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            if ((ret = class_S16F11.EncodeS16F11(ref smsg, info)) < 0)
            {
                return -1;
            }
            // send_req is given this DSHMSG-sized buffer and no callback, and the reply is copied
            // out of it below.
            IntPtr ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x242c);
            if ((ret = MsgSendReq.send_req(ref smsg, ptr, 14, null, IntPtr.Zero)) >= 0)
            {
                rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                // ret becomes the decoder's result. After a failed send it keeps send_req's
                // negative value, and no reply is read or freed.
                ret = class_S16F11.DecodeS16F12(ref rsmsg, ref rsp_info);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(ptr);
            return ret;
        }
    }
}
