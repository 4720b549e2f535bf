using System;
using CYVADOR.class_struct;
using System.Runtime.InteropServices;

using CYVADOR.MsgSendReq;
using CYVADOR.HSMS_func;
using CYVADOR.GemMain;

using PRILAVEL.DebugTool5;

namespace CYVADOR
{
    /// <summary>
    /// Sends S6F1 trace data and reads the single ACKC6 byte from S6F2.
    /// </summary>
    public class class_SendS6F1
    {
        /// <summary>
        /// S6F1을 전송한다. 프로그램 내부 함수가 callback함수를 호출하는 방식이므로 callback_type, save_ptr가 생성되고 
        /// 할당되며 이는 callback 함수에서 해제해야 한다.
        /// </summary>
        /// <param name="info">TTRACE_MON 정보</param>
        /// <param name="save_ptr">callback 함수에 전달할 정보가 저장된 메모리 포인터(load save struct - class_struct.TS6F1_save)</param>
        /// <returns>
        /// 성공하면 0, 
        /// 실패하면 음수, 
        /// 에러발생시 HST_REG_ERR.. 
        /// </returns>
        public int SendS6F1(TTRACE_MON info, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG(); // 크기 초기화
            int r = class_S6F1.EncodeS6F1(ref smsg, info); // 인코딩한다.
            if (r < 0) return -1;
            // The caller keeps save_ptr if the send fails.
            r = SendS6F1_go(ref smsg, save_ptr);
            return r;
        }
        /// <summary>
        /// S6F1을 전송한다. 프로그램 내부 함수가 callback함수를 호출하는 방식이므로 save_type, save_ptr가 생성되고 
        /// 할당되며 이는 callback 함수에서 해제해야 한다.
        /// </summary>
        /// <param name="info">TTRACE_MON 정보로 list[0].is_gem을 TRUE로 적용하면 응답하지 않는다</param>
        /// <param name="callback">콜백 함수 포인터</param>
        /// <param name="upara">콜백 함수에 전달할 사용자 정보</param>
        /// <returns>
        /// 성공하면 0, 
        /// 실패하면 음수, 
        /// 에러발생시 HST_REG_ERR.. 
        /// </returns>
        public int Send6F1(TTRACE_MON info, class_CALLBACK.callback_ack callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG(); // 크기 초기화
            int r = class_S6F1.EncodeS6F1(ref smsg, info); // 인코딩한다.
            if (r < 0) return -1;
            // callback 정보 생성 -------
            TS6F1_save ssave = new TS6F1_save();
            ssave.callback_app = callback;
            ssave.upara = upara;
            // Unmanaged block holding the callback settings, read back in callback_S6F1.
            IntPtr save_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(ssave), 9639);
            Marshal.StructureToPtr(ssave, save_ptr, false);
            // 메시지 전송
            r = SendS6F1_go(ref smsg, save_ptr);
            // Freed only on failure; on success the callback frees it.
            if (r < 0) PRILAVEL_Malloc.FreeMemory(save_ptr);
            return r;
        }
        /// <summary>
        /// S6F1을 전송한다.호출하는 쪽에 콜백페이지가 있으므로 save_ptr는 생성하지 않고 NULL로 전달하고
        /// 별도 해제해야 할 메모리는 없다.
        /// </summary>
        /// <param name="smsg">전달할 메시지가 저장된 참조 포인터</param>
        /// <param name="save_ptr">cyvador에서 콜백 함수를 호출하는 방식에서는 이 포인터가 callback 함수에 전달된다. 
        /// 그러나 dll 콜백함수를 호출하는 방식에서는 콜백 함수에 전달되지 않으며
        /// 대신 콜백함수에서 사용할 메모리 포인터를 전달해야 한다.</param>
        /// <returns>
        /// 성공하면 0, 
        /// 실패하면 음수, 
        /// 에러발생시 HST_REG_ERR.. 
        /// </returns>
        public int SendS6F1_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            // smsg is freed after the send and must not be reused.
            int r = MsgSendReq.MsgSendReq.send_req(ref smsg, IntPtr.Zero, PRILAVEL_Malloc.prilavelMSG_Owner_Application, cback_S6F1, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return r;
        } // public int SendS6F1_go(ref DSHMSG smsg, IntPtr save_ptr)
        /// <summary>
        /// S6F1에 대한 S6F2을 받으면 호출됨. S6F1의 callback 함수에서 호출된다.
        /// </summary>
        /// <param name="rsmsg">받은 메시지에 대한 참조포인터</param>
        /// <param name="end_status">에러 상태</param>
        /// <param name="save_ptr">SendS6F1에서 save_type에 명시된 경우에만 의미가 있으며, 그렇지 않으면 NULL이다.
        /// S6F1_save를 저장할 수 있는 메모리가 s6f1_save_save_ptr에 명시된 위치(IntPtr)에 저장됨.
        /// </param>
        /// <returns>성공하면 0, 실패하면 음수, 콜백함수의 반환값</returns>
        private static class_CALLBACK.callback_send_rsp cback_S6F1 = new class_CALLBACK.callback_send_rsp(callback_S6F1);
        public static int callback_S6F1(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            TS6F1_save ssave = (TS6F1_save)Marshal.PtrToStructure(save_ptr, typeof(TS6F1_save));
            int r = 0;
            // Starts at 1, so a failed or absent reply never reports 0.
            int ack = 1;
            // 기본 메시지 확인 ----------
            if (end_status >= 0)
            { // S6F1.S6F2 정보 받음. 메시지 해석
                HSMS.D_InitItemGet(ref rsmsg);
                // Reads one byte with format code 8 from the reply.
                r = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref ack, 1); // S6F1.ackc5
                if (r < 0)
                {
                    // An item read failure becomes end_status -1.
                    end_status = -1;
                }
            }
            if (ssave.callback_class == null)
            {
                ssave.callback_app.Invoke(end_status, ack, ssave.upara);
            }
            else
            {
                ssave.callback_class.Invoke(end_status, ack, save_ptr);
            }
            // Freed once the callback returns.
            PRILAVEL_Malloc.FreeMemory(save_ptr);
            return 0;
        } // public static int callback_S6F1()
        /// <summary>
        /// S6F1을 전송하고 S6F2을 받을 때까지 기다린다. 
        /// save_ptr는 프로그램내부에서 callback함수를 실행하는 방식을 쓰지 않으므로 
        /// callback함수에 전달할 정보가 없고 NULL로 전달된다.
        /// 그러므로 send_req 호출시 callback함수 호출방식이 DSHMSG_RSP_DLL_OFF이어야만 한다.
        /// </summary>
        /// <param name="info">TTRACE_MON 정보로 list[0].is_gem을 TRUE로 적용하면 응답하지 않는다.</param>
        /// <param name="ack">성공하면 ack5을 채움, 그렇지 않으면 정해지지 않음</param>
        /// <returns>성공하면 0, 실패하면 음수, 
        /// 에러발생시 HST_REG_ERR등 비트가 설정된 에러코드
        /// </returns>
        public int SendS6F1_wait(TTRACE_MON info, ref int ack)
        {
            // ack is set to 0 first so it holds a defined value on every early return or send
            // failure.
            ack = 0; // 주의: 이 코드가 있어야 함
            int r = 0;
            if (info == null) return -1;
            DSHMSG smsg;
            DSHMSG rsmsg; // response message
            smsg = new DSHMSG(); // 크기 초기화
            rsmsg = new DSHMSG();
            // 메시지 생성 ------
            r = class_S6F1.EncodeS6F1(ref smsg, info); // 인코딩한다.
            if (r < 0) return -1;
            // Reply buffer, freed on every path.
            IntPtr r_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(smsg), 9609);
            // 메시지 전송 --------
            r = MsgSendReq.MsgSendReq.send_req(ref smsg, r_ptr, PRILAVEL_Malloc.prilavelMSG_Owner_Application, null, IntPtr.Zero);
            if (r >= 0)
            { // 정상 수신 시 문장 해석 -------
                rsmsg = (DSHMSG)Marshal.PtrToStructure(r_ptr, typeof(DSHMSG));
                HSMS.D_InitItemGet(ref rsmsg);
                // The reply is read here directly, with no separate decode step; r is the result
                // of the item read.
                r = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref ack, 1); // S6F1.ackc5
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            PRILAVEL_Malloc.FreeMemory(r_ptr);
            return r;
        } // public int SendS6F1_wait(TTRACE_MON info, ref int ack)
    } // public class class_SendS6F1

} // namespace CYVADOR
