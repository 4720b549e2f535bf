/*
 * Encodes equipment variables into an HSMS message, decodes an SVID request list, and builds a
 * display string for a variable's value. encode_var looks up a variable's TV_INFO by id. It then
 * either writes the variable as a single item through do_put_item or, for a list-format variable,
 * writes a list header and recurses into each linked child id. Deocde_SVID_LIST fills a TVID_LIST
 * from a received message, and turns an empty list into every known SV id. get_value_by_format
 * reads the stored value according to its format code and returns it as text for a list view.
 */
using System;

namespace CYVADOR
{
    public class class_V_LIB
    {
        // encode VID data 
        public static int encode_var(ref DSHMSG smsg, uint vid)
        {
            int ret = 0;
            int format, h;

            TV_INFO vinfo = class_V.get_TV_INFO(vid);
            if (vinfo == null) return -1;
            format = vinfo.format;
            if (format != HSMS.ICODE_L)
            {
                // not list
                ret = do_put_item(ref smsg, vinfo); // V 변수 item 구성
            }
            else
            {
                // V variable is list.  encode child variables
                h = vinfo.link_v_count;
                // The header carries link_v_count, which is the number of child items that follow
                // it in the message.
                ret = HSMS.D_PutITEM_L(ref smsg, h);
                if (ret < 0) return -1;
                if (h == 0) return 0; // no child
                for (int i = 0; i < vinfo.link_v_count; i++)
                {
                    // A failing child ends the loop, and its negative code is returned to the
                    // caller.
                    ret = encode_var(ref smsg, vinfo.link_vid_list[i]);
                    if (ret < 0) break;

                }
            }
            return ret;
        }


        // V VID 를 포멧설정한 S소스로 인코딩하기
        public static int do_put_item(ref DSHMSG smsg, TV_INFO info)
        {
            int ret;
            // Converts the stored value to data in the variable's format; a zero pointer means
            // there is no value to send.
            IntPtr data = class_data_lib.PtrToFormatData(info.value, info.format, info.asize, 5571);
            if (data == IntPtr.Zero)
            {
                // no value defined.  encode with empty data
                ret = HSMS.D_PutItem(ref smsg, info.format, data, 0);
            }
            else
            {
                ret = HSMS.D_PutItem(ref smsg, info.format, data, info.asize);
            }

            // The buffer from PtrToFormatData is released on both paths once the item has been
            // put.
            DSH_Malloc.FreeMemory(data);
            return ret;
        }

        // S2F23  SVID_LIST  --> decode SV_LIST
        public static int Deocde_SVID_LIST(ref DSHMSG smsg, ref TVID_LIST sv_list)
        {
            int ret = 0;

            if (sv_list == null) sv_list = new TVID_LIST();
            else sv_list.count = 0;
            HSMS.D_InitItemGet(ref smsg);
            // The loop body runs only once, and break serves as an early exit from any failing
            // step.
            while (true)
            {
                ret = HSMS.D_GetITEM_L(ref smsg);
                if (ret < 0) break;
                sv_list.count = ret;
                // A zero-length list asks for all SVs, so the ids come from the SV table instead
                // of the message; for example, with 40 SVs defined, count becomes 40.
                if (ret == 0)
                {
                    // get all SV id
                    sv_list.count = EngAPI.M_SV.id_count;
                    sv_list.id_list = new uint[sv_list.count];
                    EngAPI.M_SV.get_id_list(sv_list.id_list, sv_list.count);
                }
                else
                {
                    // get SV list
                    sv_list.id_list = new uint[ret];
                    for (int i = 0; i < sv_list.count; i++)
                    {
                        // Each id is read as a single element in the SVID format and stored in its
                        // slot of id_list.
                        ret = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_SVID_format(), ref sv_list.id_list[i], 1);
                        if (ret < 0) break;
                    }
                }
                if (ret < 0) break;
                break;
            }
            if (ret < 0) return -1;
            else return 0;
        }

        // 목록에 변수 내용 표시용 문자열 만들기
        public static int get_value_by_format(TV_INFO vinfo, ref String str_val)
        {
            byte _u1 = 0;
            sbyte _i1 = 0;
            ushort _u2 = 0;
            short _i2 = 0;
            uint _u4 = 0;
            int _i4 = 0;
            ulong _u8 = 0;
            long _i8 = 0;
            float _f4 = 0;
            double _f8 = 0;
            Boolean _bool = false;
            String sFormat = "";
            int ret = 0;

            // A list variable has no value of its own, so only non-list variables need a stored
            // value; a missing value is shown as no data.
            if (vinfo.format != HSMS.ICODE_L)
            {
                if (vinfo.value == IntPtr.Zero)
                {
                    str_val = " (no data)";
                    return 0;
                }
            }
            switch (vinfo.format)
            {
                case HSMS.ICODE_L:
                    sFormat = "L";
                    _i4 = vinfo.link_v_count;
                    // For a list, the value shown is its number of linked children.
                    str_val = _i4.ToString();
                    break;
                case HSMS.ICODE_B:
                    sFormat = "B";
                    ret = vinfo.get_value(ref _u1);
                    str_val = _u1.ToString();
                    break;
                case HSMS.ICODE_BOOLEAN:
                    sFormat = "BOOLEAN";
                    ret = vinfo.get_value(ref _bool);
                    str_val = _bool.ToString();
                    break;
                case HSMS.ICODE_A:
                    sFormat = "A";
                    ret = vinfo.get_value(ref str_val);
                    break;
                case HSMS.ICODE_U1:
                    sFormat = "U1";
                    ret = vinfo.get_value(ref _u1);
                    str_val = _u1.ToString();
                    break;
                case HSMS.ICODE_I1:
                    sFormat = "I1";
                    ret = vinfo.get_value(ref _i1);
                    str_val = _i1.ToString();
                    break;
                case HSMS.ICODE_U2:
                    sFormat = "U2";
                    ret = vinfo.get_value(ref _u2);
                    str_val = _u2.ToString();
                    break;
                case HSMS.ICODE_I2:
                    sFormat = "I2";
                    ret = vinfo.get_value(ref _i2);
                    str_val = _i2.ToString();
                    break;
                case HSMS.ICODE_U4:
                    sFormat = "U4";
                    ret = vinfo.get_value(ref _u4);
                    str_val = _u4.ToString();
                    break;
                case HSMS.ICODE_I4:
                    sFormat = "I4";
                    ret = vinfo.get_value(ref _i4);
                    str_val = _i4.ToString();
                    break;
                case HSMS.ICODE_U8:
                    sFormat = "U8";
                    ret = vinfo.get_value(ref _u8);
                    str_val = _u8.ToString();
                    break;
                case HSMS.ICODE_I8:
                    sFormat = "I8";
                    ret = vinfo.get_value(ref _i8);
                    str_val = _i8.ToString();
                    break;
                case HSMS.ICODE_F4:
                    sFormat = "F4";
                    ret = vinfo.get_value(ref _f4);
                    str_val = _f4.ToString();
                    break;
                case HSMS.ICODE_F8:
                    sFormat = "F8";
                    ret = vinfo.get_value(ref _f8);
                    str_val = _f8.ToString();
                    break;
                default:
                    // ret stays 0 here, so this text is still wrapped below with an empty format
                    // name.
                    str_val = " !! format error ";
                    break;
            }
            if (ret < 0)
            {
                str_val = " !! ID or format error ";
                return -1;
            }
            else
            {
                // For example, a U4 holding 42 gives "       format = U4    val = 42".
                str_val = "       format = " + sFormat + "    val = " + str_val;
                return 0;
            }
        }
    }
}
