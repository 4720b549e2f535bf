/*
 * Sends an S2F41 message built from a TRCMD_INFO and delivers the decoded S2F42 reply as a
 * TRCMD_ERR_INFO, either through callback_S2F41 or by waiting in SendS2F41_wait. The callback
 * overload stores the delegate and upara in a DSH_Malloc save block laid out as TS2F41_save, and
 * SendS2F41_go sends with the static callback. The callback decodes the whole reply, calls the
 * stored delegate and frees the block. The waiting form decodes into the caller's erinfo from a
 * reply buffer that it allocates and frees.
 */
using CYVADOR;
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
public class class_SendS2F41
{
        private static class_CALLBACK.callback_send_rsp cback_S2F41 = callback_S2F41;

        public int SendS2F41(TRCMD_INFO info, IntPtr save_ptr)
        {
                DSHMSG smsg = new DSHMSG();
    
                int st = class_S2F41.EncodeS2F41(ref smsg, info);

                if (st < 0)	return -1;

                st = SendS2F41_go(ref smsg, save_ptr);

                return(st);
        }

        public int SendS2F41(TRCMD_INFO info, class_CALLBACK.callback_S2F42 callback, uint upara)
        {

                DSHMSG smsg = new DSHMSG();

                int st = class_S2F41.EncodeS2F41(ref smsg, info);

                if (st < 0)	return -1;
    
                class_struct.TS2F41_save save_info = new class_struct.TS2F41_save();
                save_info.callback_app = callback;
                save_info.upara = upara;
    
                // Owned by callback_S2F41 from here on; it frees the block after the delegate
                // returns.
                IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_info), 9321);
                Marshal.StructureToPtr(save_info, save_ptr, false);
    
                st = SendS2F41_go(ref smsg, save_ptr);

                return(st);
        }


        public int SendS2F41_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
                int st = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S2F41, save_ptr);

                HSMS_LIB.free_DSHMSG(ref smsg);
    
                return(st);

        }


        private static int callback_S2F41(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
                int st = 0;
                // The delegate receives this freshly constructed structure when the send failed or
                // decoding did not succeed.
                TRCMD_ERR_INFO er_info = new TRCMD_ERR_INFO();

                // save_ptr must be laid out as TS2F41_save, including blocks passed by callers of
                // the first overload.
                class_struct.TS2F41_save cinfo = (class_struct.TS2F41_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS2F41_save));
    
                if (end_status >= 0) 
                {
                        st = class_S2F41.DecodeS2F42(ref rsmsg, ref er_info);
     	                if (st < 0) end_status = -1;
                }
                if (cinfo.callback_class != null) {
                        // The class callback gets save_ptr rather than upara, and the block is
                        // freed right after.
                        cinfo.callback_class(end_status, er_info, save_ptr);
                } else {
                        cinfo.callback_app(end_status, er_info, cinfo.upara);
                }
                DSH_Malloc.FreeMemory(save_ptr);
                return(0);

         }


        public int SendS2F41_wait(TRCMD_INFO info, ref TRCMD_ERR_INFO erinfo)
        {
                int st = 0;
    
                if (info == null) return -1;

                // This reads list[0] only when info holds an entry; its value must then be an ANSI
                // string pointer.
                string command = info.count > 0 ? Marshal.PtrToStringAnsi(info.list[0].val_data.value) : "";
    
                /* S2F41 構造体から DSHMSG smsg を作る */
    
                DSHMSG smsg = new DSHMSG();
                st = class_S2F41.EncodeS2F41(ref smsg, info);

                if (st < 0)	return -1;
    
                /* 応答待ちの message を送り、未答をデコードする */
    
                IntPtr msg_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9605);

                // The waiting form: no callback, and on a nonnegative status msg_ptr holds the
                // reply DSHMSG.
                st = MsgSendReq.send_req(ref smsg, msg_ptr, 9, null, IntPtr.Zero);
    
                if (st >= 0)		// 応答messageが到着、　応答messageの解読 
                {
                        DSHMSG rsmsg = (DSHMSG)Marshal.PtrToStructure(msg_ptr, typeof(DSHMSG));
                        st = class_S2F41.DecodeS2F42(ref rsmsg, ref erinfo);
                        HSMS_LIB.free_DSHMSG(ref rsmsg);
                }
    
                /* S2F42 構造体から erack 番地を取る */
        
                HSMS_LIB.free_DSHMSG(ref smsg);
                DSH_Malloc.FreeMemory(msg_ptr);
    
                // send_req's status when no reply arrived, otherwise DecodeS2F42's status.
                return(st);

        }
}
}
