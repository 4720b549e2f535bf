/*
 * Sends an S6F23 request built from an rsdc value, in one of two modes: asynchronously, with the
 * reply code passed to a callback, or synchronously, with the code returned by reference. The
 * asynchronous paths share SendS6F23_go and a static reply handler. That handler reads a
 * TS6F23_save block from the pointer it receives, calls either the class callback or the
 * application callback, and then frees the block. The synchronous path passes a receive buffer
 * instead of a callback and decodes the S6F24 reply itself.
 */
using CYVADOR.EngAPI;
using System;
using System.Runtime.InteropServices;
using static CYVADOR.class_CALLBACK;
using static CYVADOR.class_struct;

namespace CYVADOR
{
    public class class_SendS6F23
    {
        //WITH CALLBACK
        public int SendS6F23(int rsdc, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();

            class_S6F23.EncodeS6F23(ref smsg, rsdc);
            int result = SendS6F23_go(ref smsg, save_ptr);

            return result;
        }

        //WITH CALLBACK
        public int SendS6F23(int rsdc, callback_S6F24 callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG();

            class_S6F23.EncodeS6F23(ref smsg, rsdc);

            // Only callback_app is set, so callback_class stays null and the reply handler calls
            // the application callback with upara.
            TS6F23_save save = new TS6F23_save();
            save.callback_app = callback;
            save.upara = upara;

            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 9610);
            Marshal.StructureToPtr(save, save_ptr, false);

            int result = SendS6F23_go(ref smsg, save_ptr);

            return result;
        }

        public int SendS6F23_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int result = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S6F23, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);

            return result;
        }

        static class_CALLBACK.callback_send_rsp cback_S6F23 = new class_CALLBACK.callback_send_rsp(callback_S6F23);
        static int callback_S6F23(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            // CALLED WHEN REPLY RECEIVED
            int result = 0;

            // rdc starts at 1, so when end_status is negative the callback receives 1 instead of a
            // decoded code.
            int rdc = 1;
            TS6F23_save save = (TS6F23_save)Marshal.PtrToStructure(save_ptr, typeof(TS6F23_save));

            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                result = HSMS.D_GetItem(ref rsmsg, (int)class_define.DSH_ITEM_TYPE.ITEM_B, ref rdc, 1);
                if (result < 0) end_status = -1;
            }


            if (save.callback_class == null)
            {
                save.callback_app(end_status, rdc, save.upara); //conversion S6F24
            }
            else
            {
                // The class callback receives save_ptr itself instead of upara, and the block is
                // freed only after this call returns.
                save.callback_class(end_status, rdc, save_ptr);//conversion S6F24
            }

            DSH_Malloc.FreeMemory(save_ptr);

            return 0;
        }


        public int SendS6F23_wait(int rsdc, ref int ack)
        {
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();

            class_S6F23.EncodeS6F23(ref smsg, rsdc);

            // A buffer the size of a DSHMSG is passed to send_req with no callback. On success the
            // reply message is copied out of it and decoded into ack. The request and the buffer
            // are freed either way, and the reply is freed only when it was received.
            IntPtr send_buf = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9612);
            int result = MsgSendReq.send_req(ref smsg, send_buf, 9, null, IntPtr.Zero);
            if (result >= 0)
            {
                rsmsg = (DSHMSG)Marshal.PtrToStructure(send_buf, typeof(DSHMSG));
                result = class_S6F23.DecodeS6F24(ref rsmsg, ref ack);

                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }

            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(send_buf);

            return result;
        }
    };
}
