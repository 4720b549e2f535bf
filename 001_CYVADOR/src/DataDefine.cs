/*
 * Holds the record types for transfer jobs, port groups, ports, access requests and error replies,
 * plus a fixed-size table of trace records keyed by string id. Each add method grows its array by
 * one element through Array.Resize, and a separate count field tracks the used length. Each static
 * copy builds new arrays for a non-empty source and copies them element by element. Port parameter
 * values are native pointers that TPORT_PARA.clear releases through DSH_Malloc.FreeMemory.
 * class_TRACE maps ids to slot indices through a hash table and keeps unused slots on a linked
 * free list, guarded by one static monitor lock.
 */
using CYVADOR;
using System;

namespace CYVADOR
{
    /// <summary>
    /// One transfer job: an action kept both as a name and as a class_CACT_TAB index, a carrier id,
    /// a port, and a growable list of attribute records.
    /// </summary>
    public class TCACT_INFO : IDisposable
    {
        /// <summary>
        /// caxfer job : action
        /// </summary>
        public String action; 
        /// <summary>
        /// The constructors and setters keep this in step with action through class_CACT_TAB
        /// lookups, so the two name the same table entry.
        /// </summary>
        public int action_index;
        /// <summary>
        /// caxfer job : carid
        /// </summary>
        public String carid;
        /// <summary>
        /// caxfer job : port
        /// </summary>
        public int port;
        /// <summary>
        /// Used length of attr_list. add_attr and copy keep it equal to the array length, and clear
        /// resets both.
        /// </summary>
        public int attr_count;
        public TCACT_ATTR[] attr_list;

        private bool disposed; 

        public TCACT_INFO() { }
        /// <summary>
        /// Derives the action name from the index. An index the table does not know leaves whatever
        /// name get_cact_action_name returns for it.
        /// </summary>
        public TCACT_INFO(int action_index, String carid, int port)
        {
            this.action_index = action_index;
            this.carid = carid;
            this.port = port;
            action = class_CACT_TAB.get_cact_action_name(action_index);
        }
        /// <summary>
        /// Derives the index from the name. Unlike set_action, it stores whatever index the lookup
        /// returns without checking it.
        /// </summary>
        public TCACT_INFO(String action, String carid, int port)
        {
            this.action = action;
            action_index = class_CACT_TAB.get_cact_action_index(action);
            this.carid = carid;
            this.port = port;
        }
        /// <summary>
        /// The finalizer routes through Dispose, which clears the fields.
        /// </summary>
        ~TCACT_INFO() { Dispose(); }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();

                disposed = false;
            }
        }
        /// <summary>
        /// Resets to empty strings and zeros and drops the attribute array. Because attr_list
        /// becomes null, the next add_attr starts over with a one-element array.
        /// </summary>
        public void clear()
        {
            action = "";
            action_index = 0;
            carid = "";
            port = 0;
            attr_count = 0;
            attr_list = null;
        }
        /// <summary>
        /// Returns 0 on success and -1 when the table yields an empty name for index. On failure
        /// action has already been overwritten with that empty name, while action_index keeps its
        /// old value.
        /// </summary>
        public int set_action_index(int index)
        {
            action = class_CACT_TAB.get_cact_action_name(index);
            if (action == "")
                return -1;
            action_index = index;
            return 0;
        }
        /// <summary>
        /// Returns the looked-up index (0 or more) on success and -1 otherwise, and it changes
        /// nothing on failure. For example, if the table maps the name to 2, both fields are set
        /// and the call returns 2.
        /// </summary>
        public int set_action(String action_name)
        {
            int index = class_CACT_TAB.get_cact_action_index(action_name);
            if (index < 0)
                return -1;
            this.action = action_name;
            action_index = index;
            return index;
        }
        public void set_carid(String carid) { this.carid = carid; }
        public void set_port(int port) { this.port = port; }
        /// <summary>
        /// Appends a copy rather than the caller's object, so later edits to attr_info do not reach
        /// the list. With attr_count 2, the array is resized to 3, slot 2 gets the copy and the
        /// count becomes 3. A null argument returns -1 and adds nothing.
        /// </summary>
        public int add_attr(TCACT_ATTR attr_info)
        {
            if (attr_info == null) return -1;
            if (attr_list == null)
                attr_list = new TCACT_ATTR[1];
            else
                Array.Resize(ref attr_list, attr_count + 1);
            attr_list[attr_count] = new TCACT_ATTR();
            // TCACT_ATTR.copy needs an existing destination, so the element is created on the line
            // before.
            TCACT_ATTR.copy(ref attr_list[attr_count], attr_info);
            attr_count++;
            return 0;
        }
        /// <summary>
        /// Returns -1 for a null source. It creates dst when it is null, and the ref parameter
        /// hands that object back to the caller. attr_list is replaced only when the source has
        /// attributes; for an empty source, attr_count becomes 0 but dst keeps its previous array.
        /// </summary>
        public static int copy(ref TCACT_INFO dst, TCACT_INFO src)
        {
            int ret = 0;

            if (src == null)
                return -1;
            if (dst == null)
                dst = new TCACT_INFO();
            dst.action = src.action;
            dst.action_index = src.action_index;
            dst.carid = src.carid;
            dst.port = src.port;
            dst.attr_count = src.attr_count;
            if (src.attr_count > 0)
            {
                dst.attr_list = new TCACT_ATTR[src.attr_count];
                for (int i = 0; i < src.attr_count; i++)
                {
                    dst.attr_list[i] = new TCACT_ATTR();
                    ret = TCACT_ATTR.copy(ref dst.attr_list[i], src.attr_list[i]);
                    // Stops at the first attribute whose copy fails and returns that code.
                    // TCACT_ATTR.copy as written always returns 0, so in practice every entry is
                    // copied.
                    if (ret < 0) break;
                }
            }
            return ret;
        }
    }
    /// <summary>
    /// One attribute of a transfer job. Scalar fields describe the object and its state, and two
    /// optional sub-records hold the lot/substrate content list and the slot list.
    /// </summary>
    public class TCACT_ATTR : IDisposable
    {
        /// <summary>
        /// ATTRID
        /// </summary>
        public String attrid;
        /// <summary>
        /// ATTR.index -> to get ATTRID list.
        /// </summary>
        public int attr_index;
        /// <summary>
        /// CAXFER - ATTR - OBJTYPE
        /// </summary>
        public String objtype;
        /// <summary>
        /// CAXFER - ATTR - OBJID
        /// </summary>
        public String objid;
        /// <summary>
        /// CAXFER - ATTR - CAPACITY
        /// </summary>
        public int capacity;
        /// <summary>
        /// CAXFER - ATTR - CARACCESSSTATUS
        /// </summary>
        public int car_access_status;
        /// <summary>
        /// CAXFER - ATTR - IDSTATUS
        /// </summary>
        public int id_status;
        /// <summary>
        /// CAXFER - ATTR - LOCATION
        /// </summary>
        public String location;
        /// <summary>
        /// CAXFER - ATTR - MAP_STATUS
        /// </summary>
        public int map_status;
        /// <summary>
        /// CAXFER - ATTR - SUBST_COUNT
        /// </summary>
        public int subst_count;
        /// <summary>
        /// CAXFER - ATTR - SLOT_COUNT
        /// </summary>
        public int slot_count;
        /// <summary>
        /// CAXFER - ATTR - USAGE
        /// </summary>
        public String usage;
        /// <summary>
        /// LotID/SubstID content list
        /// </summary>
        public TCACT_CONTENT content_map;
        /// <summary>
        /// slot list
        /// </summary>
        public TCACT_SLOT_INFO slot_map;

        private bool disposed;

        public TCACT_ATTR() { }
        /// <summary>
        /// Like set_attr_index, but it stores the index even when the name lookup fails.
        /// </summary>
        public TCACT_ATTR(int attr_index)
        {
            this.attr_index = attr_index;
            attrid = class_CACT_TAB.get_cact_attrid_name(attr_index);
        }
        /// <summary>
        /// slot_count records the expected number of slots. slot_map starts empty and is filled
        /// later through add_slot or the += operator.
        /// </summary>
        public TCACT_ATTR(int attr_index, int slot_count)
        {
            this.attr_index = attr_index;
            attrid = class_CACT_TAB.get_cact_attrid_name(attr_index);
            this.slot_count = slot_count;
            /* 建立 slot 地圖，用來記錄每個 slot 的項料 */
            slot_map = new TCACT_SLOT_INFO();
        }
        /// <summary>
        /// The finalizer calls Dispose.
        /// </summary>
        ~TCACT_ATTR() { Dispose(); }
        public void Dispose()
        {
            if (disposed)
            {
                clear();
                disposed = false;
            }
        }
        /// <summary>
        /// Resets the fields, but capacity goes back to the configured default
        /// EngAPI.config.kcar_capacity rather than zero. slot_count is not reset. Existing content
        /// and slot maps are emptied in place and stay attached.
        /// </summary>
        public void clear()
        {
            attrid = "";
            attr_index = 0;
            objtype = "";
            objid = "";
            capacity = EngAPI.config.kcar_capacity;
            car_access_status = 0;
            id_status = 0;
            location = "";
            map_status = 0;
            subst_count = 0;
            usage = "";
            if (content_map != null) content_map.clear();
            if (slot_map != null) slot_map.clear();
        }
        /// <summary>
        /// Returns 0 on success and -1 when the name lookup is empty. As in
        /// TCACT_INFO.set_action_index, attrid is overwritten even on failure.
        /// </summary>
        public int set_attr_index(int index)
        {
            attrid = class_CACT_TAB.get_cact_attrid_name(index);
            if (attrid == "")
                return -1;
            attr_index = index;
            return 0;
        }
        /// <summary>
        /// Replaces the current content with a copy of content, reusing the existing map object
        /// when there is one. A null argument returns -1 and leaves the map untouched.
        /// </summary>
        public int set_cact_content(TCACT_CONTENT content)
        {
            if (content == null) return -1;
            if (content_map != null)
                content_map.clear();
            else
                content_map = new TCACT_CONTENT();
            TCACT_CONTENT.copy(ref content_map, content);
            return 0;
        }
        /// <summary>
        /// Same pattern as set_cact_content, applied to the slot list.
        /// </summary>
        public int set_slot_map(TCACT_SLOT_INFO sinfo)
        {
            if (sinfo == null) return -1;
            if (slot_map != null)
                slot_map.clear();
            else
                slot_map = new TCACT_SLOT_INFO();
            TCACT_SLOT_INFO.copy(ref slot_map, sinfo);
            return 0;
        }
        /// <summary>
        /// dst must already exist, because it is dereferenced without a check; add_attr and
        /// TCACT_INFO.copy create it first. Nested maps are copied only when the source has them,
        /// so a destination map is kept when the source map is null. Always returns 0.
        /// </summary>
        public static int copy(ref TCACT_ATTR dst, TCACT_ATTR src)
        {
            dst.attrid = src.attrid;
            dst.attr_index = src.attr_index;
            dst.objtype = src.objtype;
            dst.objid = src.objid;
            dst.capacity = src.capacity;
            dst.car_access_status = src.car_access_status;
            dst.id_status = src.id_status;
            dst.location = src.location;
            dst.map_status = src.map_status;
            dst.subst_count = src.subst_count;
            dst.slot_count = src.slot_count;
            dst.usage = src.usage;
            if (src.content_map != null)
            {
                if (dst.content_map == null)
                    dst.content_map = new TCACT_CONTENT();
                TCACT_CONTENT.copy(ref dst.content_map, src.content_map);
            }
            if (src.slot_map != null)
            {
                if (dst.slot_map == null)
                    dst.slot_map = new TCACT_SLOT_INFO();
                TCACT_SLOT_INFO.copy(ref dst.slot_map, src.slot_map);
            }
            return 0;
        }
    }
    /// <summary>
    /// Two parallel arrays indexed together: entry i pairs lotid_list[i] with substid_list[i].
    /// count is their shared used length.
    /// </summary>
    public class TCACT_CONTENT : IDisposable
    {
        public int count;
        public String[] lotid_list;
        public String[] substid_list;

        private bool disposed;

        public TCACT_CONTENT() { }
        ~TCACT_CONTENT()
        {
            Dispose();
        }
        /// <summary>
        /// Suppresses finalization once cleared, so the finalizer does not repeat the work.
        /// </summary>
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
                GC.SuppressFinalize(this);
            }
        }
        /// <summary>
        /// Replaces the arrays with empty ones instead of null, so later code can read their Length
        /// safely. add_content resizes them.
        /// </summary>
        public void clear()
        {
            count = 0;
            lotid_list = new String[0];
            substid_list = new String[0];
        }
        /// <summary>
        /// Array.Resize on a null array creates a new one, so this also works on a freshly
        /// constructed object. Starting from count 0, both arrays become length 1, the pair is
        /// stored at index 0, and count becomes 1.
        /// </summary>
        public void add_content(String lotid, String substid)
        {
            Array.Resize(ref lotid_list, count + 1);
            Array.Resize(ref substid_list, count + 1);
            lotid_list[count] = lotid;
            substid_list[count] = substid;
            count++;
        }
        /// <summary>
        /// Returns -1 for a null source and creates dst when it is null. For an empty source only
        /// count is copied, so dst keeps its old arrays with count 0.
        /// </summary>
        public static int copy(ref TCACT_CONTENT dst, TCACT_CONTENT src)
        {
            if (src == null)
                return -1;

            if (dst == null)
                dst = new TCACT_CONTENT();
            dst.count = src.count;
            if (src.count > 0)
            {
                dst.lotid_list = new String[src.count];
                dst.substid_list = new String[src.count];
                for (int i = 0; i < src.count; i++)
                {
                    dst.lotid_list[i] = src.lotid_list[i];
                    dst.substid_list[i] = src.substid_list[i];
                }
            }
            return 0;
        }
    }
    /// <summary>
    /// Ordered list of slot ids with a used-length count. It can be filled through add_slot or with
    /// the += operator via the slot property.
    /// </summary>
    public class TCACT_SLOT_INFO : IDisposable
    {
        public int count;
        public int[] slot_list;

        private bool disposed;

        public TCACT_SLOT_INFO() { }
        ~TCACT_SLOT_INFO()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
            }
        }
        public void clear()
        {
            count = 0;
            slot_list = new int[0];
        }
        /// <summary>
        /// Allocates a fresh one-element array when count is 0, even if an array already exists.
        /// Otherwise it grows by one; for example, count 3 becomes an array of 4 holding slotid at
        /// index 3.
        /// </summary>
        public void add_slot(int slotid)
        {
            if (count == 0)
                slot_list = new int[1];
            else
                Array.Resize(ref slot_list, count + 1);
            slot_list[count] = slotid;
            count++;
        }
        /// <summary>
        /// slot += n appends n through add_slot; slot itself stands for this object.
        /// </summary>
        public TCACT_SLOT_INFO slot { get { return this; } set { } }
        /// <summary>
        /// Mutates and returns the left operand itself, so info.slot += 7 appends 7. The empty
        /// setter of slot then receives the same instance, which leaves nothing to store.
        /// </summary>
        public static TCACT_SLOT_INFO operator +(TCACT_SLOT_INFO info, int slotid) { info.add_slot(slotid); return info; }
        /// <summary>
        /// TCACT_SLOT_INFO 的 COPY
        /// </summary>
        public static int copy(ref TCACT_SLOT_INFO dst, TCACT_SLOT_INFO src)
        {
            // dst must be non-null here, since it is dereferenced without a check. For an empty
            // source only count is set, and any old slot_list on dst remains.
            if (src == null) return -1;
            dst.count = src.count;
            if (src.count > 0)
            {
                dst.slot_list = new int[src.count];
                for (int i = 0; i < src.count; i++)
                    dst.slot_list[i] = src.slot_list[i];
            }
            return 0;
        }
    }
    /// <summary>
    /// Error reply: an acknowledge code plus a growable list of TERR_INFO code/text pairs.
    /// </summary>
    public class TCACT_ERR_INFO : IDisposable
    {
        public int caack;
        public int err_count;
        public TERR_INFO[] err_list;

        private bool disposed;

        public TCACT_ERR_INFO() { }
        ~TCACT_ERR_INFO()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
            }
        }
        public void clear()
        {
            caack = 0;
            err_count = 0;
            err_list = null;
        }
        /// <summary>
        /// The post-increment in the last assignment advances err_count only after the new entry's
        /// text is stored. The entry is therefore complete before the count covers it.
        /// </summary>
        public void add_err(int err_code, String err_text)
        {
            if (err_count == 0)
                err_list = new TERR_INFO[1];
            else
                Array.Resize(ref err_list, err_count + 1);
            err_list[err_count] = new TERR_INFO();
            err_list[err_count].errcode = err_code;
            err_list[err_count++].errtext = err_text;
        }
    }
    /// <summary>
    /// A named group of parameters for one action. Each parameter is a TPORT_PARA holding a native
    /// value buffer, which clear must release.
    /// </summary>
    public class TPORTG_INFO : IDisposable
    {
        public String action;
        public String name;
        public int count;
        public TPORT_PARA[] list;

        private bool disposed;

        public TPORTG_INFO() { }
        public TPORTG_INFO(String action, String group_name)
        {
            this.action = action;
            name = group_name;
        }
        /// <summary>
        /// Clears directly rather than through Dispose. It still releases each parameter's native
        /// buffer through clear.
        /// </summary>
        ~TPORTG_INFO()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
            }
        }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
                GC.SuppressFinalize(this);
            }
        }
        public void clear()
        {
            action = "";
            name = "";
            // Each entry is cleared before the array is dropped, so the native value pointers are
            // freed rather than left behind.
            for (int i = 0; i < count; i++)
                list[i].clear();
            count = 0;
            list = null;
        }
        public void init_set(String action, String group_name)
        {
            this.action = action;
            this.name = group_name;
        }
        /// <summary>
        /// Null is treated as an empty string. The text is placed in a temporary native buffer and
        /// added with format HSMS.ICODE_A, using the byte length from class_str.get_str_byte_length
        /// rather than the character count. The temporary buffer is freed straight after, so the
        /// entry keeps only what PtrToFormatData returned.
        /// </summary>
        public void add_para(String pname, String value)
        {
            IntPtr strptr;
            if (value == null)
                value = "";
            strptr = DSH_Malloc.StrToTasmMem(value, 3010);
            add_para(pname, HSMS.ICODE_A, class_str.get_str_byte_length(value), strptr);
            DSH_Malloc.FreeMemory(strptr);
        }
        /// <summary>
        /// Appends one parameter. Its value is produced by class_data_lib.PtrToFormatData from val,
        /// format and size rather than by storing val itself.
        /// </summary>
        public void add_para(String pname, int format, int size, IntPtr val)
        {
            if (count == 0)
                list = new TPORT_PARA[1];
            else
                Array.Resize(ref list, count + 1);
            list[count] = new TPORT_PARA();
            list[count].name = pname;
            list[count].format = format;
            list[count].size = size;
            list[count].value = class_data_lib.PtrToFormatData(val, format, size, 5757);
            count++;

        }
        /// <summary>
        /// Same shape as TCACT_INFO.copy: -1 for a null source, dst created when null, and the list
        /// rebuilt only when the source has entries. Each parameter is copied through
        /// TPORT_PARA.copy, stopping at the first failure.
        /// </summary>
        public static int copy(ref TPORTG_INFO dst, TPORTG_INFO src)
        {
            int ret = 0;

            if (src == null)
                return -1;
            if (dst == null)
                dst = new TPORTG_INFO();
            dst.action = src.action;
            dst.name = src.name;
            dst.count = src.count;
            if (src.count > 0)
            {
                dst.list = new TPORT_PARA[src.count];
                for (int i = 0; i < src.count; i++)
                {
                    dst.list[i] = new TPORT_PARA();
                    ret = TPORT_PARA.copy(ref dst.list[i], src.list[i]);
                    if (ret < 0) break;
                }
            }
            return ret;
        }
    }
    /// <summary>
    /// One named parameter with a format code, a byte size and a native value pointer that this
    /// object frees in clear.
    /// </summary>
    public class TPORT_PARA : IDisposable
    {
        public String name;
        public int format;
        public int size;
        public IntPtr value;

        private bool disposed;

        public TPORT_PARA() { }
        ~TPORT_PARA()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
                GC.SuppressFinalize(this);
            }
        }
        public void clear()
        {
            name = "";
            format = 0;
            size = 0;
            // The zero check plus resetting to IntPtr.Zero ensure the pointer is passed to
            // FreeMemory at most once. This holds even when clear is reached again through Dispose
            // or the finalizer.
            if (value != IntPtr.Zero)
            {
                DSH_Malloc.FreeMemory(value);
                value = IntPtr.Zero;
            }
        }
        public void set(String name, int format, int size, IntPtr val)
        {
            this.name = name;
            this.format = format;
            this.size = size;
            value = class_data_lib.PtrToFormatData(val, format, size, 5558);
        }
        /// <summary>
        /// Builds dst.value through PtrToFormatData from the source pointer instead of assigning
        /// the pointer. Returns -1 for a null source and creates dst when it is null.
        /// </summary>
        public static int copy(ref TPORT_PARA dst, TPORT_PARA src)
        {
            if (src == null)
                return -1;

            if (dst == null)
                dst = new TPORT_PARA();
            dst.name = src.name;
            dst.format = src.format;
            dst.size = src.size;
            dst.value = class_data_lib.PtrToFormatData(src.value, src.format, src.size, 5559);
            return 0;
        }
    }
    /// <summary>
    /// Same parameter-list structure as TPORTG_INFO, but keyed by a port number instead of a group
    /// name.
    /// </summary>
    public class TPORT_INFO : IDisposable
    {
        public String action;
        public int port;
        public int count;
        public TPORT_PARA[] list;

        private bool disposed;

        public TPORT_INFO() { }
        public TPORT_INFO(String action, int port)
        {
            this.action = action;
            this.port = port;
        }
        ~TPORT_INFO()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
            }
        }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
            }
        }
        public void clear()
        {
            action = "";
            port = 0;
            // Frees each parameter's native buffer before dropping the list, as in
            // TPORTG_INFO.clear.
            for (int i = 0; i < count; i++)
                list[i].clear();
            count = 0;
            list = null;
        }
        public void init_set(String action, int port)
        {
            this.action = action;
            this.port = port;
        }
        /// <summary>
        /// Same conversion as TPORTG_INFO.add_para: null becomes empty text, the temporary native
        /// copy is sized by byte length, and that copy is freed after the entry is built.
        /// </summary>
        public void add_para(String pname, String value)
        {
            IntPtr strptr;
            if (value == null)
                value = "";
            strptr = DSH_Malloc.StrToTasmMem(value, 3010);
            add_para(pname, HSMS.ICODE_A, class_str.get_str_byte_length(value), strptr);
            DSH_Malloc.FreeMemory(strptr);
        }
        public void add_para(String name, int format, int size, IntPtr val)
        {
            if (count == 0) list = new TPORT_PARA[1];
            else Array.Resize(ref list, count + 1);
            list[count] = new TPORT_PARA();
            list[count].name = name;
            list[count].format = format;
            list[count].size = size;

            list[count].value = class_data_lib.PtrToFormatData(val, format, size, 5660);
            count++;

        }
        /// <summary>
        /// Returns -1 for a null source and creates dst when it is null. The list is rebuilt only
        /// for a non-empty source, and copying stops at the first TPORT_PARA.copy failure.
        /// </summary>
        public static int copy(ref TPORT_INFO dst, TPORT_INFO src)
        {
            int ret = 0;

            if (src == null)
                return -1;
            if (dst == null)
                dst = new TPORT_INFO();
            dst.action = src.action;
            dst.port = src.port;
            dst.count = src.count;
            if (src.count > 0)
            {
                dst.list = new TPORT_PARA[src.count];
                for (int i = 0; i < src.count; i++)
                {
                    dst.list[i] = new TPORT_PARA();
                    ret = TPORT_PARA.copy(ref dst.list[i], src.list[i]);
                    if (ret < 0) break;
                }
            }
            return ret;
        }
    }
    /// <summary>
    /// An access mode plus a growable list of port numbers. Ports can be added through add_port or
    /// with port += n.
    /// </summary>
    public class TACCESS_INFO : IDisposable
    {
        public int mode;
        public int count;
        public int[] list;

        private bool disposed;

        public TACCESS_INFO() { }
        public TACCESS_INFO(int mode)
        {
            this.mode = mode;
        }
        ~TACCESS_INFO()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
            }
        }
        public void clear()
        {
            mode = 0;
            count = 0;
            list = null;
        }
        public void set_mode(int mode)
        {
            this.mode = mode;
        }
        /// <summary>
        /// Starting empty, adding ports 1 then 3 gives list {1, 3} with count 2. A count of 0
        /// always starts a new one-element array.
        /// </summary>
        public void add_port(int port)
        {
            if (count == 0)
                list = new int[1];
            else
                Array.Resize(ref list, count + 1);
            list[count++] = port;
        }
        /// <summary>
        /// port += n appends n through add_port; port itself stands for this object.
        /// </summary>
        public TACCESS_INFO port { get { return this; } set { } }
        /// <summary>
        /// Appends in place and returns the same instance, which is why the empty setter of port is
        /// enough for +=.
        /// </summary>
        public static TACCESS_INFO operator +(TACCESS_INFO info, int port) { info.add_port(port); return info; }
        /// <summary>
        /// -1 for a null source. The port array is copied only when the source has ports; otherwise
        /// dst keeps its old array with count 0.
        /// </summary>
        public static int copy(ref TACCESS_INFO dst, TACCESS_INFO src)
        {
            if (src == null)
                return -1;
            if (dst == null)
                dst = new TACCESS_INFO();
            dst.mode = src.mode;
            dst.count = src.count;
            if (src.count > 0)
            {
                dst.list = new int[src.count];
                for (int i = 0; i < src.count; i++)
                    dst.list[i] = src.list[i];
            }
            return 0;
        }
    }
    /// <summary>
    /// Access error reply: an acknowledge code plus per-port error entries.
    /// </summary>
    public class TACCESS_ERR_INFO : IDisposable
    {
        public int caack;
        public int err_count;
        public TACCESS_ERR_PORT[] err_list;

        public bool disposed;

        public TACCESS_ERR_INFO() { }
        ~TACCESS_ERR_INFO()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
            }
        }
        public void clear()
        {
            caack = 0;
            err_count = 0;
            err_list = null;
        }
        public void set_ack(int ack)
        {
            caack = ack;
        }
        /// <summary>
        /// Entries are appended in call order, so err_list[i] is the i-th reported error. The count
        /// advances in the last assignment, after the text is stored.
        /// </summary>
        public void add_err(int port, int err_code, String err_text)
        {
            if (err_count == 0)
                err_list = new TACCESS_ERR_PORT[1];
            else
                Array.Resize(ref err_list, err_count + 1);
            err_list[err_count] = new TACCESS_ERR_PORT();
            err_list[err_count].port = port;
            err_list[err_count].errcode = err_code;
            err_list[err_count++].errtext = err_text;
        }
        /// <summary>
        /// Builds new TACCESS_ERR_PORT objects and copies port, code and text field by field. The
        /// two replies therefore share no entry objects.
        /// </summary>
        public static int copy(ref TACCESS_ERR_INFO dst, TACCESS_ERR_INFO src)
        {
            if (src == null)
                return -1;
            if (dst == null)
                dst = new TACCESS_ERR_INFO();
            dst.caack = src.caack;
            dst.err_count = src.err_count;
            if (src.err_count > 0)
            {
                dst.err_list = new TACCESS_ERR_PORT[src.err_count];
                for (int i = 0; i < src.err_count; i++)
                {
                    dst.err_list[i] = new TACCESS_ERR_PORT();
                    dst.err_list[i].port = src.err_list[i].port;
                    dst.err_list[i].errcode = src.err_list[i].errcode;
                    dst.err_list[i].errtext = src.err_list[i].errtext;
                }
            }
            return 0;
        }
    }
    /// <summary>
    /// A single port's error code and text. It is used as the element type of
    /// TACCESS_ERR_INFO.err_list.
    /// </summary>
    public class TACCESS_ERR_PORT : IDisposable
    {
        public int port;
        public int errcode;
        public String errtext;

        private bool disposed;

        public TACCESS_ERR_PORT() { }
        public TACCESS_ERR_PORT(int port, int err_code, String err_text)
        {
            set(port, err_code, err_text);
        }
        ~TACCESS_ERR_PORT()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
            }
        }
        public void clear()
        {
            port = 0;
            errcode = 0;
            errtext = "";
        }
        public void set(int port, int err_code, String err_text)
        {
            this.port = port;
            errcode = err_code;
            errtext = err_text;
        }
    }

    /// <summary>
    /// Fixed-capacity table of trace records keyed by string id. hash_tab maps an id to a slot
    /// index x; tr_info_tab[x] holds the record and trid_list[x] the id. index_id_list chains the
    /// free slots from top_ptr to bottom_ptr.
    /// </summary>
    public class class_TRACE
    {
        /// <summary>
        /// Static, so one lock serializes access across every class_TRACE instance.
        /// </summary>
        private static object syncObject = new object();

        /// <summary>
        /// Must be paired with rls_mutex on the same thread. Monitor.Enter is reentrant, so set can
        /// call allocate_id while already holding the lock.
        /// </summary>
        public static void get_mutex()
        {
            System.Threading.Monitor.Enter(syncObject);
        }
        public static void rls_mutex()
        {
            System.Threading.Monitor.Exit(syncObject);
        }

        private bool disposed;
        public int max_count;
        public TTRACE_INFO[] tr_info_tab;
        /// <summary>
        /// Head of the free-slot chain: the next index allocate_id hands out.
        /// </summary>
        private int top_ptr;
        /// <summary>
        /// Tail of the free-slot chain. delete links each freed index after it.
        /// </summary>
        private int bottom_ptr;
        private int free_count;
        public int id_count;
        /// <summary>
        /// For a free slot, the entry holds the next free index, and -1 ends the chain.
        /// </summary>
        public int[] index_id_list;            /* 透過搜尋ID 對照陣列 */
        public String[] trid_list;                /* IDINDEX cross ID 對照陣列 */
        public class_hash_string hash_tab;

        /// <summary>
        /// max_id must be at least 1, or the tail assignment indexes -1. With max_id 4,
        /// index_id_list is {1, 2, 3, -1}, top_ptr 0, bottom_ptr 3, and all 4 slots are free.
        /// </summary>
        public class_TRACE(int max_id)
        {
            int i;

            /* 取 TID / TR_INFO_LIST 最大數 */
            max_count = max_id;

            tr_info_tab = new TTRACE_INFO[max_count];

            /* 建立紀錄  ID 對照的空間 */
            hash_tab = new class_hash_string();

            index_id_list = new int[max_count];
            trid_list = new String[max_count];

            for (i = 0; i < max_count - 1; i++)
                index_id_list[i] = i + 1;
            index_id_list[max_count - 1] = -1;
            top_ptr = 0;
            bottom_ptr = max_count - 1;
            id_count = 0;
            free_count = max_count;
        }
        ~class_TRACE()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!disposed)
            {
                /* delete all Trace ID */
                delete_all_id();

                /* 刪除 hash ID table */
                hash_tab.terminate_hash_tab();

                /* 釋放 index 表 (TIDSEL for TR_INFO) */
                index_id_list = new int[0];
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }
        /// <summary>
        /// Returns the slot index for id, or -1 when the hash table does not know it.
        /// </summary>
        public int get_x(String id)
        {
            int x = 0;

            if (hash_tab.get_id_x(id, ref x))
                return x;
            else
                return -1;
        }
        /// <summary>
        /// Returns null for a slot never used and an empty string for a deleted one.
        /// </summary>
        public String get_id(int x)
        {
            return trid_list[x];
        }
        public TTRACE_INFO get_TTRACE_INFO(String id)
        {
            int x = 0;

            if (!hash_tab.get_id_x(id, ref x))
                return null;

            return tr_info_tab[x];
        }
        /// <summary>
        /// Returns 1 when id already exists, after clearing its record in place. Returns -1 when no
        /// slot is free or the hash insert fails; otherwise returns the new slot index. On a fresh
        /// 4-slot table, allocating "A" takes x = 0, moves top_ptr to 1 and leaves 3 free.
        /// </summary>
        public int allocate_id(String id)
        {
            int x = 0;

            TTRACE_INFO trAvail = get_TTRACE_INFO(id);
            if (trAvail != null)
            {
                get_mutex();
                trAvail.clear();
                rls_mutex();
                return 1;
            }
            get_mutex();
            if (free_count == 0)
            {
                rls_mutex();
                return -1;
            }
            x = top_ptr;
            if (hash_tab.put_x_id(x, id) == false)
            {
                x = -1;
            }
            else
            {
                // The head advances along the chain only after the hash insert succeeds, so a
                // failed insert consumes no slot.
                top_ptr = index_id_list[x];
                free_count--;
                id_count++;
                tr_info_tab[x] = new TTRACE_INFO();
                tr_info_tab[x].trid = id;
                trid_list[x] = id;
            }

            rls_mutex();

            return x;
        }
        /// <summary>
        /// Holds the lock across the lookup, any allocation and the copy, so no other thread sees a
        /// half-written record. An existing record is cleared first; a missing id gets a new slot.
        /// Returns -1 only when that allocation fails.
        /// </summary>
        public int set(String id, TTRACE_INFO src_info)
        {
            TTRACE_INFO trInfo;
            get_mutex();
            trInfo = get_TTRACE_INFO(id);
            if (trInfo == null)
            {
                allocate_id(id);
                trInfo = get_TTRACE_INFO(id);
                if (trInfo == null)
                {
                    rls_mutex();
                    return -1;
                }
            }
            else
            {
                /* 釋放該筆舊有的記體體 */
                trInfo.clear();
            }
            trInfo.trid = src_info.trid;
            TTRACE_INFO.copy(ref trInfo, src_info);
            rls_mutex();
            return 0;
        }
        /// <summary>
        /// Copies the record into dst_info under the lock. Returns -1 for an unknown id, otherwise
        /// the result of TTRACE_INFO.copy.
        /// </summary>
        public int get(String id, ref TTRACE_INFO dst_info)
        {
            int ret = 0;
            TTRACE_INFO trInfo;

            get_mutex();
            trInfo = get_TTRACE_INFO(id);
            if (trInfo == null)
                ret = -1;
            else
            {
                ret = TTRACE_INFO.copy(ref dst_info, trInfo);
            }
            rls_mutex();
            return ret;
        }
        /// <summary>
        /// Deletes each occupied slot through delete, so the hash table and free chain stay
        /// consistent. It then replaces the record array and zeroes id_count.
        /// </summary>
        public void delete_all_id()
        {
            for (int i = 0; i < max_count; i++)
            {
                if (tr_info_tab[i] != null)
                {
                    delete(tr_info_tab[i].trid);
                }
            }
            tr_info_tab = new TTRACE_INFO[max_count];
            id_count = 0;
        }
        /// <summary>
        /// Links the freed slot after bottom_ptr. With 3 slots, slots 0 and 1 used and top_ptr =
        /// bottom_ptr = 2, deleting slot 0 sets index_id_list[2] = 0 and index_id_list[0] = -1,
        /// making the chain 2 then 0. When no slot was free, the freed slot also becomes top_ptr.
        /// </summary>
        public void delete(String id)
        {
            TTRACE_INFO trInfo;

            int x = get_x(id);
            if (x == -1) return;
            trInfo = get_TTRACE_INFO(id);
            if (trInfo == null)
                return;
            get_mutex();
            /* 釋放記體體 */
            trInfo.clear();
            tr_info_tab[x] = null;
            hash_tab.hash_tab_delete(x, id);
            index_id_list[bottom_ptr] = x;
            index_id_list[x] = -1;
            trid_list[x] = "";
            bottom_ptr = x;
            if (free_count == 0)
                top_ptr = x;
            free_count++;
            id_count--;
            rls_mutex();
        }
        /// <summary>
        /// Passes the slot index to TraceMonitor: put_end_queue when the record's totsmp is 0,
        /// put_begin_queue otherwise. Returns -1 for an unknown id.
        /// </summary>
        public int enable(String id)
        {
            int ret = 0;

            get_mutex();
            TTRACE_INFO trInfo = get_TTRACE_INFO(id);
            if (trInfo == null)
            {
                ret = -1;
            }
            else
            {
                int x = get_x(id);
                if (x == -1)
                {
                    ret = -1;
                }
                else if (trInfo.totsmp == 0)
                {
                    TraceMonitor.put_end_queue(x);
                }
                else
                {
                    TraceMonitor.put_begin_queue(x);
                }
            }
            rls_mutex();
            return ret;
        }
        /// <summary>
        /// Fills list_buff with up to max_buff ids in slot order and returns how many were written.
        /// list_buff must have room for that many.
        /// </summary>
        public int get_id_list(String[] list_buff, int max_buff)
        {
            int i = 0, n = 0;
            for (; i < max_count; i++)
            {
                if (n >= max_buff) break;
                if (String.IsNullOrEmpty(trid_list[i])) continue;     // a free or deleted slot
                list_buff[n++] = trid_list[i];
            }
            return n;
        }

        /// <summary>
        /// Number of ids currently allocated. allocate_id increments it and delete decrements it.
        /// </summary>
        public int get_id_count()
        {
            return id_count;
        }
    }
}
