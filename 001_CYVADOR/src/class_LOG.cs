/*
 * Writes timestamped lines to daily log files through a background thread. put_log prefixes the
 * time and enqueues the line under a static lock. put_log_thread, started by init_log_file, opens
 * the day's file for appending, copies in the startup log and deletes it. It then drains the queue
 * every 5 ms, changing files at a date change or at max_line_count lines, and closes the file once
 * stop_log is called.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using HANDLE = System.IntPtr;

namespace CYVADOR
{
    public class class_LOG
    {
	/// <summary>
	/// At 16384 lines in a day, the file changes to one with a number appended to the day:
	/// equip-YYYY-MM-05.log is followed by equip-YYYY-MM-051.log, then equip-YYYY-MM-052.log.
	/// </summary>
	public int max_line_count = 16 * 1024;	// 2012.12.25
	/// <summary>
	/// Static, so every instance feeds one queue, while stop_flag and the writer belong to each
	/// instance.
	/// </summary>
	public static Queue<string> log_queue = new Queue<string>(8192); 
	private static int active_flag = 0;
	private static Object syncObject = new Object();
	public int flag;
	public int year, month, day;
	public int prev_year, prev_month, prev_day;
	public int line_count;
	public string log_file;
	public string ext_name = "";
	public int extension;
	
	public string f_dir;
	public StreamWriter strmW;
	public int stop_flag;
	private Thread log_thread;
	private string startup_log_save;
	private StreamReader strm_rx;

	private const int PURGE_MONTH		= 3;

	private static void get_mutex()
	{
		Monitor.Enter(syncObject);
	}

	public static void rls_mutex()
	{
		Monitor.Exit(syncObject);
	}
	public void init_log_file(string dir, string startup_log)
	{
		startup_log_save = startup_log;
		f_dir = dir;
		log_thread = new Thread(this.put_log_thread);
		log_thread.Start();
		purge_old_file(0);
	}

	public void stop_log()
	{
		get_mutex();
		stop_flag = 1;
		rls_mutex();
	}

	public static int get_active_flag()
	{
		return active_flag;
	}
	public void close_file()
	{
		get_mutex();
		if (strmW != null)
		{
			strmW.Close();
		}
		strmW = null;

		rls_mutex();
	}

	public void refresh_date()
	{
		DateTime dt = DateTime.Now;
		year = dt.Year;
		month = dt.Month;
		day = dt.Day;
	}
	public void make_log_file_name(string ext)
	{
		log_file = f_dir + "\\equip-" + year.ToString("D2") + "-" + month.ToString("D2") + "-" + day.ToString("D2") + ext + ".log";
	}

	/// <summary>
	/// Returns 0 for the same day under the limit, 2 for the same day at the limit, and 1 for a new
	/// day. refresh_date runs before purge_old_file, so the purge sees that the prev_ and current
	/// dates differ.
	/// </summary>
	public int file_change_check(DateTime dt)
	{
		int _flag = 1;

		if (dt.Year == prev_year && dt.Month == prev_month && dt.Day == prev_day)
		{
			_flag = 0;
		}

		if (_flag == 0)
		{
			if (line_count >= max_line_count)
			{
				_flag = 2;
			}
		}
		else if (_flag == 1)
		{
			refresh_date();
			purge_old_file(1);
		}
		return _flag;
	}

	public void change_file(string ext)
	{
		close_file();
		make_log_file_name(ext);
		strmW = new StreamWriter(log_file);
		line_count = 0;
	}

	public void put_log(string str)
	{
		// Checked outside the lock: lines logged before the thread opens its first file are
		// dropped.
		if (strmW == null)
		{
			return;
		}
		get_mutex();
		DateTime dt = DateTime.Now;
		// Hundredths of a second come from Millisecond / 10, so 987 ms prints as 98.
		string ymd_hms = dt.Year.ToString("D4") + "-" + dt.Month.ToString("D2") + "-" + dt.Day.ToString("D2") + " " + dt.Hour.ToString("D2") + ":" + dt.Minute.ToString("D2") + ":" + dt.Second.ToString("D2") + "." + (dt.Millisecond / 10).ToString("D2") + " ";
		str = ymd_hms + str;

		log_queue.Enqueue(str);
		rls_mutex();
	}

	private void put_log_thread()
	{
		string buff;
		
		active_flag = 1;
		if (!Directory.Exists(f_dir))
		{
			Directory.CreateDirectory(f_dir);
		}
		DateTime dt = DateTime.Now;
		year = prev_year = dt.Year;
		month = prev_month = dt.Month;
		day = prev_day = dt.Day;
		ext_name = "";
		make_log_file_name(ext_name);
		buff = "";

		strmW = new StreamWriter(log_file, true);
		strm_rx = new StreamReader(startup_log_save);
		if (strm_rx != null)
		{
			for (; ; )
			{
				buff = strm_rx.ReadLine();
				if (buff == null)
				{
					break;
				}
				strmW.WriteLine(buff);
			}
			strm_rx.Close();
			File.Delete(startup_log_save);
		}
		buff = "";
		while (stop_flag == 0)
		{
			while (stop_flag == 0)
			{
				get_mutex();
				if (log_queue.Count == 0)
				{
					rls_mutex();
					break;
				}
				buff = log_queue.Dequeue();
				rls_mutex();

				// The date of the file in use is copied to prev_ so that file_change_check
				// compares it with now.
				prev_year = year;
				prev_month = month;
				prev_day = day;

				dt = DateTime.Now;
				int _flag = file_change_check(dt);
				if (_flag == 1)
				{
					change_file("");
					extension = 0;
					ext_name = "";
				}
				else
				if (_flag == 2)
				{
					extension++;
					ext_name = extension.ToString();
					// change_file opens with a plain StreamWriter, which overwrites an existing
					// file of that name instead of appending to it.
					change_file(ext_name);
				}
				strmW.WriteLine(buff);
				strmW.Flush();
				line_count++;
			}
			Thread.Sleep(5);
		}
		if (strmW != null)
		{
			strmW.WriteLine(" <thread>  Engine Log Service_thread() end");
			strmW.Flush();
			strmW.Close();
		}
		strmW = null;
		active_flag = 0;
	}
	private void purge_old_file(int flag)
	{
		int delay_month = EngAPI.config.log_life;
		string f_name = "";
		string fname = "";

		if (flag == 0)
		{
			// At startup, months log_life+1 to log_life+3 back are removed, days 01 to 31 of each;
			// with log_life 3 in month 7, that is months 3, 2 and 1.
			for (int prev_m = delay_month + 1; prev_m <= delay_month + 3; prev_m++)
			{
				make_prev_m_file(ref f_name, prev_m);
				for (int i = 1; i < 32; i++)
				{
					fname = f_name + "-" + i.ToString("D2") + ".log";
					remove_file(fname);
				}
			}
			return;
		}
		// After startup, only a month or year change removes files, and only for the single month
		// log_life+1 back.
		if (prev_year != year || prev_month != month)
		{
			for (int prev_m = delay_month + 1; prev_m <= delay_month + 1; prev_m++)
			{
				make_prev_m_file(ref f_name, prev_m);
				for (int i = 1; i < 32; i++)
				{
					fname = f_name + "-" + i.ToString("D2") + ".log";
					remove_file(fname);
				}
			}
		}
	}

	private void make_prev_m_file(ref string buff, int d)
	{
		int yy = year;
		int mm = month - d;
		// Wraps across years: month 2 minus 4 gives -2, which becomes month 10 of the previous
		// year.
		while (mm < 1)
		{
			mm += 12;
			yy--;
		}
		if (f_dir != "")
		{
			buff = f_dir +  "\\equip-" + yy.ToString("D4") + "-" + mm.ToString("D2");
		}
		else
		{
			buff = "equip-" + yy.ToString("D4") + "-" + mm.ToString("D2");
		}
	}
	
	private void remove_file(string fname)
	{
		if(File.Exists(fname))
		{
			File.Delete(fname);
		}
	}
   }
}
