/*
 * Keeps a growable array of limit error records together with a count and a separate integer
 * value. Each add_list call appends a new copy of the given record. The record is not stored by
 * reference.
 */
using System;

namespace CYVADOR
{
	public class	TLIMIT_ERR_LIST
	{
		public int	vlaack=0;
		public int	err_count=0;
		public TLIMIT_ERR_INFO[]	limit_list = null;

		public TLIMIT_ERR_LIST()
		{
		}
		public TLIMIT_ERR_LIST(int vlaack)
		{
			this.vlaack = vlaack;
		}
		public void	clear()
		{
			vlaack = 0;
			err_count = 0;
			limit_list = new TLIMIT_ERR_INFO[0];
		}
		public void	init_set(int vlaack)
		{
			this.vlaack = vlaack;
		}
		/// <summary>
		/// The array grows by exactly one slot per call, so err_count always equals
		/// limit_list.Length after an add. The return value is always 0.
		/// </summary>
		public int	add_list(TLIMIT_ERR_INFO info)
		{
			if(err_count == 0) {
				limit_list = new TLIMIT_ERR_INFO[1];
			}
			else {
				System.Array.Resize(ref limit_list, err_count + 1);
			}
			limit_list[err_count] = new TLIMIT_ERR_INFO();
			TLIMIT_ERR_INFO.copy(ref limit_list[err_count], info);
			err_count++;
		
			return(0);
		}
	}
}
