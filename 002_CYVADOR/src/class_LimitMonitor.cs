/*
 * Delivers queued limit events to a registered handler on a background thread. Producers call
 * put_req_queue, and MonitorThread polls every 5 ms. The thread passes each event's vid, value and
 * dir to the handler, then clears the event. stop_event_monitor only clears monitor_activated.
 * After that, the thread clears any remaining events without calling the handler and then resets
 * active_flag.
 */
using System;
using System.Collections;

namespace CYVADOR
{
	public class class_LimitMonitor
	{
        /// <summary>
        /// This Queue is not synchronized itself; put_req_queue and get_req_queue lock its
        /// SyncRoot.
        /// </summary>
        public static Queue send_limit_queue = new Queue(128);
        //////////////////////////
        private static class_CALLBACK.LimitEventHandler ev_handler;
        private static System.Threading.Thread thread;

        private static int monitor_activated = 0;
        private static int active_flag = 0;
        private static IntPtr evt_handle = IntPtr.Zero;
        /////////////////////////
        public static void put_req_queue(TVLIMIT_EVENT_INFO evinfo)
        {
            lock (send_limit_queue.SyncRoot)
            {
                send_limit_queue.Enqueue(evinfo);
            }
        }
        public static TVLIMIT_EVENT_INFO get_req_queue()
        {
            lock (send_limit_queue.SyncRoot)
            {
                // Returns null for an empty queue, which ends the caller's drain loop.
                if (send_limit_queue.Count <= 0) return null;
                return (TVLIMIT_EVENT_INFO)send_limit_queue.Dequeue();
            }
        }
        ///////////////////////////////////////////////
        public static int get_event_monitor_state()
        {
            return monitor_activated;
        }
        public static void start_event_monitor(class_CALLBACK.LimitEventHandler handler)
        {
            // A second start while the monitor runs is ignored, keeping the first handler and
            // thread.
            if (monitor_activated != 0) return;
            ev_handler = handler;
            monitor_activated = 1;
            thread = new System.Threading.Thread(new System.Threading.ThreadStart(MonitorThread));
            thread.Start();
        }
        public static void stop_event_monitor()
        {
            // The thread finishes its current drain before it sees this; poll get_active_flag to
            // know when it has ended.
            monitor_activated = 0;
        }
        public static int get_active_flag()
        {
            return active_flag;
        }

        private static void MonitorThread()
        {
            TVLIMIT_EVENT_INFO evinfo;

            active_flag = 1;
            CYVADOR.EngAPI.OutLog(" <thread>  Limit Monitor Thread() start");
            while (monitor_activated == 1)
            {
                while (true)
                {
                    evinfo = get_req_queue();
                    if (evinfo == null) break;
                    ev_handler(evinfo.vid, evinfo.value, evinfo.dir);
                    evinfo.clear();
                }
                System.Threading.Thread.Sleep(5);
            }
            // Events still queued after stop are cleared without being delivered.
            while ((evinfo = get_req_queue()) != null)
            {
                evinfo.clear();
            }
            CYVADOR.EngAPI.OutLog(" <thread>  Limit Monitor Thread() end");
            active_flag = 0;
        }
    }
}
