/*
 * Builds a remote command as a name plus a growing TOBJ_PARA list, where a TYPE_LIST parameter can
 * afterwards receive nested items. add_para records the position of the parameter it just
 * appended, and add_link_data writes only into that parameter. Items must therefore be added right
 * after their list parameter and before the next add_para. TRCMD_ERR_INFO gathers per-parameter
 * acknowledgements as TCP_ACK_INFO entries, each holding a name and an ack code.
 */
using System;

namespace CYVADOR
{
//====================================================================================
    public class TRCMD_INFO
    {
        public  System.String   cmd;
        public  int       count;
        public  TOBJ_PARA[] list;
	    /// <summary>
	    /// Index of the most recently appended parameter, and the only target of add_link_data.
	    /// </summary>
	    int       last_pos;

        bool		disposed;

	    public TRCMD_INFO():base()
	    {
        }

	    public TRCMD_INFO(string cmd):base()
	    {
            set_cmd(cmd);
        }

        ~TRCMD_INFO()
	    {
            Dispose();
        }
        public void Dispose()
	    {
            if(!disposed) 
	        {
                clear(); 
          
                disposed = true;

                GC.SuppressFinalize(this);
     	    }
        }

        public void clear()
	    {
            int     i;

            // Each live parameter is cleared, but list itself is kept; setting count to 0 hides
            // the old entries.
            for(i=0;i<count;i++)
                 list[i].clear();
            cmd = "";
            last_pos = 0;
            count = 0;
        }

	    public void set_cmd(String cmd)
	    {
            this.cmd = cmd;
        }
    
	    public void add_para(String pname, String value)
	    {
            IntPtr  ptr;

            // A null value is sent as an empty ASCII string.
            if(value == null) value = "";
            ptr = PRILAVEL_Malloc.StrToTasmMem(value, 1360);
            add_para(pname, (int)D_FORMAT.TYPE_ASCII, class_str.get_str_byte_length(value), ptr);
            // The buffer from StrToTasmMem is released right after the call; the parameter keeps
            // whatever the TOBJ_PARA constructor made from it.
            PRILAVEL_Malloc.FreeMemory(ptr);

        }

  
	    public void add_para(string pname, int format, int size, IntPtr pval)
	    {
            // Array.Resize also handles a null list, so the first call needs no separate
            // allocation.
            Array.Resize(ref list, count+1); 
            
            list[count] = new TOBJ_PARA(pname, format, size, pval);
            // For a list parameter, size is taken as the item capacity: link_size bounds how many
            // add_link_data calls can succeed.
            if(format == (int)D_FORMAT.TYPE_LIST)
            {
                list[count].val_data.link_case = 1;
                list[count].val_data.link_count = 0;
                list[count].val_data.link_size = size;
            }
            last_pos = count;
            count++;
        }

//------------------------------------------------------------
	    public int add_link_data(string val)
	    {
            int     size;
            IntPtr  ptr;

            if(count <= 0)     return -1;
            size = class_str.get_str_byte_length(val);
            ptr = class_data_lib.set_value_to_ptr(val);
            int ret = add_link_data((int)D_FORMAT.TYPE_ASCII, size, ptr);
            // The temporary buffer from set_value_to_ptr is freed here, once the item has been
            // stored.
            PRILAVEL_Malloc.FreeMemory(ptr);
            return ret;
        }


	    public int add_link_data(int format, int size, IntPtr pval)
	    {
            int        pos;

            if(count <= 0)     return -1;

            // Returns -1 when the last parameter is not a list, or, below, when link_pos has
            // reached link_size. If link_pos starts at 0, a list added with size 2 accepts two
            // items, and a third call returns -1.
            if(list[last_pos].val_data.format != (int)D_FORMAT.TYPE_LIST ) return -1;
            pos = (int)list[last_pos].val_data.link_pos;

            if(pos >= list[last_pos].val_data.link_size)    return -1;

            // link_list grows to link_count+1 while the item is written at link_pos. Both counters
            // advance together below, so the write stays in range as long as they are equal.
            Array.Resize(ref list[last_pos].val_data.link_list, list[last_pos].val_data.link_count+1); 

            list[last_pos].val_data.link_list[pos] = new TDATA_ITEM();
            list[last_pos].val_data.link_list[pos].link_case = 0;
            list[last_pos].val_data.link_list[pos].format = format;
            list[last_pos].val_data.link_list[pos].size = size;
            list[last_pos].val_data.link_list[pos].value = class_data_lib.PtrToFormatData(pval, format, size, 5518);

            list[last_pos].val_data.link_count++;
            list[last_pos].val_data.link_pos++;

            return 0;
        }


        //***********************************************************

        public static int copy(ref TRCMD_INFO dst, TRCMD_INFO src)
	    {
            int	i, err = 0;

            if(src == null) return -1;

            if(dst == null)
                dst = new TRCMD_INFO();
            else
                dst.clear();
             
            dst.cmd = src.cmd;
            dst.count = src.count;

            // dst was cleared or created above, so its parameters are rebuilt from scratch by
            // TOBJ_PARA.copy. last_pos is not copied, so add_link_data on the copy targets entry
            // 0.
            if(src.count > 0)
            {
                dst.list = new TOBJ_PARA[src.count];
                for(i=0;i<src.count;i++)
                {
                    dst.list[i] = new TOBJ_PARA();
                    TOBJ_PARA.copy(ref dst.list[i], src.list[i]);
                }
            }
            return err;
        }

    }
 
//====================================================================================

    public class TRCMD_ERR_INFO:IDisposable
	{
        public  int         hc_ack;
        public  int         err_count;
        public  TCP_ACK_INFO[]    err_list;
        bool disposed;

	    public TRCMD_ERR_INFO():base()
	    {
        }


	    public TRCMD_ERR_INFO(int hc_ack):base()
	    {
            this.hc_ack = hc_ack;
        }

        ~TRCMD_ERR_INFO()
	    {
            Dispose();
        }
        public void Dispose()
	    {
            if(!disposed) 
	        {
                clear(); 
          
                disposed = true;

                GC.SuppressFinalize(this);
     	    }
        }

        public void clear()
	    {
            err_list = null;
            err_count = 0;
            hc_ack = 0;
        }

	    public void add_err(string name, int ack)
	    {
            // err_list grows by one slot for each acknowledgement, and err_count is the number of
            // live entries.
            if(err_count == 0) err_list = new TCP_ACK_INFO[1];
            else               Array.Resize(ref err_list, err_count+1);
        
            err_list[err_count] = new TCP_ACK_INFO(name, ack);
		    err_count++;
        }

        //***********************************************************

	    public static int copy(ref TCP_ACK_INFO dst, TCP_ACK_INFO src)
	    {
            // Copies one TCP_ACK_INFO, creating dst when it is null; returns -1 for a null source.
            if(src == null) return -1;

            if(dst == null) dst = new TCP_ACK_INFO();
            dst.cp_name = src.cp_name;
            dst.cp_ack = src.cp_ack;

			return 0;
        }

    }

//= class PRJ external ================================================================

    public class TCP_ACK_INFO:IDisposable
    {
        public  string    cp_name;
        public  int       cp_ack;

        bool disposed;

	    public TCP_ACK_INFO():base()
	    {
        }

	    public TCP_ACK_INFO(string name, int ack):base()
	    {
            cp_name = name;
		    cp_ack = ack;
        }

        ~TCP_ACK_INFO()
	    {
            Dispose();
        }
        public void Dispose()
	    {
            if(!disposed) 
	        {
                clear(); 
          
                disposed = true;
                GC.SuppressFinalize(this);
     	    }
        }

        public void clear()
	    {
            cp_name = null;
            cp_ack = 0;
        }
    }

}
