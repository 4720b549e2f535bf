using System;
using System.Windows.Forms;
//================================================================================
using System.Xml.Serialization;
using System.Runtime.InteropServices;
//================================================================================
using System.Diagnostics.Eventing;
using BelviRen;



namespace CYVADOR
{
		// S16F11: 캐리어를 복구할 프로젝트 정보
		public class class_SendS16F11
		{
				/// <summary>
				/// This static delegate is kept reachable so the engine can call callback_S16F11 at
				/// any later point.
				/// </summary>
				static class_CALLBACK.callback_send_rsp cback_S16F11 = new class_CALLBACK.callback_send_rsp(callback_S16F11);

				//********************************************************************************
				/* Name   : SendS16F11()
				//      [arg-out 1]      member,          용용측에서 PRJ에 관련된 정보를 구성 할 때 입력하는 정보
				//      [arg-out 2]      cj_info,         용용측에서 CJ에 관련된 정보를 구성 할 때 입력하는 정보
				//      [arg-out 3]      save_ptr,        callback으로 전달해 주는 값들을 저장하고 있는 pointer
				//                                        int App.AllocMem(int size) 함수로 할당한 메모리 pointer 사용
				// Function  : PRJ 정보 레포트,
				// Date      : 2012.04.02
				// Return    : 16비트
				*/
				//엔진 초기화 시 Callback 함수에서 참고하는 데이터 저장 위한  버퍼 여유공간을  확보해주면 실행이 필요할 때 정보 저장해 줄수 있는 공간 확보해 줌
				// PRJ 정보 레포트를 보낸다.
				public int SendS16F11(string prjid, IntPtr save_ptr)
				{
						TPRJ_INFO info = new TPRJ_INFO();
						info = EngAPI.M_PRJ.get_TPRJ_INFO(prjid);
						// An unknown project id returns -1 before anything is allocated.
						if (info == null) return -1;

						return SendS16F11(info, save_ptr);
				}//end of class SendS16F11()

				//********************************************************************************
				public int SendS16F11(TPRJ_INFO info, IntPtr save_ptr)
				{
						// Unlike the S14 overloads, info is not checked for null here, so a null
						// goes straight to the encoder.
						DSHMSG smsg = new DSHMSG(); // 송출 메세지

						int ret = class_S16F11.EncodeS16F11(ref smsg, info);
						// An encode failure returns before send, so nothing has been sent or
						// allocated on this path.
						if (ret < 0) return -1;

						ret = SendS16F11_go(ref smsg, save_ptr);
						return ret;
				}//end of class SendS16F11()

				//********************************************************************************
				/* Name   : SendS16F11()
				//      [arg-out 1]      member,          용용측에서 PRJ에 관련된 정보를 구성 할 때 입력하는 정보
				//      [arg-out 2]      cj_info,         용용측에서 CJ에 관련된 정보를 구성 할 때 입력하는 정보
				//      [arg-in  ]       callback,        callback할 함수 pointer
				//      [arg-in  ]       context,         사용자가 callback으로 전달해 주길 원하는 값
				// Function  : PRJ 정보 레포트,
				// Date      : 2012.04.02
				// Return    : 16비트
				*/
				//엔진 초기화 시 Callback 함수에서 참고하는 데이터 저장 위한  버퍼 여유공간을  확보해주면 실행이 필요할 때 정보 저장해 줄수 있는 공간 확보해 줌
				// PRJ 정보 레포트를 보낸다.
				public int SendS16F11(string prjid, class_CALLBACK.callback_S16F12 callback, uint upara)
				{

						TPRJ_INFO info = new TPRJ_INFO();
						info = EngAPI.M_PRJ.get_TPRJ_INFO(prjid);
						if (info == null) return -1;

						// The TPRJ_INFO overload below builds the save block, so the lookup is the
						// only step done here.
						return SendS16F11(info, callback, upara);
				}

				//********************************************************************************
				public int SendS16F11(TPRJ_INFO info, class_CALLBACK.callback_S16F12 callback, uint upara)
				{

						DSHMSG smsg = new DSHMSG(); // 송출 메세지

						int ret = class_S16F11.EncodeS16F11(ref smsg, info);
						if (ret < 0) return -1;

						// The save block carries the caller's callback and upara into
						// callback_S16F11, which frees it after dispatch.
						class_struct.TS16F11_save save = new class_struct.TS16F11_save(); // 저장할 메세지.
						save.callback_app = callback;
						save.upara = upara;

						// The SECS memory kind pairs with the FreeMemory done in callback_S16F11.
						IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), (int)class_struct.E_MEM_KIND.SECS);

						Marshal.StructureToPtr(save, save_ptr, false);

						// If the send fails, the callback never runs and the save block is never
						// freed by it.
						ret = SendS16F11_go(ref smsg, save_ptr);

						return ret;
				}//end of SendS16F11()

				//********************************************************************************
				// SendS16F11() 함수 공용
				public int SendS16F11_go(ref DSHMSG smsg, IntPtr save_ptr)
				{
						int ret;

						// 모든 인자는 입력 인자이며, free를 하지 않으므로 null을 보내도 된다
						ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 14, cback_S16F11, save_ptr);

						// The request is freed once send_req returns, whatever the result.
						HSMS_LIB.free_DSHMSG(ref smsg);

						return ret;
				}//end of class SendS16F11_go()

				//********************************************************************************
				private static int callback_S16F11(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
				{
						int ret;
						// 1) DSH_Malloc으로 할당 받은 메모리는 사용자가 해제한다.
						// 2) save_ptr이 null인 경우의 시나리오도 있으므로 이포인터를 받는 구조체 변수는 포인터가 되어야 함
						//    C컨트롤러의 경우 null이면 들어올 수 없음
						class_struct.TS16F11_save msg = (class_struct.TS16F11_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS16F11_save));

						TPRJ_ERR_INFO except = new TPRJ_ERR_INFO();

						// Decoding happens only for a received reply; otherwise the callback gets
						// a default TPRJ_ERR_INFO.
						if (end_status >= 0)
						{
								HSMS.D_InitItemGet(ref rsmsg);

								ret = 0;
								ret = class_S16F11.DecodeS16F12(ref rsmsg, ref except);

								// A reply that fails to decode is reported as end_status -1.
								if (ret < 0) end_status = -1;
						}

						// callback_class takes precedence and receives save_ptr; callback_app
						// receives upara.
						if (msg.callback_class == null)  // 13.1.1.1 방식이 아니면  // 12.3.3.1 방식
						{
								msg.callback_app.Invoke(end_status, except, msg.upara);
						}
						//#### (CYVADOR 13.1.1.1) 에서만 사용되는 코드
						else //fastEQ_TO_CYVADORINE 방식
						{
								msg.callback_class.Invoke(end_status, except, save_ptr);
						}

						// free memory
						DSH_Malloc.FreeMemory(save_ptr);

						// The block is freed after the callback returns, so the callback must not
						// keep save_ptr.
						return 0; // 반드시 0을 사용
				}//end of callback_S16F11()

				//********************************************************************************
				public int SendS16F11_wait(string prjid, ref TPRJ_ERR_INFO rsp_info)
				{

						TPRJ_INFO info = new TPRJ_INFO();
						info = EngAPI.M_PRJ.get_TPRJ_INFO(prjid);
						if (info == null) return -1;

						return SendS16F11_wait(info, ref rsp_info);
				}


				//********************************************************************************

				public int SendS16F11_wait(TPRJ_INFO info, ref TPRJ_ERR_INFO rsp_info)
				{

						DSHMSG smsg = new DSHMSG(); // 송출 메세지
						DSHMSG rsmsg = new DSHMSG(); // 수신 메세지

						int ret = class_S16F11.EncodeS16F11(ref smsg, info);
						if (ret < 0)
								return -1;

						// The reply buffer is sized from one DSHMSG for the reply header that
						// send_req fills in.
						IntPtr rsmsg_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), (int)class_struct.E_MEM_KIND.SECS2);

						// No callback plus a reply buffer makes send_req block until S16F12
						// arrives.
						ret = MsgSendReq.send_req(ref smsg, rsmsg_ptr, 14, null, IntPtr.Zero);

						// On a failed send the reply is neither decoded nor freed, and the send
						// result is returned.
						if (ret >= 0)
						{
								rsmsg = (DSHMSG)Marshal.PtrToStructure(rsmsg_ptr, typeof(DSHMSG));

								ret = class_S16F11.DecodeS16F12(ref rsmsg, ref rsp_info);

								HSMS_LIB.free_DSHMSG(ref rsmsg);
						}

						// Both buffers are released on every path that got past encoding.
						HSMS_LIB.free_DSHMSG(ref smsg);
						DSH_Malloc.FreeMemory(rsmsg_ptr);

						return ret;


				}//end of class SendS16F11_wait()
		}//end of sendS16F11 class

		// S16F15 변경
		//프로젝트 생성 요청
		public class class_SendS16F15
		{
				/// <summary>
				/// This static delegate stays reachable for the engine's later call into
				/// callback_S16F15.
				/// </summary>
				static class_CALLBACK.callback_send_rsp cback_S16F15 = new class_CALLBACK.callback_send_rsp(callback_S16F15);


				//********************************************************************************
				/* Name   : SendS16F15()
				//      [arg-out]      list,         용용측에서 MPRJ에 관련된 정보를 구성 할 때 입력하는 정보
				// Function  : 복수 PRJ 생성 지시, 							
				// Date      : 2011.09.29
				// Return    : 16비트
				*/
				public int SendS16F15(TPRJ_LIST list, IntPtr save_ptr)
				{
						DSHMSG smsg = new DSHMSG(); // 송출 메세지

						// The list is handed to the encoder unchecked; an encode failure returns
						// -1 before anything is sent.
						int ret = class_S16F15.EncodeS16F15(ref smsg, list);
						if (ret < 0)
								return -1;

						ret = SendS16F15_go(ref smsg, save_ptr);

						return ret;
				}//end of class SendS16F15()


				//********************************************************************************
				/* Name   : SendS16F15()
				//      [arg-out]      list,         용용측에서 MPRJ에 관련된 정보를 구성 할 때 입력하는 정보
				//      [arg-in  ]       callback,        callback할 함수 포인터
				//      [arg-in  ]       context,         사용자가 callback으로 전달해 주길 원하는 포인터
				// Function  : 복수 PRJ 생성 지시, 							
				// Date      : 2011.09.29
				// Return    : 16비트
				*/
				public int SendS16F15(TPRJ_LIST list, class_CALLBACK.callback_S16F16 callback, uint upara)
				{
						DSHMSG smsg = new DSHMSG(); // 송출 메세지

						int ret = class_S16F15.EncodeS16F15(ref smsg, list);
						if (ret < 0)
								return -1;

						// The save block carries the callback and upara to callback_S16F15, which
						// frees it after dispatch.
						class_struct.TS16F15_save save = new class_struct.TS16F15_save(); // 저장할 메세지. 
						save.callback_app = callback;
						save.upara = upara;

						// The SECS memory kind pairs with the FreeMemory in callback_S16F15.
						IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), (int)class_struct.E_MEM_KIND.SECS);

						Marshal.StructureToPtr(save, save_ptr, false);

						ret = SendS16F15_go(ref smsg, save_ptr);

						return ret;
				}//end of SendS16F15()

				//********************************************************************************
				// SendS16F15() 함수 공용
				public int SendS16F15_go(ref DSHMSG smsg, IntPtr save_ptr)
				{
						int ret;

						// 모든 인자는 입력 인자이며, free를 하지 않으므로 null을 보내도 된다
						ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 14, cback_S16F15, save_ptr);

						// The request is freed right after send_req, whatever the result.
						HSMS_LIB.free_DSHMSG(ref smsg);

						return ret;

				}//end of class SendS16F15_go()

				//********************************************************************************
				private static int callback_S16F15(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
				{
						int ret;
						// 1) DSH_Malloc으로 할당 받은 메모리는 사용자가 해제한다.
						// 2) save_ptr이 null인 경우의 시나리오도 있으므로 이포인터를 받는 구조체 변수는 포인터가 되어야 함
						class_struct.TS16F15_save msg = (class_struct.TS16F15_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS16F15_save));

						TMPRJ_ERR_INFO except = new TMPRJ_ERR_INFO();

						// With no reply, the callback receives a default TMPRJ_ERR_INFO.
						if (end_status >= 0)
						{
								HSMS.D_InitItemGet(ref rsmsg);

								ret = 0;

								ret = class_S16F15.DecodeS16F16(ref rsmsg, ref except);
								// A reply that fails to decode is reported as end_status -1.
								if (ret < 0) end_status = -1;
						}

						// callback_class takes precedence and receives save_ptr; otherwise
						// callback_app receives upara.
						if (msg.callback_class == null)  // 13.1.1.1 방식이 아니면  // 12.3.3.1 방식
						{
								msg.callback_app.Invoke(end_status, except, msg.upara);
						}
						//#### (CYVADOR 13.1.1.1) 에서만 사용되는 코드
						else //fastEQ_TO_CYVADORINE 방식
						{
								msg.callback_class.Invoke(end_status, except, save_ptr);
						}

						// free memory
						DSH_Malloc.FreeMemory(save_ptr);

						// The block is freed only after the chosen callback has returned.
						return 0; // 반드시 0을 사용
				}//end of class callback_S16F15()

				//********************************************************************************
				public int SendS16F15_wait(TPRJ_LIST list, ref TMPRJ_ERR_INFO rsp_info)
				{
						DSHMSG smsg = new DSHMSG(); // 송출 메세지
						DSHMSG rsmsg = new DSHMSG(); // 수신 메세지

						int ret = class_S16F15.EncodeS16F15(ref smsg, list);
						if (ret < 0)
								return -1;

						// The reply buffer is sized from one DSHMSG for send_req to write the
						// reply into.
						IntPtr rsmsg_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), (int)class_struct.E_MEM_KIND.SECS2);

						// A null callback with a reply buffer makes this call block until S16F16
						// arrives.
						ret = MsgSendReq.send_req(ref smsg, rsmsg_ptr, 14, null, IntPtr.Zero);

						if (ret >= 0)
						{
								rsmsg = (DSHMSG)Marshal.PtrToStructure(rsmsg_ptr, typeof(DSHMSG));

								ret = class_S16F15.DecodeS16F16(ref rsmsg, ref rsp_info);

								HSMS_LIB.free_DSHMSG(ref rsmsg);
						}

						// The request and the reply buffer are freed on both the success and
						// failure paths.
						HSMS_LIB.free_DSHMSG(ref smsg);
						DSH_Malloc.FreeMemory(rsmsg_ptr);

						return ret;

				}//end of class SendS16F15_wait()

		}//end of sendS16F15 class

		//****************************************************************************************
		// 다중 프로젝트 취소 리포트
		/* Name   : SendS16F17()
		//      [arg-out 1]      list,          용용측에서 ABORT한 PRJ에 관련된 정보를 구성 할 때 입력하는 정보
		//      [arg-in 2]      save_ptr,        callback으로 전달해 주는 값들을 저장하고 있는 pointer
		//                                        현재 13.1.1.1 버전에서는 의미가 없으므로 null 값
		//                                        int App.AllocMem(int size) 함수로 할당한 메모리 pointer 사용
		//                                        callback을 지정하지 않은 경우에는 이 pointer는 이 함수 내에서 신호 전송 후 release 시킴
		// Function  : PRJ abort을 보낸다
		// Date      : 2012.04.19
		// Return    : 16비트
		*/
		public class class_SendS16F17
		{

				/// <summary>
				/// This static delegate keeps callback_S16F17 reachable for the engine's later
				/// call.
				/// </summary>
				static class_CALLBACK.callback_send_rsp cback_S16F17 = new class_CALLBACK.callback_send_rsp(callback_S16F17);

				//********************************************************************************
				public int SendS16F17(TPRJ_DEQ_INFO list, IntPtr save_ptr)
				{
						DSHMSG smsg = new DSHMSG(); // 송출 메세지

						// The abort list goes to the encoder unchecked; on failure -1 is returned
						// before sending.
						int ret = class_S16F17.EncodeS16F17(ref smsg, list);
						if (ret < 0)
								return -1;

						ret = SendS16F17_go(ref smsg, save_ptr);

						return ret;
				}//end of class SendS16F17()


				//********************************************************************************
				public int SendS16F17(TPRJ_DEQ_INFO list, class_CALLBACK.callback_S16F18 callback, uint upara)
				{

						DSHMSG smsg = new DSHMSG(); // 송출 메세지

						int ret = class_S16F17.EncodeS16F17(ref smsg, list);
						if (ret < 0)
								return -1;

						// The save block carries the callback and upara to callback_S16F17, which
						// frees it.
						class_struct.TS16F17_save save = new class_struct.TS16F17_save(); // 저장할 메세지.
						save.callback_app = callback;
						save.upara = upara;

						// The SECS memory kind pairs with the FreeMemory in callback_S16F17.
						IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), (int)class_struct.E_MEM_KIND.SECS);
						Marshal.StructureToPtr(save, save_ptr, false);

						ret = SendS16F17_go(ref smsg, save_ptr);

						return ret;
				}//end of class SendS16F17()



				//********************************************************************************
				// SendS16F17() 함수 공용
				public int SendS16F17_go(ref DSHMSG smsg, IntPtr save_ptr)
				{
						int ret;

						// 모든 인자는 입력 인자이며, free를 하지 않으므로 null을 보내도 된다
						ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 14, cback_S16F17, save_ptr);

						// The request is freed right after send_req, whatever the result.
						HSMS_LIB.free_DSHMSG(ref smsg);

						return ret;

				}//end of class SendS16F17_go()

				//********************************************************************************
				private static int callback_S16F17(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
				{
						int ret;
						// 1) DSH_Malloc으로 할당 받은 메모리는 사용자가 해제한다.
						// 2) save_ptr이 null인 경우의 시나리오도 있으므로 이포인터를 받는 구조체 변수는 포인터가 되어야 함
						class_struct.TS16F17_save msg = (class_struct.TS16F17_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS16F17_save));

						TMPRJ_ERR_INFO except = new TMPRJ_ERR_INFO();

						// With no reply, the callback receives a default TMPRJ_ERR_INFO.
						if (end_status >= 0)
						{
								HSMS.D_InitItemGet(ref rsmsg);

								ret = 0;

								ret = class_S16F17.DecodeS16F18(ref rsmsg, ref except);
								// A reply that fails to decode becomes end_status -1.
								if (ret < 0) end_status = -1;
						}

						//#### (ENG 12.3.3.1) 에서만 사용되는 코드
						if (msg.callback_class == null)  // 13.1.1.1 방식이 아니면  // 12.3.3.1 방식
						{
								msg.callback_app.Invoke(end_status, except, msg.upara);
						}
						//#### (CYVADOR 13.1.1.1) 에서만 사용되는 코드
						else //fastEQ_TO_CYVADORINE 방식
						{
								msg.callback_class.Invoke(end_status, except, save_ptr);
						}

						// free memory
						DSH_Malloc.FreeMemory(save_ptr);

						// The block is freed after the callback has returned.
						return 0; // 반드시 0을 사용
				}//end of class callback_S16F17()


				//********************************************************************************
				public int SendS16F17_wait(TPRJ_DEQ_INFO list, ref TMPRJ_ERR_INFO rsp_info)
				{

						DSHMSG smsg = new DSHMSG(); // 송출 메세지
						DSHMSG rsmsg = new DSHMSG(); // 수신 메세지

						int ret = class_S16F17.EncodeS16F17(ref smsg, list);
						if (ret < 0)
								return -1;

						// The reply buffer is sized from one DSHMSG to take the S16F18 reply.
						IntPtr rsmsg_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), (int)class_struct.E_MEM_KIND.SECS2);

						// Without a callback, send_req blocks until the reply arrives or the send
						// fails.
						ret = MsgSendReq.send_req(ref smsg, rsmsg_ptr, 14, null, IntPtr.Zero);

						if (ret >= 0)
						{
								rsmsg = (DSHMSG)Marshal.PtrToStructure(rsmsg_ptr, typeof(DSHMSG));

								ret = class_S16F17.DecodeS16F18(ref rsmsg, ref rsp_info);

								HSMS_LIB.free_DSHMSG(ref rsmsg);
						}

						// Both buffers are released on every path past encoding.
						HSMS_LIB.free_DSHMSG(ref smsg);
						DSH_Malloc.FreeMemory(rsmsg_ptr);

						return ret;

				}//end of class SendS16F17_wait()
		}

		//            S16F27
		/* Name   : SendS16F27()
				//      [arg-out 1]      TS16F27,        TCJ_CMD_INFO 전송 데이터.

				//      [arg-out 3]      save_ptr,       사용자가 정의한 save_ptr 을 지정함.
				// Function  : Carrier Command request 보냄.
				// Date      : 2011.07.29
				// Return    : 16비트
		*/

		public class class_SendS16F27
		{

				/// <summary>
				/// This static delegate keeps callback_S16F27 reachable for the engine's later
				/// call.
				/// </summary>
				static class_CALLBACK.callback_send_rsp cback_S16F27 = new class_CALLBACK.callback_send_rsp(callback_S16F27);

				//********************************************************************************
				public int SendS16F27(TCJ_CMD_INFO info, IntPtr save_ptr)
				{
						// 정확하게 지시된 CJ에 변경 Command를 송신하기 위해 CJ 정보를 보냄.
						DSHMSG smsg = new DSHMSG(); // 송출 메세지

						// The command info goes to the encoder unchecked; on failure -1 is
						// returned before sending.
						int ret = class_S16F27.EncodeS16F27(ref smsg, info);
						if (ret < 0)
								return -1;

						ret = SendS16F27_go(ref smsg, save_ptr);

						return ret;
				}//end of class SendS16F27()


				//********************************************************************************

				/* Name   : SendS16F27()
				//      [arg-out 1]      TS16F27,        TCJ_CMD_INFO 전송 데이터.
				//      [arg-in 2]       callback,       callback할 함수 pointer
				//      [arg-in 3]       context,        사용자가 callback으로 전달해 주길 원하는 pointer
				// Function  : Carrier Command request 보냄.
				// Date      : 2011.07.29
				// Return    : 16비트
				*/
				public int SendS16F27(TCJ_CMD_INFO info, class_CALLBACK.callback_S16F28 callback, uint upara)
				{
						// 정확하게 지시된 CJ에 변경 Command를 송신하기 위해 CJ 정보를 보냄.
						DSHMSG smsg = new DSHMSG(); // 송출 메세지

						int ret = class_S16F27.EncodeS16F27(ref smsg, info);
						if (ret < 0)
								return -1;

						// The save block carries the callback and upara to callback_S16F27, which
						// frees it.
						class_struct.TS16F27_save save = new class_struct.TS16F27_save(); // 저장할 메세지.
						save.callback_app = callback;
						save.upara = upara;

						// The SECS memory kind pairs with the FreeMemory in callback_S16F27.
						IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), (int)class_struct.E_MEM_KIND.SECS);

						Marshal.StructureToPtr(save, save_ptr, false);

						ret = SendS16F27_go(ref smsg, save_ptr);

						return ret;
				}//end of class SendS16F27()

				//********************************************************************************
				// SendS16F27() 함수 공용
				public int SendS16F27_go(ref DSHMSG smsg, IntPtr save_ptr)
				{
						int ret;

						// 모든 인자는 입력 인자이며, free를 하지 않으므로 null을 보내도 된다
						ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 14, cback_S16F27, save_ptr);

						// The request is freed once send_req returns, whatever the result.
						HSMS_LIB.free_DSHMSG(ref smsg);

						return ret;

				}//end of class SendS16F27_go()

				//********************************************************************************
				private static int callback_S16F27(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
				{
						int ret;
						// 1) DSH_Malloc으로 할당 받은 메모리는 사용자가 해제한다.
						// 2) save_ptr이 null인 경우의 시나리오도 있으므로 이포인터를 받는 구조체 변수는 포인터가 되어야 함
						class_struct.TS16F27_save msg = (class_struct.TS16F27_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS16F27_save));

						TCJ_CMD_ERR_INFO except = new TCJ_CMD_ERR_INFO();

						// With no reply, the callback receives a default TCJ_CMD_ERR_INFO.
						if (end_status >= 0)
						{
								HSMS.D_InitItemGet(ref rsmsg);

								ret = 0;

								ret = class_S16F27.DecodeS16F28(ref rsmsg, ref except);
								// A reply that fails to decode becomes end_status -1.
								if (ret < 0) end_status = -1;
						}

						//#### (ENG 12.3.3.1) 에서만 사용되는 코드
						if (msg.callback_class == null)  // 13.1.1.1 방식이 아니면  // 12.3.3.1 방식
						{
								msg.callback_app.Invoke(end_status, except, msg.upara);
						}
						//#### (CYVADOR 13.1.1.1) 에서만 사용되는 코드
						else //fastEQ_TO_CYVADORINE 방식
						{
								msg.callback_class.Invoke(end_status, except, save_ptr);
						}

						// free memory
						DSH_Malloc.FreeMemory(save_ptr);

						// The block is freed after the callback has returned.
						return 0; // 반드시 0을 사용
				}//end of class callback_S16F27()

				//********************************************************************************
				public int SendS16F27_wait(TCJ_CMD_INFO info, ref TCJ_CMD_ERR_INFO rsp_info)
				{

						DSHMSG smsg = new DSHMSG(); // 송출 메세지
						DSHMSG rsmsg = new DSHMSG(); // 수신 메세지

						int ret = class_S16F27.EncodeS16F27(ref smsg, info);
						if (ret < 0)
								return -1;

						// The reply buffer is sized from one DSHMSG to take the S16F28 reply.
						IntPtr rsmsg_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), (int)class_struct.E_MEM_KIND.SECS2);

						// Without a callback, send_req blocks until the S16F28 reply arrives or
						// the send fails.
						ret = MsgSendReq.send_req(ref smsg, rsmsg_ptr, 14, null, IntPtr.Zero);

						if (ret >= 0)
						{
								rsmsg = (DSHMSG)Marshal.PtrToStructure(rsmsg_ptr, typeof(DSHMSG));

								ret = class_S16F27.DecodeS16F28(ref rsmsg, ref rsp_info);

								HSMS_LIB.free_DSHMSG(ref rsmsg);
						}

						// Both buffers are released on every path past encoding.
						HSMS_LIB.free_DSHMSG(ref smsg);
						DSH_Malloc.FreeMemory(rsmsg_ptr);

						return ret;

				}//end of class SendS16F27_wait()
		}//end of sendS16F27 class

		//S16F19: 프로젝트를 상태 리포트
		public class class_SendS16F19
		{
				/// <summary>
				/// This static delegate keeps callback_S16F19 reachable for the engine's later
				/// call.
				/// </summary>
				static class_CALLBACK.callback_send_rsp cback_S16F19 = new class_CALLBACK.callback_send_rsp(callback_S16F19);

				//********************************************************************************
				/* Name   : SendS16F19()
				//      [arg-out 1]      member,          EFEM에서 시작하는 PRJ에 관련된 정보를 구성.
				//      [arg-in 2]       save_ptr,        callback으로 전달해 주는 값들을 저장하고 있는 pointer
				//                                        현재 13.1.1.1 버전에서는 의미가 없으므로 null 값
				//                                        int App.AllocMem(int size) 함수로 할당한 메모리 pointer 사용
				//                                        callback을 지정하지 않은 경우에는 이 pointer는 이 함수 내에서 신호 전송 후 release 시킴
				// Function  : PRJ start을 보낸다
				// Date      : 2011.08.15
				// Return    : 16비트
				*/
				public int SendS16F19(IntPtr save_ptr)
				{
						DSHMSG smsg = new DSHMSG(); // 송출 메세지

						// The request is encoded from no input, so an encode failure is the only
						// early exit.
						int ret = class_S16F19.EncodeS16F19(ref smsg);

						if (ret < 0)
								return -1;

						ret = SendS16F19_go(ref smsg, save_ptr);

						return ret;
				}//end of class SendS16F19()


				//********************************************************************************
				/* Name   : SendS16F19()
				//      [arg-out 1]      member,          EFEM에서 시작하는 PRJ에 관련된 정보를 구성.
				//      [arg-in  ]       callback,        callback할 함수 포인터
				//      [arg-in  ]       context,         사용자가 callback으로 전달해 주길 원하는 값
				// Function  : PRJ start을 보낸다
				// Date      : 2011.08.15
				// Return    : 16비트
				*/
				public int SendS16F19(class_CALLBACK.callback_S16F20 callback, uint upara)
				{

						DSHMSG smsg = new DSHMSG(); // 송출 메세지

						int ret = class_S16F19.EncodeS16F19(ref smsg);

						if (ret < 0)
								return -1;

						// The save block carries the callback and upara to callback_S16F19, which
						// frees it.
						class_struct.TS16F19_save save = new class_struct.TS16F19_save(); // 저장할 메세지.
						save.callback_app = callback;
						save.upara = upara;

						IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), (int)class_struct.E_MEM_KIND.SECS);
						Marshal.StructureToPtr(save, save_ptr, false);

						ret = SendS16F19_go(ref smsg, save_ptr);

						return ret;
				}//end of class SendS16F19()


				//********************************************************************************
				// SendS16F19() 함수 공용
				public int SendS16F19_go(ref DSHMSG smsg, IntPtr save_ptr)
				{
						int ret;

						// 모든 인자는 입력 인자이며, free를 하지 않으므로 null을 보내도 된다
						ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 14, cback_S16F19, save_ptr);

						// The request is freed right after send_req, whatever the result.
						HSMS_LIB.free_DSHMSG(ref smsg);

						return ret;

				}//end of class SendS16F19_go()

				//********************************************************************************
				private static int callback_S16F19(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
				{
						int ret;
						// 1) DSH_Malloc으로 할당 받은 메모리는 사용자가 해제한다.
						// 2) save_ptr이 null인 경우의 시나리오도 있으므로 이포인터를 받는 구조체 변수는 포인터가 되어야 함
						class_struct.TS16F19_save msg = (class_struct.TS16F19_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS16F19_save));


						// If no reply arrives or decoding fails, the callback still receives this
						// empty list, with end_status negative.
						TPRJ_STATE_LIST prj_state_list = new TPRJ_STATE_LIST();

						if (end_status >= 0)
						{
								HSMS.D_InitItemGet(ref rsmsg);

								ret = 0;
								ret = class_S16F19.DecodeS16F20(ref rsmsg, ref prj_state_list);
								if (ret < 0) end_status = -1;
						}

						//#### (ENG 12.3.3.1) 에서만 사용되는 코드
						if (msg.callback_class == null)  // 13.1.1.1 방식이 아니면  // 12.3.3.1 방식
						{
								// Unlike the other callbacks, this one passes the decoded project
								// state list in place of an error info.
								msg.callback_app.Invoke(end_status, prj_state_list, msg.upara);
						}
						//#### (CYVADOR 13.1.1.1) 에서만 사용되는 코드
						else //fastEQ_TO_CYVADORINE 방식
						{
								msg.callback_class.Invoke(end_status, prj_state_list, save_ptr);
						}

						// free memory
						DSH_Malloc.FreeMemory(save_ptr);

						// The block is freed after the callback has returned.
						return 0; // 반드시 0을 사용
				}//end of class callback_S16F19()

				//********************************************************************************
				public int SendS16F19_wait(ref TPRJ_STATE_LIST rsp_info)
				{

						DSHMSG smsg = new DSHMSG(); // 송출 메세지
						DSHMSG rsmsg = new DSHMSG(); // 수신 메세지

						int ret = class_S16F19.EncodeS16F19(ref smsg);

						if (ret < 0)
								return -1;

						// The reply buffer is sized from one DSHMSG to take the S16F20 reply.
						IntPtr rsmsg_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), (int)class_struct.E_MEM_KIND.SECS2);

						// Without a callback, send_req blocks until the S16F20 reply arrives or
						// the send fails.
						ret = MsgSendReq.send_req(ref smsg, rsmsg_ptr, 14, null, IntPtr.Zero);

						if (ret >= 0)
						{
								rsmsg = (DSHMSG)Marshal.PtrToStructure(rsmsg_ptr, typeof(DSHMSG));

								ret = class_S16F19.DecodeS16F20(ref rsmsg, ref rsp_info);

								HSMS_LIB.free_DSHMSG(ref rsmsg);
						}

						// Both buffers are released on every path past encoding.
						HSMS_LIB.free_DSHMSG(ref smsg);
						DSH_Malloc.FreeMemory(rsmsg_ptr);

						return ret;
				}//end of class SendS16F19_wait()
		}//end of sendS16F19 class

		// S16F21: 용량 체크 리스트
		public class class_SendS16F21
		{
				/// <summary>
				/// This static delegate keeps callback_S16F21 reachable for the engine's later
				/// call.
				/// </summary>
				static class_CALLBACK.callback_send_rsp cback_S16F21 = new class_CALLBACK.callback_send_rsp(callback_S16F21);

				//********************************************************************************
				/* Name   : SendS16F21()
				//      [arg-in 1]       save_ptr,        callback으로 전달해 주는 값들을 저장하고 있는 pointer
				//                                        현재 13.1.1.1 버전에서는 의미가 없으므로 null 값
				//                                        int App.AllocMem(int size) 함수로 할당한 메모리 pointer 사용
				//                                        callback을 지정하지 않은 경우에는 이 pointer는 이 함수 내에서 신호 전송 후 release 시킴
				// Function  : 용량체크리스트(현재 진행중인 프로젝트 갯수)
				// Date      : 2011.08.18
				// Return    : 16비트
				*/
				public int SendS16F21(IntPtr save_ptr)
				{
						DSHMSG smsg = new DSHMSG(); // 송출 메세지

						// The request is encoded from no input, so an encode failure is the only
						// early exit.
						int ret = class_S16F21.EncodeS16F21(ref smsg);

						if (ret < 0)
								return -1;

						ret = SendS16F21_go(ref smsg, save_ptr);

						return ret;
				}//end of class SendS16F21()

				//********************************************************************************
				/* Name   : SendS16F21()
				//      [arg-in  ]       callback,        callback할 함수 포인터
				//      [arg-in  ]       context,         사용자가 callback으로 전달해 주길 원하는 값
				// Function  : 용량체크리스트(현재 진행중인 프로젝트 갯수)
				// Date      : 2011.08.18
				// Return    : 16비트
				*/
				public int SendS16F21(class_CALLBACK.callback_S16F22 callback, uint upara)
				{
						DSHMSG smsg = new DSHMSG(); // 송출 메세지

						int ret = class_S16F21.EncodeS16F21(ref smsg);

						if (ret < 0)
								return -1;

						// The save block carries the callback and upara to callback_S16F21, which
						// frees it.
						class_struct.TS16F21_save save = new class_struct.TS16F21_save(); // 저장할 메세지.
						save.callback_app = callback;
						save.upara = upara;

						IntPtr save_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(save), (int)class_struct.E_MEM_KIND.SECS);
						Marshal.StructureToPtr(save, save_ptr, false);

						ret = SendS16F21_go(ref smsg, save_ptr);

						return ret;
				}//end of class SendS16F21()


				//********************************************************************************
				// SendS16F21() 함수 공용
				public int SendS16F21_go(ref DSHMSG smsg, IntPtr save_ptr)
				{
						int ret;

						// 모든 인자는 입력 인자이며, free를 하지 않으므로 null을 보내도 된다
						ret = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 14, cback_S16F21, save_ptr);

						// The request is freed right after send_req, whatever the result.
						HSMS_LIB.free_DSHMSG(ref smsg);

						return ret;

				}//end of class SendS16F21_go()

				//********************************************************************************
				private static int callback_S16F21(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
				{
						int ret;
						// 1) DSH_Malloc으로 할당 받은 메모리는 사용자가 해제한다.
						// 2) save_ptr이 null인 경우의 시나리오도 있으므로 이포인터를 받는 구조체 변수는 포인터가 되어야 함
						class_struct.TS16F21_save msg = (class_struct.TS16F21_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS16F21_save));

						// The callback gets 0 when no reply arrives or the reply cannot be read.
						int prj_space = 0;

						if (end_status >= 0)
						{
								HSMS.D_InitItemGet(ref rsmsg);

								// The reply is read directly as one U4 item rather than through a
								// decode helper, and its value lands in prj_space.
								ret = HSMS.D_GetItem(ref rsmsg, (int)HSMS_TYPES.E_U4, ref prj_space, 1);
								if (ret < 0) end_status = -1;
						}

						if (msg.callback_class == null)  // 13.1.1.1 방식이 아니면  // 12.3.3.1 방식
						{
								// The callback receives the space count itself instead of an error
								// structure.
								msg.callback_app.Invoke(end_status, prj_space, msg.upara);
						}
						//#### (CYVADOR 13.1.1.1) 에서만 사용되는 코드
						else //fastEQ_TO_CYVADORINE 방식
						{
								msg.callback_class.Invoke(end_status, prj_space, save_ptr);
						}

						// free memory
						DSH_Malloc.FreeMemory(save_ptr);

						// The block is freed after the callback has returned.
						return 0; // 반드시 0을 사용
				}//end of class callback_S16F21()

				//********************************************************************************
				public int SendS16F21_wait(ref int prj_space)
				{

						DSHMSG smsg = new DSHMSG(); // 송출 메세지
						DSHMSG rsmsg = new DSHMSG(); // 수신 메세지

						// The output is cleared first, so a failed encode or send leaves the
						// caller holding 0.
						prj_space = 0;

						int ret = class_S16F21.EncodeS16F21(ref smsg);

						if (ret < 0)
								return -1;

						// The reply buffer is sized from one DSHMSG to take the S16F22 reply.
						IntPtr rsmsg_ptr = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), (int)class_struct.E_MEM_KIND.SECS2);

						ret = MsgSendReq.send_req(ref smsg, rsmsg_ptr, 14, null, IntPtr.Zero);

						if (ret >= 0)
						{
								rsmsg = (DSHMSG)Marshal.PtrToStructure(rsmsg_ptr, typeof(DSHMSG));

								// The read position is reset before the single U4 item is fetched.
								HSMS.D_InitItemGet(ref rsmsg);

								ret = HSMS.D_GetItem(ref rsmsg, (int)HSMS_TYPES.E_U4, ref prj_space, 1);

								HSMS_LIB.free_DSHMSG(ref rsmsg);
						}

						// Both buffers are released on every path past encoding.
						HSMS_LIB.free_DSHMSG(ref smsg);
						DSH_Malloc.FreeMemory(rsmsg_ptr);

						// Any negative result from send_req or D_GetItem collapses to -1; success
						// always returns 0, whatever code the engine gave.
						if (ret < 0)
								return -1;
						else
								return 0;

				}//end of class SendS16F21_wait()
		}//end of sendS16F21 class
}
