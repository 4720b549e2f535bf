/*
 * Holds parameter and error data in growable arrays. TPORTG_INFO and TPORT_INFO collect TPORT_PARA
 * entries under a group name or a port number. TACCESS_INFO collects port numbers under a mode,
 * and the two error classes collect error entries under an acknowledge code. The add_para,
 * add_port and TACCESS_ERR_INFO.add_err methods grow their array by one slot per call and raise a
 * count, so readers use entries 0 to count-1. TPORT_PARA keeps a native pointer from
 * class_data_lib.PtrToFormatData and frees it through PRILAVEL_Malloc in clear, and the container
 * clear methods call clear on each entry below count.
 */
using System;

using BelviRen;

namespace CYVADOR
{
    /// <summary>
    /// Acknowledge code plus a list of error entries. clear resets both counters and drops the
    /// list, and Dispose runs clear only on its first call.
    /// </summary>
    public class TCACT_ERR_INFO : IDisposable
    {
        public Int32 caack;
        public Int32 err_count;
        public TERR_INFO[] err_list;

        private bool disposed = false;

        public TCACT_ERR_INFO()
        {
            
        }
        ~TCACT_ERR_INFO()
        {
            Dispose();
        }

        public void Dispose()
        {
            if (disposed == false)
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

        public void add_err( Int32 err_code, String err_text)
        {
            if (err_count == 0) err_list = new TERR_INFO[1];
                else Array.Resize(ref err_list, err_count + 1);

        }

    }

    /// <summary>
    /// Named parameter group made of an action string, a group name and count TPORT_PARA entries in
    /// list. Only indices below count are valid.
    /// </summary>
    public class TPORTG_INFO : IDisposable
    {
        public string action;
        public string name;
        public Int32 count;
        public TPORT_PARA[] list;

        private bool disposed = false;

        public TPORTG_INFO() { }
        public TPORTG_INFO(string action, string group_name)
        {
            this.action = action;
            this.name = group_name;
        }
        ~TPORTG_INFO()
        {
            if (disposed == false)
            {
                clear();

                disposed = true;
            }
        }

        /// <summary>
        /// Runs clear only on the first call and then suppresses the finalizer, so the native
        /// values held by the entries are released once.
        /// </summary>
        public void Dispose()
        {
            if (disposed == false)
            {
                clear();

                disposed = true;
                GC.SuppressFinalize(this);
            }
        }

        /// <summary>
        /// Releases each entry's native value before dropping the array. Every index below count is
        /// dereferenced, so count must not exceed the number of non-null entries in list.
        /// </summary>
        public void clear()
        {
            action = "";
            name = "";
            for (Int32 i = 0; i < count; ++i)
            {
                list[i].clear();
            }
            count = 0;
            list = null;
        }

        public void init_set( string action, string group_name)
        {
            this.action = action;
            this.name = group_name;
        }

        /// <summary>
        /// Text overload: a null value is stored as an empty string. The string goes into temporary
        /// native memory and is passed on with format HSMS.ICODE_A and its byte length from
        /// class_str.get_str_byte_length. That memory is freed right after, so the new entry keeps
        /// only what PtrToFormatData returned.
        /// </summary>
        public void add_para(string pname, string value)
        {
            if (value == null) value = "";

            IntPtr p = PRILAVEL_Malloc.StrToTasmMem(value, 3010);
            this.add_para(pname, HSMS.ICODE_A, class_str.get_str_byte_length(value), p);
            PRILAVEL_Malloc.FreeMemory(p);

        }

        /// <summary>
        /// Appends one entry by growing list to count + 1. For example, with two entries the array
        /// is resized to three, the new entry lands at index 2, and count then becomes 3. The
        /// stored value is the result of PtrToFormatData over val, format and size, not val itself.
        /// </summary>
        public void add_para( string pname, Int32 format, Int32 size, IntPtr val)
        {
            if (count == 0)// 최초 한번만 할당
            {
                list = new TPORT_PARA[1];
            }
            else
            {
                Array.Resize<TPORT_PARA>(ref list, count + 1);
            }

            list[count] = new TPORT_PARA();
            list[count].name = pname;
            list[count].format = format;
            list[count].size = size;
            list[count].value = class_data_lib.PtrToFormatData(val, format, size, 5757);

            ++count;
        }

        /// <summary>
        /// Copies src into dst and creates dst through the ref parameter when it is null. Returns
        /// -1 for a null src; otherwise it returns the result of the last element copy, and the
        /// loop stops at the first element that returns a negative value. When src.count is 0 the
        /// loop is skipped and dst.list keeps whatever it held.
        /// </summary>
        public static Int32 copy(ref TPORTG_INFO dst, TPORTG_INFO src)
        {
            Int32 rt = 0;
            if (src == null) return (-1);

            if (dst == null) dst = new TPORTG_INFO();

            dst.action = src.action;
            dst.name = src.name;
            dst.count = src.count;
            if (src.count > 0)
            {
                dst.list = new TPORT_PARA[src.count];
                for (Int32 i = 0; i < src.count; ++i)
                {
                    dst.list[i] = new TPORT_PARA();
                    rt = TPORT_PARA.copy(ref dst.list[i], src.list[i]);
                    if (rt < 0)
                    {
                        break;
                    }
                }
            }

            return (rt);
        }

    }


    /// <summary>
    /// One parameter: a name, a data format code, a size, and a native pointer in value that this
    /// object releases in clear.
    /// </summary>
    public class TPORT_PARA : IDisposable
    {
        public string name;
        public Int32 format;
        public Int32 size;
        public IntPtr value;

        private bool disposed = false;

        public TPORT_PARA() { }
        ~TPORT_PARA()
        {
            Dispose();
        }

        public void Dispose()
        {
            if (disposed == false)
            {
                clear();
                disposed = true;
                GC.SuppressFinalize(this);
            }
        }

        /// <summary>
        /// Frees the native value only when it is set and then zeroes the field, so a later clear
        /// or Dispose does not free the same pointer again.
        /// </summary>
        public void clear()
        {
            this.name = "";
            this.format = 0;
            this.size = 0;
            if (this.value != IntPtr.Zero)
            {
                PRILAVEL_Malloc.FreeMemory(this.value);
                this.value = IntPtr.Zero;
            }
        }

        /// <summary>
        /// Stores the result of PtrToFormatData over val rather than val itself. Call clear first
        /// when reusing an entry that already holds a value, since clear is what releases it.
        /// </summary>
        public void set(string name, Int32 format, Int32 size, IntPtr val)
        {
            this.name = name;
            this.format = format;
            this.size = size;
            this.value = class_data_lib.PtrToFormatData(val, format, size, 5558);
        }

        /// <summary>
        /// Fills dst from src and creates dst when it is null. Name, format and size are assigned
        /// directly, while value comes from PtrToFormatData over src.value, src.format and
        /// src.size. Returns -1 only for a null src.
        /// </summary>
        public static Int32 copy(ref TPORT_PARA dst, TPORT_PARA src)
        {
            if (src == null) return (-1);

            if (dst == null) dst = new TPORT_PARA();

            dst.name = src.name;
            dst.format = src.format;
            dst.size = src.size;
            dst.value = class_data_lib.PtrToFormatData(src.value, src.format, src.size, 5559);
            return (0);
        }
    }

    /// <summary>
    /// Same parameter list as TPORTG_INFO, but keyed by an integer port instead of a group name.
    /// Its add and copy methods follow the same growth and copy rules.
    /// </summary>
    public class TPORT_INFO : IDisposable
    {
        public string action;
        public Int32 port;
        public Int32 count;
        public TPORT_PARA[] list;
        private bool disposed = false;

        public TPORT_INFO() { }
        public TPORT_INFO(string action, Int32 port)
        {
            this.action = action;
            this.port = port;
        }
        ~TPORT_INFO()
        {
            if (disposed == false)
            {
                clear();
                this.disposed = true;
            }
        }

        public void Dispose()
        {
            if (disposed == false)
            {
                clear();
                disposed = true;
            }
        }

        /// <summary>
        /// Releases the native value of each entry below count, then resets action and port and
        /// drops the array.
        /// </summary>
        public void clear()
        {
            action = "";
            port = 0;
            for (Int32 i = 0; i < count; ++i)
            {
                list[i].clear();
            }
            count = 0;
            list = null;
        }

        public void init_set(string action, Int32 port)
        {
            this.action = action;
            this.port = port;
        }

        /// <summary>
        /// A null value becomes an empty string. The temporary native copy made for this call is
        /// freed once the entry has been built from it.
        /// </summary>
        public void add_para(string pname, string value)
        {
            if (value == null) value = "";

            IntPtr p = PRILAVEL_Malloc.StrToTasmMem(value, 3010);
            this.add_para(pname, HSMS.ICODE_A, class_str.get_str_byte_length(value), p);
            PRILAVEL_Malloc.FreeMemory(p);

        }

        public void add_para(string name, Int32 format, Int32 size, IntPtr val)
        {
            if (count == 0)// 최초 한번만 할당
            {
                list = new TPORT_PARA[1];
            }
            else
            {
                Array.Resize<TPORT_PARA>(ref list, count + 1);
            }

            list[count] = new TPORT_PARA();
            list[count].name = name;
            list[count].format = format;
            list[count].size = size;
            list[count].value = class_data_lib.PtrToFormatData(val, format, size, 5660);
            ++count;
        }

        /// <summary>
        /// Returns -1 for a null src, otherwise the result of the last element copy. The loop stops
        /// at the first element whose copy fails.
        /// </summary>
        public static Int32 copy(ref TPORT_INFO dst, TPORT_INFO src)
        {
            Int32 rt = 0;
            if (src == null) return (-1);

            if (dst == null) dst = new TPORT_INFO();

            dst.action = src.action;
            dst.port = src.port;
            dst.count = src.count;
            if (src.count > 0)
            {
                dst.list = new TPORT_PARA[src.count];
                for (Int32 i = 0; i < src.count; ++i)
                {
                    dst.list[i] = new TPORT_PARA();
                    rt = TPORT_PARA.copy(ref dst.list[i], src.list[i]);
                    if (rt < 0)
                    {
                        break;
                    }
                }
            }
            return (rt);
        }

    }

    /// <summary>
    /// Access request made of a mode and count port numbers in list.
    /// </summary>
    public class TACCESS_INFO : IDisposable
    {
        public Int32 mode;
        public Int32 count;
        public Int32[] list;
        private bool disposed = false;

        public TACCESS_INFO() { }
        public TACCESS_INFO(Int32 mode)
        {
            this.mode = mode;
        }
        ~TACCESS_INFO()
        {
            Dispose();
        }

        public void Dispose()
        {
            if (disposed == false)
            {
                clear();
                this.disposed = true;
            }
        }

        public void clear()
        {
            mode = 0;
            count = 0;
            list = null;
        }

        public void set_mode(Int32 mode)
        {
            this.mode = mode;
        }

        /// <summary>
        /// Grows list by one and appends port. Duplicates are kept, since no existing entry is
        /// checked.
        /// </summary>
        public void add_port(Int32 port)
        {
            if (count == 0)// 최초 한번만 할당
            {
                list = new Int32[1];
            }
            else
            {
                Array.Resize<Int32>(ref list, count + 1);
            }

            list[count] = port;
            ++count;
        }

        /// <summary>
        /// Copies mode, count and each port number into a new array. When count is 0, dst.list is
        /// left as it was. Returns -1 only for a null src.
        /// </summary>
        public static Int32 copy(ref TACCESS_INFO dst, TACCESS_INFO src)
        {
            if (src == null) return (-1);

            if (dst == null) dst = new TACCESS_INFO();

            dst.mode = src.mode;
            dst.count = src.count;
            if (src.count > 0)
            {
                dst.list = new Int32[src.count];
                for (Int32 i = 0; i < src.count; ++i)
                {
                    dst.list[i] = src.list[i];

                }
            }
            return (0);
        }

    }

    /// <summary>
    /// Acknowledge code plus per-port error entries, which are appended with add_err.
    /// </summary>
    public class TACCESS_ERR_INFO : IDisposable
    {
        public Int32 caack;
        public Int32 err_count;
        public TACCESS_ERR_PORT[] err_list;
        public bool disposed = false;

        public TACCESS_ERR_INFO()
        {

        }
        ~TACCESS_ERR_INFO()
        {
            Dispose();
        }

        public void Dispose()
        {
            if (disposed == false)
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

        public void set_ack(Int32 ack)
        {
            caack = ack;
        }
        /// <summary>
        /// Grows err_list by one, fills a new TACCESS_ERR_PORT at index err_count, then increments
        /// err_count. The first call creates a one-element array.
        /// </summary>
        public void add_err(Int32 port, Int32 err_code, String err_text)
        {
            if (err_count == 0)
            {
                err_list = new TACCESS_ERR_PORT[1];
            }
            else
            {
                Array.Resize(ref err_list, err_count + 1);
            }

            err_list[err_count] = new TACCESS_ERR_PORT();
            err_list[err_count].port = port;
            err_list[err_count].errcode = err_code;
            err_list[err_count].errtext = err_text;

            ++err_count;
        }

        /// <summary>
        /// Copies caack and builds a new TACCESS_ERR_PORT for each source entry. The error text
        /// strings are shared, as C# strings are immutable. Returns -1 only for a null src.
        /// </summary>
        public static Int32 copy(ref TACCESS_ERR_INFO dst, TACCESS_ERR_INFO src)
        {
            if (src == null) return (-1);

            if (dst == null) dst = new TACCESS_ERR_INFO();

            dst.caack = src.caack;
            dst.err_count = src.err_count;
            if (src.err_count > 0)
            {
                dst.err_list = new TACCESS_ERR_PORT[src.err_count];
                for (Int32 i = 0; i < src.err_count; ++i)
                {
                    dst.err_list[i] = new TACCESS_ERR_PORT();

                    dst.err_list[i].port = src.err_list[i].port;
                    dst.err_list[i].errcode = src.err_list[i].errcode;
                    dst.err_list[i].errtext = src.err_list[i].errtext;
                }
            }

            return (0);
        }

    }

    /// <summary>
    /// One port's error code and text. clear sets the text to an empty string, not null.
    /// </summary>
    public class TACCESS_ERR_PORT : IDisposable
    {
        public Int32 port;
        public Int32 errcode;
        public String errtext;
        private bool disposed = false;

        public TACCESS_ERR_PORT() { }
        public TACCESS_ERR_PORT(Int32 port, Int32 err_code, String err_text)
        {
            set(port, err_code, err_text);
        }
        ~TACCESS_ERR_PORT()
        {
            Dispose();
        }

        public void Dispose()
        {
            if (disposed == false)
            {
                clear();
                disposed = true;
            }
        }

        public void clear()
        {
            this.port = 0;
            this.errcode = 0;
            this.errtext = "";

        }

        public void set(Int32 port, Int32 err_code, String err_text)
        {
            this.port = port;
            this.errcode = err_code;
            this.errtext = err_text;

        }

    }

}
