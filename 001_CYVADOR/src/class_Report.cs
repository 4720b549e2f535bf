/*
 * Keeps a fixed-size table of report entries (TRP_INFO) keyed by a 32-bit report id. A slot index
 * for each id is found through a static hash table (class_hash_bin). Free slots are linked through
 * index_id_list, so allocation and deletion take or return one slot without scanning. Most methods
 * that change the free list or the table hold a single static Monitor lock; lookups and some
 * setters do not take it. get_TRP_CONTENT and resolve_v_link join each report's variable ids with
 * data read from class_V, following linked variables recursively, to build a TRP_CONTENT result.
 */
using System;
using System.Threading;

namespace CYVADOR {
	public class class_Report {
		public int max_count;
		public TRP_INFO[] rp_info_tab;
		/// <summary>
		/// Free-slot queue: top_ptr is the next slot handed out, bottom_ptr the last free slot, and
		/// index_id_list[slot] gives the next free slot, or -1 at the end.
		/// </summary>
		private int top_ptr;
		private int bottom_ptr;
		private int free_count;
		public int id_count;
		public int[] index_id_list;
		public UInt32[] rpid_list;
		/// <summary>
		/// Static flag set to 1 by update_v_link after report-to-variable links change; this class
		/// never resets it.
		/// </summary>
		public static int v_change = 0;
		private static object syncObject = new object();
		bool disposed = false;
		/// <summary>
		/// Static, so every class_Report instance shares one hash table and one lock, and each init
		/// call replaces the table with an empty one.
		/// </summary>
		public static class_hash_bin hash_tab;

		public static void get_mutex() {
			Monitor.Enter(syncObject);
		}
		public static void rls_mutex() {
			Monitor.Exit(syncObject);
		}
		public class_Report(int max_id) {
			init(max_id);
		}
		~class_Report() {
			Dispose();
		}
		public void Dispose() {
			if(!disposed) {
				delete_all_id();
				disposed = true;
				GC.SuppressFinalize(this);
			}
		}
		public void init(int max_id) {
			this.max_count = max_id;
			rpid_list = new UInt32[max_id];
			rp_info_tab = new TRP_INFO[max_id];
			index_id_list = new int[max_count];
			// Chains every slot to the next. With max_id 4 the list is [1,2,3,-1], top_ptr 0,
			// bottom_ptr 3, so slots are handed out as 0, 1, 2, 3.
			for(int ix = 0; ix < max_count - 1; ix++) {
				index_id_list[ix] = ix + 1;
			}
			index_id_list[max_count - 1] = -1;
			top_ptr = 0;
			bottom_ptr = max_count - 1;
			id_count = 0;
			free_count = max_count;
			class_Report.hash_tab = new class_hash_bin();
		}
		public int get_x(UInt32 id) {
			int x=0;
			if(class_Report.hash_tab.get_id_x(id, ref x)) { 
				return x;
			}
			return -1;
		}
		/// <summary>
		/// Returns the stored object itself, not a copy, so changes the caller makes to it change
		/// the table.
		/// </summary>
		public TRP_INFO get_TRP_INFO(UInt32 id) {
			int x=0;
			if(!class_Report.hash_tab.get_id_x(id, ref x)) { 
				return null;
			}
			return rp_info_tab[x];
		}
		public int allocate_id(UInt32 id) {
			// free_count is checked before the lock is taken; the slot is used only if
			// hash_tab.put_x_id accepts the pair, otherwise -1 is returned and the free list is
			// left as it was.
			if(free_count == 0) {
				return -1;
			}
			get_mutex();
			int x = top_ptr;
			if(class_Report.hash_tab.put_x_id(x, id)) {
				top_ptr = index_id_list[x];
				free_count--;
				id_count++;
				rp_info_tab[x] = new TRP_INFO(id);
				rpid_list[x] = id;
			} else {
				x = -1;
			}
			rls_mutex();
			return x;
		}
		public int alloc_and_set(UInt32 id, TRP_INFO src_info) {
			if(free_count == 0) {
				return -1;
			}
			get_mutex();
			int x = top_ptr;
			if(class_Report.hash_tab.put_x_id(x, id)) {
				top_ptr = index_id_list[x];
				free_count--;
				id_count++;
				rp_info_tab[x] = new TRP_INFO(id);
				rpid_list[x] = id;
                // Registers the name in hash_tab so get_id_by_name can find this slot; within this
                // class only alloc_and_set does this.
                class_Report.hash_tab.put_x_name(x, src_info.name);
			    rp_info_tab[x].rpid = src_info.rpid;
				rp_info_tab[x].name = src_info.name;
				rp_info_tab[x].v_count = src_info.v_count;
				rp_info_tab[x].vid_list = new UInt32[src_info.v_count];
				rp_info_tab[x].vname_list = new string[src_info.v_count];
				for(int ix = 0; ix < src_info.v_count; ix++) {
					if(src_info.vid_list != null) {
						rp_info_tab[x].vid_list[ix] = src_info.vid_list[ix];
					}
					rp_info_tab[x].vname_list[ix] = src_info.vname_list[ix];
				}
			} else {
				x = -1;
			}
			rls_mutex();
			return x;
		}
		/// <summary>
		/// A missing entry is allocated under id. No lock is taken. With v_count 0 the old lists
		/// are kept.
		/// </summary>
		public int set(UInt32 id, TRP_INFO src_info) {
			int x;
			TRP_INFO dst_info = get_TRP_INFO(id);
			if(dst_info == null) {
				x = allocate_id(id);
				if(x < 0) {
					return -1;
				}
				dst_info = get_TRP_INFO(id);
			}
			dst_info.name = src_info.name;
			dst_info.flag = src_info.flag;
			dst_info.v_count = src_info.v_count;
			if(dst_info.v_count > 0) {
				dst_info.vid_list = new UInt32[dst_info.v_count];
				dst_info.vname_list = new string[dst_info.v_count];
				for(int ix = 0; ix < dst_info.v_count; ix++) {
					if(src_info.vid_list != null) {
						dst_info.vid_list[ix] = src_info.vid_list[ix];
					}
					dst_info.vname_list[ix] = src_info.vname_list[ix];
				}
			}
			return 0;
		}
		/// <summary>
		/// Copies the entry into dst_info under the lock with TRP_INFO.copy, so the caller gets its
		/// own data rather than the table's object.
		/// </summary>
		public int get(UInt32 id, ref TRP_INFO dst_info) {
			get_mutex();
			TRP_INFO src_info = get_TRP_INFO(id);
			if(src_info == null) {
				rls_mutex();
				return -1;
			}
			TRP_INFO.copy(ref dst_info, src_info);
			rls_mutex();
			return 0;
		}

		public int get_id_by_name(string rp_name, ref UInt32 id) {
			int x = 0;
			if(class_Report.hash_tab.get_name_x(rp_name, ref x)) {
				id = rp_info_tab[x].rpid;
				return 0;
			}
			return -1;
		}

		public int get_id_count() {
			return id_count;
		}
		/// <summary>
		/// The filled slots are listed in slot order; slots freed by delete are skipped.
		/// </summary>
		public int get_id_list(UInt32[] list_buff, int max_buff) {
			int ix = 0;
			for(int sx = 0; sx < max_count; sx++) {
				if(ix >= max_buff) {
					break;
				}
				if(rp_info_tab[sx] == null) continue;
				list_buff[ix] = rp_info_tab[sx].rpid;
				ix++;
			}
			return ix;
		}
		public int get_id_name_list(UInt32[] list_buff, string[] name_buff, int max_buff) {
			int ix = 0;
			for(int sx = 0; sx < max_count; sx++) {
				if(ix >= max_buff) {
					break;
				}
				if(rp_info_tab[sx] == null) continue;
				list_buff[ix] = rp_info_tab[sx].rpid;
				name_buff[ix] = rp_info_tab[sx].name;
				ix++;
			}
			return ix;
		}
		public int set_name(UInt32 id, string name) {
			TRP_INFO rp_info = get_TRP_INFO(id);
			if(rp_info == null) {
				return -1;
			}
			rp_info.name = name;
			return 0;
		}
		public string get_name(UInt32 id) {
			TRP_INFO rp_info = get_TRP_INFO(id);
			if(rp_info == null) {
				return "";
			}
			return rp_info.name;
		}
		/// <summary>
		/// An unknown id and a report with no variables both return 0; with count 0 the caller's
		/// vid_list is left unchanged.
		/// </summary>
		public int get_v_list(UInt32 id, ref UInt32[] vid_list) {
			TRP_INFO rp_info = get_TRP_INFO(id);
			if(rp_info == null) {
				return 0;
			}
			int count = rp_info.v_count;
			if(count > 0) {
				vid_list = new UInt32[count];
				for(int ix = 0; ix < count; ix++) {
					vid_list[ix] = rp_info.vid_list[ix];
				}
			}
			return count;
		}
		public int get_v_name_list(UInt32 id, ref UInt32[] vid_list, ref string[] name_list) {
			TRP_INFO rp_info = get_TRP_INFO(id);
			if(rp_info == null) {
				return 0;
			}
			int count = rp_info.v_count;
			if(count > 0) {
				vid_list = new UInt32[count];
				name_list = new string[count];
				for(int ix = 0; ix < count; ix++) {
					vid_list[ix] = rp_info.vid_list[ix];
					name_list[ix] = rp_info.vname_list[ix];
				}
			}
			return count;
		}

		/// <summary>
		/// Each filled slot is removed through delete, which also returns it to the free list, so
		/// the table can be reused afterwards.
		/// </summary>
		public void delete_all_id() {
			for(int ix = 0; ix < max_count; ix++) {
				if(rp_info_tab[ix] == null) continue;
				delete(rpid_list[ix]);
				class_Report.hash_tab.hash_tab_delete(ix, rpid_list[ix]);
				rp_info_tab[ix] = null;
			}
			id_count = 0;
		}
		public void delete(UInt32 id) {
			int x=0;
			if(!class_Report.hash_tab.get_id_x(id, ref x)) { 
				return;
			}
			get_mutex();
			TRP_INFO info = get_TRP_INFO(id);
			if(info != null) {
				info.clear();
				rp_info_tab[x] = null;
				class_Report.hash_tab.hash_tab_delete(x, id);
				// The freed slot is appended at the tail. Example with max 3 and all slots used
				// (top_ptr -1, free_count 0): deleting slot 1 sets index_id_list[bottom_ptr] to 1
				// and index_id_list[1] to -1. Because the list was empty, top_ptr becomes 1, and
				// the next allocate_id returns 1.
				index_id_list[bottom_ptr] = x;
				index_id_list[x] = -1;
				if(free_count == 0) {
					top_ptr = x;
				}
				bottom_ptr = x;
				free_count++;
				id_count--;
			}
			rls_mutex();
		}
		/// <summary>
		/// Builds one TV_CONTENT per variable id in the report, with format, size and value taken
		/// from class_V. Variables of format VAR_VARIABLE also get their linked variables resolved.
		/// The first negative result stops the walk, clears rc_info and is returned.
		/// </summary>
		public int get_TRP_CONTENT(UInt32 rpid, ref TRP_CONTENT rc_info)
		{
			int ts = 0;
			TRP_INFO rp_info = get_TRP_INFO(rpid);
			if(rp_info == null) {
				return -1;
			}
			if(rc_info == null) {
				return -1;
			}
			rc_info.rpid = rp_info.rpid;
			int vn;
			rc_info.v_count = vn = rp_info.v_count;
			if(vn > 0) {
				rc_info.v_list = new TV_CONTENT[vn];
				for(int ix = 0; ix < vn; ix++) {
					rc_info.v_list[ix] = new TV_CONTENT();
					UInt32 vid;
					rc_info.v_list[ix].vid = vid = rp_info.vid_list[ix];
					TV_INFO v_info = new TV_INFO();
					ts = class_V.get(vid, ref v_info);
					if(ts < 0) {
						break;
					}
					int form;
					rc_info.v_list[ix].format = form = v_info.format;
					int size;
					rc_info.v_list[ix].size = size = v_info.asize;
					rc_info.v_list[ix].value = class_data_lib.PtrToFormatData(v_info.value, form, size, HW_EXCEPTION.R_REPORT_GET1);
					// Only VAR_VARIABLE entries carry links; any other format is complete once its
					// value is copied.
					if(form != VAR_FMT_DEF.VAR_VARIABLE) {
						v_info.Dispose();
						continue;
					}
					int cn;
					rc_info.v_list[ix].count = cn = v_info.link_v_count;
					if(cn > 0) {
						rc_info.v_list[ix].link_list = new TV_CONTENT[cn];
						for(int nx = 0; nx < cn; nx++) {
							rc_info.v_list[ix].link_list[nx] = new TV_CONTENT();
							ts = resolve_v_link(v_info.link_vid_list[nx], ref rc_info.v_list[ix].link_list[nx]);
							if(ts < 0) {
								break;
							}
						}
					}
					v_info.Dispose();
					if(ts < 0) {
						break;
					}
				}
			}
			if(ts < 0) {
				rc_info.clear();
			}
			return ts;
		}

		/// <summary>
		/// Fills vc_info for one variable and recurses into its linked ids, so the depth of the
		/// result follows the depth of the links held in class_V.
		/// </summary>
		public int resolve_v_link(UInt32 vid, ref TV_CONTENT vc_info) {
			int ts = 0;
			var vi = new TV_INFO();
			ts = class_V.get(vid, ref vi);
			if(ts < 0) {
				return ts;
			}
			vc_info.vid = vid;
			vc_info.format = vi.format;
			vc_info.size = vi.asize;
			vc_info.value = class_data_lib.PtrToFormatData(vi.value, vi.format, vi.asize, HW_EXCEPTION.R_REPORT_RESOLVE1);
			if(vi.format != VAR_FMT_DEF.VAR_VARIABLE) {
				return ts;
			}
			int vn = vc_info.count = vi.link_v_count;
			if(vn > 0) {
				vc_info.link_list = new TV_CONTENT[vn];
				for(int ix = 0; ix < vn; ix++) {
					vc_info.link_list[ix] = new TV_CONTENT();
					ts = resolve_v_link(vi.link_vid_list[ix], ref vc_info.link_list[ix]);
					if(ts < 0) {
						break;
					}
				}
			}
			vi.Dispose();
			return ts;
		}

		/// <summary>
		/// An empty rp_list empties the variable lists of every report. Otherwise each
		/// listed report gets new ids and names looked up from class_V; an unknown rpid is allocated
		/// first and named RP_<rpid> (as the equipment's S2F33 does). A full table returns -1, with earlier reports in
		/// the list already updated.
		/// </summary>
		public int update_v_link(TRP_LIST rp_list)
		{
			get_mutex();
			if(rp_list.count == 0) {
				for(int ix = 0; ix < max_count; ix++) {
					if(rp_info_tab[ix] == null) continue;
					rp_info_tab[ix].v_count = 0;
					rp_info_tab[ix].vid_list = new UInt32[0];
				}
			} else {
				for(int ix = 0; ix < rp_list.count; ix++) {
					TRP_INFO rp_info = get_TRP_INFO(rp_list.rp_list[ix].rpid);
					// allocate_id takes the same Monitor this method already holds; Monitor locks
					// are re-entrant on one thread, so this does not block.
					if(rp_info == null && allocate_id(rp_list.rp_list[ix].rpid) >= 0) {
						rp_info = get_TRP_INFO(rp_list.rp_list[ix].rpid);
						rp_info.name = "RP_" + rp_info.rpid.ToString();
					}
					if(rp_info == null) {
						rls_mutex();
						return -1;
					}
					rp_info.v_count = rp_list.rp_list[ix].count;
					rp_info.vid_list = new UInt32[rp_list.rp_list[ix].count];
					rp_info.vname_list = new string[rp_list.rp_list[ix].count];
					for(int jx = 0; jx < rp_list.rp_list[ix].count; jx++) {
						rp_info.vid_list[jx] = rp_list.rp_list[ix].vid_list[jx];
						TV_INFO vi = class_V.get_TV_INFO(rp_info.vid_list[jx]);
						rp_info.vname_list[jx] = vi.name;
					}
				}
			}
			v_change = 1;
			rls_mutex();
			return 0;
		}
	}
}
