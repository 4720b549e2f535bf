/*
 * Holds the pack name a command used and the pack number where an error occurred.
 */
namespace CYVADOR
{
	public class TECMD_ERR
	{
		public string	cpname;		//コマンドで使われたパック名
		public int		cepack;		//エラーが起きたところのパック番号
		public TECMD_ERR(string cpname, int cepack)
		{
			this.cpname = cpname;
			this.cepack = cepack;
		}
		public TECMD_ERR()
		{
		}
		public void set(string cpname, int cepack)
		{
			this.cpname = cpname;
			this.cepack = cepack;
		}
		/// <summary>
		/// Returns -1 if src is null; otherwise creates dst when null, copies both fields and
		/// returns 0.
		/// </summary>
		public static int copy(ref TECMD_ERR dst, TECMD_ERR src)
		{
			if ( src == null )	return	-1;

			if ( dst == null ){
				dst = new TECMD_ERR();
			}
			dst.cpname	= src.cpname;
			dst.cepack	= src.cepack;

			return	0;
		}
	}
}
