/*
 * Sends an S15F3 request for a recipe, built as a TRCP_ACT_INFO whose rmnsspec is the rcpid and
 * whose rmnscmd comes from the caller. The decoded S15F4 reply is returned as TRCP_ERR_INFO. Each
 * public sender first checks that the recipe is known, returns -1 otherwise, and then encodes with
 * class_S15F3.EncodeS15F3. Asynchronous sends go through SendS15F3_go with the static
 * callback_S15F3, which reads the save block, decodes the reply, calls the handler and frees the
 * block. The wait variant reads and decodes the reply from a receive buffer.
 */
using System;
using System.Runtime.InteropServices;
using gi = CYVADOR.HSMS;

namespace CYVADOR
{
    public class class_SendS15F3
    {
        /// <summary>
        /// The stored recipe is used only as an existence check. save_ptr is read and freed by
        /// callback_S15F3, so it must be a DSH_Malloc block laid out as that callback expects.
        /// </summary>
        public int SendS15F3(string rcpid, int rmnscmd, System.IntPtr save_ptr)
        {
            TRCP_INFO tinfo = new TRCP_INFO();
            tinfo = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
            if (tinfo == null)
            {
                return (-1);
            }
            TRCP_ACT_INFO info = new TRCP_ACT_INFO();
            info.rmnsspec = rcpid;
            info.rmnscmd = rmnscmd;

            DSHMSG sdmsg = new DSHMSG();
            int res = class_S15F3.EncodeS15F3(ref sdmsg, info);
            if (res < 0)
            {
                return (-1);
            }
            res = SendS15F3_go(ref sdmsg, save_ptr);
            return (res);
        }
        public int SendS15F3(string rcpid, int rmnscmd, class_CALLBACK.callback_S15F4 callback, uint upara)
        {
            TRCP_INFO tinfo = new TRCP_INFO();
            tinfo = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
            if (tinfo == null)
            {
                return (-1);
            }
            TRCP_ACT_INFO info = new TRCP_ACT_INFO();
            info.rmnsspec = rcpid;
            info.rmnscmd = rmnscmd;

            DSHMSG sdmsg = new DSHMSG();
            int res = class_S15F3.EncodeS15F3(ref sdmsg, info);
            if (res < 0)
            {
                return (-1);
            }
            // callback_class is left null, so the callback calls callback_app with upara.
            class_struct.TS15F3_save tsave = new class_struct.TS15F3_save();
            tsave.callback_app = callback;
            tsave.upara = upara;
            System.IntPtr p_save = DSH_Malloc.AllocMem(Marshal.SizeOf(typeof(class_struct.TS15F3_save)), 9280);
            Marshal.StructureToPtr(tsave, p_save, false);
            res = SendS15F3_go(ref sdmsg, p_save);
            // A failed send frees the block here. A successful one leaves it for callback_S15F3 to
            // free after the reply.
            if (res < 0)
            {
                DSH_Malloc.FreeMemory(p_save);
            }
            return (res);
        }
        public int SendS15F3_go(ref DSHMSG smsg, System.IntPtr save_ptr)
        {
            int res;
            // The request message is freed on every path after send_req.
            res = MsgSendReq.send_req(ref smsg, System.IntPtr.Zero, 15, cback_S15F3, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);

            return (res);
        }

        /// <summary>
        /// A static delegate shared by all S15F3 sends, kept reachable while replies are pending.
        /// </summary>
        static class_CALLBACK.callback_send_rsp cback_S15F3 = callback_S15F3;
        static int callback_S15F3(ref DSHMSG rsmsg, int end_status, System.IntPtr save_ptr)
        {
            class_struct.TS15F13_save tsave = (class_struct.TS15F13_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS15F13_save));

            int res = 0;
            TRCP_ERR_INFO info = new TRCP_ERR_INFO();
            // A negative end_status skips decoding and passes an empty TRCP_ERR_INFO on. A decode
            // error is also reported as -1.
            if (end_status >= 0)
            {
                gi.D_InitItemGet(ref rsmsg);

                res = class_S15F3.DecodeS15F4(ref rsmsg, ref info);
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

            // Freed after the handler, so a handler that receives save_ptr must not keep it.
            DSH_Malloc.FreeMemory(save_ptr);

            return (0);
        }

        public int SendS15F3_wait(string rcpid, int rmnscmd,
            ref TRCP_ERR_INFO rsp_info)
        {
            TRCP_INFO info = new TRCP_INFO();
            info = EngAPI.M_RCP.get_TRCP_INFO(rcpid);
            if (info == null)
            {
                return (-1);
            }
            TRCP_ACT_INFO input_info = new TRCP_ACT_INFO();
            input_info.rmnsspec = rcpid;
            input_info.rmnscmd = rmnscmd;

            DSHMSG sdmsg = new DSHMSG();
            DSHMSG rdmsg = new DSHMSG();

            int res = class_S15F3.EncodeS15F3(ref sdmsg, input_info);
            if (res < 0)
                return (-1);

            // A buffer for one DSHMSG reply. It is freed with the request on every path after
            // encoding, and the decode status or send error is returned.
            System.IntPtr rptr = DSH_Malloc.AllocMem(Marshal.SizeOf(sdmsg), 9281);

            res = MsgSendReq.send_req(ref sdmsg, rptr, 15, null, System.IntPtr.Zero);
            if (res >= 0)
            {
                rdmsg = (DSHMSG)Marshal.PtrToStructure(rptr, typeof(DSHMSG));
                res = class_S15F3.DecodeS15F4(ref rdmsg, ref rsp_info);
                HSMS_LIB.free_DSHMSG(ref rdmsg);
            }
            HSMS_LIB.free_DSHMSG(ref sdmsg);
            DSH_Malloc.FreeMemory(rptr);
            return (res);
        }
    }
}
