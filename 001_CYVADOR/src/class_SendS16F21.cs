/*
 * Sends an S16F21 request that carries no caller data and returns the single U2 number read from
 * the reply as prj_space, either to a callback or to a waiting caller. The callback overload
 * stores the delegate and upara in a DSH_Malloc block that MsgSendReq.send_req carries to
 * callback_S16F21. callback_S16F21 reads the number, calls a delegate and frees the block.
 * SendS16F21_wait gives send_req a reply buffer instead and reduces its result to 0 or -1.
 */
namespace CYVADOR
{
    using System;
    using System.Runtime.InteropServices;

    public class class_SendS16F21
    {
        /// <summary>
        /// Static, so every send shares one delegate, which stays reachable while replies are
        /// pending.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S16F21 = new class_CALLBACK.callback_send_rsp(class_SendS16F21.callback_S16F21);

        /// <summary>
        /// save_ptr must be a DSH_Malloc block in TS16F21_save layout, since the callback
        /// reads and frees it.
        /// </summary>
        public int SendS16F21(IntPtr save_ptr)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            if ((ret = class_S16F21.EncodeS16F21(ref smsg)) < 0)
            {
                // After an encode error or a negative SendS16F21_go result, save_ptr is not freed
                // and stays the caller's.
                return -1;
            }
            return this.SendS16F21_go(ref smsg, save_ptr);
        }

        public int SendS16F21(class_CALLBACK.callback_S16F22 callback, uint upara)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            if ((ret = class_S16F21.EncodeS16F21(ref smsg)) < 0)
            {
                return -1;
            }
            class_struct.TS16F21_save save = new class_struct.TS16F21_save();
            save.callback_app = callback;
            save.upara = upara;
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), 0x2422);
            Marshal.StructureToPtr(save, save_ptr, false);
            // Only a failed send frees the block here; otherwise callback_S16F21 frees it after
            // calling the delegate.
            if ((ret = this.SendS16F21_go(ref smsg, save_ptr)) < 0)
            {
                DSH_Malloc.FreeMemory(save_ptr);
            }
            return ret;
        }

        public int SendS16F21_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 14, cback_S16F21, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        private static int callback_S16F21(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            class_struct.TS16F21_save save = (class_struct.TS16F21_save) Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS16F21_save));
            int prj_space = 0;
            // With a negative end_status nothing is read, and the delegate gets 0.
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);
                // The reply is read as one ICODE_U2 item with HSMS.D_GetItem rather than through a
                // decode method; a failed read becomes end_status -1.
                if (HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_U2, ref prj_space, 1) < 0)
                {
                    end_status = -1;
                }
            }
            if (save.callback_class == null)
            {
                save.callback_app(end_status, prj_space, save.upara);
            }
            else
            {
                // callback_class receives the block pointer, which is freed right after it
                // returns.
                save.callback_class(end_status, prj_space, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        public int SendS16F21_wait(ref int prj_space)
        {
            int ret;
            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            // Cleared first so that an encode failure leaves the caller with 0.
            prj_space = 0;
            if ((ret = class_S16F21.EncodeS16F21(ref smsg)) < 0)
            {
                return -1;
            }
            IntPtr ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 0x242c);
            if ((ret = MsgSendReq.send_req(ref smsg, ptr, 14, null, IntPtr.Zero)) >= 0)
            {
                rsmsg = (DSHMSG) Marshal.PtrToStructure(ptr, typeof(DSHMSG));
                HSMS.D_InitItemGet(ref rsmsg);
                // Read only when send_req returned non-negative; otherwise ret keeps send_req's
                // negative value.
                ret = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_U2, ref prj_space, 1);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(ptr);
            // Any non-negative D_GetItem result becomes 0, and any failure, whether in sending or
            // reading, becomes -1.
            if (ret >= 0)
            {
                return 0;
            }
            return -1;
        }
    }
}
