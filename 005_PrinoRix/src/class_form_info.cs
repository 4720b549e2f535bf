/*
 * Keeps a static table of open forms, indexed by the FX_ constants, so that all of them can be
 * closed together. set_form_info stores a form in its slot and reset_form_info clears it; both
 * ignore indexes outside 0 to FX_MAX - 1. close_all_form closes every stored form and empties its
 * slot. Because the table is static, all callers share it.
 */
using System.Windows.Forms;

namespace PrinoRix
{
    class class_form_info
    {
        public const int FX_EC      =  0;
        public const int FX_SV      =  1;
        public const int FX_DV      =  2;
        public const int FX_V       =  3;
        public const int FX_TRACE   =  4;
        public const int FX_LIMIT   =  5;
        public const int FX_CE      =  6;
        public const int FX_RP      =  7;
        public const int FX_AL      =  8;
        public const int FX_PP      =  9;
        public const int FX_FPP     = 10;
        public const int FX_RCP     = 11;
        public const int FX_CAR     = 12;
        public const int FX_SUBST   = 13;
        public const int FX_TERM_MSG= 14;
        public const int FX_CJ      = 15;
        public const int FX_PRJ     = 16;
        public const int FX_SPOOL   = 17;
        public const int FX_SEND_REQ= 18;
        public const int FX_WP      = 19;
        public const int FX_ACK     = 20;
        public const int FX_CLASS_DBG=21;
        public const int FX_PORT    = 22;
        public const int FX_S2F41   = 23;
        public const int FX_S2F49   = 24;
        public const int FX_S3F17   = 25;
        public const int FX_ACKSET  = 26;
        public const int FX_RESTORE = 27;
        public const int FX_S9Fx    = 28;
        /// <summary>
        /// FX_MAX is one past the last index, 28, and sets the size of form_tab, so any new index
        /// must stay below it.
        /// </summary>
        public const int FX_MAX     = 29;

        public const int FX_MAX_EQ  =  8;

        private static Form[] form_tab = new Form [FX_MAX];

        /// <summary>
        /// A later call with the same index replaces the stored form in that slot.
        /// </summary>
        public static void set_form_info(int fx, Form f)
        {
            if (fx < 0 || fx >= FX_MAX) return;
            form_tab[fx] = f;
        }

        public static void reset_form_info(int fx)
        {
            if (fx < 0 || fx >= FX_MAX) return;
            form_tab[fx] = null;
        }

        public static void close_all_form()
        {
            int i;

            for (i = 0; i < FX_MAX; i++)
            {
                if (form_tab[i] != null)
                {
                    // Each slot is cleared after Close, so a second close_all_form does not close
                    // the same form again.
                    form_tab[i].Close();
                    form_tab[i] = null;
                }
            }
        }

    }
}
