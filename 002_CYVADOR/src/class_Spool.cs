/*
 * Keeps a table of function codes to spool for each stream, plus two static first-in-first-out
 * queues: one of message-manager indexes and one of spool file names. set rebuilds a stream's list
 * by resetting its count and then appending each code through add_spool_SF, and get copies that
 * list back out. CheckSpoolMsg reads the table held by EngAPI.M_SPOOL to decide whether a stream
 * and function pair is spooled. purge drains the index queue and frees the stored message of each
 * manager entry it finds.
 */
using System;
using System.Collections;

namespace CYVADOR
{
    /// <summary>
    /// Spooling OPTION
    /// Spool ÀúÀå ¹× À¯Áö°ü¸®
    /// </summary>
    public class class_Spool : IDisposable
    {
        ///<summary>Queue of spool msg_mgr indexes</summary>
        public static Queue spool_msg_queue = new Queue(256);

        ///<summary>Queue of spool file names</summary>
        public static Queue spool_queue = new Queue(128);

        ///<summary>Spool Info</summary>
        public TSPOOL_INFO spool_tab = new TSPOOL_INFO();

        /// <summary>
        /// Makes clear run only once, whether Dispose is called directly or later by the finalizer.
        /// </summary>
        private bool disposed = false;

        public class_Spool()
        {
        }

        ~class_Spool()
        {
            this.Dispose();
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                this.clear();
                this.disposed = true;
            }
        }

        /// <summary>
        /// SOOL Æ÷¸Ë Å×ÀÌºí ÃÊ±âÈ­ 
        /// </summary>
        public void clear()
        {
            if (spool_tab == null) return;
            spool_tab.clear();
        }

        /// <summary>
        /// SPOOL Æ÷¸Ë Å×ÀÌºí ÃÊ±âÈ­ 
        /// </summary>
        /// <param name="s">Stream</param>
        public void clear(int s)
        {
            if (spool_tab == null) return;
            // Only streams 2 to 127 are accepted. The array is kept and only the count is reset,
            // so the next add_spool_SF shrinks it back to one element.
            if (s < 2 || s > 127) return;
            if (spool_tab.stre_list[s] != null) spool_tab.stre_list[s].f_count = 0;
        }

        /// <summary>
        /// Spool format setting 
        /// </summary>
        public int set(int s, int f_count, int[] func_list)
        {
            if (spool_tab == null) return -1;
            if (s < 2 || s > 127) return -1;

            // Starts the list over, so set replaces a stream's codes rather than adding to them.
            clear(s);
            // func_list must hold at least f_count entries. For example, set(6, 2, {11, 12})
            // leaves stream 6 with func_list {11, 12} and f_count 2.
            for (int i = 0; i < f_count; i++)
            {
                add_spool_SF(s, func_list[i]);
            }

            return 0;
        }
        /// <summary>
        /// Add spool format in table 
        /// </summary>
        public int add_spool_SF(int s, int func)
        {
            if (spool_tab == null) return -1;
            if (s < 2 || s > 127) return -1;

            int i = 0;

            // A stream's entry is created on its first add, so a null slot means nothing is
            // registered for it.
            if (spool_tab.stre_list[s] == null)
            {
                spool_tab.stre_list[s] = new TSTRE_INFO();
            }

            // The array is grown to count + 1, so its length stays equal to f_count. For example,
            // with a count of 2 it is resized to 3, the code is stored at index 2, and 3 is
            // returned.
            i = spool_tab.stre_list[s].f_count;
            Array.Resize(ref spool_tab.stre_list[s].func_list, i + 1);
            spool_tab.stre_list[s].func_list[i] = func;
            spool_tab.stre_list[s].f_count++;

            return spool_tab.stre_list[s].f_count;
        }
        /// <summary>
        /// Info of Spooling SF
        /// </summary>
        public int get(int s, int[] flist)
        {
            int ret = 0;

            if (spool_tab == null) return -1;
            if (s < 2 || s > 127) return -1;
            // A stream with no entry reports zero codes, not -1.
            if (spool_tab.stre_list[s] == null) return ret;

            ret = spool_tab.stre_list[s].f_count;
            // flist must have room for f_count values.
            for (int i = 0; i < ret; i++)
            {
                flist[i] = spool_tab.stre_list[s].func_list[i];
            }
            return ret;
        }


        public static void put_spool_msg_queue(int mgrx)
        {
            spool_msg_queue.Enqueue(mgrx);
        }

        public static Boolean get_spool_msg_queue(ref int mgrx)
        {
            if (spool_msg_queue.Count == 0) return false;
            mgrx = (int)spool_msg_queue.Dequeue();
            // An index of 0 is dequeued but reported as false, so the purge loop stops at it even
            // if later indexes are still queued.
            if (mgrx == 0) return false;

            return true;
        }

        public static void put_spool_queue(String msg_file)
        {
            spool_queue.Enqueue(msg_file);
        }

        //////////////////////////////////////////////////////////////////////
        // get the first spool file and remove it from the Spool Queue.
        public static Boolean get_spool_queue(ref string msg_file)
        {
            if (spool_queue.Count == 0) return false;
            msg_file = (String)spool_queue.Dequeue();
            // A queued null name is removed and reported as false.
            if (msg_file == null)
                return false;

            return true;
        }

        public static void init_spool_file(int startup_flag, int max_msg, int max_transmit, int over_write_flag)
        {

        }

        /// <summary>
        /// checking the spool msg 
        /// </summary>
        public static int CheckSpoolMsg(int stream, int function)
        {
            // When get_control_side returns SIDE_HOST, no function is spooled, whatever the table
            // holds.
            if (EngAPI.get_control_side() == class_const.SIDE_HOST) return 0;

            // Scans the stream's list in order and returns 1 at the first code equal to function,
            // or 0 if none match.
            if (EngAPI.M_SPOOL.spool_tab.stre_list[stream] != null && EngAPI.M_SPOOL.spool_tab.stre_list[stream].f_count > 0)
            {
                for (int i = 0; i < EngAPI.M_SPOOL.spool_tab.stre_list[stream].f_count; i++)
                {
                    if (EngAPI.M_SPOOL.spool_tab.stre_list[stream].func_list[i] == function)
                    {
                        return 1;
                    }
                }
            }
            return 0;
        }

        ///////////////////////////////////////////////////////////////////
        // free msg_mgr element's DSHMSG
        public static void purge()
        {
            int mgr_idx = 0;
            TMSG_MGR_INFO m_info;

            while (true)
            {
                if (class_Spool.get_spool_msg_queue(ref mgr_idx) == false) break;
                m_info = EngAPI.M_TMGR_S.get_mgr_tab(mgr_idx);

                // Indexes with no manager entry are skipped. Looping continues until the queue is
                // empty or get_spool_msg_queue returns false.
                if (m_info == null) continue;
                HSMS_LIB.free_DSHMSG(ref m_info.smsg);
            }
        }
    }
}
