/*
 * Stores collection-event links as grow-by-one arrays and builds nested content trees from them.
 * TCE_LIST keeps its own copies of TCE_LINK objects, and each TCE_LINK holds a ceid and a list of
 * rp IDs. TCE_CONTENT.get_content reads a TCE_INFO and builds a TRP_INFO for each rp ID and a
 * TV_INFO for each vid. It converts each raw value through class_data_lib.PtrToFormatData and
 * follows list-format values down through set_v_content. Each class pairs a count with an array,
 * and its add and copy methods keep the count equal to the number of filled entries.
 */
using System;


namespace CYVADOR{
    //--------------------------------------------------------------------------
    // TCE_LIST      :: CE ID LIST contains CE links
    //--------------------------------------------------------------------------
    public class TCE_LIST : IDisposable{

        /// <summary>
        /// Lets Dispose run clear only once, whether the caller or the finalizer calls it first.
        /// </summary>
        private bool disposed = false;

        //Fields
        public Int32 count;
        public TCE_LINK[] ce_list;

        //Constructor
        public TCE_LIST(){
        }

        //Destructor
        ~TCE_LIST(){
            Dispose();
        }

        //Implement IDisposable
        public void Dispose(){
            if (!this.disposed){
                this.clear();
                this.disposed = true;
            }
        }

        public void clear() {
            this.count    = 0;
            // After clear or Dispose, ce_list is an empty array rather than null, so
            // ce_list.Length is 0.
            this.ce_list  = new TCE_LINK[0];
        }

        /// <summary>
        /// Each stored entry is a fresh TCE_LINK filled by TCE_LINK.copy, so later changes to the
        /// caller's link or its rp_list do not reach the list.
        /// </summary>
        public void add_ce_link(TCE_LINK link) {
            // With count 2, for example, Array.Resize copies both entries into a three-slot array,
            // the new link goes to index 2 and count becomes 3; a count of 0 starts a one-slot
            // array instead.
            if (this.count == 0) {
                this.ce_list = new TCE_LINK[1];
            } else {
                Array.Resize(ref this.ce_list, this.count + 1);
            }
            this.ce_list[this.count] = new TCE_LINK();
            TCE_LINK.copy(ref this.ce_list[this.count], link);
            this.count++;
            return;
        }

        /// <summary>
        /// Returns -1 and leaves dst alone when src is null; passing dst by ref lets a null dst
        /// come back as a new list.
        /// </summary>
        public static Int32 copy(ref TCE_LIST dst, TCE_LIST src){
            if (src == null)
                return (-1);
            if (dst == null)
                dst = new TCE_LIST();
            dst.count = src.count;
            // When src is empty only count is set to 0, and dst.ce_list keeps whatever array it
            // already had.
            if (src.count > 0) {
                dst.ce_list = new TCE_LINK[src.count];
                for (int i = 0; i < src.count; i++) {
                    dst.ce_list[i] = new TCE_LINK();
                    TCE_LINK.copy(ref dst.ce_list[i], src.ce_list[i]);
                }
            }
            return (0);
        }
    }


    //--------------------------------------------------------------------------
    // TCE_LINK      :: CE ID LINK contains RP ID LIST
    //--------------------------------------------------------------------------
    public class TCE_LINK : IDisposable{

        private bool disposed = false;

        //Fields
        public UInt32    ceid;
        /// <summary>
        /// Counts the filled entries of rp_list, which add_rpid grows one slot at a time.
        /// </summary>
        public Int32     rp_count;
        public UInt32[]  rp_list;

        //Constructor
        public TCE_LINK(){
        }

        public TCE_LINK(UInt32 ceid) {
            this.ceid = ceid;
        }

        //Destructor
        ~TCE_LINK(){
            Dispose();
        }

        //Implement IDisposable
        public void Dispose(){
            if (!this.disposed){
                this.clear();
                this.disposed = true;
            }
        }

        public void clear() {
            this.ceid = 0;
            this.rp_count  = 0;
            this.rp_list   = new UInt32[0];
        }

        /// <summary>
        /// Grows the array the same way as add_ce_link: three earlier IDs mean a resize to four
        /// slots, with rpid stored at index 3.
        /// </summary>
        public void add_rpid(UInt32 rpid) {
            if (this.rp_count == 0)
                this.rp_list = new UInt32[1];
            else
                Array.Resize(ref this.rp_list, this.rp_count + 1);
            this.rp_list[this.rp_count] = rpid;
            this.rp_count++;
            return;
            }

        // rpid += id appends id through add_rpid; rpid itself stands for this object.
        public TCE_LINK rpid { get { return this; } set { } }
        /// <summary>
        /// The operator changes the left operand in place and returns that same object, so link + 5
        /// appends 5 to link itself rather than to a copy.
        /// </summary>
        public static TCE_LINK operator +(TCE_LINK link, UInt32 rpid) { link.add_rpid(rpid); return link; }

        /// <summary>
        /// Returns 1 on a null src; otherwise it copies ceid and makes a new rp_list array, so the
        /// two links share no array.
        /// </summary>
        public static Int32 copy(ref TCE_LINK dst, TCE_LINK src){
            if (src == null)
                return (1);
            if (dst == null)
                dst = new TCE_LINK();
            dst.ceid = src.ceid;
            dst.rp_count = src.rp_count;
            if (src.rp_count > 0){
                dst.rp_list = new UInt32[src.rp_count];
                for (int i = 0; i < src.rp_count; i++) {
                    dst.rp_list[i] = src.rp_list[i];
                }
            }
            return (0);
        }
    }


    //--------------------------------------------------------------------------
    // TCE_CONTENT      :: CE Content provide RP Content LIST
    //--------------------------------------------------------------------------
    public class TCE_CONTENT : IDisposable{

        private bool disposed = false;

        //Fields
        public UInt32        ceid;
        public Int32         rp_count;
        public TRP_CONTENT[] rp_list;

        //Constructor
        public TCE_CONTENT(){
        }

        //Destructor
        ~TCE_CONTENT(){
            Dispose();
        }

        //Implement IDisposable
        public void Dispose(){
            if (!this.disposed){
                this.clear();
                this.disposed = true;
            }
        }

        /// <summary>
        /// Clears each of the first rp_count entries before dropping the array, so rp_count must
        /// not exceed rp_list's length.
        /// </summary>
        public void clear() {
            this.ceid     = 0;
            if (this.rp_list != null) {
                for (int i = 0; i < this.rp_count; i++) {
                    this.rp_list[i].clear();
                    this.rp_list[i] = null;
                }
            }
            this.rp_list = null;
            this.rp_count = 0;
        }

        /// <summary>
        /// Returns -1 when cinfo is null; otherwise it rebuilds cinfo and returns 0 or the last
        /// status from set_v_content.
        /// </summary>
        public Int32 get_content(TCE_INFO ce_info, ref TCE_CONTENT cinfo) {
            if (cinfo == null)
                return (-1);
            Int32 stat = 0;
            // Clearing first throws away any earlier rp_list, so calling it again replaces results
            // rather than adding to them.
            cinfo.clear();
            cinfo.ceid = ce_info.ceid;
            // The count comes from ce_info, whose rpid_list holds that many IDs (cinfo may be
            // this object, as the demos call it).
            Int32 rp_count = cinfo.rp_count = ce_info.rp_count;
            if (rp_count > 0) {
                cinfo.rp_list = new TRP_CONTENT[rp_count];
                for (Int32 i = 0; i < rp_count; i++) {
                    cinfo.rp_list[i] = new TRP_CONTENT();
                    // For an ce_info with rp_count 2, this builds two TRP_CONTENT entries, each
                    // sized by the v_count that its TRP_INFO reports.
                    cinfo.rp_list[i].rpid = ce_info.rpid_list[i];
                    TRP_INFO rpinfo = new TRP_INFO(ce_info.rpid_list[i]);
                    Int32 V_count = cinfo.rp_list[i].v_count = rpinfo.v_count;
                    cinfo.rp_list[i].v_list = new TV_CONTENT[V_count];
                    for (Int32 j = 0; j < V_count; j++) {
                        UInt32 vid = rpinfo.vid_list[j];
                        cinfo.rp_list[i].v_list[j] = new TV_CONTENT();
                        TV_INFO vinfo = new TV_INFO(vid);
                        cinfo.rp_list[i].v_list[j].vid = vid;
                        cinfo.rp_list[i].v_list[j].format = vinfo.format;
                        cinfo.rp_list[i].v_list[j].size = vinfo.asize;
                        cinfo.rp_list[i].v_list[j].value = class_data_lib.PtrToFormatData(
                            vinfo.value, vinfo.format, vinfo.asize, 35546
                        );
                        // A value in list format gets a link_list of child values, filled by
                        // recursion.
                        if (vinfo.format == HSMS.ICODE_L) {
                            stat = this.set_v_content(ref cinfo.rp_list[i].v_list[j], vinfo);
                            if (stat < 0) {
                                // break leaves only the loop over this rp entry's values, and the
                                // outer loop goes on with the next rp ID.
                                break;
                            }
                        }
                    }
                }
            }
            return (stat);
        }

        /// <summary>
        /// Fills cinfo.link_list from vinfo.link_vid_list and calls itself for each child in list
        /// format, so the depth of recursion follows how deeply the lists nest.
        /// </summary>
        private Int32 set_v_content(ref TV_CONTENT cinfo, TV_INFO vinfo) {
            Int32 stat = 0;
            Int32 link_v_count = cinfo.count = vinfo.link_v_count;
            cinfo.link_list = new TV_CONTENT[link_v_count];
            for (Int32 i = 0; i < link_v_count; i++) {
                UInt32 vid = vinfo.link_vid_list[i];
                TV_INFO link_vinfo = new TV_INFO(vid);
                cinfo.link_list[i] = new TV_CONTENT();
                cinfo.link_list[i].vid = link_vinfo.vid;
                cinfo.link_list[i].format = link_vinfo.format;
                cinfo.link_list[i].size = link_vinfo.asize;
                cinfo.link_list[i].value = class_data_lib.PtrToFormatData(
                    link_vinfo.value, link_vinfo.format, link_vinfo.asize, 35547
                );
                if (link_vinfo.format == HSMS.ICODE_L) {
                    stat = this.set_v_content(ref cinfo.link_list[i], link_vinfo);
                    if (stat < 0) {
                        break;
                    }
                }
            }
            // Returns 0 when no child is a list, or else the status of the last recursive call
            // made.
            return (stat);
        }
    }
}
