/*
 * Writes timestamped log lines to daily files through a background thread. put_log formats each
 * line and enqueues it under syncObject. put_log_thread drains the queue, switches to a new file
 * when the date changes or the current file reaches max_line_count lines, then writes and flushes
 * each line. Old monthly files are deleted at start-up and at each month change, based on
 * EngAPI.config.log_life. init_log_file has to be called first to start the thread, and stop_log
 * ends it, which closes the file.
 */
using System;
using System.Collections;
using System.Threading;
using System.IO;
using System.Windows.Forms;

namespace CYVADOR
{
	public class class_LOG
	{
        private const int PURGE_MONTH = 3;

        /// <summary>
        /// Static, so all instances share one queue.
        /// </summary>
        public static Queue log_queue = new Queue(8192);

        public int flag;
        public int year, month, day;           // Present year. Used for file changing
		public int prev_year,prev_month,prev_day; // Previous year. Used for file changing


		public string log_file;       // Base File Name.

        public StreamWriter strmW;

        private Thread log_thread;
        /// <summary>
        /// Set to 1 while put_log_thread runs and back to 0 when it exits.
        /// </summary>
        private static int active_flag = 0;

        private object syncObject = new object();
        //////////////////////////////
        public int max_line_count = 16384;
        public int line_count = 0;
        public int extension = 0;
        public string ext_name = "";
        public int stop_flag = 0;
        public string f_dir;
        //////////////////////////////////
        public void init_log_file(string dir)
        {
            f_dir = dir;
            log_thread = new Thread(new System.Threading.ThreadStart(put_log_thread));
            log_thread.Start();
            purge_old_file(0);
        }
		public void stop_log()
		{
            Monitor.Enter(syncObject);
            // Only raises the flag. The thread sees it within about 5 ms, and lines still queued
            // at that point are not written.
            stop_flag = 1;
            Monitor.Exit(syncObject);
        }
        public static int get_active_flag()
        {
            return active_flag;
        }
		public void close_file()
		{
            Monitor.Enter(syncObject);
            if (strmW != null)
            {
                strmW.Close();
            }
            strmW = null;
            Monitor.Exit(syncObject);
        }
		public void refresh_date( )
		{
            DateTime dt;
            dt = DateTime.Now;
            year = dt.Year;
            month = dt.Month;
            day = dt.Day;
		}

		// 로그 파일의 확장자를 생성한다. 
		// 하루에 16,000 라인까지만을 허용하여 확장자를 순차적으로 증가한다. 
		public void make_log_file_name(string ext)
		{
			// Produces names such as gemset-YYYY-MM-DD.log, or gemset-YYYY-MM-DD1.log with ext
			// "1". The year keeps all four digits because D2 only pads.
			log_file = f_dir + "\\gemset-"+year.ToString("D2") + "-"+month.ToString("D2") + "-"+day.ToString("D2") + ext + ".log";
		}


		public int file_change_check(DateTime dt)
		{
			// Returns 1 when the date differs from prev_*, 2 when the date matches but line_count
			// has reached max_line_count, and 0 otherwise.
			int ret = 1;
			do
			{
				if( dt.Year != prev_year )
					break;
				if( dt.Month != prev_month )
					break;
				if( dt.Day != prev_day )
					break;
				ret = 0;
				break;
			}while( true );

			if( ret == 0 )		// date is same
			{
				if( line_count >= max_line_count ) 
					ret = 2;
			}
			else if( ret == 1 )		// date is changed
			{
                // refresh_date runs before purge_old_file so the purge compares the new month with
                // the old prev_ values; prev_ is updated only afterwards.
                refresh_date();
                purge_old_file(1);
                prev_year = year; prev_month = month; prev_day = day;
			}
			return ret;
		}

		public void change_file(string ext)
		{
			close_file();
			make_log_file_name(ext);
			line_count = 0;
            // Opens without append, so an existing file with the same name is overwritten.
            strmW = new StreamWriter(log_file); 
		}

		//////////////////////////////////////////////
		public void put_log(string str)
		{
            // Lines are dropped while no file is open, which is before the thread opens one and
            // after it closes it.
            if( strmW == null )
                return;
            Monitor.Enter(syncObject);
            
            DateTime dt = DateTime.Now;
            // The fraction is in hundredths: 987 ms gives "98".
            string str_time = dt.Year.ToString("D4") + "-" + dt.Month.ToString("D2") + "-" + dt.Day.ToString("D2")
                                     + " " + dt.Hour.ToString("D2") + ":" + dt.Minute.ToString("D2") + ":" + dt.Second.ToString("D2") + "."
                                     +    (dt.Millisecond / 10).ToString("D2") + " ";
            str = str_time + str;
            log_queue.Enqueue(str);
            Monitor.Exit(syncObject);
        }
        private void put_log_thread()
        {
            
            active_flag = 1;
            // Dequeues under syncObject, as put_log enqueues under it.
            string pth = Directory.GetCurrentDirectory();
            if (!Directory.Exists(f_dir))
            {
                Directory.CreateDirectory(f_dir);
            }
            
            DateTime info = DateTime.Now;
            prev_year = year = info.Year;
            prev_month = month = info.Month;
            prev_day = day = info.Day;
            ext_name = "";
            make_log_file_name(ext_name);
            // The first file of a run is opened in append mode, so a restart on the same day adds
            // to it.
            strmW = new StreamWriter(log_file, true);

            string buff = "";
            while (stop_flag == 0)
            {

                while (stop_flag == 0)
                {
                    lock (syncObject)
                    {
                        // An empty queue ends the drain, and the outer loop sleeps 5 ms before
                        // trying again.
                        if (log_queue.Count == 0) break;
                        buff = (string)log_queue.Dequeue();
                    }
                    // 다른날인지를 체크.. 같은 날 이라도 파일의 길이를
                    // 체크해서 16000 라인이상이면
                    // 서브파일을 생성한다.
                    info = DateTime.Now;
                    int fret = file_change_check(info);
                    // A new day resets the suffix, and an overflow increments it, so the second
                    // file of a day gets "1" and the third gets "2".
                    if (fret == 1)
                    {
                        change_file("");
                        extension = 0;
                        ext_name = "";
                    }
                    else if (fret == 2)
                    {
                        extension++;
                        ext_name = extension.ToString();
                        change_file(ext_name);
                    }

                    strmW.WriteLine(buff);
                    strmW.Flush();
                    line_count++;
                }
                System.Threading.Thread.Sleep(5);
            }
            // After stop, the closing line goes to the current file, and strmW is cleared so
            // put_log stops queuing.
            if (strmW != null)
            {
                strmW.WriteLine(" <thread>  Engine Log Service_thread() end");
                strmW.Flush();
                strmW.Close();
            }
            strmW = null;
            active_flag = 0;
        }

        ///////////////////////////////
        // method : purge_old_file()
        ///////////////////////////////
        private void purge_old_file(int flag)
        {
            int x;
            string buff = "";
            string fmat = "";
            int i;

            int life = EngAPI.config.log_life;

            // At start-up, the months life+1 to life+3 before the current one are cleared. For
            // example, with life 6 in March these are August, July and June of the previous year.
            if (flag == 0) // first
            {
                for (i = life + 1; i <= life + PURGE_MONTH; i++)
                {
                    make_prev_m_file(ref fmat, i);
                    // Days 01 to 31 are tried for every month, and names that do not exist are
                    // skipped. The names carry no numeric suffix, so only each day's base file
                    // matches.
                    for (x = 1; x < 32; x++)
                    {
                        buff = fmat + "-" + x.ToString("D2") + ".log";
                        remove_file(buff);
                    }
                }
            }
            else
            {
                // After start-up, deletion happens only at a month change, and only for month
                // life+1.
                if (prev_year != year || prev_month != month)
                {
                    for (i = life + 1; i <= life + 1; i++)
                    {
                        make_prev_m_file(ref fmat, i);
                        for (x = 1; x < 32; x++)
                        {
                            buff = fmat + "-" + x.ToString("D2") + ".log";
                            remove_file(buff);
                        }
                    }
                }
            }
        }
        private void make_prev_m_file(ref string buff, int d)
        {
            int iyear = year;
            // Wraps back across years: month 3 minus 7 is -4, which becomes month 8 of the
            // previous year.
            int imonth = month - d;
            while (imonth < 1)
            {
                imonth += 12;
                iyear--;
            }
            if (f_dir != "")
                buff = f_dir + "\\gemset-" + iyear.ToString("D4") + "-" + imonth.ToString("D2");
            else
                buff = "gemset-" + iyear.ToString("D4") + "-" + imonth.ToString("D2");
        }
        private void remove_file(string fname)
        {
            if (File.Exists(fname))
            {
                File.Delete(fname);
            }
        }
	}
}
