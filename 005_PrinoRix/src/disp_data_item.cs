/*
 * Renders one SECS data item held in unmanaged memory as log text. disp_item_data copies size
 * elements from dptr into a managed array chosen by format, turns each element into its decimal
 * text, and writes a header line, the value lines and a blank line through OutLog. Every format
 * case follows the same pattern: copy, reinterpret the bits if needed, then format with a break
 * after every sixteenth value. The buffers are local to each call, so nothing is shared between
 * calls.
 */
using System;
using System.Runtime.InteropServices;
using PrinoRix;
using CYVADOR;

namespace PrinoRix
{
    public class disp_data_item
    {
        /// <summary>
        /// dptr must point to at least size elements of the type that format names. size is an
        /// element count, not a byte count, and must not exceed 512, the length of every buffer, or
        /// Marshal.Copy throws. A format with no matching case falls to default, which leaves
        /// str_fmt empty and the value line as only the four-space lead-in.
        /// </summary>
        public static void disp_item_data(IntPtr   dptr,
                        int     format,
                        int     size)
        {
            
            byte[]                  cha_data = new byte[512];
            sbyte[]                 scha_data = new sbyte[512];
            ushort[]                usi_data = new ushort[512];
            short[]                 si_data = new short[512];
            uint[]                  ui_data = new uint[512];
            int[]                   i_data = new int[512];
            ulong[]                 ul_data = new ulong[512];
            long[]                  l_data = new long[512];
            float[]                 f_data = new float[512];
            double[]                d_data = new double[512];
            bool[]                  b_data = new bool[512];
            string str_fmt =        "";
            // Starts with four spaces so the first value row is indented like the rows that follow
            // each break.
            string str_value =      "    ";
            string str_tmp;

            int i;

            switch (format)
            {
                case HSMS.SECS_FMT_BIN:
                    str_fmt = "B";
                    // Binary bytes are printed as unsigned decimals, so 0x0A prints as 10, not in
                    // hex.
                    Marshal.Copy(dptr, cha_data, 0, size);
                    for (i = 0; i < size; i++)
                    {
                        str_value += cha_data[i].ToString();
                        str_value += " ";
                        // Ends a row after every sixteenth value. With size 20, values 0-15 go on
                        // the first row, then a CRLF plus four spaces follows, and values 16-19 go
                        // on the second row. Every value keeps its trailing space, so each row
                        // ends with one.
                        if( (i+1) % 16 == 0)
                        {
                            str_value += "\r\n    ";
                        }
                    }
                    break;
                case HSMS.SECS_FMT_u1:
                    str_fmt = "U1";
                    Marshal.Copy(dptr, cha_data, 0, size);
                    for (i = 0; i < size; i++)
                    {
                        str_value += cha_data[i].ToString();
                        str_value += " ";
                        if( (i+1) % 16 == 0)
                        {
                            str_value += "\r\n    ";
                        }
                    }
                    break;
                case HSMS.SECS_FMT_i1:
                    str_fmt = "I1";
                    Marshal.Copy(dptr, cha_data, 0, size);
                    // Marshal.Copy has no sbyte overload, so the bytes are read first and then
                    // reinterpreted as signed by a raw block copy; a byte of 255 prints as -1.
                    Buffer.BlockCopy(cha_data, 0, scha_data, 0, size);
                    for (i = 0; i < size; i++)
                    {
                        str_value += scha_data[i].ToString();
                        str_value += " ";
                        if( (i+1) % 16 == 0)
                        {
                            str_value += "\r\n    ";
                        }
                    }
                    break;
                case HSMS.SECS_FMT_u2:
                    str_fmt = "U2";
                    Marshal.Copy(dptr, si_data, 0, size);
                    // Marshal.Copy has no ushort overload, so the values are read as short and
                    // size*2 bytes are moved into ushort; a short of -1 prints as 65535. The byte
                    // count must be size times the element width, or only part of the array is
                    // converted.
                    Buffer.BlockCopy(si_data, 0, usi_data, 0, size * 2);
                    for (i = 0; i < size; i++)
                    {
                        str_value += usi_data[i].ToString();
                        str_value += " ";
                        if( (i+1) % 16 == 0)
                        {
                            str_value += "\r\n    ";
                        }
                    }
                    break;
                case HSMS.SECS_FMT_i2:
                    str_fmt = "I2";
                    Marshal.Copy(dptr, si_data, 0, size);
                    for (i = 0; i < size; i++)
                    {
                        str_value += si_data[i].ToString();
                        str_value += " ";
                        if( (i+1) % 16 == 0)
                        {
                            str_value += "\r\n    ";
                        }
                    }
                    break;
                case HSMS.SECS_FMT_u4:
                    str_fmt = "U4";
                    Marshal.Copy(dptr, i_data, 0, size);
                    // U4 reads through int[] and moves size*4 bytes into uint[], so an int of -2
                    // prints as 4294967294.
                    Buffer.BlockCopy(i_data, 0, ui_data, 0, size * 4);
                    for (i = 0; i < size; i++)
                    {
                        str_value += ui_data[i].ToString();
                        str_value += " ";
                        if( (i+1) % 16 == 0)
                        {
                            str_value += "\r\n    ";
                        }
                    }
                    break;
                case HSMS.SECS_FMT_i4:
                    str_fmt = "I4";
                    Marshal.Copy(dptr, i_data, 0, size);
                    for (i = 0; i < size; i++)
                    {
                        str_value += i_data[i].ToString();
                        str_value += " ";
                        if( (i+1) % 16 == 0)
                        {
                            str_value += "\r\n    ";
                        }
                    }
                    break;
                case HSMS.SECS_FMT_u8:
                    str_fmt = "U8";
                    Marshal.Copy(dptr, l_data, 0, size);
                    // U8 uses the same step through long[], moving size*8 bytes into ulong[].
                    Buffer.BlockCopy(l_data, 0, ul_data, 0, size * 8);
                    for (i = 0; i < size; i++)
                    {
                        str_value += ul_data[i].ToString();
                        str_value += " ";
                        if( (i+1) % 16 == 0)
                        {
                            str_value += "\r\n    ";
                        }
                    }
                    break;
                case HSMS.SECS_FMT_i8:
                    str_fmt = "I8";
                    Marshal.Copy(dptr, l_data, 0, size);
                    for (i = 0; i < size; i++)
                    {
                        str_value += l_data[i].ToString();
                        str_value += " ";
                        if( (i+1) % 16 == 0)
                        {
                            str_value += "\r\n    ";
                        }
                    }
                    break;
                case HSMS.SECS_FMT_f4:
                    str_fmt = "F4";
                    Marshal.Copy(dptr, f_data, 0, size);
                    for (i = 0; i < size; i++)
                    {
                        str_value += f_data[i].ToString();
                        str_value += " ";
                        if( (i+1) % 16 == 0)
                        {
                            str_value += "\r\n    ";
                        }
                    }
                    break;
                case HSMS.SECS_FMT_f8:
                    str_fmt = "F8";
                    Marshal.Copy(dptr, d_data, 0, size);
                    str_value = "";
                    for (i = 0; i < size; i++)
                    {
                        str_value += d_data[i].ToString();
                        str_value += " ";
                        if( (i+1) % 16 == 0)
                        {
                            str_value += "\r\n    ";
                        }
                    }
                    break;
                case HSMS.SECS_FMT_BOOLEAN:
                    str_fmt = "BOOLEAN";
                    // Each boolean element is printed as its raw byte value, not as True or False.
                    Marshal.Copy(dptr, cha_data, 0, size);
                    for (i = 0; i < size; i++)
                    {
                        str_value += cha_data[i].ToString();
                        str_value += " ";
                        if( (i+1) % 16 == 0)
                        {
                            str_value += "\r\n    ";
                        }
                    }
                    break;
                default:
                    break;

            }

            // Pads the format name to ten characters so the "value :" labels line up; "U4" becomes
            // "U4" followed by eight spaces.
            str_tmp = "    " + str_fmt.PadRight(10) + "value : ";
            OutLog( str_tmp);
            OutLog( str_value);
            OutLog( "");

        }

        /// <summary>
        /// Unlike the other display classes, which write through DshLog.log, this output goes to
        /// formMain.fm.OutLog with a newline appended.
        /// </summary>
        private static void OutLog( string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

    }
}
