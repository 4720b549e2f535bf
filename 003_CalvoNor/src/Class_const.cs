/*
 * Static colours shared by the grids: header backgrounds for each grid kind, and fills for input,
 * item, number and reference cells. The fields are public and not readonly, so any code can
 * reassign them at run time. setup_dgv_cb in class_dgv reads cl_input for its combo-box cells.
 */
namespace CalvoNor
{
    class class_const
    {
        public static System.Drawing.Color cl_CFG_header = System.Drawing.Color.FromArgb(128,255,128);
        public static System.Drawing.Color cl_EC_header = System.Drawing.Color.FromArgb(192,255,255);
        public static System.Drawing.Color cl_SV_header = System.Drawing.Color.FromArgb(192,255,192);
        public static System.Drawing.Color cl_DV_header = System.Drawing.Color.FromArgb(255, 255, 192);
        /// <summary>
        /// The six fields from here through cl_TR_SV_header hold the same pink, but each is a
        /// separate Color value, so reassigning one leaves the others unchanged.
        /// </summary>
        public static System.Drawing.Color cl_RP_header = System.Drawing.Color.FromArgb(255, 192, 255);
        public static System.Drawing.Color cl_RP_V_header = System.Drawing.Color.FromArgb(255, 192, 255);
        public static System.Drawing.Color cl_CE_RP_header = System.Drawing.Color.FromArgb(255, 192, 255);
        public static System.Drawing.Color cl_AL_header = System.Drawing.Color.FromArgb(255, 192, 255);
        public static System.Drawing.Color cl_TR_header = System.Drawing.Color.FromArgb(255, 192, 255);
        public static System.Drawing.Color cl_TR_SV_header = System.Drawing.Color.FromArgb(255, 192, 255);

        /// <summary>
        /// These four fills are near-white, so the cell text stays readable; cl_number is the
        /// darkest at 220 grey.
        /// </summary>
        public static System.Drawing.Color cl_input = System.Drawing.Color.FromArgb(255, 245, 245);
        public static System.Drawing.Color cl_item = System.Drawing.Color.FromArgb(250, 250, 250);
        public static System.Drawing.Color cl_number = System.Drawing.Color.FromArgb(220, 220, 220);
        public static System.Drawing.Color cl_refer = System.Drawing.Color.FromArgb(255, 255, 235);
    }
}
