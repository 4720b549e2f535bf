/*
 * Enables GEM communication on a background thread and disables it, reporting through callbacks.
 * Enable or class_EnableCommunication records which callback kind to use and its parameter, sets
 * enable_busy and starts EnableThread, which loops until GEM_comm_state becomes communicating or a
 * stop is requested. Depending on config.s1f13_send the thread sends S1F13 and polls rsp_flag,
 * which callback_enable sets when the reply is handled, sets the state directly, or just waits.
 * Disable and DisableCommunication cancel a running enable, set the disabled state and call back
 * on the caller's thread. The threads coordinate only through static int flags.
 */
using System;
using System.Threading;

namespace CYVADOR
{
	public class class_EnableComm
	{
		/// <summary>
		/// 0 selects callback_x, 1 selects dshcallback_x when EnableThread reports.
		/// </summary>
		private static int callback_style_x = 0;
		/// <summary>
		/// 1 from the start call until EnableThread finishes; the thread clears it just before
		/// invoking the callback.
		/// </summary>
		private static int enable_busy = 0;
		private static int rsp_flag = 0;
		private static int stop_flag = 0;
		private static int active_flag = 0;
		public static class_CALLBACK.CallbackDefault callback_x;
		public static class_CALLBACK.callback_enable dshcallback_x;
		public static uint upara_x;
		private static class_CALLBACK.callback_send_rsp cback_S1F14;
		private static Thread thread_enable;
		private static int callback_style_y = 0;
		private static int disable_stop_flag = 0;
		private static int active_flag2 = 0;
		private static Thread thread_disable;
		public static class_CALLBACK.CallbackDefault callback_y;
		public static class_CALLBACK.callback_disable dshcallback_y;
		public static uint upara_y;

		static class_EnableComm()
		{
			class_CALLBACK.callback_send_rsp cback_S1F = new class_CALLBACK.callback_send_rsp(callback_enable);
			cback_S1F14 = cback_S1F;
		}

		/// <summary>
		/// Returns -1 while an enable run is busy, 1 if already communicating, or 0 after starting
		/// the thread.
		/// </summary>
		public static int Enable(class_CALLBACK.CallbackDefault callback, uint upara)
		{
			if (enable_busy != 0)
			{
				return -1;
			}
			int comm_state = EngAPI.GEM_comm_state;
			if (comm_state == class_const.ST_COMMUNICATING)
			{
				return 1;
			}
			callback_style_x = 0;
			callback_x = callback;
			upara_x = upara;
			enable_busy = 1;
			start_enable_thread();
			return 0;
		}

		public static int class_EnableCommunication(class_CALLBACK.callback_enable callback, uint upara)
		{
			int comm_state = EngAPI.GEM_comm_state;
			if (comm_state == class_const.ST_COMMUNICATING)
			{
				return 1;
			}
			callback_style_x = 1;
			dshcallback_x = callback;
			upara_x = upara;
			enable_busy = 1;
			start_enable_thread();
			return 0;
		}

		public static int get_enable_busy_flag()
		{
			return enable_busy;
		}

		public static void start_enable_thread()
		{
			stop_flag = 0;
			thread_enable = new Thread(new ThreadStart(EnableThread));
			thread_enable.Start();
		}

		public static void stop_enable_thread()
		{
			if (enable_busy != 0)
			{
				stop_flag = 1;
			}
		}

		public static int get_active_flag()
		{
			return active_flag;
		}

		private static void EnableThread()
		{
			int end_status = 0;
			EngAPI.OutLog(" <thread>  GEM communication thread start");
			while (stop_flag == 0 && enable_busy == 1)
			{
				int comm_state = EngAPI.GEM_comm_state;
				if (comm_state == class_const.ST_COMMUNICATING)
				{
					break;
				}
				// Nothing is sent while HSMS_state is nonzero; the loop rechecks every 50 ms.
				if ((comm_state = EngAPI.HSMS_state) != 0)
				{
					Thread.Sleep(50);
				}
				else if (EngAPI.config.s1f13_send == 2)
				{
					DSHMSG smsg = default(DSHMSG);
					class_S1F13.EncodeS1F13(ref smsg);
					// Reset before sending so a flag left from an earlier reply cannot end this
					// wait.
					rsp_flag = 0;
					MsgSendReq.send_req_ctrl(ref smsg, IntPtr.Zero, 9, cback_S1F14, new IntPtr(4660));
					HSMS_LIB.free_DSHMSG(ref smsg);
					// Waits up to 4510 polls of at least 10 ms, about 45 s; if the state is still
					// not communicating afterwards, the outer loop sends S1F13 again.
					for (int i = 0; i < 4510; i++)
					{
						if (rsp_flag == 1)
						{
							end_status = 0;
							break;
						}
						if (stop_flag != 0)
						{
							end_status = -1;
							break;
						}
						Thread.Sleep(10);
					}
				}
				else
				{
					// Mode 3 marks the engine communicating without any exchange; other modes just
					// wait for the state or a stop.
					if (EngAPI.config.s1f13_send == 3)
					{
						EngAPI.set_engine_comm_state(class_const.ST_COMMUNICATING);
						end_status = 0;
						break;
					}
					if (stop_flag != 0)
					{
						end_status = -1;
						break;
					}
					Thread.Sleep(10);
				}
			}
			// Only a run that reached the communicating state reports success (a stop does not).
			if (EngAPI.GEM_comm_state != class_const.ST_COMMUNICATING) end_status = -1;
			enable_busy = 0;
			stop_flag = 0;
			if (callback_style_x == 0)
			{
				if (callback_x != null)
				{
					callback_x(end_status, upara_x);
				}
			}
			else if (dshcallback_x != null)
			{
				dshcallback_x(end_status, upara_x);
			}
			EngAPI.OutLog(" <thread>  GEM communication thread end");
		}

		private static int callback_enable(ref DSHMSG smsg, int end_status, IntPtr upara)
		{
			int rc = 0;
			int commack = 0;
			if (end_status == 0)
			{
				EngAPI.setup_mdln_softrev_S1F14(ref smsg);
				HSMS.D_InitItemGet(ref smsg);
				// Expects a list of 2 and reads its first binary item into commack.
				if ((rc = HSMS.D_GetITEM_LX(ref smsg, 2)) >= 0)
				{
					rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref commack, 1);
				}
				// If the run was cancelled meanwhile (the thread has reported), this returns
				// without setting rsp_flag.
				if (enable_busy == 0)
				{
					HSMS_LIB.free_DSHMSG(ref smsg);
					return 0;
				}
				// The reply counts as accepted only when parsing succeeded and the item read is 0;
				// the thread then reports it.
				if (rc >= 0 && commack == 0)
				{
					EngAPI.set_engine_comm_state(class_const.ST_COMMUNICATING);
				}
			}
			HSMS_LIB.free_DSHMSG(ref smsg);
			// Set even when end_status is nonzero, so the polling loop stops waiting and the outer
			// loop can retry.
			rsp_flag = 1;
			return 0;
		}

		/// <summary>
		/// Spins in 3 ms steps until enable_busy drops, which can happen before EnableThread has
		/// called its callback.
		/// </summary>
		public static void CancelEnable()
		{
			stop_enable_thread();
			while (enable_busy == 1)
			{
				Thread.Sleep(3);
			}
		}

		/// <summary>
		/// callback must not be null. An enable run still active is cancelled first; then the state
		/// is set to 0 and the callback runs on the caller's thread.
		/// </summary>
		public static void Disable(class_CALLBACK.CallbackDefault callback, uint upara)
		{
			callback_y = callback;
			upara_y = upara;
			callback_style_y = 0;
			if (enable_busy == 1)
			{
				CancelEnable();
			}
			EngAPI.set_engine_comm_state(class_const.ST_COMM_DISABLED);
			callback_y(0, upara_y);
		}

		/// <summary>
		/// callback must not be null. An enable run still active is cancelled first; then the state
		/// is set to 0 and the callback runs on the caller's thread.
		/// </summary>
		public static void DisableCommunication(class_CALLBACK.callback_disable callback, uint upara)
		{
			dshcallback_y = callback;
			upara_y = upara;
			callback_style_y = 1;
			if (enable_busy == 1)
			{
				CancelEnable();
			}
			EngAPI.set_engine_comm_state(class_const.ST_COMM_DISABLED);
			dshcallback_y(0, upara_y);
		}

		/// <summary>
		/// Starts nothing, and so calls no callback, when no enable run is busy.
		/// </summary>
		public static void start_disable_thread()
		{
			if (enable_busy == 0)
			{
				return;
			}
			disable_stop_flag = 0;
			thread_disable = new Thread(new ThreadStart(DisableThread));
			EngAPI.OutLog(" <thread>  stop_disable_thread() start");
			thread_disable.Start();
		}

		public static void stop_disable_thread()
		{
			disable_stop_flag = 1;
		}

		public static int get_active_flag2()
		{
			return active_flag2;
		}

		/// <summary>
		/// Waits in 5 ms steps for the enable run to end or for stop_disable_thread, then sets the
		/// disabled state and calls the callback kind chosen by callback_style_y.
		/// </summary>
		private static void DisableThread()
		{
			active_flag2 = 1;
			while (disable_stop_flag == 0)
			{
				if (enable_busy == 0)
				{
					break;
				}
				Thread.Sleep(5);
			}
			disable_stop_flag = 0;
			EngAPI.set_engine_comm_state(class_const.ST_COMM_DISABLED);
			if (callback_style_y == 0)
			{
				callback_y(0, upara_y);
			}
			else
			{
				dshcallback_y(0, upara_y);
			}
			active_flag2 = 0;
		}
	}
}
