/*
 * Keeps a fixed-capacity table of records keyed by string id: hash_tab maps an id to a slot index,
 * cj_info_tab holds the record and cjid_list the id for that slot. Free slots form a chain through
 * index_id_list that runs from top_ptr to bottom_ptr. allocate_id takes the head slot, and delete
 * appends the freed slot at the tail. Writers take one static monitor that every instance shares,
 * and they set the static v_change flag to 1. The attribute setters and getters each work on one
 * fixed attribute index inside a record's attr_list. They find that index with search_attr_pos,
 * then append a new entry or overwrite the existing one.
 */
using System;
using System.Threading;

namespace CYVADOR {
	using static class_File;

	public class class_CJ : IDisposable {
		private bool disposed = false;

		public int max_count;
		public TCJ_INFO[] cj_info_tab;
		/// <summary>
		/// Head of the free-slot chain; it becomes -1 once the last free slot is taken.
		/// </summary>
		int top_ptr;
		/// <summary>
		/// Tail of the free-slot chain, so freed slots are reused only after every slot already in
		/// the chain.
		/// </summary>
		int bottom_ptr;
		int free_count;
		public int id_count;

		/// <summary>
		/// For a free slot, the next free slot's index, with -1 ending the chain; entries for used
		/// slots are not read.
		/// </summary>
		public int[]    index_id_list;
		/// <summary>
		/// Id stored in each slot, null when the slot is free; get_id_list walks this array.
		/// </summary>
		public string[] cjid_list;
		public class_hash_string hash_tab;

		private static object syncObject = new object();
		/// <summary>
		/// Set to 1 by every change made here and never reset in this class.
		/// </summary>
		public static int v_change;

		public static void get_mutex() {
			// Monitor is reentrant, so set and delete_all_id can call other locking methods while
			// already holding it; each call must be matched by rls_mutex on the same thread.
			Monitor.Enter(syncObject);
		}
		public static void rls_mutex() {
			Monitor.Exit(syncObject);
		}

		public class_CJ(int max_id) {
			int i;
			max_count = max_id;
			cj_info_tab = new TCJ_INFO[max_count];
			hash_tab = new class_hash_string();

			index_id_list = new int[max_count];
			cjid_list  = new string[max_count];
		
			// Links each slot to the next one. With max_id 4 the chain is 0→1→2→3→-1, top_ptr 0,
			// bottom_ptr 3; max_id must be at least 1 or the last-slot write throws.
			for (i = 0; i < max_count - 1; i++) {
				index_id_list[i] = i + 1;
			}
			index_id_list[max_count - 1] = -1;
			top_ptr  = 0;
			bottom_ptr = max_count - 1;

			id_count = 0;
			free_count = max_count;
		}
		/*--------------------*/
		~class_CJ() {
			Dispose();
		}
		/*--------------------*/
		public void Dispose() {
			if (!disposed) {
				// Removes every record first, which also returns its slot and drops its hash
				// entry, before the hash table itself is ended.
				delete_all_id();
				hash_tab.terminate_hash_tab();
				index_id_list = new int[0];
				GC.SuppressFinalize(this);
				disposed = true;
			}
		}
		/*--------------------------*/
		public int get_x(string id) {
			int x=0;
			// Returns -1 when the id is unknown; otherwise the slot index.
			if (hash_tab.get_id_x(id, ref x)) {
				return x;
			} else return -1;
		}
		/*------------------------*/
		public TCJ_INFO get_TCJ_INFO(string id) {
			// Hands back the live stored object, not a copy, and takes no lock; changes to the
			// result change the table.
			int x=0;
			if (!hash_tab.get_id_x(id, ref x)) return null;
			return cj_info_tab[x];
		}
		/*------------------------*/
		public int allocate_id(string id) {
			int x = 0;
			get_mutex();
			// The full check runs before the lookup, so when no slot is free even an id already
			// held gets -1.
			if (free_count == 0) { rls_mutex(); return -1; }
			// An id already present keeps x from the lookup and returns its existing slot without
			// allocating.
			if (!hash_tab.get_id_x(id, ref x)) {
				x = top_ptr;
				if (hash_tab.put_x_id(x, id)) {
					// Advances the head along the chain. On a fresh table with 4 slots the first
					// call takes slot 0 and top_ptr becomes 1.
					top_ptr = index_id_list[x];
					free_count --;
					id_count ++;
					cj_info_tab[x] = new TCJ_INFO();
					cj_info_tab[x].cjid = id;
					cjid_list[x] = id;
				} else {
					// If the hash insert fails no slot is consumed and -1 is returned.
					x = -1;
				}
			}
			rls_mutex();
			return x;
		}
		/*------------------------*/
		public int set(string id, TCJ_INFO src_info) {
			int ret=0;
			get_mutex();
			// The caller's object is changed: its cjid is overwritten with id, so the copied
			// record always carries the key it is stored under.
			src_info.cjid = id;
			TCJ_INFO info = get_TCJ_INFO(id);
			if (info == null) {
				// If no slot is free, allocation fails, info stays null and -1 is returned.
				allocate_id(id);
				info = get_TCJ_INFO(id);
			} else {
				// The existing record object is reused and refilled, so earlier references to it
				// see the new values.
				info.clear();
			}
			ret = (info == null) ? -1 : TCJ_INFO.copy(ref info, src_info);
			v_change = 1;
			rls_mutex();
			return ret;
		}
		/*------------------------*/
		public int get(string id, ref TCJ_INFO dst_info) {
			int ret = 0;
			get_mutex();
			TCJ_INFO info = get_TCJ_INFO(id);
			if (info == null) ret = -1;
			else {
				// dst_info must be a non-null object; the static copy writes into it without a
				// null check.
				ret = TCJ_INFO.copy(ref dst_info, info);
			}
			rls_mutex();
			return ret;
		}
		/*------------------------*/
		public void delete(string id) {
			TCJ_INFO info;
			// The lookups run before the lock is taken; all the slot and chain bookkeeping is done
			// under it.
			int x = get_x(id);
			if (x == -1) return;
			info = get_TCJ_INFO(id);
			if (info == null) return;
			get_mutex();
			info.clear();
			cj_info_tab[x] = null;
			hash_tab.hash_tab_delete(x, id);
			// When the table was full (top_ptr -1) the freed slot becomes the whole chain;
			// otherwise it is linked after the current tail. For example, slot 2 freed from a full
			// table gives top 2 and bottom 2; freeing slot 0 next sets index_id_list[2] to 0 and
			// bottom to 0.
			if (top_ptr == -1) top_ptr = x;
			else index_id_list[bottom_ptr] = x;
			index_id_list[x] = -1;
			cjid_list[x] = null;
			bottom_ptr = x;
			free_count ++;
			id_count -- ;
			v_change = 1;
			rls_mutex();
		}
		/*------------------------*/
		public int set_TMTRL_OUT_STAT(string id, TMTRL_OUT_STAT_LIST list) {
			if (list == null) return -1;
			int ret = 0;
			// Attribute index 4 in the record's attr_list; OBJECT_CONST.get_attr_name supplies its
			// name.
			int x = 4;
			get_mutex();
			TCJ_INFO info = get_TCJ_INFO(id);
			if (info == null) {
				ret = -1;
			} else {
				int i = search_attr_pos(info, x);
				if (i == -1) {
					// This temporary entry is used only to check that index x has a name; an empty
					// name returns -1 and nothing is added.
					TOBJ_ATTR_INFO attr = new TOBJ_ATTR_INFO();
					attr.attr_index = x;
					attr.attrid = OBJECT_CONST.get_attr_name(x);
					if (attr.attrid == "") ret = -1;
					else {
						// Array.Resize creates the array when attr_list is null, so a record with
						// no attributes can gain its first one here.
						Array.Resize(ref info.attr_list, info.attr_count + 1);
						info.attr_list[info.attr_count] = new TOBJ_ATTR_INFO();
						info.attr_list[info.attr_count].attr_index = x;
						info.attr_list[info.attr_count].attrid = OBJECT_CONST.get_attr_name(x);
						info.attr_list[info.attr_count].mtrl_out_state_list = new TMTRL_OUT_STAT_LIST();
						TMTRL_OUT_STAT_LIST.copy(ref info.attr_list[info.attr_count].mtrl_out_state_list, list);
						info.attr_count++;
						v_change = 1;
					}
				} else {
					// An existing entry is cleared and refilled in place, so the record keeps one
					// entry per attribute index.
					info.attr_list[i].clear();
					info.attr_list[i].attr_index = x;
					info.attr_list[i].attrid = OBJECT_CONST.get_attr_name(x);
					TMTRL_OUT_STAT_LIST.copy(ref info.attr_list[i].mtrl_out_state_list, list);
					v_change = 1;
				}

			}
			rls_mutex();
			return ret;
		}
		/*------------------------*/
		public int get_TMTRL_OUT_STAT(string id, ref TMTRL_OUT_STAT_LIST list) {
			// The caller must pass an existing list. It is cleared and then filled from the stored
			// list. The method returns -1 when the record or the attribute is missing, and the
			// list is still cleared if the record exists.
			if (list == null) return -1;
			int ret = 0;
			int x = 4;
			get_mutex();
			TCJ_INFO info = get_TCJ_INFO(id);
			if (info == null) ret = -1;
			else {
				int i = search_attr_pos(info, x);
				if (list == null) list = new TMTRL_OUT_STAT_LIST();
				else list.clear();
				if (i < 0) ret = -1;
				else TMTRL_OUT_STAT_LIST.copy(ref list, info.attr_list[i].mtrl_out_state_list);
			}
			rls_mutex();
			return ret;
		}
		/*--------------------------------*/
		public int set_state(string id, int state) {
			int ret=0;
			// Attribute index 11 holds the state value.
			int x = 11;
			get_mutex();
			TCJ_INFO info = get_TCJ_INFO(id);
			if (info == null) ret = -1;
			else {
				int i = search_attr_pos(info, x);
				if (i == -1) {
					TOBJ_ATTR_INFO attr = new TOBJ_ATTR_INFO();
					attr.attr_index = x;
					attr.attrid = OBJECT_CONST.get_attr_name(x);
					if (attr.attrid == "") ret = -1;
					else {
						Array.Resize(ref info.attr_list, info.attr_count + 1);
						info.attr_list[info.attr_count] = new TOBJ_ATTR_INFO();
						info.attr_list[info.attr_count].attr_index = x;
						info.attr_list[info.attr_count].attrid = OBJECT_CONST.get_attr_name(x);
						info.attr_list[info.attr_count].state = state;
						info.attr_count++;
						v_change = 1;
					}
				} else {
					info.attr_list[i].clear();
					info.attr_list[i].attr_index = x;
					info.attr_list[i].attrid = OBJECT_CONST.get_attr_name(x);
					info.attr_list[i].state = state;
					v_change = 1;
				}
			}
			rls_mutex();
			return ret;
		}
		/*-------------------------------------*/
		public int get_state(string id, ref int state) {
			// Reads without taking the mutex; state is left unchanged when -1 is returned.
			int x = 11;
			TCJ_INFO info = get_TCJ_INFO(id);
			if (info == null) return -1;
			int i = search_attr_pos(info, x);
			if (i < 0) return -1;
			state = info.attr_list[i].state;

			return 0;
		}
		/*---------------------------------*/
		public int set_start_method(string id, int start_method) {
			int ret=0;
			// Attribute index 10 holds the start method.
			int x = 10;
			get_mutex();
			TCJ_INFO info = get_TCJ_INFO(id);
			if (info == null) {
				ret = -1;
			} else {
				int i = search_attr_pos(info, x);
				if (i == -1) {
					TOBJ_ATTR_INFO attr = new TOBJ_ATTR_INFO();
					attr.attr_index = x;
					attr.attrid = OBJECT_CONST.get_attr_name(x);
					if (attr.attrid == "") ret = -1;
					else {
						Array.Resize(ref info.attr_list, info.attr_count + 1);
						info.attr_list[info.attr_count] = new TOBJ_ATTR_INFO();
						info.attr_list[info.attr_count].attr_index = x;
						info.attr_list[info.attr_count].attrid = OBJECT_CONST.get_attr_name(x);
						info.attr_list[info.attr_count].start_method = start_method;
						info.attr_count++;
						v_change = 1;
					}
				} else {
					info.attr_list[i].clear();
					info.attr_list[i].attr_index = x;
					info.attr_list[i].attrid = OBJECT_CONST.get_attr_name(x);
					info.attr_list[i].start_method = start_method;
					v_change = 1;
				}
			}
			rls_mutex();
			return ret;
		}
		/*-------------------------------------*/
		public int get_start_method(string id, ref int start_method) {
			// Reads without the mutex; start_method is untouched on -1.
			int x = 10;
			TCJ_INFO info = get_TCJ_INFO(id);
			if (info == null) return -1;
			int i = search_attr_pos(info, x);
			if (i < 0) return -1;
			start_method = info.attr_list[i].start_method;
			return 0;
		}
		/*---------------------------------*/
		public int set_processing_order_mgmt(string id, int processing_order_mgmt) {
			int ret = 0;
			// Attribute index 8 holds processing_order_mgmt.
			int x = 8;
			get_mutex();
			TCJ_INFO info = get_TCJ_INFO(id);
			if (info == null) ret = -1;
			else {
				int i = search_attr_pos(info, x);
				if (i == -1) {
					TOBJ_ATTR_INFO attr = new TOBJ_ATTR_INFO();
					attr.attr_index = x;
					attr.attrid = OBJECT_CONST.get_attr_name(x);
					if (attr.attrid == "") ret = -1;
					else {
						Array.Resize(ref info.attr_list, info.attr_count + 1);
						info.attr_list[info.attr_count] = new TOBJ_ATTR_INFO();
						info.attr_list[info.attr_count].attr_index = x;
						info.attr_list[info.attr_count].attrid = OBJECT_CONST.get_attr_name(x);
						info.attr_list[info.attr_count].processing_order_mgmt = processing_order_mgmt;
						info.attr_count++;
						v_change = 1;
					}
				} else {
					info.attr_list[i].clear();
					info.attr_list[i].attr_index = x;
					info.attr_list[i].attrid = OBJECT_CONST.get_attr_name(x);
					info.attr_list[i].processing_order_mgmt = processing_order_mgmt;
					v_change = 1;
				}
			}
			rls_mutex();
			return ret;
		}
		/*------------------------------------------*/
		public int get_processing_order_mgmt(string id, ref int processing_order_mgmt) {
			// Reads without the mutex; the ref value is untouched on -1.
			int x = 8;
			TCJ_INFO info = get_TCJ_INFO(id);
			if (info == null) return -1;
			int i = search_attr_pos(info, x);
			if (i < 0) return -1;
			processing_order_mgmt = info.attr_list[i].processing_order_mgmt;
			return 0;
		}
		/*------------------------*/
		public int set_data_collect_plan(string id, string data_collect_plan) {
			int ret=0;
			// Attribute index 3 holds data_collect_plan; the string is stored by reference.
			int x = 3;
			get_mutex();
			TCJ_INFO info = get_TCJ_INFO(id);
			if (info == null) ret = -1;
			else {
				int i = search_attr_pos(info, x);
				if (i == -1) {
					TOBJ_ATTR_INFO attr = new TOBJ_ATTR_INFO();
					attr.attr_index = x;
					attr.attrid = OBJECT_CONST.get_attr_name(x);
					if (attr.attrid == "") ret = -1;
					else {
						Array.Resize(ref info.attr_list, info.attr_count + 1);
						info.attr_list[info.attr_count] = new TOBJ_ATTR_INFO();
						info.attr_list[info.attr_count].attr_index = x;
						info.attr_list[info.attr_count].attrid = OBJECT_CONST.get_attr_name(x);
						info.attr_list[info.attr_count].data_collect_plan = data_collect_plan;
						info.attr_count++;
						v_change = 1;
					}
				} else {
					info.attr_list[i].clear();
					info.attr_list[i].attr_index = x;
					info.attr_list[i].attrid = OBJECT_CONST.get_attr_name(x);
					info.attr_list[i].data_collect_plan = data_collect_plan;
					v_change = 1;
				}
			}
			rls_mutex();
			return ret;
		}
		/*------------------------------------------*/
		public int get_data_collect_plant(string id, ref string data_collect_plan) {
			// Reads without the mutex; the ref string is untouched on -1.
			int x = 3;
			TCJ_INFO info = get_TCJ_INFO(id);
			if (info == null) return -1;
			int i = search_attr_pos(info, x);
			if (i < 0) return -1;
			data_collect_plan = info.attr_list[i].data_collect_plan;
			return 0;
		}
		/*------------------------*/
		public int set_TMTRL_OUT_SPEC(string id, TMTRL_OUT_SPEC_LIST list) {
			if (list == null) return -1;
			int ret = 0;
			// Attribute index 5; the stored list is always a fresh object filled by
			// TMTRL_OUT_SPEC_LIST.copy.
			int x = 5;
			get_mutex();
			TCJ_INFO info = get_TCJ_INFO(id);
			if (info == null) ret = -1;
			else {
				int i = search_attr_pos(info, x);
				if (i == -1) {
					TOBJ_ATTR_INFO attr = new TOBJ_ATTR_INFO();
					attr.attr_index = x;
					attr.attrid = OBJECT_CONST.get_attr_name(x);
					if (attr.attrid == "") ret = -1;
					else {
						Array.Resize(ref info.attr_list, info.attr_count + 1);
						info.attr_list[info.attr_count] = new TOBJ_ATTR_INFO();
						info.attr_list[info.attr_count].attr_index = x;
						info.attr_list[info.attr_count].attrid = OBJECT_CONST.get_attr_name(x);
						info.attr_list[info.attr_count].mtrl_out_spec_list = new TMTRL_OUT_SPEC_LIST();
						TMTRL_OUT_SPEC_LIST.copy(ref info.attr_list[info.attr_count].mtrl_out_spec_list, list);
						info.attr_count++;
						v_change = 1;
					}
				} else {
					info.attr_list[i].clear();
					info.attr_list[i].attr_index = x;
					info.attr_list[i].attrid = OBJECT_CONST.get_attr_name(x);
					info.attr_list[i].mtrl_out_spec_list = new TMTRL_OUT_SPEC_LIST();
					TMTRL_OUT_SPEC_LIST.copy(ref info.attr_list[i].mtrl_out_spec_list, list);
					v_change = 1;
				}
			}
			rls_mutex();
			return ret;
		}
		/*------------------------*/
		public int get_TMTRL_OUT_SPEC(string id, ref TMTRL_OUT_SPEC_LIST list) {
			if (list == null) return -1;
			int ret = 0;
			int x = 5;
			get_mutex();
			TCJ_INFO info = get_TCJ_INFO(id);
			if (info == null) ret = -1;
			else {
				int i = search_attr_pos(info, x);
				if (list == null) list = new TMTRL_OUT_SPEC_LIST();
				else list.clear();
				if (i < 0) ret = -1;
				else TMTRL_OUT_SPEC_LIST.copy(ref list, info.attr_list[i].mtrl_out_spec_list);
			}
			rls_mutex();
			return ret;
		}
		/*------------------------*/
		public int set_TPAUSE_EVENT(string id, TPAUSE_EVENT list) {
			if (list == null) return -1;
			int ret = 0;
			// Attribute index 6; a fresh TPAUSE_EVENT is made and filled from the caller's object
			// in both branches.
			int x = 6;
			get_mutex();
			TCJ_INFO info = get_TCJ_INFO(id);
			if (info == null) ret = -1;
			else {
				int i = search_attr_pos(info, x);
				if (i == -1) {
					TOBJ_ATTR_INFO attr = new TOBJ_ATTR_INFO();
					attr.attr_index = x;
					attr.attrid = OBJECT_CONST.get_attr_name(x);
					if (attr.attrid == "") ret = -1;
					else {
						Array.Resize(ref info.attr_list, info.attr_count + 1);
						info.attr_list[info.attr_count] = new TOBJ_ATTR_INFO();
						info.attr_list[info.attr_count].attr_index = x;
						info.attr_list[info.attr_count].attrid = OBJECT_CONST.get_attr_name(x);
						info.attr_list[info.attr_count].pause_event_list = new TPAUSE_EVENT();
						TPAUSE_EVENT.copy(ref info.attr_list[info.attr_count].pause_event_list, list);
						info.attr_count++;
						v_change = 1;
					}
				} else {
					info.attr_list[i].clear();
					info.attr_list[i].attr_index = x;
					info.attr_list[i].attrid = OBJECT_CONST.get_attr_name(x);
					info.attr_list[i].pause_event_list = new TPAUSE_EVENT();
					TPAUSE_EVENT.copy(ref info.attr_list[i].pause_event_list, list);
					v_change = 1;
				}
			}
			rls_mutex();
			return ret;
		}
		/*------------------------*/
		public int get_TPAUSE_EVENT(string id, ref TPAUSE_EVENT list) {
			if (list == null) return -1;
			int ret = 0;
			int x = 6;
			get_mutex();
			TCJ_INFO info = get_TCJ_INFO(id);
			if (info == null) ret = -1;
			else {
				int i = search_attr_pos(info, x);
				if (list == null) list = new TPAUSE_EVENT();
				else list.clear();
				if (i < 0) ret = -1;
				else TPAUSE_EVENT.copy(ref list, info.attr_list[i].pause_event_list);
			}
			rls_mutex();
			return ret;
		}
		/*------------------------*/
		public int set_TCTRL_SPEC_LIST(string id, TCTRL_SPEC_LIST list) {
			if (list == null) return -1;
			int ret = 0;
			// Attribute index 7; a fresh TCTRL_SPEC_LIST is made and filled in both branches.
			int x = 7;
			get_mutex();
			TCJ_INFO info = get_TCJ_INFO(id);
			if (info == null) ret =-1;
			else {
				int i = search_attr_pos(info, x);
				if (i == -1) {
					TOBJ_ATTR_INFO attr = new TOBJ_ATTR_INFO();
					attr.attr_index = x;
					attr.attrid = OBJECT_CONST.get_attr_name(x);
					if (attr.attrid == "") ret = -1;
					else {
						Array.Resize(ref info.attr_list, info.attr_count + 1);
						info.attr_list[info.attr_count] = new TOBJ_ATTR_INFO();
						info.attr_list[info.attr_count].attr_index = x;
						info.attr_list[info.attr_count].attrid = OBJECT_CONST.get_attr_name(x);
						info.attr_list[info.attr_count].ctrl_spec_list = new TCTRL_SPEC_LIST();
						TCTRL_SPEC_LIST.copy(ref info.attr_list[info.attr_count].ctrl_spec_list, list);
						info.attr_count++;
						v_change = 1;
					}
				} else {
					info.attr_list[i].clear();
					info.attr_list[i].attr_index = x;
					info.attr_list[i].attrid = OBJECT_CONST.get_attr_name(x);
					info.attr_list[i].ctrl_spec_list = new TCTRL_SPEC_LIST();
					TCTRL_SPEC_LIST.copy(ref info.attr_list[i].ctrl_spec_list, list);
					v_change = 1;
				}
			}
			rls_mutex();
			return ret;
		}
		/*------------------------*/
		public int get_TCTRL_SPEC_LIST(string id, ref TCTRL_SPEC_LIST list) {
			if (list == null) return -1;
			int ret = 0;
			int x = 7;
			get_mutex();
			TCJ_INFO info = get_TCJ_INFO(id);
			if (info == null) ret = -1;
			else {
				int i = search_attr_pos(info, x);
				if (list == null) list = new TCTRL_SPEC_LIST();
				else list.clear();
				if (i < 0) ret = -1;
				else TCTRL_SPEC_LIST.copy(ref list, info.attr_list[i].ctrl_spec_list);
			}
			rls_mutex();
			return ret;
		}
		/*---------------------------------------*/
		public int set_TPRJ_STATE_LIST(string id, TPRJ_STATE_LIST list) {
			if (list == null) return -1;
			int ret = 0;
			// Attribute index 9; a fresh TPRJ_STATE_LIST is made and filled in both branches.
			int x = 9;
			get_mutex();
			TCJ_INFO info = get_TCJ_INFO(id);
			if (info == null) ret = -1;
			else {
				int i = search_attr_pos(info, x);
				if (i == -1) {
					TOBJ_ATTR_INFO attr = new TOBJ_ATTR_INFO();
					attr.attr_index = x;
					attr.attrid = OBJECT_CONST.get_attr_name(x);
					if (attr.attrid == "") ret = -1;
					else {
						Array.Resize(ref info.attr_list, info.attr_count + 1);
						info.attr_list[info.attr_count] = new TOBJ_ATTR_INFO();
						info.attr_list[info.attr_count].attr_index = x;
						info.attr_list[info.attr_count].attrid = OBJECT_CONST.get_attr_name(x);
						info.attr_list[info.attr_count].prj_state_list = new TPRJ_STATE_LIST();
						TPRJ_STATE_LIST.copy(ref info.attr_list[info.attr_count].prj_state_list, list);
						info.attr_count++;
						v_change = 1;
					}
				} else {
					info.attr_list[i].clear();
					info.attr_list[i].attr_index = x;
					info.attr_list[i].attrid = OBJECT_CONST.get_attr_name(x);
					info.attr_list[i].prj_state_list = new TPRJ_STATE_LIST();
					TPRJ_STATE_LIST.copy(ref info.attr_list[i].prj_state_list, list);
					v_change = 1;
				}
			}
			rls_mutex();
			return ret;
		}
		/*---------------------*/
		public int get_TPRJ_STATE_LIST(string id, ref TPRJ_STATE_LIST list) {
			if (list == null) return -1;
			int ret = 0;
			int x = 9;
			get_mutex();
			TCJ_INFO info = get_TCJ_INFO(id);
			if (info == null) ret= -1;
			else {
				int i = search_attr_pos(info, x);
				if (list == null) list = new TPRJ_STATE_LIST();
				else list.clear();
				if (i < 0) ret = -1;
				else TPRJ_STATE_LIST.copy(ref list, info.attr_list[i].prj_state_list);
			}
			rls_mutex();
			return ret;
		}
		/*---------------------*/
		private int search_attr_pos(TCJ_INFO info, int index) {
			if (info.attr_count == 0) return -1;
			// Linear scan of the first attr_count entries; it returns the first match, and callers
			// keep at most one entry per index.
			for (int i = 0; i < info.attr_count; i++) {
				if (info.attr_list[i].attr_index == index) return i;
			}
			return -1;
		}
		/*---------------------------*/
		public int get_id_list(string[] id_list, int max_id) {
			// Returns 0 when the table is empty and -1 when id_array space (max_id) is smaller
			// than id_count; both checks run before the lock.
			if (id_count == 0) return 0;
			if (id_count > max_id) return -1;

			int j = 0;
			get_mutex();
			// Copies ids in slot order, skipping free slots. With ids in slots 1 and 3 and max_id
			// 5, id_list gets those two ids in slots 0 and 1, and the method returns 2.
			for (int i = 0; i < max_count; i++) {
				if (cjid_list[i] == null) continue;
				id_list[j++] = cjid_list[i];
				if (j == max_id) break;
			}
			rls_mutex();
			return j;
		}
		/*-------------------------*/
		public int get_id_count() {
			return id_count;
		}
		/*-------------------------*/
		public void delete_all_id() {
			get_mutex();
			// The lock is held across the loop, and each delete call re-enters it; delete frees
			// the slot and hash entry for each stored record.
			for (int i = 0; i < max_count; i++) {
				if (cj_info_tab[i] == null) continue;
				delete(cj_info_tab[i].cjid);
			}
			// The table is replaced and the count zeroed after the loop, whatever the individual
			// deletes did.
			cj_info_tab = new TCJ_INFO[max_count];
			id_count = 0;
			v_change = 1;
			rls_mutex();
		}
	}
}
