/*
 * Runs one background thread that delivers queued limit events to a handler set by
 * start_event_monitor. Producers call put_req_queue and the thread calls get_req_queue; both lock
 * the same static object around the shared queue. The thread polls every 5 ms while
 * monitor_activated is 1 and calls the handler with each event's vid, value and dir. After
 * stop_event_monitor it drops any remaining events without calling the handler and sets
 * active_flag back to 0.
 */
using System;
using System.Threading;
using System.Collections;

namespace CYVADOR
{
    public class class_LimitMonitor
    {
	    private static class_CALLBACK.LimitEventHandler ev_handler;
        private static Thread	thread;

	    private static object syncObject = new object();
	    private static void	get_mutex()
	    {
		    System.Threading.Monitor.Enter(syncObject);
	    }
	    public static void	rls_mutex()
	    {
		    System.Threading.Monitor.Exit(syncObject);
	    }
	    //----------------------------------------------
	    public static void	put_req_queue(TVLIMIT_EVENT_INFO evinfo)
	    {
		    get_mutex();
		    send_limit_queue.Enqueue(evinfo);
		    rls_mutex();
	    }
	    //----------------------------------------------
	    public static TVLIMIT_EVENT_INFO	get_req_queue()
	    {
		    TVLIMIT_EVENT_INFO	evinfo=null;
		    get_mutex();
		    if(send_limit_queue.Count > 0) {
			    evinfo = (TVLIMIT_EVENT_INFO)send_limit_queue.Dequeue();

		    }
    	    rls_mutex();
		    return(evinfo);
	    }

	    private static int monitor_activated = 0;
	    public static int	event_monitor_state
	    { get {
		    return(monitor_activated);
	    } }
	    private static int active_flag = 0;
	    private static IntPtr	evt_handle = IntPtr.Zero;
	    //----------------------------------------------
    	public static Queue send_limit_queue = new Queue(256);
	    /// <summary>
	    /// A second call while the monitor is active is ignored, so the first handler stays in
	    /// place and only one thread is started.
	    /// </summary>
	    public static void	start_event_monitor(class_CALLBACK.LimitEventHandler handler)
	    {
		    if(monitor_activated != 0) {
			    return;
		    }
		    ev_handler = handler;
		    monitor_activated = 1;
		    thread = new Thread(new ThreadStart(MonitorThread));
		    thread.Start();
	    }
    	/// <summary>
    	/// Only clears the request flag. The thread finishes its current pass before exiting, so
    	/// poll get_active_flag to know when it has stopped.
    	/// </summary>
    	public static void	stop_event_monitor()
	    {
		    monitor_activated = 0;
	    }
        public static int get_active_flag()
        {
            return (active_flag);
        }
	    //----------------------------------------------
	    private static void MonitorThread()
	    {
		    TVLIMIT_EVENT_INFO evinfo;
		    
		    active_flag = 1;
		    EngAPI.OutLog(" <thread>  Limit Monitor Thread() start");

		    // Each pass drains the whole queue before sleeping, so a burst of events is delivered
		    // without a 5 ms gap between them.
		    while(monitor_activated == 1) {
    	        while((evinfo=get_req_queue()) != null ) {
			        ev_handler(evinfo.vid, evinfo.value, evinfo.dir);
			        evinfo.clear();
    		    }
	    	    Thread.Sleep(5);
		    }
            while ((evinfo = get_req_queue()) != null)
            {
                evinfo.clear();
            }
		    EngAPI.OutLog(" <thread>  Limit Monitor Thread() end");
		    active_flag = 0;
	    }
    }
}
