/*
 * Sends an S1F3 message encoded from a TVID_LIST and hands back the TV_VALUE_LIST decoded from the
 * reply, asynchronously or by waiting. In the callback form, the delegate and upara travel in a
 * native TS1F3_save block, which SendS1F3_go passes to MsgSendReq.send_req along with the static
 * handler. callback_S1F3 then decodes the reply, forwards the list and releases the block.
 */
namespace CYVADOR
{
    using System;
    using System.Runtime.InteropServices;

    public class class_SendS1F3
    {
        /// <summary>
        /// Kept static so every request shares one delegate that stays reachable while replies are
        /// pending.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S1F3 = new class_CALLBACK.callback_send_rsp(class_SendS1F3.callback_S1F3);

        private static int callback_S1F3(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int ret = 0;
            class_struct.TS1F3_save tmp_s1f3_save = (class_struct.TS1F3_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS1F3_save));
            // Created before decoding so that a failed exchange still forwards a constructed list
            // object.
            TV_VALUE_LIST vlist = new TV_VALUE_LIST();
            if (end_status >= 0)
            {
                ret = class_S1F3.DecodeS1F4(ref rsmsg, ref vlist);
                if (ret < 0)
                {
                    end_status = -1;
                }
            }
            if (tmp_s1f3_save.callback_class == null)
            {
                tmp_s1f3_save.callback_app(end_status, vlist, tmp_s1f3_save.upara);
            }
            else
            {
                tmp_s1f3_save.callback_class(end_status, vlist, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        /// <summary>
        /// On encode failure this returns -1 without touching save_ptr. Once sent, the block must
        /// be a DSH_Malloc-allocated TS1F3_save, because callback_S1F3 reads and frees it.
        /// </summary>
        public int SendS1F3(TVID_LIST list, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();
            int ret = class_S1F3.EncodeS1F3(ref smsg, list);
            if (ret >= 0)
            {
                ret = this.SendS1F3_go(ref smsg, save_ptr);
                return ret;
            }
            return -1;
        }

        public int SendS1F3(TVID_LIST list, class_CALLBACK.callback_S1F4 callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG();
            int ret = class_S1F3.EncodeS1F3(ref smsg, list);
            if (ret < 0)
            {
                return -1;
            }
            class_struct.TS1F3_save save = new class_struct.TS1F3_save();
            save.callback_app = callback;
            save.upara = upara;

            int size = Marshal.SizeOf(save);
            IntPtr dst = DSH_Malloc.AllocMem(size, 0x2580);
            Marshal.StructureToPtr(save, dst, false);
            ret = this.SendS1F3_go(ref smsg, dst);
            // The block is freed here only when sending fails; on success callback_S1F3 frees it.
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(dst);
            }
            return ret;
        }

        public int SendS1F3_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S1F3, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        public int SendS1F3_wait(TVID_LIST list, ref TV_VALUE_LIST vlist)
        {
            // Both arguments must be non-null; otherwise -1 is returned before anything is encoded
            // or allocated.
            if ((list != null) && (vlist != null))
            {
                DSHMSG smsg = new DSHMSG();
                DSHMSG rsmsg = new DSHMSG();
                int ret = class_S1F3.EncodeS1F3(ref smsg, list);
                if (ret < 0)
                {
                    return -1;
                }
                // send_req fills this block with the reply. The block and both messages are
                // released on every path past encoding, and the result is the decoder's or
                // send_req's negative code.
                IntPtr ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x2581);
                ret = MsgSendReq.send_req(ref smsg, ptr, 9, null, IntPtr.Zero);
                if (ret >= 0)
                {
                    rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                    ret = class_S1F3.DecodeS1F4(ref rsmsg, ref vlist);
                    HSMS_LIB.free_DSHMSG(ref rsmsg);
                }
                HSMS_LIB.free_DSHMSG(ref smsg);
                DSH_Malloc.FreeMemory(ptr);
                return ret;
            }
            return -1;
        }
    }
}
