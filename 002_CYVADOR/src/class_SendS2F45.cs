/*
 * Sends an S2F45 message built from a TLIMIT_LIST and returns the decoded S2F46 reply as a
 * TLIMIT_ERR_LIST, through callback_S2F45 or by waiting in SendS2F45_wait. The callback overload
 * stores the delegate and upara in a DSH_Malloc TS2F45_save block. SendS2F45_go sends with the
 * static callback and frees the request right away. The callback decodes the reply, calls the
 * delegate and frees the block.
 */
using System;
using System.Runtime.InteropServices;
using CYVADOR;

namespace CYVADOR {
public class class_SendS2F45 {
    private static class_CALLBACK.callback_send_rsp cback_S2F45 = callback_S2F45;

    /**************  Allows the host to modify variable limit attributes. 
                    EAP initiating messages  **************/

    public int SendS2F45(TLIMIT_LIST info, IntPtr save_ptr) {
        // The caller's save_ptr must be a TS2F45_save block from DSH_Malloc, because the
        // callback frees it.
        DSHMSG smsg = new DSHMSG();

        int st = class_S2F45.EncodeS2F45(ref smsg, info);

        if (st < 0) {
           return -1;
        }

        return SendS2F45_go(ref smsg, save_ptr);
    }

    public int SendS2F45(TLIMIT_LIST info, class_CALLBACK.callback_S2F46 callback, uint upara) {
        DSHMSG smsg = new DSHMSG();

        int st = class_S2F45.EncodeS2F45(ref smsg, info);
        
        if (st < 0) {
           return -1;
        }

        class_struct.TS2F45_save save_info = new class_struct.TS2F45_save();
        save_info.callback_app = callback;
        save_info.upara = upara;

        // callback_S2F45 takes ownership and frees this block after calling the delegate.
        IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_info), 9321);
        Marshal.StructureToPtr(save_info, save_ptr, false);

        st = SendS2F45_go(ref smsg, save_ptr);

        return st;
    }

    public int SendS2F45_go(ref DSHMSG smsg, IntPtr save_ptr) {
        int st = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S2F45, save_ptr);

        HSMS_LIB.free_DSHMSG(ref smsg);

        return st;
    }

    private static int callback_S2F45(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr) {
        int st = 0;

        // Left as constructed when the send failed or decoding failed; a decode failure also makes
        // end_status -1.
        TLIMIT_ERR_LIST er_info = new TLIMIT_ERR_LIST();

        class_struct.TS2F45_save cinfo = (class_struct.TS2F45_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS2F45_save));

        if (end_status >= 0) {
            st = class_S2F45.DecodeS2F46(ref rsmsg, ref er_info);
            if (st < 0) end_status = -1;
        }

        if (cinfo.callback_class != null) {
                // callback_class gets save_ptr instead of upara, and the block is freed as soon as
                // it returns.
                cinfo.callback_class(end_status, er_info, save_ptr);
        } else {
                cinfo.callback_app(end_status, er_info, cinfo.upara);
        }

        DSH_Malloc.FreeMemory(save_ptr);
        return 0;
    }

    public int SendS2F45_wait(TLIMIT_LIST info, ref TLIMIT_ERR_LIST erinfo) {
        int st = 0;

        if (info == null) {
           return -1;
        }

        DSHMSG smsg = new DSHMSG();

        st = class_S2F45.EncodeS2F45(ref smsg, info);

        if (st < 0) {
           return -1;
        }

        IntPtr msg_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9605);
        // A reply buffer and no callback select the waiting form; a nonnegative status means the
        // reply is in msg_ptr.
        st = MsgSendReq.send_req(ref smsg, msg_ptr, 9, null, IntPtr.Zero);

        if (st >= 0) {
            DSHMSG rsmsg = (DSHMSG)Marshal.PtrToStructure(msg_ptr, typeof(DSHMSG));
            st = class_S2F45.DecodeS2F46(ref rsmsg, ref erinfo);
            HSMS_LIB.free_DSHMSG(ref rsmsg);
        }

        HSMS_LIB.free_DSHMSG(ref smsg);
        DSH_Malloc.FreeMemory(msg_ptr);
        // Returns the send status if no reply arrived, else DecodeS2F46's status.
        return st;
    }

}
}
