/*
 * Hands received messages to an application handler on a background thread. pass_recv_msg
 * deep-copies the message, marshals the copy into an unmanaged block, and queues that pointer with
 * its transaction ID. PollPassThread rebuilds the message, calls the handler set by
 * set_ev_handler, and frees both the block and the copied buffer. Messages wait in the queue while
 * no handler is set. When the thread is stopped, it releases each pending transaction ID through
 * HSMS.D_FreeTrid and frees the message buffers instead of delivering them.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    public class class_MsgPassPri
    {
        public struct TMSG_QUEUE_INFO
        {
            public uint trid;
            public IntPtr smsg;
            public IntPtr prmsg;
            public CallbackDefault callback;
        }
        /// <summary>
        /// Queue.Synchronized makes each single Enqueue, Dequeue and Count call thread-safe.
        /// </summary>
        private static Queue pass_app_list = Queue.Synchronized(new Queue(128));
        private static int stop_req_flag = 0;
        private static int active_flag = 0;
        private static System.Threading.Thread thread_pass;
        private static class_CALLBACK.DshMsgPollEventHandler ev_handler;
        /////////////////////
        public static int any_pass_app_list_queue()
        {
            return pass_app_list.Count;
        }
        public static void pass_recv_msg(ref DSHMSG smsg, uint trid)
        {
            TMSG_QUEUE_INFO msg_info = new TMSG_QUEUE_INFO();
            DSHMSG tr_smsg=new DSHMSG();
            // The copy owns its own buffer, so the caller can free smsg as soon as this method
            // returns.
            HSMS_LIB.copy_DSHMSG(ref tr_smsg, smsg);
            // The block is sized by the DSHMSG layout and holds only the struct; its buffer
            // pointer refers to the copied data.
            IntPtr ptr=DSH_Malloc.AllocMem(Marshal.SizeOf(smsg),1500);
            Marshal.StructureToPtr(tr_smsg, ptr, false);

            msg_info.smsg = ptr;
            msg_info.trid = trid;
            pass_app_list.Enqueue(msg_info);
        }
        /////////////////////////////////////////////
        public delegate int CallbackDefault(int end_status,uint upara);

        public static void start_recv_req_thread()
        {
            thread_pass = new System.Threading.Thread(new System.Threading.ThreadStart(PollPassThread));
            thread_pass.Start();
        }
        public static void stop_recv_req_thread()
        {
            stop_req_flag = 1;
            // Sleeps briefly but does not wait for the thread to end; get_active_flag reports when
            // it has finished.
            System.Threading.Thread.Sleep(10);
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
            active_flag = 1;
            CYVADOR.EngAPI.OutLog(" <thread>  PollPassThread() start");
            TMSG_QUEUE_INFO msg_info;
            DSHMSG smsg;
            while (stop_req_flag == 0)
            {
                while (true)
                {
                    if (ev_handler == null) break;
                    if (pass_app_list.Count == 0) break;
                    msg_info= new TMSG_QUEUE_INFO();
                    msg_info = (TMSG_QUEUE_INFO)pass_app_list.Dequeue();
                    smsg = new DSHMSG();
                    smsg = (DSHMSG)Marshal.PtrToStructure(msg_info.smsg, typeof(DSHMSG));
                    if (ev_handler == null) break;
                    ev_handler(msg_info.trid,ref smsg);
                    // The handler gets smsg by reference, so the buffer freed next is whatever
                    // smsg.buffer holds after the handler returns.
                    DSH_Malloc.FreeMemory(msg_info.smsg);
                    HSMS_LIB.free_DSHMSG(ref smsg);
                }
                System.Threading.Thread.Sleep(5);
            }
            while (pass_app_list.Count > 0)
            {
                msg_info = new TMSG_QUEUE_INFO();
                msg_info=(TMSG_QUEUE_INFO)pass_app_list.Dequeue();
                // Undelivered messages give up their transaction IDs.
                HSMS.D_FreeTrid((int)msg_info.trid);
                smsg = new DSHMSG();
                smsg = (DSHMSG)Marshal.PtrToStructure(msg_info.smsg, typeof(DSHMSG));
                free_TMSG_QUEUE_INFO(msg_info);
            }
            // Resetting the handler and the flag lets start_recv_req_thread run the thread again;
            // a new handler must be set before anything is delivered.
            ev_handler = null;
            stop_req_flag = 0;
            CYVADOR.EngAPI.OutLog(" <thread>  PollPassThread() end");
            active_flag = 0;
        }
        public static int CheckMsgPassQueueList()
        {
            if (pass_app_list.Count > 0)
                return 1;
            else
                return 0;
        }

        public static int GetSecsPassMsgReq(ref TMSG_QUEUE_INFO msg_info)
        {
            if( pass_app_list.Count == 0 ) return 0;
            // Ownership of msg_info.smsg and the message buffer it refers to passes to the caller.
            msg_info = (TMSG_QUEUE_INFO)pass_app_list.Dequeue();

            return 1;
        }
        public static void free_TMSG_QUEUE_INFO(TMSG_QUEUE_INFO msg_info)
        {
            DSHMSG smsg;
            smsg = new DSHMSG();
            // Rebuilds the struct from the stored pointer to reach its buffer. It frees that
            // message buffer, and the block at msg_info.smsg is left as is.
            smsg = (DSHMSG)Marshal.PtrToStructure(msg_info.smsg, typeof(DSHMSG));
            HSMS_LIB.free_DSHMSG(ref smsg);
        }
	} // class class_MsgPassPri {
}
