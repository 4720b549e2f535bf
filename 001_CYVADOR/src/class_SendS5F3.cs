using System;
using CYVADOR.class_struct;
using System.Runtime.InteropServices;
using CYVADOR.MsgSendReq;
using CYVADOR.HSMS_func;
using CYVADOR.EngAPI;

using PRILAVEL.DebugTool5;

namespace CYVADOR
{
    /// <summary>
    /// Sends S5F3 (alarm enable) and reads the single ACKC5 byte from S5F4.
    /// </summary>
    public class class_SendS5F3
    {
        /// <summary>
        /// S5F3을 전송한다. 프로그램 내부 함수가 callback함수를 호출하는 방식이므로 callback_type, save_ptr가 생성되고 
        /// 할당되며 이는 callback 함수에서 해제해야 한다.
        /// </summary>
        /// <param name="info">전송하고자 하는 정보</param>
        /// <param name="save_ptr">callback 함수에 전달할 정보가 저장된 메모리 포인터(load save struct - class_struct.S5F3_save)</param>
        /// <returns>성공하면 0, 실패하면 음수, -여러 에러발생시 HST_REG_ERR.. 
        /// </returns>
        public int SendS5F3(TAL_S5F3_INFO info, IntPtr save_ptr)
        {

            DSHMSG smsg = new DSHMSG(); // 크기 초기화
            int r = class_S5F3.EncodeS5F3(ref smsg, info); // 인코딩한다.
            if (r < 0) return -1;
            // save_ptr ownership stays with the caller if this fails.
            r = SendS5F3_go(ref smsg, save_ptr);
            return r;
        }
        /// <summary>
        /// S5F3을 전송한다. 프로그램 내부 함수가 callback함수를 호출하는 방식이므로 save_type, save_para가 자동으로 생성된다.
        /// </summary>
        /// <param name="info">전송하고자 하는 정보</param>
        /// <param name="callback">콜백 함수 포인터</param>
        /// <param name="upara">콜백 함수에 전달할 사용자 정보</param>
        /// <returns>성공하면 0, 실패하면 음수, -여러 에러발생시 HST_REG_ERR.. 
        /// </returns>
        public int SendS5F3(TAL_S5F3_INFO info, class_CALLBACK.callback_S5F4 callback, uint upara)
        {

            DSHMSG smsg = new DSHMSG(); // 크기 초기화
            int r = class_S5F3.EncodeS5F3(ref smsg, info); // 인코딩한다.
            if (r < 0) return -1;
            // callback 정보 생성 -------
            TS5F3_save ssave = new TS5F3_save();
            ssave.callback_app = callback;
            ssave.upara = upara;
            // Unmanaged so the static callback can read it after this method returns.
            IntPtr save_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(ssave), 9321);
            Marshal.StructureToPtr(ssave, save_ptr, false);
            // 메시지 전송
            r = SendS5F3_go(ref smsg, save_ptr);
            // Freed only on failure; on success callback_S5F3 frees it.
            if (r < 0) PRILAVEL_Malloc.FreeMemory(save_ptr);
            return r;
        }
        /// <summary>
        /// S5F3을 전송한다.호출하는 쪽에 콜백페이지가 있으므로 save_ptr는 생성하지 않고 NULL로 전달하고
        /// 별도 해제해야 할 메모리는 없다.
        /// </summary>
        /// <param name="smsg">전달할 메시지가 저장된 참조 포인터</param>
        /// <param name="save_ptr">cyvador에서 콜백 함수를 호출하는 방식에서는 이 포인터가 callback 함수에 전달된다. 
        /// 그러나 dll 콜백함수를 호출하는 방식에서는 콜백 함수에 전달되지 않으며
        /// 대신 콜백함수에서 사용할 메모리 포인터를 전달해야 한다.</param>
        /// <returns>성공하면 0을, 실패하면 음수, 에러발생시 HST_REG_ERR.. </returns>
        public int SendS5F3_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            // smsg is freed immediately after the send.
            int r = MsgSendReq.MsgSendReq.send_req(ref smsg, IntPtr.Zero, PRILAVEL_Malloc.prilavelMSG_Owner_Application, cback_S5F3, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return r;
        } // public int SendS5F3_go(ref DSHMSG smsg, IntPtr save_ptr)
        /// <summary>
        /// S5F3에 대한 S5F4을 받으면 호출됨. S5F3의 callback 함수에서 호출된다.
        /// </summary>
        /// <param name="rsmsg">받은 메시지에 대한 참조포인터</param>
        /// <param name="end_status">에러 상태</param>
        /// <param name="save_ptr">SendS5F3에서 save_type에 명시된 경우에만 의미가 있으며, 그렇지 않으면 NULL이다.
        /// S5F3_save를 저장할 수 있는 메모리가 s5f3_save_save_ptr에 명시된 위치(IntPtr)에 저장됨.
        /// </param>
        /// <returns>성공하면 0, 실패하면 음수, 콜백함수의 반환값</returns>
        private static class_CALLBACK.callback_send_rsp cback_S5F3 = new class_CALLBACK.callback_send_rsp(callback_S5F3);
        private static int callback_S5F3(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            int r = 0;
            int ack5 = 1; // 리턴 값. 초기에 에러(1)로 채우고, 성공하면 성공(0)으로 바꾼다.
            // The block is read as TTYPE_ACK_save while TS5F3_save is what was written, so their
            // layouts must match.
            TTYPE_ACK_save ssave = (TTYPE_ACK_save)Marshal.PtrToStructure(save_ptr, typeof(TTYPE_ACK_save));
            if (end_status >= 0)
            { // S5F3.S5F4 정보 받음. 메시지 해석
                HSMS.D_InitItemGet(ref rsmsg);
                // One-byte item with format code 8; if the read fails, ack5 keeps its initial
                // value of 1.
                r = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref ack5, 1); // ACKC5
                if (r < 0)
                {
                    // Item read failure is reported as end_status -1.
                    end_status = -1;
                }
            }
            if (ssave.callback_class == null)
            {
                ssave.callback_app.Invoke(end_status, ack5, ssave.upara);
            }
            else
            {
                ssave.callback_class.Invoke(end_status, ack5, save_ptr);
            }
            // Freed after whichever callback runs.
            PRILAVEL_Malloc.FreeMemory(save_ptr);
            return 0;
        } // private static int callback_S5F3()
        /// <summary>
        /// S5F3을 전송하고 S5F4을 받을 때까지 기다림. 
        /// save_ptr는 프로그램내부에서 callback함수를 실행하는 방식을 쓰지 않으므로 
        /// callback함수에 전달할 정보가 없고 NULL로 전달된다.
        /// 그러므로 send_req 호출시 callback함수 호출방식이 DSHMSG_RSP_DLL_OFF이어야만 한다.
        /// </summary>
        /// <param name="info">전송하고자 하는 정보</param>
        /// <param name="ack">에러 정보</param>
        /// <returns>성공하면 0, 실패하면 음수, 에러발생시 HST_REG_ERR등 비트가 설정된 정수코드를 리턴함.
        /// </returns>
        public int SendS5F3_wait(TAL_S5F3_INFO info, ref int ack)
        {

            int r = 0;
            if (info == null) return -1;
            DSHMSG smsg;
            DSHMSG rsmsg; // response message
            smsg = new DSHMSG(); // 크기 초기화
            rsmsg = new DSHMSG();
            // 메시지 생성 ------
            r = class_S5F3.EncodeS5F3(ref smsg, info); // 인코딩한다.
            if (r < 0) return -1;
            // Receives the reply and is freed on all paths.
            IntPtr r_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(smsg), 9604);
            // 메시지 전송 --------
            r = MsgSendReq.MsgSendReq.send_req(ref smsg, r_ptr, PRILAVEL_Malloc.prilavelMSG_Owner_Application, null, IntPtr.Zero);
            if (r >= 0)
            { // 정상 수신 시 문장 해석 -------
                rsmsg = (DSHMSG)Marshal.PtrToStructure(r_ptr, typeof(DSHMSG));
                r = class_S5F3.DecodeS5F4(ref rsmsg, ref ack);
                // The reply is released only when one was received.
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            PRILAVEL_Malloc.FreeMemory(r_ptr);
            return r;
        } // public int SendS5F3_wait(TAL_S5F3_INFO info, ref int ack)
    } // public class class_SendS5F3

} // namespace CYVADOR
