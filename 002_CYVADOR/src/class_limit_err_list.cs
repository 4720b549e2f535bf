/*
 * Collects constraint-error records: TLIMIT_ERR_LIST holds a growable array of TLIMIT_ERR_INFO
 * entries, each naming an item by vid and carrying parallel arrays of limit ids and acks. An entry
 * is filled through init_set, which looks the item up with class_V.get_TV_INFO and sets id_flag,
 * before add_err accepts values. add_list stores a copy whose limit arrays are new, so later
 * changes to the caller's arrays do not reach the list.
 */
namespace CYVADOR
{
	public class TLIMIT_ERR_LIST
	{
		//----------------------------------
		//制約条件不備情報
		//----------------------------------
		public int vlaack = 0;		//選択した VLA/ACK のポインタ
		/// <summary>
		/// Count of stored entries; after add_list or clear the length of limit_list equals it.
		/// </summary>
		public int err_count =0;
		public TLIMIT_ERR_INFO[] limit_list;
	
		public TLIMIT_ERR_LIST()
		{
		}
		public TLIMIT_ERR_LIST( int vlaack )
		{
			this.vlaack = vlaack;
		}
		public void	clear()
		{
			vlaack = 0;
			err_count =0;
			limit_list = new TLIMIT_ERR_INFO[0];
		}
		public void	init_set( int vlaack )
		{
			this.vlaack = vlaack;
		}
		public int add_list( TLIMIT_ERR_INFO info )
		{
			// Grows by exactly one slot per call, e.g. with err_count 2 the array is resized to
			// length 3 and the new entry goes to index 2.
			if ( err_count == 0 )
				limit_list = new TLIMIT_ERR_INFO[1];
			else 
				System.Array.Resize( ref limit_list, err_count + 1 );

			limit_list[err_count] = new TLIMIT_ERR_INFO();
			// The copy carries vid, lvack and the limit arrays.
			TLIMIT_ERR_INFO.copy( ref limit_list[err_count], info );
			err_count++;

			return 0;
		}
	}

	public class TLIMIT_ERR_INFO
	{
		public uint vid = 0;

		//制約条件のあるアイテム候補
		public bool id_flag = false;
		public int format;
		public int asize;

		//元のVLA/ACK情報
		public int lvack = 0;

		//制約条件文字列
		public int lmt_count =0;
		/// <summary>
		/// limit_id and limitack are parallel arrays, indexed together from 0 to lmt_count-1.
		/// </summary>
		public int[] limit_id;
		public int[] limitack;

		public TLIMIT_ERR_INFO() { }
		public TLIMIT_ERR_INFO( uint vid, int lvack )
		{
			init_set( vid, lvack );
		}

		public void	clear()
		{
			vid =0;
			id_flag = false;
			lvack =0;
			lmt_count =0;
			limit_id = null;
			limitack = null;
		}
		public int	init_set( uint vid, int lvack )
		{
			this.vid = vid;
			this.lvack = lvack;

			TV_INFO vinfo = class_V.get_TV_INFO( vid );
			// For an unknown vid, vid and lvack are already set but id_flag is left unchanged and
			// -1 is returned.
			if ( vinfo == null ) return -1;

			id_flag = true;
			format = vinfo.format;
			asize = vinfo.asize;

			return 0;
		}
		public int	add_err( int lmt_id, int lmt_ack )
		{
			// An entry whose lookup never succeeded rejects additions with -1.
			if ( !id_flag ) return -1;

			// Both arrays grow by one together, keeping the same index for an id and its ack.
			if ( lmt_count == 0 ){
				limit_id = new int[1];
				limitack = new int[1];
			}else{
				System.Array.Resize( ref limit_id, lmt_count+1 );
				System.Array.Resize( ref limitack, lmt_count+1 );
			}
			limit_id[lmt_count] = lmt_id;
			limitack[lmt_count] = lmt_ack;
			lmt_count++;

			return 0;
		}
		public static int	copy( ref TLIMIT_ERR_INFO dst, TLIMIT_ERR_INFO src )
		{
			if ( src == null ) return -1;
			// dst is passed by ref, so a null target is replaced by a new entry the caller then
			// sees.
			if ( dst == null ) dst = new TLIMIT_ERR_INFO();

			dst.vid = src.vid;
			dst.lvack = src.lvack;
			dst.lmt_count = src.lmt_count;
			dst.limit_id = new int[src.lmt_count];
			dst.limitack = new int[src.lmt_count];
			for ( int i=0; i<src.lmt_count; i++ ){
				dst.limit_id[i] = src.limit_id[i];
				dst.limitack[i] = src.limitack[i];
			}
			return 0;
		}
	}
}
