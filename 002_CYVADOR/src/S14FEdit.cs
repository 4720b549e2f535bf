using System;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Runtime.InteropServices;
using System.Diagnostics.Eventing;
using BelviRen;

namespace CYVADOR
{
    // S14F11

    public class class_SendS14F11
    {
        /// <summary>
        /// One delegate instance is held in a static field so it stays reachable for as long as the
        /// engine may still call back, no matter when the call is made.
        /// </summary>
        static class_CALLBACK.callback_send_rsp cback_S14F11 = new class_CALLBACK.callback_send_rsp(callback_S14F11);

        //********************************************************************************
        /* Name   : SendS14F11()
        //      [arg-out 1]      member,          말신할 cassette 및 carrier 위치, 용도, 상태와 plan 정보
        //      [arg-in  4]      save_ptr,        callback으로 전달해 주는 값들을 저장하고 있는 pointer
        //                                        현재 13.1.1.1 버전에서는 의미가 없으므로 null 값
        //                                        int App.AllocMem(int size) 함수로 할당한 메모리 pointer 사용
        //                                        callback을 지정하지 않은 경우에는 이 pointer는 이 함수 내에서 신호 전송 후 release 시킴
        // Function  : Cass On Port Alarm을 보낸다.
        // Date      : 2020.04.02
        // Return    : 8비트
        */
        public int SendS14F11(string cjid, IntPtr save_ptr)
        {
            // The new instance is replaced at once by the lookup result; a null result means no
            // control job with that id exists.
            TCJ_INFO info = new TCJ_INFO();
            info = EngAPI.M_CJ.get_TCJ_INFO(cjid);

            // An unknown control job id returns -1 before anything is encoded or allocated, so
            // nothing needs freeing.
            if (info == null)
                return -1;

            DSHMSG smsg = new DSHMSG(); // 송출 메세지

            int ret = class_S14F11.EncodeS14F11(ref smsg, info);

            // An encode failure returns -1 before send, so no save block has been allocated on
            // this path.
            if (ret < 0)
                return -1;

            ret = SendS14F11_go(ref smsg, save_ptr);

            return ret;

        }//end of class SendS14F11()

        //********************************************************************************
        public int SendS14F11(TCJ_INFO info, IntPtr save_ptr)
        {
            // This overload skips the lookup and takes the control job info as given; only a null
            // is rejected.
            if (info == null)
                return -1;

            DSHMSG smsg = new DSHMSG(); // 송출 메세지

            int ret = class_S14F11.EncodeS14F11(ref smsg, info);

            if (ret < 0)
                return -1;

            ret = SendS14F11_go(ref smsg, save_ptr);

            return ret;
        }//end of class SendS14F11()


        //********************************************************************************
        /* Name   : SendS14F11()
        //      [arg-out 1]      member,          말신할 cassette 및 carrier 위치, 용도, 상태와 plan 정보

        //      [arg-in  ]       callback,        callback할 함수 pointer
        //      [arg-in  ]       context,         사용자가 callback으로 전달해 주길 원하는 값
        // Function  : Cass On Port Alarm을 보낸다.
        // Date      : 2020.04.02
        // Return    : 8비트
        */
        public int SendS14F11(string cjid, class_CALLBACK.callback_S14F12 callback, uint upara)
        {

            TCJ_INFO info = new TCJ_INFO();
            info = EngAPI.M_CJ.get_TCJ_INFO(cjid);

            if (info == null)
                return -1;

            DSHMSG smsg = new DSHMSG(); // 송출 메세지

            int ret = class_S14F11.EncodeS14F11(ref smsg, info);

            if (ret < 0)
                return -1;

            // The save block carries the caller's callback and upara through the engine to
            // callback_S14F11, which reads it back and frees it.
            class_struct.TS14F11_save save = new class_struct.TS14F11_save(); // 저장할 메세지 (사용시 free 해야 함)
            save.callback_app = callback;
            save.upara = upara;

            // The block is sized from the managed struct so StructureToPtr below fits exactly; the
            // SECS memory kind matches the FreeMemory in the callback.
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), (int)class_struct.E_MEM_KIND.SECS);

            // false is passed because the block is fresh, with no earlier contents to release
            // first.
            Marshal.StructureToPtr(save, save_ptr, false);

            // If send_req fails, no reply arrives and the callback never runs, so save_ptr is only
            // freed when the callback fires.
            ret = SendS14F11_go(ref smsg, save_ptr);

            return ret;
        }//end of class SendS14F11()

        //********************************************************************************
        // SendS14F11() 함수 공용
        public int SendS14F11_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            // Shared by every asynchronous overload: sends with no reply buffer, so the reply
            // reaches cback_S14F11 together with save_ptr.
            int ret;

            // 모든 인자는 입력 인자이며, free를 하지 않으므로 null을 보내도 된다
            ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 14, cback_S14F11, save_ptr);

            // The outgoing message is freed as soon as send_req returns, whether it succeeded or
            // not, so smsg must not be used after this method.
            HSMS_LIB.free_DSHMSG(ref smsg);

            return ret;

        }//end of class SendS14F11_go()

        //********************************************************************************



        // S14 함수는 보통의 s에는 없고 14.1.1.1에만 지원하고 Small EQUIP IF에는 없데이트할때 넣어둬야
        private static int callback_S14F11(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int ret;
            // A null save_ptr carries no stored callback, so there is nothing to read, notify or
            // free.
            if (save_ptr == IntPtr.Zero)
                return 0; // 반드시 0을 사용
            class_struct.TS14F11_save msg = (class_struct.TS14F11_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS14F11_save));

            TOBJ_S14_ERR_INFO except = new TOBJ_S14_ERR_INFO();

            // A negative end_status means no reply was received, so nothing is decoded and except
            // stays at its defaults.
            if (end_status >= 0)
            {
                // The item read position is reset before decoding so DecodeS14F12 starts reading
                // at the first item.
                HSMS.D_InitItemGet(ref rsmsg);

                ret = 0;

                ret = class_S14F11.DecodeS14F12(ref rsmsg, ref except);
                // A reply that fails to decode is reported to the caller as a failure, the same as
                // a reply that never arrived.
                if (ret < 0) end_status = -1;
            }

            // Only one of the two stored callbacks is invoked; callback_class takes precedence
            // when it is set, and it receives the raw save_ptr instead of upara.
            if (msg.callback_class == null)  // 13.1.1.1 방식이 아니면  // 12.3.3.1 방식
            {
                msg.callback_app(end_status, except, msg.upara);
            }
            //#### (CYVADOR 13.1.1.1) 에서만 사용되는 코드
            else //fastEQ_TO_CYVADORINE 방식
            {

                msg.callback_class(end_status, except, save_ptr);
            }

            // free memory
            DSH_Malloc.FreeMemory(save_ptr);

            // The block is freed after the user callback returns, so a callback_class that keeps
            // save_ptr must not use it once it has returned.
            return 0; // 반드시 0을 사용
        }//end of class callback_S14F11()


        //********************************************************************************
        public int SendS14F11_wait(string cjid, ref TOBJ_S14_ERR_INFO rsp_info)
        {
            TCJ_INFO info = new TCJ_INFO();
            info = EngAPI.M_CJ.get_TCJ_INFO(cjid);

            if (info == null)
                return -1;

            int ret = SendS14F11_wait(info, ref rsp_info);
            return ret;
        }


        //********************************************************************************

        public int SendS14F11_wait(TCJ_INFO info, ref TOBJ_S14_ERR_INFO rsp_info)
        {


            DSHMSG smsg = new DSHMSG(); // 송출 메세지
            DSHMSG rsmsg = new DSHMSG(); // 수신 메세지

            int ret = class_S14F11.EncodeS14F11(ref smsg, info);
            if (ret < 0)
                return -1;

            // The reply buffer is sized from one DSHMSG, which makes it big enough for the reply
            // header that send_req writes back.
            IntPtr rsmsg_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), (int)class_struct.E_MEM_KIND.SECS2);

            // With a reply buffer and no callback, send_req blocks until the S14F12 reply or a
            // failure.
            ret = MsgSendReq.send_req(ref smsg, rsmsg_ptr, 14, null, IntPtr.Zero);

            // The reply is decoded and freed only when the send succeeded; on failure the send
            // result is returned unchanged.
            if (ret >= 0)
            {
                rsmsg = (DSHMSG)Marshal.PtrToStructure(rsmsg_ptr, typeof(DSHMSG));

                ret = class_S14F11.DecodeS14F12(ref rsmsg, ref rsp_info);

                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }

            // The request message and the reply buffer are freed on both paths, so nothing is left
            // behind after a failed send.
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(rsmsg_ptr);


            return ret;


        }//end of class SendS14F11_wait()

    }//end of sendS14F11 class

    // S14F9

    public class class_SendS14F9
    {

        /// <summary>
        /// One delegate instance is held in a static field so it stays reachable for as long as the
        /// engine may still call back.
        /// </summary>
        static class_CALLBACK.callback_send_rsp cback_S14F9 = new class_CALLBACK.callback_send_rsp(callback_S14F9);


        //********************************************************************************
        /* Name   : SendS14F9()
        //      [arg-out 1]      member,          말신할 cassette 및 carrier 위치, 용도, 상태와 plan 정보
        //      [arg-in  4]      save_ptr,        callback으로 전달해 주는 값들을 저장하고 있는 pointer
        //                                        현재 13.1.1.1 버전에서는 의미가 없으므로 null 값
        //                                        int App.AllocMem(int size) 함수로 할당한 메모리 pointer 사용
        //                                        callback을 지정하지 않은 경우에는 이 pointer는 이 함수 내에서 신호 전송 후 release 시킴
        // Function  : Cass On Port Alarm을 보낸다.
        // Date      : 2012.04.19
        // Return    : 8비트
        */
        public int SendS14F9(string cjid, IntPtr save_ptr)
        {

            TCJ_INFO info = new TCJ_INFO();
            info = EngAPI.M_CJ.get_TCJ_INFO(cjid);

            // An unknown control job id returns -1 before anything is encoded or allocated.
            if (info == null)
                return -1;

            DSHMSG smsg = new DSHMSG(); // 송출 메세지

            int ret = class_S14F9.EncodeS14F9(ref smsg, info);

            if (ret < 0)
                return -1;

            ret = SendS14F9_go(ref smsg, save_ptr);

            return ret;

        }//end of class SendS14F9()

        //********************************************************************************
        public int SendS14F9(TCJ_INFO info, IntPtr save_ptr)
        {
            // This overload takes the control job info as given and only rejects a null.
            if (info == null)
                return -1;

            DSHMSG smsg = new DSHMSG(); // 송출 메세지

            int ret = class_S14F9.EncodeS14F9(ref smsg, info);

            if (ret < 0)
                return -1;

            ret = SendS14F9_go(ref smsg, save_ptr);

            return ret;
        }//end of class SendS14F9()


        //********************************************************************************
        /* Name   : SendS14F9()
        //      [arg-out 1]      member,          말신할 cassette 및 carrier 위치, 용도, 상태와 plan 정보

        //      [arg-in  ]       callback,        callback할 함수 pointer
        //      [arg-in  ]       context,         사용자가 callback으로 전달해 주길 원하는 값
        // Function  : Cass On Port Alarm을 보낸다.
        // Date      : 2012.04.19
        // Return    : 8비트
        */
        public int SendS14F9(string cjid, class_CALLBACK.callback_S14F10 callback, uint upara)
        {
            TCJ_INFO info = new TCJ_INFO();
            info = EngAPI.M_CJ.get_TCJ_INFO(cjid);

            if (info == null)
                return -1;

            // Only the lookup is done here; building the save block is left to the TCJ_INFO
            // overload.
            int ret = SendS14F9(info, callback, upara);

            return ret;
        }//end of class SendS14F9()

        //********************************************************************************
        public int SendS14F9(TCJ_INFO info, class_CALLBACK.callback_S14F10 callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG(); // 송출 메세지

            int ret = class_S14F9.EncodeS14F9(ref smsg, info);

            if (ret < 0)
                return -1;

            // The save block carries the callback and upara through to callback_S14F9, which frees
            // the block after it runs.
            class_struct.TS14F9_save save = new class_struct.TS14F9_save(); // 저장할 메세지 (사용시 free 해야 함)
            save.callback_app = callback;
            save.upara = upara;

            // The SECS memory kind matches the FreeMemory done in callback_S14F9.
            IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), (int)class_struct.E_MEM_KIND.SECS);
            Marshal.StructureToPtr(save, save_ptr, false);

            ret = SendS14F9_go(ref smsg, save_ptr);

            return ret;
        }//end of class SendS14F9()

        //********************************************************************************
        // SendS14F9() 함수 공용
        public int SendS14F9_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int ret;

            // 모든 인자는 입력 인자이며, free를 하지 않으므로 null을 보내도 된다
            ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 14, cback_S14F9, save_ptr);

            // The outgoing message is freed right after send_req, whatever the result, so smsg is
            // no longer usable afterwards.
            HSMS_LIB.free_DSHMSG(ref smsg);

            return ret;

        }//end of class SendS14F9_go()

        //********************************************************************************

        // S14 함수는 보통의 s에는 없고 14.1.1.1에만 지원하고 Small EQUIP IF에는 없데이트할때 넣어둬야
        private static int callback_S14F9(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int ret;
            // save_ptr is read without a null check, so every asynchronous send has to supply a
            // block holding a TS14F9_save.
            class_struct.TS14F9_save msg = (class_struct.TS14F9_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS14F9_save));

            TOBJ_S14_ERR_INFO except = new TOBJ_S14_ERR_INFO();

            // When end_status is negative no reply came, and the callback receives an empty
            // except.
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);

                ret = 0;

                ret = class_S14F9.DecodeS14F10(ref rsmsg, ref except);
                // A reply that fails to decode turns into end_status -1 for the caller.
                if (ret < 0) end_status = -1;
            }

            // When callback_class is set it takes precedence and receives save_ptr; otherwise
            // callback_app receives upara.
            if (msg.callback_class == null)  // 13.1.1.1 방식이 아니면  // 12.3.3.1 방식
            {
                msg.callback_app(end_status, except, msg.upara);
            }
            //#### (CYVADOR 13.1.1.1) 에서만 사용되는 코드
            else //fastEQ_TO_CYVADORINE 방식
            {

                msg.callback_class(end_status, except, save_ptr);
            }

            // free memory
            DSH_Malloc.FreeMemory(save_ptr);

            // The block is freed only after the user callback has returned.
            return 0; // 반드시 0을 사용
        }//end of class callback_S14F9()


        //********************************************************************************
        public int SendS14F9_wait(string cjid, ref TOBJ_S14_ERR_INFO rsp_info)
        {
            TCJ_INFO info = new TCJ_INFO();
            info = EngAPI.M_CJ.get_TCJ_INFO(cjid);

            if (info == null)
                return -1;

            return SendS14F9_wait(info, ref rsp_info);
        }


        //********************************************************************************

        public int SendS14F9_wait(TCJ_INFO info, ref TOBJ_S14_ERR_INFO rsp_info)
        {


            DSHMSG smsg = new DSHMSG(); // 송출 메세지
            DSHMSG rsmsg = new DSHMSG(); // 수신 메세지

            int ret = class_S14F9.EncodeS14F9(ref smsg, info);
            if (ret < 0)
                return -1;

            // The reply buffer is sized from one DSHMSG to hold the reply that send_req writes
            // back.
            IntPtr rsmsg_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), (int)class_struct.E_MEM_KIND.SECS2);

            // A null callback with a reply buffer makes send_req block until the S14F10 reply
            // arrives.
            ret = MsgSendReq.send_req(ref smsg, rsmsg_ptr, 14, null, IntPtr.Zero);

            if (ret >= 0)
            {
                rsmsg = (DSHMSG)Marshal.PtrToStructure(rsmsg_ptr, typeof(DSHMSG));

                ret = class_S14F9.DecodeS14F10(ref rsmsg, ref rsp_info);

                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }

            // Both the request message and the reply buffer are freed on the success path and the
            // failure path alike.
            HSMS_LIB.free_DSHMSG(ref smsg);
            DSH_Malloc.FreeMemory(rsmsg_ptr);


            return ret;


        }//end of class SendS14F9_wait()

    }//end of sendS14F9 class
}
