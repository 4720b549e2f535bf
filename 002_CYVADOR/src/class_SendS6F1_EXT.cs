/*
 * Sends an S6F1 message asynchronously and passes the reply's acknowledge code to an application
 * callback. The callback and its user value travel in an unmanaged save block, through the send
 * call, to the static reply handler. That handler decodes the reply, invokes the callback and then
 * frees the block.
 */
using CYVADOR.EngAPI;
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    public class class_SendS6F1_EXT
    {
        /// <summary>
        /// The caller's message is freed right after the send request returns; callback_S6F1 frees
        /// the save block.
        /// </summary>
        public int SendS6F1(ref DSHMSG smsg, class_CALLBACK.callback_ack callback, uint upara)
        {
            TS6F1_save save = new TS6F1_save();

            save.callback = callback;
            save.upara = upara;

            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 9339);
            Marshal.StructureToPtr(save, save_ptr, false);

            int result = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 1, cback_S6F1, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);

            return result;
        }

        static class_CALLBACK.callback_send_rsp cback_S6F1 = new class_CALLBACK.callback_send_rsp(callback_S6F1);
        static int callback_S6F1(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            TS6F1_save save = (TS6F1_save)Marshal.PtrToStructure(save_ptr, typeof(TS6F1_save));

            // A negative end_status skips decoding and reports ack 0. If the reply's binary item
            // cannot be read, the callback receives end_status -1.
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                int result = 0;
                int ack = 0;

                result = HSMS.D_GetItem(ref rsmsg, (int)class_define.DSH_ITEM_TYPE.ITEM_B, ref ack, 1);
                if (result < 0) end_status = -1;

                // The save block is freed once the application callback has run.
                save.callback(end_status, ack, save.upara);
            }
            else
            {
                save.callback(end_status, 0, save.upara);
            }

            DSH_Malloc.FreeMemory(save_ptr);

            return 0;
        }


        /// <summary>
        /// Layout that SendS6F1 writes into the save block and callback_S6F1 reads back out of it.
        /// </summary>
        public struct TS6F1_save
        {
            public uint upara;
            public class_CALLBACK.callback_ack callback;
        };
    }
}
