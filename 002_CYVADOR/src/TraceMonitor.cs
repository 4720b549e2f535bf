/*
 * Runs a background polling thread that services trace requests. Callers queue slot indexes to
 * start or stop a trace. About every 10 ms the thread applies one queued request, then checks each
 * occupied slot of the monitor table to see whether its sampling period has elapsed. When it has,
 * the thread stores the current value of every traced variable into the slot's group buffer, and
 * once a group is full it encodes and sends an S6F1. init_tr_mon_tab must run before
 * start_trmon_thread, because the thread walks the table that init_tr_mon_tab creates.
 */
using System;
using System.Collections;
using System.Threading;

namespace CYVADOR
{
	/// <summary>
	/// Summary description for TraceMonitor.
	/// </summary>
	public class TraceMonitor
	{
		/// <summary>
		/// Synchronized so callers on other threads can enqueue while the trace thread dequeues;
		/// items are boxed ints, with bit 0x8000 marking a stop request.
		/// </summary>
		public static Queue trace_queue = Queue.Synchronized(new Queue(128));
		
		/// <summary>
		/// Holds one TTRACE_MON per trace slot; a null entry means that slot is idle.
		/// </summary>
		static TMTRMON_INFO	a_trmon_tab;
		static int max_mon_tab;
		/// <summary>
		/// Set to 1 by stop_trmon_thread; the loop checks it once per pass.
		/// </summary>
		static int 			stop_thread_flag = 0;

		/// <summary>
		/// Stays 1 while TraceThread is running, so callers can poll get_active_flag after asking
		/// it to stop.
		/// </summary>
		static int			active_flag = 0;
		
		public static void init_tr_mon_tab(int max_tab)
		{
			max_mon_tab = max_tab;
			a_trmon_tab = new TMTRMON_INFO();
			a_trmon_tab.tr_mon_tab = new TTRACE_MON[max_mon_tab];
		}

		public static void put_begin_queue(int index)
		{
			trace_queue.Enqueue(index);
		}

		public static void put_end_queue(int index)
		{
			// Adding 32768 sets bit 0x8000 so TraceThread can tell a stop from a start: index 5
			// becomes 32773 and decodes back to slot 5. Indexes must stay below 32768 for this to
			// round-trip.
			trace_queue.Enqueue(32768 + index);
		}

		public static int get_queue()
		{
			// Returns -1 when the queue is empty, which the thread treats as no request this pass.
			if(trace_queue.Count == 0)
				return -1;
			return (int)trace_queue.Dequeue();
		}
		static Thread tr_mon_thread;
		public static void start_trmon_thread()
		{
			tr_mon_thread = new Thread(new ThreadStart(TraceThread));
			tr_mon_thread.Start();
		}

		public static void stop_trmon_thread()
		{
			stop_thread_flag = 1;
			// Returns after one loop period without waiting for the thread to end; get_active_flag
			// tells when it has exited.
			Thread.Sleep(10);
		}
		public static int get_active_flag()
		{
			return active_flag;
		}

		public static void TraceThread()
		{
			active_flag = 1;
			int x;
			
			EngAPI.OutLog(" <thread>  TraceThread() start");


			while(stop_thread_flag == 0)
			{
				// At most one request is handled per pass, so a burst of requests is applied one
				// per pass.
				int rx = get_queue();
				
				if(rx != -1)
				{
					if((rx & 0x8000) != 0)
					{
						rmv_tr_mon_go(rx & 0x7fff);
					}
					else
					{
						reg_tr_mon_go(rx);
					}
				}


                for (x = 0; x < max_mon_tab; x++)
				{
					if(a_trmon_tab.tr_mon_tab[x] == null)
					{
						continue;
					}
					do_trace_operation(x);

				}
				Thread.Sleep(10);
				
			}

			EngAPI.OutLog(" <thread>  Trace Service Thread() end");

			active_flag = 0;
		}

		private static void do_trace_operation(int x)
		{
			int ret = 0;
			DALRODEX_INFO.SystemTime cur_time = new DALRODEX_INFO.SystemTime();

			long s;
			long e;
			long l;
			long t_base;

			bool is_go;

			string id = EngAPI.M_TRACE.get_id(x);
			if((id == null) || (id == ""))
				return;

			TTRACE_INFO tinfo = EngAPI.M_TRACE.get_TTRACE_INFO(id);
			if(tinfo == null)
				return;

			TTRACE_MON	mon_ptr = (TTRACE_MON)a_trmon_tab.tr_mon_tab[x];

			// time_count counts passes since the last sample and is a second trigger alongside the
			// clock check below.
			mon_ptr.time_count++;

			t_base = mon_ptr.t_start_m;
			DALRODEX_INFO.GetLocalTime( ref cur_time );
			
			// Milliseconds since local midnight; 01:02:03.004 gives 3,723,004.
			ulong xlong = (uint)(cur_time.wHour * K_h + cur_time.wMinute * K_m + cur_time.wSecond * K_s + cur_time.wMiliseconds);

			s = (long)xlong;
			e = (long)xlong;

			// Sampling crossed midnight, so one day (86,400,000 ms) is added to keep elapsed time
			// positive: base 86,399,000 and now 500 give 1,500.
			if(s < t_base)
			{
				s += K_h * 24;
			}

			l = s - t_base;
			// dsper counts 10 ms units here, so dsper 50 fires after 500 ms.
			if( l >= (mon_ptr.dsper * 10))
			{
				is_go = true;
			}
			else
			{
				is_go = false;
			}


			// Fires on whichever comes first, the pass count or the elapsed time; the new base is
			// the unadjusted e so it stays within one day.
			if(mon_ptr.dsper <= mon_ptr.time_count || is_go)
			{
				mon_ptr.time_count = 0;

				DALRODEX_INFO.GetLocalTime( ref mon_ptr.t_start);
				mon_ptr.t_start_m = (uint)e;

				// The variable tree is rebuilt before each sample is read.
				ret = setup_trace_svid_list(x);
				if(ret < 0)
					return;

				ret = tr_set_sv_data(x);
				if(ret < 0)
					return;

				// 1 means the group now holds curr_r_size records and is ready to send; 0 means
				// keep collecting.
				if(ret==1)
				{
					ret = tr_send_s6f1_X(x);
					
					// The group buffer is cleared whether or not the send succeeded.
					clear_data_ptr(mon_ptr.data_ptr, mon_ptr.svid_count, mon_ptr.repgsz);
					
					if(ret == 0) //success send
					{
						mon_ptr.record_count = 0;
						mon_ptr.sample_no++;
						mon_ptr.curr_gpr_count++;

						// Chooses the size of the next group, since the last one may be shorter:
						// totsmp 10 and repgsz 4 give 3 groups, and after the second send
						// curr_gpr_count is 2, so the final group takes 2 records.
						if(mon_ptr.curr_gpr_count >=  mon_ptr.total_r_count -1)
						{
							mon_ptr.curr_r_size = mon_ptr.last_r_count;
						}
						else
						{
							mon_ptr.curr_r_size = mon_ptr.repgsz;
						}

						// Once all requested samples are taken, the slot is freed and this trace
						// ends.
						if(mon_ptr.total_count >= mon_ptr.totsmp)
						{
							mon_ptr.clear();
							a_trmon_tab.tr_mon_tab[x] = null;
                        }
						else
						{
							for(int i=0; i<mon_ptr.svid_count; i++)
							{
								mon_ptr.tr_sv_list[i].clear();
							}
						}
						
					}
					else 
					{
						// On a failed send the slot stays in the table, with its record count
						// reset.
						EngAPI.OutLog(" !!! S6F1 Send Error c= " + x);
						mon_ptr.clear();
						mon_ptr.record_count = 0;
					}
				}
			}

		}

		private static void clear_data_ptr(TTRACE_DATA_SEND [,] data_ptr, int sv_count, int repgsz)
		{
			if(data_ptr == null)
				return;
			
			for(int x=0; x<sv_count; x++)
			{
				for(int y=0; y<repgsz; y++)
				{
					if(data_ptr[x, y] != null)
					{
						data_ptr[x, y].clear();
					}
				}
			}
		}

		/// <summary>
		/// Rebuilds tr_sv_list, one tree per traced variable, from the variable table while
		/// class_V's mutex is held.
		/// </summary>
		private static int setup_trace_svid_list(int x)
		{
			int ret = 0;
			uint svid;
			TTRACE_MON mon_ptr = a_trmon_tab.tr_mon_tab[x];
			mon_ptr.clear();
			
			TV_INFO   svinfo;

			string id = EngAPI.M_TRACE.get_id(x);
			TTRACE_INFO tinfo = EngAPI.M_TRACE.get_TTRACE_INFO(id);

			class_V.get_mutex();

			mon_ptr.tr_sv_list = new TTR_SVID_LIST[mon_ptr.svid_count];

			for(int i=0; i<mon_ptr.svid_count; i++)
			{
				svid = mon_ptr.svid_list[i];
				svinfo = EngAPI.M_SV.get_TV_INFO(svid);
				if(svinfo == null)
				{
					EngAPI.OutLog("####  ERROR setup_trace_svid_list  svid=" + 
						svid + " ifo_ptr=NULL error");
					ret = -1;
					break;
				}

				mon_ptr.tr_sv_list[i] = new TTR_SVID_LIST();
				ret = setup_next_svid_list(mon_ptr.tr_sv_list[i], svinfo);
			}

			class_V.rls_mutex();

			return 0;
		}

		/// <summary>
		/// Copies id, format and size from svinfo. Format 0 marks a list whose children from
		/// link_vid_list are filled in recursively to any depth. Returns -1 if a child variable is
		/// unknown.
		/// </summary>
		private static int setup_next_svid_list(TTR_SVID_LIST list, TV_INFO svinfo)
		{
			int ret = 0;
			list.svid = svinfo.vid;
			list.fmt = svinfo.format;
			list.asize = svinfo.asize;

			if(list.fmt != 0)
				return 0;

			list.next_count = svinfo.link_v_count;

			if(list.next_count <1)
			{
				return 0;
			}

			list.next_list = new TTR_SVID_LIST[list.next_count];

			TV_INFO  next_info;

			for(int x=0; x< list.next_count; x++)
			{
				list.next_list[x] = new TTR_SVID_LIST();
				
				next_info = EngAPI.M_SV.get_TV_INFO(svinfo.link_vid_list[x]);
				if(next_info == null)
				{
					EngAPI.OutLog("####  ERROR setup_next_svid_list  svid=" + 
						svinfo.link_vid_list[x] + " ifo_ptr=NULL error");
					ret = -1;
					break;
				}
				ret = setup_next_svid_list(list.next_list[x], next_info);
				if(ret < 0)
				{
					break;
				}
			}
			return ret;
		}


		/// <summary>
		/// Takes one sample: each traced variable becomes a new TTRACE_DATA_SEND at column
		/// record_count of data_ptr, then the record is counted. Returns 1 when the group is full,
		/// 0 otherwise, and -1 if a variable is missing.
		/// </summary>
		static int tr_set_sv_data(int x)
		{
			int ret = 0;
			TV_INFO   svinfo;
			TTRACE_MON mon_ptr = a_trmon_tab.tr_mon_tab[x];
			
			class_V.get_mutex();

			int repgsz = mon_ptr.repgsz;
			int y = 0;

			while(y < mon_ptr.svid_count)
			{
				svinfo = EngAPI.M_SV.get_TV_INFO(mon_ptr.svid_list[y]);
				
				if(svinfo == null)
				{
					ret = -1;
					break;
				}

				TTRACE_DATA_SEND ds_info = new TTRACE_DATA_SEND();

				ds_info.svid = mon_ptr.svid_list[y];
				ds_info.fmt  = mon_ptr.tr_sv_list[y].fmt;
				ds_info.asize = mon_ptr.tr_sv_list[y].asize;

				ret = set_sv_send_data(ds_info, 1, mon_ptr.tr_sv_list[y]);
				if(ret < 0)
				{
					break;
				}
				
				int i2 = mon_ptr.record_count;
				
				// data_ptr is sized [svid_count, repgsz]; record_count stays below repgsz because
				// curr_r_size never exceeds repgsz and record_count is reset after each send
				// attempt.
				mon_ptr.data_ptr[y, i2] = ds_info;
				y++;
			}

			if(ret >= 0)
			{
				mon_ptr.record_count++;
				mon_ptr.total_count++;

				if(mon_ptr.record_count >= mon_ptr.curr_r_size)
				{
					ret = 1; 
				}
			}
			class_V.rls_mutex();

			return ret;
		}

		/// <summary>
		/// A non-list value is copied into a newly formatted buffer, or IntPtr.Zero when its size
		/// is 0. A list (fmt 0) gets one child per linked variable and recurses using the matching
		/// node of the prebuilt tree.
		/// </summary>
		static int set_sv_send_data(TTRACE_DATA_SEND ds_info, int total_count, TTR_SVID_LIST list)
		{
			int ret = 0;

			TV_INFO	v_info;
			
			if(ds_info.fmt != 0)
			{
				if(ds_info.asize == 0)
				{
					ds_info.val_ptr = IntPtr.Zero;
				}
				else
				{
					v_info = class_V.get_TV_INFO(ds_info.svid );
					if(v_info == null)
					{
						ret = -1;
						return -1;
					}

					ds_info.svid = v_info.vid;
					ds_info.fmt = v_info.format;
					ds_info.asize = v_info.asize;

					ds_info.val_ptr = class_data_lib.PtrToFormatData(v_info.value, 
						v_info.format, v_info.asize, (int)SRC.INIT_DIPTR ); 
				

				}
			}
			else
			{
				v_info = class_V.get_TV_INFO(ds_info.svid);
				ds_info.next_size = v_info.link_v_count;
				if(ds_info.next_size == 0)
				{
					return 0;
				}

				ds_info.next_link = new TTRACE_DATA_SEND[ds_info.next_size];
				if(list.next_count > 0)
				{

					for(int j = 0; j< ds_info.next_size; j++)
					{
						ds_info.next_link[j] = new TTRACE_DATA_SEND();
						ds_info.next_link[j].svid = list.next_list[j].svid;
						
						TV_INFO vP = class_V.get_TV_INFO( (uint)ds_info.next_link[j].svid );
						if(vP == null)
						{
							EngAPI.OutLog(" ???");
							ret = -1;
							break;
						}

						ds_info.next_link[j].fmt = list.next_list[j].fmt;
						ds_info.next_link[j].asize = list.next_list[j].asize;

						ret = set_sv_send_data(ds_info.next_link[j], 1, list.next_list[j]);						
					}
				}
			}
			return ret;
		}
		
		/// <summary>
		/// Starts or restarts the trace for slot x, reusing an existing TTRACE_MON after clearing
		/// it.
		/// </summary>
		private static void reg_tr_mon_go(int x)
		{
			string id = EngAPI.M_TRACE.get_id(x);
			if((id == null) || (id == ""))
				return;

			TTRACE_INFO tinfo = EngAPI.M_TRACE.get_TTRACE_INFO(id);
			if(tinfo == null)
				return;

			if(a_trmon_tab.tr_mon_tab[x] != null)
			{
				a_trmon_tab.tr_mon_tab[x].clear();
			}
			else
			{
				a_trmon_tab.tr_mon_tab[x] = new TTRACE_MON();
			}
			
			setup_trmon_info(a_trmon_tab.tr_mon_tab[x], tinfo);
		}

		static void setup_trmon_info(TTRACE_MON minfo, TTRACE_INFO tinfo)
		{
			minfo.curr_gpr_count = 0;

			minfo.svid_count = tinfo.svid_count;
			minfo.svid_list = new uint[tinfo.svid_count];

			for(int i = 0; i < tinfo.svid_count; i++)
			{
				minfo.svid_list[i] = tinfo.svid_list[i];
			}

			minfo.totsmp = tinfo.totsmp;	//samples
			// A negative sample count is treated as effectively unlimited.
			if(minfo.totsmp < 0)
				minfo.totsmp = Int32.MaxValue - 1;

			minfo.dsper  = tinfo.dsper_time;
			minfo.trid   = tinfo.trid;
			minfo.repgsz = tinfo.repgsz;

			// Ceiling division into groups: totsmp 10 with repgsz 4 gives total_r_count 3 and
			// last_r_count 2, while totsmp 8 gives 2 groups of 4. repgsz must be nonzero or the
			// division throws.
			minfo.total_r_count = minfo.totsmp / tinfo.repgsz;
			minfo.last_r_count = minfo.totsmp % tinfo.repgsz;
			
			if(minfo.last_r_count == 0)
			{
				minfo.last_r_count = minfo.repgsz;
			}
			else
			{
				minfo.total_r_count++;
			}

			minfo.last_flag = 0;
			
			if(minfo.total_r_count == 1)
			{
				minfo.curr_r_size = minfo.last_r_count; 
			}
			else
			{
				minfo.curr_r_size = minfo.repgsz;
			}
			
			minfo.record_count = 0;

			DALRODEX_INFO.GetLocalTime( ref minfo.t_start);
			DALRODEX_INFO.SystemTime t = minfo.t_start;

			// The same milliseconds-since-midnight base that do_trace_operation measures elapsed
			// time from.
			ulong xlong = (uint)(t.wHour * K_h + t.wMinute * K_m + t.wSecond * K_s + t.wMiliseconds);
            minfo.t_start_m = (uint)xlong;


	    	minfo.data_ptr = new TTRACE_DATA_SEND[minfo.svid_count, minfo.repgsz];
			
			minfo.sv_area_flag = 1;
		}

		const long K_h = 3600 * 1000;	//60 * 60 * 1000;
		const long K_m = 1000 * 60;
		const long K_s = 1000;

		private static void rmv_tr_mon_go(int index)
		{
			// Masking here means both raw and already-decoded indexes work; out-of-range or idle
			// slots are ignored.
			index &= 0x7fff;

			if(index >= max_mon_tab)
				return;

			TTRACE_MON mon_ptr = a_trmon_tab.tr_mon_tab[index];
			if(mon_ptr == null)
				return;

			mon_ptr.clear();
			a_trmon_tab.tr_mon_tab[index] = null;
		}

		static int BUFF_SIZE = 8192;
		private static int tr_send_s6f1_X(int x)
		{
			int ret = 0;

			DSHMSG smsg = new DSHMSG();
			// Builds stream 6 function 1 with an 8192-byte buffer and encodes the slot's collected
			// records. The message is sent only when encoding returned 0, is freed afterwards
			// either way, and the encode result is returned.
			HSMS_LIB.setup_DSHMSG( ref smsg, 6, 1,(int) TCF.FT_ARRAY, BUFF_SIZE);

			TTRACE_MON tr_mon_ptr = a_trmon_tab.tr_mon_tab[x];

			ret = class_S6F1.EncodeS6F1(ref smsg, tr_mon_ptr);
			
			class_SendS6F1_EXT aSC = new class_SendS6F1_EXT();
			if(ret == 0)
				aSC.SendS6F1(ref smsg, cback, 601);



            HSMS_LIB.free_DSHMSG(ref smsg);

			return ret;
		}

		/// <summary>
		/// Invoked with the S6F2 reply; it only logs the acknowledge code.
		/// </summary>
		static int callback (int end_status, int ack6, uint upara) 
		{
			int ret = ack6;
			EngAPI.OutLog(" ** S6F2 received upara = " + upara + " ack6=" + ack6);
			return 0;
		}

		/// <summary>
		/// Kept in a static field so one delegate instance serves every send.
		/// </summary>
		static class_CALLBACK.callback_ack cback = new class_CALLBACK.callback_ack(callback);
	}
}
