/*
 * Holds recipe data (recipe attributes, the sections of an S15F18 reply, and recipe sections that
 * group attributes) and converts recipes to and from HSMS messages. TRCP_ATTR owns an unmanaged
 * value buffer that clear and Dispose free. Each container frees its children through their clear
 * methods. The add_* and copy methods deep-copy their inputs, so the caller keeps ownership of
 * what it passes in. class_RCP_lib writes a TRCP_INFO into a DSHMSG in a fixed item order, reads
 * one back using a scratch native buffer, and restores a recipe into EngAPI.M_RCP.
 */
using System;

namespace CYVADOR {
	/// <summary>
	/// One recipe attribute. attrdata is an unmanaged buffer that clear() releases through
	/// PRILAVEL_Malloc.FreeMemory, so each instance must hold its own pointer.
	/// </summary>
	public class TRCP_ATTR : IDisposable {
		public string attrid;
		public int format;
		public int asize;
		public IntPtr attrdata;

		bool disposed = false;

		public TRCP_ATTR() {}

		public TRCP_ATTR(string attrid) {
			this.attrid = attrid;
		}
		public TRCP_ATTR(string attrid, int fmt, int size, IntPtr adata) {
			set(attrid, fmt, size, adata);
		}
		~TRCP_ATTR() {
			Dispose();
		}
		public void Dispose() {
			if(!disposed) {
				clear();
				disposed = true;
				GC.SuppressFinalize(this);
			}
		}
		public void clear()
        {
            attrid = "";
            format = asize = 0;
            if (attrdata != IntPtr.Zero)
            {
                PRILAVEL_Malloc.FreeMemory(attrdata);
            }
            attrdata = IntPtr.Zero;
        }
		public void set(string attrid, int fmt, int size, IntPtr attrdata) {
			this.attrid = attrid;
			this.format = fmt;
			this.asize = size;
			// A size of 0 leaves attrdata as it was. Otherwise attrdata is replaced by the result
			// of PtrToFormatData on the given pointer.
			if(size > 0) {
				this.attrdata = class_data_lib.PtrToFormatData(attrdata, fmt, size, (int)HW_EXCEPTION.R_RCP_SET1);
			}
		}
		public void set(string attrid, string attrstr)
		{
			IntPtr buff = PRILAVEL_Malloc.StrToTasmMem(attrstr, (int)HW_EXCEPTION.R_RCP_SET2);
			set(attrid, (int)VAR_FMT_DEF.VAR_CHARBUFF_STR, class_str.get_str_byte_length(buff), buff);
			// buff is freed right after set, so the attribute keeps only what PtrToFormatData
			// produced from it.
			PRILAVEL_Malloc.FreeMemory(buff);
        }
		public static int copy(ref TRCP_ATTR dst, TRCP_ATTR src) {
			if(src == null) {
				return -1;
			}
			if(dst == null) {
				dst = new TRCP_ATTR();
			}
			dst.attrid = src.attrid;
			dst.format = src.format;
			dst.asize = src.asize;
			// When src.asize is 0, dst.attrdata keeps its earlier value.
			if(src.asize > 0) {
				dst.attrdata = class_data_lib.PtrToFormatData(src.attrdata, src.format, src.asize, (int)HW_EXCEPTION.R_RCP_COPY1);
			}
			return 0;
		}
	}

	public class TRCP_S15F18_INFO : IDisposable {
		public int q_count;
		public int r_count;
		public string rcpsecm;
		public TRCP_SECNM g_secnm;
		public string rcpbody;
		public int m_count;
		public TRCP_SECNM[] m_secnm;
		public int rmack;
		public int err_count;
		public TERR_INFO[] err_list;

		bool disposed = false;
		public TRCP_S15F18_INFO() {}

		public TRCP_S15F18_INFO(string rcpbody, int rmack) {
			this.rcpbody = rcpbody;
			this.rmack = rmack;
		}
		~TRCP_S15F18_INFO() {
			Dispose();
		}
		public void Dispose() {
			if(!disposed) {
				clear();
				disposed = true;
				GC.SuppressFinalize(this);
			}
		}
		public void clear() {
			// g_secnm is cleared only when r_count is positive; the reference is dropped either
			// way.
			if(r_count > 0 && g_secnm != null) {
				g_secnm.clear();
			}
			r_count = 0;
			g_secnm = null;
			rcpbody = "";
			for(int ix = 0; ix < m_count; ix++) {
				if(m_secnm[ix] != null) {
					m_secnm[ix].clear();
				}
			}
			m_secnm = null;
			m_count = 0;
			for(int ix = 0; ix < err_count; ix++) {
				if(err_list[ix] != null) {
					err_list[ix].clear();
				}
			}
			err_list = null;
			err_count = 0;
		}
		
		public void set_rcpbody(string rcpbody) {
			this.rcpbody = rcpbody;
		}
		public void set_rmack(int ack) {
			this.rmack = ack;
		}
		/// <summary>
		/// Each call replaces g_secnm with a new copy of sinfo and adds one to r_count, so r_count
		/// counts calls while only the latest section is kept.
		/// </summary>
		public void add_g_sect_info(TRCP_SECNM sinfo) {
			this.g_secnm = new TRCP_SECNM();
			TRCP_SECNM.copy(ref g_secnm, sinfo);
			this.r_count++;
		}
		/// <summary>
		/// The array grows by one element on each call (Array.Resize copies it), and the new
		/// element is a deep copy of sinfo.
		/// </summary>
		public void add_m_sect_info(TRCP_SECNM sinfo) {
			if (m_count == 0) {
				m_secnm = new TRCP_SECNM[1];
			} else {
				Array.Resize(ref m_secnm, m_count + 1);
			}
			m_secnm[m_count] = new TRCP_SECNM();
			TRCP_SECNM.copy(ref m_secnm[m_count], sinfo);
			m_count++;
		}
		public void add_err_info(int errcode, string errtext) {
			if(err_count == 0) {
				err_list = new TERR_INFO[1];
			} else {
				Array.Resize(ref err_list, err_count + 1);
			}
			err_list[err_count] = new TERR_INFO();
			err_list[err_count].errcode = errcode;
			err_list[err_count].errtext = errtext;
			err_count++;
		}
		public static int copy(ref TRCP_S15F18_INFO dst, TRCP_S15F18_INFO src) {
			if(src == null) {
				return -1;
			}
			if(dst == null) {
				dst = new TRCP_S15F18_INFO();
			}
			dst.q_count = src.q_count;
			dst.r_count = src.r_count;
			if(src.r_count > 0) {
				dst.g_secnm = new TRCP_SECNM();
				TRCP_SECNM.copy(ref dst.g_secnm, src.g_secnm);
			}
			dst.rcpbody = src.rcpbody;
			dst.m_count = src.m_count;
			if(src.m_count > 0) {
				dst.m_secnm = new TRCP_SECNM[src.m_count];
				for(int ix = 0; ix < src.m_count; ix++) {
					dst.m_secnm[ix] = new TRCP_SECNM();
					TRCP_SECNM.copy(ref dst.m_secnm[ix], src.m_secnm[ix]);
				}
			}
			dst.rmack = src.rmack;
			dst.err_count = src.err_count;
			if(src.err_count > 0) {
				dst.err_list = new TERR_INFO[src.err_count];
				for(int ix = 0; ix < src.err_count; ix++) {
					dst.err_list[ix] = new TERR_INFO();
					TERR_INFO.copy(ref dst.err_list[ix], src.err_list[ix]);
				}
			}
			return 0;
		}
	}

	public class TRCP_SECNM : IDisposable {
		public string rcpsecnm;
		public int attr_count;
		public TRCP_ATTR[] attr_list;

		bool disposed = false;
		public TRCP_SECNM() {}

		public TRCP_SECNM(string rcpsecnm) {
			this.rcpsecnm = rcpsecnm;
		}
		~TRCP_SECNM() {
			Dispose();
		}
		public void Dispose() {
			if(!disposed) {
				clear();
				disposed = true;
				GC.SuppressFinalize(this);
			}
		}
		public void clear()	{
			rcpsecnm = "";
			for(int ix = 0; ix < attr_count; ix++) {
				if(attr_list[ix] != null) {
					attr_list[ix].clear();
				}
			}
			attr_list = null;
			attr_count = 0;
		}
		public void set_rcpsecnm(string rcpsecnm) {
			this.rcpsecnm = rcpsecnm;
		}
		public void add_attr(string attrid, int format, int size, IntPtr data) {
			if (attr_count == 0) {
				attr_list = new TRCP_ATTR[1];
			} else {
				Array.Resize(ref attr_list, attr_count + 1);
			}
			attr_list[attr_count] = new TRCP_ATTR();
			attr_list[attr_count].set(attrid, format, size, data);
			attr_count++;
		}
		public static int copy(ref TRCP_SECNM dst, TRCP_SECNM src) {
			if(src == null) {
				return -1;
			}
			if(dst == null) {
				dst = new TRCP_SECNM();
			}
			dst.rcpsecnm = src.rcpsecnm;
			dst.attr_count = src.attr_count;
			// attr_list is always allocated, as an empty array when attr_count is 0.
			dst.attr_list = new TRCP_ATTR[src.attr_count];
			for(int ix = 0; ix < src.attr_count; ix++) {
				dst.attr_list[ix] = new TRCP_ATTR();
				TRCP_ATTR.copy(ref dst.attr_list[ix], src.attr_list[ix]);
			}
			return 0;
		}
	}

	public class class_RCP_lib {
		static int BUFF_SIZE = 4096;
		/// <summary>
		/// Writes rcpid as ASCII, then a list of para_count elements, each a two-item list of
		/// attribute id and value in its own format, then rcpbody as ASCII.
		/// </summary>
		public static int EncodeTRCP_INFO(ref DSHMSG smsg, TRCP_INFO info) {
			int succ = 0;
			// Return codes are combined with bitwise OR, so any negative code leaves the sign bit
			// set: 0 | 5 | -1 gives -1, and the method returns -1.
			succ |= HSMS.D_PutITEM_A(ref smsg, info.rcpid);
			succ |= HSMS.D_PutITEM_L(ref smsg, info.para_count);
			for(int ix = 0; ix < info.para_count; ix++) {
				succ |= HSMS.D_PutITEM_L(ref smsg, 2);
				succ |= HSMS.D_PutITEM_A(ref smsg, info.attr_list[ix].attrid);
				succ |= HSMS.D_PutItem(ref smsg, info.attr_list[ix].format, (IntPtr)info.attr_list[ix].attrdata, info.attr_list[ix].asize);
			}
			succ |= HSMS.D_PutITEM_A(ref smsg, info.rcpbody);
			if(succ < 0) {
				return -1;
			}
			return 0;
		}
		public static int DecodeTRCP_INFO(ref DSHMSG smsg, ref TRCP_INFO info) {
			int succ = 0;
			// Scratch buffer of BUFF_SIZE bytes used for every attribute value; it is freed on
			// every path before the method returns.
			IntPtr pwbuff = PRILAVEL_Malloc.AllocMem(BUFF_SIZE, (int)HW_EXCEPTION.R_RCP_DATASET);
			// Expects a six-item list: index and state as one U1 each, then name, rcpid, the
			// attribute list and rcpbody. Each step runs only if the one before it succeeded.
			succ = HSMS.D_GetITEM_LX(ref smsg, 6);
			if(succ >= 0) {
				succ = HSMS.D_GetItem(ref smsg, (int)VAR_FMT_DEF.VAR_HEX_U1, ref info.index, 1);
				if(succ >= 0) {
					succ = HSMS.D_GetItem(ref smsg, (int)VAR_FMT_DEF.VAR_HEX_U1, ref info.state, 1);
					if(succ >= 0) {
						succ |= HSMS.D_GetITEM_A(ref smsg, ref info.name);
						succ |= HSMS.D_GetITEM_A(ref smsg, ref info.rcpid);
						if(succ >= 0) {
							succ = HSMS.D_GetITEM_L(ref smsg);
							if(succ >= 0) {
								info.para_count = succ;
								if(succ > 0) {
									info.attr_list = new TRCP_ATTR[succ];
									for(int ix = 0; ix < info.para_count; ix++) {
										info.attr_list[ix] = new TRCP_ATTR();
										// The per-attribute list header is read and its result is
										// overwritten by the next read, so its item count is not
										// checked.
										succ = HSMS.D_GetITEM_L(ref smsg);
										succ = HSMS.D_GetITEM_A(ref smsg, ref info.attr_list[ix].attrid);
										if(succ < 0) {
											break;
										}
										// smsg.next gives the format of the item about to be read;
										// it is stored as the attribute format before the value is
										// read.
										info.attr_list[ix].format = smsg.next;
										succ = HSMS.D_GetItem(ref smsg, smsg.next, pwbuff, BUFF_SIZE);
										if(succ < 0) {
											break;
										}
										info.attr_list[ix].asize = succ;
										if(class_data_lib.CopyPtrToFormatData(ref info.attr_list[ix].attrdata, pwbuff, info.attr_list[ix].format, succ) < 0) {
											succ = -1;
											break;
										}
									}
								}
								// After a full attribute loop, succ holds the last value size
								// (zero or more), so rcpbody is read unless a step failed.
								if(succ >= 0) {
									succ = HSMS.D_GetITEM_A(ref smsg, ref info.rcpbody);
								}
							}
						}
					}
				}
			}
			PRILAVEL_Malloc.FreeMemory(pwbuff);
			if(succ < 0) {
				return -1;
			}
			return 0;
		}

		/// <summary>
		/// Both branches store info under info.rcpid; an existing entry is cleared first. Any
		/// negative result from set is returned as -1.
		/// </summary>
		public static int restore_backup_data(TRCP_INFO info)
		{
			int succ = 0;
			TRCP_INFO current = EngAPI.M_RCP.get_TRCP_INFO(info.rcpid);
			if (current != null) {
				current.clear();
				succ = EngAPI.M_RCP.set(info.rcpid, info);
			} else {
				succ = EngAPI.M_RCP.set(info.rcpid, info);
			}
			if(succ < 0) {
				return -1;
			}
			return 0;
		}

	}
}
