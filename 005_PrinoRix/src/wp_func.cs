/*
 * Receives the messages that DshWpInfo.send_wp_msg queues. wait_msg polls a worker's queue every
 * 10 ms until a pointer arrives or abort_flag turns nonzero, takes it off the queue under a lock
 * on syncObject, copies the DSH_WP_MSG out of unmanaged memory and frees the buffer.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Collections.Concurrent;
using System.Threading;



namespace PrinoRix
{
    public class wp_func
    {
        private static object syncObject = new object();

        private static void get_mutex()
        {
            Monitor.Enter(syncObject);
        }

        public static void rls_mutex()
        {
            Monitor.Exit(syncObject);
        }

        /// <summary>
        /// Returns 0 with wp_info filled in, or -1 on abort. A message taken off the queue after
        /// abort is freed and dropped, so the caller never frees buffers itself.
        /// </summary>
        public static int wait_msg(ref int abort_flag, ref Queue<IntPtr> msg_queue, ref DshWpInfo.DSH_WP_MSG wp_info)
        {
            IntPtr data_ptr = IntPtr.Zero;

            while (abort_flag == 0)
            {
                if (msg_queue.Count > 0)
                    break;
                Thread.Sleep(10);
            }
            if (msg_queue.Count == 0)
                return -1;
            get_mutex();
            data_ptr = msg_queue.Dequeue();
            rls_mutex();

            if (abort_flag != 0)
            {
                Marshal.FreeCoTaskMem(data_ptr);
                return -1;
            }

            wp_info = (DshWpInfo.DSH_WP_MSG)Marshal.PtrToStructure(data_ptr, typeof(DshWpInfo.DSH_WP_MSG));
            Marshal.FreeCoTaskMem(data_ptr);

            return 0;
        }

    }


}
