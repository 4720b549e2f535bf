/*
 * Sends S2F37 messages built from a TEDER_INFO and returns the S2F38 ack either through
 * callback_S2F37 or by waiting in SendS2F37_wait. clear, set_ceed and add_ceid build up an
 * instance-level TEDER_INFO, creating it on first use. The asynchronous overloads meet in
 * SendS2F37_go, which registers the static callback with MsgSendReq.send_req along with a
 * DSH_Malloc save block. The callback reads a one-byte ack, calls the stored delegate and frees
 * the block.
 */
using CYVADOR;
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
public class class_SendS2F37
{
        private static class_CALLBACK.callback_send_rsp cback_S2F37 = callback_S2F37;
        /// <summary>
        /// Per instance rather than static, so each class_SendS2F37 has its own list and ceed flag.
        /// </summary>
        private TEDER_INFO s2f37_info; 

        public void clear()
        {
                // When nothing was created yet, clear leaves the field null, so ceed is not set to
                // true.
                if (s2f37_info == null) return;

                s2f37_info.ceed = true;

                s2f37_info.id_list = new uint[0];
                s2f37_info.count = 0;
        }

        public void set_ceed(bool ceed)
        {
                if (s2f37_info == null) s2f37_info = new TEDER_INFO();

                s2f37_info.ceed = ceed;

        }

        public int add_ceid(uint ceid)
        {
                if (s2f37_info == null) s2f37_info = new TEDER_INFO();

                // Array.Resize on a null array makes a new one, so the first call yields a
                // one-element list; with count 1 the array grows to 2 and the CEID goes to index
                // 1.
                Array.Resize(ref s2f37_info.id_list, s2f37_info.count + 1);
                s2f37_info.id_list[s2f37_info.count] = ceid;
                s2f37_info.count++;

                // Always returns 0; there is no failing case.
                return(0);
        }


        /// <summary>
        /// The caller's save_ptr must point to a DSH_Malloc block laid out as TTYPE_ACK_save,
        /// because the callback frees it.
        /// </summary>
        public int SendS2F37(TEDER_INFO info, IntPtr save_ptr)
        {

                DSHMSG smsg = new DSHMSG();

                int st = class_S2F37.EncodeS2F37(ref smsg, info);

                if (st < 0)	return -1;

                st = SendS2F37_go(ref smsg, save_ptr);

                return(st);

        }

        public int SendS2F37(TEDER_INFO info, class_CALLBACK.callback_S2F38 callback, uint upara)
        {
                DSHMSG smsg = new DSHMSG();

                int st = class_S2F37.EncodeS2F37(ref smsg, info);

                if (st < 0)	return -1;

                class_struct.TS2F37_save save_info = new class_struct.TS2F37_save();
                save_info.callback_app = callback;
                save_info.upara = upara;

                // callback_S2F37 takes over this block and frees it after calling the delegate.
                IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_info), 9321);
                Marshal.StructureToPtr(save_info, save_ptr, false);

                st = SendS2F37_go(ref smsg, save_ptr);

                return(st);

        }


        public int SendS2F37_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
                int st = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S2F37, save_ptr);

                // The request is freed right after send_req, on both success and failure.
                HSMS_LIB.free_DSHMSG(ref smsg);

                return(st);

        }

        private static int callback_S2F37(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
                int st = 0;
                // Reported as the ack when end_status is negative or the binary item cannot be
                // read.
                int dat_ack = 1;

                class_struct.TTYPE_ACK_save cinfo = (class_struct.TTYPE_ACK_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TTYPE_ACK_save));

                if (end_status >= 0)
                {
                        HSMS.D_InitItemGet(ref rsmsg);
                        st = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref dat_ack, 1);
                        if (st < 0) end_status = -1;
                }

                // callback_class receives the save block instead of upara; the block is freed as
                // soon as that call returns.
                if (cinfo.callback_class != null) {
                        cinfo.callback_class(end_status, dat_ack, save_ptr);
                } else {
                        cinfo.callback_app(end_status, dat_ack, cinfo.upara);
                }
                DSH_Malloc.FreeMemory(save_ptr);
                return(0);

        }

       public int SendS2F37_wait(TEDER_INFO info, ref int ack)
        {
                int st = 0;

                if (info == null) return -1;

                /* S2F37 構造体から DSHMSG smsg を作る */

                DSHMSG smsg = new DSHMSG();
                st = class_S2F37.EncodeS2F37(ref smsg, info);

                if (st < 0)	return -1;

                /* 応答待ちの message を送り、未答をデコードする */

                IntPtr msg_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9605);

                st = MsgSendReq.send_req(ref smsg, msg_ptr, 9, null, IntPtr.Zero);

                if (st >= 0)	/* 応答message到着、応答messageの解読 */
                {
                        DSHMSG rsmsg = (DSHMSG)Marshal.PtrToStructure(msg_ptr, typeof(DSHMSG));
                        st = class_S2F37.DecodeS2F38(ref rsmsg, ref ack);
                        HSMS_LIB.free_DSHMSG(ref rsmsg);
                }

                /* S2F38 構造体から ack 番地を取る */

                HSMS_LIB.free_DSHMSG(ref smsg);
                DSH_Malloc.FreeMemory(msg_ptr);

                return(st);
        }

}
}
