/*
 * Sends an S2F43 message built from a TSPOOL_INFO and returns the decoded S2F44 reply as a
 * TSPOOL_ERR_INFO, asynchronously through callback_S2F43 or synchronously in SendS2F43_wait. The
 * callback overload packs its delegate and upara into a DSH_Malloc TS2F43_save block. SendS2F43_go
 * sends with the static callback and frees the request. The callback then decodes the reply, calls
 * the delegate and frees the block.
 */
using System;
using System.Runtime.InteropServices;
using CYVADOR;

namespace CYVADOR {
public class class_SendS2F43 {
    /// <summary>
    /// Created once and shared by every asynchronous send.
    /// </summary>
    private static class_CALLBACK.callback_send_rsp cback_S2F43 = callback_S2F43;

    /// <summary>
    /// save_ptr is freed by the callback and must be a DSH_Malloc block laid out as
    /// TS2F43_save.
    /// </summary>
    public int SendS2F43(TSPOOL_INFO info, IntPtr save_ptr) {
        DSHMSG smsg = new DSHMSG();

        int st = class_S2F43.EncodeS2F43(ref smsg, info);
        if (st < 0) {
            return -1;
        }

        return SendS2F43_go(ref smsg, save_ptr);
    }

    public int SendS2F43(TSPOOL_INFO info, class_CALLBACK.callback_S2F44 callback, uint upara) {
        DSHMSG smsg = new DSHMSG();

        int st = class_S2F43.EncodeS2F43(ref smsg, info);
        if (st < 0) {
            return -1;
        }

        class_struct.TS2F43_save save_info = new class_struct.TS2F43_save();
        save_info.callback_app = callback;
        save_info.upara = upara;

        // From here callback_S2F43 owns the block and frees it.
        IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_info), 9321);
        Marshal.StructureToPtr(save_info, save_ptr, false);
        
        st = SendS2F43_go(ref smsg, save_ptr);

        return st;
    }

    public int SendS2F43_go(ref DSHMSG smsg, IntPtr save_ptr) {
        int st = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S2F43, save_ptr);

        HSMS_LIB.free_DSHMSG(ref smsg);

        return st;
    }

    static int callback_S2F43(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr) {
        int st = 0;
        // Passed as is when the send failed or DecodeS2F44 returned a negative status, which also
        // makes end_status -1.
        TSPOOL_ERR_INFO er_info = new TSPOOL_ERR_INFO();

        class_struct.TS2F43_save cinfo = (class_struct.TS2F43_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS2F43_save));

        if (end_status >= 0) {
            st = class_S2F43.DecodeS2F44(ref rsmsg, ref er_info);
            if (st < 0) {                        
                end_status = -1;
            }
        }

        if (cinfo.callback_class != null) {
                // The class callback receives save_ptr, which is freed right after it returns.
                cinfo.callback_class(end_status, er_info, save_ptr);
        } else {
                cinfo.callback_app(end_status, er_info, cinfo.upara);
        }

        DSH_Malloc.FreeMemory(save_ptr);

        return 0;
    }

    public int SendS2F43_wait(TSPOOL_INFO info, ref TSPOOL_ERR_INFO erinfo) {
        int st = 0;

        if (info == null) {
           return -1;
        }

        DSHMSG smsg = new DSHMSG();
        st = class_S2F43.EncodeS2F43(ref smsg, info);

        if (st < 0) {
           return -1;
        }

        IntPtr msg_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9605);

        // No callback and a reply buffer: a nonnegative status means msg_ptr holds the reply,
        // which is decoded into erinfo.
        st = MsgSendReq.send_req(ref smsg, msg_ptr, 9, null, IntPtr.Zero);

        if (st >= 0) {
            DSHMSG rsmsg = (DSHMSG)Marshal.PtrToStructure(msg_ptr, typeof(DSHMSG));
            st = class_S2F43.DecodeS2F44(ref rsmsg, ref erinfo);
            HSMS_LIB.free_DSHMSG(ref rsmsg);
        }

        HSMS_LIB.free_DSHMSG(ref smsg);
        DSH_Malloc.FreeMemory(msg_ptr);

        // Either the send failure status or the decoder's status.
        return st;
    }

}
}
