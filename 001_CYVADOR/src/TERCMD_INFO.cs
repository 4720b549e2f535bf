/*
 * Builds a command made of an object spec, a command string and a growable TOBJ_PARA array.
 * Entries are added in one of three ways. Case 1 adds a finished parameter. Cases 2 and 3 add an
 * entry header and store its index in last_pos; later add_para_data_case_2 or add_para_data_case_3
 * calls then append data to that entry, so the header call must come first. copy makes a deep copy
 * of the command and its parameters.
 */
using System;
using PRILAVEL_DCP;

namespace CYVADOR
	{
	/// <summary>
	/// Summary description for TERCMD_INFO.
	/// </summary>
	public class TERCMD_INFO
	{
		public string	objspec;
		public string	rcmd;
		public int		count;
		/// <summary>
		/// The array can be one slot longer than count. Case 1 resizes before set_para, and on
		/// failure count is not advanced, so the next add resizes to the same length and overwrites
		/// that slot.
		/// </summary>
		public TOBJ_PARA[]	list;

		/// <summary>
		/// Index of the entry most recently created by set_para_case_2 or set_para_data_case_3. The
		/// add_..._case_2 and add_..._case_3 calls write into this entry.
		/// </summary>
		private int	last_pos;


		private bool disposed = false;



		public TERCMD_INFO()
		{
		}



		public TERCMD_INFO(string objspec, string rcmd)
		{
			this.objspec = objspec;
			this.rcmd	= rcmd;
		}


		~TERCMD_INFO()
		{
			if(!disposed)
				Dispose();
		}

		public void Dispose()
		{
			if(disposed == false)
			{
				this.clear();
				GC.SuppressFinalize(this);
				disposed = false;
			}
		}
		/// <summary>
		/// Clears each of the first count entries but keeps the array itself. Note that objspec
		/// becomes null while rcmd becomes an empty string.
		/// </summary>
		public void clear()
		{
			for(int i=0; i<count; i++)
			{
				list[i].clear();
			}

			objspec	= null;
			rcmd		= "";
			count	= 0;
			last_pos = 0;
		}

		/// <summary>
		/// Clearing first drops every parameter from the previous command before the new names are
		/// set.
		/// </summary>
		public void set_objspec_rcmd(string objspec, string rcmd)
		{
			this.clear();

			this.objspec	= objspec;
			this.rcmd		= rcmd;
		}

		public void set_objspec(string spec)
		{
			this.objspec = spec;
		}

		public void set_rcmd(string rcmd)
		{
			this.rcmd	= rcmd;
		}


		public int add_para(string pname, int format, int size, IntPtr pval)
        {
			return set_para_case_1(pname, format, size, pval);
        }
		public int add_para(string pname, string pval)
		{
			return set_para_case_1(pname, pval);
		}
		public int set_para_case_1(string pname, int format, int size, IntPtr pval)
		{
			Array.Resize <TOBJ_PARA> (ref list, count+1);
			list[count] = new TOBJ_PARA();

			this.list[count].set_case_1();
			int ret_val = list[count].set_para(pname, format, size, pval);
			if(ret_val == 0)
			   count++;

			return ret_val;
		}
		/// <summary>
		/// A null value is treated as empty. The size passed is pval.Length, the character count,
		/// and the temporary unmanaged copy is freed as soon as set_para returns.
		/// </summary>
		public int set_para_case_1(string pname, string pval)
		{
			int ret_val;
			IntPtr tmpmem;
			if(pval == null)
				pval = "";

			tmpmem = PRILAVEL_Malloc.StrToTasmMem(pval, 2910);
			ret_val = set_para_case_1(pname, (int)MDLN.LIB.ITEM_TYPE.ASCII, pval.Length, tmpmem);
			PRILAVEL_Malloc.FreeMemory(tmpmem);
			return ret_val;
		}

		/// <summary>
		/// Unlike case 1, count always advances here; the entry's data arrives later through
		/// add_para_data_case_2.
		/// </summary>
		public void set_para_case_2(string pname, int size)
		{
			Array.Resize <TOBJ_PARA> (ref list, count+1);
			list[count] = new TOBJ_PARA();

			this.list[count].name = pname;
			this.list[count].set_case_2(size);
			last_pos = count;

			this.count++;
		}
		/// <summary>
		/// Relies on last_pos, so it must follow set_para_case_2.
		/// </summary>
		public int add_para_data_case_2(int format, int size, IntPtr pval)
		{
			return list[last_pos].val_data.add_link_data(format, size, pval);		
		}
		public int add_para_data_case_2(string val)
		{
			return list[last_pos].val_data.add_link_data(val);		
		}

		public void set_para_data_case_3(string name, int size)
		{
			Array.Resize <TOBJ_PARA> (ref list, count+1);
			list[count] = new TOBJ_PARA();

			this.list[count].name = name;
			this.list[count].set_case_3(size);
			last_pos = count;

			this.count++;
		}
		/// <summary>
		/// The temporary parameter is built only to hand to add_link_para on the last_pos entry,
		/// and it is disposed right after that call.
		/// </summary>
		public int add_para_data_case_3(string pname, int format, int size, IntPtr pval)
		{
			int rtn_val;
			TOBJ_PARA tmp_info = new TOBJ_PARA(pname, format, size, pval);

			rtn_val = list[last_pos].val_data.add_link_para(tmp_info);

			tmp_info.Dispose();
			return rtn_val;
		}

		/// <summary>
		/// Returns -1 for a null source. Otherwise dst is created or cleared, the list is sized
		/// exactly to src.count, and each entry is copied through TOBJ_PARA.copy. last_pos is not
		/// copied, so it is zero after the copy.
		/// </summary>
		public static int copy(ref TERCMD_INFO dst, TERCMD_INFO src)
		{
			if(src == null)
				return(-1);

			if(dst == null)
				dst = new TERCMD_INFO();
			else
				dst.clear();

			dst.objspec		= src.objspec;
			dst.rcmd		= src.rcmd;
			dst.count		= src.count;

			if(src.count > 0)
			{
				dst.list = new TOBJ_PARA[src.count];

				for(int i=0; i<src.count; i++)
				{
					dst.list[i] = new TOBJ_PARA();
					TOBJ_PARA.copy(ref dst.list[i], src.list[i]);
				}
			}

			return(0);
			}
	}
}
