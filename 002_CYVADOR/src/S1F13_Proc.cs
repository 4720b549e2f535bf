namespace CYVADOR
{
    /// <summary>
    /// Handles S1F13 (establish communication) and answers with S1F14.
    /// </summary>
    public class S1F13_Proc
    {
        private static int BUFF_SIZE  = 256;    // S1F14 Message Buff Size

        public static int S1F13_r_proc ( ref DSHMSG smsg, int trid )
        {
            // ack stays 0 when already communicating, so a repeated S1F13 is accepted without side
            // effects.
            int ret = 0, ack = 0;
            DSHMSG msg;

            msg = new DSHMSG();

            int cstate = EngAPI.GEM_comm_state;

            if ( cstate != GEM_COMM_STATE.COMMUNICATING )
            {
                // Refuses with ack 1 unless an enable request is pending and a callback is
                // registered; otherwise the state is set to COMMUNICATING, and the enable thread
                // reports it through the callback.
                if ( class_EnableComm.get_enable_busy_flag() == 0 || class_EnableComm.callback_x == null ) ack = 1;
                else
                {
                    EngAPI.set_engine_comm_state ( GEM_COMM_STATE.COMMUNICATING );
                }
            }

            // The encode result is overwritten; the reply is sent even if encoding reported an
            // error.
            ret = EncodeS1F14_EQ ( ref msg, ack );

            ret = EngAPI.SendResponse ( ref msg, (uint)trid );

            return ret;
        }

        /// <summary>
        /// Builds the S1F14 body: a two-item list of the binary ack and a nested list of model name
        /// and software revision.
        /// </summary>
        public static int EncodeS1F14_EQ ( ref DSHMSG smsg, int ack01 )
        {
            int ret = 0;

            HSMS_LIB.setup_DSHMSG ( ref smsg, 1, 14, 0, BUFF_SIZE );

            string mdln = EngAPI.get_mdln();
            int mdln_size = EngAPI.get_mdln_size();

            string swrev = EngAPI.get_softrev();
            int swrev_size = EngAPI.get_softrev_size();

            // Encode results are OR-ed, so any negative return leaves ret negative, but encoding
            // continues after a failure.
            ret |= HSMS.D_PutITEM_L ( ref smsg, 2 );
            ret |= HSMS.D_PutItem ( ref smsg, DATA_TYPE.BINARY, ref ack01, 1 );
            ret |= HSMS.D_PutITEM_L ( ref smsg, 2 );
            ret |= HSMS.D_PutItem ( ref smsg, DATA_TYPE.ASCII, mdln, mdln_size );
            ret |= HSMS.D_PutItem ( ref smsg, DATA_TYPE.ASCII, swrev, swrev_size );

            return ret;
        }
    }
}
