/*
 * Sends an S7F25 request built from fppid and gets back a TFPP_INFO, either asynchronously or by
 * waiting in SendS7F25_wait. In the async case, the static callback decodes the S7F26 reply and
 * hands the result to an application delegate. Both async overloads share SendS7F25_go, which
 * passes cback_S7F25 and a save block to MsgSendReq.send_req. The callback later reads that block
 * as a TS7F25_save, picks one delegate to call and frees the block. The wait path receives the
 * reply through its own buffer and decodes it in place.
 */
using System;
using System.Runtime.InteropServices;

using System.Windows.Forms;


namespace CYVADOR
{
	public class class_SendS7F25
	{
		/// <summary>
		/// One delegate instance, held in a static field, is shared by every send from this class
		/// and stays reachable while replies are pending.
		/// </summary>
		static class_CALLBACK.callback_send_rsp cback_S7F25 = new class_CALLBACK.callback_send_rsp(callback_S7F25);

		//------------------------	
		//
		//	return -1 : send_req error
		//	       save_ptr: callback parameter pointer
		//
		public int SendS7F25(string fppid, IntPtr save_ptr)
		{
			DSHMSG smsg = new DSHMSG();
			int ret = class_S7F25.EncodeS7F25( ref smsg, fppid );
			if ( 0 > ret ) return -1;

			ret = SendS7F25_go( ref smsg, save_ptr );
			return ret;
		}

		//	return -1 : send_req error
		public int SendS7F25(string fppid,
		                     class_CALLBACK.callback_S7F26 callback,
		                     uint upara)
		{
			DSHMSG smsg = new DSHMSG();
			int ret = class_S7F25.EncodeS7F25( ref smsg, fppid );
			if ( 0 > ret ) return -1;

			// The save block carries the delegate and upara over to callback_S7F25. callback_class
			// is left unset here, so the callback takes the callback_app branch and passes upara
			// back.
			class_struct.TS7F25_save IData = new class_struct.TS7F25_save();

			IData.callback_app = callback;
			IData.upara = upara;

			// The struct is marshalled into memory from DSH_Malloc, and ownership passes to the
			// reply path: callback_S7F25 frees it after calling the delegate.
			IntPtr ptr = DSH_Malloc.AllocMem( Marshal.SizeOf(IData), 9370 );
			Marshal.StructureToPtr( IData, ptr, false );
			ret = SendS7F25_go( ref smsg, ptr );
			return ret;
		}

		//	return : -1	응답 대기를 실패한 경우
		//	         >0	0 이상의 메세지 전송 ID
		//
		public int SendS7F25_go(ref DSHMSG	smsg,
		                               IntPtr		save_ptr   )
		{
			int flag = MsgSendReq.send_req(
				ref smsg,
				IntPtr.Zero,
				10,
				cback_S7F25,
				save_ptr);

			// The request is freed right after send_req, whatever send_req returned, so smsg must
			// not be used afterwards.
			HSMS_LIB.free_DSHMSG( ref smsg );
			return flag;
		}

		/*----------------------------------------------------------*/
		static int callback_S7F25(
				ref DSHMSG rmsg,
				int end_status,
				IntPtr save_ptr)
		{

			class_struct.TS7F25_save IData =(class_struct.TS7F25_save)Marshal.PtrToStructure( save_ptr,typeof(class_struct.TS7F25_save));

			int flag;
			TFPP_INFO info = new TFPP_INFO();

			flag = 0;

			// On a negative end_status, decoding is skipped and the delegate gets an empty
			// TFPP_INFO. A decode failure turns the status into -1, so the delegate sees a
			// failure.
			if ( end_status >= 0 ) {
				HSMS.D_InitItemGet( ref rmsg );
				flag = class_S7F25.DecodeS7F26( ref rmsg, ref info );
				if ( 0 > flag ) end_status = -1;
			}
			if ( IData.callback_class == null )
				IData.callback_app(end_status, info, IData.upara);
			else
				IData.callback_class(end_status, info, save_ptr);
			

			// save_ptr is freed after the delegate returns, so a callback_class that receives it
			// must not keep the pointer.
			DSH_Malloc.FreeMemory( save_ptr );
			return 0;
		}


		//------------------------------------------

		/*
			return 
				
				-1	FFU PPID 정보 등록 실패
		*/

		public int SendS7F25_wait(string fppid, ref TFPP_INFO info)
		{
			// info is first filled with a copy of the local entry, so the table keeps its own; a
			// missing entry returns -1 before anything is sent.
			info = null;
			TFPP_INFO.copy( ref info, EngAPI.M_FPP.get_TFPP_INFO( fppid ) );

			if ( info == null ) return -1;
			
			DSHMSG smsg = new DSHMSG();
			DSHMSG rmsg = new DSHMSG();

			int ret = class_S7F25.EncodeS7F25( ref smsg, fppid );
			if ( 0 > ret ) return -1;

			/*---	message send	---*/	
			IntPtr save_ptr;
			// This buffer receives the reply. After a non-negative send_req result, it is read
			// back as a DSHMSG, decoded into info and freed.
			save_ptr = DSH_Malloc.AllocMem( Marshal.SizeOf( smsg ), 9371 );

			ret = MsgSendReq.send_req( ref smsg,
				save_ptr,
				10,
				null,
				IntPtr.Zero
			);

			if ( ret >= 0 ) {
				rmsg = (DSHMSG)Marshal.PtrToStructure( save_ptr, typeof( DSHMSG ) );

				ret = class_S7F25.DecodeS7F26( ref rmsg, ref info );
				HSMS_LIB.free_DSHMSG( ref rmsg );
			}
			HSMS_LIB.free_DSHMSG( ref smsg );
			DSH_Malloc.FreeMemory( save_ptr );

			return ret;
		}


	}
}
