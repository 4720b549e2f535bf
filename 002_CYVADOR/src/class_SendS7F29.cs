/*
 * Sends an S7F29 carrying a length and gets back a single value. The async path reports one binary
 * item from the reply as ack7 through a delegate, while SendS7F29_wait decodes an S7F30 into
 * ppgnt. The async overloads share SendS7F29_go and the static callback. The callback reads the
 * save block as TS7F29_save, calls callback_app with upara or callback_class with the block
 * pointer, then frees the block.
 */
using System;
using System.Runtime.InteropServices;

using System.Windows.Forms;


namespace CYVADOR
{
	public class class_SendS7F29
	{
		static class_CALLBACK.callback_send_rsp cback_S7F29 = new class_CALLBACK.callback_send_rsp(callback_S7F29);

		//------------------------	
		//
		//	return -1 : send_req error
		//	       save_ptr: callback parameter pointer
		//
		public int SendS7F29(uint length, IntPtr save_ptr)
		{
			DSHMSG smsg = new DSHMSG();
			// length is passed by ref to the encoder, but any change it makes stays local to this
			// method because length is a value parameter here.
			int ret = class_S7F29.EncodeS7F29( ref smsg, ref length );
			if ( 0 > ret ) return -1;

			ret = SendS7F29_go( ref smsg, save_ptr );
			return ret;
		}

		//	return -1 : send_req error
		public int SendS7F29(uint length, 
		                     class_CALLBACK.callback_S7F30 callback,
		                     uint upara)
		{
			DSHMSG smsg = new DSHMSG();
			int ret = class_S7F29.EncodeS7F29( ref smsg, ref length );
			if ( 0 > ret ) return -1;

			class_struct.TS7F29_save IData = new class_struct.TS7F29_save();

			IData.callback_app = callback;
			IData.upara = upara;

			// The marshalled TS7F29_save must outlive this call; callback_S7F29 frees it after the
			// delegate returns.
			IntPtr ptr = DSH_Malloc.AllocMem( Marshal.SizeOf(IData), 9390 );
			Marshal.StructureToPtr( IData, ptr, false );
			ret = SendS7F29_go( ref smsg, ptr );
			return ret;
		}

		//	return : -1	응답 대기를 실패한 경우
		//	         >0	0 이상의 메세지 전송 ID
		//
		public int SendS7F29_go(ref DSHMSG	smsg,
		                               IntPtr		save_ptr   )
		{
			int flag = MsgSendReq.send_req(
				ref smsg,
				IntPtr.Zero,
				9,
				cback_S7F29,
				save_ptr);

			HSMS_LIB.free_DSHMSG( ref smsg );
			return flag;
		}

		/*----------------------------------------------------------*/
		static int callback_S7F29(
				ref DSHMSG rsmsg,
				int end_status,
				IntPtr save_ptr)
		{
			class_struct.TS7F29_save IData =(class_struct.TS7F29_save)Marshal.PtrToStructure( save_ptr,typeof(class_struct.TS7F29_save));

			int flag;
			int ack7 = 0;

			flag = 0;

			if ( end_status >= 0 ) {
				HSMS.D_InitItemGet( ref rsmsg );
				// Reads one ICODE_B item into ack7. If that fails, end_status becomes -1 and ack7
				// keeps its starting value of 0.
				flag = HSMS.D_GetItem( ref rsmsg, HSMS.ICODE_B, ref ack7, 1 );
				if ( 0 > flag ) end_status = -1;
			}
			if ( IData.callback_class == null )
				IData.callback_app(end_status, ack7, IData.upara);
			else
				IData.callback_class(end_status, ack7, save_ptr);
			

			DSH_Malloc.FreeMemory( save_ptr );
			return 0;
		}


		//------------------------------------------

		/*
			return 
				-1	FFU PPID 정보 등록 실패
		*/

		public int SendS7F29_wait(uint length, ref int ppgnt)
		{
			DSHMSG smsg = new DSHMSG();
			DSHMSG rmsg = new DSHMSG();

			int ret = class_S7F29.EncodeS7F29( ref smsg, ref length );
			if ( 0 > ret ) return -1;

			/*---	message send	---*/	
			IntPtr save_ptr;
			save_ptr = DSH_Malloc.AllocMem( Marshal.SizeOf( smsg ), 9391 );

			ret = MsgSendReq.send_req( ref smsg,
				save_ptr,
				9,
				null,
				IntPtr.Zero
			);

			// ppgnt is written only when send_req succeeds. Otherwise it keeps the caller's value,
			// and the negative send result is returned.
			if ( ret >= 0 ) {
				rmsg = (DSHMSG)Marshal.PtrToStructure( save_ptr, typeof( DSHMSG ) );

				ret = class_S7F29.DecodeS7F30( ref rmsg, ref ppgnt );
				HSMS_LIB.free_DSHMSG( ref rmsg );
			}
			
			HSMS_LIB.free_DSHMSG( ref smsg );
			DSH_Malloc.FreeMemory( save_ptr );

			return ret;
		}


	}
}
