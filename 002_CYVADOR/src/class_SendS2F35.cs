/*
 * Sends S2F35 messages built from a TCE_LIST and returns an S2F36 ack, either through
 * callback_S2F35 or by waiting in SendS2F35_wait. clear, add_ceid and add_rpid edit a list kept in
 * a static field, so every instance shares it. The callback_S2F36 overload wraps its delegate as a
 * callback_ack and joins the callback_ack overload, which stores the delegate and upara in a
 * DSH_Malloc save block and sends through SendS2F35_go. The callback later reads a one-byte ack,
 * calls the stored delegate and frees the block.
 */
using CYVADOR;
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace CYVADOR
{
public class class_SendS2F35
{
        private static class_CALLBACK.callback_send_rsp cback_S2F35 = callback_S2F35;

        /// <summary>
        /// Static, so entries added through one instance are seen and cleared by all instances.
        /// </summary>
        static private TCE_LIST tce_list;
        public void clear()
        {
                if (tce_list == null) return;

                for (int i = 0; i < tce_list.count; i++)
                        tce_list.ce_list[i].clear();

                // The array keeps its length; the next add_ceid resizes it to count + 1, so after
                // clearing three links the array shrinks to one and the new link lands at index 0.
                tce_list.count = 0;
        }

        public void add_ceid(uint ceid)
        {
                if (tce_list == null)
                {
                        tce_list = new TCE_LIST();

                }

                Array.Resize(ref tce_list.ce_list, tce_list.count + 1);
                // Postfix count++ stores at the old count: with count 2 the array grows to 3,
                // index 2 is filled and count becomes 3.
                tce_list.ce_list[tce_list.count++] = new TCE_LINK(ceid);
        }

        public int add_rpid(int index, uint rpid)
        {
                if (tce_list == null) return -1;

                // Only indexes 0 to count - 1 are valid; a missing list or an index outside that
                // range returns -1 without any change.
                if ((index < 0) || (index >= tce_list.count))
		    {
		        return -1;
	        }
                tce_list.ce_list[index].add_rpid(rpid);

                return(0);
        }


        public int SendS2F35(TCE_LIST info, IntPtr save_ptr)
        {

                DSHMSG smsg = new DSHMSG();

                int st = class_S2F35.EncodeS2F35(ref smsg, info);

                if (st < 0)	return -1;

                st = SendS2F35_go(ref smsg, save_ptr);

                return(st);

        }

        /// <summary>
        /// The callback_ack made from each callback_S2F36, kept for as long as the caller keeps
        /// that callback, because the save block holds it only as a native pointer.
        /// </summary>
        static private ConditionalWeakTable<class_CALLBACK.callback_S2F36, class_CALLBACK.callback_ack> ack_of_S2F36 =
                new ConditionalWeakTable<class_CALLBACK.callback_S2F36, class_CALLBACK.callback_ack>();

        /// <summary>
        /// Sends through the callback_ack form, which the S2F36 ack reaches in the same way.
        /// </summary>
        public int SendS2F35(TCE_LIST info, class_CALLBACK.callback_S2F36 callback, uint upara)
        {
            // GetValue creates the callback_ack wrapper only on the first send with a given
            // delegate and returns that same wrapper afterwards.
            int st = SendS2F35(info, ack_of_S2F36.GetValue(callback, cb => new class_CALLBACK.callback_ack(cb)), upara);
            return(st);
        }

        public int SendS2F35(TCE_LIST info, class_CALLBACK.callback_ack callback, uint upara)
        {
                DSHMSG smsg = new DSHMSG();

                int st = class_S2F35.EncodeS2F35(ref smsg, info);

                if (st < 0)	return -1;

                class_struct.TS2F35_save save_info = new class_struct.TS2F35_save();
                save_info.callback_app = callback;
                save_info.upara = upara;

                IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_info), 9321);
                Marshal.StructureToPtr(save_info, save_ptr, false);

                st = SendS2F35_go(ref smsg, save_ptr);

                return(st);
        }


        public int SendS2F35_go(ref DSHMSG smsg, IntPtr save_ptr)
        {

                int st = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S2F35, save_ptr);

                HSMS_LIB.free_DSHMSG(ref smsg);

                return(st);

        }


        private static int callback_S2F35(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
                int st = 0;
                // Stays 1 when end_status is negative or the binary item cannot be read.
                int dat_ack = 1;

                class_struct.TTYPE_ACK_save cinfo = (class_struct.TTYPE_ACK_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TTYPE_ACK_save));

                if (end_status >= 0)
                {
                        HSMS.D_InitItemGet(ref rsmsg);
                        st = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref dat_ack, 1);
                        if (st < 0) end_status = -1;
                }

                if (cinfo.callback_class != null) {
                        // The class callback gets save_ptr itself, which is freed as soon as this
                        // call returns.
                        cinfo.callback_class(end_status, dat_ack, save_ptr);
                } else {
                        cinfo.callback_app(end_status, dat_ack, cinfo.upara);
                }

                DSH_Malloc.FreeMemory(save_ptr);
                return(0);

        }

       public int SendS2F35_wait(TCE_LIST info, ref int ack)
        {
                int st = 0;

                if (info == null) return -1;

                /* S2F35 構造体から DSHMSG smsg を作る */

                DSHMSG smsg = new DSHMSG();
                st = class_S2F35.EncodeS2F35(ref smsg, info);

                if (st < 0)	return -1;

                /* 応答待ちの message を送り、未答をデコードする */

                IntPtr msg_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9605);

                // With a reply buffer and no callback, a nonnegative status means the S2F36 reply
                // was written into msg_ptr.
                st = MsgSendReq.send_req(ref smsg, msg_ptr, 9, null, IntPtr.Zero);

                if (st >= 0)	/* 応答message到着、応答messageの解読 */
                {
                        DSHMSG rsmsg = (DSHMSG)Marshal.PtrToStructure(msg_ptr, typeof(DSHMSG));
                        st = class_S2F35.DecodeS2F36(ref rsmsg, ref ack);
                        HSMS_LIB.free_DSHMSG(ref rsmsg);
                }

                /* S2F36 構造体から ack 番地を取る */

                HSMS_LIB.free_DSHMSG(ref smsg);
                DSH_Malloc.FreeMemory(msg_ptr);

                return(st);
        }

}
}
