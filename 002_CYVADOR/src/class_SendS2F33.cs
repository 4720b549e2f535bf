/*
 * Encodes a TRP_LIST as an S2F33 message and sends it, either asynchronously with callback_S2F33
 * reading the S2F34 reply or synchronously through SendS2F33_wait. Every asynchronous path runs
 * through SendS2F33_go, which registers the static callback with MsgSendReq.send_req together with
 * a save block. The callback pulls a one-byte ack from the reply, hands it to the stored delegate
 * and frees the block. Save blocks and the reply buffer come from PRILAVEL_Malloc and are freed
 * with the same allocator.
 */
using CYVADOR;
using PRILAVEL_UTIL;
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
public class class_SendS2F33
{
        /// <summary>
        /// One delegate instance, created once, serves every asynchronous send.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S2F33 = callback_S2F33;

        public int SendS2F33(TRP_LIST info, IntPtr save_ptr)
        {
                DSHMSG smsg = new DSHMSG();

                int st = class_S2F33.EncodeS2F33(ref smsg, info);

                if (st < 0)	return -1;

                st = SendS2F33_go(ref smsg, save_ptr);

                return(st);
        }

        public int SendS2F33(TRP_LIST info, class_CALLBACK.callback_S2F34 callback, uint upara)
        {
                DSHMSG smsg = new DSHMSG();

                int st = class_S2F33.EncodeS2F33(ref smsg, info);

                if (st < 0)	return -1;

                class_struct.TS2F33_save save_info = new class_struct.TS2F33_save();
                save_info.callback_app = callback;
                save_info.upara = upara;

                // Ownership passes to callback_S2F33, which frees this block with
                // PRILAVEL_Malloc.FreeMemory.
                IntPtr save_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(save_info), 9321);
                Marshal.StructureToPtr(save_info, save_ptr, false);

                st = SendS2F33_go(ref smsg, save_ptr);

                return(st);
        }

        public int SendS2F33_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
                // callback関数の設定
                int st = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S2F33, save_ptr);
                
                HSMS_LIB.free_DSHMSG(ref smsg);

                return(st);

        }

        private static int callback_S2F33(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
                int st = 0;
                // A default of 1 is what the delegate receives when the send failed or the binary
                // item could not be read.
                int dat_ack = 1;

                class_struct.TTYPE_ACK_save cinfo = (class_struct.TTYPE_ACK_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TTYPE_ACK_save));

                if (end_status >= 0) 
                {
                        HSMS.D_InitItemGet(ref rsmsg);
                        st = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref dat_ack, 1);
                        // A failed item read is reported to the delegate as end_status -1.
                        if (st < 0) end_status = -1;
                }

                if (cinfo.callback_class != null) {
                        cinfo.callback_class(end_status, dat_ack, save_ptr);
                } else {
                        cinfo.callback_app(end_status, dat_ack, cinfo.upara);
                }

                PRILAVEL_Malloc.FreeMemory(save_ptr);
                return(0);

        }

       public int SendS2F33_wait(TRP_LIST info, ref int ack)
        {
                int st = 0;

                // A null list returns -1 before anything is encoded or allocated.
                if (info == null) return -1;

                /* create SEND DSHMSG into smsg from S2F33 structure */

                DSHMSG smsg = new DSHMSG();
                st = class_S2F33.EncodeS2F33(ref smsg, info);

                if (st < 0)	return -1;

                /* send message and wait for response */

                IntPtr msg_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(smsg), 9604);

                st = MsgSendReq.send_req(ref smsg, msg_ptr, 9, null, IntPtr.Zero);

                if (st >= 0)	/* response message arrives, and decord response message */
                {
                        DSHMSG rsmsg = (DSHMSG)Marshal.PtrToStructure(msg_ptr, typeof(DSHMSG));
                        st = class_S2F33.DecodeS2F34(ref rsmsg, ref ack);
                        // The decoded ack is already in ack, so the reply copy can be freed here.
                        HSMS_LIB.free_DSHMSG(ref rsmsg);
                }

                /* get ack from S2F34 structure */

                HSMS_LIB.free_DSHMSG(ref smsg);
                PRILAVEL_Malloc.FreeMemory(msg_ptr);

                return(st);
        }
}
}
