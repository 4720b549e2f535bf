/*
 * Holds engine-wide status values as static fields with plain getters and setters. It also mirrors
 * the spool state into a reserved status variable through EngAPI.M_SV. There is no locking, so
 * each field simply keeps the last value written.
 */
namespace CYVADOR
{
    public class class_EngStatus
    {
        //
        //  Controller State for Spool
        //
        public const int SPOOL_INACTIVE = 0;
        public const int SPOOL_ACTIVE = 1;
        public const int SPOOL_TRANSMIT = 4;

        public static int enable_flag = 0;
        public static int comm_state = 0;
        public static int spool_state = 0;
        /////////////////////////
        public static void init()
        {
            enable_flag = 0;
            comm_state = 0;
            spool_state = SPOOL_INACTIVE;
        }
        public static void set_enable_flag(int state)
        {
            enable_flag = state;
        }
        public static int get_enable_flag()
        {
            return enable_flag;
        }
        public static void set_comm_state(int state)
        {
            comm_state = state;
        }
        public static int get_comm_state()
        {
            return comm_state;
        }
        public static void set_spool_state(int state)
        {
            spool_state = state;
        }
        public static int get_spool_state()
        {
            return spool_state;
        }
        public static int set_sv_spool_state(int state)
        {
            // The state is cut to a byte before it is stored, so 4 (SPOOL_TRANSMIT) stays 4 but
            // 256 becomes 0. -1 means no reserved SVID was found.
            uint svid = 0;
            byte val=(byte)state;
            if (class_Reserved_V.get_reserved_SVID(class_const.SVX_RSV_SPOOL_STATE, ref svid) == -1) return -1;
            return EngAPI.M_SV.set_value(svid, val);
        }
        public static int get_sv_spool_state()
        {
            uint svid = 0;
            byte val = 0;
            if (class_Reserved_V.get_reserved_SVID(class_const.SVX_RSV_SPOOL_STATE, ref svid) == -1) return -1;
            int ret = EngAPI.M_SV.get_value(svid, ref val);
            // Only a 0 result from get_value yields the stored byte (0 to 255); any other result,
            // or a missing SVID, gives -1.
            if (ret == 0) return val;
            return -1;
        }
        public static int HSMS_comm_state
        { get {
            // Queries HSMS on every read instead of using comm_state.
            return HSMS.D_CheckReady(EngAPI.config.comm_device);
        } }
    }
}
