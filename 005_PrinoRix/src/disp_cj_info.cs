/*
 * Writes a readable dump of control-job data and related SECS replies to the log, one line per
 * field, with indentation showing nesting. disp_class_CJ walks the attribute list and picks a
 * helper for each entry by its attr_index. Each helper prints a count and then numbered entries.
 * The remaining public methods dump S14 error replies, S16F27 command data and command
 * acknowledgements. All output passes through OutLog, and no state is kept between calls.
 */
namespace PrinoRix
{
    class disp_cj_info
    {
        static void OutLog(string str)
        {
            // A newline is appended here, so callers pass bare text, and OutLog("") produces a
            // blank separator line.
            DshLog.log(str + "\n");
            return;
        }

        public static void disp_class_CJ(CYVADOR.TCJ_INFO info)
        {
            OutLog("----- class_CJ - Control Job Class Information");
            OutLog("    objspec    = " + info.objspec);
            OutLog("    objtype    = " + info.objtype);
            OutLog("    objid      = " + info.cjid);
            OutLog("    state      = " + info.state.ToString());
            // The loop is bounded by attr_count, not by the length of attr_list, so attr_count
            // must not exceed the number of elements in attr_list.
            int int_count = info.attr_count;
            OutLog("    attr_count = " + int_count.ToString());
            for (int x = 0; x < int_count; x++)
            {
                // The raw attr_index is printed before the switch, so an attribute that no case
                // handles still shows up as this header line.
                OutLog("      " + x.ToString() + ". attrid  = " + info.attr_list[x].attrid + " x=" + info.attr_list[x].attr_index.ToString());

                // An attr_index with no matching case prints nothing beyond the header line above.
                switch( info.attr_list[x].attr_index )
                {
                    case CYVADOR.OBJ_ATTR.CTRLJOB_ID:
                        OutLog("         cjid    = " + info.attr_list[x].cjid);
                        break;

                    case CYVADOR.OBJ_ATTR.CTRLJOB_INPUT_STREAM_SPEC:
                        disp_TOBJ_TEXT_INFO(info.attr_list[x].car_input_spec_list);
                        break;

                    case CYVADOR.OBJ_ATTR.CTRLJOB_CURR_PROCESS_JOB_STREAM:
                        disp_TOBJ_TEXT_INFO(info.attr_list[x].curr_prjob_list);
                        break;

                    case CYVADOR.OBJ_ATTR.CTRLJOB_DATA_COLLECTION_PLAN:
                        OutLog("         plan    = " + info.attr_list[x].data_collect_plan);
                        break;

                    case CYVADOR.OBJ_ATTR.CTRLJOB_MTRL_OUT_LIST:
                        // The count and the array are passed separately, and the helper trusts
                        // this count when indexing mtr_list.
                        disp_TMTRL_OUT_STAT(info.attr_list[x].mtrl_out_state_list.count, info.attr_list[x].mtrl_out_state_list.mtr_list);
                        break;

                    case CYVADOR.OBJ_ATTR.CTRLJOB_MTRL_OUT_SPEC:
                        disp_TMTRL_OUT_SPEC(info.attr_list[x].mtrl_out_spec_list.count, info.attr_list[x].mtrl_out_spec_list.mtrs_list );
                        break;

                    case CYVADOR.OBJ_ATTR.CTRLJOB_PAUSE_EVENT:
                        disp_TPAUSE_EVENT(info.attr_list[x].pause_event_list);
                        break;

                    case CYVADOR.OBJ_ATTR.CTRLJOB_PROCESSING_CONTROL_SPEC:
                        // The count comes from the list itself, but the helper iterates cslist up
                        // to this value, not up to the array length.
                        disp_DshProcControlSpec(info.attr_list[x].ctrl_spec_list.count, info.attr_list[x].ctrl_spec_list);
                        break;

                    case CYVADOR.OBJ_ATTR.CTRLJOB_PROCESSING_ORDER_MGMT:
                        OutLog("         order mgmt   = " + info.attr_list[x].processing_order_mgmt.ToString());
                        break;

                    case CYVADOR.OBJ_ATTR.CTRLJOB_START_METHOD:
                        // Zero prints False and any other value prints True, so 1 and 255 both
                        // show as True.
                        if (info.attr_list[x].start_method == 0)
                            OutLog("         start method = False");
                        else
                            OutLog("         start method = True");
                        break;

                    case CYVADOR.OBJ_ATTR.CTRLJOB_PROCESS_START_STATE_LIST:
                        disp_TPRJ_STATE_LIST(info.attr_list[x].prj_state_list);
                        break;
                }
            }
        }

        public static void disp_TPRJ_STATE_LIST(CYVADOR.TPRJ_STATE_LIST info)
        {
            OutLog("         count   = " + info.count.ToString());
            if (info.count > 0)
            {
                // Each process job prints as two lines, its numbered prjid and then its state. A
                // count of 2 gives "0. prjid" and state, then "1. prjid" and state.
                for (int x = 0; x < info.count; x++)
                {
                    OutLog("           " + x.ToString() + ". prjid = " + info.prj_state_list[x].prjid);
                    OutLog("              state  = " + info.prj_state_list[x].state.ToString());
                }
            }

        }

        public static void disp_TOBJ_TEXT_INFO(CYVADOR.TOBJ_TEXT_INFO info)
        {
            OutLog("         count   = " + info.text_count.ToString());
            if (info.text_count > 0)
            {
                for (int x = 0; x < info.text_count; x++)
                {
                    OutLog("           " + x.ToString() + ". " + info.text_list[x]);
                }
            }
        }

        /// <summary>
        /// There is no count guard here; a count of 0 prints only the count line. Slot numbering
        /// restarts at 0 for each material entry.
        /// </summary>
        public static void disp_TMTRL_OUT_STAT(int count, CYVADOR.TMTRL_OUT_STAT[] list )
        {
            OutLog("         count   = " + count.ToString());
            for (int x = 0; x < count; x++)
            {
                OutLog("           " + x.ToString() + ". status    = " + list[x].mtrl_status.ToString());
                OutLog("              carid     = " + list[x].carid );
                OutLog("              slotcount = " + list[x].slot_count.ToString() );
                for (int i = 0; i < list[x].slot_count; i++)
                {
                    OutLog("                " + i.ToString() + ". " + list[x].slotid_list[i].ToString() );
                }
            }
        }

        /// <summary>
        /// The source and destination slot lists each carry their own count. ii is reset between
        /// them, so both lists number from 0.
        /// </summary>
        public static void disp_TMTRL_OUT_SPEC(int count, CYVADOR.TMTRL_OUT_SPEC[] list)
        {
            OutLog("         count   = " + count.ToString());
            for (int x = 0; x < count; x++)
            {
                OutLog("           " + x.ToString() + ".");
                OutLog("              src carid = " + list[x].src_carid  );
                OutLog("              slotcount = " + list[x].src_slot_count.ToString() );
                int ii = 0;
                for (; ii < list[x].src_slot_count; ii++)
                {
                    OutLog("                " + ii.ToString() + ". " + list[x].src_slotid_list[ii].ToString());
                }

                OutLog("              dst carid = " + list[x].dst_carid);
                OutLog("              slotcount = " + list[x].dst_slot_count.ToString());
                ii = 0;
                for (; ii < list[x].dst_slot_count; ii++)
                {
                    OutLog("                " + ii.ToString() + ". " + list[x].dst_slotid_list[ii].ToString());
                }
            }
        }

        public static void disp_TPAUSE_EVENT(CYVADOR.TPAUSE_EVENT info)
        {
            OutLog("         count   = " + info.ce_count.ToString());
            if( info.ce_count > 0 )
            {
                for (int x = 0; x < info.ce_count; x++ )
                {
                    CYVADOR.TCE_INFO ce_info = new CYVADOR.TCE_INFO();
                    // Each ceid is resolved to its event name by a lookup into a fresh TCE_INFO,
                    // and a return value of 0 is treated as success.
                    int result = CYVADOR.EngAPI.M_CE.get(info.ceid_list[x], ref ce_info);
                    // When a lookup returns nonzero, that event is skipped without a line, but
                    // numbering still uses x. If entry 1 fails, only "0." and "2." appear.
                    if( result == 0 )
                    {
                        OutLog("           " + x.ToString() + ". " + info.ceid_list[x] + "  " + ce_info.name );
                    }
                    // Dispose runs after every lookup, whether it succeeded or not, so each
                    // TCE_INFO created in the loop is released.
                    ce_info.Dispose();
                }
            }
        }

        public static void disp_DshProcControlSpec(int count, CYVADOR.TCTRL_SPEC_LIST list)
        {
            OutLog("         count   = " + count.ToString());

            if (count > 0)
            {
                // Each control spec prints its prjid, then its control rules, then its output
                // rules. Both rule lists number from 0 independently.
                for (int x = 0; x < count; x++)
                {
                    CYVADOR.TCTRL_SPEC clist = list.cslist[x];
                    OutLog("           " + x.ToString() + ". prjid =  " + clist.prjid);
                    int ccount = clist.ctrl_rule_count;
                    OutLog("             control rule count = " + ccount.ToString());
                    int ii = 0;
                    for (; ii < ccount; ii++)
                    {
                        CYVADOR.TCTRL_RULE ctlr = clist.ctrl_rule_list[ii];
                        OutLog("              " + ii.ToString() + ". name  = " + ctlr.name);
                        // The value is a pointer that is decoded according to fmt. This
                        // two-argument overload takes no size, unlike the calls that pass an
                        // explicit size.
                        string val = class_dsh_lib.ptr_to_string_by_format(ctlr.value, ctlr.fmt);
                        OutLog("                 value = " + val);
                    }
                    ccount = clist.out_rule_count;
                    OutLog("             output rule count  = " + ccount.ToString());
                    ii = 0;
                    for (; ii < ccount; ii++)
                    {
                        CYVADOR.TOUT_RULE olist = clist.out_rule_list[ii];
                        OutLog("              " + ii.ToString() + ". material status = " + olist.status.ToString());
                        string val = class_dsh_lib.ptr_to_string_by_format(olist.value, olist.fmt);
                        OutLog("                 value = " + val);
                    }
                }
            }
        }

        /// <summary>
        /// func only labels the header; func 10 prints "S14F10". info is passed by ref but is only
        /// read.
        /// </summary>
        public static void disp_TOBJ_S14_ERR_INFO(int func, ref CYVADOR.TOBJ_S14_ERR_INFO info)
        {
            OutLog("----- Class TOBJ_S14_ERR_INFO - S14F" + func.ToString() + " -----" );
            OutLog("    objack    = " + info.objack.ToString());
            OutLog("    err_count = " + info.err_list.err_count.ToString());
            int count = info.err_list.err_count;
            if (count > 0)
            {
                for (int x = 0; x < count; x++)
                {
                    OutLog("      " + x.ToString() + ". errcode = " + info.err_list.err_list[x].errcode.ToString());
                    OutLog("         errtext = " + info.err_list.err_list[x].errtext);
                }
            } 
            OutLog("");
        }


        public static void disp_TCJ_CMD_INFO(ref CYVADOR.TCJ_CMD_INFO info)
        {
            OutLog("----- Class TCJ_CMD_INFO - S16F27 Information");
            OutLog("    cjid    = " + info.ctljobid);
            OutLog("    cmd     = " + info.cmd.ToString());

            // cp_info is optional. When it is null, only cjid and cmd are logged.
            if (info.cp_info != null)
            {
                OutLog("    cpname = " + info.cp_info.cpname);
                string str_val = class_dsh_lib.ptr_to_string_by_format(info.cp_info.cpval, info.cp_info.cpval_fmt);
                OutLog("    cpval  = " + str_val);
            }
        }

        public static void disp_TCJ_CMD_ERR_INFO(ref CYVADOR.TCJ_CMD_ERR_INFO info)
        {
            OutLog("----- Class TCJ_CMD_ERR_INFO ------");
            // acka is reduced to false for 0 and true for any other value.
            if (info.acka == 0)
                OutLog("    acka      = false");
            else
                OutLog("    acka      = true");

            // Error details are printed only for a zero acka; any nonzero acka prints OK instead.
            if (info.acka == 0)
            {
                // When rsp_info is null on a negative acknowledgement, a placeholder line stands
                // in for the missing code and text.
                if (info.rsp_info != null)
                {
                    OutLog("    errcode = " + info.rsp_info.errcode.ToString());
                    OutLog("    errtext = " + info.rsp_info.errtext);
                }
                else
                {
                    OutLog("   no erro code, text");
                }
            }
            else
                OutLog("    OK");

            OutLog("");
        }
    }
}
