/*
 * Sends S10F5, built from a TTERM_MULTI_INFO, and reads the single binary ACKC10 of the S10F6
 * reply. The asynchronous path stores the callback and user parameter in a TS10F5_save block in
 * unmanaged memory. callback_S10F5 decodes the acknowledge, calls the callback and frees that
 * block. SendS10F5_wait waits for the reply and decodes it through class_S10F5.DecodeS10F6. The
 * request is freed after each send.
 */
using System;
using System.Runtime.InteropServices;

    

namespace CYVADOR
{
    /// <summary>
    /// Send S10F5
    /// </summary>
    public class class_SendS10F5
    {
        /// <summary>
        /// Every asynchronous S10F5 send shares this one static delegate.
        /// </summary>
        static class_CALLBACK.callback_send_rsp cback_S10F5 = new class_CALLBACK.callback_send_rsp(callback_S10F5);

        //<<<	SEND S10F5 : 	S10F5		>>>	

        /// <summary>
        /// Send S10F5 msg Setting data
        /// </summary>
        public int SendS10F5(TTERM_MULTI_INFO info, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();

            // When encoding fails, nothing is sent and the result is -1.
            int ret = class_S10F5.EncodeS10F5(ref smsg, info);
            if (ret < 0) return -1;
            ret = SendS10F5_go(ref smsg, save_ptr);
            return ret;
        }
        public int SendS10F5(TTERM_MULTI_INFO info, class_CALLBACK.callback_S10F6 callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG();

            int ret = class_S10F5.EncodeS10F5(ref smsg, info);
            if (ret < 0) return -1;

            // Only callback_app and upara are filled, so the callback dispatches to callback_app
            // when callback_class is null.
            class_struct.TS10F5_save save_data = new class_struct.TS10F5_save();
            save_data.callback_app = callback;
            save_data.upara = upara;
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_data), 9245);
            Marshal.StructureToPtr(save_data, save_ptr, false);

            ret = SendS10F5_go(ref smsg, save_ptr);

            // The block is freed here only when the send fails. On success, callback_S10F5 frees
            // it.
            if (ret < 0)
            {
                DSH_Malloc.FreeMemory(save_ptr);
            }
            return ret;
        }
        public int SendS10F5_go(ref DSHMSG smsg, IntPtr save_ptr)
        {

            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 12,
                cback_S10F5, save_ptr);

            // smsg is freed whatever the send result, so the caller must not reuse it.
            HSMS_LIB.free_DSHMSG(ref smsg);

            return ret;
        }

        /// <summary>
        /// CALLBACK_FUNCTION
        /// </summary>
        /// <param name="rsmsg">Rsp message</param>
        /// <param name="end_status">return value</param>
        /// <param name="save_ptr">Saved</param>
        /// <returns></returns>
        private static int callback_S10F5(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            class_struct.TS10F5_save save_data = (class_struct.TS10F5_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS10F5_save));


            int ret = 0;
            int ack10 = 0;

            // The acknowledge is parsed only after a successful exchange. Otherwise ack10 is
            // passed on as 0.
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);

                ret = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref ack10, 1);	//	ACKC10
                // An unreadable ACKC10 turns the status passed to the callback into -1.
                if (ret < 0) end_status = -1;
            }
            if (save_data.callback_class == null)
            {
                save_data.callback_app(end_status, ack10, save_data.upara);
            }
            else
            {
                save_data.callback_class(end_status, ack10, save_ptr);
            }

            // The block is freed after the callback returns, so callbacks that receive save_ptr
            // must not keep it.
            DSH_Malloc.FreeMemory(save_ptr);
            return 0;
        }

        ///********************************************************************S10F5	Send with Wait】
        public int SendS10F5_wait(TTERM_MULTI_INFO info, ref int ack10)
        {
            DSHMSG smsg = new DSHMSG();
            DSHMSG rmsg = new DSHMSG();


            int ret = class_S10F5.EncodeS10F5(ref smsg, info);
            if (ret < 0) return -1;

            // Receives the reply message while send_req waits, since no callback is passed.
            IntPtr rsmsg_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9255);

            ret = MsgSendReq.send_req(ref smsg, rsmsg_ptr, 12,
                null, IntPtr.Zero);


            if (ret >= 0)
            {
                rmsg = (DSHMSG)Marshal.PtrToStructure(rsmsg_ptr, typeof(DSHMSG));
                // ret takes the decode result, so a reply that can't be parsed is returned as a
                // negative value. The reply, the request and the receive block are all freed
                // before returning.
                ret = class_S10F5.DecodeS10F6(ref rmsg, ref ack10);

                HSMS_LIB.free_DSHMSG(ref rmsg);
            }

            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(rsmsg_ptr);

            return ret;
        }
    }
}
