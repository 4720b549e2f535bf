/*
 * Keeps alarm definitions in a fixed-size slot table. class_AL takes slots from a free chain,
 * records the id-to-slot mapping (and, for alloc_and_set, the name-to-slot mapping) in the static
 * hash_tab, and stores one TAL_INFO per slot. Callers create an alarm with allocate_id,
 * alloc_and_set or set, then read or change single fields by id. Each accessor resolves the id
 * through get_TAL_INFO and returns -1, an empty string or uint.MaxValue when the id is unknown.
 * Only the two allocation methods take the static mutex. The S5F3, S5F5 and S5F6 types are
 * growable lists of alarm ids or alarm entries, filled through add methods or the + operators.
 */
using System;
using System.Threading;

namespace CYVADOR
{
  /// <summary>
  /// One alarm record. ceid_on and ceid_off start at uint.MaxValue, and the string fields become
  /// null after clear.
  /// </summary>
  public class TAL_INFO : IDisposable
  {
    public int    flag ;
    public uint   alid ;
    public string name = "" ;
    public uint   alcd ;
    public string altx = "" ;
    public int    enabled = 1 ;
    public string ceon_name = "" ;
    public uint   ceid_on    = uint.MaxValue ;
    public string ceoff_name = "" ;
    public uint   ceid_off   = uint.MaxValue ;

    private bool disposed ;

    /// <summary>
    /// Starts from the record already stored under id in EngAPI.M_AL, if there is one, copying
    /// alid, name, alcd, altx and enabled. flag and the event fields keep their defaults. When no
    /// record exists, only alid is set.
    /// </summary>
    public TAL_INFO( uint id )
    {
      alid = id ;
      TAL_INFO info = EngAPI.M_AL.get_TAL_INFO( id ) ;
      if ( info != null )
      { copy( info ) ; 
        return ;
      }
    }

    public TAL_INFO()
    {
      disposed = false ;
    }

    ~TAL_INFO()
    { Dispose() ;
    }

    /// <summary>
    /// Runs once per object: clear resets the fields, and SuppressFinalize keeps the finalizer from
    /// calling Dispose a second time.
    /// </summary>
    public void Dispose()
    { 
      if ( ! disposed )
      {
        clear() ;
        GC.SuppressFinalize(this) ;
        disposed = true ;
      }
    }

    /// <summary>
    /// Strings are set to null here, not back to their initial values, so code that reads them
    /// after clear must handle null. enabled returns to 1 and both event ids return to
    /// uint.MaxValue.
    /// </summary>
    public void clear()
    {
      alid = 0 ;
      name = null ;
      alcd = 0 ;
      altx = null ;
      enabled = 1 ;
      ceon_name = null ;
      ceid_on   = uint.MaxValue ;
      ceoff_name = null ;
      ceid_off   = uint.MaxValue ;
    }

    /// <summary>
    /// Copies only alid, name, alcd, altx and enabled; flag and the four event fields are left as
    /// they were.
    /// </summary>
    public void copy( TAL_INFO src )
    {
      alid = src.alid ;
      name = src.name ;
      alcd = src.alcd ;
      altx = src.altx ;
      enabled = src.enabled ;
    }
  }

  public class class_AL
  {
    /// <summary>
    /// Shared by every class_AL instance. It maps alarm ids, and names registered through
    /// alloc_and_set, to slot indexes in al_info_tab.
    /// </summary>
    public static class_hash_bin hash_tab = new class_hash_bin() ;
    private static Object syncObject = new object() ;

    /// <summary>
    /// get_mutex and rls_mutex must be called in pairs on the same thread, because Monitor.Exit
    /// throws when the caller does not hold the lock.
    /// </summary>
    public static void get_mutex() { Monitor.Enter( syncObject ) ; }
    public static void rls_mutex() { Monitor.Exit ( syncObject ) ; }

    private bool disposed;

    public int max_count ;
    public TAL_INFO[] al_info_tab ;

    private int top_ptr ;
    private int bottom_ptr ;
    private int free_count ;

    public int id_count ;
    /// <summary>
    /// index_id_list chains the free slots: each entry holds the next free index, -1 ends the
    /// chain, and top_ptr is its head. alid_list keeps the id stored in each slot.
    /// </summary>
    public int[] index_id_list ;
    public uint[] alid_list ;

    public class_AL( int max_id )
    {
      max_count = max_id ;
      alid_list = new uint[ max_id ] ;
      al_info_tab = new TAL_INFO[ max_id ] ;
      index_id_list = new int[ max_count ] ;

      // With max_id 4 the chain becomes 0->1->2->3->-1 and top_ptr is 0. The array is only read
      // after this, so the chain from slot 0 stays valid for the object's lifetime. max_id must be
      // at least 1.
      for ( int i = 0 ; i < max_count - 1 ; i++ )
      {
        index_id_list[i] = i + 1 ;
      }
      index_id_list[ max_count-1 ] = -1 ;

      top_ptr = 0 ;
      bottom_ptr = max_count - 1 ;
      id_count = 0 ;
      free_count = max_count ;
    }

    ~class_AL()
    {
      Dispose() ;
    }

    public void Dispose()
    {
      if (!disposed)
      {
        delete_all_id() ;
        GC.SuppressFinalize(this);
        disposed = true;
      }
    }

    /// <summary>
    /// Returns the slot index for id from hash_tab, or -1 when the id has no slot.
    /// </summary>
    public int get_x( uint id )
    {
      int x = 0 ;
      if ( hash_tab.get_id_x( id, ref x ) ) return x ; 
      return -1 ;
    }

	/// <summary>
	/// Returns the stored object itself, so changes the caller makes to it alter the table. Returns
	/// null when id is unknown.
	/// </summary>
	public TAL_INFO get_TAL_INFO( uint id )
		{
		int x = 0 ;					// index of array
		TAL_INFO src_info ;         // ALARM INFO

		if ( ! hash_tab.get_id_x( id, ref x ) ) return null ;   // 701
		src_info = al_info_tab[x] ;

		return src_info ;
		}

    /// <summary>
    /// Takes the head of the free chain; free_count is tested before the lock is taken. If hash_tab
    /// rejects the id/slot pair, nothing changes and -1 is returned. Otherwise the head moves to
    /// index_id_list[x] (from 0 to 1 on the first call) and the slot index is returned. No name is
    /// registered here.
    /// </summary>
    public int allocate_id( uint id )
    {
      if ( free_count == 0 )
      {
        return -1 ;
      }

      int ret ;
      get_mutex() ;
      int x = top_ptr ;

      if ( hash_tab.put_x_id( x, id ) )
      {
        top_ptr = index_id_list[x] ;
        free_count-- ;
        id_count++ ;
        al_info_tab[x] = new TAL_INFO( id ) ;
        alid_list[x] = id ;
        ret = x ;
      }
      else
      {
        ret = -1 ;
      }

      rls_mutex() ;
      return ret ;
    }

    /// <summary>
    /// Allocates like allocate_id, then copies name, alcd, altx and enabled from src_info. It also
    /// registers the name in hash_tab so that get_id_by_name can find the slot. flag and the event
    /// fields keep the constructor's values.
    /// </summary>
    public int alloc_and_set( uint id, TAL_INFO src_info )
    {
      if ( free_count == 0 )
      {
        return -1 ;
      }

      int ret ;
      get_mutex() ;
      int x = top_ptr ;

      if ( hash_tab.put_x_id( x, id ) )
      {
        top_ptr = index_id_list[x] ;
        free_count-- ;
        id_count++ ;
        al_info_tab[x] = new TAL_INFO( id ) ;
        alid_list[x] = id ;
        al_info_tab[x].name = src_info.name ;
        al_info_tab[x].alcd = src_info.alcd ;
        al_info_tab[x].altx = src_info.altx ;
        al_info_tab[x].enabled = src_info.enabled ;
        hash_tab.put_x_name( x, src_info.name ) ;
        ret = x ;
      }
      else
      {
        ret = -1 ;
      }

      rls_mutex() ;
      return ret ;
    }

    /// <summary>
    /// Updates the record for id, creating it through allocate_id when it is missing; every field
    /// except alid is copied from src_info. Returns -1 only when a new slot cannot be allocated,
    /// otherwise 0. Names set here are not added to hash_tab.
    /// </summary>
    public int set( uint id , TAL_INFO src_info )
    {
      int x ;

      // ALARM ID 를 찾는다 
      TAL_INFO info = get_TAL_INFO( id ) ;

      // 없으면 새로운 ALARM 을 만든다 - ALARM WRITE 일때
      if ( info == null )
      {
        x = allocate_id( id ) ;
        if ( x < 0 ) { return -1 ; }   // 722

        // Looked up again because allocate_id returns only the slot index, not the record.
        info = get_TAL_INFO( id ) ;
      }

      info.name = src_info.name ;
      info.flag = src_info.flag ;
      info.alcd = src_info.alcd ;
      info.altx = src_info.altx ;
      info.enabled = src_info.enabled ;
      // Event IDs and names are taken from src_info (uint.MaxValue: none).
      info.ceid_off   = src_info.ceid_off ;
      info.ceoff_name = src_info.ceoff_name ;
      info.ceid_on    = src_info.ceid_on ;
      info.ceon_name  = src_info.ceon_name ;

	  return 0 ;
    }

    /// <summary>
    /// Fills the caller's object, which must be non-null, with the stored fields and sets its alid
    /// to id. Returns -1 and leaves info unchanged when id is unknown.
    /// </summary>
    public int get( uint id, ref TAL_INFO info )   // 832
    {
      int ret = 0 ;

      TAL_INFO src_info = get_TAL_INFO( id ) ;
      
      if ( src_info == null )
      {
        return -1 ;
      }

      info.name = src_info.name ;
      info.flag = src_info.flag ;
      info.alid = id ;
      info.alcd = src_info.alcd ;
      info.altx = src_info.altx ;
      info.enabled = src_info.enabled ;
      info.ceoff_name = src_info.ceoff_name ;
      info.ceon_name  = src_info.ceon_name ;
      info.ceid_on    = src_info.ceid_on ;
      info.ceid_off   = src_info.ceid_off ;

      return ret ;
    }

    public int set_name( uint id, string name )
    {

      TAL_INFO info = get_TAL_INFO( id ) ;
		if (info == null) 
			return -1;

	  info.name = name ;
	  return 0 ;
    }

    public int set_altx( uint id, string altx )
    {
      TAL_INFO info = get_TAL_INFO( id ) ;

      if ( info == null ) 
        return -1 ;
      info.altx = altx ;
      return 0 ;
    }

    public string get_altx( uint id )
    {
      TAL_INFO info = get_TAL_INFO( id ) ;

      if ( info == null ) 
        return "" ;
      return info.altx ;
    }

    public int set_alcd( uint id, int alcd )
    {
      TAL_INFO info = get_TAL_INFO( id ) ;

      if (info == null) 
        return -1;

	  // The int is stored as uint, so -1 becomes uint.MaxValue; get_alcd casts it back to int.
	  info.alcd = (uint)alcd ;
	  return 0 ;
    }

    public int get_alcd( uint id )
    {
      TAL_INFO info = get_TAL_INFO( id ) ;

      if (info == null) 
        return -1 ;

	  return (int)info.alcd ;
    }

    public int set_ceid_on( uint id, uint ceid_on )
    {
      TAL_INFO info = get_TAL_INFO( id ) ;
      if (info == null) return -1 ;

      info.ceid_on = ceid_on ;
      return 0 ;
    }

    public uint get_ceid_on( uint id )
    {
      TAL_INFO info = get_TAL_INFO( id ) ;
      // An unknown id yields uint.MaxValue, the same value a record holds when it has no on-event.
      if (info == null) return uint.MaxValue ;

      return info.ceid_on ;
    }

    public int set_ceid_off( uint id, uint ceid_off )
    {
      TAL_INFO info = get_TAL_INFO( id ) ;
      if (info == null) return -1 ;

      info.ceid_off = ceid_off ;
      return 0 ;
    }

    public uint get_ceid_off( uint id )
    {
      TAL_INFO info = get_TAL_INFO( id ) ;
      if (info == null) return uint.MaxValue ;

      return info.ceid_off ;
    }

    public int set_enabled( uint id, int enabled )
    {
      TAL_INFO info = get_TAL_INFO( id ) ;
      if (info == null) return -1 ;

      // Any nonzero value is stored as 1 (5 becomes 1), so this setter leaves enabled at 0 or 1.
      if ( enabled != 0 ) enabled = 1 ;
      info.enabled = enabled ;
      return 0 ;
    }

    public int get_enabled( uint id )
    {
      TAL_INFO info = get_TAL_INFO( id ) ;
      if (info == null) return -1 ;

      return info.enabled ;
    }

    public int get_id_count()
    {
      return id_count ;
    }

    public int get_id_list( uint[] list_buff, int max_buff )
    {
      int count ;
      // Walks slots 0 to id_count-1 in slot order and stops at max_buff. For example, id_count 5
      // and max_buff 3 fill three entries and return 3. The buffer must hold at least the returned
      // count.
      for ( count = 0 ; count < id_count ; count++ )
      {
        if ( count >= max_buff ) break ;
        list_buff[count] = al_info_tab[count].alid ;
      }
      return count ;
    }

    public int get_name_list( string[] name_buff, int max_buff )
    {
      int count ;
      for ( count = 0 ; count < id_count ; count++ )
      {
        if ( count >= max_buff ) break ;
        name_buff[count] = al_info_tab[count].name ;
      }
      return count ;
    }

    /// <summary>
    /// Same slot walk as get_id_list, filling ids and names in step for the same slots.
    /// </summary>
    public int get_id_name_list( uint[] list_buff, string[] name_buff, int max_buff )
    {
      int count ;
      for ( count = 0 ; count < id_count ; count++ )
      {
        if ( count >= max_buff ) break ;
        list_buff[count]  = al_info_tab[count].alid ;
        name_buff[count] = al_info_tab[count].name ;
      }
      return count ;
    }

    /// <summary>
    /// Finds only names registered in hash_tab. On a miss, id is left unchanged and -1 is returned.
    /// </summary>
    public int get_id_by_name( string al_name, ref uint id )
    {
      int x = 0 ;
      if ( hash_tab.get_name_x( al_name, ref x ) )
      {
        id = al_info_tab[x].alid ;
        return 0 ;
      }
      
      return -1 ;
    }

    public string get_name( uint id )
    {
      TAL_INFO info = get_TAL_INFO( id ) ;
      if ( info == null )
      {
        return "" ;
      }
      return info.name ;
    }

    /// <summary>
    /// For slots 0 to id_count-1, clears each record, removes its hash entry and empties the slot,
    /// then resets the counters. index_id_list is never rewritten, so setting top_ptr back to 0
    /// restores the full free chain.
    /// </summary>
    public void delete_all_id()
    {
      for ( int i = 0 ; i < id_count ; i++ )
      {
        // delete runs before the slot is set to null because it finds the record through hash_tab
        // and al_info_tab.
        delete( alid_list[i] ) ;
        hash_tab.hash_tab_delete( i, alid_list[i] ) ;
        al_info_tab[i] = null ;
      }
      id_count = 0 ;
      top_ptr = 0 ;
      free_count = max_count ;
    }

    /// <summary>
    /// Only resets the record's fields. The slot, its hash entry and id_count stay as they were.
    /// </summary>
    public void delete( uint id )
    {
      var info = get_TAL_INFO( id ) ;
      if ( info != null )
      {
        info.clear() ;  
      }
    }

    /// <summary>
    /// Pads with spaces on the right to EngAPI.config.altx_length; longer strings come back
    /// unchanged. For example, AB with length 5 gives AB followed by three spaces. A null altx
    /// throws.
    /// </summary>
    public static string normalize_altx( string altx )
    {
      string ret = altx.PadRight( EngAPI.config.altx_length ) ;
      return ret ;
    }
  }

  public class TAL_S5F6_INFO
  {
    public uint   alcd ;
    public uint   alid ;
    public string altx ;
    private bool disposed ;

    public TAL_S5F6_INFO()
    { }

    ~TAL_S5F6_INFO()
    {
      Dispose() ;
    }

    public void Dispose()
    {
      if ( ! disposed )
      {
        clear() ;
        GC.SuppressFinalize(this) ;
        disposed = true ;
      }
    }

    public void clear()
    {
      alid = 0 ;
      alcd = 0 ;
      altx = "" ;
    }

    // list += info appends a copy of info's fields (list += x in the programs).
    public static TAL_S5F6_INFO[] operator +( TAL_S5F6_INFO[] list, TAL_S5F6_INFO info )
    {
      // A null list counts as empty, and Array.Resize then creates a one-element array. Each
      // append reallocates, so n appends copy the array n times.
      int n = ( list == null ) ? 0 : list.Length ;
      Array.Resize( ref list, n + 1 ) ;
      list[n] = new TAL_S5F6_INFO() ;
      list[n].alcd = info.alcd ;
      list[n].alid = info.alid ;
      list[n].altx = info.altx ;
      return list ;
    }
  }

  /// <summary>
  /// count equals list.Length after each add_list or clear.
  /// </summary>
  public class TAL_S5F6_LIST
  {
    public int count ;
    public TAL_S5F6_INFO[] list ;
    private bool disposed ;

    public TAL_S5F6_LIST()
    { }

    ~TAL_S5F6_LIST()
    {
      Dispose() ;
    }

    public void Dispose()
    {
      if ( ! disposed )
      {
        clear() ;
        GC.SuppressFinalize(this) ;
        disposed = true ;
      }
    }

    public void clear()
    {
      // Clears each entry, then replaces the array with an empty one so that later add_list calls
      // start from zero.
      for ( int i = 0 ; i < count ; i++ )
      {
        list[i].clear() ;
      }
      count = 0 ;
      list = new TAL_S5F6_INFO[0] ;
    }

    public void add_list( TAL_S5F6_INFO info )
    {
      // A list that was never set starts as an empty array. A new object is stored, so the caller
      // can reuse info afterwards.
      if ( list == null )
      {
        count = 0 ;
        list = new TAL_S5F6_INFO[0] ;
      }

      Array.Resize( ref list, count + 1 ) ;

      list[count] = new TAL_S5F6_INFO() ;
      list[count].alcd = info.alcd ;
      list[count].alid = info.alid ;
      list[count].altx = info.altx ;

      count ++ ;
    }
  }

  public class TAL_S5F3_INFO // ALARM REPORT SETTING INFO
  {
    public int enabled ;
    public int count ;
    public uint[] alid_list ;

    private bool disposed ;

    public TAL_S5F3_INFO()
    { }

    ~TAL_S5F3_INFO()
    {
      Dispose() ;
    }

    public void Dispose()
    {
      if ( ! disposed )
      {
        clear() ;
        disposed = true ;
      }
    }

    public void clear()
    {
      enabled = 0 ;
      count = 0 ;
      alid_list = null ;
    }

    public void add_id( uint alid )
    {
      
      // When count is 0, a fresh array replaces any old one. This also covers alid_list being null
      // after clear; the resize then keeps length 1 for the first id.
      if ( count == 0 )
      {
        alid_list = new uint[1] ; 
      }
      Array.Resize( ref alid_list, count + 1 ) ;
      alid_list[count] = alid ;
      count ++ ;
    }

    // id += alid appends alid through add_id; id itself stands for this object.
    public TAL_S5F3_INFO id { get { return this ; } set { } }
    public static TAL_S5F3_INFO operator +( TAL_S5F3_INFO info, uint alid ) { info.add_id( alid ) ; return info ; }

    /// <summary>
    /// Deep-copies the id array. Returns -1 when src is null; dst must be non-null. When src.count
    /// is 0, dst.alid_list keeps its old contents while dst.count becomes 0.
    /// </summary>
    static public int copy( ref TAL_S5F3_INFO dst, TAL_S5F3_INFO src )
    {
      if ( src == null )  return -1 ;
      
      dst.enabled = src.enabled ;
      dst.count   = src.count ;
      if ( src.count > 0 )
      {
        dst.alid_list = new uint[ src.count ] ;
        for ( int i = 0 ; i < src.count ; i++ )
        {
          dst.alid_list[i] = src.alid_list[i] ;
        }
      }
      return 0 ;
    }
  }

  public class TAL_S5F5_INFO
  {
    public int count ;
    public uint[] alid_list ;

    private bool disposed ;

    public TAL_S5F5_INFO()
    { }

    ~TAL_S5F5_INFO()
    {
      Dispose() ;
    }

    public void Dispose()
    {
      if ( ! disposed )
      {
        clear() ;
        GC.SuppressFinalize(this) ;
        disposed = true ;
      }
    }

    public void clear()
    {
      count = 0 ;
      alid_list = new uint[ 0 ] ;
    }

    /// <summary>
    /// Array.Resize on a null alid_list creates a new array, so ids can be added before clear has
    /// ever run.
    /// </summary>
    public void add_id( uint alid )
    {
      Array.Resize( ref alid_list, count + 1 ) ;
      alid_list[count] = alid ;
      count ++ ;
    }

    // id += alid appends alid through add_id; id itself stands for this object.
    public TAL_S5F5_INFO id { get { return this ; } set { } }
    public static TAL_S5F5_INFO operator +( TAL_S5F5_INFO info, uint alid ) { info.add_id( alid ) ; return info ; }
  }
}
