/*
 * Keeps per-project command and error records as plain fields with arrays that grow by one slot,
 * plus deep-copy helpers. TPRJ_CMD_INFO owns its parameter values in unmanaged memory: add_para
 * stores the pointer returned by class_data_lib.PtrToFormatData, and clear releases each one
 * through PRILAVEL_Malloc.FreeMemory, whether it is reached directly, from Dispose or from the
 * finalizer. TMPRJ_ERR_INFO keeps its error code and text pairs inside a TERR_INFO_LIST, and
 * TPRJ_ERR_INFO keeps them in its own array. Each static copy returns -1 for a null source and
 * otherwise fills, or creates, the destination passed by ref.
 */
using System;

namespace CYVADOR
{
    /// <summary>
    /// Holds one job id, one command and a parameter list. Each parameter value sits in unmanaged
    /// memory from PRILAVEL_Malloc, and clear and Dispose hand it back.
    /// </summary>
    public class TPRJ_CMD_INFO:IDisposable
    {
        public  string    prjid;
        public  string    cmd;
        public  int       cmd_index;
        /// <summary>
        /// count, not list.Length, bounds the live entries: clear sets count to 0 but keeps the old
        /// array.
        /// </summary>
        public  int       count;
        public  TCMD_PARA[] list;
	    bool      disposed;

	    public TPRJ_CMD_INFO():base()
	    {
        }

        public TPRJ_CMD_INFO(string id, string cmd):base()
	    {
            set(id, cmd);
        }


        /// <summary>
        /// Runs Dispose so unmanaged parameter memory is released even when Dispose was never
        /// called; the disposed flag makes any later run do nothing.
        /// </summary>
        ~TPRJ_CMD_INFO()
	    {
            Dispose();
        }
        public void Dispose()
	    {
            if(!disposed) 
	        {
                clear(); 
          
                disposed = true;

                // Suppressing finalization after clear stops the finalizer from running clear a
                // second time.
                GC.SuppressFinalize(this);
     	    }
        }

        public void clear()
	    {
            int     i;

            prjid = null;
            cmd = null;

            // Only entries below count are visited; an entry whose cpval is already IntPtr.Zero
            // keeps its format and size.
            for(i=0;i<count;i++)
            {
            	list[i].cpname = null;
                if(list[i].cpval != System.IntPtr.Zero)
	            {
                    PRILAVEL_Malloc.FreeMemory(list[i].cpval);
                    list[i].cpval = System.IntPtr.Zero;
                    list[i].cpval_fmt = 0;
                    list[i].cpval_size = 0;
                }
            }
            count = 0;
        }

	    public void set(string id, string cmd)
	    {
            prjid = id;
	        this.cmd = cmd;
        }

	    public void add_para(string pname, int fmt, int size, System.IntPtr val)
	    {
            // Grows list by exactly one slot per call, so adding n parameters reallocates n times;
            // the first call after clear starts a fresh one-slot array.
            if(count == 0) list = new TCMD_PARA[1];
            else	       Array.Resize(ref list, count+1);
            list[count] = new TCMD_PARA();
            list[count].cpname = pname;
            list[count].cpval_fmt = fmt;
            list[count].cpval_size = size;
            // The stored pointer is whatever PtrToFormatData returns for val, and that stored
            // pointer, not val, is what clear later frees.
            list[count].cpval = class_data_lib.PtrToFormatData(val, fmt, size, 5531);
            count++;
        }

	    public void add_para(string pname, string val)
	    {
            IntPtr  ptr;

            // The string is placed in unmanaged memory and recorded as TYPE_ASCII, with its byte
            // length from class_str rather than its character count.
            ptr = PRILAVEL_Malloc.StrToTasmMem(val, 31012);
            add_para(pname, (int)D_FORMAT.TYPE_ASCII, class_str.get_str_byte_length(val), ptr);
        }


        //***********************************************************

        public static int copy(ref TPRJ_CMD_INFO dst_info, TPRJ_CMD_INFO src_info)
	    {
            int	i, err = 0;

            // A null source yields -1 and leaves dst_info untouched; every other path returns 0.
            if(src_info == null) return -1;

            // An existing destination is cleared first, which frees its old parameter memory
            // before the new values are written.
            if(dst_info != null) dst_info.clear();
            else				 dst_info = new  TPRJ_CMD_INFO();

            dst_info.prjid = src_info.prjid;
            dst_info.cmd_index = src_info.cmd_index;
            dst_info.cmd = src_info.cmd;

            // When the source has no parameters, the destination keeps count 0 and whatever array
            // clear left behind.
            if(src_info.count > 0 && src_info.list != null)
            {
                dst_info.list = new TCMD_PARA[src_info.count];
                dst_info.count = src_info.count;
                for(i=0;i<src_info.count;i++)
                {
                    // A null source slot leaves the matching destination slot null, while count
                    // still includes it.
                    if(src_info.list[i] != null)
                    {
                        dst_info.list[i] = new TCMD_PARA();
                        TCMD_PARA.copy(ref dst_info.list[i], src_info.list[i]);
                    }
                    
                }
            }
            return err;
        }

    }

//===========================================================

    public class TMPRJ_ERR_INFO:IDisposable
    {
        public  int         prj_count;
        public  string[]    prj_list;
        public  bool        acka;
        public  int         err_count;
        public  TERR_INFO_LIST     err_list;
	    bool disposed;

	    public TMPRJ_ERR_INFO():base()
	    {
        }


	    public TMPRJ_ERR_INFO(bool ack):base()
	    {
            acka = ack;
        }

        ~TMPRJ_ERR_INFO()
	    {
            Dispose();
        }
        public void Dispose()
	    {
            if(!disposed) 
	        {
                clear(); 
          
                GC.SuppressFinalize(this);

                disposed = true;
     	    }
        }

        public void clear()
	    {
            prj_count = 0;
            prj_list = null;
            acka = false;
            err_count = 0;
			err_list = null;
        }

	    public void set(string[] prj_list, int prj_count, bool acka)
	    {
            this.prj_count = prj_count;
            // The existing prj_list is reused when it is long enough. For example, a length-5
            // array set with prj_count 3 keeps its old entries at indexes 3 and 4. The passed
            // array must hold at least prj_count items.
            if(prj_count > 0 && (this.prj_list == null || this.prj_list.Length < prj_count))
                this.prj_list = new string[prj_count];
            for(int i=0;i<prj_count;i++)
             {
                this.prj_list[i] = prj_list[i];
             }
            this.acka = acka;
        }
    
	    public int add_err(int errcode, string errtext)
	    {
            if(err_list == null) err_list = new TERR_INFO_LIST(); 
	    	// The count that grows here is err_list.err_count, mirrored in err_count. Array.Resize on a null array
	    	// creates a new one, so the first call works on a fresh container.
	    	Array.Resize(ref err_list.err_list, err_list.err_count+1); 
            err_list.err_list[err_list.err_count] = new TERR_INFO();
            err_list.err_list[err_list.err_count].errcode = errcode;
            err_list.err_list[err_list.err_count].errtext = errtext;
            err_list.err_count++;
            err_count = err_list.err_count;

            return 0;
        }

        //***********************************************************

	    public static int copy(ref TMPRJ_ERR_INFO dst_info, TMPRJ_ERR_INFO src_info)
	    {
            int	i;

            if(src_info == null) return -1;

            if(dst_info == null)
                dst_info = new TMPRJ_ERR_INFO();
            dst_info.prj_count = src_info.prj_count;

            // With prj_count 0, the destination's prj_list is not replaced, and prj_count alone
            // marks it as empty.
            if(src_info.prj_count > 0) 
            {
                dst_info.prj_list = new string[src_info.prj_count];
                for(i=0;i<src_info.prj_count;i++)
                    dst_info.prj_list[i] = src_info.prj_list[i];
            }

            dst_info.acka = src_info.acka;
            dst_info.err_count = src_info.err_count;
           
            // err_list is copied only when err_count is positive; otherwise the destination keeps
            // its previous list.
            if(src_info.err_count > 0)
            {
                dst_info.err_list = new TERR_INFO_LIST();
				TERR_INFO_LIST.copy(ref dst_info.err_list, src_info.err_list);
            }

            return 0;
        }

    }

//===============================================================
    public class TPRJ_ERR_INFO:IDisposable
	{
        public string    prjid;
        public bool      acka;
        public int       err_count;
        public TERR_INFO[] err_list;
	    bool disposed;

	    public TPRJ_ERR_INFO():base()
	    {
        }


	    public TPRJ_ERR_INFO(bool ack):base()
	    {
            acka = ack;
        }

        ~TPRJ_ERR_INFO()
	    {
            Dispose();
        }
        public void Dispose()
	    {
            if(!disposed) 
	        {
                clear(); 
          
                GC.SuppressFinalize(this);

                disposed = true;
     	    }
        }

        public void clear()
	    {
            prjid = null;
            acka = false;
            err_count = 0;
			err_list = null;
        }

	    public void set(string prjid, bool acka)
	    {
            this.prjid = prjid;
            this.acka = acka;
        }
    
	    public void add_err(int err_code, string err_text)
	    {
            // A zero err_count always starts a fresh one-slot array, which drops any array left
            // behind by clear.
            if(err_count == 0) err_list = new TERR_INFO[1]; 
	    	else               Array.Resize(ref err_list, err_count+1); 
            err_list[err_count] = new TERR_INFO();
            err_list[err_count].errcode = err_code;
            err_list[err_count].errtext = err_text;
            err_count++;
        }

        //***********************************************************

	    public static int copy(ref TPRJ_ERR_INFO dst_info, TPRJ_ERR_INFO src_info)
	    {
            int	i;

            if(src_info == null) return -1;

            if(dst_info == null)
                dst_info = new TPRJ_ERR_INFO();
            dst_info.prjid = src_info.prjid;
            dst_info.acka = src_info.acka;
            dst_info.err_count = src_info.err_count;
           
            if(src_info.err_count > 0)
            {
                // Destination slots start out null, and each one is passed by ref to
                // TERR_INFO.copy together with the matching source entry.
                dst_info.err_list = new TERR_INFO[src_info.err_count];
                for(i=0;i<src_info.err_count;i++)
                {
                    TERR_INFO.copy(ref dst_info.err_list[i], src_info.err_list[i]);
                }
            }

            return 0;
        }

    }

}
