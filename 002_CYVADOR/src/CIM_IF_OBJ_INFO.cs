/*
 * Holds control-job attributes, material-out state and spec lists, control specs with their rules,
 * error replies and job commands as plain in-memory records. Most types keep a count next to an
 * array that grows by one slot per add call through Array.Resize. Each type except TOBJ_ERR_INFO
 * has a static copy(ref dst, src) that returns MID_ERROR for a null source, creates a null
 * destination, and copies nested records into new objects rather than sharing them. Rule and
 * command values sit in unmanaged buffers obtained from class_data_lib.PtrToFormatData and
 * released through PRILAVEL_Malloc.FreeMemory in clear. Where Dispose exists it runs clear once,
 * and most types also reach it from a finalizer.
 */
using System;
using MethodInvoker = System.Windows.Forms.MethodInvoker;

namespace CYVADOR
{
    /// <summary>
    /// Holds one attribute at a time. attr_index names which of the value fields below is
    /// meaningful, and clear and copy switch on it so that only that field is touched. The other
    /// fields keep whatever they held before.
    /// </summary>
    public class TOBJ_ATTR_INFO : IDisposable
    {
        /// <summary>
        /// attrid is set by the index constructor and by copy. The set_ methods change attr_index
        /// but leave attrid unchanged.
        /// </summary>
        public String attrid;
        public int attr_index;
        public String cjid;

        public TOBJ_TEXT_INFO car_input_spec_list;
        public TOBJ_TEXT_INFO curr_prjob_list;
        public String data_collect_plan;
        public TMTRL_OUT_STAT_LIST mtrl_out_state_list;
        public TMTRL_OUT_SPEC_LIST mtrl_out_spec_list;
        public TPAUSE_EVENT pause_event_list;
        public TCTRL_SPEC_LIST ctrl_spec_list;
        public TPRJ_STATE_LIST prj_state_list;
        /// <summary>
        /// These integer attributes are reset to 0 by clear only when attr_index selects them.
        /// </summary>
        public int processing_order_mgmt;
        public int state;
        public int start_method;

        /// <summary>
        /// Makes Dispose run clear at most once, whether it is reached by a direct call or from the
        /// finalizer.
        /// </summary>
        private bool disposed = false;

        public TOBJ_ATTR_INFO()
        {}
        /// <summary>
        /// Looks up the attribute name for the index, so that attrid and attr_index start out
        /// matching.
        /// </summary>
        public TOBJ_ATTR_INFO(int attr_index)
        {
            this.attr_index = attr_index;
            this.attrid = OBJECT_CONST.get_attr_name(attr_index);
        }
        /// <summary>
        /// An undisposed instance is cleared when it is collected. After the first Dispose,
        /// GC.SuppressFinalize keeps this finalizer from running again.
        /// </summary>
        ~TOBJ_ATTR_INFO()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }
        /// <summary>
        /// Clears only the field that attr_index selects. A nested holder first gets its own clear
        /// and is then dropped. For example, with attr_index at CTRL_SPEC_LIST,
        /// ctrl_spec_list.clear() runs and ctrl_spec_list becomes null, while cjid keeps its value.
        /// Afterwards attr_index is 0, so a second call switches on 0.
        /// </summary>
        public void clear()
        {
            switch (attr_index)
            {
                case (int)OBJECT_CONST.DATA_ITEM.CJID:
                    cjid = null;
                    break;
                case (int)OBJECT_CONST.DATA_ITEM.CAR_INPUT_SPEC_LIST:
                    if (car_input_spec_list != null)
                        car_input_spec_list.clear();
                    car_input_spec_list = null;
                    break;
                case (int)OBJECT_CONST.DATA_ITEM.CURRENT_PRJOB_LIST:
                    if (curr_prjob_list != null)
                        curr_prjob_list.clear();
                    curr_prjob_list = null;
                    break;
                case (int)OBJECT_CONST.DATA_ITEM.DATA_COLLECT_PLAN:
                    data_collect_plan = null;
                    break;
                case (int)OBJECT_CONST.DATA_ITEM.MTRL_OUT_STAT_LIST:
                    if (mtrl_out_state_list != null)
                        mtrl_out_state_list.clear();
                    mtrl_out_state_list = null;
                    break;
                case (int)OBJECT_CONST.DATA_ITEM.MTRL_OUT_SPEC_LIST:
                    if (mtrl_out_spec_list != null)
                        mtrl_out_spec_list.clear();
                    mtrl_out_spec_list = null;
                    break;
                case (int)OBJECT_CONST.DATA_ITEM.PAUSE_EVENT_LIST:
                    if (pause_event_list != null)
                        pause_event_list.clear();
                    pause_event_list = null;
                    break;
                case (int)OBJECT_CONST.DATA_ITEM.CTRL_SPEC_LIST:
                    if (ctrl_spec_list != null)
                        ctrl_spec_list.clear();
                    ctrl_spec_list = null;
                    break;
                case (int)OBJECT_CONST.DATA_ITEM.PROC_ORDER_MGNT:
                    processing_order_mgmt = 0;
                    break;
                case (int)OBJECT_CONST.DATA_ITEM.PRJ_STATE_LIST:
                    if (prj_state_list != null)
                        prj_state_list.clear();
                    prj_state_list = null;
                    break;
                case (int)OBJECT_CONST.DATA_ITEM.START_METHOD:
                    start_method = 0;
                    break;
                case (int)OBJECT_CONST.DATA_ITEM.STATE:
                    state = 0;
                    break;
                // An unknown index touches no value field. attrid and attr_index are still reset
                // below.
                default:
                    break;
            }
            // This reset must come after the switch, because the switch needs the old index to
            // pick the field.
            this.attrid = null;
            this.attr_index = 0;
        }
        /// <summary>
        /// Each setter first records which field is now meaningful and then stores the value.
        /// String and integer values are assigned directly.
        /// </summary>
        public void set_cjid(String id)
        {
            this.attr_index = (int) OBJECT_CONST.DATA_ITEM.CJID;
            this.cjid = id;
        }
        public void set_data_collection_plan(String plan)
        {
            this.attr_index = (int) OBJECT_CONST.DATA_ITEM.DATA_COLLECT_PLAN;
            this.data_collect_plan = plan;
        }
        /// <summary>
        /// The list setters go through the list type's copy. That copy creates the field when it is
        /// null and fills it with new entries built from list.
        /// </summary>
        public void set_car_input_spec_list(TOBJ_TEXT_INFO list)
        {
            this.attr_index = (int) OBJECT_CONST.DATA_ITEM.CAR_INPUT_SPEC_LIST;
            TOBJ_TEXT_INFO.copy(ref this.car_input_spec_list, list);
        }
        public void set_curr_prjob_list(TOBJ_TEXT_INFO list)
        {
            this.attr_index = (int) OBJECT_CONST.DATA_ITEM.CURRENT_PRJOB_LIST;
            TOBJ_TEXT_INFO.copy(ref this.curr_prjob_list, list);
        }
        public void set_mtrl_out_state_list(TMTRL_OUT_STAT_LIST list)
        {
            this.attr_index = (int) OBJECT_CONST.DATA_ITEM.MTRL_OUT_STAT_LIST;
            TMTRL_OUT_STAT_LIST.copy(ref this.mtrl_out_state_list, list);
        }
        public void set_mtrl_out_spec_list(TMTRL_OUT_SPEC_LIST list)
        {
            this.attr_index = (int) OBJECT_CONST.DATA_ITEM.MTRL_OUT_SPEC_LIST;
            TMTRL_OUT_SPEC_LIST.copy(ref this.mtrl_out_spec_list, list);
        }
        public void set_pause_event_list(TPAUSE_EVENT ev_list)
        {
            this.attr_index = (int) OBJECT_CONST.DATA_ITEM.PAUSE_EVENT_LIST;
            TPAUSE_EVENT.copy(ref this.pause_event_list, ev_list);
        }
        public void set_ctrl_spec_list(TCTRL_SPEC_LIST list)
        {
            this.attr_index = (int) OBJECT_CONST.DATA_ITEM.CTRL_SPEC_LIST;
            TCTRL_SPEC_LIST.copy(ref this.ctrl_spec_list, list);
        }
        public void set_prj_state_list(TPRJ_STATE_LIST list)
        {
            this.attr_index = (int) OBJECT_CONST.DATA_ITEM.PRJ_STATE_LIST;
            TPRJ_STATE_LIST.copy(ref this.prj_state_list, list);
        }
        public void set_processing_order_mgmt(int order_mgmt)
        {
            this.attr_index = (int)OBJECT_CONST.DATA_ITEM.PROC_ORDER_MGNT;
            this.processing_order_mgmt = order_mgmt;
        }
        public void set_start_method(int method)
        {
            this.attr_index = (int) OBJECT_CONST.DATA_ITEM.START_METHOD;
            this.start_method = method;
        }
        public void set_state(int st)
        {
            this.attr_index = (int) OBJECT_CONST.DATA_ITEM.STATE;
            this.state = st;
        }

        /// <summary>
        /// Copies attrid and attr_index, then only the field chosen by the source's index. result
        /// is OK for scalar cases and the nested copy's status for list cases. For example, a
        /// CTRL_SPEC_LIST source whose ctrl_spec_list is null makes TCTRL_SPEC_LIST.copy return
        /// MID_ERROR, and that status is returned here.
        /// </summary>
        public static int copy(ref TOBJ_ATTR_INFO dst_info, TOBJ_ATTR_INFO src_info)
        {
            int result = PRILAVEL.CONSTANT.OK;
            if (src_info == null) return PRILAVEL.CONSTANT.MID_ERROR;
            if(dst_info == null)
                dst_info = new TOBJ_ATTR_INFO();

            dst_info.attrid = src_info.attrid;
            dst_info.attr_index = src_info.attr_index;
            // A source index that matches no case copies only the two tag fields and returns OK.
            switch (src_info.attr_index)
            {
                case (int)OBJECT_CONST.DATA_ITEM.CJID:
                    dst_info.cjid = src_info.cjid;
                    break;
                case (int)OBJECT_CONST.DATA_ITEM.CAR_INPUT_SPEC_LIST:
                    result = TOBJ_TEXT_INFO.copy(ref dst_info.car_input_spec_list, src_info.car_input_spec_list);
                    break;
                case (int)OBJECT_CONST.DATA_ITEM.CURRENT_PRJOB_LIST:
                    result = TOBJ_TEXT_INFO.copy(ref dst_info.curr_prjob_list, src_info.curr_prjob_list);
                    break;
                case (int)OBJECT_CONST.DATA_ITEM.DATA_COLLECT_PLAN:
                    dst_info.data_collect_plan = src_info.data_collect_plan;
                    break;
                case (int)OBJECT_CONST.DATA_ITEM.MTRL_OUT_STAT_LIST:
                    result = TMTRL_OUT_STAT_LIST.copy(ref dst_info.mtrl_out_state_list, src_info.mtrl_out_state_list);
                    break;
                case (int)OBJECT_CONST.DATA_ITEM.MTRL_OUT_SPEC_LIST:
                    result = TMTRL_OUT_SPEC_LIST.copy(ref dst_info.mtrl_out_spec_list, src_info.mtrl_out_spec_list);
                    break;
                case (int)OBJECT_CONST.DATA_ITEM.PAUSE_EVENT_LIST:
                    result = TPAUSE_EVENT.copy(ref dst_info.pause_event_list, src_info.pause_event_list);
                    break;
                case (int)OBJECT_CONST.DATA_ITEM.CTRL_SPEC_LIST:
                    result = TCTRL_SPEC_LIST.copy(ref dst_info.ctrl_spec_list, src_info.ctrl_spec_list);
                    break;
                case (int)OBJECT_CONST.DATA_ITEM.PROC_ORDER_MGNT:
                    dst_info.processing_order_mgmt = src_info.processing_order_mgmt;
                    break;
                case (int)OBJECT_CONST.DATA_ITEM.PRJ_STATE_LIST:
                    result = TPRJ_STATE_LIST.copy(ref dst_info.prj_state_list, src_info.prj_state_list);
                    break;
                case (int)OBJECT_CONST.DATA_ITEM.START_METHOD:
                    dst_info.start_method = src_info.start_method;
                    break;
                case (int)OBJECT_CONST.DATA_ITEM.STATE:
                    dst_info.state = src_info.state;
                    break;
            }
            return result;
        }
    }

    /// <summary>
    /// A list of strings. text_count is the number of entries in use, and add_text keeps the array
    /// exactly that long.
    /// </summary>
    public class TOBJ_TEXT_INFO : IDisposable
    {
        public int text_count;
        public String[] text_list;

        private bool disposed = false;
        public TOBJ_TEXT_INFO()
        {
        }
        ~TOBJ_TEXT_INFO()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
            }
            clear();
        }
        public void clear()
        {
            this.text_count = 0;
            this.text_list = null;
        }
        /// <summary>
        /// Grows the array by one slot per call. For example, with text_count 2, Array.Resize makes
        /// the length 3, text is stored at index 2, and text_count becomes 3.
        /// </summary>
        public void add_text(String text)
        {
            if (this.text_list == null)
                this.text_list = new String[0];

            Array.Resize(ref text_list, text_count + 1);
            this.text_list[text_count++] = text;
        }
        /// <summary>
        /// Returns MID_ERROR for a null source and creates a missing destination. When the count is
        /// positive, it builds a new array of that length and copies the string references one by
        /// one.
        /// </summary>
        public static int copy(ref TOBJ_TEXT_INFO dst_info, TOBJ_TEXT_INFO src_info)
        {
            int result = PRILAVEL.CONSTANT.OK;
            if (src_info == null) return PRILAVEL.CONSTANT.MID_ERROR;
            if (dst_info == null)
                dst_info = new TOBJ_TEXT_INFO();

            dst_info.text_count = src_info.text_count;
            if (src_info.text_count > 0)
            {
                dst_info.text_list = new String[src_info.text_count];
                for (int i = 0; i < src_info.text_count; i++)
                {
                    dst_info.text_list[i] = src_info.text_list[i];
                }
            }
            return result;
        }
    }

    /// <summary>
    /// A list of material-out states. count is the number of used slots in mtr_list, and each slot
    /// holds an entry owned by this list.
    /// </summary>
    public class TMTRL_OUT_STAT_LIST : IDisposable
    {
        public int count = 0;
        public TMTRL_OUT_STAT[] mtr_list = null;
        private bool disposed = false;

        ~TMTRL_OUT_STAT_LIST()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                this.clear();
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }
        /// <summary>
        /// Clears the first count entries and sets count to 0. The mtr_list array itself stays
        /// assigned.
        /// </summary>
        public void clear()
        {
            if (this.count > 0)
            {
                for (int i = 0; i < count; i++)
                {
                    this.mtr_list[i].clear();
                }
            }
            this.count = 0;
        }
        /// <summary>
        /// A null info returns MID_ERROR and leaves the list unchanged. Otherwise the array grows
        /// by one, and the new slot gets a fresh TMTRL_OUT_STAT filled from info, so assigning new
        /// values to info's fields afterwards does not change the stored entry.
        /// </summary>
        public int add(TMTRL_OUT_STAT info)
        {
            int result = PRILAVEL.CONSTANT.OK;
            if (info == null) return PRILAVEL.CONSTANT.MID_ERROR;

            if (this.mtr_list == null)
                this.mtr_list = new TMTRL_OUT_STAT[0];
            Array.Resize(ref mtr_list, count + 1);
            this.mtr_list[count] = new TMTRL_OUT_STAT();

            TMTRL_OUT_STAT.copy(ref this.mtr_list[count], info);
            // count is raised only after the copy, so during the copy the index count still points
            // at the new slot.
            count++;
            return result;
        }
        /// <summary>
        /// Sets count from the source first. For a count of zero or less it returns OK before
        /// touching mtr_list. Otherwise it builds a new array and fills each slot with a new entry
        /// copied from the source entry at the same index.
        /// </summary>
        public static int copy(ref TMTRL_OUT_STAT_LIST dst_info, TMTRL_OUT_STAT_LIST src_info)
        {
            int result = PRILAVEL.CONSTANT.OK;
            if (src_info == null) return PRILAVEL.CONSTANT.MID_ERROR;
            if (dst_info == null)
                dst_info = new TMTRL_OUT_STAT_LIST();

            dst_info.count = src_info.count;
            if (src_info.count <= 0) return result;

            dst_info.mtr_list = new TMTRL_OUT_STAT[src_info.count];
            for (int i = 0; i < src_info.count; i++)
            {
                dst_info.mtr_list[i] = new TMTRL_OUT_STAT();
                TMTRL_OUT_STAT.copy(ref dst_info.mtr_list[i], src_info.mtr_list[i]);
            }
            return result;
        }
    }

    /// <summary>
    /// One carrier's outcome: a status, the carrier id, and slot ids, where slot_count is the
    /// number of used entries.
    /// </summary>
    public class TMTRL_OUT_STAT : IDisposable
    {
        public int mtrl_status;
        public String carid;
        public Int32 slot_count;
        public Int32[] slotid_list;

        private bool disposed = false;
        public TMTRL_OUT_STAT()
        {
        }
        ~TMTRL_OUT_STAT()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
            }
        }
        public void clear()
        {
            this.mtrl_status = 0;
            this.carid = null;
            this.slot_count = 0;
            this.slotid_list = null;
        }
        /// <summary>
        /// Sets status and carid and restarts slot_count at 0 without dropping slotid_list. The
        /// next add_slotid_list resizes the array to length 1 and writes index 0, so earlier slot
        /// ids are replaced from the start.
        /// </summary>
        public void initial_set(int mstatus, String carid)
        {
            this.mtrl_status = mstatus;
            this.carid = carid;
            this.slot_count = 0;
        }
        /// <summary>
        /// Grows the array by one per call. For example, with slot_count 3, the array is resized to
        /// 4, slotid goes to index 3, and slot_count becomes 4.
        /// </summary>
        public void add_slotid_list(int slotid)
        {
            if (this.slotid_list == null)
                this.slotid_list = new Int32[0];

            Array.Resize(ref slotid_list, slot_count + 1);
            this.slotid_list[slot_count++] = slotid;
        }
        /// <summary>
        /// slot_count is copied before copy_int_list runs, and that call receives the source count
        /// as the number of ids to take.
        /// </summary>
        public static int copy(ref TMTRL_OUT_STAT dst_info, TMTRL_OUT_STAT src_info)
        {
            int result = PRILAVEL.CONSTANT.OK;
            if (src_info == null) return PRILAVEL.CONSTANT.MID_ERROR;
            if (dst_info == null)
                dst_info = new TMTRL_OUT_STAT();

            dst_info.mtrl_status = src_info.mtrl_status;
            dst_info.carid = src_info.carid;
            dst_info.slot_count = src_info.slot_count;
            class_data_lib.copy_int_list(ref dst_info.slotid_list, src_info.slotid_list, src_info.slot_count);
            return result;
        }
    }

    /// <summary>
    /// A list of material-out specs. It follows the same count, add, clear and copy rules as
    /// TMTRL_OUT_STAT_LIST, with mtrs_list as its array.
    /// </summary>
    public class TMTRL_OUT_SPEC_LIST : IDisposable
    {
        public int count = 0;
        public TMTRL_OUT_SPEC[] mtrs_list = null;
        private bool disposed = false;

        ~TMTRL_OUT_SPEC_LIST()
        {
            Dispose();
        }

        public void Dispose()
        {
            if (!disposed)
            {
                this.clear();
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }
        /// <summary>
        /// Clears the first count entries and sets count to 0. The array stays assigned.
        /// </summary>
        public void clear()
        {
            if (this.count > 0)
            {
                for (int i = 0; i < count; i++)
                {
                    mtrs_list[i].clear();
                }
            }
            this.count = 0;
        }
        /// <summary>
        /// A null info returns MID_ERROR. Otherwise a new TMTRL_OUT_SPEC, filled from info, is
        /// appended and count is then raised.
        /// </summary>
        public int add(TMTRL_OUT_SPEC info)
        {
            int result = PRILAVEL.CONSTANT.OK;
            if (info == null) return PRILAVEL.CONSTANT.MID_ERROR;

            if (this.mtrs_list == null)
                this.mtrs_list = new TMTRL_OUT_SPEC[0];
            Array.Resize(ref mtrs_list, count + 1);
            mtrs_list[count] = new TMTRL_OUT_SPEC();

            TMTRL_OUT_SPEC.copy(ref this.mtrs_list[count], info);
            count++;
            return result;
        }
        /// <summary>
        /// For a count of zero or less it returns OK after setting count. Otherwise every entry is
        /// rebuilt as a new object copied from the source.
        /// </summary>
        public static int copy(ref TMTRL_OUT_SPEC_LIST dst_info, TMTRL_OUT_SPEC_LIST src_info)
        {
            int result = PRILAVEL.CONSTANT.OK;
            if (src_info == null) return PRILAVEL.CONSTANT.MID_ERROR;
            if (dst_info == null)
                dst_info = new TMTRL_OUT_SPEC_LIST();

            dst_info.count = src_info.count;
            if (src_info.count <= 0) return result;

            dst_info.mtrs_list = new TMTRL_OUT_SPEC[src_info.count];
            for (int i = 0; i < src_info.count; i++)
            {
                dst_info.mtrs_list[i] = new TMTRL_OUT_SPEC();
                TMTRL_OUT_SPEC.copy(ref dst_info.mtrs_list[i], src_info.mtrs_list[i]);
            }
            return result;
        }
    }

    /// <summary>
    /// Pairs a source carrier and a destination carrier. Each has its own slot id array and count,
    /// and the two pairs are handled independently.
    /// </summary>
    public class TMTRL_OUT_SPEC : IDisposable
    {
        public String src_carid;
        public Int32 src_slot_count;
        public Int32[] src_slotid_list;
        public String dst_carid;
        public Int32 dst_slot_count;
        public Int32[] dst_slotid_list;

        /// <summary>
        /// Unlike in the other types, this flag is public. Setting it to true from outside makes
        /// Dispose skip clear.
        /// </summary>
        public bool disposed = false;
        public TMTRL_OUT_SPEC()
        {
        }
        ~TMTRL_OUT_SPEC()
        {
            Dispose();
        }

        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
            }
        }

        public void clear()
        {
            this.src_carid = this.dst_carid = null;
            this.src_slot_count = this.dst_slot_count = 0;
            this.src_slotid_list = dst_slotid_list = null;
        }
        /// <summary>
        /// Sets only the two carrier ids. The slot lists and their counts stay as they are.
        /// </summary>
        public void initial_set(String srcid, String dstid)
        {
            this.src_carid = srcid;
            this.dst_carid = dstid;
        }
        /// <summary>
        /// Grows the source slot array by one and appends to it, in the same way
        /// add_dst_slotid_list does for the destination pair.
        /// </summary>
        public void add_src_slotid_list(int slotid)
        {
            if (this.src_slotid_list == null)
                this.src_slotid_list = new Int32[0];
            Array.Resize(ref this.src_slotid_list, src_slot_count + 1);
            this.src_slotid_list[src_slot_count++] = slotid;
        }
        public void add_dst_slotid_list(int slotid)
        {
            if (this.dst_slotid_list == null)
                this.dst_slotid_list = new Int32[0];
            Array.Resize(ref this.dst_slotid_list, dst_slot_count + 1);
            this.dst_slotid_list[dst_slot_count++] = slotid;
        }
        /// <summary>
        /// Copies the source pair and then the destination pair. Each count is set before
        /// copy_int_list receives it as the length to copy.
        /// </summary>
        public static int copy(ref TMTRL_OUT_SPEC dst_info, TMTRL_OUT_SPEC src_info)
        {
            int result = PRILAVEL.CONSTANT.OK;
            if (src_info == null) return PRILAVEL.CONSTANT.MID_ERROR;
            if (dst_info == null)
                dst_info = new TMTRL_OUT_SPEC();

            dst_info.src_carid = src_info.src_carid;
            dst_info.src_slot_count = src_info.src_slot_count;
            class_data_lib.copy_int_list(ref dst_info.src_slotid_list, src_info.src_slotid_list, src_info.src_slot_count);
            dst_info.dst_carid = src_info.dst_carid;
            dst_info.dst_slot_count = src_info.dst_slot_count;
            class_data_lib.copy_int_list(ref dst_info.dst_slotid_list, src_info.dst_slotid_list, src_info.dst_slot_count);
            return result;
        }
    }

    /// <summary>
    /// A list of event ids, with ce_count giving the used entries. No finalizer is declared, so
    /// clear runs only through an explicit Dispose or clear call.
    /// </summary>
    public class TPAUSE_EVENT : IDisposable
    {
        public int ce_count;
        public uint[] ceid_list;

        private bool disposed = false;

        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
            }
        }
        public void clear()
        {
            this.ce_count = 0;
            this.ceid_list = null;
        }
        /// <summary>
        /// Grows the array by one per call. For example, with ce_count 0 the array becomes length
        /// 1, ceid goes to index 0, and ce_count becomes 1.
        /// </summary>
        public void add_ceid(uint ceid)
        {
            if (this.ceid_list == null)
                this.ceid_list = new uint[0];

            Array.Resize(ref ceid_list, ce_count + 1);
            this.ceid_list[ce_count++] = ceid;
        }
        /// <summary>
        /// Copies ce_count. When it is positive, a new uint array of that length is filled element
        /// by element from the source.
        /// </summary>
        public static int copy(ref TPAUSE_EVENT dst_info, TPAUSE_EVENT src_info)
        {
            int result = PRILAVEL.CONSTANT.OK;
            if (src_info == null) return PRILAVEL.CONSTANT.MID_ERROR;
            if (dst_info == null)
                dst_info = new TPAUSE_EVENT();

            dst_info.ce_count = src_info.ce_count;
            if (dst_info == null)
                dst_info = new TPAUSE_EVENT();
            if (src_info.ce_count > 0)
            {
                dst_info.ceid_list = new uint[src_info.ce_count];
                for (int i = 0; i < src_info.ce_count; i++)
                {
                    dst_info.ceid_list[i] = src_info.ceid_list[i];
                }
            }
            return result;
        }
    }

    /// <summary>
    /// A list of control specs, with count giving the used slots of cslist.
    /// </summary>
    public class TCTRL_SPEC_LIST : IDisposable
    {
        public int count = 0;
        public TCTRL_SPEC[] cslist = null;
        private bool disposed = false;

        ~TCTRL_SPEC_LIST()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                this.clear();
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }
        /// <summary>
        /// When count is positive, each entry is cleared and then the array is dropped. count ends
        /// at 0 in every case.
        /// </summary>
        public void clear()
        {
            if (this.count > 0)
            {
                for (int i = 0; i < count; i++)
                {
                    cslist[i].clear();
                }
                this.count = 0;
                this.cslist = null;
            }            
            this.count = 0;
        }
        /// <summary>
        /// A null info returns MID_ERROR. Otherwise a new TCTRL_SPEC filled from info is appended,
        /// and count is raised after the copy.
        /// </summary>
        public int add(TCTRL_SPEC info)
        {
            int result = PRILAVEL.CONSTANT.OK;
            if (info == null) return PRILAVEL.CONSTANT.MID_ERROR;

            if (this.cslist == null)
                this.cslist = new TCTRL_SPEC[0];
            Array.Resize(ref cslist, count + 1);
            cslist[count] = new TCTRL_SPEC();

            TCTRL_SPEC.copy(ref this.cslist[count], info);
            count++;
            return result;
        }
        /// <summary>
        /// Sets count first and returns OK for zero or less. Otherwise it builds a new array of new
        /// specs, each copied from the source entry at the same index.
        /// </summary>
        public static int copy(ref TCTRL_SPEC_LIST dst_info, TCTRL_SPEC_LIST src_info)
        {
            int result = PRILAVEL.CONSTANT.OK;
            if (src_info == null) return PRILAVEL.CONSTANT.MID_ERROR;
            if (dst_info == null)
                dst_info = new TCTRL_SPEC_LIST();

            dst_info.count = src_info.count;
            if (src_info.count <= 0) return result;

            dst_info.cslist = new TCTRL_SPEC[src_info.count];
            for (int i = 0; i < src_info.count; i++)
            {
                dst_info.cslist[i] = new TCTRL_SPEC();
                TCTRL_SPEC.copy(ref dst_info.cslist[i], src_info.cslist[i]);
            }
            return result;
        }
    }

    /// <summary>
    /// Control rules and output rules for one prjid. Each rule array has its own count, and the
    /// rules in it are owned by this spec.
    /// </summary>
    public class TCTRL_SPEC : IDisposable
    {
        public String prjid;
        public int ctrl_rule_count;
        public TCTRL_RULE[] ctrl_rule_list;
        public int out_rule_count;
        public TOUT_RULE[] out_rule_list;
        private bool disposed = false;

        ~TCTRL_SPEC()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
                GC.SuppressFinalize(this);
            }
        }
        /// <summary>
        /// Clears each rule up to its count before the arrays are dropped, so each rule's own clear
        /// can release its unmanaged value buffer.
        /// </summary>
        public void clear()
        {
            this.prjid = null;
            for (int i = 0; i < this.ctrl_rule_count; i++)
            {
                this.ctrl_rule_list[i].clear();
            }
            for (int i = 0; i < this.out_rule_count; i++)
            {
                this.out_rule_list[i].clear();
            }
            // The counts are reset only after both loops, because the loops use them as their
            // bounds.
            this.ctrl_rule_count = this.out_rule_count = 0;

            this.ctrl_rule_list = null;
            this.out_rule_list = null;
        }
        public void initial_set(String id)
        {
            this.prjid = id;
        }
        /// <summary>
        /// Appends a fresh TCTRL_RULE filled from tr_info by TCTRL_RULE.copy, raises
        /// ctrl_rule_count, and returns OK.
        /// </summary>
        public int add_ctrl_rule(TCTRL_RULE tr_info)
        {
            if (ctrl_rule_list == null)
                ctrl_rule_list = new TCTRL_RULE[0];
            Array.Resize(ref this.ctrl_rule_list, this.ctrl_rule_count + 1);
            if (ctrl_rule_list[ctrl_rule_count] == null)
                ctrl_rule_list[ctrl_rule_count] = new TCTRL_RULE();
            TCTRL_RULE.copy(ref this.ctrl_rule_list[this.ctrl_rule_count], tr_info);
            this.ctrl_rule_count++;
            return PRILAVEL.CONSTANT.OK;
        }
        /// <summary>
        /// The parameter shadows the field, which is why this. marks the field. A null array
        /// returns MID_ERROR with nothing changed. Otherwise the count and a new array are set
        /// before the loop. A null entry at index i then returns MID_ERROR, leaving slots from i
        /// onward null while ctrl_rule_count already equals size.
        /// </summary>
        public int set_ctrl_rule(TCTRL_RULE[] ctrl_rule_list, int size)
        {
            int result = PRILAVEL.CONSTANT.OK;
            if (ctrl_rule_list == null) return PRILAVEL.CONSTANT.MID_ERROR;

            this.ctrl_rule_count = size;
            this.ctrl_rule_list = new TCTRL_RULE[size];
            for (int i = 0; i < size; i++)
            {
                if (ctrl_rule_list[i] == null)
                    return PRILAVEL.CONSTANT.MID_ERROR;
                this.ctrl_rule_list[i] = new TCTRL_RULE();
                TCTRL_RULE.copy(ref this.ctrl_rule_list[i], ctrl_rule_list[i]);
            }
            return result;
        }
        /// <summary>
        /// Appends a fresh TOUT_RULE filled from tr_info, raises out_rule_count, and returns OK.
        /// </summary>
        public int add_out_rule(TOUT_RULE tr_info)
        {
            if (this.out_rule_list == null)
                this.out_rule_list = new TOUT_RULE[0];
            Array.Resize(ref this.out_rule_list, this.out_rule_count + 1);
            this.out_rule_list[this.out_rule_count] = new TOUT_RULE();

            TOUT_RULE.copy(ref this.out_rule_list[this.out_rule_count], tr_info);
            this.out_rule_count++;
            return PRILAVEL.CONSTANT.OK;
        }
        /// <summary>
        /// Follows the same rules as set_ctrl_rule: the count and array are set first, and a null
        /// entry stops the loop with MID_ERROR.
        /// </summary>
        public int set_out_rule(TOUT_RULE[] out_rule_list, int size)
        {
            int result = PRILAVEL.CONSTANT.OK;
            if (out_rule_list == null) return PRILAVEL.CONSTANT.MID_ERROR;

            this.out_rule_count = size;
            this.out_rule_list = new TOUT_RULE[size];
            for (int i = 0; i < size; i++)
            {
                if (out_rule_list[i] == null)
                    return PRILAVEL.CONSTANT.MID_ERROR;
                this.out_rule_list[i] = new TOUT_RULE();
                TOUT_RULE.copy(ref this.out_rule_list[i], out_rule_list[i]);
            }
            return result;
        }
        /// <summary>
        /// Copies prjid, then rebuilds both rule lists through set_ctrl_rule and set_out_rule,
        /// which set the counts and allocate the arrays. It returns OK whatever those two calls
        /// return.
        /// </summary>
        public static int copy(ref TCTRL_SPEC dst_info, TCTRL_SPEC src_info)
        {
            int result = PRILAVEL.CONSTANT.OK;
            if (src_info == null) return PRILAVEL.CONSTANT.MID_ERROR;
            if (dst_info == null)
                dst_info = new TCTRL_SPEC();

            dst_info.prjid = src_info.prjid;
            dst_info.ctrl_rule_list = new TCTRL_RULE[src_info.ctrl_rule_count];
            dst_info.set_ctrl_rule(src_info.ctrl_rule_list, src_info.ctrl_rule_count);

            dst_info.out_rule_list = new TOUT_RULE[src_info.out_rule_count];
            dst_info.set_out_rule(src_info.out_rule_list, src_info.out_rule_count);

            return result;
        }
    }

    /// <summary>
    /// A named control parameter. fmt is the item format, asize is the element count, and value
    /// points to an unmanaged buffer released with PRILAVEL_Malloc.FreeMemory.
    /// </summary>
    public class TCTRL_RULE : IDisposable
    {
        public String name;
        public int fmt;
        public int asize;
        public IntPtr value;

        private bool disposed = false;

        ~TCTRL_RULE()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
            }

        }

        /// <summary>
        /// The buffer is freed only when asize is positive. With asize 0 the pointer is simply set
        /// to zero without a FreeMemory call.
        /// </summary>
        public void clear()
        {
            if (this.asize > 0)
            {
                PRILAVEL_Malloc.FreeMemory(this.value);
                this.value = IntPtr.Zero;
            }
            this.name = null;
            this.fmt = 0;
            this.asize = 0;
            this.value = IntPtr.Zero;
        }
        /// <summary>
        /// The last argument to PtrToFormatData here is IMT_CTRL_SPEC.ICS_PARA_VAL, while
        /// TOUT_RULE.set passes IMT_OUT_RULE.IOR_STATUS_VAL.
        /// </summary>
        public void set(String name, int format, IntPtr value, int size)
        {
            this.name = name;
            this.fmt = format;
            // The stored pointer is the one PtrToFormatData returns, not the caller's argument.
            // clear later frees that returned pointer through PRILAVEL_Malloc.FreeMemory.
            this.asize = size;
            this.value = class_data_lib.PtrToFormatData(value, this.fmt, this.asize, PRILAVEL.OBJECT.IMT_CTRL_SPEC.ICS_PARA_VAL);
        }
        /// <summary>
        /// Copies name, fmt and asize. When asize is positive, CopyPtrToFormatData writes
        /// dst_info.value through ref from the source buffer. When asize is 0, dst_info.value keeps
        /// its previous pointer.
        /// </summary>
        public static int copy(ref TCTRL_RULE dst_info, TCTRL_RULE src_info)
        {
            int result = PRILAVEL.CONSTANT.OK;
            if (src_info == null) return PRILAVEL.CONSTANT.MID_ERROR;
            if (dst_info == null)
                dst_info = new TCTRL_RULE();

            dst_info.name = src_info.name;
            dst_info.fmt = src_info.fmt;
            dst_info.asize = src_info.asize;
            int item_data_size = HSMS.D_GetItemCodeSize(src_info.fmt) * src_info.asize;
            if (src_info.asize > 0)
            {
                class_data_lib.CopyPtrToFormatData(ref dst_info.value, src_info.value,
                            src_info.fmt, src_info.asize);
            }
            return result;
        }
    }

    /// <summary>
    /// An output rule: a status plus a formatted value held in an unmanaged buffer. Its size check
    /// and release follow the same rules as TCTRL_RULE.
    /// </summary>
    public class TOUT_RULE : IDisposable
    {
        public int status;
        public int fmt;
        public int asize;
        public IntPtr value;
        private bool disposed = false;

        ~TOUT_RULE()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }

        /// <summary>
        /// Frees value only when asize is positive, then zeroes every field.
        /// </summary>
        public void clear()
        {
            if (this.asize > 0)
            {
                PRILAVEL_Malloc.FreeMemory(this.value);
                this.value = IntPtr.Zero;
            }
            this.status = 0;
            this.fmt = 0;
            this.asize = 0;
            this.value = IntPtr.Zero;
        }
        /// <summary>
        /// Stores status, format and size, and keeps the pointer that PtrToFormatData returns for
        /// ptr.
        /// </summary>
        public void set(int status, int format, IntPtr ptr, int size)
        {
            this.status = status;
            this.fmt = format;
            this.asize = size;
            this.value = class_data_lib.PtrToFormatData(ptr, format, size, PRILAVEL.OBJECT.IMT_OUT_RULE.IOR_STATUS_VAL);
        }
        /// <summary>
        /// Copies the scalar fields. It copies the value buffer through CopyPtrToFormatData only
        /// when asize is positive.
        /// </summary>
        public static int copy(ref TOUT_RULE dst_info, TOUT_RULE src_info)
        {
            int result = PRILAVEL.CONSTANT.OK;
            if (src_info == null) return PRILAVEL.CONSTANT.MID_ERROR;
            if (dst_info == null)
                dst_info = new TOUT_RULE();

            dst_info.status = src_info.status;
            dst_info.fmt = src_info.fmt;
            dst_info.asize = src_info.asize;
            if (src_info.asize > 0)
            {
                class_data_lib.CopyPtrToFormatData(ref dst_info.value, src_info.value,
                            src_info.fmt, src_info.asize);
            }
            return result;
        }
    }

    /// <summary>
    /// An acknowledge code plus an array of errors counted by err_count. This type has clear but no
    /// Dispose or copy.
    /// </summary>
    public class TOBJ_ERR_INFO
    {
        public int objack;
        public int err_count;
        public TERR_INFO[] err_list;

        /// <summary>
        /// Sets objack back to POK, clears the first err_count errors, then drops the array and
        /// zeroes the count.
        /// </summary>
        public void clear()
        {
            this.objack = PRILAVEL.CONSTANT.OBJACK.POK;
            if (this.err_count > 0)
            {
                for (int i = 0; i < this.err_count; i++)
                {
                    err_list[i].clear();
                }
            }
            this.err_count = 0;
            this.err_list = null;
        }
    }
    /// <summary>
    /// Pairs a TCJ_INFO, which holds objspec and an attribute list, with an acknowledge code and an
    /// error list. err_count here is raised together with err_list.err_count by add_err_info.
    /// </summary>
    public class TOBJ_S14_ERR_INFO
    {
        public TCJ_INFO cj_info;
        public int objack;
        public int err_count;
        public TERR_INFO_LIST err_list;
        private bool disposed = false;
        ~TOBJ_S14_ERR_INFO()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                this.clear();
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }
        /// <summary>
        /// Does nothing when cj_info is null. Otherwise it clears and drops cj_info, then clears
        /// and drops err_list.
        /// </summary>
        public void clear()
        {
            if (this.cj_info == null) return;
            this.cj_info.clear();
            this.cj_info = null;
            if (this.err_list != null)
            {
                this.err_list.clear();
            }
            this.err_list = null;
        }
        /// <summary>
        /// Creates cj_info if it is missing and returns the status of TCJ_INFO.copy from obj_info.
        /// </summary>
        public int set_TCJ_INFO(TCJ_INFO obj_info)
        {
            if (this.cj_info == null)
                this.cj_info = new TCJ_INFO();
            return TCJ_INFO.copy(ref this.cj_info, obj_info);
        }
        public void set_objspec(String objspec)
        {
            if (this.cj_info == null)
                this.cj_info = new TCJ_INFO();
            this.cj_info.objspec = objspec;
        }
        public void set_objack(int ack)
        {
            this.objack = ack;
        }
        /// <summary>
        /// Needs cj_info to be set first, through set_TCJ_INFO or set_objspec, because cj_info is
        /// read here without a check. A null info returns MID_ERROR. Otherwise a copied attribute
        /// is appended, attr_count is raised, and OK is returned.
        /// </summary>
        public int add_attr(TOBJ_ATTR_INFO info)
        {
            int result = PRILAVEL.CONSTANT.MID_ERROR;
            if (info == null) return result;

            if (this.cj_info.attr_list == null)
                this.cj_info.attr_list = new TOBJ_ATTR_INFO[0];
            Array.Resize(ref this.cj_info.attr_list, cj_info.attr_count + 1);
            this.cj_info.attr_list[cj_info.attr_count] = new TOBJ_ATTR_INFO();

            TOBJ_ATTR_INFO.copy(ref this.cj_info.attr_list[cj_info.attr_count], info);
            cj_info.attr_count++;
            return PRILAVEL.CONSTANT.OK;
        }
        /// <summary>
        /// The first call creates the list with an empty array. Each call then grows it by one and
        /// raises both counters. For example, after two calls err_list.err_count and err_count are
        /// both 2, with the errors at indices 0 and 1.
        /// </summary>
        public void add_err_info(int err_code, String err_text)
        {
            if (this.err_list == null)
            {
                this.err_list = new TERR_INFO_LIST();
                this.err_list.err_list = new TERR_INFO[0];
            }
            Array.Resize(ref this.err_list.err_list, this.err_list.err_count + 1);
            this.err_list.err_list[this.err_list.err_count] = new TERR_INFO();

            this.err_list.err_list[this.err_list.err_count].errcode = err_code;
            this.err_list.err_list[this.err_list.err_count].errtext = err_text;
            this.err_list.err_count++;
            this.err_count++;
        }
        /// <summary>
        /// src_info.cj_info must be non-null, since its fields are read without a check. A missing
        /// dst_info.cj_info is created. result ends up as the status of the last attribute copy.
        /// </summary>
        public static int copy(ref TOBJ_S14_ERR_INFO dst_info, TOBJ_S14_ERR_INFO src_info)
        {
            int result = PRILAVEL.CONSTANT.OK;
            if (src_info == null) return PRILAVEL.CONSTANT.MID_ERROR;
            if (dst_info == null)
                dst_info = new TOBJ_S14_ERR_INFO();
            if (dst_info.cj_info == null)
                dst_info.cj_info = new TCJ_INFO();

            dst_info.cj_info.objspec = src_info.cj_info.objspec;
            dst_info.objack = src_info.objack;
            dst_info.cj_info.attr_count = src_info.cj_info.attr_count;
            dst_info.err_count = src_info.err_count;
            if (src_info.cj_info.attr_count > 0)
            {
                dst_info.cj_info.attr_list = new TOBJ_ATTR_INFO[src_info.cj_info.attr_count];
                for (int i = 0; i < src_info.cj_info.attr_count; i++)
                {
                    dst_info.cj_info.attr_list[i] = new TOBJ_ATTR_INFO();
                    result = TOBJ_ATTR_INFO.copy(ref dst_info.cj_info.attr_list[i],
                                            src_info.cj_info.attr_list[i]);
                }
            }
            // Errors are copied only when the source count is positive and its list exists. A new
            // TERR_INFO_LIST then replaces the destination's list.
            if (src_info.err_count > 0 && src_info.err_list != null)
            {
                dst_info.err_list = new TERR_INFO_LIST();
                TERR_INFO_LIST.copy(ref dst_info.err_list, src_info.err_list);
            }
            return result;
        }
    }

    /// <summary>
    /// A named command parameter whose value sits in an unmanaged buffer described by cpval_fmt and
    /// cpval_size.
    /// </summary>
    public class TCMD_PARA : IDisposable
    {
        public String cpname;
        public int cpval_fmt;
        public int cpval_size;
        public IntPtr cpval;

        private bool disposed = false;
        public TCMD_PARA()
        {
        }
        public TCMD_PARA(String cpname)
        {
            this.cpname = cpname;
        }
        /// <summary>
        /// Sets the name directly and the value through set_para_val, so cpval comes from
        /// PtrToFormatData.
        /// </summary>
        public TCMD_PARA(String cpname, int fmt, int size, IntPtr val)
        {
            this.cpname = cpname;
            this.set_para_val(fmt, size, val);
        }
        ~TCMD_PARA()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }
        /// <summary>
        /// Frees cpval whenever the pointer is non-zero, whatever cpval_size is, then zeroes the
        /// format and size.
        /// </summary>
        public void clear()
        {
            this.cpname = null;
            
            if (this.cpval != IntPtr.Zero)
            {
                PRILAVEL_Malloc.FreeMemory(this.cpval);
                this.cpval = IntPtr.Zero;
            }
            
            this.cpval_fmt = 0;
            this.cpval_size = 0;
        }
        /// <summary>
        /// Marshals para into a temporary ANSI buffer, takes its byte length from
        /// class_str.get_str_byte_length, and stores it with format D_ITF_ASC. The temporary buffer
        /// is freed right after, and cpval keeps whatever PtrToFormatData returned. It always
        /// returns OK.
        /// </summary>
        public int set_para(String name, String para)
        {
            IntPtr str_para = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(para);
            int size = class_str.get_str_byte_length(para);
            set_para(name, (int)HSMS.D_ITF_ASC, size, str_para);
            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(str_para);
            return PRILAVEL.CONSTANT.OK;
        }
        /// <summary>
        /// Stores the name, format and size, and keeps the pointer PtrToFormatData returns for val,
        /// using the IMT_COMMAND.CMDP_VALUE tag.
        /// </summary>
        public void set_para(String name, int fmt, int size, IntPtr val)
        {
            this.cpname = name;
            this.cpval_fmt = fmt;
            this.cpval_size = size;
            this.cpval = class_data_lib.PtrToFormatData
                (val, fmt, size, PRILAVEL.OBJECT.IMT_COMMAND.CMDP_VALUE);
        }
        /// <summary>
        /// Works like the string form of set_para, but leaves cpname unchanged.
        /// </summary>
        public int set_para_val(String para)
        {
            IntPtr str_para = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(para);
            int size = class_str.get_str_byte_length(para);
            set_para_val((int)HSMS.D_ITF_ASC, size, str_para);
            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(str_para);
            return PRILAVEL.CONSTANT.OK;
        }
        public void set_para_val(int fmt, int size, IntPtr val)
        {
            this.cpval_fmt = fmt;
            this.cpval_size = size;
            this.cpval = class_data_lib.PtrToFormatData
                (val, fmt, size, PRILAVEL.OBJECT.IMT_COMMAND.CMDP_VALUE);
        }

        /// <summary>
        /// Copies name, format and size. It sets cpval from PtrToFormatData on the source buffer
        /// with the IMT_CPARA.CMDP_VALUE tag, rather than the IMT_COMMAND tag the setters use. It
        /// returns OK for any non-null source.
        /// </summary>
        public static int copy(ref TCMD_PARA dst, TCMD_PARA src)
        {
            if (src == null) return PRILAVEL.CONSTANT.MID_ERROR;
            if (dst == null)
                dst = new TCMD_PARA();

            dst.cpname = src.cpname;
            dst.cpval_fmt = src.cpval_fmt;
            dst.cpval_size = src.cpval_size;
            dst.cpval = class_data_lib.PtrToFormatData(src.cpval, src.cpval_fmt,
                src.cpval_size, PRILAVEL.OBJECT.IMT_CPARA.CMDP_VALUE);

            return PRILAVEL.CONSTANT.OK;
        }
    }

    /// <summary>
    /// A command for one control job id, with an optional command parameter.
    /// </summary>
    public class TCJ_CMD_INFO : IDisposable
    {
        public String ctljobid;
        public int cmd;
        public TCMD_PARA cp_info;
        private bool disposed = false;

        public TCJ_CMD_INFO()
        {
        }
        ~TCJ_CMD_INFO()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                this.clear();
                disposed = true;
            }
        }
        /// <summary>
        /// The parameter's clear runs before the reference is dropped, so its unmanaged value
        /// buffer is released first.
        /// </summary>
        public void clear()
        {
            this.ctljobid = null;
            this.cmd = 0;
            if (cp_info != null)
                this.cp_info.clear();
            this.cp_info = null;
        }
        /// <summary>
        /// Sets the id and command and drops cp_info, leaving the command without a parameter.
        /// </summary>
        public void set(String id, int cmd)
        {
            this.ctljobid = id;
            this.cmd = cmd;
            this.cp_info = null;
        }
        /// <summary>
        /// A non-null cmd_para is copied into a new TCMD_PARA that replaces cp_info. A null
        /// cmd_para leaves cp_info as it was.
        /// </summary>
        public void set(String id, int cmd, TCMD_PARA cmd_para)
        {
            this.ctljobid = id;
            this.cmd = cmd;
            if (cmd_para != null)
            {
                cp_info = new TCMD_PARA();
                TCMD_PARA.copy(ref cp_info, cmd_para);
            }
        }
        /// <summary>
        /// Reuses the destination's parameter object when it has one. When the source has no
        /// parameter, the destination's parameter is left as it was. It returns OK for any non-null
        /// source.
        /// </summary>
        public static int copy(ref TCJ_CMD_INFO dst_info, TCJ_CMD_INFO src_info)
        {
            if (src_info == null) return PRILAVEL.CONSTANT.MID_ERROR;
            if (dst_info == null)
                dst_info = new TCJ_CMD_INFO();

            dst_info.ctljobid = src_info.ctljobid;
            dst_info.cmd = src_info.cmd;
            if (src_info.cp_info != null)
            {
                if (dst_info.cp_info == null)
                    dst_info.cp_info = new TCMD_PARA();
                TCMD_PARA.copy(ref dst_info.cp_info, src_info.cp_info);
            }

            return PRILAVEL.CONSTANT.OK;
        }
    }
}
