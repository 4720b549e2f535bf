/*
 * Holds control-job support code and the equipment's startup configuration handling.
 * TCJ_CMD_ERR_INFO carries a command's ack value plus optional error detail. OBJECT_CONST maps
 * between attribute indices and names, and class_CJ_lib moves TCJ_INFO objects in and out of HSMS
 * messages and the EngAPI.M_CJ store. class_CONFIG reads a conf file of NAME=value lines. It maps
 * each name to an index through a sentinel-terminated table and writes the parsed value into
 * EngAPI.config and the matching EngAPI.max_* field. TCONFIG_INFO is the settings object those
 * values land in.
 */
using System;
using System.IO;
using HSMS;

namespace CYVADOR
{
    /// <summary>
    /// Pairs the ack value with an error record, rsp_info, that exists only when error text was
    /// supplied. The finalizer and Dispose share one path, and the disposed flag turns every call
    /// after the first into a no-op.
    /// </summary>
    public class TCJ_CMD_ERR_INFO : IDisposable
    {
        /* CJCreate S16F23 */
        public int acka;				     // S16F24

        /// <summary>
        /// Null means no error detail. It is created only by set_acka_err or copy, and only when
        /// error text is non-null.
        /// </summary>
        public TERR_INFO rsp_info;

        /// <summary>
        /// Keeps clear and GC.SuppressFinalize from running more than once when Dispose is called
        /// explicitly and again later.
        /// </summary>
        private bool disposed = false;

        public TCJ_CMD_ERR_INFO(){ }
        /// <summary>
        /// Runs only if Dispose was never called, because Dispose suppresses finalization after it
        /// has cleared the fields.
        /// </summary>
        ~TCJ_CMD_ERR_INFO() { Dispose(); }
        public void Dispose()
        {
            if (!disposed)
            {
                // Clearing happens before finalization is suppressed, so the nested TERR_INFO is
                // released on both the explicit and the finalizer path.
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }
        /// <summary>
        /// Resets acka to 0 and clears and drops any error record, leaving the object as a freshly
        /// constructed one would be.
        /// </summary>
        public void clear()
        {
            acka = 0;   // ok
            if (rsp_info != null)
            {
                rsp_info.clear();
                rsp_info = null;
            }
        }
        /// <summary>
        /// Changes only the ack value. Any rsp_info from an earlier set_acka_err call stays
        /// attached.
        /// </summary>
        public void set_acka(int acka)
        {
            this.acka = acka;
        }
        /// <summary>
        /// When err_text is null, err_code is ignored and only acka changes, so an existing
        /// rsp_info survives. Otherwise a new TERR_INFO replaces the old reference without clearing
        /// the old one.
        /// </summary>
        public void set_acka_err(int acka, int err_code, string err_text)
        {
            this.acka = acka;
            if (err_text != null)
            {
                rsp_info = new TERR_INFO();
                rsp_info.errcode = err_code;
                rsp_info.errtext = err_text;
            }
        }

        /// <summary>
        /// Returns abt and leaves dst_info untouched when src_info is null. Because dst_info is
        /// passed by ref, a null destination is allocated here and handed back to the caller.
        /// Otherwise the result is always ok.
        /// </summary>
        public static int copy(ref TCJ_CMD_ERR_INFO dst_info, TCJ_CMD_ERR_INFO src_info)
        {
            int rc = eEXIT_CODE.ok;

            if (src_info == null)
            {
                return eEXIT_CODE.abt;
            }
            if (dst_info == null)
            {
                dst_info = new TCJ_CMD_ERR_INFO();
            }
            // The ack value is copied unconditionally, but error detail is copied only when the
            // source has a record with non-null text.
            dst_info.acka = src_info.acka;

            // When the source has no usable error text, any rsp_info the destination already held
            // is kept rather than cleared. The copy therefore merges into, not replaces, the
            // destination.
            if (src_info.rsp_info != null && src_info.rsp_info.errtext != null)
            {
                // A new TERR_INFO is built so the two objects do not share one error record;
                // clearing one leaves the other intact.
                dst_info.rsp_info = new TERR_INFO();
                dst_info.rsp_info.errcode = src_info.rsp_info.errcode;
                dst_info.rsp_info.errtext = src_info.rsp_info.errtext;
            }

            return rc;
        }
    }

    /// <summary>
    /// Index constants for object services and ControlJob attributes, plus lookups between an
    /// attribute index and its name.
    /// </summary>
    public class OBJECT_CONST
    {
        // Object ServiceList
        public const int EN_ControlJob = 0;
        public const int EN_Carrier = 1;
        public const int EN_Substrate = 2;

        /// <summary>
        /// Position in this array is the attribute index. Entry 0 matches EN_ObjID and entry 11
        /// matches EN_State, so reordering names breaks both lookups. The trailing empty string is
        /// the end marker get_attr_index loops up to.
        /// </summary>
        private static string[] attr_name_list = new string[] {"ObjID", "CarrierInputSpec", "CurrentPRJob",
                "DataCollectionPlan", "MtrlOutByStatus", "MtrlOutSpec", "PauseEvent",
                "ProcessingCtrlSpec", "ProcessOrderMgmt", "PRJobStatusList",
                "StartMethod", "State", ""};

        // Class Attribute Index
        public const int EN_ObjID = 0;
        public const int EN_CarrierInputSpec = 1;
        public const int EN_CurrentPRJob = 2;
        public const int EN_DataCollectionPlan = 3;
        public const int EN_MtrlOutByStatus = 4;
        public const int EN_MtrlOutSpec = 5;
        public const int EN_PauseEvent = 6;
        public const int EN_ProcessingCtrlSpec = 7;
        public const int EN_ProcessingOrderMgmt = 8;
        public const int EN_PRJobStatusList = 9;
        public const int EN_StartMethod = 10;
        public const int EN_State = 11;


        /// <summary>
        /// Accepts only 0 through 11; anything else, including 12 (the sentinel slot), yields
        /// "????". Example: 3 returns "DataCollectionPlan".
        /// </summary>
        public static string get_attr_name(int index)
        {
            if (index < EN_ObjID || index > EN_State)
            {
                return "????";
            }
            return attr_name_list[index];
        }
        /// <summary>
        /// Linear, case-sensitive search that stops at the empty sentinel. Example: "State" returns
        /// 11, while "state" returns abt. A null or empty name never matches and also returns abt,
        /// so callers must test for abt rather than for a valid index.
        /// </summary>
        public static int get_attr_index(string attr_name)
        {
            for (int i = 0; attr_name_list[i] != ""; i++)
            {
                if (attr_name == attr_name_list[i])
                {
                    return i;
                }
            }
            return eEXIT_CODE.abt;
        }
    }

    /// <summary>
    /// Static helpers for ControlJob information objects. They convert TCJ_INFO to and from HSMS
    /// messages and restore backup copies into EngAPI.M_CJ.
    /// </summary>
    public class class_CJ_lib
    {
        // ControlJob Information Object

        public static int EncodeTCJ_INFO(ref DSHMSG smsg, TCJ_INFO info)
        {
            // Calls D_PutITEM_L with 6 and then hands the attribute body to
            // class_OBJ_lib.EncodeObjAttr only if that call succeeded. Any negative status from
            // either step is reported as abt, and success as ok.
            int rc = eEXIT_CODE.ok;

            rc = HSMS.D_PutITEM_L(ref smsg, 6);
            if (rc >= eEXIT_CODE.ok)
            {
                rc = class_OBJ_lib.EncodeObjAttr(ref smsg, info);
            }

            if (rc < eEXIT_CODE.ok)
                return eEXIT_CODE.abt;

            return eEXIT_CODE.ok;
        }

        public static int DecodeTCJ_INFO(ref DSHMSG smsg, ref TCJ_INFO info)
        {
            // Reads a fixed sequence after D_GetITEM_LX with 8: index, state, objspec_flag,
            // objspec, objtype_flag, objtype and cjid. The remainder goes to
            // class_OBJ_lib.DecodeObject. This read order is the layout the incoming message must
            // follow.
            int rc = eEXIT_CODE.ok;

            rc = HSMS.D_GetITEM_LX(ref smsg, 8);
            if (rc >= eEXIT_CODE.ok)
            {
                rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref info.index, 1);
                // Statuses are OR-ed together, and OR of any negative int keeps the sign bit set.
                // One failed read therefore makes rc negative, though the remaining reads still
                // run before the check.
                rc |= HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref info.state, 1);
                rc |= HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref info.objspec_flag, 1);
                rc |= HSMS.D_GetITEM_A(ref smsg, ref info.objspec);
                rc |= HSMS.D_GetItem(ref smsg, HSMS.ICODE_U4, ref info.objtype_flag, 1);
                rc |= HSMS.D_GetITEM_A(ref smsg, ref info.objtype);
                rc |= HSMS.D_GetITEM_A(ref smsg, ref info.cjid);
                if (rc >= eEXIT_CODE.ok)
                {
                    rc = class_OBJ_lib.DecodeObject(ref smsg, ref info);
                }
            }
            // Every failure, from the list header, a field read or DecodeObject, collapses to abt.
            // info may by then be partly filled.
            if (rc < eEXIT_CODE.ok)
                return eEXIT_CODE.abt;

            return eEXIT_CODE.ok;
        }

        /* バックアップ情報の復旧 */
        public static int restore_backup_data(TCJ_INFO info)
        {
            // Installs a backup TCJ_INFO under its cjid in EngAPI.M_CJ. Both branches store info
            // through the same set call. The only difference is that an entry already registered
            // under that id is cleared first, so its old contents do not linger.
            int rc = eEXIT_CODE.ok;
            TCJ_INFO cj_info;

            cj_info = EngAPI.M_CJ.get_TCJ_INFO (info.cjid);
            if (cj_info != null)
            {
                // Clears the object currently registered, not the incoming info, before set swaps
                // in the backup copy.
                cj_info.clear();
                rc = EngAPI.M_CJ.set(info.cjid, info);
            }
            else
            {
                rc = EngAPI.M_CJ.set(info.cjid, info);
            }
            // Any negative result from set is reported as abt; otherwise ok is returned.
            if (rc < eEXIT_CODE.ok)
            { // Error
                return eEXIT_CODE.abt;
            }
            return eEXIT_CODE.ok;
        }
    }

    //***********************************************************************
    //* Equipment configuration 
    //***********************************************************************
    public class class_CONFIG
    {
        /// <summary>
        /// Each keyword's position is its CMD_ id. For example, "LOG_LIFE" sits at 8, matching
        /// CMD_LOG_LIFE, and "TRACE_STIME" sits at 30, matching CMD_STIME. Entries must be
        /// uppercase because get_cmd_index uppercases its input before comparing. The empty string
        /// ends the search.
        /// </summary>
        private static string[] CommConfCmdTab = new string[]{
            "COMMDEF","COMM_PORT","COMM_DEVICE","COMM_SIDE","INFO_FILE", "INFO_BACKUP","BKUP_PATH","LOG_PATH",
            "LOG_LIFE","SPOOL_PATH",
            "PP_COUNT","FPP_COUNT","RCP_COUNT","CAR_COUNT","CAR_CAPACITY","CJ_COUNT","PRJ_COUNT",
            "TRACE_COUNT","SUBST_COUNT","RTC_COUNT","POD_COUNT",
            "POD_CAPACITY","MON_ENABLE","MON_PORT",
            "MON_DEVICE","S1F13_SEND","NO_MBLK","WBIT_S6F1","WBIT_S6F11",
            "LEN_ALTX","TRACE_STIME","LOG_MODE","RP_LISTV","LOG_FILE",
            "LOG_SIZE","EC_COUNT","SV_COUNT","DV_COUNT", "RP_COUNT",
            "CE_COUNT","AL_COUNT","S5F5_MODE",""};
        
        // Command ID
        public const int CMD_COMMDEF = 0;
        public const int CMD_COMM_PORT = 1;
        public const int CMD_COMM_DEVICE = 2;
        public const int CMD_COMM_SIDE = 3;
        public const int CMD_EQ_INFO_FILE = 4;
        public const int CMD_INFO_BACKUP = 5;
        public const int CMD_BKUP_PATH = 6;
        public const int CMD_LOG_PATH = 7;
        public const int CMD_LOG_LIFE = 8;
        public const int CMD_SPOOL_PATH = 9;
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
        public const int CMD_MON_ENABLE=22;
        public const int CMD_MON_PORT=23;
        public const int CMD_MON_DEVICE=24;
        public const int CMD_S1F13_SEND = 25;
        public const int CMD_NO_MBLK = 26;
        public const int CMD_WBIT_S6F1 = 27;
        public const int CMD_WBIT_S6F11 = 28;
        public const int CMD_LEN_ALTX = 29;
        public const int CMD_STIME = 30;
        public const int CMD_LOG_MODE = 31;
        public const int CMD_RP_LISTV = 32;
        public const int CMD_LOG_FILE = 33;
        public const int CMD_LOG_SIZE = 34;
        public const int CMD_EC_COUNT = 35;
        public const int CMD_SV_COUNT = 36;
        public const int CMD_DV_COUNT = 37;
        public const int CMD_RP_COUNT = 38;
        public const int CMD_CE_COUNT = 39;
        public const int CMD_AL_COUNT = 40;
        public const int CMD_S5F5_MODE = 41;

        /// <summary>
        /// 128 * 1024, which is 131072 bytes.
        /// </summary>
        public const int MAX_BYTE_LENGTH=128 * 1024;

        /// <summary>
        /// Reader for the conf file, opened by setup_configuration and closed by it on each of its
        /// returns after the file was opened.
        /// </summary>
        public static StreamReader strmR;

        /// <summary>
        /// Matching is case-insensitive because only the input is uppercased. For example,
        /// "log_life" becomes "LOG_LIFE" and returns 8. Unknown names return -1, which cmd_process
        /// treats as failure. A null cmd throws on ToUpper.
        /// </summary>
        public static int get_cmd_index(string cmd)
        {
            int i = 0;

            cmd = cmd.ToUpper();
            while (CommConfCmdTab[i] != "")
            {
                if (CommConfCmdTab[i] == cmd)
                    return (i);
                i++;
            }
            return -1;
        }

        /// <summary>
        /// Defaults applied before the file is read, so any matching line in the file overrides
        /// them. altx_length starts at CMD_AL_COUNT, whose value 40 is also the lower bound
        /// LEN_ALTX accepts.
        /// </summary>
        public static void init_config()
        {
            EngAPI.config.altx_length = CMD_AL_COUNT;
            EngAPI.config.stime = "YYYYMMDDHHNNSSCC";
            EngAPI.config.s1f13_send = 2;
        }
        //--------------------------------------------------------------
        // 起動設定ファイル（*.conf）の読み込みと内容の登録処理
        //--------------------------------------------------------------
        public static int setup_configuration(string conf_file, ref string err_str)
        {
            // Reads the conf file one line at a time: strip the comment, skip blank lines, split
            // into key and value, then apply through cmd_process. Processing stops at the first
            // bad line. Settings applied by earlier lines stay in EngAPI.config, because nothing
            // is rolled back.
            int rc = eEXIT_CODE.ok;
            err_str = "";
            string line;
            string szLines;
            int line_no = 0;
            string[] items;
            int item_count;
            string cmd = "";

            init_config();

            // A missing file is reported in err_str with the file name and returns abt before any
            // line is read. The defaults from init_config are already in place at that point.
            strmR = File.Exists(conf_file) ? new StreamReader(conf_file) : null;
            if (strmR == null)
            {
                err_str = "装置起動ﾌｧｲﾙ " + conf_file + " が見つかりませんでした";
                return eEXIT_CODE.abt;
            }
            while (true)
            {
                // szLines keeps the untrimmed text so the split error can quote the line exactly
                // as written.
                line = szLines = strmR.ReadLine();
                if (line == null)
                    break;
                // line_no counts every physical line, including blank and comment-only ones, so it
                // matches the line's position in the file.
                line_no++;
                line = line.Trim();

                // The comment is cut before the blank test, so a line holding only a comment is
                // skipped just like an empty one.
                line = class_str.cut_comment(line);
                if (line == "")
                    continue;
                line = line.Trim();
                line = class_str.TrimReverse(line);

                // コマンドと設定数値の分離処理
                items = line.Split('=');
                // Exactly one '=' is required. "LOG_LIFE = 6" splits into "LOG_LIFE " and " 6". A
                // line with no '=' or with a second '=' in the value fails here, closes the reader
                // and returns abt.
                item_count = items.Length;
                if (item_count != 2)
                {
                    err_str = "line=" + line_no + " \"" + szLines + "\" command error";
                    rc = eEXIT_CODE.abt;
                    strmR.Close();
                    return rc;
                }
                // The key is passed through TrimReverse while the value gets Trim, so the
                // whitespace around '=' does not reach cmd_process.
                cmd = class_str.TrimReverse(items[0]);
                items[1] = items[1].Trim();

                // コマンドの解析及び設定数値のチェック
                rc = cmd_process(cmd, items[1], line_no + 1, ref err_str);
                // The first failing command ends the loop; lines after it are never read.
                if (rc < eEXIT_CODE.ok)
                {
                    break;
                }
            }
            // On failure, whatever message cmd_process left in err_str is replaced by one naming
            // only the failing command.
            if (rc < eEXIT_CODE.ok)
            {
                err_str = "cmd_str = " + cmd + " error";
            }
            strmR.Close();
            return rc;
        }

        //--------------------------------------------------------------
        // コマンド解析処理
        //--------------------------------------------------------------
        public static int cmd_process(string cmd, string para, int line_no, ref string err_str)
        {
            // Maps the keyword to its table index, then validates para and stores it into
            // EngAPI.config. Counts are also mirrored into the matching EngAPI.max_* field. An
            // unknown keyword returns abt without touching err_str.
            int rc = eEXIT_CODE.ok;
            int value = 0;
            string para_up;
            int cmd_no = get_cmd_index(cmd);
            if (cmd_no < eEXIT_CODE.ok)
            {
                return eEXIT_CODE.abt;
            }
            switch (cmd_no)
            {
                // コマンド　"COMMDEF"
                case 0:
                    EngAPI.config.comm_def = para;
                    break;
                // コマンド　"COMM_PORT"
                case 1:
                    // Only 0 through 7 inclusive is accepted; "8" or a non-number sets err_str and
                    // returns abt.
                    if (get_num_value(para, 0, 7, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.comm_port = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " COMM_PORT  cmd error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"COMM_DEVICE"
                case 2:
                    if (get_num_value(para, 0, 7, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.comm_device = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " COMM_DEVICE  cmd error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"COMM_SIDE"
                case 3:
                    // Comparison is case-insensitive: "host" stores 0 and "Equipment" stores 1.
                    // Any other word returns abt and leaves err_str empty.
                    para_up = para.ToUpper();
                    rc = eEXIT_CODE.ok;
                    if (para_up == "HOST")
                    {
                        EngAPI.config.comm_side = 0;
                    }
                    else if (para_up == "EQUIPMENT")
                    {
                        EngAPI.config.comm_side = 1;
                    }
                    else
                    {
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"INFO_FILE"
                case CMD_EQ_INFO_FILE:
                    // Stored as given; the path is not checked here.
                    EngAPI.config.eq_info_file = para;
                    break;
                // コマンド　"BKUP_PATH"
                case CMD_BKUP_PATH:
                    EngAPI.config.bkup_path = para;
                    // The backup directory is created as soon as the line is processed, before any
                    // later line can fail. Directory.CreateDirectory throws on an invalid path
                    // rather than returning a status.
                    if (!Directory.Exists(para))
                    {
                        Directory.CreateDirectory(para);
                    }
                    break;
                // コマンド　"LOG_PATH"
                case CMD_LOG_PATH:
                    EngAPI.config.log_path = para;
                    break;
                // コマンド　"LOG_LIFE"
                case CMD_LOG_LIFE:
                    // Accepts 1 through 12. A rejected value leaves the default of 6 from
                    // TCONFIG_INFO in place.
                    if (get_num_value(para, 1, 12, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.log_life = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " LOG_LIFE  cmd error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"SPOOL_PATH"
                case CMD_SPOOL_PATH:
                    EngAPI.config.spool_path = para;
                    break;
                // コマンド　"PP_COUNT"
                case CMD_PP_COUNT:
                    // No range check beyond parsing succeeding. Both kpp_count and EngAPI.max_ppid
                    // are set, so a later TCONFIG_INFO.init, which copies max_ppid back into
                    // kpp_count, keeps the file's value.
                    if (class_str.get_num_value(para, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.kpp_count = value;
                        EngAPI.max_ppid = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " PP_COUNT  error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"FPP_COUNT"
                case CMD_FPP_COUNT:
                    if (class_str.get_num_value(para, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.kfpp_count = value;
                        EngAPI.max_fppid = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " FPP_COUNT  cmd error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"RCP_COUNT"
                case CMD_RCP_COUNT:
                    if (class_str.get_num_value(para, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.krcp_count = value;
                        EngAPI.max_rcpid = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " RCP_COUNT  cmd error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"CAR_COUNT"
                case CMD_CAR_COUNT:
                    if (class_str.get_num_value(para, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.kcar_count = value;
                        EngAPI.max_carid = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " CAR_COUNT  cmd error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"CAR_CAPACITY"
                case CMD_CAR_CAPACITY:
                    // Unlike the counts above, capacity has no EngAPI.max_* mirror, so
                    // TCONFIG_INFO.init resets it to 25.
                    if (class_str.get_num_value(para, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.kcar_capacity = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " CAR CAPACITY  cmd error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"CJ_COUNT"
                case CMD_CJ_COUNT:
                    if (class_str.get_num_value(para, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.kcj_count = value;
                        EngAPI.max_cjid = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " CJ_COUNT  cmd error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"PRJ_COUNT"
                case CMD_PRJ_COUNT:
                    if (class_str.get_num_value(para, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.kprj_count = value;
                        EngAPI.max_prjid = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " PRJ_COUNT  cmd error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"TRACE_COUNT"
                case CMD_TRACE_COUNT:
                    // TRACE_COUNT also sets max_traceid, but TCONFIG_INFO.init assigns a fixed 64
                    // to ktrace_count rather than reading max_traceid.
                    if (class_str.get_num_value(para, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.ktrace_count = value;
                        EngAPI.max_traceid = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " TRACE_COUNT  cmd error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"SUBST_COUNT"
                case CMD_SUBST_COUNT:
                    if (class_str.get_num_value(para, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.ksubst_count = value;
                        EngAPI.max_substid = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " SUBST_COUNT  cmd error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"RTC_COUNT"
                case CMD_RTC_COUNT:
                    // krtc_count has no mirror, and TCONFIG_INFO.init assigns 64 to it; the same
                    // holds for POD_COUNT and POD_CAPACITY below.
                    if (class_str.get_num_value(para, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.krtc_count = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " RTC_COUNT  cmd error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"POD_COUNT"
                case CMD_POD_COUNT:
                    if (class_str.get_num_value(para, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.kpod_count = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " POD_COUNT  cmd error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"POD_CAPACITY"
                case CMD_POD_CAPACITY:
                    if (class_str.get_num_value(para, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.kpod_capacity = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " pod CAPACITY  cmd error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"S1F13_SEND"
                case CMD_S1F13_SEND:
                    // Parsed without a range check and overrides the default of 2 set in
                    // init_config.
                    if (class_str.get_num_value(para, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.s1f13_send = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " S1F13_SEND  cmd error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"NO_MBLK"
                case CMD_NO_MBLK:
                    // This and the two WBIT settings accept only 0 or 1; "2" is rejected with an
                    // error message.
                    if (get_num_value(para, 0, 1, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.no_mblk = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " NO_MBLK  cmd error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"WBIT_S6F1"
                case CMD_WBIT_S6F1:
                    if (get_num_value(para, 0, 1, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.s6f1_wbit = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " WBIT_S6F1  cmd error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"WBIT_S6F11"
                case CMD_WBIT_S6F11:
                    if (get_num_value(para, 0, 1, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.s6f11_wbit = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " WBIT_S6F11  cmd error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"LEN_ALTX"
                case CMD_LEN_ALTX:
                    // The allowed range is 40 (the value of CMD_AL_COUNT) through 128. "80" is
                    // stored in both config.altx_length and EngAPI.altx_size, while "20" is
                    // rejected and the default of 40 remains.
                    if (get_num_value(para, CMD_AL_COUNT, 128, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.altx_length = value;
                        EngAPI.altx_size = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " LEN_ALTX  cmd error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"TRACE_STIME"
                case 30: 	// TimeFormat         
                    // Any text is accepted and replaces the default pattern from init_config; its
                    // format is not validated here.
                    EngAPI.config.stime = para;
                    break;
                // コマンド　"EC_COUNT"
                case CMD_EC_COUNT:
                    if (class_str.get_num_value(para, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.kec_count = value;
                        EngAPI.max_ecid = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " EC_COUNT  error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"SV_COUNT"
                case CMD_SV_COUNT:
                    if (class_str.get_num_value(para, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.ksv_count = value;
                        EngAPI.max_svid = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " SV_COUNT  error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"DV_COUNT"
                case CMD_DV_COUNT:
                    if (class_str.get_num_value(para, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.kdv_count = value;
                        EngAPI.max_dvid = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " DV_COUNT  error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"RP_COUNT"
                case CMD_RP_COUNT:
                    if (class_str.get_num_value(para, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.krp_count = value;
                        EngAPI.max_rpid = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " RP_COUNT  error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"CE_COUNT"
                case CMD_CE_COUNT:
                    if (class_str.get_num_value(para, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.kce_count = value;
                        EngAPI.max_ceid = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " CE_COUNT  error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // コマンド　"AL_COUNT"
                case CMD_AL_COUNT:
                    if (class_str.get_num_value(para, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.kal_count = value;
                        EngAPI.max_alid = value;
                    }
                    else
                    {
                        err_str = "line=" + line_no + " AL_COUNT  error";
                        rc = eEXIT_CODE.abt;
                    }
                    break;
                // A value outside 0 to 1, or a non-number, is ignored: rc stays ok and s5f5_mode
                // keeps its previous value.
                case CMD_S5F5_MODE:
                    if (get_num_value(para, 0, 1, ref value) == eEXIT_CODE.ok)
                    {
                        EngAPI.config.s5f5_mode = value;
                    }
                    break;
                // These keywords are recognised, so they do not fail the load, but their values
                // are discarded.
                case CMD_INFO_BACKUP:
                case CMD_MON_ENABLE:
                case CMD_MON_PORT:
                case CMD_MON_DEVICE:
                case CMD_LOG_MODE:
                case CMD_RP_LISTV:
                case CMD_LOG_FILE:
                case CMD_LOG_SIZE:
                    break;

                // Every index the table yields has a case above, so this branch is reached only if
                // a keyword is added to CommConfCmdTab without a matching case.
                default:
                    rc = eEXIT_CODE.abt;
                    break;
            }

            return rc;
        }

        /// <summary>
        /// Parses with class_str.get_num_value and then checks min &lt;= value &lt;= max, both ends
        /// inclusive. A parse failure and an out-of-range number both give abt. Example: min 0, max
        /// 7 and "9" returns abt.
        /// </summary>
        public static int get_num_value(string para, int min, int max, ref int value)
        {
            if (class_str.get_num_value(para, ref value) == eEXIT_CODE.ok)
            {
                if (value >= min && value <= max)
                {
                    return eEXIT_CODE.ok;
                }
                else
                {
                    return eEXIT_CODE.abt;
                }
            }
            else
            {
                return eEXIT_CODE.abt;
            }
        }
    }

    //***********************************************************************
    //* Equipment information data
    //***********************************************************************
    public class TCONFIG_INFO
    {
        // コンフィグレーションファイル名称
        public string config_file;

        // CIM-Spider通信定義ﾌｧｲﾙ名
        public string comm_def;
        // HOST/EQUIPMENT切替
        public int comm_side;
        // HOST通信ﾎﾟｰﾄNo
        public int comm_port;
        // HOST通信ﾃﾞﾊﾞｲｽNo
        public int comm_device;
        // 装置情報ﾌｧｲﾙ名
        public string eq_info_file;
        // 情報復旧機能
        public int info_backup;

        // K_EC数 : SECS EC項目
        public int kec_count;
        // K_SV数 : SECS SV項目数
        public int ksv_count;
        // K_DV数 : SECS DV項目数
        public int kdv_count;
        // K_RP数 : SECS RP項目数
        public int krp_count;
        // K_CE数 : SECS CE項目数
        public int kce_count;
        // K_AL数 : SECS AL項目数
        public int kal_count;

        // K_PP_SELECTｺﾏﾝﾄﾞ選択条件
        public int kpp_select;
        // K_PP数
        public int kpp_count;
        // K_FPP数
        public int kfpp_count;
        // K_RCP数
        public int krcp_count;
        // K_CAR数
        public int kcar_count;
        // K_CAR CAPACITY
        public int kcar_capacity;
        // K_SUBST数
        public int ksubst_count;
        // K_CJ数
        public int kcj_count;
        // K_PRJ数
        public int kprj_count;
        // K_TRACE数
        public int ktrace_count;
        // K_RTC数
        public int krtc_count;
        // K_POD数
        public int kpod_count;
        // K_POD CAPACITY
        public int kpod_capacity;
        // ﾓﾆｴ接続機能
        public int mon_enable;
        // ﾓﾆｴ通信ﾎﾟｰﾄ
        public int mon_port;
        // ﾓﾆｴ通信ﾃﾞﾊﾞｲｽ
        public int mon_device;
        // E30 S1F13、S1F14の自動発行オプション
        public int s1f13_send;
        // HSMS Message用バッファ初期化動作
        public int no_mblk;
        // S6F1 Wait Bit設定
        public int s6f1_wbit;
        // S6F11 Wait Bit設定
        public int s6f11_wbit;
        // TIME FORMAT
        public string stime;
        // ALTX長
        public int altx_length;

        // S5F5 Control Mode
        public int s5f5_mode;

        // FMT_PPID
        public int fmt_ppid;
        // FMT_PPBODY
        public int fmt_ppbody;
        // FMT_ALID
        public int fmt_alid;
        // FMT_ALCD
        public int fmt_alcd;
        // FMT_VID
        public int fmt_vid;
        // FMT_CEID
        public int fmt_ceid;
        // FMT_RPID
        public int fmt_rpid;

        /// <summary>
        /// Stored as 0 or 1 only; the setter folds any nonzero argument to 1, so 5 becomes 1.
        /// </summary>
        public int MdlnLenFree_mode;
        public void setMdlnLenFree_mode(int f)
        {
            if (f != 0)
            {
                MdlnLenFree_mode = 1;
            }
            else
            {
                MdlnLenFree_mode = 0;
            }
        }
        public int getMdlnLenFree_mode()
        {
            return MdlnLenFree_mode;
        }

        /// <summary>
        /// Relative defaults used when the conf file has no BKUP_PATH, LOG_PATH or SPOOL_PATH line.
        /// </summary>
        public string bkup_path = "..\\backup";
        public string log_path = "..\\log";
        /// <summary>
        /// Six, which lies inside the 1 to 12 range cmd_process enforces for LOG_LIFE.
        /// </summary>
        public int log_life = 6;
        public string spool_path = "..\\spool";

        public int get_altx_length()
        {
            return altx_length;
        }

        /// <summary>
        /// Pulls counts from the EngAPI.max_* fields and sets fixed values for the rest. Run after
        /// setup_configuration, it keeps the PP, FPP, RCP, CAR, SUBST, CJ and PRJ counts from the
        /// file. It resets ktrace_count, krtc_count and kpod_count to 64, and kcar_capacity and
        /// kpod_capacity to 25.
        /// </summary>
        public void init()
        {
            kpp_count = EngAPI.max_ppid;
            kfpp_count = EngAPI.max_fppid;
            krcp_count = EngAPI.max_rcpid;

            kcar_count = EngAPI.max_carid;
            kcar_capacity = 25;

            /* control job */
            ksubst_count = EngAPI.max_substid;
            kcj_count = EngAPI.max_cjid;
            kprj_count = EngAPI.max_prjid;
            // Fixed at 64 even though TRACE_COUNT updates EngAPI.max_traceid.
            ktrace_count = 64;

            krtc_count = 64;
            kpod_count = 64;
            kpod_capacity = 25;
        }
    };
}
