/*
 * Process-wide engine status held in three static integers, with plain setters, getters and an
 * init that zeroes them. The spool state can also be written to or read from a status variable,
 * whose id comes from the reserved-variable table. get_HSMS_comm_state reports readiness of the
 * configured communication device.
 */
using PRILAVEL_DCP;

namespace CYVADOR
	{
	/// <summary>
	/// Summary description for class_EngStatus.
	/// </summary>
	public class class_EngStatus
	{
		public class_EngStatus()
		{
		}

		/// <summary>
		/// Spool state codes; the values are 0, 1 and 4.
		/// </summary>
		public const int SPOOL_INACTIVE			=0;
		public const int SPOOL_ACTIVE			=1;
		public const int SPOOL_TRANSMIT			=4;

		static public int	enable_flag;
		static public int	comm_state;
		static public int	spool_state;

		static public void init()
		{
			enable_flag		= 0;
			comm_state		= 0;
			spool_state		= 0;
		}

		static public void set_enable_flag(int state)
		{
			enable_flag	= state;
		}

		static public int get_enable_flag()
		{
			return(enable_flag);
		}

		static public void set_comm_state(int state)
		{
			comm_state	= state;
		}

		static public int get_comm_state()
		{
			return(comm_state);
		}

		static public void set_spool_state(int state)
		{
			spool_state	= state;
		}

		static public int get_spool_state()
		{
			return(spool_state);
		}


	//----------------------------------------------
	//	[set 2010.2.18]
	//----------------------------------------------
		static public int set_sv_spool_state(int state)
		{
			int rtn_val;
			uint SVID=0;

			rtn_val=class_Reserved_V.get_reserved_SVID(
            (uint)class_Reserved_V.RESERVED_V.SPOOL_STATE,
						 ref SVID );

			if(rtn_val == -1)
				return -1;


			rtn_val=EngAPI.M_SV.set_value(SVID, (byte)state);

			return rtn_val;
		}

		/// <summary>
		/// Returns the stored byte (0 to 255) on success and -1 on any failure, so the two never
		/// overlap.
		/// </summary>
		static public int get_sv_spool_state()
		{
			int rtn_val;
			uint SVID=0;
			byte state = 0;

			rtn_val=class_Reserved_V.get_reserved_SVID(
            (uint)class_Reserved_V.RESERVED_V.SPOOL_STATE,
						 ref SVID );

			if(rtn_val == -1)
				return -1;

			rtn_val = EngAPI.M_SV.get_value(SVID, ref state);

			if(rtn_val == 0) return state;

			return -1;
		}

		static public int get_HSMS_comm_state()
		{
			int	state;


			state=HSMS.D_CheckReady(EngAPI.config.comm_device);

			return state;
		}


	}

}
