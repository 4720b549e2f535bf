/*
 * Reads variable definitions from a CSV file, registers each one as a new variable through
 * CYVADOR.EngAPI.M_SV, then links them all under an existing list variable. append_SVID sets the
 * order: check the file and the list id, read the non-comment lines into src_line_list, and parse
 * each line into a TV_INFO whose value sits in unmanaged memory. It then registers those entries
 * and resizes and fills the list's link table with the new ids in file order. Parsing stops at the
 * first id that is already registered; the values allocated so far are freed, and nothing is
 * registered or linked. The error string carries either a message or "* link OK".
 */
using System;
using System.IO;

namespace PrinoRix
{
    public class class_V_append
    {
        /// <summary>
        /// Holds the left-trimmed non-comment lines of the last CSV read, with room for 5000;
        /// vid_total_count says how many slots are valid.
        /// </summary>
        string[] src_line_list = new string[5000];
        private const int MAX_V_DATA = 5000;

        /// <summary>
        /// One parsed entry for each line in src_line_list, rebuilt by setup_TV_INFO_list on every
        /// call.
        /// </summary>
        private CYVADOR.TV_INFO[] info_list;
        private int vid_total_count;

        /// <summary>
        /// Returns -1 with a message when the file is missing, when L_fmt_id has no registered
        /// name, or when the file holds no definition lines. It returns the negative result of
        /// setup_TV_INFO_list when an id is already taken. Otherwise it registers and links every
        /// entry and returns 0.
        /// </summary>
        public int append_SVID(string csv_file, uint L_fmt_id, ref string error)
        {
            int hr = 0;
            if (File.Exists(csv_file) == false)
            {
                error = "" + csv_file + "が見つかりません。";
                return(-1);
            }

            CYVADOR.TV_INFO newinfo = new CYVADOR.TV_INFO();
            string s = CYVADOR.class_V.get_name(L_fmt_id);
            if (s == null || s == "")
            {
                error = "指定された　svid = " + L_fmt_id.ToString() + " の変数は登録されていません。";
                return (-1);
            }

            input_csv_src_list(csv_file);
            if (vid_total_count == 0)
            {
                error = "指定されたCSVファイルには変数定義行が見つかりませんでした。";
                return (-1);
            }
            hr = setup_TV_INFO_list(ref error);
            if (hr < 0 )
            {
                error = "指定されたCSVファイルの変数IDは既に登録済でした。";
                return(hr);
            }
            reg_all_v();
            do_L_link_set (L_fmt_id, info_list, vid_total_count);
            // hr is still the 0 from setup_TV_INFO_list here, so every run that reaches linking
            // reports "* link OK".
            if (hr == 0)
            {
                error = "* link OK";
            }
            return (hr);
        }

        /// <summary>
        /// Leading whitespace is removed before the check, so an indented line such as "   // note"
        /// is skipped as a comment. Every other line is stored, already trimmed, in file order.
        /// </summary>
        private void input_csv_src_list(string csv_file)
        {
            vid_total_count = 0;
            string line;
            StreamReader reader = new StreamReader(csv_file);
            while ((line = reader.ReadLine()) != null)
            {
                string ls = line.TrimStart(null);
                string s = ls.Substring(0,2);
                if (s == "//") continue;
                src_line_list[vid_total_count] = ls;
                vid_total_count++;
            }
            reader.Close();
        }

        /// <summary>
        /// Each line is split on commas into name, id, format code, array size and value. For
        /// example, "Temp,1001,U2,1,25" gives name Temp, vid 1001, FMT_UINT2, asize 1 and a block
        /// holding 25. At the first id that is already taken, vname receives its registered name
        /// and the method returns -1; otherwise it returns 0.
        /// </summary>
        private int setup_TV_INFO_list( ref string vname )
        {
            int i;
            UInt32 vid_ckr;
            int hr = 0;

            info_list = new CYVADOR.TV_INFO[vid_total_count];
            for (i = 0; i < vid_total_count; i++)
            {
                info_list[i] = new CYVADOR.TV_INFO();
                string line = src_line_list[i].TrimStart(null);
                String str = line;
        
                string []items = str.Split(',');
                info_list[i].name = items[0];
                UInt32 vid = (UInt32)int.Parse(items[1]);
                info_list[i].vid  = (UInt32)int.Parse(items[1]);
                vid_ckr = vid;

                // A non-empty name means the id is already registered, which stops parsing at this
                // line before its format and value are read.
                string vn =  CYVADOR.class_V.get_name(vid_ckr);
                if (vn != "") 
                {
                    vname = vn;
                    hr = -1;
                    break;
                }
                info_list[i].format = get_format_code(items[2]);
                info_list[i].asize  = int.Parse  (items[3]);

                set_value(info_list[i].format, items[4], ref info_list[i]);

            }
            // On failure, this frees the value blocks of the entries parsed before the clash;
            // entries after the clash were never created, so the loop stops at the first null
            // slot.
            if (hr < 0 )
            {
                for (i = 0; i < vid_total_count; i++)
                {
                    if (info_list[i] == null) break;
                    if (info_list[i].name == "") break;
                    if (info_list[i].value != IntPtr.Zero)
                    {
                        System.Runtime.InteropServices.Marshal.FreeCoTaskMem(info_list[i].value);
                        info_list[i].value = IntPtr.Zero;
                    }
                }
            }
            return(hr);
        }

        /// <summary>
        /// Registers each parsed entry under its vid and then calls Dispose on it; afterwards only
        /// the vid fields of info_list are read.
        /// </summary>
        private void reg_all_v()
        {
            int i;

            for (i = 0; i < vid_total_count; i++)
            {
                int wret = CYVADOR.EngAPI.M_SV.alloc_and_set(info_list[i].vid, info_list[i]);
                info_list[i].Dispose();
            }
        }

        /// <summary>
        /// Resizes the link list of L_vid to count before writing, then writes all count ids in CSV
        /// order in one call.
        /// </summary>
        private void do_L_link_set(uint L_vid, CYVADOR.TV_INFO[] list, int count)
        {
            int i;
            
            CYVADOR.EngAPI.M_SV.resize_V_Linklist (L_vid, count);

            UInt32 []vids = new UInt32[count];        
            for (i = 0 ; i < count; i++)
            {
                vids[i] = list[i].vid;
            }

            CYVADOR.EngAPI.M_SV.set_V_Linklist_all( L_vid, vids, count );
        }

        /// <summary>
        /// Maps the trimmed CSV format code to a CYVADOR.FV constant. Codes are case-sensitive, so
        /// "u2" or any unknown text gives -1, and set_value then stores no value for that entry.
        /// </summary>
        private int get_format_code(string str)
        {
            str = str.Trim();
            str = str.TrimStart(null);
            if (str == "A")    return (CYVADOR.FV.FMT_STRING);
            if (str == "B")    return (CYVADOR.FV.FMT_BIN   );
            if (str == "Bool") return (CYVADOR.FV.FMT_BOOL  );
            if (str == "I1")   return (CYVADOR.FV.FMT_INT1  );
            if (str == "I2")   return (CYVADOR.FV.FMT_INT2  );
            if (str == "I4")   return (CYVADOR.FV.FMT_INT4  );
            if (str == "I8")   return (CYVADOR.FV.FMT_INT8  );
            if (str == "U1")   return (CYVADOR.FV.FMT_UINT1 );
            if (str == "U2")   return (CYVADOR.FV.FMT_UINT2 );
            if (str == "U4")   return (CYVADOR.FV.FMT_UINT4 );
            if (str == "U8")   return (CYVADOR.FV.FMT_UINT8 );
            if (str == "F4")   return (CYVADOR.FV.FMT_FLOAT );
            if (str == "F8")   return (CYVADOR.FV.FMT_DOUBLE);
            return (-1);
        } 

        /// <summary>
        /// Allocates an 8-byte block for every numeric format and writes the parsed value at its
        /// start; a string gets an ANSI copy sized to its own length. The pointer is both stored in
        /// info.value and returned, and setup_TV_INFO_list frees it if a later line fails.
        /// </summary>
        private IntPtr set_value(int fmt, string str_val, ref CYVADOR.TV_INFO info)
        {
            IntPtr p = IntPtr.Zero;
            byte[] abuf = new byte[8];

            info.value = IntPtr.Zero;

            str_val = str_val.Trim();
            str_val = str_val.TrimStart(null);
            // A value that is only the NUL character leaves info.value as IntPtr.Zero.
            if (str_val == "\0" || str_val == null) return (p);

            switch (fmt)
            {
            case CYVADOR.FV.FMT_STRING:
                if (str_val == null) break;
                p = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(str_val);
                break;
            case CYVADOR.FV.FMT_BOOL:
                // Only the exact text "0" gives false; any other value, such as "1" or "false", is
                // stored as 1.
                if (str_val == "0") abuf[0] = 0; else abuf[0] = 1;
                p = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(sizeof(byte) * 8);
                System.Runtime.InteropServices.Marshal.Copy(abuf, 0, p, 1);
                break;
            case CYVADOR.FV.FMT_BIN:
            case CYVADOR.FV.FMT_UINT1:
                abuf[0]    = Convert.ToByte( str_val, 10);
                p = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(sizeof(byte) * 8);
                System.Runtime.InteropServices.Marshal.Copy(abuf, 0, p, 1);
                break;
            case CYVADOR.FV.FMT_INT1:
            {
                abuf[0] = (byte)Convert.ToSByte( str_val, 10);
                p = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(sizeof(byte) * 8);
                System.Runtime.InteropServices.Marshal.Copy(abuf, 0, p, 1);

                break;
            }
            case CYVADOR.FV.FMT_INT2:
            {
                Int16[] val = new Int16[1];
                val[0] = Convert.ToInt16( str_val, 10);
                p = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(sizeof(byte) * 8);
                System.Runtime.InteropServices.Marshal.Copy(val, 0, p, 1);
                break;
            }
            case CYVADOR.FV.FMT_UINT2:
            {
                UInt16[] val = new UInt16[1];
                val[0] = Convert.ToUInt16( str_val, 10);
                // The unsigned value is copied through a signed array of the same width, which
                // keeps its bits: 65535 is written as the Int16 -1, whose two bytes are the same.
                Int16[]  ibuf = new Int16[1];
                ibuf[0] = (Int16)val[0];
                p = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(sizeof(byte) * 8);
                System.Runtime.InteropServices.Marshal.Copy(ibuf, 0, p, 1);
                break;
            }
            case CYVADOR.FV.FMT_INT4:
            {
                Int32[] val = new Int32[1];
                val[0] = Convert.ToInt32( str_val, 10);
                p = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(sizeof(byte) * 8);
                System.Runtime.InteropServices.Marshal.Copy(val, 0, p, 1);
                break;
            }
            case CYVADOR.FV.FMT_UINT4:
            {
                UInt32[] val = new UInt32[1];
                val[0] = Convert.ToUInt32( str_val, 10);
                // This is the same bit-preserving copy as UINT2, over four bytes here and over
                // eight bytes for UINT8 below.
                Int32[] ibuf = new Int32[1];
                ibuf[0] = (int)val[0];
                p = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(sizeof(byte) * 8);
                System.Runtime.InteropServices.Marshal.Copy(ibuf, 0, p, 1);
                break;
            }
            case CYVADOR.FV.FMT_INT8:
            {
                Int64[] val = new Int64[1];
                val[0] = Convert.ToInt64( str_val, 10);
                p = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(sizeof(byte) * 8);
                System.Runtime.InteropServices.Marshal.Copy(val, 0, p, 1);
                break;
            }
            case CYVADOR.FV.FMT_UINT8:
            {
                UInt64[] val = new UInt64[1];
                val[0] = Convert.ToUInt64( str_val, 10);
                Int64[]  ibuf = new Int64[1];
                ibuf[0] = (long)val[0];
                p = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(sizeof(byte) * 8);
                System.Runtime.InteropServices.Marshal.Copy(ibuf, 0, p, 1);
                break;
            }
            case CYVADOR.FV.FMT_FLOAT:
            {
                float[] val = new float[1];
                val[0] = Convert.ToSingle( str_val );
                p = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(sizeof(byte) * 8);
                System.Runtime.InteropServices.Marshal.Copy(val, 0, p, 1);
                break;
            }
            case CYVADOR.FV.FMT_DOUBLE:
            {
                double[] val = new double[1];
                val[0] = Convert.ToDouble( str_val);
                p = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(sizeof(byte) * 8);
                System.Runtime.InteropServices.Marshal.Copy(val, 0, p, 1);
                break;
            }
            }

            info.value = p;
            return (p);
        }
    }
}
