/*
 * Keeps a two-way lookup between an integer index and a string id in two Hashtables, guarded by
 * one per-instance lock. Entries are added only when the key is absent, so the first mapping per
 * key is kept. Null ids are refused before any Hashtable call, because Hashtable does not accept
 * null keys.
 */
using System;
using System.Collections;
using System.Threading;

namespace CYVADOR {
	public class class_hash_string
	{
		private Hashtable	hash_x_id_tab = new Hashtable();
		private Hashtable	hash_id_x_tab = new Hashtable();
		private object syncObject = new Object();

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
		//	新規データ登録時のメイン処理
		public bool	put_x_id(int x, string id)
		{
			// Returns false for a null id. Otherwise it returns true even if either direction
			// already existed and was left unchanged.
			if(id == null) {
				return false;
			}
			bool	rtn = true;
			get_mutex();
			if(!hash_x_id_tab.ContainsKey(x)) {
				hash_x_id_tab.Add(x, id);
			}
			if(!hash_id_x_tab.ContainsKey(id)) {
				hash_id_x_tab.Add(id, x);
			}
			rls_mutex();
			return rtn;
		}
		//
		//		get系
		//
		//	xでのID検索のメイン処理
		public bool get_x_id(int x, ref string id)
		{
			bool rtn =false;
			get_mutex();
			if(hash_x_id_tab.ContainsKey(x)) {
				id = (string)(hash_x_id_tab[x]);
				rtn = true;
			}
			rls_mutex();
			return rtn;
		}
		//	idで添え字検索のメイン処理
		public bool get_id_x(string id, ref int x)
		{
			if(id == null) {
				return false;
			}
			bool rtn =false;
			get_mutex();
			if(hash_id_x_tab.ContainsKey(id)) {
				x = (int)(hash_id_x_tab[id]);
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
		public void	hash_tab_delete(int x, string id)
		{
			get_mutex();
			if(hash_x_id_tab.ContainsKey(x)) {
				hash_x_id_tab.Remove(x);
			}
			if(id != null && hash_id_x_tab.ContainsKey(id)) {
				hash_id_x_tab.Remove(id);
			}
			rls_mutex();
		}
		
		public void	terminate_hash_tab()
		{
			get_mutex();
			hash_x_id_tab.Clear();
			hash_id_x_tab.Clear();
			rls_mutex();
		}
	}
}
