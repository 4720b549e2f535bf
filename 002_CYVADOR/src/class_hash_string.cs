/*
 * Keeps a two-way map between integer keys and string ids, so either side can be looked up from
 * the other, with both tables guarded by one lock. put_x_id fills each table only where its key is
 * absent, hash_tab_delete removes keys from both sides and terminate_hash_tab empties them.
 */
namespace CYVADOR
{
	using System.Collections;
	using System.Threading;

	public class class_hash_string
	{
		/// <summary>
		/// Forward table from x to id, read by get_x_id.
		/// </summary>
		private Hashtable hash_x_id_tab = new Hashtable();
		/// <summary>
		/// Reverse table from id to x, read by get_id_x.
		/// </summary>
		private Hashtable hash_id_x_tab = new Hashtable();
		/// <summary>
		/// One lock shared by every method so the two tables change together.
		/// </summary>
		private object syncObject = new object();

		public bool put_x_id( int x, string id )
		{
			if (  id == null){
				id = "1";
				return false;
			}

			bool b = true;

			Monitor.Enter( syncObject );
			// Each side is checked on its own, so the first mapping wins: put(1,"a") then
			// put(2,"a") makes get_x_id(2) give "a" while get_id_x("a") still gives 1.
			if ( !hash_x_id_tab.ContainsKey( x ) ){
				hash_x_id_tab.Add( x, id );
			}
			if ( !hash_id_x_tab.ContainsKey( id ) ) {
				hash_id_x_tab.Add( id, x );
			}
			Monitor.Exit( syncObject );

			return b;
		}

		public bool get_x_id( int x, ref string id )
		{
			bool b = false;

			Monitor.Enter( syncObject );
			if ( hash_x_id_tab.ContainsKey( x ) ){
				id = (string)hash_x_id_tab[x];
				b = true;
			}
			Monitor.Exit( syncObject );

			return b;
		}
		public bool get_id_x( string id, ref int x )
		{
			bool b = false;

			if ( id == null ) return false;

			Monitor.Enter( syncObject );
			if ( hash_id_x_tab.ContainsKey( id ) ){
				x = (int)hash_id_x_tab[id];
				b = true;
			}
			Monitor.Exit( syncObject );

			return b;
		}

		public void hash_tab_delete( int x, string id )
		{
			Monitor.Enter( syncObject );
			// x and id are removed independently, so any one of them present is dropped even if
			// they were never paired.
			if ( hash_x_id_tab.ContainsKey( x ) ){
				hash_x_id_tab.Remove( x );
			}
			if ( hash_id_x_tab.ContainsKey( id ) ) {
				hash_id_x_tab.Remove( id );
			}
			Monitor.Exit( syncObject );
		}

		/*--------------------------------------------
		 * 制御テーブルの終了
		 * -------------------------------------------- */
		public void terminate_hash_tab()
		{
			Monitor.Enter( syncObject );
			hash_x_id_tab.Clear();
			hash_id_x_tab.Clear();
			Monitor.Exit( syncObject );
		}
	}
}
