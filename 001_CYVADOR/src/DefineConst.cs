/*
 * Collects the integer codes the engine compares against: HSMS item format codes under several
 * name sets, control-job attribute indexes aliased from OBJECT_CONST, return and mode values,
 * memory tags and SECS message ids. Every member is a compile-time constant or an enum value, and
 * nothing here holds state or runs code. Two names bound to the same driver code compare equal
 * wherever they are used. Values taken from HSMS.ICODE_* or OBJECT_CONST follow those definitions,
 * while the literal numbers stand on their own.
 */
using System;

namespace CYVADOR
{
    // 定数定義: the format codes, message ids, modes and memory tags the engine files name.
    // Format codes are the driver's item codes (HSMS.ICODE_*), message ids stream * 256 + function.
    public static class HSMS_DEFINE
    {
        /// <summary>
        /// Because these are const, HSMS.ICODE_* must be constants too. Code in other assemblies
        /// compiles the numbers in, so changing a driver code means rebuilding those assemblies.
        /// VAR_WCHAR is the only literal here and does not follow the driver codes.
        /// </summary>
        public const int VAR_CHAR = HSMS.ICODE_A, VAR_ASCII = HSMS.ICODE_J, VAR_WCHAR = 18, VAR_BARRY = HSMS.ICODE_B, VAR_BOOLEAN = HSMS.ICODE_BOOLEAN;
        public const int VAR_INT8 = HSMS.ICODE_I1, VAR_INT16 = HSMS.ICODE_I2, VAR_INT32 = HSMS.ICODE_I4, VAR_INT64 = HSMS.ICODE_I8;
        public const int VAR_UINT8 = HSMS.ICODE_U1, VAR_UINT16 = HSMS.ICODE_U2, VAR_UINT32 = HSMS.ICODE_U4, VAR_UINT64 = HSMS.ICODE_U8;
        public const int VAR_FLOAT32 = HSMS.ICODE_F4, VAR_FLOAT64 = HSMS.ICODE_F8;
    }
    // class_V_ope pairs each C# type with one name: sbyte-CHAR, Int16-I1, Int32-I2.
    public static class V_FORMAT
    {
        public const int LIST_FMT = HSMS.ICODE_L, ASCII = HSMS.ICODE_A, BINARY = HSMS.ICODE_B, BOOLEAN = HSMS.ICODE_BOOLEAN;
        /// <summary>
        /// CHAR, I1 and I2 carry the codes of the next wider signed type. So V_FORMAT.I1 equals
        /// HSMS_DEFINE.VAR_INT16 and DshFmt.FMT_I2, and V_FORMAT.I2 equals VAR_INT32, while I8
        /// keeps ICODE_I8.
        /// </summary>
        public const int CHAR = HSMS.ICODE_I1, I1 = HSMS.ICODE_I2, I2 = HSMS.ICODE_I4, I8 = HSMS.ICODE_I8;
        public const int UI1 = HSMS.ICODE_U1, UI2 = HSMS.ICODE_U2, UI4 = HSMS.ICODE_U4, UI8 = HSMS.ICODE_U8, R4 = HSMS.ICODE_F4, R8 = HSMS.ICODE_F8;
    }
    /// <summary>
    /// Each of these small classes only renames driver item codes, so values such as DATA_FMT.A2,
    /// SECSType.ASCII and FormatCode.A are all ICODE_A and compare equal. DATA_FMT.A3 is ICODE_J
    /// and VARIABLE_ID is ICODE_L.
    /// </summary>
    public static class DATA_FMT { public const int VARIABLE_ID = HSMS.ICODE_L, B = HSMS.ICODE_B, A2 = HSMS.ICODE_A, A3 = HSMS.ICODE_J, I4 = HSMS.ICODE_I4, U2 = HSMS.ICODE_U2, U4 = HSMS.ICODE_U4; }
    public static class SECSType { public const int List = HSMS.ICODE_L, Binary = HSMS.ICODE_B, ASCII = HSMS.ICODE_A; }
    public static class Data_format { public const int STR = HSMS.ICODE_A, BIN = HSMS.ICODE_B, U2 = HSMS.ICODE_U2; }
    public static class data_format { public const int ASCII = HSMS.ICODE_A, BINARY = HSMS.ICODE_B; }
    public static class DATA_TYPE { public const int ASCII = HSMS.ICODE_A, BINARY = HSMS.ICODE_B; }
    public static class FORMAT_TYPE { public const int U4 = HSMS.ICODE_U4; }
    public static class SECS_ELEMENT { public const int U4 = HSMS.ICODE_U4; }
    public static class MSGFMT { public const int Binary = HSMS.ICODE_B, UnsignedInteger1 = HSMS.ICODE_U1; }
    public static class HsmsFmt { public const int FMT_LIST = HSMS.ICODE_L, FMT_BINARY = HSMS.ICODE_B; }
    public static class DA_TYPES { public const int ITEM_U1 = HSMS.ICODE_U1; }
    public static class DSHSEMI { public const int DATA_FORMAT_LIST = HSMS.ICODE_L; }
    public static class VAR_FMT_DEF { public const int VAR_VARIABLE = HSMS.ICODE_L; }
    public static class FormatCode { public const int A = HSMS.ICODE_A; }
    public static class TCF { public const int FT_B = HSMS.ICODE_B; }
    public static class class_DEF { public static class itemFormat { public const int Bnr = HSMS.ICODE_B; } }
    public static class MDLN { public static class LIB { public static class ITEM_TYPE { public const int ASCII = HSMS.ICODE_A; } } }
    /// <summary>
    /// Combined as stream * 256 + function, these give 6 * 256 + 1 = 0x601, which is TMsgID.S6F1.
    /// </summary>
    public static class Define { public const int STREAM_06 = 6, FUNC_01 = 1; }
    public static class SEND_ID { public const int ACK_SIZE = 16; }
    public static class PRILAVEL { public const int SECOND_9 = 9; }
    public static class CMDIR { public const int NONE = 0, EQ = 1; }
    public static class RETURN_CODE { public const int ECG_PRILAVEL_NORMAL = 0; }
    /// <summary>
    /// These are the same 0 and -1 that init_set, add_err and copy return in the limit and job info
    /// classes.
    /// </summary>
    public static class RETURN_VALUE { public const int OK = 0, NG = -1; }
    public static class MSG_HSMS_MODE { public const int TAN_NON_BLOCK_MODE = 0, TAN_BLOCK_MODE = 1; }
    public static class GEM_COMM_STATE { public const int COMMUNICATING = 5; }
    // item format codes under the programs' two name sets (006 FMT_B..., 003 FMT_int...); FMT_int is L's count
    public enum DshFmt
    {
        /// <summary>
        /// Several names share one value; FMT_B and FMT_UInt8 are both ICODE_B. A switch over
        /// DshFmt can therefore hold a case label for only one of each pair, and ToString on such a
        /// value may return either name.
        /// </summary>
        FMT_B = HSMS.ICODE_B, FMT_BOOLEAN = HSMS.ICODE_BOOLEAN, FMT_I1 = HSMS.ICODE_I1, FMT_I2 = HSMS.ICODE_I2, FMT_I4 = HSMS.ICODE_I4, FMT_I8 = HSMS.ICODE_I8,
        FMT_U1 = HSMS.ICODE_U1, FMT_U2 = HSMS.ICODE_U2, FMT_U4 = HSMS.ICODE_U4, FMT_U8 = HSMS.ICODE_U8, FMT_F4 = HSMS.ICODE_F4, FMT_F8 = HSMS.ICODE_F8,
        /// <summary>
        /// The names in this set follow the codes shown, not the C# type names. FMT_UInt8 carries
        /// ICODE_B and FMT_binary carries ICODE_BOOLEAN, while the unsigned 8-bit code is
        /// FMT_uint8.
        /// </summary>
        FMT_int = HSMS.ICODE_L, FMT_UInt8 = HSMS.ICODE_B, FMT_binary = HSMS.ICODE_BOOLEAN, FMT_cstr = HSMS.ICODE_A, FMT_DshStr = HSMS.ICODE_J,
        FMT_int8 = HSMS.ICODE_I1, FMT_int16 = HSMS.ICODE_I2, FMT_int32 = HSMS.ICODE_I4, FMT_int64 = HSMS.ICODE_I8,
        FMT_uint8 = HSMS.ICODE_U1, FMT_uint16 = HSMS.ICODE_U2, FMT_uint32 = HSMS.ICODE_U4, FMT_uint64 = HSMS.ICODE_U8, FMT_float32 = HSMS.ICODE_F4, FMT_float64 = HSMS.ICODE_F8
    }
    // 005's names: FV (variable formats; FMT_ARRAYSTR is J), H_T_DATA (item codes), OBJ_ATTR (control job attr_index = OBJECT_CONST.EN_*)
    public static class FV
    {
        public const int FMT_LIST = HSMS.ICODE_L, FMT_STRING = HSMS.ICODE_A, FMT_ARRAYSTR = HSMS.ICODE_J, FMT_BIN = HSMS.ICODE_B, FMT_BOOL = HSMS.ICODE_BOOLEAN;
        public const int FMT_INT1 = HSMS.ICODE_I1, FMT_INT2 = HSMS.ICODE_I2, FMT_INT4 = HSMS.ICODE_I4, FMT_INT8 = HSMS.ICODE_I8, FMT_FLOAT = HSMS.ICODE_F4, FMT_DOUBLE = HSMS.ICODE_F8;
        public const int FMT_UINT1 = HSMS.ICODE_U1, FMT_UINT2 = HSMS.ICODE_U2, FMT_UINT4 = HSMS.ICODE_U4, FMT_UINT8 = HSMS.ICODE_U8;
    }
    /// <summary>
    /// H_T_DATA is an enum, so comparing it with int codes such as FV.FMT_LIST needs a cast.
    /// </summary>
    public enum H_T_DATA { L = HSMS.ICODE_L, BIN = HSMS.ICODE_B, ASCII = HSMS.ICODE_A }
    public static class TKIND { public const int I4 = HSMS.ICODE_I4, U4 = HSMS.ICODE_U4; }
    public static class OBJ_ATTR
    {
        /// <summary>
        /// Each index is an alias of an OBJECT_CONST.EN_* value. A switch on attr_index can use
        /// either name for a case, but not both in the same switch.
        /// </summary>
        public const int CTRLJOB_ID = OBJECT_CONST.EN_ObjID, CTRLJOB_INPUT_STREAM_SPEC = OBJECT_CONST.EN_CarrierInputSpec, CTRLJOB_CURR_PROCESS_JOB_STREAM = OBJECT_CONST.EN_CurrentPRJob;
        public const int CTRLJOB_DATA_COLLECTION_PLAN = OBJECT_CONST.EN_DataCollectionPlan, CTRLJOB_MTRL_OUT_LIST = OBJECT_CONST.EN_MtrlOutByStatus, CTRLJOB_MTRL_OUT_SPEC = OBJECT_CONST.EN_MtrlOutSpec;
        public const int CTRLJOB_PAUSE_EVENT = OBJECT_CONST.EN_PauseEvent, CTRLJOB_PROCESSING_CONTROL_SPEC = OBJECT_CONST.EN_ProcessingCtrlSpec, CTRLJOB_PROCESSING_ORDER_MGMT = OBJECT_CONST.EN_ProcessingOrderMgmt;
        public const int CTRLJOB_PROCESS_START_STATE_LIST = OBJECT_CONST.EN_PRJobStatusList, CTRLJOB_START_METHOD = OBJECT_CONST.EN_StartMethod;
    }
    // memory tags (DSH_Malloc owner ids)
    public static class HW_EXCEPTION { public const int T_DSHDR_DEF = 9301, R_REPORT_GET1 = 9302, R_REPORT_GET2 = 9303, R_REPORT_RESOLVE1 = 9304; }
    /// <summary>
    /// Within each tag class the values run on from a base ending in 1. A new tag takes the next
    /// free number and must stay clear of the values the other tag classes here already use.
    /// </summary>
    public static class MEMTYPE { public const int MEM_CP_VAL_TAG = 9311, MEM_CP_PARA_TAG = 9312, MEM_SET_PARA_TAG = 9313, MEM_SET_VAL_TAG = 9314; }
    public static class SRC { public const int INIT_DIPTR = 9321, TEMP = 9322; }
    public static class data_type { public const int NGTV_SXIF_CLEAR_S2F23_DATA = 9331; }
    public enum TMsgID
    {
        /// <summary>
        /// Each id is stream * 256 + function, so stream is id &gt;&gt; 8 and function is id &amp;
        /// 0xFF. For example, S6F11 = 0x60B = 1547 and S16F27 = 0x101B = 4123. Every function
        /// listed is odd, so a reply id under the SECS-II convention is the listed value + 1.
        /// </summary>
        S1F1 = 0x101, S1F3 = 0x103, S1F11 = 0x10B, S1F13 = 0x10D, S1F15 = 0x10F, S1F17 = 0x111,
        S2F13 = 0x20D, S2F15 = 0x20F, S2F17 = 0x211, S2F23 = 0x217, S2F29 = 0x21D, S2F31 = 0x21F, S2F33 = 0x221, S2F35 = 0x223,
        S2F37 = 0x225, S2F39 = 0x227, S2F41 = 0x229, S2F43 = 0x22B, S2F45 = 0x22D, S2F47 = 0x22F, S2F49 = 0x231,
        S3F17 = 0x311, S3F23 = 0x317, S3F25 = 0x319, S3F27 = 0x31B,
        S5F1 = 0x501, S5F3 = 0x503, S5F5 = 0x505, S5F7 = 0x507,
        S6F1 = 0x601, S6F11 = 0x60B, S6F15 = 0x60F, S6F19 = 0x613, S6F21 = 0x615, S6F23 = 0x617,
        S7F1 = 0x701, S7F3 = 0x703, S7F5 = 0x705, S7F17 = 0x711, S7F19 = 0x713, S7F23 = 0x717, S7F25 = 0x719, S7F27 = 0x71B, S7F29 = 0x71D,
        S10F1 = 0xA01, S10F3 = 0xA03, S10F5 = 0xA05, S14F9 = 0xE09, S14F11 = 0xE0B,
        S15F1 = 0xF01, S15F3 = 0xF03, S15F5 = 0xF05, S15F7 = 0xF07, S15F9 = 0xF09, S15F13 = 0xF0D, S15F17 = 0xF11,
        S16F5 = 0x1005, S16F11 = 0x100B, S16F15 = 0x100F, S16F17 = 0x1011, S16F19 = 0x1013, S16F21 = 0x1015, S16F27 = 0x101B
    }
}
