/*
 * Reads one value from unmanaged memory into typed public fields, with the format code deciding
 * which. ptr_to_value first clears every field, then returns if the pointer is zero, or else fills
 * the field or fields for fmt. The fmt values are DSH_ConstDef constants; an unmatched code leaves
 * everything cleared. An instance can be reused by calling ptr_to_value again.
 */
using System;
using System.Runtime.InteropServices;

namespace CalvoNor
{
    public class DshPtrToData
    {
        /// <summary>
        /// After a read, only the field or fields for the last format hold data; the rest are zero,
        /// false or "".
        /// </summary>
        public SByte int_8;
        public Byte uint_8;

        public Int16 int_16;
        public UInt16 uint_16;

        public Int32 int_32;
        public UInt32 uint_32;

        public Int64 int_64;
        public UInt64 uint_64;

        public float f_32;
        public double f_64;

        public bool b_bool;

        public string s_str;

        public DshPtrToData() { }

        public DshPtrToData (IntPtr ptr, int fmt)
        {
            ptr_to_value(ptr, fmt);
        }

        public void ptr_to_value(IntPtr ptr, int fmt)
        {
            // Resetting first stops a value from an earlier read showing through in another field.
            int_8 = 0;
            uint_8 = 0;
            b_bool = false;
            int_16 = 0;
            uint_16 = 0;
            int_32 = 0;
            uint_32 = 0;
            int_64 = 0;
            uint_64 = 0;
            f_32 = 0;
            f_64 = 0;
            s_str = "";

            if (ptr == IntPtr.Zero)
                return;

            switch (fmt)
            {
                case DSH_ConstDef.D_L:
                    // Only the first of the two slots is copied, giving one 32-bit value.
                    int[] i_ptr = new int[2];
                    Marshal.Copy(ptr, i_ptr, 0, 1);
                   
                    int_32 = i_ptr[0];
                    break;

                // For byte 0xFF, D_U1s sets uint_8 to 255 and int_8 to -1, D_B does the same, and
                // D_I1s sets only int_8 to -1, leaving uint_8 at 0.
                case DSH_ConstDef.D_B:
                case DSH_ConstDef.D_I1s:
                case DSH_ConstDef.D_U1s:
                    Byte[] u_ptr = new Byte[1];
                    Marshal.Copy(ptr, u_ptr, 0, 1);

                    if (fmt == DSH_ConstDef.D_U1s)
                        uint_8 = u_ptr[0];

                    if (fmt == DSH_ConstDef.D_B)
                    {
                        uint_8 = u_ptr[0];
                        int_8 = (SByte)uint_8;
                        break;
                    }
                    int_8 = (SByte)u_ptr[0];
                    break;
                    
                case DSH_ConstDef.D_Boolean:
                    u_ptr = new Byte[1];
                    Marshal.Copy(ptr, u_ptr, 0, 1);

                    // Any nonzero byte counts as true, so 0x02 gives true.
                    if (u_ptr[0] == 0)
                        break;

                    b_bool = true;
                    break;

                case DSH_ConstDef.D_I2s:
                case DSH_ConstDef.D_U2s:
                    Int16[] s_ptr = new Int16[1];
                    Marshal.Copy(ptr, s_ptr, 0, 1);

                    if (fmt == DSH_ConstDef.D_I2s)
                        int_16 = s_ptr[0];

                    else
                        uint_16 = (UInt16)s_ptr[0];
                    break;

                case DSH_ConstDef.D_I4s:
                case DSH_ConstDef.D_U4s:
                    int[] l_ptr = new int[1];
                    Marshal.Copy(ptr, l_ptr, 0, 1);

                    if (fmt == DSH_ConstDef.D_I4s)
                        int_32 = l_ptr[0];

                    else
                        uint_32 = (UInt32)l_ptr[0];
                    break;

                case DSH_ConstDef.D_I8s:
                case DSH_ConstDef.D_U8s:
                    Int64[] ls_ptr = new Int64[1];
                    Marshal.Copy(ptr, ls_ptr, 0, 1);

                    if (fmt == DSH_ConstDef.D_I8s)
                        int_64 = ls_ptr[0];

                    else
                        uint_64 = (UInt64)ls_ptr[0];

                    break;

                case DSH_ConstDef.D_F4s:
                    float[] f_ptr = new float[1];
                    Marshal.Copy(ptr, f_ptr, 0, 1);

                    f_32 = f_ptr[0];
                    break;

                case DSH_ConstDef.D_F8s:
                    double[] d_ptr = new double[1];
                    Marshal.Copy(ptr, d_ptr, 0, 1);

                    f_64 = d_ptr[0];
                    break;

                case DSH_ConstDef.D_A:
                case DSH_ConstDef.D_J:
                    // Reads bytes up to the first null as an ANSI string, so the memory must hold
                    // a terminator.
                    s_str = Marshal.PtrToStringAnsi(ptr);
                    break;
            }
        }
    }
}
