/*
 * Encodes a date_time string as an S2F31 message and sends it either asynchronously, with
 * callback_S2F31 handling the S2F32 reply, or synchronously through SendS2F31_wait. Both
 * asynchronous overloads end in SendS2F31_go, which passes the encoded message and a native save
 * block to MsgSendReq.send_req. The callback reads the one-byte ack, calls the stored delegate and
 * frees that block. The waiting form instead passes a buffer that receives the reply, decodes the
 * ack from it and frees the request, reply and buffer itself.
 */
using CYVADOR;
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
public class class_SendS2F31
{
        private static class_CALLBACK.callback_send_rsp cback_S2F31 = callback_S2F31;

        /// <summary>
        /// The caller owns save_ptr; the callback reads it as TTYPE_ACK_save and frees it, so it
        /// must come from DSH_Malloc.
        /// </summary>
        public int SendS2F31(string date_time, IntPtr save_ptr)
        {
                DSHMSG smsg = new DSHMSG();

                int st = class_S2F31.EncodeS2F31(ref smsg, date_time);

                if (st < 0)	return -1;

                st = SendS2F31_go(ref smsg, save_ptr);

                return(st);
        }

        public int SendS2F31(string date_time, class_CALLBACK.callback_S2F32 callback, uint upara)
        {
                DSHMSG smsg = new DSHMSG();

                int st = class_S2F31.EncodeS2F31(ref smsg, date_time);

                if (st < 0)	return -1;

                class_struct.TS2F31_save save_info = new class_struct.TS2F31_save();
                save_info.callback_app = callback;
                save_info.upara = upara;

                // From here the callback owns this block and frees it after calling the delegate.
                IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_info), 9323);
                Marshal.StructureToPtr(save_info, save_ptr, false);

                st = SendS2F31_go(ref smsg, save_ptr);

                return(st);
        }

        public int SendS2F31_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
                int st = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S2F31, save_ptr);
                
                // The request is freed as soon as send_req returns, whether it succeeded or not.
                HSMS_LIB.free_DSHMSG(ref smsg);

                return(st);

        }

        private static int callback_S2F31(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
                int st = 0;
                // Starts at 1, so when end_status is already -1 no item is read and the delegate
                // gets (-1, 1, upara).
                int dat_ack = 1;

                class_struct.TTYPE_ACK_save cinfo = (class_struct.TTYPE_ACK_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TTYPE_ACK_save));

                if (end_status >= 0) 
                {
                        HSMS.D_InitItemGet(ref rsmsg);
                        st = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref dat_ack, 1);
                        if (st < 0) end_status = -1;
                }

            // callback_class gets the save block itself rather than upara, and the block is freed
            // just after it returns.
            if (cinfo.callback_class != null) {
                        cinfo.callback_class(end_status, dat_ack, save_ptr);
                } else {
                        cinfo.callback_app(end_status, dat_ack, cinfo.upara);
                }
                DSH_Malloc.FreeMemory(save_ptr);
                return(0);

        }

        public int SendS2F31_wait(string date_time, ref int ack)
        {
                int st = 0;

                if (date_time == null) return -1;

                /* create SEND DSHMSG into smsg from S2F31 structure */

                DSHMSG smsg = new DSHMSG();
                st = class_S2F31.EncodeS2F31(ref smsg, date_time);

                if (st < 0)	return -1;

                /* send message and wait for response */

                IntPtr msg_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9602);

                // A null callback with a reply buffer selects the waiting form; a nonnegative
                // status means a reply DSHMSG sits in msg_ptr.
                st = MsgSendReq.send_req(ref smsg, msg_ptr, 9, null, IntPtr.Zero);

                if (st >= 0)	/* response message arrives, and decord response message */
                {
                        DSHMSG rsmsg = (DSHMSG)Marshal.PtrToStructure(msg_ptr, typeof(DSHMSG));
                        st = class_S2F31.DecodeS2F32(ref rsmsg, ref ack);
                        HSMS_LIB.free_DSHMSG(ref rsmsg);
                }

                /* get ack from S2F32 structure */

                HSMS_LIB.free_DSHMSG(ref smsg);
                DSH_Malloc.FreeMemory(msg_ptr);

                // Either send_req's failure status or, once a reply arrived, the decoder's status.
                return(st);
        }
}
}
