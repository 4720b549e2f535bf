/*
 * Sets the format HSMS_LIB uses for eight ID kinds (ALID, RPID, CEID, VID, ECID, SVID, DVID,
 * DATAID), chosen by a format index, then writes the resulting formats to the main form's log.
 * show_data_format reads the formats back from HSMS_LIB, so it shows what the library holds after
 * the calls, not what was requested.
 */
using System.Windows.Forms;
//
using CYVADOR;

namespace PrinoRix {
    class class_DataFormat {
		const int debug_casex = 1;
    	/// <summary>
    	/// For fmt_index 2, sets the item format of ID kinds 0, 1, 2, 3, 4, 8, 9 and 10 to 42, then
    	/// moves kind 9 to 44; otherwise sets them to 44. The formats are always printed at the end.
    	/// </summary>
    	public static void setup_data_format(formMain fm , EngAPI gem_class, int fmt_index) {
            /*------------------------------
			 * 処理系毎にハードコードを部分修正
			 -----------------------------*/
            if (fmt_index == 2) { // mingw
                HSMS_LIB.set_data_format(HSMS_LIB.DSH_FMT_ALID, HSMS.ICODE_U2);
                HSMS_LIB.set_data_format(HSMS_LIB.DSH_FMT_RPID, HSMS.ICODE_U2);
                HSMS_LIB.set_data_format(HSMS_LIB.DSH_FMT_CEID, HSMS.ICODE_U2);
                HSMS_LIB.set_data_format(HSMS_LIB.DSH_FMT_VID, HSMS.ICODE_U2);
                HSMS_LIB.set_data_format(HSMS_LIB.DSH_FMT_ECID, HSMS.ICODE_U2);
                HSMS_LIB.set_data_format(HSMS_LIB.DSH_FMT_SVID, HSMS.ICODE_U2);
                HSMS_LIB.set_data_format(HSMS_LIB.DSH_FMT_DVID, HSMS.ICODE_U2);
                HSMS_LIB.set_data_format(HSMS_LIB.DSH_FMT_DATAID, HSMS.ICODE_U2);

                // Runs after the eight ICODE_U2 settings, so CEID ends with the value set here;
                // moving this line above them would let the earlier CEID call overwrite it.
                HSMS_LIB.set_data_format(HSMS_LIB.DSH_FMT_CEID, HSMS_LIB.DSH_FMT_U4);
                fm.OutLog("** data format after setting");
            } else {
                // Any fmt_index other than 2 sets all eight kinds to DSH_FMT_U4.
                foreach (int i in new int[] { HSMS_LIB.DSH_FMT_ALID, HSMS_LIB.DSH_FMT_RPID, HSMS_LIB.DSH_FMT_CEID, HSMS_LIB.DSH_FMT_VID,
                                         HSMS_LIB.DSH_FMT_ECID, HSMS_LIB.DSH_FMT_SVID, HSMS_LIB.DSH_FMT_DVID, HSMS_LIB.DSH_FMT_DATAID })
                    HSMS_LIB.set_data_format(i, HSMS_LIB.DSH_FMT_U4);
            }


                show_data_format(fm, gem_class);
        }

        /// <summary>
        /// Prints one line per ID kind in a fixed order: VID, ECID, SVID, DVID, ALID, RPID, CEID,
        /// DATAID.
        /// </summary>
        static void show_data_format(formMain fm, EngAPI gem_class) {

            fm.OutLog("");
            fm.OutLog("----- Data Format ------------------------\n");

            int fmt =HSMS_LIB.get_data_format(HSMS_LIB.DSH_FMT_VID);
			string str;
			// Only an exact DSH_FMT_U4 is labelled U4; any other value is labelled U2. The raw
			// number follows the label so the two can still be told apart. The same test repeats
			// for each kind below.
			if (fmt == HSMS_LIB.DSH_FMT_U4) {
				str = "U4 ";
			} else {
				str = "U2 ";
			}
            fm.OutLog(" VID format    = " +str + fmt.ToString());

			fmt =HSMS_LIB.get_data_format(HSMS_LIB.DSH_FMT_ECID);
			
            if (fmt == HSMS_LIB.DSH_FMT_U4) {
				str = "U4 ";
			} else {
				str = "U2 ";
			}
			fm.OutLog(" ECID format   = " + str + fmt.ToString());

			fmt =HSMS_LIB.get_data_format(HSMS_LIB.DSH_FMT_SVID);
			
            if (fmt == HSMS_LIB.DSH_FMT_U4) {
				str = "U4 ";
			} else {
				str = "U2 ";
			}
			fm.OutLog(" SVID format   = " + str + fmt.ToString());

			fmt =HSMS_LIB.get_data_format(HSMS_LIB.DSH_FMT_DVID);
			
            if (fmt == HSMS_LIB.DSH_FMT_U4) {
				str = "U4 ";
			} else {
				str = "U2 ";
			}
			fm.OutLog(" DVID format   = " + str + fmt.ToString());

			fmt =HSMS_LIB.get_data_format(HSMS_LIB.DSH_FMT_ALID);
			
            if (fmt == HSMS_LIB.DSH_FMT_U4) {
				str = "U4 ";
			} else {
				str = "U2 ";
			}
			fm.OutLog(" ALID format   = " + str + fmt.ToString());

			fmt =HSMS_LIB.get_data_format(HSMS_LIB.DSH_FMT_RPID);
			
            if (fmt == HSMS_LIB.DSH_FMT_U4) {
				str = "U4 ";
			} else {
				str = "U2 ";
			}
			fm.OutLog(" RPID format   = " + str + fmt.ToString());

			fmt =HSMS_LIB.get_data_format(HSMS_LIB.DSH_FMT_CEID);
			
            if (fmt == HSMS_LIB.DSH_FMT_U4) {
				str = "U4 ";
			} else {
				str = "U2 ";
			}
			fm.OutLog(" CEID format   = " + str + fmt.ToString());

			fmt =HSMS_LIB.get_data_format(HSMS_LIB.DSH_FMT_DATAID);
			
            if (fmt == HSMS_LIB.DSH_FMT_U4) {
				str = "U4 ";
			} else {
				str = "U2 ";
			}
			fm.OutLog(" DATAID format = " + str + fmt.ToString());

        }


    }
}
