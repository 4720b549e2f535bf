/*
 * Sends an S2F23 message encoded from a TTRACE_INFO and reports the single binary tiaack item of
 * the reply, to a callback or to a blocking caller. The callback overload puts the delegate and
 * upara in a native block, and SendS2F23_go submits it with the static handler. callback_S2F23
 * reads the block back, reads tiaack, calls back and frees the block.
 */
namespace CYVADOR
{
    using System;
    using System.Runtime.InteropServices;

    public class class_SendS2F23
    {
        /// <summary>
        /// One static delegate serves every request and stays reachable while replies are
        /// outstanding.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S2F23 = new class_CALLBACK.callback_send_rsp(class_SendS2F23.callback_S2F23);

        private static int callback_S2F23(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int ret = 0;
            // Holds 1 when end_status is negative, since the reply is then never read.
            int tiaack = 1;
            class_struct.TTYPE_ACK_save tmp_ttn_save = (class_struct.TTYPE_ACK_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TTYPE_ACK_save));
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                ret = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref tiaack, 1);
                if (ret < 0)
                {
                    end_status = -1;
                }
            }
            if (tmp_ttn_save.callback_class == null)
            {
                tmp_ttn_save.callback_app(end_status, tiaack, tmp_ttn_save.upara);
            }
            else
            {
                // save_ptr is freed right after callback_class returns, so the callback must not
                // retain it.
                tmp_ttn_save.callback_class(end_status, tiaack, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        /// <summary>
        /// The handler reads save_ptr and frees it through DSH_Malloc, so the caller must allocate
        /// it there. Encode failure returns -1 and leaves it untouched.
        /// </summary>
        public int SendS2F23(TTRACE_INFO info, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();
            int ret = class_S2F23.EncodeS2F23(ref smsg, info);
            if (ret < 0)
            {
                return -1;
            }
            ret = this.SendS2F23_go(ref smsg, save_ptr);
            return ret;
        }

        public int SendS2F23(TTRACE_INFO info, class_CALLBACK.callback_S2F24 callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG();
            int ret = class_S2F23.EncodeS2F23(ref smsg, info);
            if (ret < 0)
            {
                return -1;
            }
            class_struct.TS2F23_save save = new class_struct.TS2F23_save();
            save.callback_app = callback;
            save.upara = upara;

            int size = Marshal.SizeOf(save);
            IntPtr dst = DSH_Malloc.AllocMem(size, 0x2469);
            Marshal.StructureToPtr(save, dst, false);
            ret = this.SendS2F23_go(ref smsg, dst);
            // The block is freed here only after a failed send; a successful send leaves it to
            // callback_S2F23.
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(dst);
            }
            return ret;
        }

        public int SendS2F23_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S2F23, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        public int SendS2F23_wait(TTRACE_INFO info, ref int tiaack)
        {
            int ret = 0;
            // A null info returns -1 before anything is encoded or allocated.
            if (info == null)
            {
                return -1;
            }
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            ret = class_S2F23.EncodeS2F23(ref smsg, info);
            if (ret < 0)
            {
                return -1;
            }
            // send_req stores the reply here and DecodeS2F24 writes tiaack. The request, the reply
            // and the buffer are released before returning the decoder's result or send_req's
            // negative code.
            IntPtr ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x2582);
            ret = MsgSendReq.send_req(ref smsg, ptr, 9, null, IntPtr.Zero);
            if (ret >= 0)
            {
                rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                ret = class_S2F23.DecodeS2F24(ref rsmsg, ref tiaack);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(ptr);
            return ret;
        }
    }
}
