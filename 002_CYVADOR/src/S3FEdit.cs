/*
 * Sends four Stream 3 requests (S3F17, S3F23, S3F25, S3F27) and turns each reply into an
 * error-info object, and each of the four classes follows the same pattern. A request is encoded
 * into a DSHMSG and passed to MsgSendReq.send_req, and the local message is freed once send_req
 * has returned. In the asynchronous form, a save block in unmanaged memory carries the caller's
 * callback and upara through send_req to a static response handler. That handler decodes the
 * reply, calls the caller back and then frees the block. The _wait form passes a buffer instead of
 * a handler, reads the reply from that buffer when send_req succeeds and decodes it inline.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    /// <summary>
    /// Sends S3F17 built from a TCACT_INFO and decodes its S3F18 reply into a TCACT_ERR_INFO.
    /// </summary>
    public class class_SendS3F17
    {
        /// <summary>
        /// Sends with a save block the caller already built, which must be laid out as
        /// class_struct.TS3F17_save, because callback_S3F17 reads it with that layout and releases
        /// it through DSH_Malloc.FreeMemory. On encode failure it returns -1 without sending and
        /// leaves the block untouched; otherwise it returns send_req's result.
        /// </summary>
        public int SendS3F17(TCACT_INFO info, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();

            int ret = class_S3F17.EncodeS3F17(ref smsg, info);
            if (ret<0)
                return -1;


            ret = SendS3F17_go(ref smsg, save_ptr);
            return ret;
        }

        /// <summary>
        /// Builds the save block itself from callback and upara and hands its pointer to the send.
        /// On encode failure it returns -1 before anything is allocated.
        /// </summary>
        public int SendS3F17(TCACT_INFO info,class_CALLBACK.callback_S3F18 callback,UInt32 upara)
        {
            DSHMSG smsg = new DSHMSG();

            int ret = class_S3F17.EncodeS3F17(ref smsg, info);
            if (ret<0)
                return -1;

            class_struct.TS3F17_save save_mem = new class_struct.TS3F17_save();
            
            // 콜백 저장 정보 생성
            save_mem.callback_app = callback;
            save_mem.upara = upara;
            // Only callback_app and upara are filled here, and the block is freed by
            // callback_S3F17 after the reply is dispatched, not by this method.
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_mem),9321);
            Marshal.StructureToPtr(save_mem, save_ptr,false);
            ret = SendS3F17_go(ref smsg, save_ptr);
            return ret;
        }

        /// <summary>
        /// One delegate instance is held in a static field and shared by every asynchronous send of
        /// this class, so it stays reachable while requests are pending.
        /// </summary>
        private static class_CALLBACK.callback_send_rsp cback_S3F17 = new class_CALLBACK.callback_send_rsp(
            callback_S3F17);
        /// <summary>
        /// Passes IntPtr.Zero as the reply buffer and cback_S3F17 as the handler, so the reply goes
        /// to callback_S3F17 together with save_ptr instead of being returned here.
        /// </summary>
        public int SendS3F17_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9,
                cback_S3F17, save_ptr);
            // The encoded message is released as soon as send_req returns, whatever it returned,
            // so smsg must not be used after this call.
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        /// <summary>
        /// Response handler for every S3F17 sent through SendS3F17_go.
        /// </summary>
        private static int callback_S3F17(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int ret = 0;

            TCACT_ERR_INFO erinfo = new TCACT_ERR_INFO();
            class_struct.TS3F17_save save_mem = new class_struct.TS3F17_save();
            save_mem = (class_struct.TS3F17_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS3F17_save));


            // Decoding happens only when the transfer reported success; a negative end_status is
            // passed on as is, with erinfo left freshly constructed. A decode failure turns
            // end_status into -1, so the caller sees one failure path for both cases.
            if (end_status >= 0)
            {
                ret = class_S3F17.DecodeS3F18(ref rsmsg, ref erinfo);
                if (ret < 0) end_status = -1;
            }

            // When callback_class is set, it takes precedence and receives save_ptr itself instead
            // of upara. The block is freed right after, so that callback must not keep the pointer
            // once it returns.
            if (save_mem.callback_class == null)
            {
                save_mem.callback_app(end_status, erinfo, save_mem.upara);
            }
            else
            {
                save_mem.callback_class(end_status, erinfo, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            // Returns 0 regardless of end_status or the decode result.
            return 0;

        }


        /// <summary>
        /// Blocking form that returns -1 for a null info or an encode failure. Otherwise it returns
        /// send_req's result if that is negative, or DecodeS3F18's result once a reply has been
        /// read, so a failed send skips decoding and its negative code comes back unchanged.
        /// </summary>
        public int SendS3F17_wait(TCACT_INFO info, ref TCACT_ERR_INFO erinfo)
        {
            int ret = 0;

            if (info == null) return -1;

            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            ret = class_S3F17.EncodeS3F17(ref smsg, info);
            if (ret<0) return -1;
            // The reply buffer is sized for one DSHMSG, because send_req, given a buffer and no
            // handler, leaves the reply message there.
            IntPtr rws_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9605);


            ret = MsgSendReq.send_req(ref smsg, rws_ptr, 9, null, IntPtr.Zero);

            if (ret>=0)
            {
                // The reply is read from the buffer only after a non-negative send result, and its
                // contents are freed right after decoding.
                rsmsg = (DSHMSG)Marshal.PtrToStructure(rws_ptr, typeof(DSHMSG));
                ret = class_S3F17.DecodeS3F18(ref rsmsg, ref erinfo);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }

            // The request and the buffer are freed on success and failure alike, so every path
            // after encoding releases both.
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(rws_ptr);

            return ret;
        }

    }

    /// <summary>
    /// Same pattern for S3F23, which sends a TPORTG_INFO and decodes the S3F24 reply into a
    /// TCACT_ERR_INFO.
    /// </summary>
    public class class_SendS3F23
    {
        public int SendS3F23(TPORTG_INFO info, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();

            int ret = class_S3F23.EncodeS3F23(ref smsg, info);
            if (ret<0)
                return -1;


            ret = SendS3F23_go(ref smsg, save_ptr);
            return ret;
        }

        public int SendS3F23(TPORTG_INFO info,class_CALLBACK.callback_S3F24 callback,UInt32 upara)
        {
            DSHMSG smsg = new DSHMSG();

            int ret = class_S3F23.EncodeS3F23(ref smsg, info);
            if (ret<0)
                return -1;

            class_struct.TS3F23_save save_mem = new class_struct.TS3F23_save();
            
            // 콜백 저장 정보 생성
            save_mem.callback_app = callback;
            save_mem.upara = upara;
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_mem),9321);
            Marshal.StructureToPtr(save_mem, save_ptr,false);
            ret = SendS3F23_go(ref smsg, save_ptr);
            return ret;
        }

        private static class_CALLBACK.callback_send_rsp cback_S3F23 = new class_CALLBACK.callback_send_rsp(
            callback_S3F23);
        public int SendS3F23_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9,
                cback_S3F23, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        private static int callback_S3F23(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int ret = 0;

            TCACT_ERR_INFO erinfo = new TCACT_ERR_INFO();
            class_struct.TS3F23_save save_mem = new class_struct.TS3F23_save();
            save_mem = (class_struct.TS3F23_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS3F23_save));


            if (end_status >= 0)
            {
                ret = class_S3F23.DecodeS3F24(ref rsmsg, ref erinfo);
                if (ret < 0) end_status = -1;
            }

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


        public int SendS3F23_wait(TPORTG_INFO info, ref TCACT_ERR_INFO erinfo)
        {
            int ret = 0;

            if (info == null) return -1;

            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            ret = class_S3F23.EncodeS3F23(ref smsg, info);
            if (ret<0) return -1;
            IntPtr rws_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9605);


            ret = MsgSendReq.send_req(ref smsg, rws_ptr, 9, null, IntPtr.Zero);

            if (ret>=0)
            {
                rsmsg = (DSHMSG)Marshal.PtrToStructure(rws_ptr, typeof(DSHMSG));
                ret = class_S3F23.DecodeS3F24(ref rsmsg, ref erinfo);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }

            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(rws_ptr);

            return ret;
        }

    }
    /// <summary>
    /// Same pattern for S3F25, which sends a TPORT_INFO; the S3F26 reply also decodes into a
    /// TCACT_ERR_INFO.
    /// </summary>
    public class class_SendS3F25
    {
        public int SendS3F25(TPORT_INFO info, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();

            int ret = class_S3F25.EncodeS3F25(ref smsg, info);
            if (ret<0)
                return -1;


            ret = SendS3F25_go(ref smsg, save_ptr);
            return ret;
        }

        public int SendS3F25(TPORT_INFO info,class_CALLBACK.callback_S3F26 callback,UInt32 upara)
        {
            DSHMSG smsg = new DSHMSG();

            int ret = class_S3F25.EncodeS3F25(ref smsg, info);
            if (ret<0)
                return -1;

            class_struct.TS3F25_save save_mem = new class_struct.TS3F25_save();
            
            // 콜백 저장 정보 생성
            save_mem.callback_app = callback;
            save_mem.upara = upara;
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_mem),9321);
            Marshal.StructureToPtr(save_mem, save_ptr,false);
            ret = SendS3F25_go(ref smsg, save_ptr);
            return ret;
        }

        private static class_CALLBACK.callback_send_rsp cback_S3F25 = new class_CALLBACK.callback_send_rsp(
            callback_S3F25);
        public int SendS3F25_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9,
                cback_S3F25, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        private static int callback_S3F25(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int ret = 0;

            TCACT_ERR_INFO erinfo = new TCACT_ERR_INFO();
            class_struct.TS3F25_save save_mem = new class_struct.TS3F25_save();
            save_mem = (class_struct.TS3F25_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS3F25_save));


            if (end_status >= 0)
            {
                ret = class_S3F25.DecodeS3F26(ref rsmsg, ref erinfo);
                if (ret < 0) end_status = -1;
            }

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


        public int SendS3F25_wait(TPORT_INFO info, ref TCACT_ERR_INFO erinfo)
        {
            int ret = 0;

            if (info == null) return -1;

            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            ret = class_S3F25.EncodeS3F25(ref smsg, info);
            if (ret<0) return -1;
            IntPtr rws_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9605);


            ret = MsgSendReq.send_req(ref smsg, rws_ptr, 9, null, IntPtr.Zero);

            if (ret>=0)
            {
                rsmsg = (DSHMSG)Marshal.PtrToStructure(rws_ptr, typeof(DSHMSG));
                ret = class_S3F25.DecodeS3F26(ref rsmsg, ref erinfo);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }

            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(rws_ptr);

            return ret;
        }

    }
    /// <summary>
    /// Same pattern for S3F27, which sends a TACCESS_INFO, but the S3F28 reply decodes into a
    /// TACCESS_ERR_INFO, so callback_S3F28 receives that type.
    /// </summary>
    public class class_SendS3F27
    {
        public int SendS3F27(TACCESS_INFO info, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();

            int ret = class_S3F27.EncodeS3F27(ref smsg, info);
            if (ret<0)
                return -1;


            ret = SendS3F27_go(ref smsg, save_ptr);
            return ret;
        }

        public int SendS3F27(TACCESS_INFO info,class_CALLBACK.callback_S3F28 callback,UInt32 upara)
        {
            DSHMSG smsg = new DSHMSG();

            int ret = class_S3F27.EncodeS3F27(ref smsg, info);
            if (ret<0)
                return -1;

            class_struct.TS3F27_save save_mem = new class_struct.TS3F27_save();
            
            // 콜백 저장 정보 생성
            save_mem.callback_app = callback;
            save_mem.upara = upara;
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_mem),9321);
            Marshal.StructureToPtr(save_mem, save_ptr,false);
            ret = SendS3F27_go(ref smsg, save_ptr);
            return ret;
        }

        private static class_CALLBACK.callback_send_rsp cback_S3F27 = new class_CALLBACK.callback_send_rsp(
            callback_S3F27);
        public int SendS3F27_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9,
                cback_S3F27, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        private static int callback_S3F27(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int ret = 0;

            TACCESS_ERR_INFO erinfo = new TACCESS_ERR_INFO();
            class_struct.TS3F27_save save_mem = new class_struct.TS3F27_save();
            save_mem = (class_struct.TS3F27_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS3F27_save));


            if (end_status >= 0)
            {
                ret = class_S3F27.DecodeS3F28(ref rsmsg, ref erinfo);
                if (ret < 0) end_status = -1;
            }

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
        /// erinfo is passed to DecodeS3F28 only when send_req succeeds; otherwise it is left as the
        /// caller gave it.
        /// </summary>
        public int SendS3F27_wait(TACCESS_INFO info, ref TACCESS_ERR_INFO erinfo)
        {
            int ret = 0;

            if (info == null) return -1;

            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            ret = class_S3F27.EncodeS3F27(ref smsg, info);
            if (ret<0) return -1;
            IntPtr rws_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9605);


            ret = MsgSendReq.send_req(ref smsg, rws_ptr, 9, null, IntPtr.Zero);

            if (ret>=0)
            {
                rsmsg = (DSHMSG)Marshal.PtrToStructure(rws_ptr, typeof(DSHMSG));
                ret = class_S3F27.DecodeS3F28(ref rsmsg, ref erinfo);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }

            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(rws_ptr);

            return ret;
        }

    }
}
