/*
 * Holds one action record: the action name and its index, kept in step through class_CACT_TAB,
 * plus a carid, a port and a growing array of TCACT_ATTR entries. add_attr and copy each store new
 * TCACT_ATTR objects filled by TCACT_ATTR.copy. As a result, the stored list is not shared with
 * the caller's objects.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
	// Action alg type define
	[StructLayoutAttribute(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
	public class TCACT_INFO : IDisposable
	{
		public string action;
		public int action_index;
		public string carid;
		public int port;
		public int attr_count;
		public TCACT_ATTR[] attr_list;

		private bool disposed;

		public TCACT_INFO()
		{
		}

		public TCACT_INFO(int action_index, string carid, int port)
		{
			this.action_index = action_index;
			this.carid = carid;
			this.port = port;
			action = class_CACT_TAB.get_cact_action_name(action_index);
		}

		public TCACT_INFO(string action, string carid, int port)
		{
			this.action = action;
			// The index from get_cact_action_index is stored without being checked.
			action_index = class_CACT_TAB.get_cact_action_index(action);

			this.carid = carid;
			this.port = port;
		}

		~TCACT_INFO()
		{
			Dispose();
		}

		public void Dispose()
		{
			if(!disposed) {
				clear();
				disposed = false;
			}
		}

		public void clear()
		{
			action = "";
			action_index = 0;
			carid = "";
			port = 0;
			attr_count = 0;
			attr_list = null;
		}

		public int set_action_index(int index)
		{
			action = class_CACT_TAB.get_cact_action_name(index);
			// action is written before the check, so a rejected index leaves action empty and
			// action_index unchanged.
			if(action == "")
				return -1;
			action_index = index;
			return 0;
		}

		public int set_action(string action_name)
		{
			int index= class_CACT_TAB.get_cact_action_index(action_name);
			// On success the index itself is returned, so 0 is a valid result; only negative
			// values mean failure.
			if(index < 0)
				return -1;
			action = action_name;
			action_index = index;
			return index;
		}

		public void set_carid(string carid)
		{
			this.carid = carid;
		}

		public void set_port(int port)
		{
			this.port = port;
		}

		public int add_attr(TCACT_ATTR attr_info)
		{
			if(attr_info == null)
				return -1;
			if(attr_list == null)
				attr_list = new TCACT_ATTR[1];
			else
				Array.Resize(ref attr_list, attr_count+1);
			attr_list[attr_count] = new TCACT_ATTR();
			TCACT_ATTR.copy(ref attr_list[attr_count], attr_info);
			attr_count++;

			return 0;
		}

		public static int copy(ref TCACT_INFO dst, TCACT_INFO src)
		{
			int ret_val = 0;
			int i;

			if(src == null)
				return -1;
			if(dst == null)
				dst = new TCACT_INFO();
			dst.action = src.action;
			dst.action_index = src.action_index;
			dst.carid = src.carid;
			dst.port = src.port;
			dst.attr_count = src.attr_count;
			if(src.attr_count > 0) {
				dst.attr_list = new TCACT_ATTR[src.attr_count];

			for(i=0; i<src.attr_count; i++) {
					dst.attr_list[i] = new TCACT_ATTR();
					// ret_val holds the last TCACT_ATTR.copy result, and that is what the method
					// returns.
					ret_val = TCACT_ATTR.copy(ref dst.attr_list[i], src.attr_list[i]);
					if(ret_val < 0)
						break;
				}
			}

			return ret_val;
		}
	}
}
