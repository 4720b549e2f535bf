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
                HSMS_LIB.set_data_format(0, 42);
                HSMS_LIB.set_data_format(8, 42);
                HSMS_LIB.set_data_format(9, 42);
                HSMS_LIB.set_data_format(1, 42);
                HSMS_LIB.set_data_format(2, 42);
                HSMS_LIB.set_data_format(4, 42);
                HSMS_LIB.set_data_format(3, 42);
                HSMS_LIB.set_data_format(10, 42);

                // This runs after the loop of 42 settings, so the CEID kind ends at 44 while every
                // other kind stays at 42.
                HSMS_LIB.set_data_format(9, 44);
                fm.OutLog("** data format after setting");
            } else {
                foreach (int i in new int[] { 0, 8, 9, 1, 2, 4, 3, 10 })
                    HSMS_LIB.set_data_format(i, 44);
            }


                show_data_format(fm, gem_class);
        }

        /// <summary>
        /// Logs the format of each ID kind. Code 44 is shown as U4 and any other value as U2, with
        /// the raw code after it.
        /// </summary>
        static void show_data_format(formMain fm, EngAPI gem_class) {

            fm.OutLog("");
            fm.OutLog("----- Data Format ------------------------\n");

            int fmt =HSMS_LIB.get_data_format(1);
			string str;
			if (fmt == 44) {
				str = "U4 ";
			} else {
				str = "U2 ";
			}
            fm.OutLog(" VID format    = " +str + fmt.ToString());

			fmt =HSMS_LIB.get_data_format(2);
			
            if (fmt == 44) {
				str = "U4 ";
			} else {
				str = "U2 ";
			}
			fm.OutLog(" ECID format   = " + str + fmt.ToString());

			fmt =HSMS_LIB.get_data_format(4);
			
            if (fmt == 44) {
				str = "U4 ";
			} else {
				str = "U2 ";
			}
			fm.OutLog(" SVID format   = " + str + fmt.ToString());

			fmt =HSMS_LIB.get_data_format(3);
			
            if (fmt == 44) {
				str = "U4 ";
			} else {
				str = "U2 ";
			}
			fm.OutLog(" DVID format   = " + str + fmt.ToString());

			fmt =HSMS_LIB.get_data_format(0);
			
            if (fmt == 44) {
				str = "U4 ";
			} else {
				str = "U2 ";
			}
			fm.OutLog(" ALID format   = " + str + fmt.ToString());

			fmt =HSMS_LIB.get_data_format(8);
			
            if (fmt == 44) {
				str = "U4 ";
			} else {
				str = "U2 ";
			}
			fm.OutLog(" RPID format   = " + str + fmt.ToString());

			fmt =HSMS_LIB.get_data_format(9);
			
            if (fmt == 44) {
				str = "U4 ";
			} else {
				str = "U2 ";
			}
			fm.OutLog(" CEID format   = " + str + fmt.ToString());

			fmt =HSMS_LIB.get_data_format(10);
			
            if (fmt == 44) {
				str = "U4 ";
			} else {
				str = "U2 ";
			}
			fm.OutLog(" DATAID format = " + str + fmt.ToString());

        }


    }
}
