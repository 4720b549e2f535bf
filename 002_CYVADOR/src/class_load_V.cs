/*
 * Parses one variable definition out of a byte buffer and registers it with the EC, SV or DV store
 * chosen by cmd. load_v reads sub-commands in sequence from pos up to str_size: a 4-character
 * name, an 8-character field parsed into asize, and for most sub-commands asize bytes of data.
 * Each sub-command fills part of the static v_info record, which limit_ready also reads, so
 * concurrent calls would share one record. Order matters: TYPE sets the format used to parse
 * NOMINAL, MIN, MAX and limit values, a list-format NOMINAL sizes the arrays LINKVNAME fills, and
 * LIMITID opens the slot that LOWERDB and UPPERDB fill.
 */
using System;
using System.Text;
using CYVADOR;

namespace CYVADOR
{
    public class class_load_V
    {
        /// <summary>
        /// Category codes stored in v_info.categ; load_v compares cmd against these same values, so
        /// cmd 0 means EC, 1 means SV and anything else means DV.
        /// </summary>
        private const int CATEG_EC = 0;
        private const int CATEG_SV = 1;
        private const int CATEG_DV = 2;

        /// <summary>
        /// Sub-command indices as returned by class_vconf.identify_sub_cmd; indices not listed here
        /// are accepted but fall to the default case of load_v.
        /// </summary>
        private const int V_NAME = 0;
        private const int V_TYPE = 2;
        private const int V_SIZE = 3;
        private const int V_MIN = 4;
        private const int V_MAX = 5;
        private const int V_NOMINAL = 9;
        private const int V_CENAMES = 19;
        private const int V_UNITS = 26;
        private const int V_LIMITID = 27;
        private const int V_LOWERDB = 28;
        private const int V_UPPERDB = 29;
        private const int V_MAXSIZE = 43;
        private const int V_LINKVNAME = 44;

        /// <summary>
        /// Format codes compared against v_info.format when NOMINAL text is converted.
        /// </summary>
        private const int FMT_L = 0;
        private const int FMT_A = 16;
        private const int FMT_J = 17;

        /// <summary>
        /// Record being built by the current load_v call; it is disposed before load_v returns, on
        /// success and failure alike.
        /// </summary>
        private static TV_INFO v_info;

        public class_load_V()
        {

        }

        /// <summary>
        /// Returns -1 if any sub-command fails or the store rejects the allocation, otherwise the
        /// result of the store's set call. pos is advanced in place, so after a failure it shows
        /// where parsing stopped; vname is only the starting name and is replaced if a NAME
        /// sub-command appears.
        /// </summary>
        public static int load_v(int cmd, string vname, uint id, string cmd_buff, int str_size, byte[] ch_buf, ref int pos, ref string err_cmt)
        {
            int ret, j, k;
            IntPtr wkptr;
            int asize=0;
            string str0;
            int l = 0;
            bool bad;

            v_info= new TV_INFO(id);
            v_info.vid = id;
            v_info.name = vname;

            if (cmd==0)v_info.categ=CATEG_EC;
            else if(cmd==1)v_info.categ=CATEG_SV;
            else v_info.categ=CATEG_DV;

            OutLog("v name = " + v_info.name);

            ret=0;j=0;k=0;l=0;

            // Runs until pos reaches str_size, which counts as success, or until the first failing
            // sub-command.
            while(true){
                if( pos >= str_size ){
                    ret = 0;
                    break;
                }

                OutLine(ch_buf,pos,str_size);

                // Each sub-command starts with a 4-character name; an empty result ends the parse
                // with "command not found".
                str0=class_str.get_str_from_ch(ch_buf,ref pos,4,str_size);
                if(str0==""){
                    ret = -1;
                    err_cmt = "command not found";
                    break;

                }
                l = class_vconf.identify_sub_cmd(str0);
                if (l<0){
                    ret = -1;
                    err_cmt = "sub command parameter name error";
                    OutLog(err_cmt);
                    break;
                }

                OutLog("   str0=" + str0);
                
                // Per-pass state: wkptr receives parsed MIN, MAX and limit values, and bad marks
                // failures that leave ret non-negative.
                wkptr = IntPtr.Zero;
                k=0;
                bad = false;

                switch(l){
                    case V_NAME:
                        // NAME: the 8-character field gives the length, and that many bytes
                        // replace the name passed in vname.
                        ret=class_str.get_hexdata_from_str(ch_buf,ref pos,8,str_size, ref asize);
                        if(ret<0){
                            err_cmt = "command form length error";

                            ret = -1;
                            break;
                        }else{
                            v_info.name=class_data_lib.byte_array_to_string(ch_buf,ref pos,str_size,asize);
                        }
                    break;
                    case V_TYPE:
                        // TYPE: the 8-character field itself is the format code and no data
                        // follows. It must come before NOMINAL, MIN, MAX and the limit
                        // sub-commands, because they parse by v_info.format.
                        ret=class_str.get_hexdata_from_str(ch_buf,ref pos,8,str_size, ref asize);
                        if(ret<0){
                            err_cmt = "command form length error";
                            
                            ret = -1;
                            break;
                        }else{
                            v_info.format=asize;
                        }
                    break;
                    case V_SIZE:
                        ret=class_str.get_hexdata_from_str(ch_buf,ref pos,8,str_size, ref asize);
                        if(ret<0){
                            err_cmt = "command form length error";
                            
                            ret = -1;
                            break;
                        }else{
                            // SIZE sets current, maximum and minimum size together, so a MAXSIZE
                            // that came earlier is overwritten; a MAXSIZE after SIZE raises only
                            // max_asize.
                            v_info.asize=asize;
                            v_info.max_asize = asize;
                            v_info.min_asize = asize;
                        }
                    break;
                    case V_MAXSIZE:
                        ret=class_str.get_hexdata_from_str(ch_buf,ref pos,8,str_size, ref asize);
                        if(ret<0){
                            err_cmt = "command form length error";
                            
                            ret = -1;
                            break;
                        }else{
                            v_info.max_asize = asize;
                        }
                    break;
                    case V_UNITS:
                        // UNITS with a zero length reads no data and leaves units unchanged.
                        ret=class_str.get_hexdata_from_str(ch_buf,ref pos,8,str_size, ref asize);
                        if(ret<0){
                            err_cmt = "command form length error";
                            break;
                        }
                        if(asize>0){
                            v_info.units = class_str.get_str_from_ch(ch_buf,ref pos,asize,str_size);
                        }
                    break;
                    case V_LINKVNAME:
                        ret=class_str.get_hexdata_from_str(ch_buf,ref pos,8,str_size, ref asize);
                        // LINKVNAME needs the list arrays created by a list-format NOMINAL and
                        // free room in them: after NOMINAL "3", slots 0 to 2 can be filled and a
                        // fourth name fails. A failed length read also ends the loop through the
                        // ret check after the switch.
                        if (!in_range(ch_buf, pos, asize, str_size) || v_info.link_vname_list == null || v_info.link_v_count < 0 || v_info.link_v_count >= v_info.link_vname_list.Length)
                        {
                            err_cmt = "command form length error";
                            bad = true;
                            break;
                        }
                        v_info.link_vname_list[v_info.link_v_count++] = class_str.get_str_from_ch(ch_buf,ref pos,asize,str_size);
                    break;
                    case V_NOMINAL:
                        ret=class_str.get_hexdata_from_str(ch_buf,ref pos,8,str_size, ref asize);
                        if(ret<0){
                            break;
                        }else{
                            // NOMINAL: asize bytes are copied into s1 at one char per byte, and
                            // the text is converted by the format that an earlier TYPE set.
                            k=v_info.format;
                            OutLine(ch_buf,pos,str_size);
                            if (!in_range(ch_buf, pos, asize, str_size))
                            {
                                err_cmt = "command form length error";
                                bad = true;
                                break;
                            }
                            char[] ch = new char[asize];
                            for (int ii = 0; ii < asize; ii++)
                                ch[ii] = (char)ch_buf[pos + ii];
                            pos = pos + asize;
                            string s1 = new string(ch);

                            // Text formats build both the nominal and the current value from the
                            // same string.
                            if (k == FMT_A || k == FMT_J)
                            {
                                v_info.nominal =  DSH_Malloc.StrToTasmMem(s1, 9302);
                                v_info.value = DSH_Malloc.StrToTasmMem(s1, 9303);
                            }
                            else if(k==FMT_L)
                            {
                                // For a list format the nominal text is an element count, such as
                                // "3". Text that is not numeric is rejected.
                                int val;
                                if (!int.TryParse(s1, out val))
                                {
                                    err_cmt = "command form length error";
                                    bad = true;
                                    break;
                                }
                                // Caps the count at str_size so the arrays allocated below stay
                                // bounded by the input size.
                                if (val > str_size)
                                {
                                    err_cmt = "command form length error";
                                    bad = true;
                                    break;
                                }

                                v_info.nominal = class_data_lib.set_value_to_ptr(val);
                                v_info.value = class_data_lib.set_value_to_ptr(val);
                                // A positive count becomes asize and sizes both link lists, with
                                // link_v_count reset to 0. A zero or negative count such as "-1"
                                // still sets nominal but leaves asize at 0 and creates no lists.
                                if (val > 0)
                                {
                                    v_info.asize = val;
                                    v_info.link_v_size = val;
                                    v_info.link_v_count = 0;
                                    v_info.link_vid_list = new uint[val];
                                    v_info.link_vname_list = new string[val];
                                }
                                else
                                {
                                    v_info.asize = 0;
                                }
                            }
                            else
                            {
                                v_info.nominal = class_data_lib.StringToFormatData(s1, v_info.format);
                                v_info.value = class_data_lib.StringToFormatData(s1, v_info.format);
                            }
                        }
                    break;
                    case V_MIN:
                        ret=class_str.get_hexdata_from_str(ch_buf,ref pos,8,str_size, ref asize);
                        if(ret<0){
                            break;
                        }else{
                            // MIN and MAX parse asize bytes by the current format into the pointer
                            // returned in wkptr; on failure nothing is stored and the loop ends.
                            ret = class_data_lib.set_bytearray_to_ptr_by_fmt(ch_buf, ref pos, str_size, asize, v_info.format, ref wkptr);
                            if (ret < 0)
                            {
                                break;
                            }
                            v_info.min = wkptr;
                        }
                    break;
                    case V_MAX:
                        ret=class_str.get_hexdata_from_str(ch_buf,ref pos,8,str_size, ref asize);
                        if(ret<0){
                            break;
                        }else{
                            ret = class_data_lib.set_bytearray_to_ptr_by_fmt(ch_buf, ref pos, str_size, asize, v_info.format, ref wkptr);
                            if (ret < 0)
                            {
                                break;
                            }
                            v_info.max = wkptr;
                        }
                    break;
                    case V_LIMITID:
                        // LIMITID: the first one creates the limit record and copies vid and the
                        // format as they stand at that moment.
                        if(v_info.limit == null)
                        {
                            v_info.limit = new TLIMIT_INFO();
                            v_info.limit.limitid_count = 0;
                            v_info.limit.limitid_list = new TLIMIT_ID_INFO[0];
                            v_info.limit.vid = v_info.vid;
                            v_info.limit.format = v_info.format;
                        }
                        // The list grows by one before the length is read, so slot limitid_count
                        // exists even if reading fails. The count itself advances only in UPPERDB,
                        // so LIMITID, LOWERDB and UPPERDB together fill one slot. A second LIMITID
                        // before UPPERDB replaces the open slot.
                        j = v_info.limit.limitid_count;
                        Array.Resize(ref v_info.limit.limitid_list, j + 1);
                        ret=class_str.get_hexdata_from_str(ch_buf,ref pos,8,str_size, ref asize);
                        if(ret<0){
                            break;
                        }
                        if (!in_range(ch_buf, pos, asize, str_size))
                        {
                            err_cmt = "command form length error";
                            bad = true;
                            break;
                        }
                        v_info.limit.limitid_list[j] = new TLIMIT_ID_INFO();
                        v_info.limit.limitid_list[j].limit_id = class_data_lib.make_int_by_bytearray(ch_buf, ref pos, asize);
                    break;
                    case V_LOWERDB:
                        ret=class_str.get_hexdata_from_str(ch_buf,ref pos,8,str_size, ref asize);
                        if(ret<0){
                            break;
                        }else{
                            // limit_ready holds only between a LIMITID and its UPPERDB, so a
                            // LOWERDB or UPPERDB with no open slot fails with "limit id not
                            // found".
                            if (!limit_ready())
                            {
                                err_cmt = "limit id not found";
                                bad = true;
                                break;
                            }
                            ret = class_data_lib.set_bytearray_to_ptr_by_fmt(ch_buf, ref pos, str_size, asize, v_info.format, ref wkptr);

                            if (ret < 0)
                            {
                                break;
                            }

                            v_info.limit.limitid_list[v_info.limit.limitid_count].lowerdb = wkptr;
                        }
                    break;
                    case V_UPPERDB:
                        ret=class_str.get_hexdata_from_str(ch_buf,ref pos,8,str_size, ref asize);
                        if(ret<0){
                            break;
                        }else{
                            if (!limit_ready())
                            {
                                err_cmt = "limit id not found";
                                bad = true;
                                break;
                            }
                            ret = class_data_lib.set_bytearray_to_ptr_by_fmt(ch_buf, ref pos, str_size, asize, v_info.format, ref wkptr);
                            if (ret < 0)
                            {
                                break;
                            }

                            v_info.limit.limitid_list[v_info.limit.limitid_count].upperdb = wkptr;

                            // Closes the slot, so limit_ready is false until the next LIMITID adds
                            // one. Example: the first LIMITID gives list length 1 with count 0,
                            // and UPPERDB makes the count 1.
                            v_info.limit.limitid_count++;
                        }
                    break;
                    case V_CENAMES:
                        // The 64-slot name and id lists are created when the first name arrives; a
                        // 65th name fails the capacity check below.
                        if(v_info.ce_count == 0)
                        {
                            v_info.ce_name_list = new string[64];
                            v_info.ceid_list = new uint[64];
                        }
                        ret=class_str.get_hexdata_from_str(ch_buf,ref pos,8,str_size, ref asize);
                        if(ret<0){
                            break;
                        }else{
                            if (!in_range(ch_buf, pos, asize, str_size) || v_info.ce_count < 0 || v_info.ce_count >= v_info.ce_name_list.Length)
                            {
                                err_cmt = "command form length error";
                                bad = true;
                                break;
                            }
                            byte[] wkstr2 = new byte[asize];
                            for(int ii =0;ii < asize ;ii++){
                                wkstr2[ii] = ch_buf[pos++];
                            }
                            // Each name is decoded as Shift_JIS from exactly asize bytes.
                            v_info.ce_name_list[v_info.ce_count] = Encoding.GetEncoding("shift_jis").GetString(wkstr2);
                            v_info.ce_count++;
                        }
                    break;
                    // A recognised index with no case reads nothing beyond the 4-character name,
                    // so the next name must follow at once.
                    default:
                    break;
                }
                // Single exit for failures. Paths that set no err_cmt, such as MIN or MAX
                // conversion errors, log and return the caller's text unchanged.
                if (bad || ret < 0)
                {
                    ret = -1;
                    OutLog(err_cmt);
                    break;
                }
            }
            // Registers the record: alloc_and_set must succeed before set is called, and the
            // result of set becomes the return value.
            if(ret>=0){
                switch(cmd){
                    case CATEG_EC:
                        v_info.categ=CATEG_EC;
                        ret=EngAPI.M_EC.alloc_and_set(id,v_info);
                        if(ret>=0){
                            ret=EngAPI.M_EC.set(id, v_info);
                        }else{
                            ret=-1;
                        }
                        break;
                    case CATEG_SV:
                        v_info.categ=CATEG_SV;
                        ret=EngAPI.M_SV.alloc_and_set(id,v_info);
                        if(ret>=0){
                            ret=EngAPI.M_SV.set(id, v_info);
                        }else{
                            ret=-1;
                        }
                        break;
                    default:
                        v_info.categ=CATEG_DV;
                        ret=EngAPI.M_DV.alloc_and_set(id,v_info);
                        if(ret>=0){
                            ret=EngAPI.M_DV.set(id, v_info);
                        }else{
                            ret=-1;
                        }
                        break;
                }
            }else ret=-1;
            v_info.Dispose();
            return(ret);
        }
        /// <summary>
        /// True when size bytes starting at pos fit before both str_size and the end of buf;
        /// comparing size with end - pos avoids computing pos + size. Example: with buf at 100
        /// bytes, str_size at 80 and pos at 70, size 10 passes and size 11 fails.
        /// </summary>
        private static bool in_range(byte[] buf, int pos, int size, int str_size)
        {
            int end = Math.Min(str_size, buf.Length);
            return size >= 0 && pos >= 0 && pos <= end && size <= end - pos;
        }
        /// <summary>
        /// True only while a LIMITID slot is open: the limit record exists, and slot limitid_count
        /// lies inside the list and has been created.
        /// </summary>
        private static bool limit_ready()
        {
            return v_info.limit != null && v_info.limit.limitid_list != null
                && v_info.limit.limitid_count >= 0
                && v_info.limit.limitid_count < v_info.limit.limitid_list.Length
                && v_info.limit.limitid_list[v_info.limit.limitid_count] != null;
        }
        public static void OutLine(byte[] buff, int pos, int len)
        {
        }
        private static void OutLog(string str)
        {
        }
    }
}
