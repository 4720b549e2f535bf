/*
 * Sends an S14F11 request built from a control job's stored TCJ_INFO and returns its S14F12 reply
 * either through a callback or by waiting for it. Every path first encodes with
 * class_S14F11.EncodeS14F11 and then hands the message to MsgSendReq.send_req. The asynchronous
 * overloads go through SendS14F11_go with the static callback_S14F11. That callback decodes the
 * reply and calls the application callback stored in an unmanaged save block. After a successful
 * send the save block belongs to the request and the callback frees it. The wait variants pass a
 * receive buffer and no callback. Negative results mean failure.
 */
using System;
using HSMS_LIB;
using System.Runtime.InteropServices;
using DS_MSG;
using DSHSENG;
using gi = global::HSMS_LIB.HSMS;

namespace CYVADOR
{
    public class class_SendS14F11
    {
        /// <summary>
        /// Returns -1 if cjid names no known job or encoding fails. save_ptr reaches
        /// callback_S14F11 unchanged, so it may be zero or must point to a TS14F11_save from
        /// PRILAVEL_Malloc, because the callback reads and frees it.
        /// </summary>
        public int SendS14F11(string cjid, System.IntPtr save_ptr)
        {
            TCJ_INFO tinfo = new TCJ_INFO();
            tinfo = EngAPI.M_CJ.get_TCJ_INFO(cjid);
            if (tinfo == null)
            {
                return (-1);
            }
            DSHMSG sdmsg = new DSHMSG();
            int res = class_S14F11.EncodeS14F11(ref sdmsg, tinfo);
            if (res < 0)
            {
                return (-1);
            }
            res = SendS14F11_go(ref sdmsg, save_ptr);
            return (res);
        }
        public int SendS14F11(TCJ_INFO info, System.IntPtr save_ptr)
        {
            if (info == null)
                return (-1);
            DSHMSG sdmsg = new DSHMSG();
            int res = class_S14F11.EncodeS14F11(ref sdmsg, info);
            if (res < 0)
                return (-1);
            res = SendS14F11_go(ref sdmsg, save_ptr);
            return (res);
        }

        /// <summary>
        /// Kept in a static field so one delegate instance serves every asynchronous send and stays
        /// reachable while replies are outstanding.
        /// </summary>
        static class_CALLBACK.callback_send_rsp cback_S14F11 = callback_S14F11;

        public int SendS14F11(string cjid, class_CALLBACK.callback_S14F12 callback, uint upara)
        {
            TCJ_INFO tinfo = new TCJ_INFO();
            tinfo = EngAPI.M_CJ.get_TCJ_INFO(cjid);
            if (tinfo == null)
            {
                return (-1);
            }
            DSHMSG sdmsg = new DSHMSG();
            int res = class_S14F11.EncodeS14F11(ref sdmsg, tinfo);
            if (res < 0)
            {
                return (-1);
            }

            // The block carries callback and upara to callback_S14F11. callback_class is never
            // assigned here, so the reply goes to callback_app with upara.
            class_struct.TS14F11_save tsave = new class_struct.TS14F11_save();
            tsave.callback_app = callback;
            tsave.upara = upara;
            System.IntPtr p_save = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(typeof(class_struct.TS14F11_save)), 9250);
            Marshal.StructureToPtr(tsave, p_save, false);
            res = SendS14F11_go(ref sdmsg, p_save);
            // After a failed send the block is released here. After a successful send
            // callback_S14F11 releases it, so it must not be freed twice.
            if (res < 0)
            {
                PRILAVEL_Malloc.FreeMemory(p_save);
            }
            return (res);
        }
        public int SendS14F11_go(ref DSHMSG smsg, System.IntPtr save_ptr)
        {
            int res;
            res = MsgSendReq.send_req(ref smsg, System.IntPtr.Zero, 14, cback_S14F11, save_ptr);
            // The request is freed straight after send_req whatever the outcome, so the caller's
            // smsg must not be reused.
            HSMS_LIB.free_DSHMSG(ref smsg);

            return (res);
        }
        static int callback_S14F11(ref DSHMSG rsmsg, int end_status, System.IntPtr save_ptr)
        {
            // A null save_ptr carries no stored callback, so there is nothing to read, notify or
            // free.
            if (save_ptr == System.IntPtr.Zero)
                return 0;
            class_struct.TS14F11_save tsave = (class_struct.TS14F11_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS14F11_save));

            TOBJ_S14_ERR_INFO seccode = new TOBJ_S14_ERR_INFO();

            // A negative end_status skips decoding, and the callback then receives an empty
            // TOBJ_S14_ERR_INFO. A failed decode also turns end_status into -1, so callers see one
            // failure signal.
            if (end_status >= 0)
            {
                // Called on the reply before DecodeS14F12 reads its items.
                gi.D_InitItemGet(ref rsmsg);

                int res = 0;
                res = class_S14F11.DecodeS14F12(ref rsmsg, ref seccode);
                if (res < 0)
                {
                    end_status = -1;
                }
            }
            if (tsave.callback_class == null)
            {
                tsave.callback_app(end_status, seccode, tsave.upara);
            }
            else
            {
                tsave.callback_class(end_status, seccode, save_ptr);
            }

            // Freed once either callback has returned, so a callback_class handler that is given
            // save_ptr must not keep it.
            PRILAVEL_Malloc.FreeMemory(save_ptr);

            return (0);
        }
        
        public int SendS14F11_wait(string cjid, ref TOBJ_S14_ERR_INFO rsp_info)
        {
            TCJ_INFO info = new TCJ_INFO();
            info = EngAPI.M_CJ.get_TCJ_INFO(cjid);
            if (info == null)
            {
                return (-1);
            }
            int res = SendS14F11_wait(info, ref rsp_info);
            return (res);
        }
        /// <summary>
        /// send_req gets no callback and a DSHMSG-sized buffer, and the reply is read out of rptr
        /// right after it returns. On success the result is the decode status; otherwise it is the
        /// send error. Once encoding succeeds, both the request and rptr are freed on every path.
        /// </summary>
        public int SendS14F11_wait(TCJ_INFO info, ref TOBJ_S14_ERR_INFO rsp_info)
        {
            DSHMSG sdmsg = new DSHMSG();
            DSHMSG rdmsg = new DSHMSG();

            int res = class_S14F11.EncodeS14F11(ref sdmsg, info);
            if (res < 0)
                return (-1);

            System.IntPtr rptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(sdmsg), 9260);

            res = MsgSendReq.send_req(ref sdmsg, rptr, 14, null, System.IntPtr.Zero);
            if (res >= 0)
            {
                rdmsg = (DSHMSG)Marshal.PtrToStructure(rptr, typeof(DSHMSG));
                res = class_S14F11.DecodeS14F12(ref rdmsg, ref rsp_info);
                HSMS_LIB.free_DSHMSG(ref rdmsg);
            }
            HSMS_LIB.free_DSHMSG(ref sdmsg);
            PRILAVEL_Malloc.FreeMemory(rptr);
            return (res);
        }

    }
}
