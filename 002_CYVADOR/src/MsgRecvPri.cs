/*
 * Turns incoming request messages into slots of the shared EngAPI.M_TMGR_S table and routes them,
 * and sends replies back, each on its own polling thread. recv_req takes a free slot, maps the
 * transaction id to it, stores a copy of the message and queues the slot index. PollRecvThread
 * takes one index per pass and either hands the message to class_MsgPassPri or queues the slot for
 * MsgRecvProc. send_rsp finds the slot again by transaction id, attaches the reply and a callback,
 * and queues it for PollSendRspThread, which sends the reply, reports the result and frees the
 * slot.
 */
using PRILAVEL;					//class_PRILAVEL_Log
using CYVADOR;				//COMM_CONST, TMSG_QUEUE_INFO

namespace CYVADOR
{
	public class MsgRecvPri
	{		
		/// <summary>
		/// Holds slot indexes into EngAPI.M_TMGR_S, not messages; put_req_queue and get_req_queue
		/// use it under its SyncRoot lock.
		/// </summary>
		public static System.Collections.Queue recv_req_queue                  =  new System.Collections.Queue(128);
		public static System.Collections.Queue pass_req_queue                  =  new System.Collections.Queue(128);
		/// <summary>
		/// Set to 1 by stop_recv_req_thread; PollRecvThread puts it back to 0 on exit, so the
		/// thread can be started again.
		/// </summary>
		private static int stop_req_flag = 0;
		private static int active_flag   = 0;
		private static System.Threading.Thread thread_req;

		public static void put_req_queue(int mgrx)
		{
			lock(recv_req_queue.SyncRoot)
			{
				recv_req_queue.Enqueue(mgrx);
			}
		}

		/// <summary>
		/// -1 means empty; it cannot clash with a slot because TMGR_SEND hands out only 0 to 127.
		/// </summary>
		public static int get_req_queue()
		{
			lock(recv_req_queue.SyncRoot)
			{
				if( !(recv_req_queue.Count > 0) ) return -1;
				return (int)recv_req_queue.Dequeue();
			}
		}

		public static int any_recv_req_queue()
		{
			return recv_req_queue.Count;
		}

		/// <summary>
		/// Receive Message Request을 Pass로 등록
		/// </summary>
		/// <param name="info"></param>
		public static void put_pass_queue(TMSG_QUEUE_INFO info)
		{
			pass_req_queue.Enqueue(info);
		}

		/// <summary>
		/// Returns -1 and leaves info unchanged when empty, 0 after a dequeue.
		/// </summary>
		public static int get_pass_queue(ref TMSG_QUEUE_INFO info)
		{
			if( !(pass_req_queue.Count > 0) ) return -1;
			info = (TMSG_QUEUE_INFO)pass_req_queue.Dequeue();
			return 0;
		}

		public static int any_pass_req_queue()
		{
			return pass_req_queue.Count;
		}

		/// <summary>
		/// With no free slot it returns -1 before any trid mapping is made. The slot comes back
		/// marked in use (-2), which put_mgr_tab requires.
		/// </summary>
		public static int recv_req(ref DSHMSG smsg, int trid)
		{
			int mgrx;
			TMSG_MGR_INFO info = new TMSG_MGR_INFO();
			mgrx = EngAPI.M_TMGR_S.get_free_tab_index();
			if(mgrx == -1) return -1;

			EngAPI.M_TMGR_S.put_mgrx_by_trid(trid, mgrx);

			HSMS_LIB.copy_DSHMSG(ref info.smsg, smsg);
			info.trid                 = trid;
			info.attr				  = COMM_CONST.ATR_PASS_REQ;
			EngAPI.M_TMGR_S.put_mgr_tab(mgrx, info);

			put_req_queue(mgrx);
			return 0;
		}

		////////////////////////////////////////////////////
		public static void start_recv_req_thread()
		{
			thread_req = new System.Threading.Thread(new 
				System.Threading.ThreadStart(PollRecvThread));
			thread_req.Start();
		}

		/// <summary>
		/// Only raises the flag and waits 10 ms; it does not wait for the thread to end, so callers
		/// can poll get_active_flag until it reads 0.
		/// </summary>
		public static void stop_recv_req_thread()
		{
			stop_req_flag = 1;
			System.Threading.Thread.Sleep(10);
		}

		public static int get_active_flag()
		{
			return active_flag;
		}

		private static void PollRecvThread()
		{
			int  mgrx;
			bool is_pass;
			DSHMSG smsg_;

			active_flag = 1;
			EngAPI.OutLog(" <thread>  PollRecvThread() start");

			// The inner loop always ends on a break, so each pass handles at most one slot before
			// sleeping at least 5 ms.
			while(stop_req_flag == 0)
			{
				while( true )
				{
					mgrx = MsgRecvPri.get_req_queue();
					if(mgrx == -1) break;

					TMSG_MGR_INFO mgr_info;
					mgr_info = EngAPI.M_TMGR_S.get_mgr_tab(mgrx);
					// get_mgr_tab gives null only for an index outside 0 to 127.
					if( mgr_info == null) break;

					smsg_    = mgr_info.smsg;
					is_pass  = class_TPRI_PASS.check_pass_msgid(smsg_.stream,smsg_.function);

					// Neither branch frees the slot here.
					if(is_pass)  //area_type == AREA_PASS_REQ
					{
						class_MsgPassPri.pass_recv_msg(ref smsg_,(uint)mgr_info.trid);
					}
					else  //area_type == AREA_PROC_REQ
					{
						MsgRecvProc.put_proc_queue(mgrx);
					}
					break;
				}	// internal que is empty
				System.Threading.Thread.Sleep(5);				
			}	// stop loop
			
			stop_req_flag = 0; 
			EngAPI.OutLog(" <thread>  PollRecvThread() end"); 
			active_flag = 0;
		}

		public static int EngCheckMsgQueueList()
		{
			if(pass_req_queue.Count > 0 ) return 1;
			else return 0;
		}

		/// <summary>
		/// Maps get_pass_queue to 1 when msg_info was filled and 0 when the queue was empty.
		/// </summary>
		public static int EngGetSecsMsgReq(ref TMSG_QUEUE_INFO msg_info)
		{
			int ret = get_pass_queue(ref msg_info);
			if(ret < 0) return 0;
			else						return 1;
		}

		////////////////////////////////////////////////////
		public static System.Collections.Queue send_rsp_queue                  =  new System.Collections.Queue(128);
		
		public static void put_rsp_queue(int mgrx)
		{
			lock(send_rsp_queue.SyncRoot)
			{
				send_rsp_queue.Enqueue(mgrx);
			}
		}

		public static int get_rsp_queue()
		{
			lock(send_rsp_queue.SyncRoot)
			{
				if( !(send_rsp_queue.Count > 0) ) return -1;
				return (int)send_rsp_queue.Dequeue();
			}
		}

		public static int any_send_rsp_queue()
		{
			return send_rsp_queue.Count;
		}

		/// <summary>
		/// get_mgrx_by_trid deletes the mapping it finds, so a second reply for the same trid takes
		/// the -1 path. There the trid is released and the callback runs at once, on the caller's
		/// thread, with result -1.
		/// </summary>
		public static int send_rsp(ref DSHMSG smsg, int trid, class_CALLBACK.callback_rsp_end callback)
		{
			int mgrx;
			mgrx = EngAPI.M_TMGR_S.get_mgrx_by_trid(trid);
			if(mgrx < 0) 
			{
				HSMS.D_FreeTrid(trid);
				callback(ref smsg, trid, -1);
				return -1;
			}

			TMSG_MGR_INFO info = EngAPI.M_TMGR_S.get_mgr_tab(mgrx);
			// The reply goes in rmsg; smsg still holds the original request.
			info.rmsg = smsg;
			info.state	= COMM_CONST.DA_STS_SENT;
			info.callback_rsp_end = callback;

			put_rsp_queue(mgrx);

			return 0;
		}

		private static int stop_flag = 0;
		private static int active_flag2 = 0;		
		private static System.Threading.Thread thread; 

		public static void start_send_rsp_thread()
		{
			thread = new System.Threading.Thread(new 
				System.Threading.ThreadStart(PollSendRspThread));
			thread.Start();
		}

		public static void stop_send_rsp_thread()
		{
			stop_flag = 1;
			System.Threading.Thread.Sleep(10);
		}

		public static int get_active_flag2()
		{
			return active_flag2;
		}
		
		/// <summary>
		/// For each slot the order is send, then callback with the send result, then free_tab, so
		/// the callback can still read the slot's data.
		/// </summary>
		private static void PollSendRspThread()
		{
			int      retc, mgrx;

			active_flag2 = 1;
			EngAPI.OutLog(" <thread>  PollSendRspThread() start");

			while(stop_flag == 0)
			{
				while( true )
				{
					mgrx = get_rsp_queue();
					if(mgrx == -1) break;
					TMSG_MGR_INFO info = EngAPI.M_TMGR_S.get_mgr_tab(mgrx);
					if( info == null) break;

					retc = HSMS.D_SendResponse(ref info.rmsg, info.trid);
					info.callback_rsp_end(ref info.rmsg, info.trid, retc);
					
					EngAPI.M_TMGR_S.free_tab(mgrx);
					break;
				}	// internal que is empty
				System.Threading.Thread.Sleep(5);				
			}	// stop loop
		
			// Replies still queued at stop are not sent and their callbacks never run; only their
			// trid and slot are released.
			while ((mgrx = get_rsp_queue()) != -1)
			{
				TMSG_MGR_INFO info = EngAPI.M_TMGR_S.get_mgr_tab(mgrx);
				HSMS.D_FreeTrid(info.trid);
				EngAPI.M_TMGR_S.free_tab(mgrx);
			}

			stop_flag = 0; 
			EngAPI.OutLog(" <thread>  PollSendRspThread() end");
			active_flag2 = 0;
	}
	};
}
