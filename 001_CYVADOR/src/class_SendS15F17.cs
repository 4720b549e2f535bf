/*
 * Sends an S15F17 request whose content is built from the caller's rcpid and seccode in a
 * TRCP_RETRIEVE_INFO, not from stored recipe data. The decoded reply is returned as
 * TRCP_S15F18_INFO. These methods call send_req directly instead of going through a helper.
 * Callback sends store the handler and upara in a TS15F17_save block from DSH_Malloc, and the
 * static callback_S15F17 decodes the reply, calls the handler and frees the block. The wait
 * variant passes a receive buffer and no callback, then decodes the reply itself.
 */
using System;
using System.Runtime.InteropServices;
using gi = CYVADOR.HSMS;

namespace CYVADOR
{
    public class class_SendS15F17
    {
        /// <summary>
        /// The recipe is not looked up here, so any rcpid can be sent. save_ptr is read and freed
        /// by callback_S15F17, so it must be a TS15F17_save block from DSH_Malloc.
        /// </summary>
        public int SendS15F17(string rcpid, int seccode, System.IntPtr save_ptr)
        {
            DSHMSG sdmsg = new DSHMSG();
            TRCP_RETRIEVE_INFO input_info = new TRCP_RETRIEVE_INFO();
            input_info.rcpid = rcpid;
            input_info.seccode = seccode;

            int res = class_S15F17.EncodeS15F17(ref sdmsg, input_info);
            if (res < 0)
            {
                return (-1);
            }
            res = MsgSendReq.send_req(ref sdmsg, System.IntPtr.Zero, 15, cback_S15F17, save_ptr);
            HSMS_LIB.free_DSHMSG(ref sdmsg);
            // clear is called only after sending; an encode failure returns before reaching it.
            input_info.clear();

            return (res);
        }

        static class_CALLBACK.callback_send_rsp cback_S15F17 = callback_S15F17;

        /// <summary>
        /// The stored recipe is fetched only to reject an unknown rcpid with -1. The request itself
        /// uses only rcpid and seccode.
        /// </summary>
        public int SendS15F17(string rcpid, int seccode, class_CALLBACK.callback_S15F18 callback, uint upara)
        {
            TRCP_INFO tinfo = new TRCP_INFO();
            tinfo = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
            if (tinfo == null)
            {
                return (-1);
            }

            TRCP_RETRIEVE_INFO input_info = new TRCP_RETRIEVE_INFO();
            input_info.rcpid = rcpid;
            input_info.seccode = seccode;

            DSHMSG sdmsg = new DSHMSG();
            int res = class_S15F17.EncodeS15F17(ref sdmsg, input_info);
            if (res < 0)
            {
                return (-1);
            }
            class_struct.TS15F17_save tsave = new class_struct.TS15F17_save();
            tsave.callback_app = callback;
            tsave.upara = upara;
            System.IntPtr p_save = DSH_Malloc.AllocMem(Marshal.SizeOf(typeof(class_struct.TS15F17_save)), 9270);
            Marshal.StructureToPtr(tsave, p_save, false);
            // The request is freed straight after sending. The save block is freed only if the
            // send fails, because otherwise callback_S15F17 owns it.
            res = MsgSendReq.send_req(ref sdmsg, System.IntPtr.Zero, 15, cback_S15F17, p_save);
            HSMS_LIB.free_DSHMSG(ref sdmsg);
            if (res < 0)
            {
                DSH_Malloc.FreeMemory(p_save);
            }
            return (res);
        }
        static int callback_S15F17(ref DSHMSG rsmsg, int end_status, System.IntPtr save_ptr)
        {
            class_struct.TS15F17_save tsave = (class_struct.TS15F17_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS15F17_save));

            TRCP_S15F18_INFO info = new TRCP_S15F18_INFO();

            // Decoding happens only for a non-negative end_status. A decode failure becomes -1 and
            // leaves info at its default.
            if (end_status >= 0)
            {
                gi.D_InitItemGet(ref rsmsg);

                int res = 0;
                res = class_S15F17.DecodeS15F18(ref rsmsg, ref info);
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

            // Freed after the handler returns, so a handler that is given save_ptr must not keep
            // it.
            DSH_Malloc.FreeMemory(save_ptr);

            return (0);
        }

        /// <summary>
        /// Unlike the first overload, this one rejects an unknown rcpid with -1 before building the
        /// request.
        /// </summary>
        public int SendS15F17_wait(string rcpid, int seccode, ref TRCP_S15F18_INFO rsp_info)
        {
            TRCP_INFO info = new TRCP_INFO();
            info = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
            if (info == null)
            {
                return (-1);
            }

            TRCP_RETRIEVE_INFO input_info = new TRCP_RETRIEVE_INFO();
            input_info.rcpid = rcpid;
            input_info.seccode = seccode;

            DSHMSG sdmsg;
            sdmsg = new DSHMSG();
            DSHMSG rdmsg = new DSHMSG();

            int res = class_S15F17.EncodeS15F17(ref sdmsg, input_info);
            if (res < 0)
                return (-1);

            // Receives one DSHMSG reply. On success it is decoded into rsp_info and freed. The
            // request and the buffer are freed on both outcomes, and the decode status or send
            // error is returned.
            System.IntPtr rptr = DSH_Malloc.AllocMem(Marshal.SizeOf(sdmsg), 9271);

            res = MsgSendReq.send_req(ref sdmsg, rptr, 15, null, System.IntPtr.Zero);
            if (res >= 0)
            {
                rdmsg = (DSHMSG)Marshal.PtrToStructure(rptr, typeof(DSHMSG));
                res = class_S15F17.DecodeS15F18(ref rdmsg, ref rsp_info);
                HSMS_LIB.free_DSHMSG(ref rdmsg);
            }
            HSMS_LIB.free_DSHMSG(ref sdmsg);
            DSH_Malloc.FreeMemory(rptr);
            return (res);
        }

    }
}
