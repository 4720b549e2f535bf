/*
 * Collects the integer codes shared across the program: side selectors, reserved slot numbers,
 * communication and limit states, carrier, pod and reticle statuses, error and command codes,
 * format numbers and message identifiers. Each value is a plain int, so most groups restart at 0
 * and reuse the same small numbers; nothing stops a code from one group being passed where another
 * is expected, and the surrounding call decides its meaning. Several groups repeat the names and
 * values of OBJECT_CONST and S14_CONST. Message identifiers pack a stream and a function number
 * into a single int.
 */
namespace CYVADOR
{
	public	class	class_const
	{
		/// <summary>
		/// Two-way selector: 0 picks the host side and 1 the equipment side.
		/// </summary>
		public	const	int		SIDE_HOST						= 0	; 
		public	const	int		SIDE_EQ						= 1	; 

		/// <summary>
		/// Each _RSV_ group numbers its slots from 0 on its own, so CEX_RSV_LIMIT and
		/// ECX_RSV_SPOOL_MAX are both 2 but stand for different slots.
		/// </summary>
		public	const	int		CEX_RSV_COMMUNICATING			= 0	; 
		public	const	int		CEX_RSV_SPOOL_END				= 1	; 
		public	const	int		CEX_RSV_LIMIT					= 2	; 

		/// <summary>
		/// This group has a single entry, valued 1, and no entry for 0.
		/// </summary>
		public	const	int		RPX_RSV_LIMIT					= 1	; 

		/// <summary>
		/// Six slots numbered 0 to 5.
		/// </summary>
		public	const	int		ECX_RSV_MDLN					= 0	; 
		public	const	int		ECX_RSV_SOFTREV				= 1	; 
		public	const	int		ECX_RSV_SPOOL_MAX				= 2	; 
		public	const	int		ECX_RSV_SPOOL_OVERWRITE		= 3	; 
		public	const	int		ECX_RSV_INIT_COMMSTATE		= 4	; 
		public	const	int		ECX_RSV_SPOOL_ENABLE			= 5	; 

		/// <summary>
		/// Eleven slots numbered 0 to 10; SVX_RSV_LIMIT_DIR continues the run at 10 after the blank
		/// line.
		/// </summary>
		public	const	int		SVX_RSV_CLOCK					= 0	; 
		public	const	int		SVX_RSV_COMMUNICATING			= 1	; 
		public	const	int		SVX_RSV_SPOOL_STATE			= 2	; 
		public	const	int		SVX_RSV_SPOOL_TOTAL			= 3	; 
		public	const	int		SVX_RSV_SPOOL_ACTUAL			= 4	; 
		public	const	int		SVX_RSV_SPOOL_STIME			= 5	; 
		public	const	int		SVX_RSV_SPOOL_FTIME			= 6	; 
		public	const	int		SVX_RSV_LIMIT_VID				= 7	; 
		public	const	int		SVX_RSV_LIMIT_DVVAL			= 8	; 
		public	const	int		SVX_RSV_LIMIT_ID				= 9	; 

		public	const	int		SVX_RSV_LIMIT_DIR				= 10; 

 
		/// <summary>
		/// Six communication states numbered 0 to 5; the ST_LIMIT_ group below uses the same prefix
		/// and overlaps on 0 to 2.
		/// </summary>
		public	const	int		ST_COMM_DISABLED				= 0	; 
		public	const	int		ST_COMM_ENABLED				= 1	; 
		public	const	int		ST_NOT_COMMUNICATING			= 2	; 
		public	const	int		ST_WAIT_CRA					= 3	; 
		public	const	int		ST_WAIT_DELAY					= 4	; 
		public	const	int		ST_COMMUNICATING				= 5	; 

		/// <summary>
		/// Three-way selector numbered 0 to 2.
		/// </summary>
		public	const	int		RP_ATTR_V						= 0	; 
		public	const	int		RP_ATTR_SV					= 1	; 
		public	const	int		RP_ATTR_EC					= 2	; 

		/// <summary>
		/// Limit states 0 to 2 and, separately, two directions numbered 0 and 1.
		/// </summary>
		public	const	int		ST_LIMIT_RESET					= 0	; 
		public	const	int		ST_LIMIT_IN_RANGE				= 1	; 
		public	const	int		ST_LIMIT_OUT_RANGE			= 2	; 

		public	const	int		DIR_LIMIT_UP					= 0	; 
		public	const	int		DIR_LIMIT_DOWN				= 1	; 


		/// <summary>
		/// Each carrier group below numbers from 0, so CAR_PRODUCT, CAR_ID_NOT_READ,
		/// CAR_NOT_ACCESSED and CAR_SMAP_NOTREAD are all 0, and only the carrier field being read
		/// tells them apart.
		/// </summary>
		public	const	int		CAR_PRODUCT		=0; 
		public	const	int		CAR_TEST			=1;
		public	const	int		CAR_DUMMY			=2; 
		public	const	int		CAR_FILLER		=3;
		
		public	const	int		CAR_ID_NOT_READ		= 0;
		public	const	int		CAR_ID_READ			= 1;
		public	const	int		CAR_ID_VER_OK		= 2;
		public	const	int		CAR_ID_VER_FAIL		= 3;


		/// <summary>
		/// Access states 0 to 3.
		/// </summary>
		public	const	int		CAR_NOT_ACCESSED	= 0;
		public	const	int		CAR_IN_ACCESS		= 1;
		public	const	int		CAR_COMPLETE		= 2;
		public	const	int		CAR_STOPPED			= 3;


		/// <summary>
		/// Slot-map states 0 to 3, in the same order as the ID-status group above.
		/// </summary>
		public	const	int		CAR_SMAP_NOTREAD	= 0;
		public	const	int		CAR_SMAP_READ		= 1;
		public	const	int		CAR_SMAP_VER_OK		= 2;
		public	const	int		CAR_SMAP_VER_FAILED	= 3;



		/// <summary>
		/// 0 means success, and each of the values 1 to 11 names a distinct failure.
		/// </summary>
		public	const	int		ERC_OK					= 0;
		public	const	int		ERC_OBJ_ERROR			= 1;
		public	const	int		ERC_TARGET_OBJ_ERROR	= 2;
		public	const	int		ERC_OBJ_INSTANCE_ERROR	= 3;
		public	const	int		ERC_OBJ_ATTR_ERROR		= 4;
		public	const	int		ERC_OBJ_RO_ERROR		= 5;
		public	const	int		ERC_OBJ_TYPE_ERROR		= 6;
		public	const	int		ERC_OBJ_ATTRVAL_ERROR	= 7;
		public	const	int		ERC_SYNTAX_ERROR		= 8;
		public	const	int		ERC_OBJ_CHECK_ERROR		= 9;
		public	const	int		ERC_INVALID             =10;
		public	const	int		ERC_OBJ_BUSY_ERROR		=11;

		/// <summary>
		/// These object and attribute codes match S14_CONST value for value; attribute codes
		/// restart at 0 for each object kind.
		/// </summary>
		public const int OBJ_ControlJob = 0;
		public const int OBJ_Carrier    = 1;
		public const int OBJ_Substrate  = 2;

		public const int ATTR_CJ_State  = 0;

		public const int ATTR_CarIdStatus       = 0;
		public const int ATTR_CarAccessStatus   = 1;
		public const int ATTR_CarSlotMapStatus  = 2;
		public const int ATTR_CarlocationID     = 3;

		public const int ATTR_SubstIdStatus     = 0;
		public const int ATTR_SubstLocId        = 1;
		public const int ATTR_SubstMid          = 2;

		/// <summary>
		/// Pod commands numbered 0 to 19.
		/// </summary>
		public const int POD_Bind               =0;
		public const int POD_CancelPod          =1;
		public const int POD_CancelPodNotification= 2;
		public const int POD_CancelPodOut       =3;
		public const int POD_CancelPodAtPort    =4;
		public const int POD_CancelBind         =5;
		public const int POD_Clamp              =6;
		public const int POD_ClosePod           =7;
		public const int POD_IndexDown          =8;
		public const int POD_IndexUp            =9;
		public const int POD_OpenPod            =10;
		public const int POD_PodComplete        =11;
		public const int POD_PodIn              =12;
		public const int POD_PodNotification    =13;
		public const int POD_PodOut             =14;
		public const int POD_PodRelease         =15;
		public const int POD_PodTagReadData     =16;
		public const int POD_PodTagWriteData    =17;
		public const int POD_ProceedWithPod     =18;
		public const int POD_Unclamp            =19;

		/// <summary>
		/// Pod attribute codes 0 to 9 share the POD_ prefix and values with the commands above, so
		/// POD_ObjType and POD_Bind are both 0.
		/// </summary>
		public const int POD_ObjType                =0;
		public const int POD_ObjId                  =1;
		public const int POD_Capacity               =2;
		public const int POD_ReticlePodAccessingStatus=3;
		public const int POD_PodIDStatus            =4;
		public const int POD_ContentMap             =5;
		public const int POD_ReticlePodLocationID   =6;
		public const int POD_ReticlePodLockingStatus=7;
		public const int POD_SlotMap                =8;
		public const int POD_SlotMapStatus          =9;
		/// <summary>
		/// Reticle commands 0 to 5 followed by their parameter indices 0 to 5; the RTC_ and RTCPN_
		/// groups further down repeat these values under other names.
		/// </summary>
		public const int SVCR_CancelMoveReticle     =0;
		public const int SVCR_MoveReticle           =1;
		public const int SVCR_OkToUseReticle        =2;
		public const int SVCR_RejectReticle         =3;
		public const int SVCR_Re_qualifyReticle     =4;
		public const int SVCR_ProceedWithReticle    =5;
		public const int SVCRP_ReticleID     =0;
		public const int SVCRP_PortID   =1;
    
		public const int SVCRP_DestinationLocation  =2;
		public const int SVCRP_SourceLocation       =3;
		public const int SVCRP_QualificationIntervalTime    =4;
		public const int SVCRP_Status   =5;
		/// <summary>
		/// Four states numbered 0 to 3.
		/// </summary>
		public const int RCPST_SETUP                    =0;
		public const int RCPST_READY                    =1;
		public const int RCPST_SELECTING                =2;
		public const int RCPST_STOP                     =3;

		/// <summary>
		/// Ten process states numbered 0 to 9.
		/// </summary>
		public const int PRST_QUEUED                    =0;
		public const int PRST_SETTING_UP                =1;
		public const int PRST_WAITING_FOR_START         =2;
		public const int PRST_PROCESSING                =3;
		public const int PRST_PROCESS_COMPLETE          =4;
		public const int PRST_RESERVED                  =5;
		public const int PRST_PAUSING                   =6;
		public const int PRST_PAUSED                    =7;
		public const int PRST_STOPPING                  =8;
		public const int PRST_ABORTING                  =9;

		public const int MF_CARRIER=13;
		public const int MF_MATERIAL=14;
		/// <summary>
		/// These match OBJECT_CONST, and EN_ObjID to EN_State are the positions in its name table,
		/// so OBJECT_CONST.get_attr_name(class_const.EN_State) returns "State".
		/// </summary>
		public	const	int	EN_ControlJob	=0;
		public	const	int	EN_Substrate	=1;
		public	const	int	EN_xxx2		=2;
		public	const	int	EN_ObjID					=0;
		public	const	int	EN_CarrierInputSpec			=1;
		public	const	int	EN_CurrentPRJob				=2;
		public	const	int	EN_DataCollectionPlan		=3;
		public	const	int	EN_MtrlOutByStatus			=4;
		public	const	int	EN_MtrlOutSpec				=5;
		public	const	int	EN_PauseEvent				=6;
		public	const	int	EN_ProcessingCtrlSpec		=7;
		public	const	int	EN_ProcessingOrderMgmt		=8;
		public	const	int	EN_PRJobStatusList			=9;
		public	const	int	EN_StartMethod				=10;
		public	const	int	EN_State					=11;

		/// <summary>
		/// Command codes start at 1, with no command at 0.
		/// </summary>
		public	const	int		CJ_Start		=1;
		public	const	int		CJ_Pause		=2;
		public	const	int		CJ_Resume		=3;
		public	const	int		CJ_Cancel		=4;
		public	const	int		CJ_Deselect		=5;
		public	const	int		CJ_Stop			=6;
		public	const	int		CJ_Abort		=7;
		public	const	int		CJ_CJHOQ		=8;

		/// <summary>
		/// Substrate attribute codes run from 16 to 29 without a gap.
		/// </summary>
		public	const	int		SO_ObjID					= 16;
		public	const	int		SO_AcquiredID				= 17;
		public	const	int		SO_BatchLocID				= 18;
		public	const	int		SO_LotID					= 19;
		public	const	int		SO_MaterialStatus			= 20;
		public	const	int		SO_SubstDestination			= 21;
		public	const	int		SO_SubstHistory				= 22;
		public	const	int		SO_SubstIDStatus			= 23;
		public	const	int		SO_SubstLocID				= 24;
		public	const	int		SO_SubstProcState			= 25;
		public	const	int		SO_SubstSource				= 26;
		public	const	int		SO_SubstState				= 27;
		public	const	int		SO_SubstType				= 28;
		public 	const	int		SO_SubstUsage				= 29;
		/// <summary>
		/// Substrate commands numbered 1 to 4.
		/// </summary>
		public	const	int		SC_CancelSubstrate			= 1;
		public	const	int		SC_ChangeSubstrateState		= 2;
		public	const	int		SC_ProceedWithSubstrate		= 3;
		public	const	int		SC_UpdateSubstrateObject	= 4;


		/// <summary>
		/// Values 0 to 4 equal the SVCR_ commands of the same name, but this group has no
		/// counterpart to SVCR_ProceedWithReticle (5).
		/// </summary>
		public const int RTC_CancelMoveReticle=0;
		public const int RTC_MoveReticle=1;
		public const int RTC_OktoUseReticle=2;
		public const int RTC_RejectReticle=3;
		public const int RTC_Re_qualifyReticle=4;

		/// <summary>
		/// Same values as SVCRP_ReticleID to SVCRP_Status.
		/// </summary>
		public const int RTCPN_ReticleID=0;
		public const int RTCPN_PortID=1;
		public const int RTCPN_DestinationLocation=2;
		public const int RTCPN_SourceLocation=3;
		public const int RTCPN_QualificationIntervalTime=4;
		public const int RTCPN_Status=5;


		/// <summary>
		/// 65536 is 2 to the 16th, that is 64 times 1024.
		/// </summary>
		public const int LIST_BUFF_SIZE=65536;


		public	const	int		EI_NO_FILE			=	100  ;


 /*	Control Job Common Command	*/

		public	const	int	CMD_ERC_abort	=0;
		/// <summary>
		/// Starting from abort at 0, this numbering runs to 7 and then continues at 8 to 10 in the
		/// group below instead of restarting, so all eleven codes are distinct.
		/// </summary>
		public	const	int	CMD_ERC_cancel	=1;
		public	const	int	CMD_ERC_infoupdate=2;
		public	const	int	CMD_ERC_pause	=3;
		public	const	int	CMD_ERC_resume	=4;
		public	const	int	CMD_ERC_stage	=5;
		public	const	int	CMD_ERC_stagedelete =6;
		public	const	int	CMD_ERC_transfer	=7;

		/*	PJCommand	*/
		public	const	int	CMD_ERC_pp_select	=8;
		/// <summary>
		/// Continues from 8 above.
		/// </summary>
		public	const	int	CMD_ERC_start		=9;
		public	const	int	CMD_ERC_stop		=10;


		/*	RETICLE ATTRIBUTE STATE			*/

		public const int RTC_ST_RETICLE_NOT_PRESENT=0;
		/// <summary>
		/// Reticle states run from 0, on the line above, to 7.
		/// </summary>
		public const int RTC_ST_WAITING_QUALIFICATION=1;
		public const int RTC_ST_READING_ID=2;
		public const int RTC_ST_QUALIFIED=3;
		public const int RTC_ST_IN_USE=4;
		public const int RTC_ST_REJECTED=5;
		public const int RTC_ST_RETICLE_WAITING_FOR_HOST=6;
		public const int RTC_ST_PARTICLE_INSPECTION=7;

		/// <summary>
		/// Two-valued allocation flag.
		/// </summary>
		public const int RTC_NOT_ALLOCATED		=0;
		public const int RTC_ALLOCATED			=1;

		/*	RETICLEPOD ATTRIBUTE STATE		*/

		public const int POD_ST_ID_NOT_READ=0;
		/// <summary>
		/// Pod ID states run from 0, on the line above, to 3.
		/// </summary>
		public const int POD_ST_WAITING_FOR_HOST=1;
		public const int POD_ST_VERIFICATION_OK=2;
		public const int POD_ST_VAERIFICATION_FAILED=3;

		/// <summary>
		/// Access states 0 to 3.
		/// </summary>
		public const int POD_ACC_NOT_AVAILABLE=0;
		public const int POD_ACC_AVAILABLE=1;
		public const int POD_ACC_IN_ACCESS=2;
		public const int POD_ACC_COMPLETE=3;

		/// <summary>
		/// Locking states 0 to 2.
		/// </summary>
		public const int POD_LOCK_NOT_LOCKED=0;
		public const int POD_LOCK_RELEASED_AND_LOCKED=1;
		public const int POD_LOCK_HOLD=2;

		/// <summary>
		/// Per-slot contents 0 to 2, distinct from the slot-map status group that follows.
		/// </summary>
		public const int POD_SLOTMAP_UNDEFINED=0;
		public const int POD_SLOTMAP_EMPTY=1;
		public const int POD_SLOTMAP_OCCUPIED=2;

		/// <summary>
		/// Slot-map status 0 to 3, in the same order as the pod ID states above.
		/// </summary>
		public const int POD_SLOTMAP_ST_NOT_READ=0;
		public const int POD_SLOTMAP_ST_WAITING_FOR_HOST=1;
		public const int POD_SLOTMAP_ST_VERIFICATION_OK=2;
		public const int POD_SLOTMAP_ST_VERIFICATION_FAILED=3;



		/*	ATTRIBUTE FORMAT NO		*/

		public	const	int	X_FMT_ALID		= 0;
		/// <summary>
		/// Format numbers run from 0, on the line above, to 17 without a gap.
		/// </summary>
		public	const	int	X_FMT_VID		= 1;
		public	const	int	X_FMT_ECID		= 2;
		public	const	int	X_FMT_DVID		= 3;
		public	const	int	X_FMT_SVID		= 4;
		public	const	int	X_FMT_LIMITID	= 5;
		public	const	int	X_FMT_TRID		= 6;
		public	const	int	X_FMT_SMPLN		= 7;
		public	const	int	X_FMT_RPID		= 8;
		public	const	int	X_FMT_CEID		= 9;
		public	const	int	X_FMT_DATAID	= 10;
		public	const	int	X_FMT_PPID		= 11;
		public	const	int	X_FMT_PPBODY	= 12;
		public	const	int	X_FMT_LENGTH	= 13;
		public	const	int	X_FMT_PTN		= 14;
		public	const	int	X_FMT_DATALENGTH= 15;
		public	const	int	X_FMT_OPID		= 16;
		public	const	int	X_FMT_ERRCODE	= 17;

 

		/*	Command	*/

		public	const	int	CM_ABORT	=0;
		/// <summary>
		/// Runs from 0 (abort, on the line above) to 5 in a different order from the CJ_ codes:
		/// CM_START is 5 while CJ_Start is 1, and CM_ABORT is 0 while CJ_Abort is 7, so the two
		/// groups cannot be swapped for each other.
		/// </summary>
		public	const	int	CM_STOP		=1;
		public	const	int	CM_CANCEL	=2;
		public	const	int	CM_PAUSE	=3;
		public	const	int	CM_RESUME	=4;
		public	const	int	CM_START	=5;


		/* index returned from attr_comp() */

		public	const	int	EI_LESS	=-2;
		/// <summary>
		/// Both results are negative, so neither can equal an index of 0 or more, nor the -1 that
		/// OBJECT_CONST.get_attr_index returns when a name is not found.
		/// </summary>
		public	const	int	EI_GREATER=-3;

		/// <summary>
		/// Each identifier is stream times 256 plus function: M_S1F1 = 1*256 + 1 = 257, and M_S2F13
		/// = 2*256 + 13 = 525. For functions under 256 the stream is the value divided by 256 and
		/// the function is the remainder.
		/// </summary>
		public const int M_S1F1 = 257;
		public const int M_S1F2 = 258;
		public const int M_S1F3 = 259;
		public const int M_S1F4 = 260;
		public const int M_S1F11 = 267;
		public const int M_S1F12 = 268;
		public const int M_S1F13 = 269;
		public const int M_S1F14 = 270;
		public const int M_S1F15 = 271;
		public const int M_S1F16 = 272;
		public const int M_S1F17 = 273;
		public const int M_S1F18 = 274;
		public const int M_S2F13 = 525;
		public const int M_S2F14 = 526;
		public const int M_S2F15 = 527;
		public const int M_S2F16 = 528;
		public const int M_S2F17 = 529;
		public const int M_S2F18 = 530;
		public const int M_S2F23 = 535;
		public const int M_S2F24 = 536;
		public const int M_S2F29 = 541;
		public const int M_S2F30 = 542;
		public const int M_S2F31 = 543;
		public const int M_S2F32 = 544;
		public const int M_S2F33 = 545;
		public const int M_S2F34 = 546;
		public const int M_S2F35 = 547;
		public const int M_S2F36 = 548;
		public const int M_S2F37 = 549;
		public const int M_S2F38 = 550;
		public const int M_S2F39 = 551;
		public const int M_S2F40 = 552;
		public const int M_S2F41 = 553;
		public const int M_S2F42 = 554;
		public const int M_S2F43 = 555;
		public const int M_S2F44 = 556;
		public const int M_S2F45 = 557;
		public const int M_S2F46 = 558;
		public const int M_S2F47 = 559;
		public const int M_S2F48 = 560;
		public const int M_S2F49 = 561;
		public const int M_S2F50 = 562;
		public const int M_S3F15 = 783;
		public const int M_S3F16 = 784;
		public const int M_S3F17 = 785;
		public const int M_S3F18 = 786;
		public const int M_S3F23 = 791;
		public const int M_S3F24 = 792;
		public const int M_S3F25 = 793;
		public const int M_S3F26 = 794;
		public const int M_S3F27 = 795;
		public const int M_S3F28 = 796;
		public const int M_S3F35 = 803;
		public const int M_S3F36 = 804;
		public const int M_S4F25 = 1049;
		public const int M_S4F26 = 1050;
		/// <summary>
		/// Stream 5 starts at 5*256 = 1280, so M_S5F8 = 1280 + 8 = 1288.
		/// </summary>
		public const int M_S5F1 = 1281;
		public const int M_S5F2 = 1282;
		public const int M_S5F3 = 1283;
		public const int M_S5F4 = 1284;
		public const int M_S5F5 = 1285;
		public const int M_S5F6 = 1286;
		public const int M_S5F7 = 1287;
		public const int M_S5F8 = 1288;
		public const int M_S6F1 = 1537;
		public const int M_S6F2 = 1538;
		public const int M_S6F5 = 1541;
		public const int M_S6F6 = 1542;
		public const int M_S6F11 = 1547;
		public const int M_S6F12 = 1548;
		public const int M_S6F13 = 1549;
		public const int M_S6F14 = 1550;
		public const int M_S6F15 = 1551;
		public const int M_S6F16 = 1552;
		public const int M_S6F19 = 1555;
		public const int M_S6F20 = 1556;
		public const int M_S6F21 = 1557;
		public const int M_S6F22 = 1558;
		public const int M_S6F23 = 1559;
		public const int M_S6F24 = 1560;
		/// <summary>
		/// Stream 7 starts at 7*256 = 1792, so M_S7F1 = 1793.
		/// </summary>
		public const int M_S7F1	= 1793;
		public const int M_S7F2 = 1794;
		public const int M_S7F3 = 1795;
		public const int M_S7F4 = 1796;
		public const int M_S7F5 = 1797;
		public const int M_S7F6 = 1798;
		public const int M_S7F17 = 1809;
		public const int M_S7F18 = 1810;
		public const int M_S7F19 = 1811;
		public const int M_S7F20 = 1812;
		public const int M_S7F23 = 1815;
		public const int M_S7F24 = 1816;
		public const int M_S7F25 = 1817;
		public const int M_S7F26 = 1818;
		public const int M_S7F27 = 1819;
		public const int M_S7F28 = 1820;
		public const int M_S7F29 = 1821;
		public const int M_S7F30 = 1822;
		/// <summary>
		/// Stream 9 has only odd functions here, 1 to 13, with no even partner for any of them.
		/// </summary>
		public const int M_S9F1 = 2305;
		public const int M_S9F3 = 2307;
		public const int M_S9F5 = 2309;
		public const int M_S9F7 = 2311;
		public const int M_S9F9 = 2313;
		public const int M_S9F11 = 2315;
		public const int M_S9F13 = 2317;
		public const int M_S10F1 = 2561;
		public const int M_S10F2 = 2562;
		public const int M_S10F3 = 2563;
		public const int M_S10F4 = 2564;
		public const int M_S10F5 = 2565;
		public const int M_S10F6 = 2566;
		public const int M_S13F11 = 3339;
		public const int M_S13F12 = 3340;
		/// <summary>
		/// Stream 14 starts at 14*256 = 3584, so M_S14F1 = 3585 and M_S14F24 = 3608.
		/// </summary>
		public const int M_S14F1 = 3585;
		public const int M_S14F2 = 3586;
		public const int M_S14F9 = 3593;
		public const int M_S14F10 = 3594;
		public const int M_S14F11 = 3595;
		public const int M_S14F12 = 3596;
		public const int M_S14F19 = 3603;
		public const int M_S14F20 = 3604;
		public const int M_S14F21 = 3605;
		public const int M_S14F22 = 3606;
		public const int M_S14F23 = 3607;
		public const int M_S14F24 = 3608;
		/// <summary>
		/// Stream 15 starts at 3840 and covers functions 1 to 22 without a gap.
		/// </summary>
		public const int M_S15F1 = 3841;
		public const int M_S15F2 = 3842;
		public const int M_S15F3 = 3843;
		public const int M_S15F4 = 3844;
		public const int M_S15F5 = 3845;
		public const int M_S15F6 = 3846;
		public const int M_S15F7 = 3847;
		public const int M_S15F8 = 3848;
		public const int M_S15F9 = 3849;
		public const int M_S15F10 = 3850;
		public const int M_S15F11 = 3851;
		public const int M_S15F12 = 3852;
		public const int M_S15F13 = 3853;
		public const int M_S15F14 = 3854;
		public const int M_S15F15 = 3855;
		public const int M_S15F16 = 3856;
		public const int M_S15F17 = 3857;
		public const int M_S15F18 = 3858;
		public const int M_S15F19 = 3859;
		public const int M_S15F20 = 3860;
		public const int M_S15F21 = 3861;
		public const int M_S15F22 = 3862;
		/// <summary>
		/// Stream 16 starts at 16*256 = 4096, so M_S16F28 = 4096 + 28 = 4124.
		/// </summary>
		public const int M_S16F1 = 4097;
		public const int M_S16F2 = 4098;
		public const int M_S16F5 = 4101;
		public const int M_S16F6 = 4102;
		public const int M_S16F11 = 4107;
		public const int M_S16F12 = 4108;
		public const int M_S16F15 = 4111;
		public const int M_S16F16 = 4112;
		public const int M_S16F17 = 4113;
		public const int M_S16F18 = 4114;
		public const int M_S16F19 = 4115;
		public const int M_S16F20 = 4116;
		public const int M_S16F21 = 4117;
		public const int M_S16F22 = 4118;
		public const int M_S16F27 = 4123;
		public const int M_S16F28 = 4124;
	}
}
