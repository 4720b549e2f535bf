/*
 * Sends an S15F7 request encoded straight from a recipe identifier string and returns the decoded
 * S15F8 reply as TRCP_S15F8_INFO. The asynchronous overloads store the handler and upara in a
 * TS15F7_save block from DSH_Malloc and send through SendS15F7_go with the static callback_S15F7.
 * That callback decodes the reply, calls the handler and frees the block. The wait variant rejects
 * an unknown recipe, then reads and decodes the reply from a receive buffer.
 */
using System;
using System.Runtime.InteropServices;
using gi = CYVADOR.HSMS;

namespace CYVADOR
{
    public class class_SendS15F7
    {
        /// <summary>
        /// No recipe lookup happens here. save_ptr is read as a TS15F7_save and freed by
        /// callback_S15F7.
        /// </summary>
        public int SendS15F7(string rcpid, System.IntPtr save_ptr)
        {
            DSHMSG sdmsg = new DSHMSG();

            int res = class_S15F7.EncodeS15F7(ref sdmsg, rcpid);
            if (res < 0)
            {
                return (-1);
            }
            res = SendS15F7_go(ref sdmsg, save_ptr);
            return (res);
        }
        public int SendS15F7(string rcpid, class_CALLBACK.callback_S15F8 callback, uint upara)
        {
            DSHMSG sdmsg = new DSHMSG();

            int res = class_S15F7.EncodeS15F7(ref sdmsg, rcpid);
            if (res < 0)
            {
                return (-1);
            }
            // callback_class stays null, which sends the reply to callback_app with upara.
            class_struct.TS15F7_save tsave = new class_struct.TS15F7_save();
            tsave.callback_app = callback;
            tsave.upara = upara;
            System.IntPtr p_save = DSH_Malloc.AllocMem(Marshal.SizeOf(typeof(class_struct.TS15F7_save)), 9300);
            Marshal.StructureToPtr(tsave, p_save, false);
            res = SendS15F7_go(ref sdmsg, p_save);
            // A failed send frees the block here; a successful one leaves it for the callback.
            if (res < 0)
            {
                DSH_Malloc.FreeMemory(p_save);
            }
            return (res);
        }
        public int SendS15F7_go(ref DSHMSG smsg, System.IntPtr save_ptr)
        {
            int res;
            // smsg is freed straight after sending, whatever the result.
            res = MsgSendReq.send_req(ref smsg, System.IntPtr.Zero, 15, cback_S15F7, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);

            return (res);
        }

        /// <summary>
        /// A static delegate for all S15F7 sends, kept reachable for pending replies.
        /// </summary>
        static class_CALLBACK.callback_send_rsp cback_S15F7 = callback_S15F7;
        static int callback_S15F7(ref DSHMSG rsmsg, int end_status, System.IntPtr save_ptr)
        {
            class_struct.TS15F7_save tsave = (class_struct.TS15F7_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS15F7_save));

            TRCP_S15F8_INFO info = new TRCP_S15F8_INFO();
            int res = 0;
            // Without a reply the handler gets an empty TRCP_S15F8_INFO, and a decode failure is
            // reported as end_status -1.
            if (end_status >= 0)
            {
                gi.D_InitItemGet(ref rsmsg);

                res = class_S15F7.DecodeS15F8(ref rsmsg, ref info);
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

            // Freed after the handler, so save_ptr must not be kept by a class handler.
            DSH_Malloc.FreeMemory(save_ptr);

            return (0);
        }
        

        public int SendS15F7_wait(string rcpid,
            ref TRCP_S15F8_INFO rsp_info)
        {
            TRCP_INFO info = new TRCP_INFO();
            info = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
            if (info == null)
            {
                return (-1);
            }
            DSHMSG sdmsg = new DSHMSG();
            DSHMSG rdmsg = new DSHMSG();

            int res = class_S15F7.EncodeS15F7(ref sdmsg, rcpid);
            if (res < 0)
                return (-1);

            // A buffer for one DSHMSG reply. It is freed with the request on every path after
            // encoding, and the decode status or send error is returned.
            System.IntPtr rptr = DSH_Malloc.AllocMem(Marshal.SizeOf(sdmsg), 9301);

            res = MsgSendReq.send_req(ref sdmsg, rptr, 15, null, System.IntPtr.Zero);
            if (res >= 0)
            {
                rdmsg = (DSHMSG)Marshal.PtrToStructure(rptr, typeof(DSHMSG));
                res = class_S15F7.DecodeS15F8(ref rdmsg, ref rsp_info);
                HSMS_LIB.free_DSHMSG(ref rdmsg);
            }
            HSMS_LIB.free_DSHMSG(ref sdmsg);
            DSH_Malloc.FreeMemory(rptr);
            return (res);
        }

    }
}
