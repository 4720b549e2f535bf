using System.Runtime.InteropServices;
using System.Windows.Forms;
using System;

//	class 		WinAPI				:
namespace CYVADOR
{
    /// <summary>	
    /// 	API(Application Programming Interface) for Win32
    /// 		Win32 API's class
    /// </summary>
    public class WinAPI
    {
        #region [ Win32 API's definition ]

        /// <summary>
        /// These four overloads let wParam and lParam each be passed as an int or a pointer without
        /// casting at the call site.
        /// </summary>
        [DllImport("USER32.dll")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg,
                                                int wp, int lp);

        [DllImport("USER32.dll")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg,
                                                IntPtr wp, int lp);

        [DllImport("USER32.dll")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg,
                                                int wp, IntPtr lp);

        [DllImport("USER32.dll")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg,
                                                IntPtr wp, IntPtr lp);

        /// <summary>
        /// WaitForSingleObject returns this value when the interval elapses before the object is
        /// signaled.
        /// </summary>
        public const uint WAIT_TIMEOUT = 0x102;

        /// <summary>	
        /// 	Create Mutex
        ///  	For synchronazation among threads in a process or 
        /// 					processes in system
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern IntPtr CreateMutex(
            IntPtr attr,		// pointer to secrity attributes
            bool own,			// initial owner flag
            byte[] name			// pointer to mutex-object name
            );

        /// <summary>
        /// A named mutex is shared by every process that opens the same name, which lets it guard
        /// against a second instance. With a null name the mutex is unnamed and local to this
        /// handle.
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern IntPtr CreateMutex(
            IntPtr attr,		// pointer to secrity attributes
            bool own,			// initial owner flag
            string name			// pointer to mutex-object name
            );

        /// <summary>	
        /// 	Create Event for synchronazation
        /// 					thread in a process
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern IntPtr CreateEvent(
            Int32 security,			// pointer to security attributes 
            bool man_reset,			// flag for manual-reset event 
            bool init_state,		// flag for state event
            IntPtr evt_name			// flag for state event
            );

        /// <summary>	
        /// 	Event set
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern bool SetEvent(
            IntPtr hevent			// pointer to event object
            );

        /// <summary>
        /// A manual-reset event stays signaled until it is reset, so every waiter is released until
        /// this call.
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern bool ResetEvent(
            IntPtr hevent			// pointer to event object
            );

        /// <summary>	
        /// 	Event wait
        /// </summary>
        public static uint WaitForSingleObject(
            IntPtr h,				// object handle
            UInt64 t				// time-out interval
            )
        {
            return WaitForSingleObjectNative(h, (uint)Math.Min(t, uint.MaxValue));
        }

        [DllImport("kernel32.dll", EntryPoint = "WaitForSingleObject")]
        private static extern uint WaitForSingleObjectNative(
            IntPtr h,				// object handle
            uint t					// time-out interval
            );

        /// <summary>	
        /// 	Mutex release
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern void ReleaseMutex(
            IntPtr h				// pointer to mutex object
            );

        /// <summary>	
        ///		Close handle
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern bool CloseHandle(
            IntPtr h				// handle to closing object
            );

        [DllImport("kernel32.dll")]
        public static extern int GetLastError();

        /// <summary>
        /// Both blocks must hold at least inNumOfBytes bytes, because nothing here checks the
        /// sizes.
        /// </summary>
        [DllImport("Kernel32.Dll", EntryPoint = "RtlMoveMemory")]
        public static extern void CopyMemory(IntPtr outDest, IntPtr inSrc,
                                             uint inNumOfBytes);

        /// <summary>	
        /// 	Send BufferMessage to a Window
        /// </summary>
        public static void SendMessage(IntPtr handle, int msg, string str)
        {
            // The string is copied to unmanaged ANSI memory so the receiving window gets a char
            // pointer. It can be freed right after, because SendMessage returns only once the
            // window has handled the message.
            IntPtr ptr = Marshal.StringToCoTaskMemAnsi(str);

            SendMessage(handle, msg, ptr, 0);

            Marshal.FreeCoTaskMem(ptr);
        }

        #endregion

        #region [ User Message ID for sendMessage ]
        /// <summary>
        /// 3001 is above WM_USER (0x400 = 1024), so it does not collide with system messages.
        /// Sender and receiver must use the same value.
        /// </summary>
        public static int WM_log = 3001;
        #endregion
    }
}
