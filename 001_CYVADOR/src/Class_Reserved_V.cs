/*
 * Keeps four fixed-size static tables that map slot indexes to reserved IDs for EC, SV, CE and RP
 * items; INVALID_ID marks an unset slot. Each setter stores an ID at an index. Each getter returns
 * it, and fails with -1 when the index is past the end of the table or the slot holds INVALID_ID.
 * check_clock_svid uses the SV table to test an ID against the clock slot.
 */
namespace CYVADOR
{
    public class class_Reserved_V
    {
        public const uint INVALID_ID = 0xffffffff;
        /// <summary>
        /// These static arrays start as zeros, not INVALID_ID, so reset_all_reserved_variable must
        /// run before use; otherwise every unset slot reads as ID 0 with success.
        /// </summary>
        static uint[] reserved_ecid_tab = new uint[MAX_ECX_TAB];
        static uint[] reserved_svid_tab = new uint[MAX_SVX_TAB];
        static uint[] reserved_ceid_tab = new uint[MAX_CEX_TAB];

        static uint[] reserved_rpid_tab = new uint[MAX_RPX_TAB];

        /// <summary>
        /// Marks every slot in all four tables unset, which discards any reserved ID set earlier.
        /// </summary>
        public static void reset_all_reserved_variable()
        {
            int n;

            for (n = 0; n < MAX_ECX_TAB; n++)
            {
                reserved_ecid_tab[n] = INVALID_ID;
            }//)for

            for (n = 0; n < MAX_SVX_TAB; n++)
            {
                reserved_svid_tab[n] = INVALID_ID;
            }//)for

            for (n = 0; n < MAX_CEX_TAB; n++)
            {
                reserved_ceid_tab[n] = INVALID_ID;
            }//)for

            for (n = 0; n < MAX_RPX_TAB; n++)
            {
                reserved_rpid_tab[n] = INVALID_ID;
            }//)for
        }

        /*
         * EC INDEX : 0  <= index <MAX_EC_TAB(8)
         * */
        public const int MAX_ECX_TAB = 8;
        public const int MAX_SVX_TAB = 32;
        public const int MAX_CEX_TAB = 8;
        public const int MAX_RPX_TAB = 8;
        /// <summary>
        /// Only the upper bound is checked, so callers must pass a non-negative index. Storing
        /// INVALID_ID empties the slot. With 8 slots, index 7 is stored and index 8 returns -1.
        /// </summary>
        public static int set_reserved_ECID(int ec_index, uint id)
        {
            if (ec_index > MAX_ECX_TAB - 1)
            {
                return (-1);
            }

            reserved_ecid_tab[ec_index] = id;
            return 0;
        }//)

        /// <summary>
        /// id is overwritten with the slot content even when an unset slot makes the result -1, so
        /// callers must check the return value before using id.
        /// </summary>
        public static int get_reserved_ECID(int ec_index, ref uint id)
        {
            if (ec_index > MAX_ECX_TAB - 1)
            {
                return (-1);
            }

            id = reserved_ecid_tab[ec_index];
            if (id == INVALID_ID)
            {
                return (-1);
            }
            return 0;
        }//)


        /// <summary>
        /// Same rules as the EC table, over 32 slots.
        /// </summary>
        public static int set_reserved_SVID(int rsv_index, uint id)
        {
            if (rsv_index > MAX_SVX_TAB - 1)
            {
                return (-1);
            }

            reserved_svid_tab[rsv_index] = id;
            return 0;
        }//)

        public static int get_reserved_SVID(int rsv_index, ref uint id)
        {
            if (rsv_index > MAX_SVX_TAB - 1)
            {
                return (-1);
            }

            id = reserved_svid_tab[rsv_index];
            if (id == INVALID_ID)
            {
                return (-1);
            }
            return 0;
        }//)

        //svid == 0 clock V
        public static int check_clock_svid(uint id)
        {
            // Returns 0 only when id equals the ID stored in the class_const.SVX_RSV_CLOCK slot;
            // an unset slot or any other ID gives -1.
            uint rsv_id = INVALID_ID;
            int ret = get_reserved_SVID(class_const.SVX_RSV_CLOCK, ref rsv_id);
            if (ret < 0)
            {
                return (-1);
            }

            if (id == rsv_id)
                return 0;
            return (-1);
        }
        //------------------------------------------------------
        public static int set_reserved_CEID(int ce_index, uint id)
        {
            // The CE and RP tables follow the same rules as the EC table, with 8 slots each.
            if (ce_index > MAX_CEX_TAB - 1)
            {
                return (-1);
            }

            reserved_ceid_tab[ce_index] = id;
            return 0;
        }//)

        public static int get_reserved_CEID(int ce_index, ref uint id)
        {
            if (ce_index > MAX_CEX_TAB - 1)
            {
                return (-1);
            }

            id = reserved_ceid_tab[ce_index];
            if (id == INVALID_ID)
            {
                return (-1);
            }
            return 0;
        }
        //------------------------------------------------------
        public static int set_reserved_RPID(int rp_index, uint id)
        {
            if (rp_index > MAX_RPX_TAB - 1)
            {
                return (-1);
            }

            reserved_rpid_tab[rp_index] = id;
            return 0;
        }//)

        public static int get_reserved_RPID(int rp_index, ref uint id)
        {
            if (rp_index > MAX_RPX_TAB - 1)
            {
                return (-1);
            }

            id = reserved_rpid_tab[rp_index];
            if (id == INVALID_ID)
            {
                return (-1);
            }
            return 0;
        }//)
    }
}
