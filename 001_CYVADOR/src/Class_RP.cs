/*
 * Holds in-memory records for reports and their variables. TRP_INFO carries a report ID, a name
 * and parallel lists of variable IDs and names. TRP_LIST and TRP_LINK group report IDs with
 * variable ID lists. TRP_CONTENT and TV_CONTENT build a tree of variable values: TRP_CONTENT.copy
 * looks up each of a report's variable IDs through class_V, and setup_V_Linklist recurses through
 * list-format variables to fill nested nodes. Each class clears its fields on Dispose, and a
 * disposed flag makes later calls do nothing; TV_CONTENT.clear also frees native value blocks
 * through DSH_Malloc.
 */
using System;

namespace CYVADOR
{
      public class TRP_INFO : IDisposable
      {
         public int flag;
         public uint rpid;
         public string name;
         public int index;
         public int kn;
         public int v_count;
         public uint[] vid_list;
         public string[] vname_list;
         private bool disposed;

         public TRP_INFO() { }

         /// <summary>
         /// Looks the ID up in EngAPI.M_RP and copies the entry it finds; when no entry is found,
         /// only rpid is set and the name and lists stay null.
         /// </summary>
         public TRP_INFO(uint id)
         {
            rpid = id;
            TRP_INFO mptr = EngAPI.M_RP.get_TRP_INFO(id);
            if (mptr == null) return;
            copy(mptr);
         }

         /// <summary>
         /// Sets only the ID and the index, with no lookup, so name and lists stay null until
         /// something fills them.
         /// </summary>
         public TRP_INFO(uint id, int x)
         {
            rpid = id;
            index = x;
            disposed = false;
         }

         ~TRP_INFO() { Dispose(); }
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
         /// Resets to an empty report using zero-length arrays rather than null, so loops over
         /// v_count or the lists see nothing; flag, index and kn are kept.
         /// </summary>
         public void clear()
         {
            rpid = 0;
            name = "";
            v_count = 0;
            vid_list = new uint[0];
            vname_list = new string[0];
         }

         /// <summary>
         /// Deep-copies the ID, name and variable lists into new arrays sized by src_info.v_count,
         /// and returns -1 only for a null source; flag is not copied. A null or shorter vname_list
         /// leaves the missing names null: v_count 3 with two names gives a null third name.
         /// </summary>
         public int copy(TRP_INFO src_info)
         {
            if (src_info == null) return (-1);

            this.rpid = src_info.rpid;
            this.name = src_info.name;

            this.v_count = src_info.v_count;

            this.vid_list = new uint[src_info.v_count];
            this.vname_list = new string[src_info.v_count];
            for (int n = 0; n < src_info.v_count; n++)
            {
               this.vid_list[n] = src_info.vid_list[n];
               if ((src_info.vname_list != null) && (n < src_info.vname_list.Length))
               {
                  this.vname_list[n] = src_info.vname_list[n];
               }
            }
            return (0);
         }

         /// <summary>
         /// Does the same deep copy into an existing dst_info and also carries flag; the ref is
         /// never reassigned. Both arguments must be non-null, and src_info.vname_list must hold at
         /// least v_count names.
         /// </summary>
         public static int copy(ref TRP_INFO dst_info, TRP_INFO src_info)
         {
            if ((dst_info == null) || (src_info == null)) return (-1);

            dst_info.rpid = src_info.rpid;
            dst_info.name = src_info.name;
            dst_info.flag = src_info.flag;

            dst_info.v_count = src_info.v_count;

            dst_info.vid_list = new uint[src_info.v_count];
            dst_info.vname_list = new string[src_info.v_count];
            for (int n = 0; n < src_info.v_count; n++)
            {
               dst_info.vid_list[n] = src_info.vid_list[n];
               dst_info.vname_list[n] = src_info.vname_list[n];
            }
            return (0);
         }
      }

   /// <summary>
   /// Holds count and an array of TRP_LINK entries; clear resets both to empty without disposing
   /// the links.
   /// </summary>
   public class TRP_LIST : IDisposable
    {
        public int count;
        public TRP_LINK[] rp_list;

        private bool disposed;
        public TRP_LIST()
        {

        }

        ~TRP_LIST()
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
            this.count = 0;
            rp_list = new TRP_LINK[0];
        }
    }

   /// <summary>
   /// Holds one report ID with its variable ID list; count is kept apart from vid_list.Length, and
   /// clear empties both.
   /// </summary>
   public class TRP_LINK : IDisposable
    {
        public uint rpid;
        public int count;
        public uint[] vid_list;
        private bool disposed;
        public TRP_LINK()
        {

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
            rpid = 0;
            count = 0;
            vid_list = new uint[0];
        }
    }

   /// <summary>
   /// Value tree for one report: v_list holds v_count top-level TV_CONTENT nodes, which copy fills.
   /// </summary>
   public class TRP_CONTENT : IDisposable
   {
      public uint rpid;

      public int v_count;
      public int kn;
      public TV_CONTENT[] v_list;
      private bool disposed;

      public TRP_CONTENT() { new_up(); }
      public TRP_CONTENT(uint rpid)
      {
         set_rpid(rpid);
         new_up();
      }

      ~TRP_CONTENT() { Dispose(); }
      /// <summary>
      /// Disposes the first v_count nodes and skips null slots, so v_count must not exceed the
      /// length of v_list.
      /// </summary>
      public void Dispose()
      {
         if (!disposed)
         {
            for (int n = 0; n < v_count; n++)
            {
               if (v_list[n] != null) v_list[n].Dispose();
            }
            v_count = 0;
            GC.SuppressFinalize(this);
            disposed = true;
         }
      }
      //=============================================
      void new_up()
      {
      }

      /// <summary>
      /// Clears each node's memory but keeps the node objects and the v_list array; only v_count
      /// drops to 0.
      /// </summary>
      public void clear()
      {
         for (int n = 0; n < v_count; n++)
         {
            if (v_list[n] != null)
            {
               v_list[n].clear();
            }
         }//)
         v_count = 0;
      }

      /// <summary>
      /// Clears the current content before the ID changes, so values from the previous report are
      /// released first.
      /// </summary>
      public void set_rpid(uint rpid)
      {
         clear();
         this.rpid = rpid;
      }

      /// <summary>
      /// Fills rinfo through copy. rinfo must already exist: a null reference returns -1 instead of
      /// creating a new instance.
      /// </summary>
      public int get_content(ref TRP_CONTENT rinfo)
      {
         if (rinfo == null)
         {
            return (-1);
         }

         int ret = TRP_CONTENT.copy(ref rinfo, this);
         return ret;
      }

      /*
       * converty host v_list to class_V basic data list
       * */
      public static int copy(ref TRP_CONTENT dst, TRP_CONTENT src)
      {
         // Builds dst from src's variable IDs only: it looks up each src.v_list[n].vid in class_V
         // for format and asize, then setup_V_Linklist fills the value or the child list. A null
         // dst is replaced by a new instance; any other dst is cleared first. The first unknown
         // vid or failed child stops the loop with -1, which leaves later v_list slots null while
         // v_count still equals src.v_count.
         int ret = 0;
         if (dst == null)
         {
            dst = new TRP_CONTENT();
         }
         else
         {
            dst.clear();
         }

         int count = dst.v_count = src.v_count;

         dst.v_list = new TV_CONTENT[count];

         for (int n = 0; n < count; n++)
         {
            TV_INFO tv_info = class_V.get_TV_INFO(src.v_list[n].vid);
            if (tv_info == null)
            {
               ret = (-1);
               break;
            }

            dst.v_list[n] = new TV_CONTENT();
            dst.v_list[n].vid = tv_info.vid;
            dst.v_list[n].format = tv_info.format;
            dst.v_list[n].size = tv_info.asize;

            ret = setup_V_Linklist(ref dst.v_list[n], dst.v_list[n].vid);
            if (ret < 0) break;
         }//)for

         return (ret);
      }

      /*
       * basic v_content -> setup link v to basic v_content
       * */
      public static int setup_V_Linklist(ref TV_CONTENT vc_info, uint vid)
      {
         // Fills one node from the TV_INFO for vid. A scalar gets asize and a converted copy of
         // the value. A list reads its child count from tv_info.value, writes that count into
         // tv_info.count, and recurses for each entry of link_vid_list. For example, a list whose
         // value holds 2 gets two child nodes, each set up from its own vid. Returns -1 when any
         // vid along the way is unknown, and no further children are set up.
         int ret = 0;
         TV_INFO tv_info = class_V.get_TV_INFO(vid);
         if (tv_info == null) return (-1);

         int fmt = vc_info.format = tv_info.format;
         if (fmt != HsmsFmt.FMT_LIST)
         {
            vc_info.size = tv_info.asize;
            vc_info.value = class_data_lib.PtrToFormatData(tv_info.value, fmt, vc_info.size, 5540);
         }
         else
         {
            int v_count = tv_info.count = class_data_lib.IntPtr_to_i32(tv_info.value);
            vc_info.link_list = new TV_CONTENT[v_count];
            for (int n = 0; n < v_count; n++)
            {
               vc_info.link_list[n] = new TV_CONTENT();
               ret = TRP_CONTENT.setup_V_Linklist(ref vc_info.link_list[n], tv_info.link_vid_list[n]);
               if (ret < 0) break;
            }//)
         }
         return (ret);
      }//)V_list
   }

   /// <summary>
   /// One node of the value tree: value points to native memory for scalar formats, and link_list
   /// holds child nodes for FMT_LIST.
   /// </summary>
   public class TV_CONTENT : IDisposable
   {
      public uint vid;
      public int format;
      public int size;
      public IntPtr value;
      public int count;
      public TV_CONTENT[] link_list;
      private bool disposed = false;
      public TV_CONTENT() { }

      ~TV_CONTENT()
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
      //(/)Dispose

      public void clear()
      {
         // For a scalar, frees value through DSH_Malloc and zeroes the pointer, so a second clear
         // does not free it again. For a list, clears up to count children, stops at the first
         // null entry, and keeps the link_list array.
         if (format != HsmsFmt.FMT_LIST)
         {
            if (value != IntPtr.Zero)
            {
               DSH_Malloc.FreeMemory(value);
               value = IntPtr.Zero;
            }
         }
         else
         {
            if (count > 0)
            {
               for (int n = 0; n < count; n++)
               {
                  if ((link_list == null) || (link_list[n] == null)) break;

                  link_list[n].clear();
               }
            }
         }
         vid = 0;
         format = size = 0;
      }
   }
}
