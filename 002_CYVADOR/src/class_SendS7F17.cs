/*
 * Sends an S7F17 request built from a TPPID_LIST, in one of two modes: asynchronously, with the
 * acknowledge passed to a callback, or synchronously, with it returned by reference. Asynchronous
 * sends go through SendS7F17_go and a static reply handler. That handler decodes S7F18, calls the
 * class or application callback stored in the save block, and then frees the block. The
 * synchronous send decodes the reply out of a receive buffer and frees the request, the reply and
 * the buffer itself.
 */
using System;
using System.Runtime.InteropServices;
using static CYVADOR.class_struct;

namespace CYVADOR
{
    public class class_SendS7F17
    {
        //WITH CALLBACK
        public int SendS7F17(TPPID_LIST list, IntPtr save_ptr)
        {
            int result;

            DSHMSG smsg = new DSHMSG();

            class_S7F17.EncodeS7F17(ref smsg, list);
            result = SendS7F17_go(ref smsg, save_ptr);

            return result;
        }

        //WITH CALLBACK
        public int SendS7F17(TPPID_LIST list, class_CALLBACK.callback_S7F18 callback, uint upara)
        {
            int result;

            DSHMSG smsg = new DSHMSG();

            class_S7F17.EncodeS7F17(ref smsg, list);

            // The callback and upara are copied into an unmanaged block, which SendS7F17_go hands
            // to the send request.
            TS7F17_save save = new TS7F17_save();
            save.callback_app = callback;
            save.upara = upara;

            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 9360);
            Marshal.StructureToPtr(save, save_ptr, false);

            result = SendS7F17_go(ref smsg, save_ptr);

            return result;
        }

        public int SendS7F17_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int result;
            result = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S7F17, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);

            return result;
        }

        static class_CALLBACK.callback_send_rsp cback_S7F17 = new class_CALLBACK.callback_send_rsp(callback_rsp);
        static int callback_rsp(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            // CALLED WHEN REPLY RECEIVED
            int result = 0;

            TTYPE_ACK_save save = (TTYPE_ACK_save)Marshal.PtrToStructure(save_ptr, typeof(TTYPE_ACK_save));

            // ack stays 0 when end_status is negative, and a failed S7F18 decode is reported as
            // end_status -1.
            int ack = 0;

            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                result = class_S7F17.DecodeS7F18(ref rsmsg, ref ack);
                if (result < 0) end_status = -1;
            }

            if (save.callback_class == null)
            {
                save.callback_app(end_status, ack, save.upara);
            }
            else
            {
                save.callback_class(end_status, ack, save_ptr);
            }

            DSH_Malloc.FreeMemory(save_ptr);

            return 0;
        }

        public int SendS7F17_wait(TPPID_LIST list, ref int ack7)
        {
            int result = 0;

            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();

            result = class_S7F17.EncodeS7F17(ref smsg, list);
            // An encode failure returns -1 before any buffer is allocated or anything is sent.
            if (result < 0) return -1;

            // Uses the same receive-buffer scheme as SendS6F23_wait: on success the reply is read
            // out of send_buf and decoded into ack7, and the request and the buffer are freed
            // either way.
            IntPtr send_buf = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9401);
            result = MsgSendReq.send_req(ref smsg, send_buf, 9, null, IntPtr.Zero);
            if (result >= 0)
            {
                rsmsg = (DSHMSG)Marshal.PtrToStructure(send_buf, typeof(DSHMSG));
                result = class_S7F17.DecodeS7F18(ref rsmsg, ref ack7);

                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }

            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(send_buf);

            return result;
        }
    };
}
