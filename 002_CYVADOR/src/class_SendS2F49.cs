/*
 * Sends an S2F49 built from a TERCMD_INFO and decodes the S2F50 reply into a TRCMD_ERR_INFO. It
 * does so either through a static handler that gets the caller's callback from an unmanaged save
 * block, or by waiting and reading the reply from a DSHMSG-sized buffer. In both forms the encoded
 * request is freed after send_req returns.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    public class class_SendS2F49
    {
        /// <summary>
        /// The save block must use the TS2F49_save layout, because callback_S2F49 reads it that way
        /// and then frees it.
        /// </summary>
        public int SendS2F49(TERCMD_INFO info, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();

            int ret = class_S2F49.EncodeS2F49(ref smsg, info);
            if (ret<0)
                return -1;


            ret = SendS2F49_go(ref smsg, save_ptr);
            return ret;
        }

        public int SendS2F49(TERCMD_INFO info,class_CALLBACK.callback_S2F50 callback,UInt32 upara)
        {
            DSHMSG smsg = new DSHMSG();

            int ret = class_S2F49.EncodeS2F49(ref smsg, info);
            if (ret<0)
                return -1;

            class_struct.TS2F49_save save_mem = new class_struct.TS2F49_save();
            
            // 콜백 저장 정보 생성
            save_mem.callback_app = callback;
            save_mem.upara = upara;
            // Released by callback_S2F49 after dispatch, not here.
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_mem),9321);
            Marshal.StructureToPtr(save_mem, save_ptr,false);
            ret = SendS2F49_go(ref smsg, save_ptr);
            return ret;
        }

        private static class_CALLBACK.callback_send_rsp cback_S2F49 = new class_CALLBACK.callback_send_rsp(
            callback_S2F49);
        public int SendS2F49_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9,
                cback_S2F49, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        private static int callback_S2F49(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int ret = 0;

            TRCMD_ERR_INFO erinfo = new TRCMD_ERR_INFO();
            class_struct.TS2F49_save save_mem = new class_struct.TS2F49_save();
            save_mem = (class_struct.TS2F49_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS2F49_save));


            // Only a successful transfer is decoded, and a decode failure becomes end_status -1.
            // On a transfer failure, erinfo is passed on undecoded.
            if (end_status >= 0)
            {
                ret = class_S2F49.DecodeS2F50(ref rsmsg, ref erinfo);
                if (ret < 0) end_status = -1;
            }

            // A set callback_class is preferred and gets save_ptr, which is freed right after it
            // returns.
            if (save_mem.callback_class == null)
            {
                save_mem.callback_app(end_status, erinfo, save_mem.upara);
            }
            else
            {
                save_mem.callback_class(end_status, erinfo, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;

        }


        /// <summary>
        /// Returns -1 for null info or an encode failure, a negative send result unchanged, and
        /// otherwise DecodeS2F50's result. The request and the buffer are freed on every path after
        /// encoding.
        /// </summary>
        public int SendS2F49_wait(TERCMD_INFO info, ref TRCMD_ERR_INFO erinfo)
        {
            int ret = 0;

            if (info == null) return -1;

            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            ret = class_S2F49.EncodeS2F49(ref smsg, info);
            if (ret<0) return -1;
            IntPtr rws_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9605);


            ret = MsgSendReq.send_req(ref smsg, rws_ptr, 9, null, IntPtr.Zero);

            if (ret>=0)
            {
                rsmsg = (DSHMSG)Marshal.PtrToStructure(rws_ptr, typeof(DSHMSG));
                ret = class_S2F49.DecodeS2F50(ref rsmsg, ref erinfo);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }

            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(rws_ptr);

            return ret;
        }

    }
}
