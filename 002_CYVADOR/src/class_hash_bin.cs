/*
 * Keeps shared two-way lookups between a number x, a temporary id and a name, with each direction
 * in its own Hashtable. Every public method holds syncObject through Monitor, so the four tables
 * are changed one caller at a time. The get methods return false on a missing key and leave the
 * ref argument as passed. terminate_hash_tab empties all four tables.
 */
using System;
using System.Collections;
using System.Threading; 

namespace CYVADOR
{
	public class class_hash_bin{
		const uint INVALID_VAL = 0xffffffff;

		/// <summary>
		/// Maps x to id; get_x_id unboxes these values as uint.
		/// </summary>
		Hashtable hash_x_id_tab = new Hashtable();
		/// <summary>
		/// Maps id back to x; both put_id_cx and put_x_id add to it, and get_id_x unboxes values as
		/// int.
		/// </summary>
		Hashtable hash_id_x_tab = new Hashtable();
		/// <summary>
		/// Maps x to name; only put_x_name adds to it.
		/// </summary>
		Hashtable hash_x_name_tab  = new Hashtable();
		Hashtable hash_name_x_tab  = new Hashtable();
		Object syncObject = new Object();   
 		
		/// <summary>
		/// 一時IDと登録暗号列番号を登録する
		/// </summary>
		/// <param name="id">一時ID</param>
		/// <param name="cx">登録情報暗号列番号</param>
		/// <returns>true:成功、false:失敗</returns>
		public bool put_id_cx(uint id, int cx)
		{
			bool	b_ret =  true;
			Monitor.Enter(syncObject);   
			// An id already present keeps its first x, and the call still returns true.
			if ( hash_id_x_tab.ContainsKey(id) == false ) {
				hash_id_x_tab.Add(id, cx);
			}
			Monitor.Exit(syncObject); 

			return b_ret;
		}

		/// <summary>
		/// 暗号列番号と一時IDを登録する
		/// </summary>
		/// <param name="x">暗号列番号</param>
		/// <param name="id">一時ID</param>
		/// <returns>true:成功、false:失敗</returns>
		public bool put_x_id(int x, uint id)
		{
			bool	b_ret = true;
			Monitor.Enter(syncObject);   
			if ( hash_x_id_tab.ContainsValue(x) == false ) {
				// Hashtable.Add throws on a duplicate key, so any old entry for x is removed
				// before the new id is added.
				if ( hash_x_id_tab.ContainsKey(x) ) {
					hash_x_id_tab.Remove(x);
				}
				hash_x_id_tab.Add(x,id);
			}
			// The reverse entry is added only for a new id, so an id already mapped keeps its old
			// x even when the forward entry was replaced.
			if ( hash_id_x_tab.ContainsKey(id) == false ) {
				hash_id_x_tab.Add(id,x);
			}
			Monitor.Exit(syncObject); 

			return b_ret;
		}

		/// <summary>
		/// 暗号列番号と名称を登録する
		/// </summary>
		/// <param name="x">暗号列番号</param>
		/// <param name="name">名称</param>
		/// <returns>true:成功、false:失敗</returns>
		public bool put_x_name(int x, string name)
		{
			// bt is true on every path, so callers cannot tell that an existing x or name was left
			// unchanged.
			bool	bt = true;
			Monitor.Enter(syncObject);   
			if ( hash_x_name_tab.ContainsKey(x) == false ) {
				hash_x_name_tab.Add(x, name);
				bt = true;
			}
			// Each direction is checked on its own, so one may be added while the other keeps an
			// older mapping.
			if ( hash_name_x_tab.ContainsKey(name) == false ) {
				hash_name_x_tab.Add(name,x);
				bt = true;
			}
			Monitor.Exit(syncObject); 

			return bt; 
		}

		/// <summary>
		/// 暗号列番号から、一時IDを取り出す
		/// </summary>
		/// <param name="x">暗号列番号</param>
		/// <param name="id">一時ID</param>
		/// <returns>true:成功、false:失敗</returns>
		public bool get_x_id(int x, ref uint id)
		{
			bool	b_ret = false;
			Monitor.Enter(syncObject);   
			if ( hash_x_id_tab.ContainsKey(x) ) {
				// Unboxing as uint matches the uint ids that put_x_id stores.
				id = (uint)hash_x_id_tab[x];

				b_ret = true;
			}
			Monitor.Exit(syncObject); 

			return b_ret;
		}

		/// <summary>
		/// 一時IDから、暗号列番号を取り出す
		/// </summary>
		/// <param name="id">一時ID</param>
		/// <param name="x">暗号列番号</param>
		/// <returns>true:成功、false:失敗</returns>
		public bool get_id_x(uint id, ref int x)
		{
			bool	b_ret = false;
			Monitor.Enter(syncObject);   
			if ( hash_id_x_tab.ContainsKey(id) ) {
				x = (int)hash_id_x_tab[id];

				b_ret = true;
			}
			Monitor.Exit(syncObject); 

			return b_ret;
		}
		
		/// <summary>
		/// 暗号列番号から、名称を取り出す
		/// </summary>
		/// <param name="x">暗号列番号</param>
		/// <param name="name">名称</param>
		/// <returns>true:成功、false:失敗</returns>
		public bool get_x_name(int x, ref string name)
		{
			bool	b_ret = false;
			Monitor.Enter(syncObject);   
			if ( hash_x_name_tab.ContainsKey(x) ) {
				name = (string)hash_x_name_tab[x];
				b_ret = true;
			}
			Monitor.Exit(syncObject); 

			return b_ret;
		}

		/// <summary>
		/// 名称から、暗号列番号を取り出す
		/// </summary>
		/// <param name="name">名称</param>
		/// <param name="x">暗号列番号</param>
		/// <returns>true:成功、false:失敗</returns>
		public bool get_name_x(string name, ref int x)
		{
			bool	b_ret = false;
			Monitor.Enter(syncObject);   
			if ( hash_name_x_tab.ContainsKey(name) ) {
				x = (int)hash_name_x_tab[name];
				b_ret = true;
			}
			Monitor.Exit(syncObject); 

			return b_ret;
		}
      
		/// <summary>
		/// 暗号列番号と一時IDに登録されている情報を削除する
		/// </summary>
		/// <param name="x">暗号列番号</param>
		/// <param name="id">一時ID</param>
		public void hash_tab_delete(int x, uint id)
		{
			Monitor.Enter(syncObject);   
			// Each removal is guarded, so absent keys are ignored.
			if ( hash_x_id_tab.ContainsKey(x) ) {
				hash_x_id_tab.Remove(x);
			}
			if ( hash_id_x_tab.ContainsKey(id) ) {
				hash_id_x_tab.Remove(id);
			}
			if ( hash_x_name_tab.ContainsKey(id) ) {
				hash_name_x_tab.Remove(x);
			}
			Monitor.Exit(syncObject); 
		}

		/// <summary>
		/// 暗号列番号と一時IDの情報を削除する
		/// </summary>
		/// <param name="x">暗号列番号</param>
		public void del_hash_x_id_tab(int x)
		{
			Monitor.Enter(syncObject);   
			// Only the x-to-id entry is dropped; the id-to-x entry stays, so get_id_x still
			// returns x.
			if ( hash_x_id_tab.ContainsKey(x) ) {
				hash_x_id_tab.Remove(x);
			}
			Monitor.Exit(syncObject); 
		}

		/// <summary>
		/// 全ハッシュテーブルの情報を削除する
		/// </summary>
		public void terminate_hash_tab()
		{
			Monitor.Enter(syncObject);   
			hash_x_id_tab.Clear();
			hash_id_x_tab.Clear();
			hash_x_name_tab.Clear();
			hash_name_x_tab.Clear();

			Monitor.Exit(syncObject);
		}
	}
}
