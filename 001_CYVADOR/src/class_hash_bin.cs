/*
 * Keeps two-way lookups between an integer index x and both a numeric id and a name, in four
 * Hashtables. All operations take the same per-instance lock. Because Monitor locks are reentrant,
 * a caller can hold get_mutex across several calls to see a consistent state. Entries are added
 * only when the key is absent, so the first mapping stored for a key is kept. hash_tab_delete
 * removes all mappings for one index in one locked step.
 */
using System;
using System.Collections;
using System.Threading;

namespace CYVADOR {
	public class class_hash_bin
	{
		/// <summary>
		/// Keys here are boxed uint ids and values are boxed int indexes. Hashtable treats an int
		/// key and a uint key of the same number as different keys.
		/// </summary>
		private Hashtable	hash_id_x_tab = new Hashtable();
		private Hashtable	hash_x_id_tab = new Hashtable();
		private Hashtable	hash_name_x_tab = new Hashtable();
		private Hashtable	hash_x_name_tab = new Hashtable();
		private object syncObject = new Object();

		private const uint	INVALID_VAL = 0xffffffff;

		public void	get_mutex()
		{
			System.Threading.Monitor.Enter(syncObject);
		}
		public void	rls_mutex()
		{
			System.Threading.Monitor.Exit(syncObject);
		}
		//=========================================================================
		//		Storeプロシージャ群
		//
		//
		//=========================================================================
		//
		//		更新系
		//
		//
		public bool	put_id_x(uint id, int cx)
		{
			// Always returns true, whether or not the id was new.
			bool	rtn = true;
			get_mutex();
			if(!hash_id_x_tab.ContainsKey(id)) {
				hash_id_x_tab.Add(id, cx);
			}
			rls_mutex();
			return rtn;
		}
		//	新規データ登録時のメイン処理

		public bool	put_x_id(int x, uint id)
		{
			bool	rtn = true;
			get_mutex();

			if(!hash_x_id_tab.ContainsValue(x)) {
				if(hash_x_id_tab.ContainsKey(x)) {
					hash_x_id_tab.Remove(x);
				}	
				hash_x_id_tab.Add(x, id);
			}

			if(!hash_id_x_tab.ContainsKey(id)) {
				hash_id_x_tab.Add(id, x);
			}
			rls_mutex();
			return rtn;
		}

		/// <summary>
		/// Each direction is added only when its key is absent. A name already used by another
		/// index therefore keeps pointing at that first index. The method always returns true.
		/// </summary>
		public bool	put_x_name(int x, string name)
		{
			bool	rtn = true;
			get_mutex();
			if(!hash_x_name_tab.ContainsKey(x)) {
				hash_x_name_tab.Add(x, name);
				rtn = true;
			}
			if(!(hash_name_x_tab.ContainsKey(name))) {
				hash_name_x_tab.Add(name, x);
				rtn = true;
			}
			rls_mutex();
			return rtn;
		}
		//
		//		get系
		//
		//	xでのID検索のメイン処理
		public bool get_x_id(int x, ref uint id)
		{
			bool rtn =false;
			get_mutex();
			if(hash_x_id_tab.ContainsKey(x)) {
				id = (uint)(hash_x_id_tab[x]);
				rtn = true;
			}
			rls_mutex();
			return rtn;
		}

		//	idで添え字検索のメイン処理

		public bool get_id_x(uint id, ref int x)
		{
			bool rtn =false;
			get_mutex();
			if(hash_id_x_tab.ContainsKey(id)) {
				x = (int)(hash_id_x_tab[id]);
				rtn = true;
			}
			rls_mutex();
			return rtn;
		}
		public bool get_x_name(int x, ref string name)
		{
			bool rtn =false;
			get_mutex();
			if(hash_x_name_tab.ContainsKey(x)) {
				name = (string)(hash_x_name_tab[x]);
				rtn = true;
			}
			rls_mutex();
			return rtn;
		}

		public bool get_name_x(string name, ref int x)
		{
			bool rtn =false;
			get_mutex();
			if(hash_name_x_tab.ContainsKey(name)) {
				x = (int)(hash_name_x_tab[name]);
				rtn = true;
			}
			rls_mutex();
			return rtn;
		}
		//
		//
		//		delete系
		//		
		//		idを指定して削除する
		//
		public void	hash_tab_delete(int x, uint id)
		{
			get_mutex();
			if(hash_x_id_tab.ContainsKey(x)) {
				hash_x_id_tab.Remove(x);
			}
			if(hash_id_x_tab.ContainsKey(id)) {
				hash_id_x_tab.Remove(id);
			}
			if(hash_x_name_tab.ContainsKey(x)) {
				object name = hash_x_name_tab[x];
				if(name != null) {
					hash_name_x_tab.Remove(name);
				}
				hash_x_name_tab.Remove(x);
			}
			rls_mutex();
		}

		/// <summary>
		/// Removes only the index-to-id direction. The id-to-index and name entries stay in place.
		/// </summary>
		public void	del_hash_x_id_tab(int x)
		{
			get_mutex();
			if(hash_x_id_tab.ContainsKey(x)) {
				hash_x_id_tab.Remove(x);
			}
			rls_mutex();
		}
		
		public void	terminate_hash_tab()
		{
			get_mutex();
			hash_x_id_tab.Clear();
			hash_id_x_tab.Clear();
			hash_name_x_tab.Clear();
			hash_x_name_tab.Clear();
			rls_mutex();
		}
	}
}
