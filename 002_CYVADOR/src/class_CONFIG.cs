/*
 * Loads the program's start-up settings from a text file into EngAPI.config. setup_configuration
 * reads the file line by line, strips comments and whitespace, requires a single '=' per remaining
 * line and passes keyword and value to cmd_process, stopping at the first bad line. cmd_process
 * finds the keyword's index in CommConfCmdTab, which has to line up with the CMD_ constants,
 * range-checks some values through get_num_value, and writes TCONFIG_INFO fields and, for most
 * counts, the matching EngAPI max_ limit as well. TCONFIG_INFO holds the settings with their
 * defaults and an init that refills count fields.
 */
using System;
using System.IO;

namespace CYVADOR
{
    public class class_CONFIG
    {
        //COMMMAND
        public const int CMD_COMMDEF = 0;
        /// <summary>
        /// Keyword ids. Each value is the index of its keyword in CommConfCmdTab, so adding or
        /// moving a keyword means changing the constant and the table together.
        /// </summary>
        public const int CMD_COMM_PORT = 1;
        public const int CMD_COMM_DEVICE = 2;
        public const int CMD_COMM_SIDE = 3;
        /// <summary>
        /// Matched by the keyword "INFO_FILE" in the table.
        /// </summary>
        public const int CMD_EQ_INFO_FILE = 4;
        public const int CMD_INFO_BACKUP = 5;
        public const int CMD_BKUP_PATH = 6;
        public const int CMD_LOG_PATH = 7;
        public const int CMD_LOG_LIFE = 8;
        public const int CMD_SPOOL_PATH = 9;

        /// <summary>
        /// Count keywords for PP, FPP, RCP and carriers; parsed without a range check.
        /// </summary>
        public const int CMD_PP_COUNT = 10;
        public const int CMD_FPP_COUNT = 11;
        public const int CMD_RCP_COUNT = 12;
        public const int CMD_CAR_COUNT = 13;
        public const int CMD_CAR_CAPACITY = 14;

        public const int CMD_CJ_COUNT = 15;
        public const int CMD_PRJ_COUNT = 16;
        public const int CMD_TRACE_COUNT = 17;
        public const int CMD_SUBST_COUNT = 18;
        public const int CMD_RTC_COUNT = 19;
        public const int CMD_POD_COUNT = 20;
        public const int CMD_POD_CAPACITY = 21;

        /// <summary>
        /// Monitor keywords, accepted by cmd_process without effect.
        /// </summary>
        public const int CMD_MON_ENABLE = 22;
        public const int CMD_MON_PORT = 23;
        public const int CMD_MON_DEVICE = 24;
        public const int CMD_S1F13_SEND = 25;

        /// <summary>
        /// Offline-operation keywords: NO_MBLK and the two WBIT flags are limited to 0 or 1.
        /// </summary>
        public const int CMD_NO_MBLK = 26;
        public const int CMD_WBIT_S6F1 = 27;
        public const int CMD_WBIT_S6F11 = 28;
        public const int CMD_LEN_ALTX = 29;
        /// <summary>
        /// Matched by the keyword "TRACE_STIME" in the table.
        /// </summary>
        public const int CMD_STIME = 30;
        
        /// <summary>
        /// Logging and list keywords, accepted by cmd_process without effect.
        /// </summary>
        public const int CMD_LOG_MODE = 31;
        public const int CMD_RP_LISTV = 32;
        public const int CMD_LOG_FILE = 33;
        public const int CMD_LOG_SIZE = 34;

        public const int CMD_EC_COUNT = 35;
        public const int CMD_SV_COUNT = 36;
        public const int CMD_DV_COUNT = 37;
        public const int CMD_RP_COUNT = 38;
        public const int CMD_CE_COUNT = 39;
        /// <summary>
        /// Besides its keyword id, 40 is the LEN_ALTX lower bound and the default altx_length set
        /// by init_config.
        /// </summary>
        public const int CMD_AL_COUNT = 40;

        /// <summary>
        /// Size of the byte buffer setup_configuration allocates.
        /// </summary>
        public const int MAX_BYTE_LENGTH = 256;

        /// <summary>
        /// Keyword table, 41 names followed by an empty string that ends get_cmd_index's scan;
        /// entries are upper case and are compared with the uppercased keyword.
        /// </summary>
        static string[] CommConfCmdTab = 
	{
		"COMMDEF",
		"COMM_PORT",
		"COMM_DEVICE",
		"COMM_SIDE",
        "INFO_FILE",
        "INFO_BACKUP",
		"BKUP_PATH",
		"LOG_PATH",
		"LOG_LIFE",
		"SPOOL_PATH",
		"PP_COUNT",
		"FPP_COUNT",
		"RCP_COUNT",
		"CAR_COUNT",
		"CAR_CAPACITY",
		"CJ_COUNT",
		"PRJ_COUNT",
		"TRACE_COUNT",
		"SUBST_COUNT",
		"RTC_COUNT",
		"POD_COUNT",
		"POD_CAPACITY",
		"MON_ENABLE",
		"MON_PORT",
		"MON_DEVICE",
		"S1F13_SEND",
		"NO_MBLK",
		"WBIT_S6F1",
		"WBIT_S6F11",
		"LEN_ALTX",
		"TRACE_STIME",
		"LOG_MODE",
		"RP_LISTV",
		"LOG_FILE",
		"LOG_SIZE",
        "EC_COUNT",
        "SV_COUNT",
        "DV_COUNT",
        "RP_COUNT",
        "CE_COUNT",
        "AL_COUNT",
		""
	};
        /// <summary>
        /// Reader for the file being parsed; opened and closed within setup_configuration.
        /// </summary>
        public static StreamReader strmR;

        /// <summary>
        /// Case-insensitive linear lookup: "comm_port" becomes "COMM_PORT" and returns 1; an
        /// unknown keyword reaches the empty terminator and returns -1.
        /// </summary>
        public static int get_cmd_index(string cmd)
        {
            int i = 0;
            cmd = cmd.ToUpper();
            while (CommConfCmdTab[i] != "")
            {
                if (CommConfCmdTab[i] == cmd) return (i);
                i++;
            }
            return (-1);
        }
        /// <summary>
        /// Defaults reset at the start of every parse: altx_length 40 (CMD_AL_COUNT) and the stime
        /// pattern "YYYYMMDDHHNNSSCC", which LEN_ALTX and TRACE_STIME lines replace.
        /// </summary>
        public static void init_config()
        {
            EngAPI.config.altx_length = CMD_AL_COUNT;
            EngAPI.config.stime = "YYYYMMDDHHNNSSCC";
        }

        /// <summary>
        /// Returns 0 when every line was accepted, or -1 with err_str describing the failure.
        /// Parsing stops at the first bad line, and settings applied by earlier lines stay in
        /// place.
        /// </summary>
        public static int setup_configuration(string conf_file, ref string err_str)
        {
            int ret = 0;
            string line, line2;
            err_str = "";
            byte[] outBuf = new byte[MAX_BYTE_LENGTH];
            int lineNo = 0;
            string[] sep = new string[CMD_PP_COUNT];
            init_config();
            /* read configuration file */
            strmR = new StreamReader(conf_file);
            if (strmR == null)
            {
                err_str = "装置起動ﾌｧｲﾙ " + conf_file + " が見つかりませんでした";
                return (-1);
            }
            // line2 keeps the raw text for the error message while line is trimmed and stripped of
            // its comment.
            while ((line = line2 = strmR.ReadLine()) != null)
            {
                lineNo++;
                line = line.Trim();
                line = class_str.cut_comment(line);       // cut comment
                // Blank and comment-only lines are skipped but still counted in lineNo.
                if (line == "") continue;   // skip if no operand
                line = line.Trim();
                line = class_str.TrimReverse(line);
                // Exactly one '=' is required: "COMM_PORT=1" splits into two parts, while a line
                // without '=' or a value containing another '=' gives a different count and fails.
                string[] s = line.Split('=');
                int k;

                k = s.Length;
                if (k != 2)
                {
                    err_str = "line=" + lineNo + " \"" + line2 + "\" command error";
                    ret = -1;
                    break;
                }
                string cmdS = class_str.TrimReverse(s[0]);
                s[1] = s[1].Trim();
                if (cmdS == "LEN_ALTX") ret = 0;
                ret = cmd_process(cmdS, s[1], lineNo + 1, ref err_str);
                if (ret < 0)
                {
                    // Whatever message cmd_process wrote is replaced by one naming the keyword.
                    err_str = "cmd_str = " + cmdS + " error";

                    break;
                }
            }//endwhile()
            strmR.Close();

            return (ret);
        }//endproc()

        /// <summary>
        /// Applies one keyword and returns 0, or -1 for an unknown keyword or a rejected value;
        /// most failures also set err_str with line_no. Values are parsed by
        /// class_str.get_num_value, and some go through the range-checked get_num_value below.
        /// </summary>
        public static int cmd_process(string cmd, string para, int line_no, ref string err_str)
        {
            int d_value = 0;
            int ret = 0;
            int cmd_id = get_cmd_index(cmd);
            if(cmd_id < 0) return(-1) ;
            switch (cmd_id)
            {
                // commmand setup
                case CMD_COMMDEF:
                    EngAPI.config.comm_def = para;
                    break;
                case CMD_COMM_PORT:
                    // COMM_PORT and COMM_DEVICE accept 0 to 7 inclusive: "7" is stored, "8" fails.
                    if (get_num_value(para, 0, 7, ref d_value) == 0)
                        EngAPI.config.comm_port = d_value;
                    else
                    {
                        err_str = "line=" + line_no + " COMM_PORT  cmd error";
                        ret = (-1);
                    }
                    break;
                case CMD_COMM_DEVICE:
                    if (get_num_value(para, 0, 7, ref d_value) == 0)
                        EngAPI.config.comm_device = d_value;
                    else
                    {
                        err_str = "line=" + line_no + " COMM_DEVICE  cmd error";
                        ret = (-1);
                    }
                    break;
                case CMD_COMM_SIDE:
                    {
                        // Case-insensitive: "host" gives 0, "Equipment" gives 1; anything else
                        // fails without setting err_str here.
                        string s1 = para.ToUpper();
                        ret = 0;
                        if (s1 == "HOST")
                            EngAPI.config.comm_side = 0;
                        else if (s1 == "EQUIPMENT")
                            EngAPI.config.comm_side = 1;
                        else ret = -1;
                    }
                    break;
                case CMD_EQ_INFO_FILE:
                    EngAPI.config.eq_info_file = para;
                    break;
                // Accepted without effect; info_backup is not set.
                case CMD_INFO_BACKUP:
                    break;
                case CMD_BKUP_PATH:
                    // The directory is created during parsing when it does not exist yet.
                    EngAPI.config.bkup_path = para;
                    if (!System.IO.Directory.Exists(para))
                        System.IO.Directory.CreateDirectory(para);
                    break;
                case CMD_LOG_PATH:
                    EngAPI.config.log_path = para;
                    break;
                case CMD_LOG_LIFE:
                    // The range is 1 to CMD_RCP_COUNT, which is 1 to 12; the TCONFIG_INFO default
                    // of 6 lies inside it.
                    if (get_num_value(para, 1, CMD_RCP_COUNT, ref d_value) == 0)
                        EngAPI.config.log_life = d_value;
                    else
                    {
                        err_str = "line=" + line_no + " LOG_LIFE  cmd error";
                        ret = (-1);
                    }

                    break;
                case CMD_SPOOL_PATH:
                    EngAPI.config.spool_path = para;
                    break;
                case CMD_PP_COUNT:
                    // Count keywords take any value class_str.get_num_value accepts, with no range
                    // check, and most also set the EngAPI max_ limit of the same kind.
                    if (class_str.get_num_value(para, ref d_value) == 0)
                    {
                        EngAPI.config.kpp_count = d_value;
                        EngAPI.max_ppid = d_value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " PP_COUNT  error";
                        ret = (-1);
                    }
                    break;
                case CMD_FPP_COUNT:
                    if (class_str.get_num_value(para, ref d_value) == 0)
                    {
                        EngAPI.config.kfpp_count = d_value;
                        EngAPI.max_fppid = d_value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " FPP_COUNT  cmd error";
                        ret = (-1);
                    }
                    break;
                case CMD_RCP_COUNT:
                    if (class_str.get_num_value(para, ref d_value) == 0)
                    {
                        EngAPI.config.krcp_count = d_value;
                        EngAPI.max_rcpid = d_value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " RCP_COUNT  cmd error";
                        ret = (-1);
                    }
                    break;
                case CMD_CAR_COUNT:
                    if (class_str.get_num_value(para, ref d_value) == 0)
                    {
                        EngAPI.config.kcar_count = d_value;
                        EngAPI.max_carid = d_value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " CAR_COUNT  cmd error";
                        ret = (-1);
                    }
                    break;
                case CMD_CAR_CAPACITY:
                    // CAR_CAPACITY, TRACE_COUNT, RTC_COUNT, POD_COUNT and POD_CAPACITY set only
                    // the config field; TCONFIG_INFO.init overwrites these five with fixed values,
                    // so init has to run before parsing for them to keep.
                    if (class_str.get_num_value(para, ref d_value) == 0)
                    {
                        EngAPI.config.kcar_capacity = d_value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " CAR CAPACITY  cmd error";
                        ret = (-1);
                    }
                    break;
                case CMD_CJ_COUNT:
                    if (class_str.get_num_value(para, ref d_value) == 0)
                    {
                        EngAPI.config.kcj_count = d_value;
                        EngAPI.max_cjid = d_value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " CJ_COUNT  cmd error";
                        ret = (-1);
                    }
                    break;
                case CMD_PRJ_COUNT:
                    if (class_str.get_num_value(para, ref d_value) == 0)
                    {
                        EngAPI.config.kprj_count = d_value;
                        EngAPI.max_prjid = d_value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " PRJ_COUNT  cmd error";
                        ret = (-1);
                    }
                    break;
                case CMD_TRACE_COUNT:
                    if (class_str.get_num_value(para, ref d_value) == 0)
                    {
                        EngAPI.config.ktrace_count = d_value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " TRACE_COUNT  cmd error";
                        ret = (-1);
                    }
                    break;
                case CMD_SUBST_COUNT:
                    if (class_str.get_num_value(para, ref d_value) == 0)
                    {
                        EngAPI.config.ksubst_count = d_value;
                        EngAPI.max_substid = d_value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " SUBST_COUNT  cmd error";
                        ret = (-1);
                    }
                    break;
                case CMD_RTC_COUNT:
                    if (class_str.get_num_value(para, ref d_value) == 0)
                    {
                        EngAPI.config.krtc_count = d_value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " RTC_COUNT  cmd error";
                        ret = (-1);
                    }
                    break;
                case CMD_POD_COUNT:
                    if (class_str.get_num_value(para, ref d_value) == 0)
                    {
                        EngAPI.config.kpod_count = d_value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " POD_COUNT  cmd error";
                        ret = (-1);
                    }
                    break;
                case CMD_POD_CAPACITY:
                    if (class_str.get_num_value(para, ref d_value) == 0)
                    {
                        EngAPI.config.kpod_capacity = d_value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " pod CAPACITY  cmd error";
                        ret = (-1);
                    }
                    break;
                // MON_ENABLE, MON_PORT and MON_DEVICE are accepted without effect, so mon_enable,
                // mon_port and mon_device keep whatever they held.
                case CMD_MON_ENABLE:
                    break;
                case CMD_MON_PORT:
                    break;
                case CMD_MON_DEVICE:
                    break;


                case CMD_S1F13_SEND:
                    if (class_str.get_num_value(para, ref d_value) == 0)
                    {
                        EngAPI.config.s1f13_send = d_value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " S1F13_SEND  cmd error";
                        ret = (-1);
                    }
                    break;
                case CMD_NO_MBLK:
                    // Flags limited to 0 or 1: "1" is stored, "2" fails.
                    if (get_num_value(para, 0, 1, ref d_value) == 0)
                        EngAPI.config.no_mblk = d_value;
                    else
                    {
                        err_str = "line=" + line_no + " NO_MBLK  cmd error";
                        ret = (-1);
                    }
                    break;
                case CMD_WBIT_S6F1:
                    if (get_num_value(para, 0, 1, ref d_value) == 0)
                        EngAPI.config.s6f1_wbit = d_value;
                    else
                    {
                        err_str = "line=" + line_no + " WBIT_S6F1  cmd error";
                        ret = (-1);
                    }
                    break;
                case CMD_WBIT_S6F11:
                    if (get_num_value(para, 0, 1, ref d_value) == 0)
                        EngAPI.config.s6f11_wbit = d_value;
                    else
                    {
                        err_str = "line=" + line_no + " WBIT_S6F11  cmd error";
                        ret = (-1);
                    }
                    break;
                case CMD_LEN_ALTX:
                    // Must lie between 40 (CMD_AL_COUNT) and 128 inclusive: "64" is stored, "32"
                    // fails.
                    if (get_num_value(para, CMD_AL_COUNT, 128, ref d_value) == 0)
                        EngAPI.config.altx_length = d_value;
                    else
                    {
                        err_str = "line=" + line_no + " LEN_ALTX  cmd error";
                        ret = (-1);
                    }
                    break;
                case CMD_STIME:
                    // The TRACE_STIME value is stored as written, with no format check.
                    EngAPI.config.stime = para;
                    break;
                // LOG_MODE, RP_LISTV, LOG_FILE and LOG_SIZE are accepted without effect.
                case CMD_LOG_MODE:
                    break;
                case CMD_RP_LISTV:
                    break;
                case CMD_LOG_FILE:
                case CMD_LOG_SIZE:
                    break;

                case CMD_EC_COUNT:
                    // EC, SV, DV, RP, CE and AL counts each set both the config field and the
                    // EngAPI max_ limit.
                    if (class_str.get_num_value(para, ref d_value) == 0)
                    {
                        EngAPI.config.kec_count = d_value;
                        EngAPI.max_ecid = d_value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " EC_COUNT  error";
                        ret = (-1);
                    }
                    break;
                case CMD_SV_COUNT:
                    if (class_str.get_num_value(para, ref d_value) == 0)
                    {
                        EngAPI.config.ksv_count = d_value;
                        EngAPI.max_svid = d_value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " SV_COUNT  error";
                        ret = (-1);
                    }
                    break;
                case CMD_DV_COUNT:
                    if (class_str.get_num_value(para, ref d_value) == 0)
                    {
                        EngAPI.config.kdv_count = d_value;
                        EngAPI.max_dvid = d_value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " DV_COUNT  error";
                        ret = (-1);
                    }
                    break;
                case CMD_RP_COUNT:
                    if (class_str.get_num_value(para, ref d_value) == 0)
                    {
                        EngAPI.config.krp_count = d_value;
                        EngAPI.max_rpid = d_value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " RP_COUNT  error";
                        ret = (-1);
                    }
                    break;
                case CMD_CE_COUNT:
                    if (class_str.get_num_value(para, ref d_value) == 0)
                    {
                        EngAPI.config.kce_count = d_value;
                        EngAPI.max_ceid = d_value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " CE_COUNT  error";
                        ret = (-1);
                    }
                    break;
                case CMD_AL_COUNT:
                    if (class_str.get_num_value(para, ref d_value) == 0)
                    {
                        EngAPI.config.kal_count = d_value;
                        EngAPI.max_alid = d_value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " AL_COUNT  error";
                        ret = (-1);
                    }
                    break;
                // Reached only by an index without a case, which takes a table entry added without
                // one.
                default:
                    ret = (-1);
                    break;
            }
            return (ret);
        }
        /// <summary>
        /// Returns 0 only when the text parses and min &lt;= value &lt;= max, both bounds
        /// inclusive. d_value is written by the parse even when the range check then fails, so
        /// callers must ignore it on -1.
        /// </summary>
        public static int get_num_value(string para, int min, int max, ref int d_value)
        {
            if (class_str.get_num_value(para, ref d_value) == 0)
            {
                if (d_value >= min && d_value <= max)
                {
                    return (0);
                }
                else return (-1);
            }
            else return (-1);
        }
    }//end class

    //config
    public class TCONFIG_INFO
    {
        // common commence info
        public string config_file;
        /// <summary>
        /// File that start_driver checks for and passes to D_StartDriver.
        /// </summary>
        public string comm_def;
        /// <summary>
        /// 0 for HOST, 1 for EQUIPMENT, from COMM_SIDE.
        /// </summary>
        public int comm_side;
        /// <summary>
        /// Port and device numbers, each 0 to 7 when set from the file; the device number is also
        /// the one the poll thread polls.
        /// </summary>
        public int comm_port;
        public int comm_device;
        public string eq_info_file;
        public int info_backup;
        /// <summary>
        /// Relative defaults one level above the working directory, replaced by BKUP_PATH, LOG_PATH
        /// and SPOOL_PATH.
        /// </summary>
        public string bkup_path = "..\\backup";
        public string log_path = "..\\log";
        /// <summary>
        /// Default log life; values from the file must lie between 1 and 12.
        /// </summary>
        public int log_life = 6;
        public string spool_path = "..\\spool";

        /// <summary>
        /// Counts from the EC_COUNT to AL_COUNT keywords, each mirrored in the EngAPI max_ limit of
        /// the same kind.
        /// </summary>
        public int kec_count;   //ec count
        public int ksv_count;   //sv count
        public int kdv_count;   //dv count
        public int krp_count;   //rp count
        public int kce_count;   //ce count
        public int kal_count;   //al count

        public int kpp_select;
        public int kpp_count;
        public int kfpp_count;
        public int krcp_count;
        public int kcar_count;
        public int kcar_capacity;
        public int ksubst_count;
        public int kcj_count;
        public int kprj_count;
        public int ktrace_count;
        public int krtc_count;
        public int kpod_count;
        public int kpod_capacity;

        /// <summary>
        /// Not set by cmd_process, since the monitor keywords are ignored there.
        /// </summary>
        public int mon_enable;
        public int mon_port;
        public int mon_device;

        // Common SECS-Ⅰoperation
        public int s1f13_send;

        //SECS2 offline operation item
        public int no_mblk;
        /// <summary>
        /// 0 or 1 when set from the file.
        /// </summary>
        public int s6f1_wbit;
        public int s6f11_wbit;
        /// <summary>
        /// Starts as the pattern set by init_config and is replaced by TRACE_STIME.
        /// </summary>
        public string stime;
        /// <summary>
        /// Between 40 and 128 when set from the file, 40 otherwise.
        /// </summary>
        public int altx_length;

        // message length free mode
        public int MdlnLenFree_mode = 0;
 
        // PRILAVELDb
        public int fmt_ppid, fmt_ppbody, fmt_alid, fmt_alcd, fmt_vid, fmt_ceid, fmt_rpid;


        /// <summary>
        /// Any nonzero f stores 1, so through this setter the mode is only ever 0 or 1.
        /// </summary>
        public void setMdlnLenFree_mode(int f)
        {
            if (f != 0) MdlnLenFree_mode = 1;
            else MdlnLenFree_mode = 0;
        }

        public int getMdlnLenFree_mode()
        {
            return (MdlnLenFree_mode);
        }

        public int get_altx_length()
        {
            return (altx_length);
        }

        /// <summary>
        /// Copies the EngAPI max_ limits into the matching count fields and sets fixed values for
        /// the rest: car and pod capacity 25, trace, RTC and pod counts 64. Running it after
        /// setup_configuration discards configured values for those five, while the copied fields
        /// already agree with what parsing stored.
        /// </summary>
        public void init()
        {
            kpp_count = EngAPI.max_ppid;
            kfpp_count = EngAPI.max_fppid;
            krcp_count = EngAPI.max_rcpid;
            kcar_count = EngAPI.max_carid;
            kcar_capacity = 25;
            ksubst_count = EngAPI.max_substid;
            kcj_count = EngAPI.max_cjid;
            kprj_count = EngAPI.max_prjid;
            ktrace_count = 64;
            krtc_count = 64;
            kpod_count = 64;
            kpod_capacity = 25;
        }


    }//end class
}//end namespace
