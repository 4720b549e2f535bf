/*
 * Receives SECS messages from the CYVADOR engine and handles them on a worker thread. Messages
 * arrive either through the engine's event callback or from a polling thread. Both paths copy each
 * message, its data buffer and its transaction id into unmanaged memory, then push the pointer
 * onto the shared mlist queue under syncObject. msg_proc_thread pops one entry at a time and
 * dispatches it by stream and function to a handler class that sends the reply. It then frees the
 * copies. start_poll starts the worker and the chosen input path; stop_poll sets abort_flag so
 * both loops end at their next check.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;

using CYVADOR;

namespace PrinoRix
{
	/// <summary>
	/// One instance drives reception, but the queue, lock, abort flag and callback are static, so
	/// every instance shares them.
	/// </summary>
	public class poll
	{
		/// <summary>
		/// Selects how messages arrive: 0 uses the engine callback, 1 a polling thread.
		/// </summary>
		private const int MODE_EVT_HANDLER = 0;
		private const int MODE_POLL = 1;

		public 	formMain	fm;				// Owner Form

		private Thread		process_thread;
		private Thread		poll_mode_thread;
		/// <summary>
		/// Holds pointers to POLL_MSG blocks in unmanaged memory. Producers and the worker touch it
		/// only while holding syncObject. It starts with capacity 128 and grows as needed.
		/// </summary>
		public static Queue<IntPtr>		mlist = new Queue<IntPtr>(128);

		/// <summary>
		/// A nonzero value stops both loops; stop_poll sets it to 1 and start_poll sets it back to
		/// 0.
		/// </summary>
		private static int	abort_flag = 0;	// û¿øÊÀ¼®½É¾æÀàÝ

		/// <summary>
		/// Starts at MODE_EVT_HANDLER; start_poll reads it to pick the input path.
		/// </summary>
		private int		msg_get_mode = 0;

		public static object syncObject = new object();
		/// <summary>
		/// Kept in a static field so the delegate handed to EngAPI.ev_handler stays referenced
		/// while the class is loaded.
		/// </summary>
		public static 	class_CALLBACK.DshMsgPollEventHandler	recv_event = new class_CALLBACK.DshMsgPollEventHandler(poll.recv_event_handler);

		// ½Ã´ã½Öë½Â¸»Ø¨¯ý...
		//		
		//			___ pqueue_push("S1F14")
		//		   |
		//			main_proc_recv_thread() --- main_proc_do_proc()
		//				ý¾÷øÝß¸ª
		//				QUEUE
		// AO Thread         ÆÆÁÜï§  
		// 					main_proc_poll_thread()
		//
		public struct POLL_MSG {
			public int	eqid;
			public uint	trid;
			/// <summary>
			/// Points to an unmanaged DSHMSG copy whose buffer is also unmanaged; msg_proc_thread
			/// frees both.
			/// </summary>
			public IntPtr mmsg;
		}


		public poll()
		{
			fm = formMain.fm;
		}


		/// <summary>
		/// Every get_mutex must be matched by rls_mutex on the same thread, because Monitor.Exit
		/// releases only a lock the caller holds.
		/// </summary>
		public static void get_mutex()
		{
			Monitor.Enter(syncObject);
		}
		public static void rls_mutex()
		{
			Monitor.Exit(syncObject);
		}
		
		//
		//	nä
		//
		public void stop_poll()
		{
			// The loops see the flag only at their next check, so a message already dequeued is
			// still handled.
			abort_flag = 1;
		}

		//
		//	óônð
		//
		public void start_poll()
		{
			// Re-read so that log output goes to the form current at start time.
			fm = formMain.fm;
			abort_flag = 0;

			//
			// í¬Í Thread ùªûÀî¨¯ý..
			//
			process_thread = new Thread(new ThreadStart(msg_proc_thread));
			process_thread.Start();
			
			// ç¨Üë½Îø 2ðÀ¸óônðóô
			if(msg_get_mode == MODE_EVT_HANDLER)
				fm.OutLog("***** 受信ﾓｰﾄﾞ : MODE_EVT_HANDLER");
			else
				fm.OutLog("***** 受信ﾓｰﾄﾞ : MODE_POLL");

			// hsms å...
			if(msg_get_mode == MODE_EVT_HANDLER){
				// Registers recv_event_handler with the engine; no polling thread is started in
				// this mode.
				CYVADOR.EngAPI.ev_handler	= recv_event;
			}
			else {
				setup_poll_mode();
			}
		}

		/// <summary>
		/// Starts the polling thread used in MODE_POLL.
		/// </summary>
		private void setup_poll_mode()
		{

			poll_mode_thread = new Thread(new ThreadStart(poll_mode_exec_thread));	// threadï¹è¸
			poll_mode_thread.Start();												// Ø¾æö / Ïáìàö

		}

		//
		//		13msë ò§öþà½Ç
		//
		private void poll_mode_exec_thread()
		{
			IntPtr		data;
			int			rc;
			CYVADOR.DSHMSG	mmsg		= new CYVADOR.DSHMSG();
			int			poll_count	= 0;
			uint		trid;

			// Runs until stop_poll; each pass asks the engine for one primary message.
			while(abort_flag == 0) {
				rc = CYVADOR.EngAPI.poll_primary_message(ref poll_count, ref mmsg);
				// Any result other than 1 counts as no message, and the thread waits 10 ms before
				// asking again.
				if(rc != 1) {
					Thread.Sleep(10);
					continue;;
				}

				// The poll counter serves as the transaction id later used for the reply.
				trid	= (uint) poll_count;
				req_recv_msg_processing(trid,ref mmsg);

				// í½Üï½Îð¤softË¿ý£û buffer
				if(mmsg.buffer != IntPtr.Zero) {
					// The queued entry owns its own copy of the data, so the engine's buffer can
					// be freed right away.
					Marshal.FreeCoTaskMem(mmsg.buffer);
					mmsg.buffer	= IntPtr.Zero;
				}
			}
		}

		// Êf¼¾ë½¿öþÆÆÁÜð¸×ä.
		public static void recv_event_handler(uint trid,
											ref CYVADOR.DSHMSG mmsg)
		{
			// Only queues a copy and leaves handling to msg_proc_thread.
			req_recv_msg_processing(trid,ref mmsg);
		}
		
		// -------------- recv_msg create ---------------
		//   ùòÃ¼à-	ÅøÄË ön¯ýÊÀ¼®ý stream, function
		//	        trid (transaction ID), stream, function ýòÚ¾¤
		//
		private static void req_recv_msg_processing(uint trid, ref CYVADOR.DSHMSG mmsg)
		{
			POLL_MSG	p_msg	= new POLL_MSG();
			// Each message takes three unmanaged blocks: this POLL_MSG, the DSHMSG copy and its
			// data buffer. msg_proc_thread frees all three.
			IntPtr		pvoid	= Marshal.AllocCoTaskMem(Marshal.SizeOf(p_msg));
			IntPtr		pmmsg	= Marshal.AllocCoTaskMem(Marshal.SizeOf(mmsg));
			// This is a struct copy, so temsmsg gets its own buffer pointer below without changing
			// the caller's mmsg.
			CYVADOR.DSHMSG	temsmsg	= mmsg;

			if(mmsg.length > 0){
				// One extra byte is allocated past the copied data; for example, length 20
				// allocates 21 bytes and copies 20.
				temsmsg.buffer	= Marshal.AllocCoTaskMem(mmsg.length + 1);
				WinAPI.CopyMemory(temsmsg.buffer, mmsg.buffer, (uint) mmsg.length);
			} else {
				// Empty messages carry a null buffer, which msg_proc_thread checks before freeing.
				temsmsg.buffer	= IntPtr.Zero;
			}

			// å¯øDèð¹÷£Æö½¿voidàâ¥ô POLL_MSG ñûé÷þá¾æ¤.
			p_msg.trid		= trid;							// ü¤¾¤ê¨¦èð¸Äöý transaction id
			// fDeleteOld is false because the target memory was just allocated and holds no
			// earlier structure to release.
			Marshal.StructureToPtr(temsmsg, pmmsg, false);		// handler ýÊÀ¼® â¹÷£
			p_msg.mmsg		= pmmsg;
			Marshal.StructureToPtr(p_msg, pvoid, false);

			// ÑøïÎ lock ûçÄÂ§öªù queue ×ùï§;

			get_mutex();
			// Only the pointer is queued; the lock keeps this Enqueue from overlapping the
			// worker's Count and Dequeue.
			mlist.Enqueue(pvoid);
			rls_mutex();
		}
		// --------------- recv_msg create ---------------



		//
		//		msg_proc_thread ó¯ö¸.
		//
		private void msg_proc_thread()
		{
			POLL_MSG	p_msg;
			CYVADOR.DSHMSG	mmsg;
			int			count;

			// Count and Dequeue each take the lock separately. Within this class only this loop
			// dequeues, so a nonzero count seen first still holds at Dequeue.
			while(abort_flag == 0) {
				get_mutex();
				IntPtr	pvoid = IntPtr.Zero;
				count = mlist.Count;
				rls_mutex();
				
				// Êéë¯ÜÉÆÆÁÜ³ÀøÊ«
				if(count == 0) {
					Thread.Sleep(10);
					continue;
				}

				get_mutex();
				pvoid 	= mlist.Dequeue();
				rls_mutex();
				// Unpacks the entry into managed structs; the pointers inside still refer to the
				// unmanaged blocks.
				p_msg	= (POLL_MSG) Marshal.PtrToStructure(pvoid, typeof(POLL_MSG));
				mmsg	= (CYVADOR.DSHMSG) Marshal.PtrToStructure(p_msg.mmsg, typeof(CYVADOR.DSHMSG));

				do_proc_msg(p_msg.trid, ref mmsg);

				// Freed only after the handler returns, since handlers read mmsg.buffer; a
				// zero-length message has no buffer to free.
				if(mmsg.buffer != IntPtr.Zero) Marshal.FreeCoTaskMem(mmsg.buffer);
				Marshal.FreeCoTaskMem(p_msg.mmsg);
				Marshal.FreeCoTaskMem(pvoid);
			}

		}

		private void do_proc_msg(uint trid, ref CYVADOR.DSHMSG mmsg)
		{
			// Dispatches on stream, then on function. A pair not listed falls through, and no
			// reply is sent from here.
			int sumsg		= mmsg.stream;
			int fumsg		= mmsg.function;

			// For stream 1, function 3 and trid 5, the line reads "-----> S1F3 trid = 5----".
			DshLog.log("-----> S" + sumsg + "F" + fumsg + " trid = " + trid + "----\n");

			switch(sumsg)
			{
				case 1:
					switch(fumsg)
					{
						case (int) COMM_FUNC.S1F3 :
							S1F4_send(trid, ref mmsg);
							break;	

						case (int) COMM_FUNC.S1F15 :
							s1f15_proc.s1f15(trid, ref mmsg);
							break;	

						case (int) COMM_FUNC.S1F17 :
							s1f17_proc.s1f17(trid, ref mmsg);
							break;	

						case (int) COMM_FUNC.S1F65 :
							s1f66_send(trid, ref mmsg);
							break;

						// Cases holding only a break accept the message and send nothing back.
						case (int) COMM_FUNC.S1F16 :
							break;
					}

					break;

				case 2:
					switch(fumsg)
					{
						case (int) COMM_FUNC.S2F17 :
							s2f17_proc.s2f17(trid, ref mmsg);
							break;	

						case (int) COMM_FUNC.S2F23 :
							s2f23_proc.s2f23(trid, ref mmsg);
							break;	

						case (int) COMM_FUNC.S2F41 :
							s2f41_proc.s2f41(trid, ref mmsg);
							break;	

						case (int) COMM_FUNC.S2F43 :
							s2f43_proc.s2f43(trid, ref mmsg);
							break;	

						case (int) COMM_FUNC.S2F45 :
							s2f45_proc.s2f45(trid, ref mmsg);
							break;	

						case (int) COMM_FUNC.S2F49 :
							s2f49_proc.s2f49(trid, ref mmsg);
							break;	

					}

					break;

				case 3:
					switch(fumsg)
					{
						case (int) COMM_FUNC.S3F17 :
							s3f17_proc.s3f17(trid, ref mmsg);
							break;	

						case (int) COMM_FUNC.S3F23 :
							s3f23_proc.s3f23(trid, ref mmsg);
							break;	

						case (int) COMM_FUNC.S3F25 :
							s3f25_proc.s3f25(trid, ref mmsg);
							break;	

						case (int) COMM_FUNC.S3F27 :
							s3f27_proc.s3f27(trid, ref mmsg);
							break;	

						case (int) COMM_FUNC.S3F35 :
							s3f35_proc.s3f35(trid, ref mmsg);
							break;	

						case (int) COMM_FUNC.S3F24 :
							break;	

						case (int) COMM_FUNC.S3F26 :
							break;	
					}

					break;

				case 5:
					switch(fumsg)
					{
						case (int)COMM_FUNC.S5F1:
							s5f1_proc.s5f1(trid, ref mmsg);
							break;

						// S5F2Àì» - ÊÀ¼®í½Ü¡Øé.
					}
					break;

				case 6:
					switch(fumsg)
					{
						case (int)COMM_FUNC.S6F1:
							s6f1_proc.s6f1(trid, ref mmsg);
							break;

						// S6F2Àì» - úÁõÉÀæðÄ
						case (int)COMM_FUNC.S6F11:
							s6f11_proc.s6f11(trid, ref mmsg);
							break;

						// S6F12Àì» - úÁõÉÀæðÄ
						case (int)COMM_FUNC.S6F13:
							// S6F13 is also handled by s6f11_proc, through its s6f13 method.
							s6f11_proc.s6f13(trid, ref mmsg);
							break;
					}
					break;

				case 7:
					switch(fumsg)
					{
						case (int)COMM_FUNC.S7F1:
							s7f1_proc.s7f1(trid, ref mmsg);
							break;

						case (int)COMM_FUNC.S7F2:
							break;

						case (int)COMM_FUNC.S7F3:
							s7f3_proc.s7f3(trid, ref mmsg);
							break;

						case (int)COMM_FUNC.S7F4:
							break;

						// ÍüËô service ÉÆàì.
						case (int) COMM_FUNC.S7F5 :
							s7f5_proc.s7f5(trid, ref mmsg);
							break;

						case (int)COMM_FUNC.S7F23:
							s7f23_proc.s7f23(trid, ref mmsg);
							break;

						case (int)COMM_FUNC.S7F24:
							break;

						case (int)COMM_FUNC.S7F25:
							s7f25_proc.s7f25(trid, ref mmsg);
							break;

						case (int)COMM_FUNC.S7F26:
							break;

						case (int)COMM_FUNC.S7F27:
							s7f27_proc.s7f27(trid, ref mmsg);
							break;

						case (int)COMM_FUNC.S7F29:
							s7f29_proc.s7f29(trid, ref mmsg);
							break;
					}
					break;

				case 10:
					switch(fumsg)
					{

						case (int) COMM_FUNC.S10F1:
							s10f1_proc.s10f1(trid, ref mmsg);
							break;

						case (int) COMM_FUNC.S10F3:
							s10f3_proc.s10f3(trid, ref mmsg);
							break;

						case (int) COMM_FUNC.S10F5:
							s10f5_proc.s10f5(trid, ref mmsg);
							break;

					}
					break;

				case 14:
					switch(fumsg)
					{
						case (int) COMM_FUNC.S14F9:
							s14f9_proc.s14f9(trid, ref mmsg);
							break;

						case (int) COMM_FUNC.S14F10:
							break;			// EQã¿û® ÍüËôòÃðì.

						case (int) COMM_FUNC.S14F11:
							s14f11_proc.s14f11(trid, ref mmsg);
							break;

						case (int) COMM_FUNC.S14F19:
							s14f19_proc.s14f19(trid, ref mmsg);
							break;

						case (int) COMM_FUNC.S14F21:
							// S14F21 is handled by s14f19_proc, through its s14f21 method.
							s14f19_proc.s14f21(trid, ref mmsg);
							break;

					}
					break;
				case 15:
					switch(fumsg)
					{
						case (int) COMM_FUNC.S15F3:
							s15f3_proc.s15f3(trid, ref mmsg);
							break;

						case (int) COMM_FUNC.S15F4:
							break;			// EQã¿û® ÍüËôòÃðì.

						case (int) COMM_FUNC.S15F5:
							s15f5_proc.s15f5(trid, ref mmsg);
							break;

						case (int) COMM_FUNC.S15F13:
							s15f13_proc.s15f13(trid, ref mmsg);
							break;

						case (int) COMM_FUNC.S15F17:
							s15f17_proc.s15f17(trid, ref mmsg);
							break;

					}
					break;

				case 16:
					switch(fumsg)
					{
						case (int) COMM_FUNC.S16F5:
							s16f5_proc.s16f5(trid, ref mmsg);
							break;

						case (int) COMM_FUNC.S16F11:
							s16f11_proc.s16f11(trid, ref mmsg);
							break;

						case (int) COMM_FUNC.S16F15:
							s16f15_proc.s16f15(trid, ref mmsg);
							break;

						case (int) COMM_FUNC.S16F16:
							break;			// EQã¿û® ÍüËôòÃðì.

						case (int) COMM_FUNC.S16F17:
							s16f17_proc.s16f17(trid, ref mmsg);
							break;

						case (int) COMM_FUNC.S16F27:
							s16f27_proc.s16f27(trid, ref mmsg);
							break;

					}
					break;

			}
		}

		//
		//		S1F3/S1F4 Ánò§Ûìá¯		(äö¡· ÝËãÂ ê£ù¾ç´ Êã¤¾¨º...)
		//
		 public void S1F4_send(uint trid, ref CYVADOR.DSHMSG smsg)			// S1F3 -> S1F4  (HOST)
		{
			// test 2íÇ
			// S1F4 send
			CYVADOR.DSHMSG  omsg = new CYVADOR.DSHMSG();

			CYVADOR.HSMS_LIB.setup_DSHMSG(ref omsg, 1, 4, 0, 10000);
			
			int rc = CYVADOR.HSMS.D_InitItemGet(ref smsg);	// S1F1 mmsg (Data inquire)
			
			// An rc of 0 from D_GetITEM_L selects 100 reply items, and any other result selects
			// 10. Each item is the index as ASCII padded to 10 characters, so 7 becomes "7"
			// followed by nine spaces.
			rc = CYVADOR.HSMS.D_GetITEM_L(ref smsg);
			if(rc == 0) {
				for(int i = 0; i < 100; i++) {
					string s = i.ToString().PadRight(10);
					CYVADOR.HSMS.D_PutItem(ref omsg, (int)CYVADOR.H_T_DATA.ASCII, s, 10);
				}
			} else {
				for(int i = 0; i < 10; i++) {
					string s = i.ToString().PadRight(10);
					CYVADOR.HSMS.D_PutItem(ref omsg, (int)CYVADOR.H_T_DATA.ASCII, s, 10);
				}
			}
			// The reply is matched to the request through trid.
			CYVADOR.EngAPI.SendResponse(ref omsg, trid);

		}

		//
		//		S1F65/S1F66 Ánò§Ûìá¯		(äö¡· ÝËãÂ ê£ù¾ç´ Êã¤¾¨º...)
		//
		static public void s1f66_send(uint trid, ref CYVADOR.DSHMSG smsg)			// S1F65 -> S1F66  (HOST)
		{
			//
			// L,3
			//		<ACKC8>
			//		<MID>
			//		<MDLN>
			//
			byte[] ack8	= {0x17};
			
			// S1F66 send
			CYVADOR.DSHMSG  omsg = new CYVADOR.DSHMSG();

			CYVADOR.HSMS_LIB.setup_DSHMSG(ref omsg, 1, 66, 0, 32);
			
			// Builds a three-item list: a two-character ASCII item, one binary byte from ack8, and
			// another two-character ASCII item.
			CYVADOR.HSMS.D_PutItem(ref omsg, (int) CYVADOR.H_T_DATA.L, IntPtr.Zero, 3);
			CYVADOR.HSMS.D_PutItem(ref omsg, (int)CYVADOR.H_T_DATA.ASCII, "0D", 2);			// MID
			CYVADOR.HSMS.D_PutItem(ref omsg, (int)CYVADOR.H_T_DATA.BIN, ref ack8[0], 1);	// ACKC7
			CYVADOR.HSMS.D_PutItem (ref omsg, (int)CYVADOR.H_T_DATA.ASCII, "U1", 2);		// MID
			
			CYVADOR.EngAPI.SendResponse(ref omsg, trid);

		}

		//
		//		ô¨½Üë³ ÍüËôî§÷£û Message LOG ê¡ïªòÃßÃ Êï¾æÐ¹.
		//
		private void OutLog(String str)
		{
			// Appends a newline and writes to the shared form's log.
			formMain.fm.OutLog(str + "\n");
		}


	}
}
