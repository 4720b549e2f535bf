using System;
using CYVADOR.class_struct;
using System.Runtime.InteropServices;
using CYVADOR.MsgSendReq;
using CYVADOR.HSMS_func;

using PRILAVEL.DebugTool5;

namespace CYVADOR
{
    /// <summary>
    /// Sends one SECS-II request and routes the reply to the caller, either waiting for it or
    /// handing it to a callback after send_req returns.
    /// </summary>
    public class class_SendS2F49
    {
        /// <summary>
        /// S2F49를 전송한다. 프로그램 내부 함수가 callback함수를 호출하는 방식이므로 save_ptr가 생성되고 
        /// 할당되며 이는 callback 함수에서 해제해야 한다.
        /// </summary>
        /// <param name="info">전송하고자 하는 정보</param>
        /// <param name="save_ptr">callback 함수에 전달할 정보가 저장된 메모리 포인터(load save struct - class_struct.S2F49_save)</param>
        /// <returns>성공하면 0을, 실패하면 -1, 에러발생시 HST_REG_ERR.. 을 리턴한다.</returns>
        public int SendS2F49(TERCMD_INFO info, IntPtr save_ptr)
        {

            DSHMSG smsg = new DSHMSG(); // 크기 초기화
            int r = class_S2F49.EncodeS2F49(ref smsg, info); // 인코딩한다.
            if (r < 0) return -1;
            // Ownership of save_ptr passes on here; this overload does not free it when the send
            // fails, so the caller must.
            r = SendS2F49_go(ref smsg, save_ptr);
            return r;
        }
        /// <summary>
        /// S2F49를 전송한다. 프로그램 내부 함수가 callback함수를 호출하는 방식이므로 save_ptr가 생성되고 
        /// 할당되며 이는 callback 함수에서 해제해야 한다.
        /// </summary>
        /// <param name="info">전송하고자 하는 정보</param>
        /// <param name="callback">콜백 함수 포인터</param>
        /// <param name="upara">콜백 함수에 전달할 사용자 정보</param>
        /// <returns>성공하면 0을, 실패하면 -1, 에러발생시 HST_REG_ERR.. 을 리턴한다.</returns>
        public int SendS2F49(TERCMD_INFO info, class_CALLBACK.callback_S2F50 callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG(); // 크기 초기화
            int r = class_S2F49.EncodeS2F49(ref smsg, info); // 인코딩한다.
            if (r < 0) return -1;
            // callback 정보 생성 -------
            TS2F49_save ssave = new TS2F49_save();
            ssave.callback_app = callback;
            ssave.upara = upara;
            // The save block lives in unmanaged memory because it has to outlive this call and is
            // read back in the static callback.
            IntPtr save_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(ssave), 9321);
            Marshal.StructureToPtr(ssave, save_ptr, false);
            // 메시지 전송
            r = SendS2F49_go(ref smsg, save_ptr);
            // Free only on failure: on success the callback frees save_ptr, so freeing it here as
            // well would release it twice.
            if (r < 0) PRILAVEL_Malloc.FreeMemory(save_ptr);
            return r;
        }
        /// <summary>
        /// S2F49를 전송한다.호출하는 쪽에 콜백페이지가 있으므로 save_ptr는 생성하지 않고 NULL로 전달하고
        /// 별도 해제해야 할 메모리는 없다.
        /// </summary>
        /// <param name="smsg">전달할 메시지가 저장된 참조 포인터</param>
        /// <param name="save_ptr">cyvador에서 콜백 함수를 호출하는 방식에서는 이 포인터가 callback 함수에 전달된다. 
        /// 그러나 dll 콜백함수를 호출하는 방식에서는 콜백 함수에 전달되지 않으며
        /// 대신 콜백함수에서 사용할 메모리 포인터를 전달해야 한다.</param>
        /// <returns>성공하면 0을, 실패하면 음수, 에러발생시 HST_REG_ERR.. 을 리턴한다.</returns>
        public int SendS2F49_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            // The message is freed right after send_req returns, whatever the result, so smsg must
            // not be used after this call.
            int r = MsgSendReq.MsgSendReq.send_req(ref smsg, IntPtr.Zero, PRILAVEL_Malloc.prilavelMSG_Owner_Application, cback_S2F49, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return r;
        } // public int SendS2F49_go(ref DSHMSG smsg, IntPtr save_ptr)
        /// <summary>
        /// S2F49에 대한 S2F50을 받으면 호출됨. S2F49의 callback 함수에서 호출된다. dll 콜백함수를 호출하는 방식임.
        /// </summary>
        /// <param name="rsmsg">받은 메시지에 대한 참조포인터</param>
        /// <param name="end_status">에러 상태</param>
        /// <param name="save_ptr">SendS2F49에서 save_type에 명시된 경우에만 의미가 있으며, 그렇지 않으면 NULL이다.
        /// S2F49_save를 저장할 수 있는 메모리가 s2f49_save_save_ptr에 명시된 위치(IntPtr)에 저장됨.
        /// </param>
        /// <returns>성공하면 0, 실패하면 음수, 콜백함수의 반환값</returns>
        private static class_CALLBACK.callback_send_rsp cback_S2F49 = new class_CALLBACK.callback_send_rsp(callback_S2F49);
        private static int callback_S2F49(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int r = 0;
            TRCMD_ERR_INFO erinfo = new TRCMD_ERR_INFO(); // 주의 : 매번 생성함
            TS2F49_save ssave;
            // 기본 메시지 확인 ----------
            ssave = (TS2F49_save)Marshal.PtrToStructure(save_ptr, typeof(TS2F49_save));
            if (end_status >= 0)
            { // S2F49.S2F50 정보 받음. 메시지 해석
                r = class_S2F49.DecodeS2F50(ref rsmsg, ref erinfo);
                if (r < 0)
                {
                    // A decode failure is reported to the callback as end_status -1, the same as a
                    // transport error.
                    end_status = -1;
                }
            }
            // callback_class takes precedence when set and receives save_ptr instead of upara;
            // save_ptr is freed only after either callback returns.
            if (ssave.callback_class == null)
            {
                ssave.callback_app.Invoke(end_status, erinfo, ssave.upara);
            }
            else
            {
                ssave.callback_class.Invoke(end_status, erinfo, save_ptr);
            }
            PRILAVEL_Malloc.FreeMemory(save_ptr);
            return 0;
        } // private static int callback_S2F49()
        /// <summary>
        /// S2F49을 전송하고 S2F50을 받을 때까지 기다림. 
        /// save_ptr는 프로그램내부에서 callback함수를 실행하는 방식을 쓰지 않으므로 
        /// callback함수에 전달할 정보가 없고 NULL로 전달된다.
        /// 그러므로 send_req 호출시 callback함수 호출방식이 DSHMSG_RSP_DLL_OFF이어야만 한다.
        /// </summary>
        /// <param name="erinfo">성공하면 erinfo를 채움, 그렇지 않으면 정해지지 않음</param>
        /// <returns>성공하면 0, 실패하면 음수, 에러발생시 HST_REG_ERR등 비트가 설정된 에러코드</returns>
        public int SendS2F49_wait(TERCMD_INFO info, ref TRCMD_ERR_INFO erinfo)
        {
            DSHMSG smsg;
            DSHMSG rsmsg; // response message
            int r = 0;
            // Checked before anything is allocated, so an early return leaks nothing.
            if (info == null) return -1;
            smsg = new DSHMSG(); // 크기 초기화
            rsmsg = new DSHMSG();
            // 메시지 생성 ------
            r = class_S2F49.EncodeS2F49(ref smsg, info); // 인코딩한다.
            if (r < 0) return -1;
            // Buffer that receives the reply header; it is freed whether or not send_req succeeds.
            IntPtr r_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(smsg), 9605);
            // 메시지 전송 --------
            r = MsgSendReq.MsgSendReq.send_req(ref smsg, r_ptr, PRILAVEL_Malloc.prilavelMSG_Owner_Application, null, IntPtr.Zero);
            if (r >= 0)
            { // 정상 수신 시 문장 해석 -------
                rsmsg = (DSHMSG)Marshal.PtrToStructure(r_ptr, typeof(DSHMSG));
                r = class_S2F49.DecodeS2F50(ref rsmsg, ref erinfo);
                // The reply is freed only when send_req succeeds, because only then does r_ptr
                // hold a received message.
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            PRILAVEL_Malloc.FreeMemory(r_ptr);
            return r;
        } // public int SendS2F49_wait(TERCMD_INFO info, ref TRCMD_ERR_INFO erinfo)
    } // public class class_SendS2F49
} // namespace CYVADOR
