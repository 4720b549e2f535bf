/*
 * Data classes for control-job attributes, S14 error replies and job commands, each built the same
 * way. Every class has a clear method, and all but TOBJ_S14_ERR_INFO have a static copy(ref dst,
 * src) that returns -1 when src is null and creates dst when it is null. Lists are plain arrays
 * kept alongside a separate count and grown by one element with Array.Resize on each add. Nested
 * objects are deep-copied through their own copy methods. TCTRL_RULE, TOUT_RULE and TCMD_PARA hold
 * unmanaged buffers produced by class_data_lib.PtrToFormatData and release them in clear through
 * DSH_Malloc.FreeMemory. Each Dispose runs clear at most once behind the disposed flag; where a
 * finalizer exists, it calls Dispose.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
	/// <summary>
	/// A tagged record. attr_index says which one of the value fields is meaningful, and each
	/// setter writes its own tag constant before storing its value. clear and copy switch on that
	/// tag, so after two setters are called only the field of the later one is cleared or copied.
	/// The field set earlier stays in place but is ignored.
	/// </summary>
	public class TOBJ_ATTR_INFO : IDisposable
	{
		/// <summary>
		/// Filled only by the indexed constructor through OBJECT_CONST.get_attr_name. The setters
		/// change attr_index but leave attrid as it was.
		/// </summary>
		public string attrid;
		public int attr_index;
		public string cjid;
		public TOBJ_TEXT_INFO car_input_spec_list;
		public TOBJ_TEXT_INFO curr_prjob_list;
		public string data_collect_plan;
		public TMTRL_OUT_STAT_LIST mtrl_out_state_list;
		public TMTRL_OUT_SPEC_LIST mtrl_out_spec_list;
		public TPAUSE_EVENT pause_event_list;
		public TCTRL_SPEC_LIST ctrl_spec_list;
		public TPRJ_STATE_LIST prj_state_list;
		public int processing_order_mgmt;
		public int state;
		public int start_method;
		private bool disposed;

		public TOBJ_ATTR_INFO()
		{
		}

		/// <summary>
		/// Sets the tag and its name but no value field; a matching setter or a copy has to supply
		/// the value.
		/// </summary>
		public TOBJ_ATTR_INFO(int attr_index)
		{
			this.attr_index = attr_index;
			attrid = OBJECT_CONST.get_attr_name(attr_index);
		}

		~TOBJ_ATTR_INFO()
		{
			Dispose();
		}

		public void Dispose()
		{
			if (!disposed)
			{
				clear();
				System.GC.SuppressFinalize(this);
				disposed = true;
			}
		}

		/// <summary>
		/// Resets only the field selected by the current attr_index, calling the nested clear first
		/// for list-typed fields, then zeroes attrid and attr_index. Fields belonging to other tags
		/// are left untouched. An index that matches no case goes straight to the final reset.
		/// </summary>
		public void clear()
		{
			switch (attr_index)
			{
				case OBJECT_CONST.EN_ObjID: cjid = null; break;
				case OBJECT_CONST.EN_CarrierInputSpec:
					car_input_spec_list?.clear();
					car_input_spec_list = null;
					break;
				case OBJECT_CONST.EN_CurrentPRJob:
					curr_prjob_list?.clear();
					curr_prjob_list = null;
					break;
				case OBJECT_CONST.EN_DataCollectionPlan: data_collect_plan = null; break;
				case OBJECT_CONST.EN_MtrlOutByStatus:
					mtrl_out_state_list?.clear();
					mtrl_out_state_list = null;
					break;
				case OBJECT_CONST.EN_MtrlOutSpec:
					mtrl_out_spec_list?.clear();
					mtrl_out_spec_list = null;
					break;
				case OBJECT_CONST.EN_PauseEvent:
					pause_event_list?.clear();
					pause_event_list = null;
					break;
				case OBJECT_CONST.EN_ProcessingCtrlSpec:
					ctrl_spec_list?.clear();
					ctrl_spec_list = null;
					break;
				case OBJECT_CONST.EN_ProcessingOrderMgmt: processing_order_mgmt = 0; break;
				case OBJECT_CONST.EN_PRJobStatusList:
					prj_state_list?.clear();
					prj_state_list = null;
					break;
				case OBJECT_CONST.EN_StartMethod: start_method = 0; break;
				case OBJECT_CONST.EN_State: state = 0; break;
			}
			attrid = null;
			attr_index = 0;
		}

		public void set_cjid(string id)
		{
			attr_index = OBJECT_CONST.EN_ObjID;
			cjid = id;
		}

		public string data_collection_plan
		{
			get { return data_collect_plan; }
			set
			{
				attr_index = OBJECT_CONST.EN_DataCollectionPlan;
				data_collect_plan = value;
			}
		}

		public void set_car_input_spec_list(TOBJ_TEXT_INFO list)
		{
			attr_index = OBJECT_CONST.EN_CarrierInputSpec;
			// TOBJ_TEXT_INFO.copy creates the field when it is null and returns -1 without changes
			// when list is null. That return value is discarded here, just as in the other list
			// setters.
			TOBJ_TEXT_INFO.copy(ref car_input_spec_list, list);
		}

		public void set_curr_prjob_list(TOBJ_TEXT_INFO list)
		{
			attr_index = OBJECT_CONST.EN_CurrentPRJob;
			TOBJ_TEXT_INFO.copy(ref curr_prjob_list, list);
		}

		public void set_mtrl_out_state_list(TMTRL_OUT_STAT_LIST list)
		{
			attr_index = OBJECT_CONST.EN_MtrlOutByStatus;
			TMTRL_OUT_STAT_LIST.copy(ref mtrl_out_state_list, list);
		}

		public void set_mtrl_out_spec_list(TMTRL_OUT_SPEC_LIST list)
		{
			attr_index = OBJECT_CONST.EN_MtrlOutSpec;
			TMTRL_OUT_SPEC_LIST.copy(ref mtrl_out_spec_list, list);
		}

		public void set_pause_event_list(TPAUSE_EVENT ev_list)
		{
			attr_index = OBJECT_CONST.EN_PauseEvent;
			TPAUSE_EVENT.copy(ref pause_event_list, ev_list);
		}

		public void set_ctrl_spec_list(TCTRL_SPEC_LIST list)
		{
			attr_index = OBJECT_CONST.EN_ProcessingCtrlSpec;
			TCTRL_SPEC_LIST.copy(ref ctrl_spec_list, list);
		}

		public void set_prj_state_list(TPRJ_STATE_LIST list)
		{
			attr_index = OBJECT_CONST.EN_PRJobStatusList;
			TPRJ_STATE_LIST.copy(ref prj_state_list, list);
		}

		public void set_processing_order_mgmt(int order_mgmt)
		{
			attr_index = OBJECT_CONST.EN_ProcessingOrderMgmt;
			processing_order_mgmt = order_mgmt;
		}

		public void set_start_method(int method)
		{
			attr_index = OBJECT_CONST.EN_StartMethod;
			start_method = method;
		}

		public void set_state(int st)
		{
			attr_index = OBJECT_CONST.EN_State;
			state = st;
		}

		/// <summary>
		/// Copies attrid and the tag, then only the field the source tag selects. List cases put
		/// the nested copy's status in ret, while scalar and string cases leave it at 0. On a null
		/// src nothing is touched. Fields in dst_info that belong to other tags keep their old
		/// values.
		/// </summary>
		public static int copy(ref TOBJ_ATTR_INFO dst_info, TOBJ_ATTR_INFO src_info)
		{
			var ret = 0;
			if (src_info == null)
				return -1;

			if (dst_info == null)
			{
				dst_info = new TOBJ_ATTR_INFO();
			}

			dst_info.attrid = src_info.attrid;
			dst_info.attr_index = src_info.attr_index;

			switch (src_info.attr_index)
			{
				case OBJECT_CONST.EN_ObjID: dst_info.cjid = src_info.cjid; break;
				case OBJECT_CONST.EN_CarrierInputSpec: ret = TOBJ_TEXT_INFO.copy(ref dst_info.car_input_spec_list, src_info.car_input_spec_list); break;
				case OBJECT_CONST.EN_CurrentPRJob: ret = TOBJ_TEXT_INFO.copy(ref dst_info.curr_prjob_list, src_info.curr_prjob_list); break;
				case OBJECT_CONST.EN_DataCollectionPlan: dst_info.data_collect_plan = src_info.data_collect_plan; break;
				case OBJECT_CONST.EN_MtrlOutByStatus: ret = TMTRL_OUT_STAT_LIST.copy(ref dst_info.mtrl_out_state_list, src_info.mtrl_out_state_list); break;
				case OBJECT_CONST.EN_MtrlOutSpec: ret = TMTRL_OUT_SPEC_LIST.copy(ref dst_info.mtrl_out_spec_list, src_info.mtrl_out_spec_list); break;
				case OBJECT_CONST.EN_PauseEvent: ret = TPAUSE_EVENT.copy(ref dst_info.pause_event_list, src_info.pause_event_list); break;
				case OBJECT_CONST.EN_ProcessingCtrlSpec: ret = TCTRL_SPEC_LIST.copy(ref dst_info.ctrl_spec_list, src_info.ctrl_spec_list); break;
				case OBJECT_CONST.EN_ProcessingOrderMgmt: dst_info.processing_order_mgmt = src_info.processing_order_mgmt; break;
				case OBJECT_CONST.EN_PRJobStatusList: ret = TPRJ_STATE_LIST.copy(ref dst_info.prj_state_list, src_info.prj_state_list); break;
				case OBJECT_CONST.EN_StartMethod: dst_info.start_method = src_info.start_method; break;
				case OBJECT_CONST.EN_State: dst_info.state = src_info.state; break;
			}

			return ret;
		}
	}


	/// <summary>
	/// Growable string list. text_count is the number of valid entries, and text_list.Length equals
	/// it as long as entries are added only through add_text.
	/// </summary>
	public class TOBJ_TEXT_INFO : IDisposable
	{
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

        /// <summary>
        /// Drops the array reference; the strings themselves are simply released with it.
        /// </summary>
        public void clear()
        {
            text_count = 0;
            text_list = null;
        }

        /// <summary>
        /// Each call reallocates to count + 1, so n appends copy O(n²) elements in total. Example:
        /// from empty, add "a" gives length 1 and count 1, then add "b" gives length 2 and count 2.
        /// </summary>
        public void add_text(string text)
        {
            if (text_list == null)
            {
                text_list = new string[0];
            }

            Array.Resize(ref text_list, text_count + 1);
            text_list[text_count++] = text;
        }

        // text = text + s appends s through add_text; text itself stands for this object.
        public TOBJ_TEXT_INFO text { get { return this; } set { } }
        /// <summary>
        /// Changes the left operand in place and returns the same instance, so `x = x + "s"` keeps
        /// x as the same object. A null left operand throws inside add_text.
        /// </summary>
        public static TOBJ_TEXT_INFO operator +(TOBJ_TEXT_INFO info, string text) { info.add_text(text); return info; }

        /// <summary>
        /// Copies the count and, when it is above 0, a new array of the same string references.
        /// When the source count is 0, dst keeps its previous text_list while its count becomes 0.
        /// </summary>
        public static int copy(ref TOBJ_TEXT_INFO dst_info, TOBJ_TEXT_INFO src_info)
        {
            int ret = 0;
            if (src_info == null)
            {
                return -1;
            }

            if (dst_info == null)
            {
                dst_info = new TOBJ_TEXT_INFO();
            }

            dst_info.text_count = src_info.text_count;

            if (src_info.text_count > 0)
            {
                dst_info.text_list = new string[src_info.text_count];
                // Reads src_info.text_list up to text_count, so the source array must be at least
                // that long.
                for (int i = 0; i < src_info.text_count; i++)
                {
                    dst_info.text_list[i] = src_info.text_list[i];
                }
            }

            return ret;
        }

		public int text_count;
        public string[] text_list;

        private bool disposed = false;
    }

	/// <summary>
	/// List of material-out status entries. count is the number of valid slots in mtr_list.
	/// </summary>
	public class TMTRL_OUT_STAT_LIST : IDisposable
	{
		public int count;

		public TMTRL_OUT_STAT[] mtr_list;

        private bool disposed = false;
        public TMTRL_OUT_STAT_LIST()
        {
        }

        ~TMTRL_OUT_STAT_LIST()
        {
            Dispose();
        }

        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                System.GC.SuppressFinalize(this);
                disposed = true;
            }
        }

        /// <summary>
        /// Clears each entry below count but keeps the mtr_list array itself; only count returns to
        /// 0. The next add resizes the array to length 1, truncating the old entries.
        /// </summary>
        public void clear()
        {
            if (count > 0)
            {
                for (int i = 0; i < count; i++)
                {
					// Every slot below count must hold a non-null entry, or this throws.
					mtr_list[i].clear();
                }
            }

            count = 0;
        }

		/// <summary>
		/// Stores a deep copy, so the caller keeps its own info object. Returns -1 for null and 0
		/// otherwise; the status from the inner copy is not checked.
		/// </summary>
		public int add(TMTRL_OUT_STAT info)
		{
			int ret = 0;
			if (info == null)
			{
				return -1;
			}

			if (mtr_list == null)
            {
                mtr_list = new TMTRL_OUT_STAT[0];
            }

            Array.Resize(ref mtr_list, count + 1);
            mtr_list[count] = new TMTRL_OUT_STAT();
            TMTRL_OUT_STAT.copy(ref mtr_list[count], info);
            count++;

			return ret;
		}

		/// <summary>
		/// A source count of 0 or less returns early, so dst keeps any earlier mtr_list while its
		/// count becomes 0. Otherwise dst gets a fresh array filled with a deep copy of each entry.
		/// </summary>
		public static int copy(ref TMTRL_OUT_STAT_LIST dst_info, TMTRL_OUT_STAT_LIST src_info)
		{
			int ret = 0;
            if (src_info == null)
            {
                return -1;
            }

            if (dst_info == null)
            {
                dst_info = new TMTRL_OUT_STAT_LIST();
            }

            dst_info.count = src_info.count;
            if (src_info.count <= 0)
            {
                return ret;
            }

            dst_info.mtr_list = new TMTRL_OUT_STAT[src_info.count];
            for (int i = 0; i < src_info.count; i++)
            {
                dst_info.mtr_list[i] = new TMTRL_OUT_STAT();
                TMTRL_OUT_STAT.copy(ref dst_info.mtr_list[i], src_info.mtr_list[i]);
            }
            return ret;
		}
	}

	/// <summary>
	/// One material-out status: a status code, a carrier id and a growable list of slot ids counted
	/// by slot_count.
	/// </summary>
	public class TMTRL_OUT_STAT : IDisposable
	{
		public int mtrl_status;
		public string carid;
		public int slot_count;
		public int[] slotid_list;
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
            mtrl_status = 0;
            carid = null;
            slot_count = 0;
            slotid_list = null;
        }

		/// <summary>
		/// Resets slot_count to 0 but keeps slotid_list. The next add_slotid_list resizes the array
		/// to 1 and overwrites index 0, so stale ids do not survive.
		/// </summary>
		public void initial_set(int mstatus, string carid)
		{
			this.mtrl_status = mstatus;
			this.carid = carid;
			slot_count = 0;
		}

		/// <summary>
		/// Example: after initial_set, adding 3 and then 5 gives slotid_list {3, 5} and slot_count
		/// 2.
		/// </summary>
		public void add_slotid_list(int slotid)
		{
			if (slotid_list == null)
			{
				slotid_list = new int[0];
			}

			Array.Resize(ref slotid_list, slot_count + 1);
			slotid_list[slot_count++] = slotid;
		}

		public static int copy(ref TMTRL_OUT_STAT dst_info, TMTRL_OUT_STAT src_info)
		{
			int ret = 0;
			if (src_info == null)
			{
				return -1;
			}

			if (dst_info == null)
			{
				dst_info = new TMTRL_OUT_STAT();
			}

			dst_info.mtrl_status = src_info.mtrl_status;
			dst_info.carid = src_info.carid;
			dst_info.slot_count = src_info.slot_count;
			// The slot id array is copied by class_data_lib.copy_int_list, with the source
			// slot_count as the length.
			class_data_lib.copy_int_list(ref dst_info.slotid_list, src_info.slotid_list, src_info.slot_count);

			return ret;
		}
	}

	/// <summary>
	/// Same list pattern as TMTRL_OUT_STAT_LIST, holding source-to-destination transfer specs.
	/// </summary>
	public class TMTRL_OUT_SPEC_LIST : IDisposable
	{
		public int count;

		public TMTRL_OUT_SPEC[] mtrs_list;

		private bool disposed = false;

		~TMTRL_OUT_SPEC_LIST()
		{
			Dispose();
		}

		public void Dispose()
		{
			if (!disposed)
			{
				clear();
				System.GC.SuppressFinalize(this);
				disposed = true;
			}
		}

		/// <summary>
		/// As in the status list, the entries are cleared but the mtrs_list array is kept until the
		/// next add truncates it.
		/// </summary>
		public void clear()
		{
			if (count > 0)
			{
				for (int i = 0; i < count; i++)
				{					
					mtrs_list[i].clear();
				}
			}

			count = 0;
		}

		public int add(TMTRL_OUT_SPEC info)
		{
			int ret = 0;
			if (info == null)
			{
				return -1;
			}

			if (mtrs_list == null)
			{
				mtrs_list = new TMTRL_OUT_SPEC[0];
			}

			Array.Resize(ref mtrs_list, count + 1);
			mtrs_list[count] = new TMTRL_OUT_SPEC();
			TMTRL_OUT_SPEC.copy(ref mtrs_list[count], info);
			count++;

			return ret;
		}

		/// <summary>
		/// A source count of 0 or less leaves dst's old mtrs_list in place; otherwise each entry is
		/// deep-copied into a new array.
		/// </summary>
		public static int copy(ref TMTRL_OUT_SPEC_LIST dst_info, TMTRL_OUT_SPEC_LIST src_info)
		{
			int ret = 0;
			if (src_info == null)
			{
				return -1;
			}

			if (dst_info == null)
			{
				dst_info = new TMTRL_OUT_SPEC_LIST();
			}

			dst_info.count = src_info.count;
			if (src_info.count <= 0)
			{
				return ret;
			}

			dst_info.mtrs_list = new TMTRL_OUT_SPEC[src_info.count];
			for (int i = 0; i < src_info.count; i++)
			{
				dst_info.mtrs_list[i] = new TMTRL_OUT_SPEC();
				TMTRL_OUT_SPEC.copy(ref dst_info.mtrs_list[i], src_info.mtrs_list[i]);
			}
			return ret;
		}
	}

	/// <summary>
	/// Pairs a source carrier and its slot ids with a destination carrier and its slot ids. The two
	/// lists grow independently, each with its own count.
	/// </summary>
	public class TMTRL_OUT_SPEC : IDisposable
	{
		public string src_carid;
		public int src_slot_count;
		public int[] src_slotid_list;
		public string dst_carid;
		public int dst_slot_count;
		public int[] dst_slotid_list;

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
			src_carid = dst_carid = null;
			src_slot_count = dst_slot_count = 0;
			src_slotid_list = dst_slotid_list = null;
		}

		/// <summary>
		/// Sets only the two carrier ids; slot counts and lists are left as they were, so a reused
		/// object keeps its old slots.
		/// </summary>
		public void initial_set(string srcid, string dstid)
		{
			this.src_carid = srcid;
			this.dst_carid = dstid;
		}

		public void add_src_slotid_list(int slotid)
		{
			if (src_slotid_list == null)
			{
				src_slotid_list = new int[0];
			}

			Array.Resize(ref src_slotid_list, src_slot_count + 1);
			src_slotid_list[src_slot_count++] = slotid;
		}

		public void add_dst_slotid_list(int slotid)
		{
			if (dst_slotid_list == null)
			{
				dst_slotid_list = new int[0];
			}

			Array.Resize(ref dst_slotid_list, dst_slot_count + 1);
			dst_slotid_list[dst_slot_count++] = slotid;
		}

		/// <summary>
		/// The source and destination sides are copied separately, each with its own count passed
		/// to copy_int_list.
		/// </summary>
		public static int copy(ref TMTRL_OUT_SPEC dst_info, TMTRL_OUT_SPEC src_info)
		{
			int ret = 0;
			if (src_info == null)
			{
				return -1;
			}

			if (dst_info == null)
			{
				dst_info = new TMTRL_OUT_SPEC();
			}

			dst_info.src_carid = src_info.src_carid;
			dst_info.src_slot_count = src_info.src_slot_count;
			class_data_lib.copy_int_list(ref dst_info.src_slotid_list, src_info.src_slotid_list, src_info.src_slot_count);

			dst_info.dst_carid = src_info.dst_carid;
			dst_info.dst_slot_count = src_info.dst_slot_count;
			class_data_lib.copy_int_list(ref dst_info.dst_slotid_list, src_info.dst_slotid_list, src_info.dst_slot_count);

			return ret;
		}
	}

	/// <summary>
	/// List of collection event ids as unsigned values. Unlike the neighbouring classes it has no
	/// finalizer, so clear runs only through an explicit Dispose or clear call.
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
			ce_count = 0;
			ceid_list = null;
		}

		public void add_ceid(UInt32 ceid)
		{
			if (ceid_list == null)
			{
				ceid_list = new uint[0];
			}

			Array.Resize(ref ceid_list, ce_count + 1);
			ceid_list[ce_count++] = ceid;
		}

		// ceid = ceid + id appends id through add_ceid; ceid itself stands for this object.
		public TPAUSE_EVENT ceid { get { return this; } set { } }
		/// <summary>
		/// Appends in place and returns the same instance; a null left operand throws inside
		/// add_ceid.
		/// </summary>
		public static TPAUSE_EVENT operator +(TPAUSE_EVENT info, uint ceid) { info.add_ceid(ceid); return info; }

		/// <summary>
		/// Same rule as TOBJ_TEXT_INFO.copy: with a source count of 0, dst keeps its old ceid_list
		/// while its count becomes 0.
		/// </summary>
		public static int copy(ref TPAUSE_EVENT dst_info, TPAUSE_EVENT src_info)
		{
			int ret = 0;
			if (src_info == null)
			{
				return -1;
			}

			if (dst_info == null)
			{
				dst_info = new TPAUSE_EVENT();
			}

			dst_info.ce_count = src_info.ce_count;

            if (src_info.ce_count > 0)
            {
				dst_info.ceid_list = new uint[src_info.ce_count];
                for (int i = 0; i < src_info.ce_count; i++)
                {
                    dst_info.ceid_list[i] = src_info.ceid_list[i];
                }
            }
            return ret;
		}
	}

	/// <summary>
	/// List of processing control specs kept in cslist, with count as the number of valid entries.
	/// </summary>
	public class TCTRL_SPEC_LIST : IDisposable
	{
		public int count;

		public TCTRL_SPEC[] cslist;

		private bool disposed = false;
		public TCTRL_SPEC_LIST()
		{
		}

		~TCTRL_SPEC_LIST()
		{
			Dispose();
		}

		public void Dispose()
		{
			if (!disposed)
			{
				clear();
				System.GC.SuppressFinalize(this);
				disposed = true;
			}
		}

		/// <summary>
		/// Unlike the material lists, this drops cslist as well when there were entries, after
		/// clearing each one so that their rule buffers are released.
		/// </summary>
		public void clear()
		{
			if (count > 0)
			{
				for (int i = 0; i < count; i++)
				{
					cslist[i].clear();
				}

				count = 0;
				cslist = null;
			}
			count = 0;
		}

		public int add(TCTRL_SPEC info)
		{
			int ret = 0;
			if (info == null)
			{
				return -1;
			}

			if (cslist == null)
			{
				cslist = new TCTRL_SPEC[0];
			}

			Array.Resize(ref cslist, count + 1);
			cslist[count] = new TCTRL_SPEC();
			TCTRL_SPEC.copy(ref cslist[count], info);
			count++;

			return ret;
		}

		/// <summary>
		/// A source count of 0 or less returns early with dst's cslist unchanged; otherwise each
		/// spec is deep-copied, including its rules.
		/// </summary>
		public static int copy(ref TCTRL_SPEC_LIST dst_info, TCTRL_SPEC_LIST src_info)
		{
			int ret = 0;
			if (src_info == null)
			{
				return -1;
			}

			if (dst_info == null)
			{
				dst_info = new TCTRL_SPEC_LIST();
			}

			dst_info.count = src_info.count;
			if (src_info.count <= 0)
			{
				return ret;
			}

			dst_info.cslist = new TCTRL_SPEC[src_info.count];
			for (int i = 0; i < src_info.count; i++)
			{
				dst_info.cslist[i] = new TCTRL_SPEC();
				TCTRL_SPEC.copy(ref dst_info.cslist[i], src_info.cslist[i]);
			}
			return ret;
		}
	}

	/// <summary>
	/// A control spec for one process job id, holding a list of control rules and a list of output
	/// rules. Each list has its own count.
	/// </summary>
	public class TCTRL_SPEC : IDisposable
	{
        public TCTRL_SPEC()
        {
        }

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
                System.GC.SuppressFinalize(this);
            }
        }

        /// <summary>
        /// Clearing each rule frees its unmanaged value buffer. Both loops expect non-null entries
        /// up to their counts.
        /// </summary>
        public void clear()
        {
            prjid = null;

            for (int i = 0; i < ctrl_rule_count; i++)
            {
                ctrl_rule_list[i].clear();
            }

            for (int i = 0; i < out_rule_count; i++)
            {
                out_rule_list[i].clear();
            }

            ctrl_rule_count = out_rule_count = 0;
            ctrl_rule_list = null;
            out_rule_list = null;
        }

        public void initial_set(string id)
        {
            prjid = id;
        }

        /// <summary>
        /// Always returns 0. With a null tr_info, TCTRL_RULE.copy returns -1 and leaves the new
        /// slot as an empty rule, yet the count still grows.
        /// </summary>
        public int add_ctrl_rule(TCTRL_RULE tr_info)
        {
            if (ctrl_rule_list == null)
            {
                ctrl_rule_list = new TCTRL_RULE[0];
            }

            Array.Resize(ref ctrl_rule_list, ctrl_rule_count + 1);
            ctrl_rule_list[ctrl_rule_count] = new TCTRL_RULE();
            TCTRL_RULE.copy(ref ctrl_rule_list[ctrl_rule_count], tr_info);
            ctrl_rule_count++;
            return 0;
        }

        /// <summary>
        /// Replaces the whole list with size fresh copies; the parameter shadows the field, which
        /// is why this. is used. A null array returns -1 with nothing changed. A null entry returns
        /// -1 partway, after ctrl_rule_count has already been set to size, leaving the later slots
        /// null.
        /// </summary>
        public int set_ctrl_rule(TCTRL_RULE[] ctrl_rule_list, int size)
        {
            int ret = 0;
            if (ctrl_rule_list == null)
            {
                return -1;
            }

            ctrl_rule_count = size;
            this.ctrl_rule_list = new TCTRL_RULE[size];
            for (int i = 0; i < size; i++)
            {
                if (ctrl_rule_list[i] == null)
                {
                    return -1;
                }

                this.ctrl_rule_list[i] = new TCTRL_RULE();
                TCTRL_RULE.copy(ref this.ctrl_rule_list[i], ctrl_rule_list[i]);
            }
            return ret;
        }

        /// <summary>
        /// Same as add_ctrl_rule for output rules: always returns 0, and the count grows even when
        /// the copy fails.
        /// </summary>
        public int add_out_rule(TOUT_RULE tr_info)
        {
            if (out_rule_list == null)
            {
                out_rule_list = new TOUT_RULE[0];
            }

            Array.Resize(ref out_rule_list, out_rule_count + 1);
            out_rule_list[out_rule_count] = new TOUT_RULE();
            TOUT_RULE.copy(ref out_rule_list[out_rule_count], tr_info);
            out_rule_count++;
            return 0;
        }

        /// <summary>
        /// Mirrors set_ctrl_rule: size is stored before the loop, and a null entry stops the loop
        /// with the later slots left null.
        /// </summary>
        public int set_out_rule(TOUT_RULE[] out_rule_list, int size)
        {
            int ret = 0;
            if (out_rule_list == null)
            {
                return -1;
            }

            out_rule_count = size;
            this.out_rule_list = new TOUT_RULE[size];
            for (int i = 0; i < size; i++)
            {
                if (out_rule_list[i] == null)
                {
                    return -1;
                }

                this.out_rule_list[i] = new TOUT_RULE();
                TOUT_RULE.copy(ref this.out_rule_list[i], out_rule_list[i]);
            }
            return ret;
        }

        /// <summary>
        /// Arrays of the source counts are allocated before the set_* calls. When a source rule
        /// array is null, set_* returns -1 and dst keeps that array of empty slots; for example,
        /// count 0 with a null list gives an empty array. The set_* return values are ignored, so
        /// this returns 0 for any non-null src.
        /// </summary>
        public static int copy(ref TCTRL_SPEC dst_info, TCTRL_SPEC src_info)
        {
            int ret = 0;
            if (src_info == null)
            {
                return -1;
            }

            if (dst_info == null)
            {
                dst_info = new TCTRL_SPEC();
            }

            dst_info.prjid = src_info.prjid;
            dst_info.ctrl_rule_list = new TCTRL_RULE[src_info.ctrl_rule_count];
            dst_info.set_ctrl_rule(src_info.ctrl_rule_list, src_info.ctrl_rule_count);
            dst_info.out_rule_list = new TOUT_RULE[src_info.out_rule_count];
            dst_info.set_out_rule(src_info.out_rule_list, src_info.out_rule_count);

            return ret;
        }

        public string prjid;

        public int ctrl_rule_count;

        public TCTRL_RULE[] ctrl_rule_list;

        public int out_rule_count;

        public TOUT_RULE[] out_rule_list;

        private bool disposed = false;
    }

    /// <summary>
    /// A named control rule whose value is an unmanaged buffer described by format code fmt and
    /// size asize. This object frees the buffer in clear.
    /// </summary>
    public class TCTRL_RULE : IDisposable
    {
        public string name;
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
                System.GC.SuppressFinalize(this);
                disposed = true;
            }
        }

        /// <summary>
        /// Frees only when asize is above 0; value is set to IntPtr.Zero in every case.
        /// </summary>
        public void clear()
        {
            if (asize > 0)
            {
                DSH_Malloc.FreeMemory(value);
                value = IntPtr.Zero;
            }

            name = null;
            fmt = 0;
            asize = 0;
            value = IntPtr.Zero;
        }

        /// <summary>
        /// value takes whatever PtrToFormatData returns for fmt and size, and clear later releases
        /// it through DSH_Malloc.FreeMemory.
        /// </summary>
        public void set(string name, int format, IntPtr value, int size)
        {
            this.name = name;
            fmt = format;
            asize = size;
            this.value = class_data_lib.PtrToFormatData(value, fmt, asize, 5508);
        }

        /// <summary>
        /// The value buffer is copied by CopyPtrToFormatData into dst_info.value only when asize is
        /// above 0. Otherwise dst_info.value keeps whatever it already held.
        /// </summary>
        public static int copy(ref TCTRL_RULE dst_info, TCTRL_RULE src_info)
        {
            int ret = 0;
            if (src_info == null)
            {
                return -1;
            }

            if (dst_info == null)
            {
                dst_info = new TCTRL_RULE();
            }

            dst_info.name = src_info.name;
            dst_info.fmt = src_info.fmt;
            dst_info.asize = src_info.asize;
            HSMS.D_GetItemCodeSize(src_info.fmt);
            if (src_info.asize > 0)
            {
                class_data_lib.CopyPtrToFormatData(ref dst_info.value, src_info.value, src_info.fmt, src_info.asize);
            }

            return ret;
        }
    }

	/// <summary>
	/// Output rule keyed by a status code, with the same unmanaged value handling as TCTRL_RULE.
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
				System.GC.SuppressFinalize(this);
				disposed = true;
			}
		}

		/// <summary>
		/// As in TCTRL_RULE, the buffer is freed only when asize is above 0.
		/// </summary>
		public void clear()
		{
			if (asize > 0)
			{
				DSH_Malloc.FreeMemory(value);
				value = IntPtr.Zero;
			}
			
			status = 0;
			fmt = 0;
			asize = 0;
			value = IntPtr.Zero;
		}

		public void set(int status, int format, IntPtr ptr, int size)
		{
			this.status = status;
			fmt = format;
			asize = size;
			value = class_data_lib.PtrToFormatData(ptr, format, size, 5509);
		}

		/// <summary>
		/// As in TCTRL_RULE.copy, the value buffer is copied only when asize is above 0.
		/// </summary>
		public static int copy(ref TOUT_RULE dst_info, TOUT_RULE src_info)
		{
			int ret = 0;
			if (src_info == null)
			{
				return -1;
			}

			if (dst_info == null)
			{
				dst_info = new TOUT_RULE();
			}

			dst_info.status = src_info.status;
			dst_info.fmt = src_info.fmt;
			dst_info.asize = src_info.asize;
			if (src_info.asize > 0)
			{
				class_data_lib.CopyPtrToFormatData(ref dst_info.value, src_info.value, src_info.fmt, src_info.asize);
			}

			return ret;
		}
	}

	/// <summary>
	/// S14 reply data: control-job info with attributes, an object acknowledge code and an error
	/// list. err_list starts as an empty list.
	/// </summary>
	public class TOBJ_S14_ERR_INFO
	{
		public TCJ_INFO cj_info;
		public TERR_INFO_LIST err_list = new TERR_INFO_LIST();
		public int objack;

		private bool disposed = false;
		~TOBJ_S14_ERR_INFO()
		{
			Dispose();
		}

		public void Dispose()
		{
			if (!disposed)
			{
				clear();
				System.GC.SuppressFinalize(this);
				disposed = true;
			}
		}

		/// <summary>
		/// Returns early when cj_info is null, so err_list is cleared only when cj_info exists.
		/// </summary>
		public void clear()
		{
			if (cj_info == null)
			{
				return;
			}

			cj_info.clear();
			cj_info = null;
			err_list?.clear();
			err_list = null;
		}

		/// <summary>
		/// Returns TCJ_INFO.copy's status, which is -1 when obj_info is null.
		/// </summary>
		public int set_TCJ_INFO(TCJ_INFO obj_info)
		{
			if (cj_info == null)
			{
				cj_info = new TCJ_INFO();
			}
			return TCJ_INFO.copy(ref cj_info, obj_info);
		}

		public void set_objspec(string objspec)
		{
			if (cj_info == null)
			{
				cj_info = new TCJ_INFO();
			}
			cj_info.objspec = objspec;
		}

		public void set_objack(int ack)
		{
			this.objack = ack;
		}

		/// <summary>
		/// Needs cj_info to be non-null, so set_TCJ_INFO or set_objspec must be called first. The
		/// attribute is deep-copied into a slot appended at attr_count.
		/// </summary>
		public int add_attr(TOBJ_ATTR_INFO info)
		{
			int ret = 0;
			if (info == null)
			{
				return -1;
			}

			if (cj_info.attr_list == null)
			{
				cj_info.attr_list = new TOBJ_ATTR_INFO[0];
			}

			Array.Resize(ref cj_info.attr_list, cj_info.attr_count + 1);
			cj_info.attr_list[cj_info.attr_count] = new TOBJ_ATTR_INFO();
			TOBJ_ATTR_INFO.copy(ref cj_info.attr_list[cj_info.attr_count], info);
			cj_info.attr_count++;

			return ret;
		}

		/// <summary>
		/// Array.Resize allocates when err_list.err_list is null, so an existing list with no array
		/// still works. Example: with err_count 1 the array grows to 2 and the new error goes at
		/// index 1.
		/// </summary>
		public void add_err_info(int err_code, string err_text)
		{
			if (err_list == null)
			{
				err_list = new TERR_INFO_LIST();
				err_list.err_list = new TERR_INFO[0];
			}

			Array.Resize(ref err_list.err_list, err_list.err_count + 1);
			err_list.err_list[err_list.err_count] = new TERR_INFO();
			err_list.err_list[err_list.err_count].errcode = err_code;
			err_list.err_list[err_list.err_count].errtext = err_text;
			err_list.err_count++;
		}

		/// <summary>
		/// src_info.cj_info and src_info.err_list are dereferenced, as is dst_info.err_list, so all
		/// three must be non-null. ret ends up holding the status of the last attribute copy only.
		/// </summary>
		public static int copy(ref TOBJ_S14_ERR_INFO dst_info, TOBJ_S14_ERR_INFO src_info)
		{
			var ret = 0;
			if (src_info == null)
			{
				return -1;
			}

			if (dst_info == null)
			{
				dst_info = new TOBJ_S14_ERR_INFO();
			}

			if (dst_info.cj_info == null)
			{
				dst_info.cj_info = new TCJ_INFO();
			}

			dst_info.cj_info.objspec = src_info.cj_info.objspec;
			dst_info.objack = src_info.objack;
			dst_info.cj_info.attr_count = src_info.cj_info.attr_count;
			// The error count is set before the list is replaced, and it stays set even when no
			// entries follow.
			dst_info.err_list.err_count = src_info.err_list.err_count;
			if (src_info.cj_info.attr_count > 0)
			{
				dst_info.cj_info.attr_list = new TOBJ_ATTR_INFO[src_info.cj_info.attr_count];
				for (int i = 0; i < src_info.cj_info.attr_count; i++)
				{
					dst_info.cj_info.attr_list[i] = new TOBJ_ATTR_INFO();
					ret = TOBJ_ATTR_INFO.copy(ref dst_info.cj_info.attr_list[i], src_info.cj_info.attr_list[i]);
				}
			}

			if (src_info.err_list.err_count > 0 && src_info.err_list != null)
			{
				dst_info.err_list = new TERR_INFO_LIST();
				TERR_INFO_LIST.copy(ref dst_info.err_list, src_info.err_list);
			}

			return ret;
		}
	}

	/// <summary>
	/// A named command parameter whose value is an unmanaged buffer with format code cpval_fmt and
	/// size cpval_size.
	/// </summary>
	public class TCMD_PARA : IDisposable
	{
        public string cpname;
        public int cpval_fmt;
        public int cpval_size;
        public IntPtr cpval;
        private bool disposed = false;

        public TCMD_PARA()
        {
        }

        public TCMD_PARA(string cpname)
        {
            this.cpname = cpname;
        }

        public TCMD_PARA(string cpname, int fmt, int size, IntPtr val)
        {
            this.cpname = cpname;
            set_para_val(fmt, size, val);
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
                System.GC.SuppressFinalize(this);
                disposed = true;
            }
        }

        /// <summary>
        /// The buffer is freed whenever cpval is non-zero, rather than being gated on the size as
        /// in the rule classes.
        /// </summary>
        public void clear()
        {
            cpname = null;
            if(cpval != IntPtr.Zero)
            {
                DSH_Malloc.FreeMemory(cpval);
                cpval = IntPtr.Zero;
            }
            
            cpval_fmt = 0;
            cpval_size = 0;
        }

        /// <summary>
        /// Marshals the string to a temporary ANSI buffer, stores it with format HSMS.ICODE_A and
        /// the byte length from class_str, then frees the temporary. cpval holds what
        /// PtrToFormatData returned.
        /// </summary>
        public int set_para(string name, string para)
        {
            var ptr = Marshal.StringToCoTaskMemAnsi(para);
            var len = class_str.get_str_byte_length(para);
            set_para(name, HSMS.ICODE_A, len, ptr);
            Marshal.FreeCoTaskMem(ptr);
            return 0;
        }

        public void set_para(string name, int fmt, int size, IntPtr val)
        {
            cpname = name;
            cpval_fmt = fmt;
            cpval_size = size;
            cpval = class_data_lib.PtrToFormatData(val, fmt, size, 5510);
        }

        /// <summary>
        /// Same temporary-buffer steps as set_para(string, string), but the parameter name is kept.
        /// </summary>
        public int set_para_val(string para)
        {
            var ptr = Marshal.StringToCoTaskMemAnsi(para);
            var len = class_str.get_str_byte_length(para);
            set_para_val(HSMS.ICODE_A, len, ptr);
            Marshal.FreeCoTaskMem(ptr);
            return 0;
        }

        public void set_para_val(int fmt, int size, IntPtr val)
        {
            cpval_fmt = fmt;
            cpval_size = size;
            cpval = class_data_lib.PtrToFormatData(val, fmt, size, 5510);
		}

        /// <summary>
        /// The value goes through PtrToFormatData even when the size is 0, unlike the rule copies,
        /// which skip an empty value.
        /// </summary>
        public static int copy(ref TCMD_PARA dst, TCMD_PARA src)
        {
            if (src == null)
            {
                return -1;
            }

            if (dst == null)
            {
                dst = new TCMD_PARA();
            }

            dst.cpname = src.cpname;
            dst.cpval_fmt = src.cpval_fmt;
            dst.cpval_size = src.cpval_size;
			dst.cpval = class_data_lib.PtrToFormatData(src.cpval, src.cpval_fmt, src.cpval_size, 5511);

			return 0;
		}
	}

	/// <summary>
	/// A command addressed to a control job, with an optional parameter.
	/// </summary>
	public class TCJ_CMD_INFO : IDisposable
	{
		public string ctljobid;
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
				clear();
				disposed = true;
			}
		}

		public void clear()
		{
			ctljobid = null;
			cmd = 0;
			cp_info?.clear();
			cp_info = null;
		}

		/// <summary>
		/// Drops cp_info without calling its clear, so any buffer it held is released only when its
		/// finalizer runs.
		/// </summary>
		public void set(string id, int cmd)
		{
			ctljobid = id;
			this.cmd = cmd;
			this.cp_info = null;
		}

		/// <summary>
		/// With a null cmd_para the previous cp_info stays attached.
		/// </summary>
		public void set(string id, int cmd, TCMD_PARA cmd_para)
		{
			ctljobid = id;
			this.cmd = cmd;
			if (cmd_para != null)
			{
				this.cp_info = new TCMD_PARA();
				TCMD_PARA.copy(ref this.cp_info, cmd_para);
			}
		}

		/// <summary>
		/// Reuses dst_info.cp_info when present. When src has no parameter, dst keeps its old one.
		/// </summary>
		public static int copy(ref TCJ_CMD_INFO dst_info, TCJ_CMD_INFO src_info)
		{
			if (src_info == null)
			{
				return -1;
			}

			if (dst_info == null)
			{
				dst_info = new TCJ_CMD_INFO();
			}

			dst_info.ctljobid = src_info.ctljobid;
			dst_info.cmd = src_info.cmd;
			if (src_info.cp_info != null)
			{
				if (dst_info.cp_info == null)
				{
					dst_info.cp_info = new TCMD_PARA();
				}

				TCMD_PARA.copy(ref dst_info.cp_info, src_info.cp_info);
			}

			return 0;
		}
	}
}
