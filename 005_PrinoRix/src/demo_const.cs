using System;
using CYVADOR;

namespace PrinoRix
{
    // 定数定義: the names the handlers and the WP threads use. Values as 006 (VB) writes them:
    // message function numbers, SECS item codes, WP states (DshWpInfo.SOPE_*), monitor window
    // messages (wm_msg.WM_*), variable ids of the shipped definition file.

    /// <summary>Function number of a message (poll compares mmsg.function).</summary>
    enum COMM_FUNC
    {
        S1F3 = 3, S1F15 = 15, S1F16 = 16, S1F17 = 17, S1F65 = 65,
        S2F17 = 17, S2F23 = 23, S2F41 = 41, S2F43 = 43, S2F45 = 45, S2F49 = 49,
        S3F17 = 17, S3F23 = 23, S3F24 = 24, S3F25 = 25, S3F26 = 26, S3F27 = 27, S3F35 = 35,
        S5F1 = 1, S6F1 = 1, S6F11 = 11, S6F13 = 13,
        S7F1 = 1, S7F2 = 2, S7F3 = 3, S7F4 = 4, S7F5 = 5, S7F23 = 23, S7F24 = 24, S7F25 = 25, S7F26 = 26, S7F27 = 27, S7F29 = 29,
        S10F1 = 1, S10F2 = 2, S10F3 = 3, S10F5 = 5,
        S14F9 = 9, S14F10 = 10, S14F11 = 11, S14F19 = 19, S14F21 = 21,
        S15F3 = 3, S15F4 = 4, S15F5 = 5, S15F13 = 13, S15F17 = 17,
        S16F5 = 5, S16F11 = 11, S16F15 = 15, S16F16 = 16, S16F17 = 17, S16F27 = 27
    }

    enum COMM_STREAM { S10 = 10 }

    /// <summary>Item codes for HSMS.D_PutItem / D_GetItem.</summary>
    static class DataItem
    {
        public const int L = HSMS.ICODE_L, A = HSMS.ICODE_A, B = HSMS.ICODE_B, U1 = HSMS.ICODE_U1, U4 = HSMS.ICODE_U4;
    }

    /// <summary>Steps of WpProc / WpUnload and the monitor messages they send.</summary>
    static class WP_SUB
    {
        public const int EQ_PROC_READY = DshWpInfo.SOPE_WAIT_FOR_RCP;
        public const int EQ_PROC_READY_RECEIVED = DshWpInfo.SOPE_WAIT_FOR_PRJ;
        public const int EQ_PROC_Ready_Check_Pressed_Start = DshWpInfo.SOPE_WAIT_FOR_CJ;
        public const int EQ_PROC_Ready_Check_Pressed_Starting = DshWpInfo.SOPE_CJ_READY;
        public const int EQ_PROC_Controljob_Ready_Start_Go = DshWpInfo.SOPE_WAIT_FOR_PROC_START;
        public const int EQ_PROC_EXEC_FINISH = DshWpInfo.SOPE_WAIT_FOR_PROC_END;
        public const int PRJ_COMPLETE = DshWpInfo.SOPE_PRJ_COMPLETE;
        public const int CJ_COMPLETE = DshWpInfo.SOPE_CJ_COMPLETE;
        public const int EQ_CJ_DELETE = DshWpInfo.SOPE_WAIT_FOR_CJ_DELETE;
        public const int EQ_UNLOAD_READY = DshWpInfo.SOPE_UNLOAD_IDLE;
        public const int EQ_FOUP_WAIT_FOR_CULLOUT = DshWpInfo.SOPE_CLOSE_FOUP;
        public const int EQ_READY_TO_UNLOAD = DshWpInfo.SOPE_UNLOAD_START;
        public const int EQ_UNLOAD_TURN_FINISH = DshWpInfo.SOPE_UNLOAD_END;

        public const int DSHWP_SET_RCP_INFO = wm_msg.WM_rcpid;
        public const int DSHWP_SET_PRJ_INFO = wm_msg.WM_prjid;
        public const int DSHWP_SET_CJ_INFO = wm_msg.WM_cjid;
        public const int DSHWP_PRJ_IN_PROCESS = wm_msg.WM_btnProcStart;
        public const int DSHWP_PRJ_FINISH = wm_msg.WM_btnProcEnd;
        public const int DSHWP_CARIN_COMPLETED = wm_msg.WM_btnCloseFoup;
        public const int DSHWP_READY_TO_UNLOAD = wm_msg.WM_btnUnload;
    }

    /// <summary>Process-step states in which a received job message is handed on to WpProc.</summary>
    enum PROC_STATE
    {
        STATE_RECIPEREAD = WP_SUB.EQ_PROC_READY,
        STATE_CJRECEIVED = WP_SUB.EQ_PROC_READY_RECEIVED,
        STATE_PRJRECEIVED = WP_SUB.EQ_PROC_READY_RECEIVED,
        STATE_NOTEXIST = WP_SUB.EQ_PROC_Ready_Check_Pressed_Start
    }

    enum WP_COM_ID { PROC = DshWpInfo.ATTR_PROC }

    /// <summary>Codes of the WpProc messages (the stream/function of the message that caused them).</summary>
    static class resource
    {
        public const int MSG_PROC_RCPRECEIVED = DshWpInfo.REQ_MSG_S15F13;
        public const int MSG_PROC_PRJCREATED = DshWpInfo.REQ_MSG_S16F11;
        public const int MSG_PROC_CJCREATED = DshWpInfo.REQ_MSG_S14F9;
        public const int MSG_PROC_DELCJDONE = DshWpInfo.REQ_MSG_S14F11;
    }

    /// <summary>Collection events the equipment WP reports.</summary>
    static class CEID
    {
        public const uint CE_LoadTransferBlocked = 15792, CE_PrJobPooled = 15801, CE_CJobSelected = 15809,
            CE_ExecBegan = 15810, CE_PrJobSetup = 15811, CE_CarInAccess = 15812, CE_SubstInProcess = 15814,
            CE_PrJobProcessing = 15815, CE_SubstProcessingComplete = 15816, CE_ProcessingComplete = 15817,
            CE_PrJobComplete = 15825, CE_CJobComplete = 15826, CE_CJobDeleted = 15827, CE_CloseFoup = 15828,
            CE_CarComplete = 15829, CE_ReadyToUnload = 15856, CE_MaterialRemoved = 15858, CE_LoadNotAssociated = 15861;
    }

    enum SVID : uint { CURR_RCP_ID = 8226, CURR_PRJ_ID = 8227, CURR_CJ_ID = 8229 }

    /// <summary>Control-job state values (sim_const.ST_CJ_*) and the carrier access value of ReadyToUnload.</summary>
    static class EQP_State
    {
        public const int NOT_EXIST = sim_const.ST_CJ_Queued, CJOB_EXECUTING = sim_const.ST_CJ_Executing,
            CJOB_COMPLETED = sim_const.ST_CJ_Completed, READY_TO_UNLOAD = sim_const.ST_PortTrReadyToUnload;
    }

    /// <summary>ERRCODE of S16F12 / S16F16 (1, attribute error, in both cases as 006 sends it).</summary>
    static class PRJ_ERR
    {
        public const int PJ_BadID = 1, PJ_DupID = 1;
    }

    /// <summary>Error parameter of S15F14 / S15F18: 1 decode error, 10 recipe not found.</summary>
    static class RCP_ERR
    {
        public const int RR_R_Line = 1, RR_BadCode = 10;
    }

    /// <summary>Result of check_value.</summary>
    enum TV_CHECK_RESULT
    {
        TV_CHECK_RESULT_FINE = 0, TV_CHECK_RESULT_ERROR_UNDER = -2, TV_CHECK_RESULT_ERROR_OVER = -3
    }
}
