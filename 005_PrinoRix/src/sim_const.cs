/*
 * Holds the integer state codes and location strings used by the simulator, and turns a simulator
 * sequence state back into its name. Constants are grouped by the state they describe. Numbering
 * restarts at 0 in each group, so one value means different things in different groups and has to
 * be read together with its group. Only the SOPE_ sequence states have a name lookup; every other
 * group is plain values.
 */
using System;

namespace PrinoRix
{
    /// <summary>
    /// All members are const or static, so callers use the class name directly and never need an
    /// instance.
    /// </summary>
    class sim_const
    {
        //
        // m_state: sim_state table
        //

        public const Int32 SOPE_IDLE = 0;
        /// <summary>
        /// Sequence states climb by one per step, from SOPE_IDLE at 0 through loading, processing
        /// and unloading to 19, with no gaps; inserting a step in the middle would shift every
        /// later value.
        /// </summary>
        public const Int32 SOPE_LOAD_START = 1; public const Int32 SOPE_LOAD_END = 2;
        public const Int32 SOPE_READ_CARID = 3; public const Int32 SOPE_PORT_ASSOCIATED = 4;
        public const Int32 SOPE_ID_VERIFY_END = 5;  public const Int32 SOPE_OPEN_FOUP = 6;
        public const Int32 SOPE_READ_SLOTMAP = 7; public const Int32 SOPE_SLOTMAP_VERIFY_END = 8;
        public const Int32 SOPE_PPID_READY = 9;
        public const Int32 SOPE_PRJ_READY = 10; public const Int32 SOPE_CJ_READY = 11;
        public const Int32 SOPE_PROC_START = 12; public const Int32 SOPE_PROC_END = 13;
        public const Int32 SOPE_PRJ_COMPLETE = 14; public const Int32 SOPE_CJ_COMPLETE = 15;
        public const Int32 SOPE_CJ_DELETE = 16; public const Int32 SOPE_CLOSE_FOUP = 17;
        public const Int32 SOPE_UNLOAD_START = 18; public const Int32 SOPE_UNLOAD_END = 19;

        //
        // ComState (SEMI-Standard Value )
        //

        public const Int32 ST_COMM_DISABLED = 0; public const Int32 ST_COMM_ENABLED = 1;
        /// <summary>
        /// Communication state values run 0 to 5, from disabled, through not communicating and the
        /// two waiting states, to communicating.
        /// </summary>
        public const Int32 ST_NOT_COMMUNICATING = 2;
        public const Int32 ST_WAIT_CRA = 3; public const Int32 ST_WAIT_DELAY = 4;
        public const Int32 ST_COMMUNICATING = 5;

        //
        // E87 (SEMI-Standard Value )
        //

        //PortTransferState
        public const Int32 ST_PortTrOutOfService = 0;
        /// <summary>
        /// Each E87 status group below numbers its own values from 0, so ST_PortTrOutOfService and
        /// ST_PortNotAssociated are both 0.
        /// </summary>
        public const Int32 ST_PortTrTransferBlocked = 1;
        public const Int32 ST_PortTrReadyToLoad = 2;
        public const Int32 ST_PortTrReadyToUnload = 3;
        //PortAssociationState
        public const Int32 ST_PortNotAssociated = 0;
        public const Int32 ST_PortAssociated = 1;
        //CarrierIDStatus
        public const Int32 ST_CarIdNotRead = 0;
        public const Int32 ST_CarIdWaitingForHost = 1;
        public const Int32 ST_CarIdVerificationOK = 2;
        public const Int32 ST_CarIdVerificationFail = 3;
        /// <summary>
        /// 4 is the not-exist value here, and the accessing and slot map groups also use 4 for
        /// their not-exist value.
        /// </summary>
        public const Int32 ST_CarIdNotExist = 4;
        //CarrierAccessingStatus
        public const Int32 ST_CarProcNotAccess = 0; public const Int32 ST_CarProcInAccess = 1;
        public const Int32 ST_CarProcComplete = 2; public const Int32 ST_CarProcStopped = 3;
        public const Int32 ST_CarProcNotExist = 4;
        //SlotMapStatus
        public const Int32 ST_SlotMapNotRead = 0;
        public const Int32 ST_SlotMapWaitingForHost = 1;
        public const Int32 ST_SlotMapVerificationOK = 2;
        public const Int32 ST_SlotMapVerificationFail = 3;
        public const Int32 ST_SlotNotExist = 4;

        //
        // Tool Specific
        //

        public const string USAGE_Product = "PRODUCT"; public const string USAGE_NPW = "NPW";

        /// <summary>
        /// Three ports, each with an undocked and a docked location: the first digit is the port
        /// number and the second is 1 for undock or 2 for dock, so port 2 docked is "L22".
        /// </summary>
        public const string LOC_PT1_UNDOCK = "L11"; public const string LOC_PT1_DOCK = "L12";
        public const string LOC_PT2_UNDOCK = "L21"; public const string LOC_PT2_DOCK = "L22";
        public const string LOC_PT3_UNDOCK = "L31"; public const string LOC_PT3_DOCK = "L32";

        //
        // Tool specific
        //

        // Tool define variable s
        public const Int32 ST_AtSource = 0;
        /// <summary>
        /// Substrate location values run 0 to 2.
        /// </summary>
        public const Int32 ST_AtWork = 1;
        public const Int32 ST_AtDestinatin = 2;
        /// <summary>
        /// Substrate processing states run 0 to 6; the occupancy, type, usage and confirmation
        /// groups after them each restart at 0.
        /// </summary>
        public const Int32 ST_SUBST_NeedsProcessing = 0;
        public const Int32 ST_SUBST_InProcess = 1;
        public const Int32 ST_SUBST_Processed = 2;
        public const Int32 ST_SUBST_Aborted = 3;
        public const Int32 ST_SUBST_Stopped = 4;
        public const Int32 ST_SUBST_Rejected = 5;
        public const Int32 ST_SUBST_Lost = 6;
        public const Int32 ST_SUBST_Unoccupied = 0;
        public const Int32 ST_SUBST_Occupied = 1;
        public const Int32 SUBST_TYPE_Wafer = 0;
        public const Int32 SUBST_TYPE_FlatPanel = 1;
        public const Int32 SUBST_TYPE_CD = 2;
        public const Int32 SUBST_TYPE_Mask = 3;
        public const Int32 SUBST_USAGE_Product = 0;
        public const Int32 SUBST_USAGE_Test = 1;
        public const Int32 SUBST_USAGE_Filler = 2;
        public const Int32 ST_SUBST_NotConfirmed = 0;
        public const Int32 ST_SUBST_WaitingForHost = 1;
        public const Int32 ST_SUBST_Confirmed = 2;
        public const Int32 ST_SUBST_ConfirmationFailed = 3;
        /// <summary>
        /// Control job states run 0 to 5, from queued to completed.
        /// </summary>
        public const Int32 ST_CJ_Queued = 0;
        public const Int32 ST_CJ_Selected = 1;
        public const Int32 ST_CJ_WaitingForHost = 2;
        public const Int32 ST_CJ_Executing = 3;
        public const Int32 ST_CJ_Paused = 4;
        public const Int32 ST_CJ_Completed = 5;

        // Tool define Process Job State
        public const Int32 ST_PRJ_Pooled = 0;
        /// <summary>
        /// Process job states continue from ST_PRJ_Pooled at 0 up to ST_PRJ_Aborting at 9.
        /// </summary>
        public const Int32 ST_PRJ_Settingup = 1;
        public const Int32 ST_PRJ_WaitingForHost = 2;
        public const Int32 ST_PRJ_Processing = 3;
        public const Int32 ST_PRJ_ProcessComplete = 4;
        public const Int32 ST_PRJ_Reserved = 5;
        public const Int32 ST_PRJ_Pausing = 6;
        public const Int32 ST_PRJ_Paused = 7;
        public const Int32 ST_PRJ_Stopping = 8;
        public const Int32 ST_PRJ_Aborting = 9;

        /// <summary>
        /// Maps a SOPE_ state code to a readable name by testing the values in ascending order. Any
        /// value outside 0 to 19 falls through to "SOPE_??????????" instead of throwing. For
        /// example, 12 fails the first twelve tests and returns "SOPE_PROC_START".
        /// </summary>
        public static string get_sim_state_name(Int32 st)
        {
            // Each test compares against the constant, not a literal, so renumbering a SOPE_ value
            // keeps this lookup in step; a newly added state still needs its own test or it prints
            // as unknown.
            if (st == SOPE_IDLE) return "SOPE_IDLE";
            else if (st == SOPE_LOAD_START) return "SOPE_LOAD_START";
            else if (st == SOPE_LOAD_END) return "SOPE_LOAD_END";
            else if (st == SOPE_READ_CARID) return "SOPE_READ_CARID";
            else if (st == SOPE_PORT_ASSOCIATED) return "SOPE_PORT_ASSOCIATED";
            else if (st == SOPE_ID_VERIFY_END) return "SOPE_SOPE_ID_VERIFY_END";
            else if (st == SOPE_OPEN_FOUP) return "SOPE_OPEN_FOUP";
            else if (st == SOPE_READ_SLOTMAP) return "SOPE_READ_SLOTMAP";
            else if (st == SOPE_SLOTMAP_VERIFY_END) return "SOPE_SLOTMAP_VERIFY_END";
            else if (st == SOPE_PPID_READY) return "SOPE_PPID_READY";
            else if (st == SOPE_PRJ_READY) return "SOPE_PRJ_READY";
            else if (st == SOPE_CJ_READY) return "SOPE_CJ_READY";
            else if (st == SOPE_PROC_START) return "SOPE_PROC_START";
            else if (st == SOPE_PROC_END) return "SOPE_PROC_END";
            else if (st == SOPE_PRJ_COMPLETE) return "SOPE_PRJ_COMPLETE";
            else if (st == SOPE_CJ_COMPLETE) return "SOPE_CJ_COMPLETE";
            else if (st == SOPE_CJ_DELETE) return "SOPE_CJ_DELETE";
            else if (st == SOPE_CLOSE_FOUP) return "SOPE_CLOSE_FOUP";
            else if (st == SOPE_UNLOAD_START) return "SOPE_UNLOAD_START";
            else if (st == SOPE_UNLOAD_END) return "SOPE_UNLOAD_END";
            else return "SOPE_??????????";
        }
    }
}
