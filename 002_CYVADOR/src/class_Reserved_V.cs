/*
 * Keeps four fixed-size static tables that map a small slot index to a reserved EC, SV, CE or RP
 * ID, with INVALID_ID marking an empty slot. reset_all_reserved_variable fills every slot with
 * INVALID_ID, the set_ methods store an ID by slot, and the get_ methods return it through a ref
 * parameter with 0 or -1. check_clock_svid compares an ID with the SV slot at
 * class_const.SVX_RSV_CLOCK. All state is static, so every caller shares one set of tables.
 */
using System;
using HSMS;
using TSSEL_LIB;
using static TSSEL_LIB.DSH_MEM;
using static TSSEL_LIB.generic_function;

namespace CYVADOR{
	public class class_Reserved_V{
		public class_Reserved_V()
		{
		}
		/// <summary>
		/// Static arrays start at zero, so until reset_all_reserved_variable runs, each slot reads
		/// as ID 0, which the getters report as set.
		/// </summary>
		private static UInt32[] reserved_ecid_tab=new UInt32[MAX_ECX_TAB];
		private static UInt32[] reserved_svid_tab=new UInt32[MAX_SVX_TAB];
		private static UInt32[] reserved_ceid_tab=new UInt32[MAX_CEX_TAB];
		private static UInt32[] reserved_rpid_tab=new UInt32[MAX_RPX_TAB];
		public const UInt32 INVALID_ID = 0xffffffff;

		//== EC
		public const Int32 MAX_ECX_TAB = 8;

		//== SV
		public const Int32 MAX_SVX_TAB = 32;
		//	1	Clock

		//== CE
		public const Int32 MAX_CEX_TAB = 8;

		//== RP
		public const Int32 MAX_RPX_TAB = 8;
		public static void reset_all_reserved_variable()
		{
			Int32 key;
			for(key=0;key<MAX_ECX_TAB;key++)
			{
				reserved_ecid_tab[key]=INVALID_ID;
			}

			for(key=0;key<MAX_SVX_TAB;key++)
			{
				reserved_svid_tab[key]=INVALID_ID;
			}

			for(key=0;key<MAX_CEX_TAB;key++)
			{
				reserved_ceid_tab[key]=INVALID_ID;
			}

			for(key=0;key<MAX_RPX_TAB;key++)
			{
				reserved_rpid_tab[key]=INVALID_ID;
			}
		}

		/// <summary>
		/// Only the upper bound is checked, so an index of 8 or more returns -1, while a negative
		/// index reaches the array access and throws IndexOutOfRangeException. Storing INVALID_ID
		/// makes the slot read as empty again. The SV, CE and RP setters follow the same pattern
		/// with their own table sizes.
		/// </summary>
		public static Int32 set_reserved_ECID(Int32 ec_index, UInt32 id)
		{
			if(ec_index>(MAX_ECX_TAB-1))
				return -1;
			reserved_ecid_tab[ec_index]=id;
			return 0;
		}
		/// <summary>
		/// Returns -1 both for an index past the end and for a slot holding INVALID_ID, and in the
		/// second case id has already been overwritten with INVALID_ID.
		/// </summary>
		public static Int32 get_reserved_ECID(Int32 ec_index, ref UInt32 id)
		{
			if(ec_index>(MAX_ECX_TAB-1))
				return -1;
			id=reserved_ecid_tab[ec_index];
			if(id==INVALID_ID)
				return -1;
			return 0;
		}

		public static Int32 set_reserved_SVID(Int32 rsv_index, UInt32 id)
		{
			if(rsv_index>(MAX_SVX_TAB-1))
				return -1;
			reserved_svid_tab[rsv_index]=id;
			return 0;
		}
		public static Int32 get_reserved_SVID(Int32 rsv_index, ref UInt32 id)
		{
			if(rsv_index>(MAX_SVX_TAB-1))
				return -1;
			id=reserved_svid_tab[rsv_index];
			if(id==INVALID_ID)
				return -1;
			return 0;
		}
		/// <summary>
		/// Returns 0 only when the clock slot is set and equals id, while an unset slot or a
		/// different ID gives -1.
		/// </summary>
		public static Int32 check_clock_svid(UInt32 id)
		{
			UInt32 clock_id=INVALID_ID;
			Int32 retc = get_reserved_SVID(class_const.SVX_RSV_CLOCK,ref clock_id);
			if(retc<0)
				return -1;
			
			if(id == clock_id)
				return 0;
			else
				return -1;
		}

		public static Int32 set_reserved_CEID(Int32 ce_index, UInt32 id)
		{
			if(ce_index>(MAX_CEX_TAB-1))
				return -1;
			reserved_ceid_tab[ce_index]=id;
			return 0;
		}
		public static Int32 get_reserved_CEID(Int32 ce_index, ref UInt32 id)
		{
			if(ce_index>(MAX_CEX_TAB-1))
				return -1;
			id=reserved_ceid_tab[ce_index];
			if(id==INVALID_ID)
				return -1;
			return 0;
		}

		public static Int32 set_reserved_RPID(Int32 rp_index, UInt32 id)
		{
			if(rp_index>(MAX_RPX_TAB-1))
				return -1;
			reserved_rpid_tab[rp_index]=id;
			return 0;
		}
		public static Int32 get_reserved_RPID(Int32 rp_index, ref UInt32 id)
		{
			if(rp_index>(MAX_RPX_TAB-1))
				return -1;
			id=reserved_rpid_tab[rp_index];
			if(id==INVALID_ID)
				return -1;
			return 0;
		}

	}
}
