/*
 * Sends an S7F3 built from the local TPP_INFO entry for a PPID and delivers the acknowledgement
 * from the reply. Delivery is asynchronous through callback_S7F3 or synchronous through
 * SendS7F3_wait. Each entry point first looks the PPID up in EngAPI.M_PP and returns -1 without
 * sending when there is no entry. The async overloads pass the static callback and a save block to
 * send_req via SendS7F3_go. The callback reads the block as TTYPE_ACK_save, calls one delegate and
 * frees the block.
 */
using System;

using System.Runtime.InteropServices;
using System.Windows.Forms;


namespace CYVADOR
{
	public class class_SendS7F3
	{
		static class_CALLBACK.callback_send_rsp cback_S7F3 = new class_CALLBACK.callback_send_rsp(callback_S7F3);

		//------------------------	
		//
		//	return -1 : send_req error
		//	       save_ptr: callback parameter pointer
		//
		
		public int SendS7F3(string ppid, IntPtr save_ptr)
		{
			// An unknown ppid returns -1 before anything is encoded, the same value a send failure
			// produces.
			TPP_INFO info = EngAPI.M_PP.get_TPP_INFO( ppid );
			if ( info == null ) return -1;

			DSHMSG smsg = new DSHMSG();

			int ret = class_S7F3.EncodeS7F3( ref smsg, info );
			if ( 0 > ret ) return -1;

			ret = SendS7F3_go( ref smsg, save_ptr );
			return ret;
		}

		//	return -1 : send_req error
		public int SendS7F3(string ppid,
		                     class_CALLBACK.callback_S7F4 callback,
		                     uint upara)
		{
			TPP_INFO info = EngAPI.M_PP.get_TPP_INFO( ppid );
			if ( info == null ) return -1;

			DSHMSG smsg = new DSHMSG();
			int ret = class_S7F3.EncodeS7F3( ref smsg, info );
			if ( 0 > ret ) return -1;

			class_struct.TS7F3_save IData = new class_struct.TS7F3_save();

			IData.callback_app = callback;
			IData.upara = upara;
			// This block is read back in callback_S7F3 as a TTYPE_ACK_save, so its layout must
			// match that struct; the callback frees it after calling the delegate.
			IntPtr ptr = DSH_Malloc.AllocMem( Marshal.SizeOf(IData), 9400 );
			Marshal.StructureToPtr( IData, ptr, false );
			ret = SendS7F3_go( ref smsg, ptr );
			return ret;
		}

		//	return : -1	응답 대기를 실패한 경우
		//	         >0	0 이상의 메세지 전송 ID
		//
		public int SendS7F3_go(ref DSHMSG	smsg,
		                               IntPtr		save_ptr   )
		{
			int flag = MsgSendReq.send_req(
				ref smsg,
				IntPtr.Zero,
				9,
				cback_S7F3,
				save_ptr);

			HSMS_LIB.free_DSHMSG( ref smsg );
			return flag;
		}

		/*----------------------------------------------------------*/
		static int callback_S7F3(
				ref DSHMSG rsmsg,
				int end_status,
				IntPtr save_ptr)
		{
			int flag = 0;
			// ack7 starts at 1, so a failed transfer or a failed item read hands 1 to the delegate
			// along with a negative end_status.
			int ack7 = 1;

			class_struct.TTYPE_ACK_save IData =(class_struct.TTYPE_ACK_save)Marshal.PtrToStructure( save_ptr,typeof(class_struct.TTYPE_ACK_save));

			if ( end_status >= 0 ) {
				HSMS.D_InitItemGet( ref rsmsg );
				flag = HSMS.D_GetItem( ref rsmsg, HSMS.ICODE_B, ref ack7, 1 );
				if ( 0 > flag ) end_status = -1;
			}
			// callback_class, when set, is called with save_ptr in place of upara. The block is
			// freed right after, so the delegate must not keep the pointer.
			if ( IData.callback_class == null )
				IData.callback_app(end_status, ack7, IData.upara);
			else
				IData.callback_class(end_status, ack7, save_ptr);
			DSH_Malloc.FreeMemory( save_ptr );
			return 0;
		}

		//------------------------------------------
		//	return
		//		-1	FFU PPID 정보 등록 실패
		//		0	성공
		//
	public int SendS7F3_wait(string ppid, ref int ack7)
	{
		TPP_INFO info = EngAPI.M_PP.get_TPP_INFO( ppid );
		if ( info == null ) return -1;

		DSHMSG smsg = new DSHMSG();
		DSHMSG rmsg = new DSHMSG();

		int ret = class_S7F3.EncodeS7F3( ref smsg, info );
		if ( ret < 0 ) return -1;

		/*---	message send	---*/	
		IntPtr save_ptr;
		save_ptr = DSH_Malloc.AllocMem( Marshal.SizeOf( smsg ), 9401 );

		ret = MsgSendReq.send_req( ref smsg,
			save_ptr,
			9,
			null,
			IntPtr.Zero
		);

		if ( ret >= 0 ) {
			rmsg = (DSHMSG)Marshal.PtrToStructure( save_ptr, typeof( DSHMSG ) );

			// ack7 is set only by this decode; on a lookup, encode or send failure it keeps the
			// caller's value.
			ret = class_S7F3.DecodeS7F4( ref rmsg, ref ack7 );
			HSMS_LIB.free_DSHMSG( ref rmsg );
		}
		HSMS_LIB.free_DSHMSG( ref smsg );
		DSH_Malloc.FreeMemory( save_ptr );

		return ret;
	}
	};
}
