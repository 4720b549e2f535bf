/*
 * Sends an S2F47 message built from a TVID_LIST and returns the decoded S2F48 reply as a
 * TLIMIT_RSP_LIST, asynchronously through callback_S2F47 or by waiting in SendS2F47_wait. The
 * callback overload stores the delegate and upara in a DSH_Malloc TS2F47_save block. The callback
 * expects the same layout from callers that pass their own save_ptr. SendS2F47_go sends with the
 * static callback and frees the request; the callback decodes, calls the delegate and frees the
 * block.
 */
using CYVADOR;
using System;
using System.Runtime.InteropServices;


namespace CYVADOR {
public class class_SendS2F47 {
    private static class_CALLBACK.callback_send_rsp cback_S2F47 = callback_S2F47;

    public int SendS2F47(TVID_LIST info, IntPtr save_ptr) {
        DSHMSG smsg = new DSHMSG();

        int st = class_S2F47.EncodeS2F47(ref smsg, info);
        if (st < 0) {
           return -1;
        }

        return SendS2F47_go(ref smsg, save_ptr);
    }

    public int SendS2F47(TVID_LIST info, class_CALLBACK.callback_S2F48 callback, uint upara) {
        DSHMSG smsg = new DSHMSG();

        int st = class_S2F47.EncodeS2F47(ref smsg, info);
        if (st < 0) {
           return -1;
        }

        class_struct.TS2F47_save save_info = new class_struct.TS2F47_save();
        save_info.callback_app = callback;
        save_info.upara = upara;

        // Ownership of this block passes to callback_S2F47.
        IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_info), 9321);
        Marshal.StructureToPtr(save_info, save_ptr, false);

        st = SendS2F47_go(ref smsg, save_ptr);

        return st;

    }

    public int SendS2F47_go(ref DSHMSG smsg, IntPtr save_ptr) {
        int st = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S2F47, save_ptr);

        HSMS_LIB.free_DSHMSG(ref smsg);
        return st;

    }


    private static int callback_S2F47(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr) {
        int st = 0;
        // Stays as constructed when the send failed or DecodeS2F48 failed; the latter also sets
        // end_status to -1.
        TLIMIT_RSP_LIST er_info = new TLIMIT_RSP_LIST();

        class_struct.TS2F47_save cinfo = (class_struct.TS2F47_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS2F47_save));

        if (end_status >= 0) {
            st = class_S2F47.DecodeS2F48(ref rsmsg, ref er_info);
            if (st < 0) {
                end_status = -1;
            }
        }

        if (cinfo.callback_class != null) {
                // The class callback receives save_ptr itself, which is freed right after it
                // returns.
                cinfo.callback_class(end_status, er_info, save_ptr);
	    } else {
	        cinfo.callback_app(end_status, er_info, cinfo.upara);
        }

        DSH_Malloc.FreeMemory(save_ptr);
        return 0;
    }

    /* Synchronous send function
     * splits S2F47 structure into DSHMSG smsg
     */
    public int SendS2F47_wait(TVID_LIST info, ref TLIMIT_RSP_LIST erinfo) {
        int st = 0;

        if (info == null) {
           return -1;
        }

        /* S2F47 split into DSHMSG smsg */

        DSHMSG smsg = new DSHMSG();
        st = class_S2F47.EncodeS2F47(ref smsg, info);

        if (st < 0) {
           return -1;
        }

        /* Send a message waiting for response and decode it */

        IntPtr msg_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9605);

        // A reply buffer and a null callback select the waiting form; on a nonnegative status
        // msg_ptr holds the reply.
        st = MsgSendReq.send_req(ref smsg, msg_ptr, 9, null, IntPtr.Zero);

        if (st >= 0) {	/* Arrival of a response message，解読response 
                   message's decode */
            DSHMSG rsmsg = (DSHMSG)Marshal.PtrToStructure(msg_ptr, typeof(DSHMSG));
            st = class_S2F47.DecodeS2F48(ref rsmsg, ref erinfo);
            HSMS_LIB.free_DSHMSG(ref rsmsg);
        }

        HSMS_LIB.free_DSHMSG(ref smsg);
        DSH_Malloc.FreeMemory(msg_ptr);
        // The send status if no reply arrived, otherwise DecodeS2F48's status.
        return st;
    }
}
}
