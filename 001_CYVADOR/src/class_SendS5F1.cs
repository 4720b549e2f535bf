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
    /// Sends an alarm report (S5F1). Alarms that are unknown or not enabled are filtered out before
    /// anything is encoded.
    /// </summary>
    public class class_SendS5F1
    {
        /// <summary>
        /// S5F1을 전송한다. 프로그램 내부 함수가 callback함수를 호출하는 방식이므로 callback_type, save_ptr가 생성되고 
        /// 할당되며 이는 callback 함수에서 해제해야 한다.
        /// </summary>
        /// <param name="alid">alid</param>
        /// <param name="on_off">on_off</param>
        /// <param name="save_ptr">callback 함수에 전달할 정보가 저장된 메모리 포인터(load save struct - class_struct.S5F1_save)</param>
        /// <returns>
        /// 정상으로 보낸 경우 0, 
        /// 발생한 적이 없어 보내지 않은 경우는 +1, 
        /// alid가 잘못된 경우 -1
        /// 에러발생시 -1, -2...
        /// </returns>
        public int SendS5F1(uint alid, int on_off, IntPtr save_ptr)
        {
            int r = 0;
            // This object is replaced at once by the lookup result; a null result means the alid
            // is unknown.
            TAL_INFO al = new TAL_INFO();
            al = M_AL.get_TAL_INFO(alid);
            if (al == null) return -1; // 존재하지 않는 alid
            // A disabled alarm returns +1 without sending, and no memory is allocated on this
            // path.
            if (al.enabled == 0) return +1; // enabled 되지 않음

            DSHMSG smsg = new DSHMSG(); // 크기 초기화
            r = class_S5F1.EncodeS5F1(ref smsg, alid, on_off); // 인코딩한다.
            if (r < 0) return -1;
            // On failure save_ptr remains the caller's to free.
            r = SendS5F1_go(ref smsg, save_ptr);
            return r;
        }
        /// <summary>
        /// S5F1을 전송한다. 프로그램 내부 함수가 callback함수를 호출하는 방식이므로 save_type, save_para가 자동으로 생성된다.
        /// </summary>
        /// <param name="alid">alid</param>
        /// <param name="on_off">on_off</param>
        /// <param name="callback">콜백 함수 포인터</param>
        /// <param name="upara">콜백 함수에 전달할 사용자 정보</param>
        /// <returns>
        /// 정상으로 보낸 경우 0, 
        /// 발생한 적이 없어 보내지 않은 경우는 +1, 
        /// alid가 잘못된 경우 -1
        /// 에러발생시 -1, -2...
        /// </returns>
        public int SendS5F1(uint alid, int on_off, class_CALLBACK.callback_S5F2 callback, uint upara)
        {
            TAL_INFO al = new TAL_INFO();
            al = M_AL.get_TAL_INFO(alid);
            if (al == null) return -1; // 존재하지 않는 alid
            if (al.enabled == 0) return +1; // enabled 되지 않음

            DSHMSG smsg = new DSHMSG(); // 크기 초기화
            int r = class_S5F1.EncodeS5F1(ref smsg, alid, on_off); // 인코딩한다.
            if (r < 0) return -1;
            // callback 정보 생성 -------
            TS5F1_save ssave = new TS5F1_save();
            ssave.callback_app = callback;
            ssave.upara = upara;
            // Unmanaged block read back in callback_S5F1 after the reply arrives.
            IntPtr save_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(ssave), 9330);
            Marshal.StructureToPtr(ssave, save_ptr, false);
            // 메시지 전송
            r = SendS5F1_go(ref smsg, save_ptr);
            // Freed only on failure; after a successful send the callback frees it.
            if (r < 0) PRILAVEL_Malloc.FreeMemory(save_ptr);
            return r;
        }
        /// <summary>
        /// S5F1을 전송한다.호출하는 쪽에 콜백페이지가 있으므로 save_ptr는 생성하지 않고 NULL로 전달하고
        /// 별도 해제해야 할 메모리는 없다.
        /// </summary>
        /// <param name="smsg">전달할 메시지가 저장된 참조 포인터</param>
        /// <param name="save_ptr">cyvador에서 콜백 함수를 호출하는 방식에서는 이 포인터가 callback 함수에 전달된다. 
        /// 그러나 dll 콜백함수를 호출하는 방식에서는 콜백 함수에 전달되지 않으며
        /// 대신 콜백함수에서 사용할 메모리 포인터를 전달해야 한다.</param>
        /// <returns>
        /// 성공하면 0
        /// 실패하면 -1, -2...
        /// 에러발생시 HST_REG_ERR.. 
        /// </returns>
        public int SendS5F1_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            // Unlike the other requests, this uses prilavelMSG_Owner_Access as the owner. smsg is
            // freed after sending.
            int r = MsgSendReq.MsgSendReq.send_req(ref smsg, IntPtr.Zero, PRILAVEL_Malloc.prilavelMSG_Owner_Access, cback_S5F1, save_ptr);
            HSMS_LIB.free_DSHMSG(ref smsg);
            return r;
        } // public int SendS5F1_go(ref DSHMSG smsg, IntPtr save_ptr)
        /// <summary>
        /// S5F1에 대한 S5F2을 받으면 호출됨. S5F1의 callback 함수에서 호출된다.
        /// </summary>
        /// <param name="rsmsg">받은 메시지에 대한 참조포인터</param>
        /// <param name="end_status">에러 상태</param>
        /// <param name="save_ptr">SendS5F1에서 save_type에 명시된 경우에만 의미가 있으며, 그렇지 않으면 NULL이다.
        /// S5F1_save를 저장할 수 있는 메모리가 s5f1_save_save_ptr에 명시된 위치(IntPtr)에 저장됨.
        /// </param>
        /// <returns>
        /// 성공하면 0, 
        /// 실패하면 음수, 
        /// 콜백함수의 반환값
        /// </returns>
        private static class_CALLBACK.callback_send_rsp cback_S5F1 = new class_CALLBACK.callback_send_rsp(callback_S5F1);
        private static int callback_S5F1(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            // The block is read as TTYPE_ACK_save even though SendS5F1 stores a TS5F1_save, so
            // both must have the same layout.
            TTYPE_ACK_save ssave = (TTYPE_ACK_save)Marshal.PtrToStructure(save_ptr, typeof(TTYPE_ACK_save));
            int r = 0;
            // Stays 0 when no reply was decoded, so check end_status before trusting ack5.
            int ack5 = 0; // 에러 코드
            // 기본 메시지 확인 ----------
            if (end_status >= 0)
            { // S5F1.S5F2 정보 받음. 메시지 해석
                HSMS.D_InitItemGet(ref rsmsg);
                // Reads the single-byte ACKC5 item, format code 8, from the reply.
                r = HSMS.D_GetItem(ref rsmsg, HSMS.ICODE_B, ref ack5, 1); // ACKC5
                if (r < 0)
                {
                    // A failed item read turns into end_status -1 for the callback.
                    end_status = -1; // callback 함수에는 에러로 전달됨. 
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
            // Released after the callback returns; the callback must not keep save_ptr.
            PRILAVEL_Malloc.FreeMemory(save_ptr);
            return 0;
        } // private static int callback_S5F1()
        /// <summary>
        /// S5F1을 전송하고 S5F2을 받을 때까지 기다림. 
        /// save_ptr는 프로그램내부에서 callback함수를 실행하는 방식을 쓰지 않으므로 
        /// callback함수에 전달할 정보가 없고 NULL로 전달된다.
        /// 그러므로 send_req 호출시 callback함수 호출방식이 DSHMSG_RSP_DLL_OFF이어야만 한다.
        /// </summary>
        /// <param name="alid">alid</param>
        /// <param name="on_off">on_off</param>
        /// <param name="ack5">에러 정보</param>
        /// <returns>
        /// 발생한 적이 없어 보내지 않은 경우는 +1, 
        /// 정상으로 결과를 받은 경우 0, 
        /// alid가 잘못된 경우 -1, 
        /// 기타 에러발생시 -1, -2...
        /// </returns>
        public int SendS5F1_wait(uint alid, int on_off, ref int ack5)
        {
            TAL_INFO al = new TAL_INFO();

            al = M_AL.get_TAL_INFO(alid);
            if (al == null) return -1; // 존재하지 않는 alid
            // Return codes match SendS5F1: -1 for an unknown alid, +1 for a disabled alarm with
            // nothing sent.
            if (al.enabled == 0) return +1; // enabled 되지 않음

            DSHMSG smsg;
            DSHMSG rsmsg; // response message
            int r = 0;
            smsg = new DSHMSG(); // 크기 초기화
            rsmsg = new DSHMSG();
            // 메시지 생성 ------
            r = class_S5F1.EncodeS5F1(ref smsg, alid, on_off); // 인코딩한다.
            if (r < 0) return -1;
            // Reply buffer, freed on every path that follows.
            IntPtr r_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(smsg), 9331);
            // 메시지 전송 --------
            r = MsgSendReq.MsgSendReq.send_req(ref smsg, r_ptr, PRILAVEL_Malloc.prilavelMSG_Owner_Access, null, IntPtr.Zero);
            if (r >= 0)
            { // 정상 수신 시 문장 해석 -------
                rsmsg = (DSHMSG)Marshal.PtrToStructure(r_ptr, typeof(DSHMSG));
                r = class_S5F1.DecodeS5F2(ref rsmsg, ref ack5);
                // The reply is freed only on the success path.
                HSMS_LIB.free_DSHMSG(ref rsmsg);
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
            PRILAVEL_Malloc.FreeMemory(r_ptr);
            return r;
        } // public int SendS5F1_wait(uint alid, int on_off, ref int ack5)
    } // public class class_SendS5F1

} // namespace CYVADOR
