/*
 * Holds one record's fields and a growable array of attribute entries, and deep-copies records so
 * the copies share no attribute objects. The id constructor fetches a stored record and copies it.
 * add_attr appends one copied attribute at a time. clear and Dispose clear the attribute entries
 * and reset the fields.
 */
using System;

namespace CYVADOR {
	using static class_File;
	
	public class TCJ_INFO : IDisposable {
		private bool disposed = false;

		public string   name;
		public string   cjid;
		public int      index;
		public int      state;

		public int objspec_flag;
		public string objspec;

		public int objtype_flag;
		public string objtype;

		public int attr_count;
		/// <summary>
		/// Only the first attr_count entries count; every loop here is bounded by attr_count, not
		/// by the array length.
		/// </summary>
		public TOBJ_ATTR_INFO[] attr_list;

		/*---------------------*/
		public TCJ_INFO() {
		}
		/*---------------------*/
		public TCJ_INFO(string cjid) {
			this.cjid = cjid;
			// When nothing is stored under cjid the object keeps only the id; otherwise every
			// field and attribute is deep-copied from the stored record.
			TCJ_INFO info = EngAPI.M_CJ.get_TCJ_INFO(cjid);
			if (info == null) return;
			this.copy(info);
		}
		/*---------------------*/
		~TCJ_INFO() {
			Dispose();
		}
		/*---------------------*/
		public void Dispose() {
			if (!disposed) {
				clear();
				GC.SuppressFinalize(this);
				disposed = true;
			}
		}
		/*---------------------*/
		public void clear() {
			// Fields are reset only when at least one attribute is held, so a record with no
			// attributes keeps its cjid and other values.
			if (attr_count > 0) {
				for (int i = 0; i < attr_count; i++) {
					if (attr_list[i] == null) continue;
					attr_list[i].clear();
				}
				attr_list = null;
				index =	0;
				state = 0;
				objspec_flag = 0;
				objspec = "";
				objtype_flag = 0;
				objtype = "";
				cjid = "";
				attr_count = 0;
			}
		}
		/*---------------------*/
		public void init_set(string cjid, string objspec, string objtype) {
			this.cjid = cjid;
			this.objspec = objspec;
			this.objtype = objtype;
		}
		/*---------------------*/
		public int add_attr(TOBJ_ATTR_INFO info) {
			int ret = 0;
			if (info == null) return -1;
			if (attr_count == 0) attr_list = new TOBJ_ATTR_INFO[0];
			// Grows by exactly one: with attr_count 2 the array becomes length 3, the copy lands
			// in slot 2 and 3 is returned.
			Array.Resize(ref attr_list, attr_count + 1);
			attr_list[attr_count] = new TOBJ_ATTR_INFO();
			ret = TOBJ_ATTR_INFO.copy(ref attr_list[attr_count], info);
			attr_count ++;
			return (attr_count);
		}
		/*---------------------*/
		public int copy(TCJ_INFO src_info) {
			int ret = 0;
			if (src_info == null) return -1;
			index	= src_info.index;
			state	= src_info.state;
			objspec_flag = src_info.objspec_flag;
			objspec = src_info.objspec;
			objtype_flag = src_info.objtype_flag;
			objtype = src_info.objtype;
			cjid = src_info.cjid;
			attr_count= src_info.attr_count;
			// With a zero-count source the old attr_list is left in place, but attr_count is 0 so
			// nothing reads it; ret is the last attribute copy's result, or 0.
			if (src_info.attr_count > 0) {
				attr_list = new TOBJ_ATTR_INFO[src_info.attr_count];
				for (int i = 0; i < src_info.attr_count; i++) {
					attr_list[i] = new TOBJ_ATTR_INFO();
					ret = TOBJ_ATTR_INFO.copy(ref attr_list[i], src_info.attr_list[i]);
				}
			}
			return ret;
		}
		/*---------------------*/
		public static int copy(ref TCJ_INFO dst_info, TCJ_INFO src_info) {
			int ret = 0;
			if (src_info == null) return -1;
			// Same as the instance copy, but it writes through dst_info, which must already exist.
			dst_info.index	= src_info.index;
			dst_info.state	= src_info.state;
			dst_info.objspec_flag = src_info.objspec_flag;
			dst_info.objspec = src_info.objspec;
			dst_info.objtype_flag = src_info.objtype_flag;
			dst_info.objtype = src_info.objtype;
			dst_info.cjid = src_info.cjid;
			dst_info.attr_count= src_info.attr_count;
			if (src_info.attr_count> 0) {
				dst_info.attr_list = new TOBJ_ATTR_INFO[src_info.attr_count];
				for (int i = 0; i < src_info.attr_count; i++) {
					dst_info.attr_list[i] = new TOBJ_ATTR_INFO();
					ret = TOBJ_ATTR_INFO.copy(ref dst_info.attr_list[i], src_info.attr_list[i]);
				}
			}
			return ret;
		}

	}
}
