/*
 * Holds one attribute of an action record, identified by an index into class_CACT_TAB. It can
 * carry a list of lotid and substid string pairs in TCACT_CONTENT and a list of slot numbers in
 * TCACT_SLOT_INFO. Both lists grow by one entry per add call. The static copy methods give dst its
 * own new arrays, so later adds on one side don't show on the other.
 */
using System;

namespace CYVADOR
{
	public class TCACT_ATTR : IDisposable
	{
		public string attrid;
		public int attr_index;
		public string objtype;
		public string objid;
		public int capacity;
		public int car_access_status;
		public int id_status;
		public string location;
		public int map_status;
		public int subst_count;
		public int slot_count;	/* maximum number of valid slots within the range -1 to maximum(max_size,512)-1, inclusive. */
		public string usage;
		public TCACT_CONTENT content_map;
		public TCACT_SLOT_INFO slot_map;

		private bool disposed;

		public TCACT_ATTR()
		{

		}

		public TCACT_ATTR(int attr_index)
		{
			this.attr_index = attr_index;
            attrid = class_CACT_TAB.get_cact_attrid_name(attr_index);
		}

		public TCACT_ATTR(int attr_index, int slot_count)
		{
			this.attr_index = attr_index;
			attrid = class_CACT_TAB.get_cact_attrid_name(attr_index);
			this.slot_count = slot_count;
			// Only this constructor creates slot_map; the others leave both maps null until
			// set_slot_map or set_cact_content is called.
			slot_map = new TCACT_SLOT_INFO();
		}

		~TCACT_ATTR()
		{
			Dispose();
		}

		public void Dispose()
		{
			if(disposed) {
				clear();
				disposed = false;
			}
		}


		public void clear()
		{
	    	attrid = "";
	    	attr_index = 0;
	    	objtype = "";
	    	objid = "";
	    	// capacity is reset to the configured kcar_capacity, not to 0.
	    	capacity = EngAPI.config.kcar_capacity;
	    	car_access_status = 0;
	    	id_status = 0;
	    	location = "";
	    	map_status = 0;
	    	subst_count = 0;
	    	usage = "";

			// The map objects are kept; only their contents are emptied.
			if(content_map != null)
				content_map.clear();

			if(slot_map != null)
				slot_map.clear();
		}

		public int set_attr_index(int index)
		{
			// attrid is written before the check, so a rejected index leaves attrid empty while
			// attr_index keeps its old value.
			attrid = class_CACT_TAB.get_cact_attrid_name(index);
			if(attrid == "")
				return -1;
			attr_index = index;
			return 0;
		}

		public int set_cact_content(TCACT_CONTENT content)
		{
			if(content == null)
				return -1;
			if(content_map != null)
				content_map.clear();
			else
				content_map = new TCACT_CONTENT();
			TCACT_CONTENT.copy(ref content_map, content);
			return 0;
		}

		public int set_slot_map(TCACT_SLOT_INFO sinfo)
		{
			if(sinfo == null)
				return -1;
			if(slot_map != null)
				slot_map.clear();
			else
				slot_map = new TCACT_SLOT_INFO();
			TCACT_SLOT_INFO.copy(ref slot_map, sinfo);

			return 0;
		}

		public static int copy(ref TCACT_ATTR dst, TCACT_ATTR src)
		{
			// dst must already exist, because it is not created here. A null map in src leaves
			// dst's map as it was.
			dst.attrid = src.attrid;
			dst.attr_index = src.attr_index;
			dst.objtype = src.objtype;
			dst.objid = src.objid;
			dst.capacity = src.capacity;
			dst.car_access_status= src.car_access_status;
			dst.id_status= src.id_status;
			dst.location= src.location;
			dst.map_status= src.map_status;
			dst.subst_count= src.subst_count;
			dst.slot_count= src.slot_count;
			dst.usage= src.usage;

			if(src.content_map != null) {
				if(dst.content_map == null)
					dst.content_map = new TCACT_CONTENT();
				TCACT_CONTENT.copy(ref dst.content_map, src.content_map);
			}

			if(src.slot_map != null) {
				if(dst.slot_map == null)
					dst.slot_map = new TCACT_SLOT_INFO();
				TCACT_SLOT_INFO.copy(ref dst.slot_map, src.slot_map);
			}

			return 0;
		}
	}

	public class TCACT_CONTENT : IDisposable
	{
		public int count;
		public string[] lotid_list;
		public string[] substid_list;

		bool disposed = false;

		public TCACT_CONTENT()
		{
		}

		~TCACT_CONTENT()
		{
			Dispose();
		}

		public void Dispose()
		{

			if(!disposed) {
				clear();
				disposed = true;
				GC.SuppressFinalize(this);
			}
		}

		public void clear()
		{
			count = 0;
			lotid_list = new string[0];
			substid_list = new string[0];
		}

		public void add_content(string lotid, string substid)
		{
			// Array.Resize on a null array creates one, so this works on a new object; each call
			// copies both arrays into new ones that are one entry longer.
			Array.Resize(ref lotid_list, count+1);
			Array.Resize(ref substid_list, count+1);
			lotid_list[count] = lotid;
			substid_list[count] = substid;
			count++;
		}

		public static int copy(ref TCACT_CONTENT dst, TCACT_CONTENT src)
		{
			int i;

			if(src == null)
				return -1;
			if(dst == null)
				dst = new TCACT_CONTENT();

			dst.count = src.count;			
			// When src is empty, the dst arrays are not replaced.
			if(src.count > 0 ) {
				dst.lotid_list= new string[src.count];
				dst.substid_list = new string[src.count];

				for(i=0; i<src.count; i++) {
					dst.lotid_list[i] = src.lotid_list[i];
					dst.substid_list[i] = src.substid_list[i];
				}
			}

			return 0;
		}
	}

	public class TCACT_SLOT_INFO : IDisposable
	{
		public int count;
		public int[] slot_list;

		private bool disposed;

		public TCACT_SLOT_INFO()
		{
		}

		~TCACT_SLOT_INFO()
		{
			Dispose();
		}

		public void Dispose()
		{
			if(!disposed) {
				clear();
				disposed = true;
			}
		}

		public void clear()
		{
			count = 0;
			slot_list = new int[0];
		}

		public void add_slot(int slotid)
		{
			if(count == 0)
				slot_list = new int[1];
			else
				Array.Resize(ref slot_list, count+1);
			slot_list[count] = slotid;
			count++;
		}

		public static int copy(ref TCACT_SLOT_INFO dst, TCACT_SLOT_INFO src)
		{
			int i;
			if(src == null)
				return -1;

			// Unlike TCACT_CONTENT.copy, this does not create dst when it is null.
			dst.count = src.count;
			if(src.count > 0) {
				dst.slot_list = new int[src.count];
				for(i=0; i<src.count; i++)
					dst.slot_list[i] = src.slot_list[i];
			}
			return 0;
		}
	}

}
