/*
 * Thin wrappers over the HSMS functions that report the S9Fx information and status and that turn
 * collection on or off. TS9Fx_INFO is laid out sequentially so that it can be passed by reference
 * to HSMS.get_s9fx_list.
 */
using System.Runtime.InteropServices;

namespace CYVADOR
{
    public class class_S9Fx_poll
    {
        [StructLayout(LayoutKind.Sequential)]
        public struct TS9Fx_INFO
        {
            /// <summary>
            /// ByValArray stores the arrays inline at fixed lengths of 20 and 4 bytes. A managed
            /// array that is assigned to these fields must have at least that many elements when it
            /// is marshalled out.
            /// </summary>
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 20)]
            public byte[] datetime; //TIMESTAMP[16]
            public int rs_code;
            public int stream;
            public int function;
            public int p_stream;
            public int p_function;
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 4)]
            public byte[] p_sybt;   //sybt[4]
        };

        public static int get_S9Fx_info(ref TS9Fx_INFO info)
        {
            // Returns the result of HSMS.get_s9fx_list unchanged.
            int ret = HSMS.get_s9fx_list(ref info);
            return ret;
        }

        public static void get_s9fx_status(ref int mode, ref int state, ref int count)
        {
            HSMS.get_s9fx_status(ref mode, ref state, ref count);
            return;
        }

        public static void enable_s9fx_collection()
        {
            HSMS.enable_s9fx_collection();
            return;
        }

        public static void disable_s9fx_collection()
        {
            HSMS.disable_s9fx_collection();
            return;
        }

    }
}
