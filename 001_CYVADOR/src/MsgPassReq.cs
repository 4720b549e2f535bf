/*
 * Delivers received DSHMSG messages to a registered handler on a background thread. pass_recv_msg
 * marshals a copy of each message into DSH_Malloc memory and enqueues it with its trid.
 * PollPassThread dequeues entries every 2 ms and calls ev_handler. All state is static, and one
 * Monitor lock guards the queue. On stop, the thread releases the trids of entries still queued,
 * clears the handler and sets active_flag back to 0.
 */
using System;
using System.Threading;
using System.Runtime.InteropServices;
using HANDLE = System.IntPtr;
using System.Collections.Generic;

namespace CYVADOR
{
    public class MsgPassReq
	{
		private const int MAX_RcvPriQueue = 1024;
		private const int SleepTime = 2;

		//	----------------------------------------------
		//     define queue structure
		//	----------------------------------------------
		public struct TMSG_QUEUE_INFO
		{
			public UInt32				trid;
			public IntPtr		smsg_ptr;
			public IntPtr		prmsg_ptr;        //     pass message pointer
			public CallbackDefault  callback;
		}

		//	queue definition
		private static Queue<MsgPassReq.TMSG_QUEUE_INFO> pass_app_list = new Queue<MsgPassReq.TMSG_QUEUE_INFO>(MAX_RcvPriQueue); 

		private static Thread thread_pass;

		private static Object syncObject = new Object();

		/// <summary>
		/// Set to 1 by stop_recv_req_thread and put back to 0 by the thread itself as it exits.
		/// </summary>
		private static int stop_req_flag = 0;
		private static int active_flag = 0;

		public static class_CALLBACK.DshMsgPollEventHandler ev_handler;

		private static void get_mutex()
		{
			Monitor.Enter(syncObject);
		}
		public static void rls_mutex()
		{
			Monitor.Exit(syncObject);

		}
	
		public static int any_pass_app_list_queue()
		{
			get_mutex();
			int count = pass_app_list.Count;
			rls_mutex();
			return (count);
		}
		//	queue receive function definition
		public delegate int CallbackDefault(int end_status, UInt32 upara);

		//	push/pop application queue
		public static void pass_recv_msg(ref DSHMSG smsg, UInt32 trid)
		{
			TMSG_QUEUE_INFO msg_info;

			msg_info = new TMSG_QUEUE_INFO();

			DSHMSG smsg_copy = new DSHMSG();
			HSMS_LIB.copy_DSHMSG(ref smsg_copy, smsg);

			// Allocated under tag 1500 for leak tracking; the poll thread frees this block after
			// the handler returns.
			IntPtr ptr_DSHMSG = DSH_Malloc.AllocMem(Marshal.SizeOf(smsg), 1500);
			Marshal.StructureToPtr(smsg_copy, ptr_DSHMSG, false);
			msg_info.smsg_ptr = ptr_DSHMSG;
			msg_info.trid = trid;
			get_mutex();
			pass_app_list.Enqueue(msg_info);
			rls_mutex();
		}

		public static void start_recv_req_thread()
		{
			thread_pass = new Thread(PollPassThread);
			// Cleared before Start so that a flag left at 1 by an earlier stop cannot end the new
			// thread at once.
			stop_req_flag = 0;
			thread_pass.Start();
		}

		public static void stop_recv_req_thread()
		{
			stop_req_flag = 1;
			// The short sleep does not wait for the thread to end; poll get_active_flag to know
			// when it has finished.
			Thread.Sleep(10);
		}

		public static int get_active_flag()
		{
			return active_flag;
		}

		public static void set_ev_handler(class_CALLBACK.DshMsgPollEventHandler handler)
		{
			ev_handler = handler;
		}

		private static void PollPassThread()
		{
			TMSG_QUEUE_INFO msg_info;
			IntPtr dshmsg = IntPtr.Zero;

			active_flag = 1;

			EngAPI.OutLog(" <thread>  PollPassThread() start");

			while (stop_req_flag == 0)
			{
				while (stop_req_flag == 0)
				{
					if (ev_handler == null) 
						break;

					// The lock covers only the dequeue, so producers are not blocked while the
					// handler runs.
					get_mutex();
					if (pass_app_list.Count == 0)
					{
						rls_mutex();
						break;
					}
					msg_info = new TMSG_QUEUE_INFO();
					msg_info = pass_app_list.Dequeue();
					rls_mutex();

					DSHMSG smsg;
					smsg = new DSHMSG();
					if (msg_info.smsg_ptr == IntPtr.Zero)
					{
						EngAPI.OutLog("!!! PollPassThread() -1- msg_info.smsg = null detect, ignore this one");
					}
					else
					{
						smsg = (DSHMSG)Marshal.PtrToStructure(msg_info.smsg_ptr, typeof(DSHMSG));
						dshmsg = HSMS.dsh_to_ptr(ref smsg);
						if (dshmsg == IntPtr.Zero)
						{
							EngAPI.OutLog("!!! PollPassThread() -2- smsg_ptr = null detect, ignore this one");
						}
						else
						{
							// After the handler returns, both the unmanaged copy and the message
							// data are freed, so the handler must not keep anything that refers
							// into smsg.
							ev_handler(msg_info.trid, ref smsg);

							DSH_Malloc.FreeMemory(msg_info.smsg_ptr);
							HSMS_LIB.free_DSHMSG(ref smsg);
						}
					}
				}

				Thread.Sleep(SleepTime);
			}

			get_mutex();
			while (pass_app_list.Count > 0)
			{
				msg_info = new TMSG_QUEUE_INFO();
				msg_info = pass_app_list.Dequeue();

				HSMS.D_FreeTrid((int)msg_info.trid);
				DSHMSG smsg;
				smsg = new DSHMSG();
				smsg = (DSHMSG)Marshal.PtrToStructure(msg_info.smsg_ptr, typeof(DSHMSG));
				free_TMSG_QUEUE_INFO(msg_info);
			}
			rls_mutex();

			// Cleared, so a restart needs set_ev_handler again; while the handler is null, queued
			// messages simply wait.
			ev_handler = null;

			stop_req_flag = 0;
			EngAPI.OutLog(" <thread>  PollPassThread() end");
			active_flag = 0;
		}

		///////////////////////////////////////
		//	Queue Functions
		///////////////////////////////////////
		//	check queue list
		public static int CheckMsgPassQueueList()
		{
			get_mutex();
			int rdata = 0;
			if (pass_app_list.Count > 0)
			{
				rdata = 1;
			}
			rls_mutex();
			return rdata;
		}

		/// <summary>
		/// Lets a caller pop an entry directly, in competition with the poll thread. It returns 0
		/// on an empty queue, otherwise 1 with msg_info filled, and the caller then owns that
		/// entry's memory.
		/// </summary>
		public static int GetSecsPassMsgReq(ref TMSG_QUEUE_INFO msg_info)
		{
			get_mutex();
			if (pass_app_list.Count == 0)
			{
				rls_mutex();
				return 0;
			}

			msg_info = pass_app_list.Dequeue();
			rls_mutex();
			return 1;
		}

		public static void free_TMSG_QUEUE_INFO(TMSG_QUEUE_INFO msg_info)
		{
			DSHMSG smsg;

			smsg = new DSHMSG();
			smsg = (DSHMSG)Marshal.PtrToStructure(msg_info.smsg_ptr, typeof(DSHMSG));

			HSMS_LIB.free_DSHMSG(ref smsg);
		}
	}
}
