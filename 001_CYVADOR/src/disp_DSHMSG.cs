/*
 * Writes a readable dump of a DSHMSG to the engine log, one line per item, when the display flag
 * is on. disp_msg_detail starts item reading through HSMS and then loops on rmsg.next, passing
 * each item to a disp_ helper. Each helper reads the item through an HSMS getter and appends its
 * text to that iteration's line buffer. Nesting is tracked in the shared statics level and L_n: a
 * list with children opens a new level that holds its child count, and ck_level counts each
 * finished item down and appends the closing " >" markers. The loop stops on the end code or on
 * any unknown code.
 */
using System;

namespace CYVADOR
{
    public class disp_DSHMSG
    {
        /// <summary>
        /// Remaining child count of each open list, indexed by nesting level; disp_msg_detail
        /// stores counts at index 1 and deeper and grows the array when nesting goes past its
        /// length.
        /// </summary>
        private static int[] L_n = new int[64];
        /// <summary>
        /// Gate checked by disp_msg_detail after item reading is initialised; while false, nothing
        /// is logged.
        /// </summary>
        private static bool DISP_FLAG = false;
        /// <summary>
        /// 262144 bytes; the numeric helpers divide it by 256 to get 1024-element arrays, and the
        /// byte buffer for B items uses it whole.
        /// </summary>
        private const int ITEM_BUFF_SIZE = 256*1024;

        private const string S_MSG = "send";
        private const string R_MSG = "recv";

        /// <summary>
        /// Item codes compared against rmsg.next in disp_msg_detail's switch; ITEM_MSG_END stops
        /// the loop, and a code not listed here is logged as an item error.
        /// </summary>
        private const int ITEM_L = 0;
        private const int ITEM_B = 8;
        private const int ITEM_BOOLEAN = 9;
        private const int ITEM_A = 16;
        private const int ITEM_J = 17;
        private const int ITEM_I8 = 24;
        private const int ITEM_I1 = 25;
        private const int ITEM_I2 = 26;
        private const int ITEM_I4 = 28;
        private const int ITEM_F8 = 32;
        private const int ITEM_F4 = 36;
        private const int ITEM_U8 = 40;
        private const int ITEM_U1 = 41;
        private const int ITEM_U2 = 42;
        private const int ITEM_U4 = 44;
        private const int ITEM_MSG_END = 61;

        /// <summary>
        /// Current list depth, 0 outside any list; the helpers read it for indentation, and only
        /// disp_msg_detail and ck_level change it.
        /// </summary>
        private static int level = 0;   // Level of L Section  //

        /// <summary>
        /// Has an empty body, so wrapping make_indent calls discards the return value; the
        /// indentation still reaches msg_str because make_indent writes through its ref parameter.
        /// </summary>
        private static void PutLog(string str)
        {
        }

        private static void OutLog(string str)
        {
            EngAPI.OutLog(str);
        }

        /// <summary>
        /// Appends two spaces per level to the caller's string and also returns it, so n = 3 adds
        /// six spaces; n of zero or less adds nothing.
        /// </summary>
        private static string make_indent(int n, ref string msg_str)
        {
            for (; n > 0; n--)
            {
                msg_str = msg_str + "  ";
            }
            return(msg_str);
        }

        /// <summary>
        /// Called once per finished item; it counts down the current list and, when that list has
        /// no children left, steps out one level and appends an indented " &gt;" to the same line.
        /// Example: L[2] holding L[1] holding A. A brings L_n[2] to 0, so level becomes 1, "
        /// &gt;" is added, and the recursion brings L_n[1] to 1. The next item brings L_n[1] to 0,
        /// level becomes 0 and " &gt;" is added.
        /// </summary>
        private static void ck_level(ref string str)
        {
            string dstr = "";
            // Guards the L_n index against a negative level.
            if (level < 0)  return;
            L_n[level]--;
            if (L_n[level] == 0)
            {
                level--;
                dstr = make_indent(level, ref dstr);
                str = str + dstr + " >";
                // A closed list is itself one finished child of its parent, so the parent's count
                // is decremented too; this cascades until a list still has children or level 0 is
                // reached.
                if (level > 0) ck_level(ref str);
            }
        }


        /// <summary>
        /// s_r_msg is only placed in the header line, as in the "send"/"recv" texts; rmsg is
        /// consumed item by item through the HSMS getters.
        /// </summary>
        public static void disp_msg_detail(ref DSHMSG rmsg, string s_r_msg)
        {
            // DISP-MSG 
            string dstr;
            int end_flag, r;

            // Runs before the flag check, so the init call is made even when no output is
            // produced.
            HSMS.D_InitItemGet(ref rmsg);

            if (DISP_FLAG == false)
            {
                return;
            }
            // For stream 1, function 3 and "send" this logs " S1F3  send length=" followed by
            // rmsg.length.
            OutLog(" S" + rmsg.stream + "F" + rmsg.function + "  " + s_r_msg +
                        " length=" + rmsg.length);

            end_flag = 0;
            // level restarts at 0 for every message; L_n keeps old values, but each count is
            // overwritten when its list opens.
            level = 0;
            while (end_flag == 0)
            {
                dstr = "";
                switch (rmsg.next)
                {
                    case ITEM_L:
                        // r > 0 opens a level holding r children. An empty list (r == 0) was
                        // already closed by disp_L, so it counts at once as a finished child of
                        // its parent. A negative r changes no counters.
                        r = disp_L(ref rmsg, ref dstr);
                        if (r > 0)
                        {
                            level++;
                            if (level >= L_n.Length)
                            {
                                // Doubles the array, so reaching level 64 with the initial 64
                                // slots grows it to 128; Math.Max keeps the new size above level
                                // in any case.
                                Array.Resize(ref L_n, Math.Max(L_n.Length * 2, level + 1));
                            }
                            L_n[level] = r;
                        }
                        else if (r == 0)
                        {
                            ck_level(ref dstr);
                        }
                        break;
                    case ITEM_B:
                        disp_B(ref rmsg, ref dstr);
                        ck_level(ref dstr);
                        break;
                    case ITEM_A:
                        disp_A(ref rmsg, ref dstr);
                        ck_level(ref dstr);
                        break;
                    case ITEM_J:
                        disp_J(ref rmsg, ref dstr);
                        ck_level(ref dstr);
                        break;
                    case ITEM_BOOLEAN:
                        disp_BOOL(ref rmsg, ref dstr);
                        ck_level(ref dstr);
                        break;
                    case ITEM_I1:
                        disp_I1(ref rmsg, ref dstr);
                        ck_level(ref dstr);
                        break;
                    case ITEM_I2:
                        disp_I2(ref rmsg, ref dstr);
                        ck_level(ref dstr);
                        break;
                    case ITEM_I4:
                        disp_I4(ref rmsg, ref dstr);
                        ck_level(ref dstr);
                        break;
                    case ITEM_I8:
                        disp_I8(ref rmsg, ref dstr);
                        ck_level(ref dstr);
                        break;
                    case ITEM_U1:
                        disp_U1(ref rmsg, ref dstr);
                        ck_level(ref dstr);
                        break;
                    case ITEM_U2:
                        disp_U2(ref rmsg, ref dstr);
                        ck_level(ref dstr);
                        break;
                    case ITEM_U4:
                        disp_U4(ref rmsg, ref dstr);
                        ck_level(ref dstr);
                        break;
                    case ITEM_U8:
                        disp_U8(ref rmsg, ref dstr);
                        ck_level(ref dstr);
                        break;
                    case ITEM_F4:
                        disp_F4(ref rmsg, ref dstr);
                        ck_level(ref dstr);
                        break;
                    case ITEM_F8:
                        disp_F8(ref rmsg, ref dstr);
                        ck_level(ref dstr);
                        break;
                    // The end code leaves dstr empty, so the final OutLog of the loop writes an
                    // empty line.
                    case ITEM_MSG_END:
                        end_flag = 1;
                        break;
                    default:
                        // The unknown code value is logged and reading stops, since the item's
                        // length is not known and the rest of the message cannot be walked.
                        dstr = " ItemError " + rmsg.next.ToString();
                        end_flag = 1;
                        break;
                }
                // One log line per item; closing markers from ck_level end up on the line of the
                // item that completed the list.
                OutLog(dstr);
            }
        }

        /// <summary>
        /// Reads the list header with no buffer (IntPtr.Zero, size 0) and returns the getter's
        /// result, which disp_msg_detail uses as the child count. The line is written at the
        /// parent's indentation, because level is raised only after this returns.
        /// </summary>
        private static int disp_L(ref DSHMSG rmsg, ref string msg_str)
        {
            int r;
            r = HSMS.D_GetItem(ref rmsg, rmsg.next, IntPtr.Zero, 0);

            PutLog(make_indent(level, ref msg_str));

            msg_str = msg_str + " <L " + r.ToString();
            // An empty list has no children to count down, so it is closed on its own line here.
            if (r == 0)
            {
                PutLog(make_indent(level, ref msg_str));
                msg_str = msg_str + " >";
            }
            return (r);
        }

        private static void disp_B(ref DSHMSG rmsg, ref string msg_str)
        {
            // Managed buffer of the full 262144 bytes, pinned for the call by passing data[0] by
            // ref.
            byte[] data = new byte[ITEM_BUFF_SIZE];
            int i;

            int r = HSMS.D_GetItem_B(ref rmsg, rmsg.next, ref data[0], ITEM_BUFF_SIZE);

            PutLog(make_indent(level, ref msg_str));

            // Three bytes 1, 2, 3 give " <B[3] = 1,2,3>".
            if (r == 0) // データなしの場合 
            {
                msg_str = msg_str + " <B[0]>";
            }
            else if (r > 0)
            {
                string dstr = " <B[" + r.ToString() + "] = ";
                for (i = 0; i < r; i++)
                {
                    if (i > 0) dstr = dstr + ",";
                    dstr = dstr + data[i].ToString();
                }
                msg_str = msg_str + dstr + ">";
            }
            else
            {
                msg_str = "ITEM_B get error";
            }
        }

        private static void disp_BOOL(ref DSHMSG rmsg, ref string msg_str)
        {
            // 1024 bytes; each value is printed as its raw byte number, so 0 and 1 appear rather
            // than True/False.
            byte[] data = new byte[ITEM_BUFF_SIZE / 256];
            int i;

            int r = HSMS.D_GetItem_BOOL(ref rmsg, rmsg.next, ref data[0], ITEM_BUFF_SIZE / 256);

            PutLog(make_indent(level, ref msg_str));

            if (r == 0) // データなしの場合 
            {
                msg_str = msg_str + " <BOOL[0]>";
            }
            else if (r > 0)
            {
                string dstr = " <BOOL[" + r.ToString() + "] = ";
                for (i = 0; i < r; i++)
                {
                    if (i > 0) dstr = dstr + ",";
                    dstr = dstr + data[i].ToString();
                }
                msg_str = msg_str + dstr + ">";
            }
            else
            {
                msg_str = "ITEM_BOOL get error";
            }
        }

        private static void disp_A(ref DSHMSG rmsg, ref string msg_str)
        {
            // Unmanaged buffer one byte larger than the read limit, leaving room for the
            // terminator written below; it is freed at the end of this method on every path.
            IntPtr data = DSH_Malloc.AllocMem(ITEM_BUFF_SIZE + 1, 9080);

            int r = HSMS.D_GetItem(ref rmsg, rmsg.next, data, ITEM_BUFF_SIZE);

            PutLog(make_indent(level, ref msg_str));

            if (r == 0) // データなしの場合 
            {
                msg_str = " <A[0]>";
            }
            else if (r > 0)
            {
                // Writes a zero byte at offset r so PtrToStringAnsi stops there. It also stops at
                // any earlier zero byte inside the text, so the loop pads with spaces back to r
                // characters. For example, 5 bytes "AB", 0, "CD" print as "AB   ".
                System.Runtime.InteropServices.Marshal.WriteByte(data, r, 0);
                string dstr = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(data);
                while (dstr.Length < r)
                {
                    dstr = dstr + " ";
                }
                msg_str = msg_str + " <A[" + r.ToString() + "] = \"" + dstr + "\">";
            }
            else
            {
                msg_str = msg_str + " ITEM_A get error";
            }
            DSH_Malloc.FreeMemory(data);
        }

        private static void disp_J(ref DSHMSG rmsg, ref string msg_str)
        {
            // Same read, terminate, pad and free steps as disp_A, with its own unmanaged buffer.
            IntPtr data = DSH_Malloc.AllocMem(ITEM_BUFF_SIZE + 1, 9081);

            int r = HSMS.D_GetItem(ref rmsg, rmsg.next, data, ITEM_BUFF_SIZE);

            PutLog(make_indent(level, ref msg_str));

            if (r == 0) // データなしの場合 
            {
                msg_str = " <J[0]>";
            }
            else if (r > 0)
            {
                System.Runtime.InteropServices.Marshal.WriteByte(data, r, 0);
                string dstr = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(data);
                while (dstr.Length < r)
                {
                    dstr = dstr + " ";
                }
                msg_str = msg_str + " <J[" + r.ToString() + "] = \"" + dstr + "\">";
            }
            else
            {
                msg_str = msg_str + " ITEM_A get error";
            }
            DSH_Malloc.FreeMemory(data);
        }

        private static void disp_I1(ref DSHMSG rmsg, ref string msg_str)
        {
            // 1024 bytes; each value is cast to sbyte, so a stored 255 prints as -1.
            byte[] data = new byte[ITEM_BUFF_SIZE/ 256];
            int i;

            int r = HSMS.D_GetItem_I1(ref rmsg, rmsg.next, ref data[0], ITEM_BUFF_SIZE / 256);

            PutLog(make_indent(level, ref msg_str));

            if (r == 0) // データなしの場合 
            {
                msg_str = " <I1[0]>";
            }
            else if (r > 0)
            {
                string dstr = " <I1[" + r.ToString() + "] = ";
                for (i = 0; i < r; i++)
                {
                    if (i > 0) dstr = dstr + ",";
                    dstr = dstr + ((sbyte)data[i]).ToString();
                }
                msg_str = msg_str + dstr + ">";
            }
            else
            {
                msg_str = msg_str + "ITEM_I1 get error";
            }
        }

        private static void disp_I2(ref DSHMSG rmsg, ref string msg_str)
        {
            // 1024 Int16 values take 2048 bytes, which is the ITEM_BUFF_SIZE / 128 passed as the
            // size.
            Int16[] data = new Int16[ITEM_BUFF_SIZE / 256];
            int i;

            int r = HSMS.D_GetItem_I2(ref rmsg, rmsg.next, ref data[0], ITEM_BUFF_SIZE / 128);

            PutLog(make_indent(level, ref msg_str));

            if (r == 0) // データなしの場合 
            {
                msg_str = " <I2[0]>";
            }
            else if (r > 0)
            {
                string dstr = " <I2[" + r.ToString() + "] = ";
                for (i = 0; i < r; i++)
                {
                    if (i > 0) dstr = dstr + ",";
                    dstr = dstr + data[i].ToString();
                }
                msg_str = msg_str + dstr + ">";
            }
            else
            {
                msg_str = msg_str + "ITEM_I2 get error";
            }
        }

        private static void disp_I4(ref DSHMSG rmsg, ref string msg_str)
        {
            // 1024 Int32 values take 4096 bytes, which is the ITEM_BUFF_SIZE / 64 passed as the
            // size.
            Int32[] data = new Int32[ITEM_BUFF_SIZE / 256];
            int i;

            int r = HSMS.D_GetItem_I4(ref rmsg, rmsg.next, ref data[0], ITEM_BUFF_SIZE / 64);

            PutLog(make_indent(level, ref msg_str));

            if (r == 0) // データなしの場合 
            {
                msg_str = " <I4[0]>";
            }
            else if (r > 0)
            {
                string dstr = " <I4[" + r.ToString() + "] = ";
                for (i = 0; i < r; i++)
                {
                    if (i > 0) dstr = dstr + ",";
                    dstr = dstr + data[i].ToString();
                }
                msg_str = msg_str + dstr + ">";
            }
            else
            {
                msg_str = msg_str + "ITEM_I4 get error";
            }
        }

        private static void disp_I8(ref DSHMSG rmsg, ref string msg_str)
        {
            // 1024 Int64 values take 8192 bytes, which is the ITEM_BUFF_SIZE / 32 passed as the
            // size.
            Int64[] data = new Int64[ITEM_BUFF_SIZE / 256];
            int i;

            int r = HSMS.D_GetItem_I8(ref rmsg, rmsg.next, ref data[0], ITEM_BUFF_SIZE / 32);

            PutLog(make_indent(level, ref msg_str));

            if (r == 0) // データなしの場合 
            {
                msg_str = msg_str + " <I8[0]>";
            }
            else if (r > 0)
            {
                string dstr = " <I8[" + r.ToString() + "] = ";
                for (i = 0; i < r; i++)
                {
                    if (i > 0) dstr = dstr + ",";
                    dstr = dstr + data[i].ToString();
                }
                msg_str = msg_str + dstr + ">";
            }
            else
            {
                msg_str = msg_str + "ITEM_I8 get error";
            }
        }

        private static void disp_U1(ref DSHMSG rmsg, ref string msg_str)
        {
            // Same 1024-byte buffer as I1, but printed unsigned, so values run from 0 to 255.
            byte[] data = new byte[ITEM_BUFF_SIZE / 256];
            int i;

            int r = HSMS.D_GetItem_U1(ref rmsg, rmsg.next, ref data[0], ITEM_BUFF_SIZE / 256);

            PutLog(make_indent(level, ref msg_str));

            if (r == 0) // データなしの場合 
            {
                msg_str = msg_str + " <U1[0]>";
            }
            else if (r > 0)
            {
                string dstr = " <U1[" + r.ToString() + "] = ";
                for (i = 0; i < r; i++)
                {
                    if (i > 0) dstr = dstr + ",";
                    dstr = dstr + data[i].ToString();
                }
                msg_str = msg_str + dstr + ">";
            }
            else
            {
                msg_str = msg_str + "ITEM_I1 get error";
            }
        }

        private static void disp_U2(ref DSHMSG rmsg, ref string msg_str)
        {
            // 1024 UInt16 values take 2048 bytes, matching the ITEM_BUFF_SIZE / 128 size passed.
            UInt16[] data = new UInt16[ITEM_BUFF_SIZE / 256];
            int i;

            int r = HSMS.D_GetItem_U2(ref rmsg, rmsg.next, ref data[0], ITEM_BUFF_SIZE / 128);

            PutLog(make_indent(level, ref msg_str));

            if (r == 0) // データなしの場合 
            {
                msg_str = msg_str + " <U2[0]>";
            }
            else if (r > 0)
            {
                string dstr = " <U2[" + r.ToString() + "] = ";
                for (i = 0; i < r; i++)
                {
                    if (i > 0) dstr = dstr + ",";
                    dstr = dstr + data[i].ToString();
                }
                msg_str = msg_str + dstr + ">";
            }
            else
            {
                msg_str = msg_str + "ITEM_U2 get error";
            }
        }

        private static void disp_U4(ref DSHMSG rmsg, ref string msg_str)
        {
            // 1024 UInt32 values take 4096 bytes, matching the ITEM_BUFF_SIZE / 64 size passed.
            UInt32[] data = new UInt32[ITEM_BUFF_SIZE / 256];
            int i;

            int r = HSMS.D_GetItem_U4(ref rmsg, rmsg.next, ref data[0], ITEM_BUFF_SIZE / 64);

            PutLog(make_indent(level, ref msg_str));

            if (r == 0) // データなしの場合 
            {
                msg_str = msg_str + " <U4[0]>";
            }
            else if (r > 0)
            {
                string dstr = " <U4[" + r.ToString() + "] = ";
                for (i = 0; i < r; i++)
                {
                    if (i > 0) dstr = dstr + ",";
                    dstr = dstr + data[i].ToString();
                }
                msg_str = msg_str + dstr + ">";
            }
            else
            {
                msg_str = msg_str + "ITEM_U4 get error";
            }
        }

        private static void disp_U8(ref DSHMSG rmsg, ref string msg_str)
        {
            // 1024 UInt64 values take 8192 bytes, matching the ITEM_BUFF_SIZE / 32 size passed.
            UInt64[] data = new UInt64[ITEM_BUFF_SIZE / 256];
            int i;

            int r = HSMS.D_GetItem_U8(ref rmsg, rmsg.next, ref data[0], ITEM_BUFF_SIZE / 32);

            PutLog(make_indent(level, ref msg_str));

            if (r == 0) // データなしの場合 
            {
                msg_str = msg_str + " <U8[0]>";
            }
            else if (r > 0)
            {
                string dstr = " <U8[" + r.ToString() + "] = ";
                for (i = 0; i < r; i++)
                {
                    if (i > 0) dstr = dstr + ",";
                    dstr = dstr + data[i].ToString();
                }
                msg_str = msg_str + dstr + ">";
            }
            else
            {
                msg_str = msg_str + "ITEM_U8 get error";
            }
        }

        private static void disp_F4(ref DSHMSG rmsg, ref string msg_str)
        {
            // 1024 Single values; Single.ToString formats with the current culture, so the decimal
            // separator follows the machine's settings.
            Single[] data = new Single[ITEM_BUFF_SIZE  / 256];
            int i;

            int r = HSMS.D_GetItem_F4(ref rmsg, rmsg.next, ref data[0], ITEM_BUFF_SIZE / 128);

            PutLog(make_indent(level, ref msg_str));

            if (r == 0) // データなしの場合 
            {
                msg_str = msg_str + " <F4[0]>";
            }
            else if (r > 0)
            {
                string dstr = " <F4[" + r.ToString() + "] = ";
                for (i = 0; i < r; i++)
                {
                    if (i > 0) dstr = dstr + ",";
                    dstr = dstr + data[i].ToString();
                }
                msg_str = msg_str + dstr + ">";
            }
            else
            {
                msg_str = msg_str + "ITEM_F4 get error";
            }
        }

        private static void disp_F8(ref DSHMSG rmsg, ref string msg_str)
        {
            // 1024 Double values take 8192 bytes, matching the ITEM_BUFF_SIZE / 32 size passed;
            // printing uses the current culture as in disp_F4.
            Double[] data = new Double[ITEM_BUFF_SIZE  / 256];
            int i;

            int r = HSMS.D_GetItem_F8(ref rmsg, rmsg.next, ref data[0], ITEM_BUFF_SIZE / 32);

            PutLog(make_indent(level, ref msg_str));

            if (r == 0) // データなしの場合 
            {
                msg_str = msg_str + " <F8[0]>";
            }
            else if (r > 0)
            {
                string dstr = " <F8[" + r.ToString() + "] = ";
                for (i = 0; i < r; i++)
                {
                    if (i > 0) dstr = dstr + ",";
                    dstr = dstr + data[i].ToString();
                }
                msg_str = msg_str + dstr + ">";
            }
            else
            {
                msg_str = msg_str + "ITEM_F8 get error";
            }
        }
    }
}
