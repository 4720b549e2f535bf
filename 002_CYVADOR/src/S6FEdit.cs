/*
 * Requests S6F15 by a ceid and S6F19 by an rpid and decodes their replies into a TCE_CONTENT and a
 * TRP_CONTENT. Both classes follow the order encode, send_req, then free the request. The
 * asynchronous form keeps the caller's callback and upara in an unmanaged save block that a static
 * handler reads back, dispatches and frees. The _wait form reads the reply from a DSHMSG-sized
 * buffer once send_req succeeds. S6F19 also stores the rpid in its save block, because the reply
 * decoder needs it.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    // S6F15 사용
    public class class_SendS6F15
    {
        public const int BUFF_SIZE = 1024;

        /// <summary>
        /// The caller's block must use the TS6F15_save layout and be freeable by
        /// DSH_Malloc.FreeMemory, since callback_S6F15 reads and releases it.
        /// </summary>
        public int SendS6F15(UInt32 ceid, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();

            int ret = class_S6F15.EncodeS6F15(ref smsg, ceid);
            if (ret < 0)
                return -1;


            ret = SendS6F15_go(ref smsg, save_ptr);
            return ret;
        }

        public int SendS6F15(UInt32 ceid, class_CALLBACK.callback_S6F16 callback, UInt32 upara)
        {
            DSHMSG smsg = new DSHMSG();

            int ret = class_S6F15.EncodeS6F15(ref smsg, ceid);
            if (ret < 0)
                return -1;

            class_struct.TS6F15_save save_mem = new class_struct.TS6F15_save();

            // 콜백 저장 정보 생성
            save_mem.callback_app = callback;
            save_mem.upara = upara;
            // Freed by callback_S6F15 after it dispatches the reply; this method does not free it.
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_mem), 9639);
            Marshal.StructureToPtr(save_mem, save_ptr, false);
            ret = SendS6F15_go(ref smsg, save_ptr);
            return ret;
        }

        public int SendS6F15_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9,
                cback_S6F15, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        /// <summary>
        /// Held in a static field so that a single handler delegate stays reachable and is shared
        /// by all pending sends.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S6F15 = new class_CALLBACK.callback_send_rsp(
            callback_S6F15);
        public static int callback_S6F15(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int ret = 0;

            TCE_CONTENT info = new TCE_CONTENT();
            class_struct.TS6F15_save save_mem = new class_struct.TS6F15_save();
            save_mem = (class_struct.TS6F15_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS6F15_save));

            // A negative end_status skips decoding and leaves info new, and a decode failure
            // reaches the callback as -1.
            if (end_status >= 0)
            {
                ret = class_S6F15.DecodeS6F16(ref rsmsg, ref info);
                if (ret < 0) end_status = -1;
            }

            if (save_mem.callback_class == null)
            {
                save_mem.callback_app((int)end_status, info, save_mem.upara);
            }
            else
            {
                save_mem.callback_class((int)end_status, info, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;

        }


        /// <summary>
        /// info must be an existing object: null returns -1 before encoding, and DecodeS6F16 fills
        /// it in place. The method returns a negative send result unchanged, or else the decode
        /// result.
        /// </summary>
        public int SendS6F15_wait(UInt32 ceid, ref TCE_CONTENT info)
        {
            int ret = 0;

            if (info == null) return -1;

            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            ret = class_S6F15.EncodeS6F15(ref smsg, ceid);
            if (ret < 0) return -1;
            IntPtr rws_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9609);


            ret = MsgSendReq.send_req(ref smsg, rws_ptr, 9, null, IntPtr.Zero);

            if (ret >= 0)
            {
                rsmsg = (DSHMSG)Marshal.PtrToStructure(rws_ptr, typeof(DSHMSG));
                ret = class_S6F15.DecodeS6F16(ref rsmsg, ref info);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }

            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(rws_ptr);

            return ret;
        }
    }

    public class class_SendS6F19
    {
        public const int BUFF_SIZE = 1024;

        /// <summary>
        /// A caller-built block must already hold the rpid, since callback_S6F19 decodes with
        /// save_mem.rpid and not with this rpid argument.
        /// </summary>
        public int SendS6F19(UInt32 rpid, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();

            int ret = class_S6F19.EncodeS6F19(ref smsg, rpid);
            if (ret < 0)
                return -1;


            ret = SendS6F19_go(ref smsg, save_ptr);
            return ret;
        }

        public int SendS6F19(UInt32 rpid, class_CALLBACK.callback_S6F20 callback, UInt32 upara)
        {
            DSHMSG smsg = new DSHMSG();

            int ret = class_S6F19.EncodeS6F19(ref smsg, rpid);
            if (ret < 0)
                return -1;

            class_struct.TS6F19_save save_mem = new class_struct.TS6F19_save();

            // 콜백 저장 정보 생성
            save_mem.callback_app = callback;
            save_mem.upara = upara;
            // The rpid is kept in the block because DecodeS6F20 needs it and the handler can
            // recover it only from save_ptr.
            save_mem.rpid = rpid;
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_mem), 9639);
            Marshal.StructureToPtr(save_mem, save_ptr, false);
            ret = SendS6F19_go(ref smsg, save_ptr);
            return ret;
        }

        public int SendS6F19_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9,
                cback_S6F19, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        private static class_CALLBACK.callback_send_rsp cback_S6F19 = new class_CALLBACK.callback_send_rsp(
            callback_S6F19);
        public static int callback_S6F19(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int ret = 0;

            TRP_CONTENT info = new TRP_CONTENT();
            class_struct.TS6F19_save save_mem = new class_struct.TS6F19_save();
            save_mem = (class_struct.TS6F19_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS6F19_save));


            if (end_status >= 0)
            {
                // Decodes with the rpid saved at send time, so the rpid used is the one of the
                // request being answered.
                ret = class_S6F19.DecodeS6F20(ref rsmsg, save_mem.rpid, ref info);
                if (ret < 0) end_status = -1;
            }

            if (save_mem.callback_class == null)
            {
                save_mem.callback_app((int)end_status, info, save_mem.upara);
            }
            else
            {
                // callback_class gets save_ptr itself; the block is freed just below, so the
                // callback must not keep it.
                save_mem.callback_class((int)end_status, info, save_ptr);
            }

            DSH_Malloc.FreeMemory(save_ptr);
            return 0;

        }


        /// <summary>
        /// Same rules as SendS6F15_wait, except that rpid goes straight to DecodeS6F20, since no
        /// save block is involved.
        /// </summary>
        public int SendS6F19_wait(UInt32 rpid, ref TRP_CONTENT info)
        {
            int ret = 0;

            if (info == null) return -1;

            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            ret = class_S6F19.EncodeS6F19(ref smsg, rpid);

            if (ret < 0) return -1;


            IntPtr rws_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9609);


            ret = MsgSendReq.send_req(ref smsg, rws_ptr, 9, null, IntPtr.Zero);

            if (ret >= 0)
            {
                rsmsg = (DSHMSG)Marshal.PtrToStructure(rws_ptr, typeof(DSHMSG));
                ret = class_S6F19.DecodeS6F20(ref rsmsg, rpid, ref info);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }

            // The request and the reply buffer are freed on every path after encoding.
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(rws_ptr);

            return ret;
        }
    }
}
