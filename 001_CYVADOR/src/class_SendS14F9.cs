/*
 * Sends an S14F9 request for a control job and delivers the decoded S14F10 reply either
 * asynchronously or by waiting. The request is always encoded from TCJ_INFO by
 * class_S14F9.EncodeS14F9. Callback sends store callback and upara in a TS14F9_save block
 * allocated with PRILAVEL_Malloc and pass it through SendS14F9_go to send_req. The static
 * callback_S14F9 later decodes the reply, picks the class or application callback, and frees the
 * block. The wait overloads read the reply from a receive buffer instead. String overloads look
 * the job up by cjid first and return -1 if it is unknown.
 */
using System;
using HSMS_LIB;
using System.Runtime.InteropServices;
using DS_MSG;
using DSHSENG;
using gi = global::HSMS_LIB.HSMS;

namespace CYVADOR
{
    public class class_SendS14F9
    {
        /// <summary>
        /// callback_S14F9 reads save_ptr with no zero check and then frees it. It must therefore be
        /// a TS14F9_save block from PRILAVEL_Malloc, and the caller gives up ownership once the
        /// send succeeds.
        /// </summary>
        public int SendS14F9(string cjid, System.IntPtr save_ptr)
        {
            TCJ_INFO tinfo = new TCJ_INFO();
            tinfo = EngAPI.M_CJ.get_TCJ_INFO(cjid);
            if (tinfo == null)
            {
                return (-1);
            }
            DSHMSG sdmsg = new DSHMSG();
            int res = class_S14F9.EncodeS14F9(ref sdmsg, tinfo);
            if (res < 0)
            {
                return (-1);
            }
            res = SendS14F9_go(ref sdmsg, save_ptr);
            return (res);
        }
        public int SendS14F9(TCJ_INFO info, System.IntPtr save_ptr)
        {
            if (info == null)
                return (-1);
            DSHMSG sdmsg = new DSHMSG();
            int res = class_S14F9.EncodeS14F9(ref sdmsg, info);
            if (res < 0)
                return (-1);
            res = SendS14F9_go(ref sdmsg, save_ptr);
            return (res);
        }

        /// <summary>
        /// A single static delegate shared by all asynchronous S14F9 sends, kept reachable while
        /// replies are pending.
        /// </summary>
        static class_CALLBACK.callback_send_rsp cback_S14F9 = callback_S14F9;

        public int SendS14F9(string cjid, class_CALLBACK.callback_S14F10 callback, uint upara)
        {
            TCJ_INFO tinfo = new TCJ_INFO();
            tinfo = EngAPI.M_CJ.get_TCJ_INFO(cjid);
            if (tinfo == null)
            {
                return (-1);
            }
            // Only the lookup is done here; encoding, the save block and sending are left to the
            // TCJ_INFO overload.
            int res = SendS14F9(tinfo, callback, upara);
            return (res);
        }
        public int SendS14F9(TCJ_INFO info, class_CALLBACK.callback_S14F10 callback, uint upara)
        {
            DSHMSG sdmsg = new DSHMSG();
            int res = class_S14F9.EncodeS14F9(ref sdmsg, info);
            if (res < 0)
            {
                return (-1);
            }

            // callback_class stays null in this new block, which is what makes callback_S14F9
            // route the reply to callback_app.
            class_struct.TS14F9_save tsave = new class_struct.TS14F9_save();
            tsave.callback_app = callback;
            tsave.upara = upara;
            System.IntPtr p_save = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(typeof(class_struct.TS14F9_save)), 9250);
            Marshal.StructureToPtr(tsave, p_save, false);
            res = SendS14F9_go(ref sdmsg, p_save);
            // Ownership of the block passes to the callback only when the send succeeds, so a
            // failed send frees it here.
            if (res < 0)
            {
                PRILAVEL_Malloc.FreeMemory(p_save);
            }
            return (res);
        }
        public int SendS14F9_go(ref DSHMSG smsg, System.IntPtr save_ptr)
        {
            int res;
            res = MsgSendReq.send_req(ref smsg, System.IntPtr.Zero, 14, cback_S14F9, save_ptr);
            // The encoded request is released here on both success and failure, so callers must
            // not free it again.
            HSMS_LIB.free_DSHMSG(ref smsg);

            return (res);
        }
        static int callback_S14F9(ref DSHMSG rsmsg, int end_status, System.IntPtr save_ptr)
        {
            class_struct.TS14F9_save tsave = (class_struct.TS14F9_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS14F9_save));

            TOBJ_S14_ERR_INFO seccode = new TOBJ_S14_ERR_INFO();

            // The reply is decoded only when end_status is non-negative. A decode error downgrades
            // end_status to -1, and the handler still gets the default TOBJ_S14_ERR_INFO.
            if (end_status >= 0)
            {
                gi.D_InitItemGet(ref rsmsg);

                int res = 0;
                res = class_S14F9.DecodeS14F10(ref rsmsg, ref seccode);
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
                // A class-level handler receives the raw save_ptr instead of upara. It is freed
                // just after this returns.
                tsave.callback_class(end_status, seccode, save_ptr);
            }

            PRILAVEL_Malloc.FreeMemory(save_ptr);

            return (0);
        }

        public int SendS14F9_wait(string cjid, ref TOBJ_S14_ERR_INFO rsp_info)
        {
            TCJ_INFO info = new TCJ_INFO();
            info = EngAPI.M_CJ.get_TCJ_INFO(cjid);
            if (info == null)
            {
                return (-1);
            }
            return (SendS14F9_wait(info, ref rsp_info));
        }
        /// <summary>
        /// The reply arrives through smsg_ptr, a buffer the size of one DSHMSG. On success the
        /// reply is copied out, decoded into rsp_info and freed. The decode result, or the send
        /// error, is returned. The request and the buffer are freed on both paths.
        /// </summary>
        public int SendS14F9_wait(TCJ_INFO info, ref TOBJ_S14_ERR_INFO rsp_info)
        {
            DSHMSG sdmsg;
            sdmsg = new DSHMSG();
            DSHMSG rdmsg;
            rdmsg = new DSHMSG();

            int res = class_S14F9.EncodeS14F9(ref sdmsg, info);
            if (res < 0)
                return (-1);

            System.IntPtr smsg_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(sdmsg), 9260);

            res = MsgSendReq.send_req(ref sdmsg, smsg_ptr, 14, null, System.IntPtr.Zero);
            if (res >= 0)
            {
                rdmsg = (DSHMSG)Marshal.PtrToStructure(smsg_ptr, typeof(DSHMSG));
                res = class_S14F9.DecodeS14F10(ref rdmsg, ref rsp_info);
                HSMS_LIB.free_DSHMSG(ref rdmsg);
            }
            HSMS_LIB.free_DSHMSG(ref sdmsg);
            PRILAVEL_Malloc.FreeMemory(smsg_ptr);
            return (res);
        }

    }
}
