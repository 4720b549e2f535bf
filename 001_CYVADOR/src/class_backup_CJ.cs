/*
 * Writes a snapshot of the objects held by the EngAPI managers (control jobs, FPP, PP, process
 * jobs, recipes, reports, substrates, and the EC, SV and DV variables) to a rotating backup file.
 * Each backup_info builds one HSMS message that is a list of a timestamp and a list of per-object
 * entries. Only if every encoding step succeeded does it rotate the files for its BE_ kind, write
 * the message to slot 0 and display it; otherwise the existing files stay untouched. The message
 * buffer is freed on both paths. Most classes hold their own mutex across the whole loop, while
 * reports and variables lock per entry.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;
using HSMS = FenriRex.clsHSMS_DLL;
using HSMS_LIB = FenriRex.HSMS_LIB;
using CF = FenriRex.CommonFunc;

namespace CYVADOR
{
    class class_backup_CJ
    {
        /// <summary>
        /// Buffer size passed to setup_DSHMSG; every backup class repeats the same 65536 value for
        /// its own message.
        /// </summary>
        static public int BUFF_SIZE = 65536;
        /// <summary>
        /// Holds the control-job mutex while the job table is read and encoded, so the snapshot
        /// reflects a single moment, and releases it before any file work.
        /// </summary>
        static public void backup_info()
        {
            int cnt;
            int ret = 0;
            class_CJ.get_mutex();

            //*******************
            // Encoding
            //*******************
            DSHMSG smsg = new DSHMSG();

            HSMS_LIB.setup_DSHMSG(ref smsg, class_backup.S_CJ, class_backup.F_CJ, 0, BUFF_SIZE);

            DateTime dt = DateTime.Now;
            // Sixteen-character local timestamp: a four-digit year, then two digits each for
            // month, day, 24-hour hour, minute, second and hundredths of a second.
            string s = dt.ToString("yyyyMMddHHmmssff");
            // Outer list of two elements: the timestamp, then the entry list whose declared length
            // comes from get_id_count.
            HSMS.D_PutITEM_L(ref smsg, 2);
            HSMS.D_PutITEM_A(ref smsg, s);
            cnt = EngAPI.M_CJ.get_id_count();
            HSMS.D_PutITEM_L(ref smsg, cnt);

            // Scans every slot up to max_count and encodes each non-null one, treating null slots
            // as gaps. One entry is written per non-null slot, so that number must equal the
            // header count from get_id_count for the list to agree with its header. cnt counts
            // down once per entry written.
            for (int i = 0; i < EngAPI.M_CJ.max_count && cnt >= 0; i++)
            {
                if (EngAPI.M_CJ.cjid_list[i] != null)
                {
                    string key = EngAPI.M_CJ.cjid_list[i];
                    TCJ_INFO tcj_info = EngAPI.M_CJ.get_TCJ_INFO(key);

                    // The entry list declares 8 elements; seven are written here, so EncodeObjAttr
                    // must append exactly one more item as the eighth.
                    HSMS.D_PutITEM_L(ref smsg, 8);
                    HSMS.D_PutItem(ref smsg, HSMS_LIB.USER_4B, ref tcj_info.index, 1);
                    HSMS.D_PutItem(ref smsg, HSMS_LIB.USER_4B, ref tcj_info.state, 1);
                    HSMS.D_PutItem(ref smsg, HSMS_LIB.USER_4B, ref tcj_info.objspec_flag, 1);
                    HSMS.D_PutITEM_A(ref smsg, tcj_info.objspec);
                    HSMS.D_PutItem(ref smsg, HSMS_LIB.USER_4B, ref tcj_info.objtype_flag, 1);
                    HSMS.D_PutITEM_A(ref smsg, tcj_info.objtype);
                    HSMS.D_PutITEM_A(ref smsg, key);

                    ret = class_OBJ_lib.EncodeObjAttr(ref smsg, tcj_info);
                    // A failed encoding stops the loop and leaves ret negative, which later skips
                    // rotation and writing, so the previous backup set is kept.
                    if (ret < 0)
                    {
                        break;
                    }

                    cnt--;
                }
            }


            //*******************
            // End of Encoding
            //*******************
            class_CJ.rls_mutex();

            // The mutex is already released at this point, so file rotation and writing run
            // outside the lock.
            if (ret >= 0)
            {
                // The backup files are rotated first, so that slot 0 is free for the new file.
                // BE_CJ selects the control-job backup set. Each backup class below uses its own
                // BE_ kind, and these kinds must stay distinct.
                class_backup.shift_backup_file(class_backup.BE_CJ);
                string name = class_backup.get_backup_file_name(class_backup.BE_CJ, 0);
                class_backup.write_backup_file(name, ref smsg);
                disp_DSHMSG.disp_msg_detail(ref smsg, "backup");
            }

            // Freed whether or not the file was written.
            HSMS_LIB.free_DSHMSG(ref smsg);

        }
    }

    class class_backup_FPP
    {
        static public int BUFF_SIZE = 65536;
        /// <summary>
        /// Same flow as the control-job backup, run under the FPP mutex.
        /// </summary>
        static public void backup_info()
        {
            int cnt;
            int ret = 0;
            class_FPP.get_mutex();

            //*******************
            // Encoding
            //*******************
            DSHMSG smsg = new DSHMSG();

            HSMS_LIB.setup_DSHMSG(ref smsg, class_backup.S_FPP, class_backup.F_FPP, 0, BUFF_SIZE);

            DateTime dt = DateTime.Now;
            string s = dt.ToString("yyyyMMddHHmmssff");
            HSMS.D_PutITEM_L(ref smsg, 2);
            HSMS.D_PutITEM_A(ref smsg, s);
            cnt = EngAPI.M_FPP.get_id_count();
            HSMS.D_PutITEM_L(ref smsg, cnt);

            for (int i = 0; i < EngAPI.M_FPP.max_count && cnt >= 0; i++)
            {
                if (EngAPI.M_FPP.fppid_list[i] != null)
                {
                    string key = EngAPI.M_FPP.fppid_list[i];
                    TFPP_INFO tfpp_info = EngAPI.M_FPP.get_TFPP_INFO(key);

                    // Four elements: index, state and fppid are written here, and EncodeTFPP_INFO
                    // appends the fourth.
                    HSMS.D_PutITEM_L(ref smsg, 4);
                    HSMS.D_PutItem(ref smsg, HSMS_LIB.USER_4B, ref tfpp_info.index, 1);
                    HSMS.D_PutItem(ref smsg, HSMS_LIB.USER_4B, ref tfpp_info.state, 1);
                    HSMS.D_PutITEM_A(ref smsg, tfpp_info.fppid);

                    ret = class_FPP_lib.EncodeTFPP_INFO(ref smsg, tfpp_info);
                    if (ret < 0)
                    {
                        break;
                    }

                    cnt--;
                }
            }


            //*******************
            // End of Encoding
            //*******************
            class_FPP.rls_mutex();

            if (ret >= 0)
            {
                class_backup.shift_backup_file(class_backup.BE_FPP);
                string name = class_backup.get_backup_file_name(class_backup.BE_FPP, 0);
                class_backup.write_backup_file(name, ref smsg);
                disp_DSHMSG.disp_msg_detail(ref smsg, "backup FPP");
            }

            HSMS_LIB.free_DSHMSG(ref smsg);

        }
    }

    class class_backup_PP
    {
        static public int BUFF_SIZE = 65536;
        /// <summary>
        /// Same flow under the PP mutex; no wrapper list is written here, so EncodeTPP_INFO writes
        /// each entry in full.
        /// </summary>
        static public void backup_info()
        {
            int cnt;
            int ret = 0;
            class_PP.get_mutex();

            //*******************
            // Encoding
            //*******************
            DSHMSG smsg = new DSHMSG();

            HSMS_LIB.setup_DSHMSG(ref smsg, class_backup.S_PP, class_backup.F_PP, 0, BUFF_SIZE);

            DateTime dt = DateTime.Now;
            string s = dt.ToString("yyyyMMddHHmmssff");
            HSMS.D_PutITEM_L(ref smsg, 2);
            HSMS.D_PutITEM_A(ref smsg, s);
            cnt = EngAPI.M_PP.get_id_count();
            HSMS.D_PutITEM_L(ref smsg, cnt);

            for (int i = 0; i < EngAPI.M_PP.max_count && cnt >= 0; i++)
            {
                if (EngAPI.M_PP.ppid_list[i] != null)
                {
                    string key = EngAPI.M_PP.ppid_list[i];
                    TPP_INFO tpp_info = EngAPI.M_PP.get_TPP_INFO(key);

                    ret = class_PP_lib.EncodeTPP_INFO(ref smsg, tpp_info);
                    if (ret < 0)
                    {
                        break;
                    }

                    cnt--;
                }
            }


            //*******************
            // End of Encoding
            //*******************
            class_PP.rls_mutex();

            if (ret >= 0)
            {
                class_backup.shift_backup_file(class_backup.BE_PP);
                string name = class_backup.get_backup_file_name(class_backup.BE_PP, 0);
                class_backup.write_backup_file(name, ref smsg);
                disp_DSHMSG.disp_msg_detail(ref smsg, "backup");
            }

            HSMS_LIB.free_DSHMSG(ref smsg);

        }
    }

    class class_backup_PRJ
    {
        static public int BUFF_SIZE = 65536;
        /// <summary>
        /// Same flow under the process-job mutex.
        /// </summary>
        static public void backup_info()
        {
            int cnt;
            int ret = 0;
            class_PRJ.get_mutex();

            //*******************
            // Encoding
            //*******************
            DSHMSG smsg = new DSHMSG();

            HSMS_LIB.setup_DSHMSG(ref smsg, class_backup.S_PRJ, class_backup.F_PRJ, 0, BUFF_SIZE);

            DateTime dt = DateTime.Now;
            string s = dt.ToString("yyyyMMddHHmmssff");
            HSMS.D_PutITEM_L(ref smsg, 2);
            HSMS.D_PutITEM_A(ref smsg, s);
            cnt = EngAPI.M_PRJ.get_id_count();
            HSMS.D_PutITEM_L(ref smsg, cnt);

            for (int i = 0; i < EngAPI.M_PRJ.max_count && cnt >= 0; i++)
            {
                if (EngAPI.M_PRJ.prjid_list[i] != null)
                {
                    string key = EngAPI.M_PRJ.prjid_list[i];
                    TPRJ_INFO tprj_info = EngAPI.M_PRJ.get_TPRJ_INFO(key);

                    // Three elements: index, state, and a six-element list whose contents all come
                    // from class_S16F11.EncodePrj, so that encoder must write exactly six items.
                    HSMS.D_PutITEM_L(ref smsg, 3);
                    HSMS.D_PutItem(ref smsg, HSMS_LIB.USER_4B, ref tprj_info.index, 1);
                    HSMS.D_PutItem(ref smsg, HSMS_LIB.USER_4B, ref tprj_info.state, 1);
                    HSMS.D_PutITEM_L(ref smsg, 6);
                    ret = class_S16F11.EncodePrj(ref smsg, tprj_info);
                    if (ret < 0)
                    {
                        break;
                    }

                    cnt--;
                }
            }


            //*******************
            // End of Encoding
            //*******************
            class_PRJ.rls_mutex();

            if (ret >= 0)
            {
                class_backup.shift_backup_file(class_backup.BE_PRJ);
                string name = class_backup.get_backup_file_name(class_backup.BE_PRJ, 0);
                class_backup.write_backup_file(name, ref smsg);
                disp_DSHMSG.disp_msg_detail(ref smsg, "backup");
            }

            HSMS_LIB.free_DSHMSG(ref smsg);

        }
    }

    class class_backup_RCP
    {
        static public int BUFF_SIZE = 65536;
        /// <summary>
        /// Same flow under the recipe mutex.
        /// </summary>
        static public void backup_info()
        {
            int cnt;
            int ret = 0;
            class_RCP.get_mutex();

            //*******************
            // Encoding
            //*******************
            DSHMSG smsg = new DSHMSG();

            HSMS_LIB.setup_DSHMSG(ref smsg, class_backup.S_RCP, class_backup.F_RCP, 0, BUFF_SIZE);

            DateTime dt = DateTime.Now;
            string s = dt.ToString("yyyyMMddHHmmssff");
            HSMS.D_PutITEM_L(ref smsg, 2);
            HSMS.D_PutITEM_A(ref smsg, s);
            cnt = EngAPI.M_RCP.get_id_count();
            HSMS.D_PutITEM_L(ref smsg, cnt);

            for (int i = 0; i < EngAPI.M_RCP.max_count && cnt >= 0; i++)
            {
                if (EngAPI.M_RCP.rcpid_list[i] != null)
                {
                    string key = EngAPI.M_RCP.rcpid_list[i];
                    TRCP_INFO trcp_info = EngAPI.M_RCP.get_TRCP_INFO(key);

                    // Six elements: index, state and rcpid are written here, so EncodeTRCP_INFO
                    // supplies the remaining three.
                    HSMS.D_PutITEM_L(ref smsg, 6);
                    HSMS.D_PutItem(ref smsg, HSMS_LIB.USER_4B, ref trcp_info.index, 1);
                    HSMS.D_PutItem(ref smsg, HSMS_LIB.USER_4B, ref trcp_info.state, 1);
                    HSMS.D_PutITEM_A(ref smsg, trcp_info.rcpid);

                    ret = class_RCP_lib.EncodeTRCP_INFO(ref smsg, trcp_info);
                    if (ret < 0)
                    {
                        break;
                    }

                    cnt--;
                }
            }


            //*******************
            // End of Encoding
            //*******************
            class_RCP.rls_mutex();

            if (ret >= 0)
            {
                class_backup.shift_backup_file(class_backup.BE_RCP);
                string name = class_backup.get_backup_file_name(class_backup.BE_RCP, 0);
                class_backup.write_backup_file(name, ref smsg);
                disp_DSHMSG.disp_msg_detail(ref smsg, "backup");
            }

            HSMS_LIB.free_DSHMSG(ref smsg);

        }
    }

    class class_backup_RP
    {
        static public int BUFF_SIZE = 65536;
        /// <summary>
        /// No mutex is held across this loop. do_backup_rp locks class_Report only around each
        /// entry's encoding, so rpid_list and get_TRP_INFO are read outside that lock.
        /// </summary>
        static public void backup_info()
        {
            int cnt;
            DSHMSG smsg = new DSHMSG();
            int ret = 0;

            //*******************
            // Encoding
            //*******************
            HSMS_LIB.setup_DSHMSG(ref smsg, class_backup.S_RP, class_backup.F_RP, 0, BUFF_SIZE);

            DateTime dt = DateTime.Now;
            string s = dt.ToString("yyyyMMddHHmmssff");
            HSMS.D_PutITEM_L(ref smsg, 2);
            HSMS.D_PutITEM_A(ref smsg, s);
            cnt = EngAPI.M_RP.get_id_count();
            HSMS.D_PutITEM_L(ref smsg, cnt);

            // Reads the first cnt slots of rpid_list directly without a null check, so the ids are
            // taken as packed at the front; for example, cnt 3 reads slots 0, 1 and 2.
            for (int i = 0; i < cnt; i++)
            {
                uint rpid = EngAPI.M_RP.rpid_list[i];
                TRP_INFO trp_info = EngAPI.M_RP.get_TRP_INFO(rpid);

                ret = do_backup_rp(ref smsg, trp_info);
                if (ret < 0)
                {
                    break;
                }
            }

            if (ret >= 0)
            {
                class_backup.shift_backup_file(class_backup.BE_RP);
                string name = class_backup.get_backup_file_name(class_backup.BE_RP, 0);
                class_backup.write_backup_file(name, ref smsg);
                disp_DSHMSG.disp_msg_detail(ref smsg, "backup");
            }

            HSMS_LIB.free_DSHMSG(ref smsg);
        }

        /// <summary>
        /// Returns the encoder's result unchanged; a negative value stops the caller's loop.
        /// </summary>
        static public int do_backup_rp(ref DSHMSG smsg, TRP_INFO info)
        {
            int ret = 0;
            class_Report.get_mutex();

            ret = class_RP_lib.EncodeTRP_INFO(ref smsg, info);

            class_Report.rls_mutex();
            return ret;
        }
    }

    class class_backup_SUBST
    {
        static public int BUFF_SIZE = 65536;
        /// <summary>
        /// Same flow as the control-job backup under the substrate mutex, which is released before
        /// the file work.
        /// </summary>
        static public void backup_info()
        {
            int cnt;
            DSHMSG smsg = new DSHMSG();
            int ret = 0;

            class_SUBST.get_mutex();

            //*******************
            // Encoding
            //*******************
            HSMS_LIB.setup_DSHMSG(ref smsg, class_backup.S_SUBST, class_backup.F_SUBST, 0, BUFF_SIZE);

            DateTime dt = DateTime.Now;
            string s = dt.ToString("yyyyMMddHHmmssff");
            HSMS.D_PutITEM_L(ref smsg, 2);
            HSMS.D_PutITEM_A(ref smsg, s);
            cnt = EngAPI.M_SUBST.get_id_count();
            HSMS.D_PutITEM_L(ref smsg, cnt);

            for (int i = 0; i < EngAPI.M_SUBST.max_count && cnt >= 0; i++)
            {
                if (EngAPI.M_SUBST.substid_list[i] != null)
                {
                    string key = EngAPI.M_SUBST.substid_list[i];
                    TSUBST_INFO tsubst_info = EngAPI.M_SUBST.get_TSUBST_INFO(key);

                    ret = do_backup_subst(ref smsg, tsubst_info);
                    if (ret < 0)
                    {
                        break;

                    }

                    cnt--;
                }
            }

            class_SUBST.rls_mutex();

            if (ret >= 0)
            {
                class_backup.shift_backup_file(class_backup.BE_SUBST);
                string name = class_backup.get_backup_file_name(class_backup.BE_SUBST, 0);
                class_backup.write_backup_file(name, ref smsg);
                disp_DSHMSG.disp_msg_detail(ref smsg, "backup");
            }

            HSMS_LIB.free_DSHMSG(ref smsg);
        }

        /// <summary>
        /// Encodes one substrate entry with EncodeSubst and passes its result back. It takes no
        /// lock itself; backup_info holds the substrate mutex for the whole call.
        /// </summary>
        static public int do_backup_subst(ref DSHMSG smsg, TSUBST_INFO info)
        {
            int ret = 0;

            ret = class_SUBST_lib.EncodeSubst(ref smsg, info);

            return ret;
        }

    }

    class class_backup_EC
    {
        static public int BUFF_SIZE = 65536;
        /// <summary>
        /// Backs up the EC variables by encoding the first cnt entries of vid_list with
        /// backup_V.do_backup_v, which takes the variable mutex per entry; no mutex is held across
        /// the loop here.
        /// </summary>
        static public void backup_info()
        {
            int cnt;
            DSHMSG smsg = new DSHMSG();
            int ret = 0;

            //*******************
            // Encoding
            //*******************
            HSMS_LIB.setup_DSHMSG(ref smsg, class_backup.S_EC, class_backup.F_EC, 0, BUFF_SIZE);

            DateTime dt = DateTime.Now;
            string s = dt.ToString("yyyyMMddHHmmssff");
            HSMS.D_PutITEM_L(ref smsg, 2);
            HSMS.D_PutITEM_A(ref smsg, s);
            cnt = EngAPI.M_EC.get_id_count();
            HSMS.D_PutITEM_L(ref smsg, cnt);

            for (int i = 0; i < cnt; i++)
            {
                uint vid = EngAPI.M_EC.vid_list[i];
                TV_INFO info = EngAPI.M_EC.get_TV_INFO(vid);

                // A negative result ends the loop, so nothing is written and the previous EC
                // backup set stays as it was.
                ret = backup_V.do_backup_v(ref smsg, info);
                if (ret < 0)
                {
                    break;
                }
            }

            if (ret >= 0)
            {
                // BE_EC keeps this rotation separate from the SV and DV backup sets.
                class_backup.shift_backup_file(class_backup.BE_EC);
                string name = class_backup.get_backup_file_name(class_backup.BE_EC, 0);
                class_backup.write_backup_file(name, ref smsg);
                disp_DSHMSG.disp_msg_detail(ref smsg, "backup");
            }

            HSMS_LIB.free_DSHMSG(ref smsg);


        }
    }

    class class_backup_SV
    {
        static public int BUFF_SIZE = 65536;
        /// <summary>
        /// Same as the EC backup, but reads the SV table and rotates the BE_SV backup set.
        /// </summary>
        static public void backup_info()
        {
            int cnt;
            DSHMSG smsg = new DSHMSG();
            int ret = 0;

            //*******************
            // Encoding
            //*******************
            HSMS_LIB.setup_DSHMSG(ref smsg, class_backup.S_SV, class_backup.F_SV, 0, BUFF_SIZE);

            DateTime dt = DateTime.Now;
            string s = dt.ToString("yyyyMMddHHmmssff");
            HSMS.D_PutITEM_L(ref smsg, 2);
            HSMS.D_PutITEM_A(ref smsg, s);
            cnt = EngAPI.M_SV.get_id_count();
            HSMS.D_PutITEM_L(ref smsg, cnt);

            for (int i = 0; i < cnt; i++)
            {
                uint vid = EngAPI.M_SV.vid_list[i];
                TV_INFO info = EngAPI.M_SV.get_TV_INFO(vid);

                ret = backup_V.do_backup_v(ref smsg, info);
                if (ret < 0)
                {
                    break;
                }
            }

            if (ret >= 0)
            {
                class_backup.shift_backup_file(class_backup.BE_SV);
                string name = class_backup.get_backup_file_name(class_backup.BE_SV, 0);
                class_backup.write_backup_file(name, ref smsg);
                disp_DSHMSG.disp_msg_detail(ref smsg, "backup");
            }

            HSMS_LIB.free_DSHMSG(ref smsg);


        }
    }

    class class_backup_DV
    {
        static public int BUFF_SIZE = 65536;
        /// <summary>
        /// Same as the EC backup, but reads the DV table and rotates the BE_DV backup set.
        /// </summary>
        static public void backup_info()
        {
            int cnt;
            DSHMSG smsg = new DSHMSG();
            int ret = 0;

            //*******************
            // Encoding
            //*******************
            HSMS_LIB.setup_DSHMSG(ref smsg, class_backup.S_DV, class_backup.F_DV, 0, BUFF_SIZE);

            DateTime dt = DateTime.Now;
            string s = dt.ToString("yyyyMMddHHmmssff");
            HSMS.D_PutITEM_L(ref smsg, 2);
            HSMS.D_PutITEM_A(ref smsg, s);
            cnt = EngAPI.M_DV.get_id_count();
            HSMS.D_PutITEM_L(ref smsg, cnt);

            for (int i = 0; i < cnt; i++)
            {
                uint vid = EngAPI.M_DV.vid_list[i];
                TV_INFO info = EngAPI.M_DV.get_TV_INFO(vid);

                ret = backup_V.do_backup_v(ref smsg, info);
                if (ret < 0)
                {
                    break;
                }
            }

            if (ret >= 0)
            {
                class_backup.shift_backup_file(class_backup.BE_DV);
                string name = class_backup.get_backup_file_name(class_backup.BE_DV, 0);
                class_backup.write_backup_file(name, ref smsg);
                disp_DSHMSG.disp_msg_detail(ref smsg, "backup");
            }

            HSMS_LIB.free_DSHMSG(ref smsg);


        }
    }

    /// <summary>
    /// Encodes one variable for the EC, SV and DV backups as a seven-element list: vid, name,
    /// format, value, a link or limit list, a collection-event list, then a date-time list.
    /// </summary>
    class backup_V
    {
        /// <summary>
        /// Zero passed by reference as the I4 value when a list-format variable has no value
        /// pointer.
        /// </summary>
        static uint zero_data = 0;
        /// <summary>
        /// Each step runs only if every earlier one returned a non-negative result. The class_V
        /// mutex covers the variable's fields through the event list and is released before either
        /// return path. Returns 0 on success, otherwise -1.
        /// </summary>
        static public int do_backup_v(ref DSHMSG smsg, TV_INFO info)
        {
            int ret = 0;
            int fmt = info.format;
            int cnt = info.asize;

            class_V.get_mutex();

            // The header declares seven elements; the seventh, the date-time list, is appended by
            // put_date_time after the mutex is released.
            ret = HSMS.D_PutITEM_L(ref smsg, 7);
            if (ret >= 0)
            {
                ret = HSMS.D_PutItem(ref smsg, HSMS_LIB.USER_4B, ref info.vid, 1);
                if (ret >= 0)
                {
                    ret = HSMS.D_PutITEM_A(ref smsg, info.name);
                    if (ret >= 0)
                    {
                        ret = HSMS.D_PutItem(ref smsg, HSMS_LIB.USER_4B, ref fmt, 1);
                        if (ret >= 0)
                        {
                            string str;

                            // The value item depends on fmt. List-format and TMP variables store
                            // an I4; a null value in any other format gives a zero-length item of
                            // that format; ANSI and JIS8 use the string's byte length; all other
                            // formats write asize elements.
                            if (fmt == HSMS_LIB.ITEM_LIST)
                            {
                                if (info.value == IntPtr.Zero)
                                {
                                    // A list-format variable without a value pointer is written as
                                    // I4 0.
                                    ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_I4, ref zero_data, 1);
                                }
                                else
                                {
                                    ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_I4, info.value, 1);
                                }
                            }
                            else if (fmt == HSMS_LIB.TMP)
                            {
                                // In this branch, TMP values are written as one I4 read from
                                // value.
                                ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_I4, info.value, 1);
                            }
                            else if (info.value == IntPtr.Zero)
                            {
                                // A zero-element item still fills the value position in the
                                // seven-element list.
                                HSMS.D_PutItem(ref smsg, fmt, IntPtr.Zero, 0);
                            }
                            else if (fmt == HSMS_LIB.ANSI || fmt == HSMS_LIB.JIS8)
                            {
                                str = Marshal.PtrToStringAnsi(info.value);
                                // The length comes from the string's byte count as given by
                                // class_str.get_str_byte_length, not from asize.
                                ret = HSMS.D_PutItem(ref smsg, fmt, info.value, class_str.get_str_byte_length(str));
                            }
                            else
                            {
                                if (info.asize > 1)
                                {
                                    //array type 
                                    IntPtr tmp_buffer = smsg.buffer + smsg.length;
                                    int data_len = HSMS_LIB.get_data_fmt_size(fmt) * info.asize;
                                    string fmt_name = HSMS_LIB.get_fmt_name(fmt);
                                    byte[] buffer_byte = new byte[data_len];

                                    Marshal.Copy(info.value, buffer_byte, 0, data_len);
                                    ret = HSMS.D_PutItem(ref smsg, fmt, info.value, info.asize);

                                    Marshal.Copy(tmp_buffer, buffer_byte, 0, data_len);
                                }
                                else
                                {
                                    // Writes asize elements of fmt from the value pointer; asize 1
                                    // gives a scalar.
                                    ret = HSMS.D_PutItem(ref smsg, fmt, info.value, info.asize);
                                }
                            }

                            if (ret >= 0)
                            {
                                // List-format variables are followed by their linked vids, other
                                // formats by their limit definitions. Either way exactly one list
                                // is written, and it is empty when there is nothing to add.
                                if (fmt == HSMS_LIB.ITEM_LIST)
                                {
                                    if (info.link_v_count == 0)
                                    {
                                        ret = HSMS.D_PutITEM_L(ref smsg, 0);
                                    }
                                    else
                                    {
                                        ret = HSMS.D_PutITEM_L(ref smsg, info.link_v_count);
                                        // Each linked vid is written as a 4-byte user item, in
                                        // list order.
                                        for (int i = 0; i < info.link_v_count; i++)
                                        {
                                            ret = HSMS.D_PutItem(ref smsg, HSMS_LIB.USER_4B, ref info.link_vid_list[i], 1);
                                            if (ret < 0)
                                            {
                                                break;
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    if (info.limit == null)
                                    {
                                        ret = HSMS.D_PutITEM_L(ref smsg, 0);
                                    }
                                    else
                                    {
                                        // The outer count is limitid_count, with one three-element
                                        // list per limit.
                                        int limitid_count = info.limit.limitid_count;

                                        ret = HSMS.D_PutITEM_L(ref smsg, limitid_count);
                                        for (int i = 0; i < limitid_count; i++)
                                        {
                                            // Each limit is a three-element list: the limit id as
                                            // a binary item, then the upper and lower bounds.
                                            ret = HSMS.D_PutITEM_L(ref smsg, 3);
                                            if (ret < 0)
                                            {
                                                break;
                                            }

                                            ret = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref info.limit.limitid_list[i].limit_id, 1);
                                            if (ret < 0)
                                            {
                                                break;
                                            }
                                            // ANSI bounds are read as strings from their pointers;
                                            // other formats write each bound as one item in the
                                            // variable's own format.
                                            if (fmt == HSMS_LIB.ANSI)
                                            {
                                                str = Marshal.PtrToStringAnsi(info.limit.limitid_list[i].upperdb);
                                                ret = HSMS.D_PutITEM_A(ref smsg, str);
                                                if (ret < 0)
                                                {
                                                    break;
                                                }

                                                str = Marshal.PtrToStringAnsi(info.limit.limitid_list[i].lowerdb);
                                                ret = HSMS.D_PutITEM_A(ref smsg, str);
                                                if (ret < 0)
                                                {
                                                    break;
                                                }
                                            }
                                            else
                                            {
                                                ret = HSMS.D_PutItem(ref smsg, fmt, info.limit.limitid_list[i].upperdb, 1);
                                                // OR-ing the two results keeps the sign bit of a
                                                // negative one, so a failure in either call still
                                                // fails the check below.
                                                ret |= HSMS.D_PutItem(ref smsg, fmt, info.limit.limitid_list[i].lowerdb, 1);
                                            }

                                            if (ret < 0)
                                            {
                                                break;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }

            if (ret >= 0)
            {
                // Collection-event list: ce_count entries, each a two-element list of event name
                // and event id.
                ret = HSMS.D_PutITEM_L(ref smsg, info.ce_count);
                if (ret >= 0)
                {
                    for (int i = 0; i < info.ce_count; i++)
                    {
                        ret = HSMS.D_PutITEM_L(ref smsg, 2);
                        ret = HSMS.D_PutITEM_A(ref smsg, info.ce_name_list[i]);
                        if (ret < 0)
                        {
                            break;
                        }

                        ret = HSMS.D_PutItem(ref smsg, HSMS_LIB.USER_4B, ref info.ceid_list[i], 1);
                        if (ret < 0)
                        {
                            break;
                        }
                    }
                }
            }

            // Released before both early returns, so no failure path keeps the lock.
            class_V.rls_mutex();

            if (ret < 0)
            {
                return -1;
            }

            // Reads only the clock, so it runs after the lock is released.
            ret = put_date_time(ref smsg);
            if (ret < 0)
            {
                return -1;
            }

            return 0;
        }
        /// <summary>
        /// Writes an eight-element list of unsigned 16-bit values from local time: year, month, day
        /// of week, day, hour, minute, second and millisecond. Returns -1 if any write returned a
        /// negative value, otherwise the OR of the results.
        /// </summary>
        static public int put_date_time(ref DSHMSG smsg)
        {
            int ret;

            DateTime dt = DateTime.Now;

            ret = HSMS.D_PutITEM_L(ref smsg, 8);
            UInt16 data = (UInt16)dt.Year;
            ret |= HSMS.D_PutItem(ref smsg, HSMS_LIB.USER_2B, ref data, 1);
            data = (UInt16)dt.Month;
            ret |= HSMS.D_PutItem(ref smsg, HSMS_LIB.USER_2B, ref data, 1);
            // DayOfWeek counts from Sunday as 0, so a Wednesday is written as 3.
            data = Convert.ToUInt16(dt.DayOfWeek);
            ret |= HSMS.D_PutItem(ref smsg, HSMS_LIB.USER_2B, ref data, 1);
            data = (UInt16)dt.Day;
            ret |= HSMS.D_PutItem(ref smsg, HSMS_LIB.USER_2B, ref data, 1);
            data = (UInt16)dt.Hour;
            ret |= HSMS.D_PutItem(ref smsg, HSMS_LIB.USER_2B, ref data, 1);
            data = (UInt16)dt.Minute;
            ret |= HSMS.D_PutItem(ref smsg, HSMS_LIB.USER_2B, ref data, 1);
            data = (UInt16)dt.Second;
            ret |= HSMS.D_PutItem(ref smsg, HSMS_LIB.USER_2B, ref data, 1);
            data = (UInt16)dt.Millisecond;
            ret |= HSMS.D_PutItem(ref smsg, HSMS_LIB.USER_2B, ref data, 1);

            if (ret < 0)
            {
                return -1;
            }

            return ret;
        }
    }
}
