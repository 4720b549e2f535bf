/*
 * Encodes an S10F1 from tid and text with class_S10F1 and sends it to PROC_TERMINAL, in either
 * callback or blocking form. The callback overload stores callback and upara in a save block from
 * PRILAVEL_Malloc. callback_S10F1 reads the one binary acknowledgement item from the reply, passes
 * it to the stored callback and frees the block. SendS10F1_wait decodes the reply through
 * DecodeS10F2 instead. Both paths free the encoded message once send_req returns.
 */
using CYVADOR.BelviRen;
using System;
using System.Runtime.InteropServices;

using HANDLE = System.IntPtr;

namespace CYVADOR
{
    public class class_SendS10F1
    {
        static class_CALLBACK.callback_send_rsp cback_S10F1 = callback_S10F1;

        /// <summary>
        /// save_ptr must point at a record that callback_S10F1 can read. That callback frees it
        /// after the response.
        /// </summary>
        public int SendS10F1(int tid, string text, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();

            int rett = class_S10F1.EncodeS10F1(ref smsg, tid, text);
            // An encoding failure returns -1 before any memory is taken.
            if (rett < 0) return -1;

            rett = SendS10F1_go(ref smsg, save_ptr);

            return rett;
        }

        public int SendS10F1(int tid, string text, class_CALLBACK.callback_S10F2 callback, UInt32 upara)
        {
            DSHMSG smsg = new DSHMSG();

            int rett = class_S10F1.EncodeS10F1(ref smsg, tid, text);
            if (rett < 0) return -1;

            class_struct.TS10F1_save save = new class_struct.TS10F1_save();
            save.callback_app = callback;
            save.upara = upara;

            // From here on the block belongs to the send path, and callback_S10F1 frees it.
            IntPtr save_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(save), MEM_KIND.MEM_S10F1_SAVE); //セーブコピーメモリ獲得
            Marshal.StructureToPtr(save, save_ptr, false);

            rett = SendS10F1_go(ref smsg, save_ptr);

            return rett;
        }


        public int SendS10F1_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int rett = MsgSendReq.send_req(ref smsg, IntPtr.Zero, ENG_PROC_ID.PROC_TERMINAL, cback_S10F1, save_ptr); //送信要求発行

            // smsg is freed as soon as send_req returns, so callers must not reuse it.
            HSMS_LIB.free_DSHMSG(ref smsg);
            return rett;
        }

        private static int callback_S10F1(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr) //送信要求応答後処理関数
        {
            class_struct.TTYPE_ACK_save save = (class_struct.TTYPE_ACK_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TTYPE_ACK_save));
            int rett = 0;
            int ack10 = 0;

            // A failed exchange skips decoding, and the callback gets ack10 as 0 together with the
            // negative status.
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);

                // The item is read as one binary value. A decode error sets end_status to -1, so
                // the callback sees a failure.
                rett = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref ack10, 1);
                if (rett < 0) end_status = -1;
            }

            if (save.callback_class == null)
            {
                save.callback_app.Invoke(end_status, ack10, save.upara);
            }
            else
            {
                save.callback_class.Invoke(end_status, ack10, save_ptr);
            }

            // The block is freed after the callback, so the callback must not keep save_ptr.
            PRILAVEL_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        public int SendS10F1_wait(int tid, string text, ref int ack10)
        {
            DSHMSG smsg = new DSHMSG();
            DSHMSG rmsg = new DSHMSG();

            int rett = class_S10F1.EncodeS10F1(ref smsg, tid, text);
            if (rett < 0) return -1;

            // The buffer is sized by DSHMSG, the structure that is read back from it below.
            IntPtr rsp_mem = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(smsg), MEM_KIND.MEM_S10F1_MSG);

            rett = MsgSendReq.send_req(ref smsg, rsp_mem, ENG_PROC_ID.PROC_TERMINAL, null, IntPtr.Zero);

            if (rett >= 0)
            {
                rmsg = (DSHMSG)Marshal.PtrToStructure(rsp_mem, typeof(DSHMSG));

                // rett becomes the decode result, so a successful send followed by an unreadable
                // reply still returns a failure.
                rett = class_S10F1.DecodeS10F2(ref rmsg, ref ack10);

                HSMS_LIB.free_DSHMSG(ref rmsg);
            }

            // Both messages and the buffer are released here. The early -1 for an encoding failure
            // returns before the buffer exists.
            HSMS_LIB.free_DSHMSG(ref smsg);
            PRILAVEL_Malloc.FreeMemory(rsp_mem);

            return rett;
        }
    }
}
