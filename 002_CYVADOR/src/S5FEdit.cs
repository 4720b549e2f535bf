/*
 * Sends S5F3 and S5F5 and returns their replies, using the same order as the other senders:
 * encode, send_req, then free the request. The caller's callback travels in a save block to a
 * static handler, while the blocking form reads the reply from a DSHMSG buffer. S5F3's handler
 * pulls a single ack value out of the reply directly through the HSMS item reader, while its
 * blocking form uses DecodeS5F4. S5F5's reply is decoded into a TAL_S5F6_LIST.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    public class class_SendS5F3
    {
        public int SendS5F3(TAL_S5F3_INFO info, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();

            int ret = class_S5F3.EncodeS5F3(ref smsg, info);
            if (ret < 0)
                return -1;


            ret = SendS5F3_go(ref smsg, save_ptr);
            return ret;
        }

        /// <summary>
        /// The block is written as class_struct.TS5F3_save but read back in callback_S5F3 as
        /// class_struct.TTYPE_ACK_save, so the two layouts must agree. It is freed there, not here.
        /// </summary>
        public int SendS5F3(TAL_S5F3_INFO info, class_CALLBACK.callback_S5F4 callback, UInt32 upara)
        {
            DSHMSG smsg = new DSHMSG();

            int ret = class_S5F3.EncodeS5F3(ref smsg, info);
            if (ret < 0)
                return -1;

            class_struct.TS5F3_save save_mem = new class_struct.TS5F3_save();

            // 콜백 저장 정보 생성
            save_mem.callback_app = callback;
            save_mem.upara = upara;
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_mem), 9321);
            Marshal.StructureToPtr(save_mem, save_ptr, false);
            ret = SendS5F3_go(ref smsg, save_ptr);
            return ret;
        }

        private static class_CALLBACK.callback_send_rsp cback_S5F3 = new class_CALLBACK.callback_send_rsp(
            callback_S5F3);
        public int SendS5F3_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9,
                cback_S5F3, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        private static int callback_S5F3(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int ret = 0;
            // ack starts at 1 and keeps that value when the transfer fails, so in that case the
            // callback receives 1 rather than a decoded value.
            int ack=1;
            class_struct.TTYPE_ACK_save save_mem = new class_struct.TTYPE_ACK_save();
            save_mem = (class_struct.TTYPE_ACK_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TTYPE_ACK_save));


            if (end_status >= 0)
            {
                // The item cursor is reset before the first item of the reply is read into ack. A
                // read failure turns end_status into -1, and ack keeps whatever D_GetItem left in
                // it.
                HSMS.D_InitItemGet(ref rsmsg);
                ret = HSMS.D_GetItem(ref rsmsg,
                            8, ref ack, 1);
                if (ret < 0) end_status = -1;
            }

            // If callback_class is set, it receives save_ptr instead of upara and must not keep
            // it, because the block is freed just below.
            if (save_mem.callback_class == null)
            {
                save_mem.callback_app(end_status, ack, save_mem.upara);
            }
            else
            {
                save_mem.callback_class(end_status, ack, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;

        }


        /// <summary>
        /// Blocking form that returns -1 for null info or an encode failure and a negative send
        /// result unchanged. Otherwise it returns DecodeS5F4's result, with ack filled from the
        /// reply buffer.
        /// </summary>
        public int SendS5F3_wait(TAL_S5F3_INFO info, ref int ack)
        {
            int ret = 0;

            if (info == null) return -1;

            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            ret = class_S5F3.EncodeS5F3(ref smsg, info);
            if (ret < 0) return -1;
            IntPtr rws_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9604);


            ret = MsgSendReq.send_req(ref smsg, rws_ptr, 9, null, IntPtr.Zero);

            if (ret >= 0)
            {
                rsmsg = (DSHMSG)Marshal.PtrToStructure(rws_ptr, typeof(DSHMSG));
                ret = class_S5F3.DecodeS5F4(ref rsmsg, ref ack);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }

            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(rws_ptr);

            return ret;
        }

    }

    public class class_SendS5F5
    {
        public int SendS5F5(TAL_S5F5_INFO info, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();

            int ret = class_S5F5.EncodeS5F5(ref smsg, info);
            if (ret < 0)
                return -1;


            ret = SendS5F5_go(ref smsg, save_ptr);
            return ret;
        }

        /// <summary>
        /// The reply here is a list rather than an ack, so the block is class_struct.TS5F5_save and
        /// the handler passes a TAL_S5F6_LIST on.
        /// </summary>
        public int SendS5F5(TAL_S5F5_INFO info, class_CALLBACK.callback_S5F6 callback, UInt32 upara)
        {
            DSHMSG smsg = new DSHMSG();

            int ret = class_S5F5.EncodeS5F5(ref smsg, info);
            if (ret < 0)
                return -1;

            class_struct.TS5F5_save save_mem = new class_struct.TS5F5_save();

            // 콜백 저장 정보 생성
            save_mem.callback_app = callback;
            save_mem.upara = upara;
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_mem), 9639);
            Marshal.StructureToPtr(save_mem, save_ptr, false);
            ret = SendS5F5_go(ref smsg, save_ptr);
            return ret;
        }

        public int SendS5F5_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9,
                cback_S5F5, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return ret;
        }

        private static class_CALLBACK.callback_send_rsp cback_S5F5 = new class_CALLBACK.callback_send_rsp(
            callback_S5F5);
        public static int callback_S5F5(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int ret = 0;

            // A new list is created for each reply, so a failed transfer hands the callback an
            // undecoded list.
            TAL_S5F6_LIST list = new TAL_S5F6_LIST();
            class_struct.TS5F5_save save_mem = new class_struct.TS5F5_save();
            save_mem = (class_struct.TS5F5_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS5F5_save));


            if (end_status >= 0)
            {
                ret = class_S5F5.DecodeS5F6(ref rsmsg, ref list);
                if (ret < 0) end_status = -1;
            }

            if (save_mem.callback_class == null)
            {
                save_mem.callback_app(end_status, list, save_mem.upara);
            }
            else
            {
                save_mem.callback_class(end_status, list, save_ptr);
            }
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;

        }


        /// <summary>
        /// Resets list before anything else, replacing null with a new list and clearing an
        /// existing one, so even the -1 returns for null info or an encode failure leave the caller
        /// an emptied list.
        /// </summary>
        public int SendS5F5_wait(TAL_S5F5_INFO info, ref TAL_S5F6_LIST list)

        {
            if (list == null) list = new TAL_S5F6_LIST();
            else list.clear();
            int ret = 0;

            if (info == null) return -1;

            DSHMSG smsg = new DSHMSG();
            DSHMSG rsmsg = new DSHMSG();
            ret = class_S5F5.EncodeS5F5(ref smsg, info);
            if (ret < 0) return -1;
            IntPtr rws_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9609);


            ret = MsgSendReq.send_req(ref smsg, rws_ptr, 9, null, IntPtr.Zero);

            // DecodeS5F6 fills the caller's own list, and its result replaces the send result.
            if (ret >= 0)
            {
                rsmsg = (DSHMSG)Marshal.PtrToStructure(rws_ptr, typeof(DSHMSG));
                ret = class_S5F5.DecodeS5F6(ref rsmsg, ref list);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }

            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(rws_ptr);

            return ret;
        }
    }
}
