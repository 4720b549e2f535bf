/*
 * Sends an S15F5 request that carries a recipe identifier and a new identifier in a
 * TRCP_RENAME_INFO, and returns the decoded S15F6 reply as TRCP_ERR_INFO. The asynchronous
 * overloads encode with class_S15F5.EncodeS15F5 and send through SendS15F5_go with the static
 * callback_S15F5. That callback decodes the reply, calls the stored handler and frees the
 * DSH_Malloc save block. The wait variant checks that the recipe exists, sends with a receive
 * buffer and decodes the reply directly.
 */
using System;
using System.Runtime.InteropServices;
using gi = CYVADOR.HSMS;

namespace CYVADOR
{
    public class class_SendS15F5
    {
        /// <summary>
        /// Neither asynchronous overload looks up the recipe; the request is built only from rcpid
        /// and new_rcpid. save_ptr is read and freed by callback_S15F5.
        /// </summary>
        public int SendS15F5(string rcpid, string new_rcpid, System.IntPtr save_ptr)
        {
            TRCP_RENAME_INFO info = new TRCP_RENAME_INFO();
            info.rmnsspec = rcpid;
            info.rmnewns = new_rcpid;

            DSHMSG sdmsg = new DSHMSG();
            int res = class_S15F5.EncodeS15F5(ref sdmsg, info);
            if (res < 0)
            {
                return (-1);
            }
            res = SendS15F5_go(ref sdmsg, save_ptr);
            return (res);
        }
        public int SendS15F5(string rcpid, string new_rcpid, class_CALLBACK.callback_S15F6 callback, uint upara)
        {
            TRCP_RENAME_INFO info = new TRCP_RENAME_INFO();
            info.rmnsspec = rcpid;
            info.rmnewns = new_rcpid;

            DSHMSG sdmsg = new DSHMSG();
            int res = class_S15F5.EncodeS15F5(ref sdmsg, info);
            if (res < 0)
            {
                return (-1);
            }
            // Only callback_app and upara are set, so the callback calls callback_app.
            class_struct.TS15F5_save tsave = new class_struct.TS15F5_save();
            tsave.callback_app = callback;
            tsave.upara = upara;
            System.IntPtr p_save = DSH_Malloc.AllocMem(Marshal.SizeOf(typeof(class_struct.TS15F5_save)), 9290);
            Marshal.StructureToPtr(tsave, p_save, false);
            res = SendS15F5_go(ref sdmsg, p_save);
            // The block is freed here only on a failed send. Otherwise callback_S15F5 frees it
            // after handling the reply.
            if (res < 0)
            {
                DSH_Malloc.FreeMemory(p_save);
            }
            return (res);
        }
        public int SendS15F5_go(ref DSHMSG smsg, System.IntPtr save_ptr)
        {
            int res;
            // smsg is freed whatever send_req returns.
            res = MsgSendReq.send_req(ref smsg, System.IntPtr.Zero, 15, cback_S15F5, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);

            return (res);
        }

        /// <summary>
        /// A static delegate reused by all S15F5 sends and kept reachable for pending replies.
        /// </summary>
        static class_CALLBACK.callback_send_rsp cback_S15F5 = callback_S15F5;
        static int callback_S15F5(ref DSHMSG rsmsg, int end_status, System.IntPtr save_ptr)
        {
            class_struct.TS15F13_save tsave = (class_struct.TS15F13_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS15F13_save));

            int res = 0;
            TRCP_ERR_INFO info = new TRCP_ERR_INFO();
            // A reply is decoded only for a non-negative end_status. A decode error turns
            // end_status into -1, and info is left empty.
            if (end_status >= 0)
            {
                gi.D_InitItemGet(ref rsmsg);

                res = class_S15F5.DecodeS15F6(ref rsmsg, ref info);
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

            // Released after the handler returns, so a class handler must not keep save_ptr.
            DSH_Malloc.FreeMemory(save_ptr);

            return (0);
        }

        /// <summary>
        /// Only this overload rejects an unknown rcpid (with -1) before sending.
        /// </summary>
        public int SendS15F5_wait(string rcpid, string new_rcpid,
            ref TRCP_ERR_INFO rsp_info)
        {
            TRCP_INFO info = new TRCP_INFO();
            info = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
            if (info == null)
            {
                return (-1);
            }
            TRCP_RENAME_INFO input_info = new TRCP_RENAME_INFO();
            input_info.rmnsspec = rcpid;
            input_info.rmnewns = new_rcpid;

            DSHMSG sdmsg = new DSHMSG();
            DSHMSG rdmsg = new DSHMSG();

            int res = class_S15F5.EncodeS15F5(ref sdmsg, input_info);
            if (res < 0)
                return (-1);

            // One DSHMSG-sized reply buffer. It is freed with the request on both outcomes.
            System.IntPtr rptr = DSH_Malloc.AllocMem(Marshal.SizeOf(sdmsg), 9291);

            res = MsgSendReq.send_req(ref sdmsg, rptr, 15, null, System.IntPtr.Zero);
            if (res >= 0)
            {
                rdmsg = (DSHMSG)Marshal.PtrToStructure(rptr, typeof(DSHMSG));
                res = class_S15F5.DecodeS15F6(ref rdmsg, ref rsp_info);
                HSMS_LIB.free_DSHMSG(ref rdmsg);
            }
            HSMS_LIB.free_DSHMSG(ref sdmsg);
            DSH_Malloc.FreeMemory(rptr);
            return (res);
        }

    }
}
