/*
 * Sends an S7F27 built from a TPP_PVS_LIST and reports the single binary ack in the reply. The ack
 * reaches the caller either through a delegate called from callback_S7F27 or by waiting in
 * SendS7F27_wait. Both async overloads funnel into SendS7F27_go, which frees the request after
 * handing it to send_req together with the static callback and the save block. The callback reads
 * that block as a TS7F27_save and frees it once the delegate has run.
 */
using System;
using System.Runtime.InteropServices;

using System.Windows.Forms;


namespace CYVADOR
{
	public class class_SendS7F27
	{
		static class_CALLBACK.callback_send_rsp cback_S7F27 = new class_CALLBACK.callback_send_rsp(callback_S7F27);

		//------------------------	
		//
		//	return -1 : send_req error
		//	       save_ptr: callback parameter pointer
		//
		public int SendS7F27(TPP_PVS_LIST info, IntPtr save_ptr)
		{
			DSHMSG smsg = new DSHMSG();
			int ret = class_S7F27.EncodeS7F27( ref smsg, info );
			if ( 0 > ret ) return -1;

			ret = SendS7F27_go( ref smsg, save_ptr );
			return ret;
		}

		//	return -1 : send_req error

		public int SendS7F27(TPP_PVS_LIST info,
		                     class_CALLBACK.callback_S7F28 callback,
		                     uint upara)
		{
			DSHMSG smsg = new DSHMSG();
			int ret = class_S7F27.EncodeS7F27( ref smsg, info );
			if ( 0 > ret ) return -1;

			class_struct.TS7F27_save IData = new class_struct.TS7F27_save();

			IData.callback_app = callback;
			IData.upara = upara;

			// Allocated here and released by callback_S7F27 once the reply or the failure has been
			// delivered to the delegate.
			IntPtr ptr = DSH_Malloc.AllocMem( Marshal.SizeOf(IData), 9380 );
			Marshal.StructureToPtr( IData, ptr, false );
			ret = SendS7F27_go( ref smsg, ptr );
			return ret;
		}

		//	return : -1	응답 대기를 실패한 경우
		//	         >0	0 이상의 메세지 전송 ID
		//
		public int SendS7F27_go(ref DSHMSG	smsg,
		                               IntPtr		save_ptr   )
		{
			int flag = MsgSendReq.send_req(
				ref smsg,
				IntPtr.Zero,
				9,
				cback_S7F27,
				save_ptr);

			// smsg is freed whatever send_req returned, so the caller's message is no longer
			// usable after this call.
			HSMS_LIB.free_DSHMSG( ref smsg );
			return flag;
		}

		/*----------------------------------------------------------*/
		static int callback_S7F27(
				ref DSHMSG rsmsg,
				int end_status,
				IntPtr save_ptr)
		{
			class_struct.TS7F27_save IData =(class_struct.TS7F27_save)Marshal.PtrToStructure( save_ptr,typeof(class_struct.TS7F27_save));

			int flag;
			// ack7 stays 0 when the transfer failed or the item read did not run. A failed read
			// sets end_status to -1, so that 0 is not taken as a real ack.
			int ack7 = 0;

			flag = 0;

			if ( end_status >= 0 ) {
				HSMS.D_InitItemGet( ref rsmsg );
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
				> 0	MSGID 값
		*/

		public int SendS7F27_wait(TPP_PVS_LIST info)
		{
			DSHMSG smsg = new DSHMSG();
			int ret = class_S7F27.EncodeS7F27( ref smsg, info );
			if ( 0 > ret ) return -1;

			/*---	message send	---*/	
			IntPtr save_ptr;
			save_ptr = DSH_Malloc.AllocMem( Marshal.SizeOf( smsg ), 9381 );

			// The reply is written into save_ptr. It is freed without reading the ack, so only the
			// send_req result reaches the caller.
			ret = MsgSendReq.send_req( ref smsg,
				save_ptr,
				9,
				null,
				IntPtr.Zero
			);
			if ( ret >= 0 )
			{
				DSHMSG rmsg = (DSHMSG)Marshal.PtrToStructure( save_ptr, typeof( DSHMSG ) );
				HSMS_LIB.free_DSHMSG( ref rmsg );
			}

			HSMS_LIB.free_DSHMSG( ref smsg );
			DSH_Malloc.FreeMemory( save_ptr );

			return ret;
		}


	}
}
