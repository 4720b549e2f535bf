/*
 * Sends an S15F13 request built from a recipe's TRCP_INFO and the updt_flag, and returns the
 * decoded S15F14 reply as TRCP_ERR_INFO. Memory for save blocks and receive buffers comes from
 * DSH_Malloc. Asynchronous sends store callback and upara in a TS15F13_save block and pass it to
 * send_req through SendS15F13_go. The static callback_S15F13 reads that block, decodes the reply,
 * calls the chosen handler and frees the block. The wait variant calls send_req with a receive
 * buffer and decodes the reply in place.
 */
using System;
using System.Runtime.InteropServices;
using gi = CYVADOR.HSMS;


namespace CYVADOR
{
    public class class_SendS15F13
    {
        /// <summary>
        /// Returns -1 when rcpid is not known or encoding fails. save_ptr is read and freed by
        /// callback_S15F13, so it must be a TS15F13_save block from DSH_Malloc.
        /// </summary>
        public int SendS15F13(string rcpid, bool updt_flag, System.IntPtr save_ptr)
        {
            TRCP_INFO tinfo = new TRCP_INFO();
            tinfo = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
            if (tinfo == null)
            {
                return (-1);
            }
            DSHMSG sdmsg = new DSHMSG();
            int res = class_S15F13.EncodeS15F13(ref sdmsg, tinfo, updt_flag);
            if (res < 0)
            {
                return (-1);
            }
            res = SendS15F13_go(ref sdmsg, save_ptr);
            return (res);
        }
        public int SendS15F13(string rcpid, bool updt_flag, class_CALLBACK.callback_S15F14 callback, uint upara)
        {
            TRCP_INFO tinfo = new TRCP_INFO();
            tinfo = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
            // An unknown rcpid yields a null tinfo. The TRCP_INFO overload turns that into -1, so
            // no check is needed here.
            int res = SendS15F13(tinfo, updt_flag, callback, upara);
            return (res);
        }
        public int SendS15F13(TRCP_INFO info, bool updt_flag, class_CALLBACK.callback_S15F14 callback, uint upara)
        {
            if (info == null)
                return (-1);
            DSHMSG sdmsg = new DSHMSG();
            int res = class_S15F13.EncodeS15F13(ref sdmsg, info, updt_flag);
            if (res < 0)
                return (-1);
            // Only callback_app and upara are filled in. callback_class stays null, so the
            // callback calls callback_app.
            class_struct.TS15F13_save tsave = new class_struct.TS15F13_save();
            tsave.callback_app = callback;
            tsave.upara = upara;
            System.IntPtr p_save = DSH_Malloc.AllocMem(Marshal.SizeOf(typeof(class_struct.TS15F13_save)), 9250);
            Marshal.StructureToPtr(tsave, p_save, false);
            res = SendS15F13_go(ref sdmsg, p_save);
            // On failure the block is freed here; on success callback_S15F13 frees it after the
            // reply.
            if (res < 0)
            {
                DSH_Malloc.FreeMemory(p_save);
            }
            return (res);
        }
        public int SendS15F13_go(ref DSHMSG smsg, System.IntPtr save_ptr)
        {
            int res;
            res = MsgSendReq.send_req(ref smsg, System.IntPtr.Zero, 15, cback_S15F13, save_ptr);
            // smsg is freed on every path once it has been handed to send_req.
            HSMS_LIB.free_DSHMSG(ref smsg);

            return (res);
        }

        /// <summary>
        /// A static delegate shared by all S15F13 sends, kept reachable for pending replies.
        /// </summary>
        static class_CALLBACK.callback_send_rsp cback_S15F13 = callback_S15F13;
        static int callback_S15F13(ref DSHMSG rsmsg, int end_status, System.IntPtr save_ptr)
        {
            class_struct.TS15F13_save tsave = (class_struct.TS15F13_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS15F13_save));

            TRCP_ERR_INFO info = new TRCP_ERR_INFO();
            // Without a reply (negative end_status) the handler gets an empty TRCP_ERR_INFO. A
            // decode failure is reported as end_status -1.
            if (end_status >= 0)
            {
                gi.D_InitItemGet(ref rsmsg);

                int res = 0;
                res = class_S15F13.DecodeS15F14(ref rsmsg, ref info);
                if (res < 0)
                {
                    end_status = -1;
                }
            }

            if (tsave.callback_class == null)
            {
                tsave.callback_app(end_status, info, tsave.upara);
            }
            else
            {
                tsave.callback_class(end_status, info, save_ptr);
            }

            // Released after the handler runs, so a callback_class handler must not hold on to
            // save_ptr.
            DSH_Malloc.FreeMemory(save_ptr);

            return (0);
        }



        public int SendS15F13_wait(string rcpid, bool updt_flag, ref TRCP_ERR_INFO rsp_info)
        {
            TRCP_INFO info = new TRCP_INFO();
            info = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
            // A null lookup result is rejected with -1 by the overload below.
            int res = SendS15F13_wait(info, updt_flag, ref rsp_info);
            return (res);
        }
        public int SendS15F13_wait(TRCP_INFO info, bool updt_flag, ref TRCP_ERR_INFO rsp_info)
        {
            if (info == null)
                return (-1);

            DSHMSG sdmsg = new DSHMSG();
            DSHMSG rdmsg = new DSHMSG();

            int res = class_S15F13.EncodeS15F13(ref sdmsg, info, updt_flag);
            if (res < 0)
                return (-1);

            // The buffer is sized for one DSHMSG, the reply structure read back from it. It is
            // freed together with the request whether or not the send succeeded.
            System.IntPtr rptr = DSH_Malloc.AllocMem(Marshal.SizeOf(sdmsg), 9260);

            res = MsgSendReq.send_req(ref sdmsg, rptr, 15, null, System.IntPtr.Zero);
            if (res >= 0)
            {
                rdmsg = (DSHMSG)Marshal.PtrToStructure(rptr, typeof(DSHMSG));
                res = class_S15F13.DecodeS15F14(ref rdmsg, ref rsp_info);
                HSMS_LIB.free_DSHMSG(ref rdmsg);
            }
            HSMS_LIB.free_DSHMSG(ref sdmsg);
            DSH_Malloc.FreeMemory(rptr);
            return (res);
        }

    }
}
