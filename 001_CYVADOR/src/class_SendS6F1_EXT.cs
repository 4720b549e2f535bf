/*
 * Sends an S6F1 message that the caller has already built and reports the one-byte acknowledge
 * from the reply to a callback. SendS6F1 keeps the callback and upara in an unmanaged TS6F1_save
 * block, which callback_S6F1 reads back, uses and frees.
 */
namespace CYVADOR
{
    using System;
    using System.Runtime.InteropServices;

    public class class_SendS6F1_EXT
    {
        private static class_CALLBACK.callback_send_rsp cback_S6F1 = new class_CALLBACK.callback_send_rsp(class_SendS6F1_EXT.callback_S6F1);

        /// <summary>
        /// Takes ownership of smsg, which is freed after send_req whatever the result. The save
        /// block is freed here only when send_req refuses the message; otherwise callback_S6F1
        /// frees it.
        /// </summary>
        public int SendS6F1(ref DSHMSG smsg, class_CALLBACK.callback_ack callback, uint upara)
        {
            TS6F1_save save = new TS6F1_save();
            save.callback = callback;
            save.upara = upara;
            nint save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 0x247B);
            Marshal.StructureToPtr(save, save_ptr, false);
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 1, cback_S6F1, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(save_ptr);
            }
            return ret;
        }

        private static int callback_S6F1(ref DSHMSG rsmsg, int end_status, nint save_ptr)
        {
            TS6F1_save save = (TS6F1_save) Marshal.PtrToStructure(save_ptr, typeof(TS6F1_save));
            // On a failed exchange the callback is called with the failure status and no item.
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                int ret = 0;
                int ack = 0;
                ret = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref ack, 1);
                if (ret < 0)
                {
                    end_status = -1;
                }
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
        /// Written with Marshal.StructureToPtr and read back with PtrToStructure, so the callback
        /// delegate passes through unmanaged memory between send and reply.
        /// </summary>
        public struct TS6F1_save
        {
            public uint upara;
            public class_CALLBACK.callback_ack callback;
        }
    }
}
