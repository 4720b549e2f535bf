/*
 * Sends a prebuilt SECS message through MsgSendReq.send_req, either asynchronously with a callback
 * or synchronously waiting for the reply. For asynchronous sends, a save block in unmanaged memory
 * carries the application callback and its user parameter to callback_send_req. callback_send_req
 * calls the callback and then frees the block, so each block serves one request only. The
 * synchronous path allocates a block the size of a DSHMSG to receive the reply, passes that reply
 * into the caller's rmsg, and frees the temporary.
 */
using System;
using System.Runtime.InteropServices;

    

namespace CYVADOR
{
    public class SendReqSxFy
    {
        /// <summary>
        /// A single delegate instance is held in a static field and passed on every asynchronous
        /// send.
        /// </summary>
        static class_CALLBACK.callback_send_rsp cback_send_req = new class_CALLBACK.callback_send_rsp(callback_send_req);



        /// <summary>
        /// Uses In Callback 
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        public struct TSxFy_save
        {
            public uint upara;
            public class_CALLBACK.callback_send_request callback;
        };

        /// <summary>
        /// SEND_REQ SxFx (CALLBACK)
        /// </summary>
        /// <param name="smsg"></param>
        /// <param name="save_ptr"></param>
        /// <returns></returns>
        public static int SendRequest(ref DSHMSG smsg, IntPtr save_ptr)
        {

            
            // The caller supplies save_ptr already filled in the TSendReq_save layout.
            // callback_send_req reads it in that layout and frees it.
            int ret=MsgSendReq.send_req(ref smsg, IntPtr.Zero, 13,
                cback_send_req, save_ptr);

            return ret;
        }


        public static int SendRequest(ref DSHMSG smsg, class_CALLBACK.callback_send_request callback, uint upara)
        {

            // Only callback_app and upara are filled here. callback_send_req chooses callback_app
            // when callback_class is null.
            class_struct.TSendReq_save save_data = new class_struct.TSendReq_save();
            save_data.callback_app = callback;
            save_data.upara = upara;
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save_data), 9221);
            // Copies the managed struct, including its delegate field, into the unmanaged block so
            // it can travel with the request as a plain pointer.
            Marshal.StructureToPtr(save_data, save_ptr, false);
            int ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 13,
                cback_send_req, save_ptr);

            return ret;
        }

        /// <summary>
        /// CALLBACK_FUNCTION
        /// </summary>
        /// <param name="rsmsg">Rsp message</param>
        /// <param name="end_status">return value</param>
        /// <param name="save_ptr">Saved</param>
        /// <returns></returns>
        private static int callback_send_req(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            class_struct.TSendReq_save save_data = (class_struct.TSendReq_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TSendReq_save));
            // callback_app receives the user parameter, while callback_class receives the save
            // block pointer itself. In both cases the callback must finish using the block before
            // returning, because it is freed next.
            if (save_data.callback_class == null) save_data.callback_app(end_status, ref rsmsg, save_data.upara);

            else save_data.callback_class(end_status, ref rsmsg, save_ptr);

            // Freed after the callback returns, so save_ptr must not be reused after this point.
            DSH_Malloc.FreeMemory(save_ptr);

            return 0;
        }
        public static int SendRequest_wait(ref DSHMSG smsg, ref DSHMSG rmsg)
        {

            // Receives the reply. It is sized from smsg because the request and the reply are both
            // DSHMSG.
            IntPtr rsmsg_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 9222);
            // Releases whatever rmsg held before, so that its earlier contents are not kept
            // alongside the new reply.
            HSMS_LIB.free_DSHMSG(ref rmsg);

            int ret = MsgSendReq.send_req(ref smsg, rsmsg_ptr, 13,
                null, IntPtr.Zero);

            if (ret >= 0)
            {
                // The reply is read back from the block only when the send succeeded. After
                // copy_DSHMSG has filled rmsg, this temporary is freed.
                DSHMSG rsmsg = (DSHMSG)Marshal.PtrToStructure(rsmsg_ptr, typeof(DSHMSG));
                HSMS_LIB.copy_DSHMSG(ref rmsg, rsmsg);
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }


            DSH_Malloc.FreeMemory(rsmsg_ptr);

            return ret;
        }
    }
}
