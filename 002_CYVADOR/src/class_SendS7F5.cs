/*
 * Requests a PPID's TPP_INFO with S7F5 and decodes the S7F6 reply, either in callback_S7F5 for the
 * async overloads or inline in SendS7F5_wait. The async path goes through SendS7F5_go, which sends
 * with the static callback and a save block and frees the request at once. The callback reads the
 * block as TS7F5_save, decodes into a fresh TPP_INFO, calls one delegate and frees the block. The
 * wait path requires a local entry for the PPID before sending.
 */
using System;
using System.Runtime.InteropServices;

using System.Windows.Forms;


namespace CYVADOR
{
	public class class_SendS7F5
	{

		static class_CALLBACK.callback_send_rsp cback_S7F5 = new class_CALLBACK.callback_send_rsp(callback_S7F5);

		//------------------------	
		//
		//	return -1 : send_req error
		//	       save_ptr: callback parameter pointer
		//
		public int SendS7F5(string ppid, IntPtr save_ptr)
		{
			DSHMSG smsg = new DSHMSG();
			int ret = class_S7F5.EncodeS7F5( ref smsg, ppid );
			if ( 0 > ret ) return -1;

			ret = SendS7F5_go( ref smsg, save_ptr );
			return ret;
		}

		//	return -1 : send_req error

		public int SendS7F5(string ppid,
		                     class_CALLBACK.callback_S7F6 callback,
		                     uint upara)
		{
			DSHMSG smsg = new DSHMSG();
			int ret = class_S7F5.EncodeS7F5( ref smsg, ppid );
			if ( 0 > ret ) return -1;

			class_struct.TS7F5_save IData = new class_struct.TS7F5_save();

			IData.callback_app = callback;
			IData.upara = upara;

			// The marshalled TS7F5_save leaves this method's ownership here; callback_S7F5 frees
			// it after invoking the delegate.
			IntPtr ptr = DSH_Malloc.AllocMem( Marshal.SizeOf(IData), 9410 );
			Marshal.StructureToPtr( IData, ptr, false );
			ret = SendS7F5_go( ref smsg, ptr );
			return ret;
		}

		//	return : -1	응답 대기를 실패한 경우
		//	         >0	0 이상의 메세지 전송 ID
		//
		public int SendS7F5_go(ref DSHMSG	smsg,
		                               IntPtr		save_ptr   )
		{
			int flag = MsgSendReq.send_req(
				ref smsg,
				IntPtr.Zero,
				10,
				cback_S7F5,
				save_ptr);

			// The request is freed whatever send_req returned, so smsg is not usable afterwards.
			HSMS_LIB.free_DSHMSG( ref smsg );
			return flag;
		}

		/*----------------------------------------------------------*/
		static int callback_S7F5(
				ref DSHMSG rmsg,
				int end_status,
				IntPtr save_ptr)
		{
			class_struct.TS7F5_save IData =(class_struct.TS7F5_save)Marshal.PtrToStructure( save_ptr,typeof(class_struct.TS7F5_save));

			int flag;
			// Decoding goes into a fresh TPP_INFO, so on a negative end_status the delegate
			// receives an empty one. A failed decode sets end_status to -1.
			TPP_INFO info = new TPP_INFO();

			flag = 0;

			if ( end_status >= 0 ) {
				HSMS.D_InitItemGet( ref rmsg );
				flag = class_S7F5.DecodeS7F6( ref rmsg, ref info );
				if ( 0 > flag ) end_status = -1;
			}
			// callback_class takes priority when set and gets save_ptr instead of upara. The block
			// is freed after it returns, so it must not keep the pointer.
			if ( IData.callback_class == null )
				IData.callback_app(end_status, info, IData.upara);
			else
				IData.callback_class(end_status, info, save_ptr);
			

			DSH_Malloc.FreeMemory( save_ptr );
			return 0;
		}


		//------------------------------------------

		/*
			return 
				-1	FFU PPID 정보 등록 실패
		*/

		public int SendS7F5_wait(string ppid, ref TPP_INFO info)
		{
			// The local entry must exist, or -1 is returned before sending and info is left as it
			// was; the reply decode then overwrites info, a copy of the entry, so the table keeps its own.
			TPP_INFO pp_info = EngAPI.M_PP.get_TPP_INFO( ppid );

			if ( pp_info == null ) return -1;
			info = null;
			TPP_INFO.copy( ref info, pp_info );
			
			DSHMSG smsg = new DSHMSG();
			DSHMSG rmsg = new DSHMSG();

			int ret = class_S7F5.EncodeS7F5( ref smsg, ppid );
			// An encode failure returns -1 after info has already been replaced by the local copy.
			if ( 0 > ret ) return -1;

			/*---	message send	---*/	
			IntPtr save_ptr;
			save_ptr = DSH_Malloc.AllocMem( Marshal.SizeOf( smsg ), 9411 );

			ret = MsgSendReq.send_req( ref smsg,
				save_ptr,
				10,
				null,
				IntPtr.Zero
			);

			if ( ret >= 0 ) {
				// Once send_req returns non-negative, save_ptr holds the reply. It is decoded over
				// the copied info, and then both messages and the buffer are freed.
				rmsg = (DSHMSG)Marshal.PtrToStructure( save_ptr, typeof( DSHMSG ) );

				ret = class_S7F5.DecodeS7F6( ref rmsg, ref info );
				HSMS_LIB.free_DSHMSG( ref rmsg );
			}
			HSMS_LIB.free_DSHMSG( ref smsg );
			DSH_Malloc.FreeMemory( save_ptr );

			return ret;
		}

	}
}
