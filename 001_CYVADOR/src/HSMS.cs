/*
 * Wraps the native dshdr2-64.dll SECS/HSMS driver for .NET. It holds the item-format and
 * return-code constants, and P/Invoke declarations for starting the driver, ports and devices, for
 * sending, polling and receiving messages, and for reading or writing message items one at a time.
 * Messages cross as a DSHMSG passed by reference, or as an IntPtr to a message already in native
 * memory. The managed helpers map format codes to names and back through a lazily filled table,
 * and probe which format an item has. They also add a zero terminator to ASCII and JIS-8 reads,
 * and decode an item's length from the header byte that the message's work1 pointer addresses.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    public class HSMS
    {
        #region 常數宣告
        /// <summary>
        /// HSMS_ST_SELECTED is 0. That differs from HSMS_SELECTED (2) in the connection-state group
        /// further down, so the two constants are not interchangeable.
        /// </summary>
        public const int HSMS_ST_SELECTED = 0;

        /// <summary>
        /// Item format codes. The values are the six-bit SECS-II format codes: B is octal 10 (8), A
        /// is octal 20 (16), U4 is octal 54 (44). The native item calls take one of them as icode.
        /// </summary>
        public const int ICODE_L = 0;
        public const int ICODE_A = 16;
        public const int ICODE_J = 17;
        public const int ICODE_B = 8;
        public const int ICODE_I1 = 25;
        public const int ICODE_I2 = 26;
        public const int ICODE_I4 = 28;
        public const int ICODE_I8 = 24;
        public const int ICODE_U1 = 41;
        public const int ICODE_U2 = 42;
        public const int ICODE_U4 = 44;
        public const int ICODE_U8 = 40;
        public const int ICODE_F4 = 36;
        public const int ICODE_F8 = 32;
        public const int ICODE_BOOLEAN = 9;
        /// <summary>
        /// ICODE_END is not a SECS-II format. D_GetItemNext reads it in smsg.next as the sign that
        /// no item is left.
        /// </summary>
        public const int ICODE_END = 61;
        /// <summary>
        /// Plain int flags for native parameters that take 1 or 0 instead of a bool.
        /// </summary>
        public const int TRUE_ = 1;
        public const int FALSE_ = 0;
        /// <summary>
        /// These aliases, down to LdataFormatCode, add no new values. Every one resolves to an
        /// ICODE_ constant above, so changing an ICODE_ value changes all of its aliases with it.
        /// </summary>
        public const int L = ICODE_L;
        public const int DEF_LIST = ICODE_L, DEF_BIN = ICODE_B, DEF_ASCII = ICODE_A, DEF_UI4 = ICODE_U4;
        public const int SECS_FMT_LIST = ICODE_L, SECS_FMT_BIN = ICODE_B, SECS_FMT_BOOLEAN = ICODE_BOOLEAN, SECS_FMT_ASCII = ICODE_A, SECS_FMT_JIS8 = ICODE_J;
        public const int SECS_FMT_i1 = ICODE_I1, SECS_FMT_i2 = ICODE_I2, SECS_FMT_i4 = ICODE_I4, SECS_FMT_i8 = ICODE_I8, SECS_FMT_f4 = ICODE_F4, SECS_FMT_f8 = ICODE_F8;
        public const int SECS_FMT_u1 = ICODE_U1, SECS_FMT_u2 = ICODE_U2, SECS_FMT_u4 = ICODE_U4, SECS_FMT_u8 = ICODE_U8;
        /// <summary>
        /// The two enums carry only the list and ASCII codes. Callers must cast a member to int
        /// before passing it as a native icode.
        /// </summary>
        public enum HSMS_FORMAT { L = ICODE_L, A = ICODE_A }
        public enum FC { L = ICODE_L, A = ICODE_A }
        public static class SECSI_FMT_CODE { public const int B = ICODE_B, BOOLEAN = ICODE_BOOLEAN, U1 = ICODE_U1, U4 = ICODE_U4; }
        public static class LdataFormatCode { public const int LIST = ICODE_L, ASCII = ICODE_A; }

        /// <summary>
        /// Return codes of the driver calls: zero and small positive values report a normal, poll
        /// or send result, and negative values report errors.
        /// </summary>
        public const int EI_NORMAL = 0;
        public const int EI_POLL_TRUE = 1;
        public const int EI_SEND_OK = 2;
        public const int EI_SEND_W2_OK = 3;
        public const int EI_NMGR_MSG = 4;
        public const int EI_ERROR = (-1);
        public const int EI_DVR_NOT_OPENED = (-2);
        public const int EI_DVR_ALREADY_OPENED = (-3);
        public const int EI_DEVICE_NOT_OPENED = (-4);
        public const int EI_DEVICE_ALREADY_OPENED = (-5);
        public const int EI_DEVICE_UNDEFINED = (-6);
        public const int EI_PORT_NOT_OPENED = (-7);
        public const int EI_PORT_ALREADY_OPENED = (-8);
        public const int EI_PORT_UNDEFINED = (-9);
        public const int EI_POLL_FALSE = (-10);
        public const int EI_SEND_FAIL = (-11);
        public const int EI_TRID_BUSY = (-12);
        public const int EI_TRID_NOT_FOUND = (-13);
        public const int EI_TR_TIMEOUT = (-14);
        public const int EI_ABORT = (-15);
        public const int EI_DATA_ITEM_ERR = (-16);
        public const int EI_TYPE_ERR = (-17);
        public const int EI_ITEM_POS_ERR = (-18);
        public const int EI_ARRAY_SIZE_ERR = (-19);
        public const int EI_MSG_FORMAT_ERR = (-20);
        public const int EI_MSG_SIZE_ERR = (-21);
        public const int EI_SEND_W2_FAIL = (-22);
        /// <summary>
        /// EI_NOT_READY is 1, the same value as EI_POLL_TRUE, so a return of 1 can only be read in
        /// the context of the call that produced it.
        /// </summary>
        public const int EI_NOT_READY = (1);

        /// <summary>
        /// Connection states, numbered 0 (no TCP/IP connection) to 2 (selected).
        /// </summary>
        public const int TCPIP_NOT_CONNECTED = 0;
        public const int HSMS_NOT_SELECTED = 1;
        public const int HSMS_SELECTED = 2;

        /// <summary>
        /// Three independent two-way settings, each numbered 0 and 1: SECS or HSMS, equipment or
        /// host, active or passive.
        /// </summary>
        public const int DSH_P_SECS = 0;
        public const int DSH_P_HSMS = 1;

        public const int DSH_P_EQUPMENT = 0;
        public const int DSH_P_HOST = 1;

        public const int DSH_P_ACTIVE = 0;
        public const int DSH_P_PASSIVE = 1;
        #endregion

        #region 驅動程式函數宣告
        /// <summary>
        /// Every import binds to the 64-bit native driver. CharSet.Ansi makes string and
        /// StringBuilder parameters marshal as single-byte ANSI text.
        /// </summary>
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern void D_CyvaDor3();

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern void D_CyvaDor3Port();

        /// <summary>
        /// The ref byte form passes the address of one byte, so a whole byte buffer is passed by
        /// giving its first element. The string overload below lets the marshaller build the ANSI
        /// buffer instead.
        /// </summary>
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_StartDriver(ref byte ConfigFile);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_StartDriver(string ConfigFile);
        
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_StopDriver();

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_StartPort(int ptno);
        
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_StopPort(int ptno);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_StartDevice(int dvno);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_StopDevice(int dvno);

        /// <summary>
        /// tridptr is passed by reference so the driver can write a value back into the caller's
        /// int. MarshalAs I4 fixes its native width at 32 bits.
        /// </summary>
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_SendRequest(int dvno, ref DSHMSG msg, [MarshalAs(UnmanagedType.I4)]ref int tridptr);

        /// <summary>
        /// The IntPtr form sends a message that already lives in native memory, such as one
        /// obtained through dsh_to_ptr, without marshalling a DSHMSG.
        /// </summary>
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_SendRequest(int dvno, IntPtr smsg, [MarshalAs(UnmanagedType.I4)]ref int tridptr);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_SendResponse(ref DSHMSG msg, int trid);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_SendResponse(IntPtr msg, int trid);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_SendResponseExt(ref DSHMSG msg, int device);
        
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_SendResponseExt(IntPtr msg, int device);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_Receive(int trid, ref DSHMSG msg);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_Receive(int trid, IntPtr smsg);

        /// <summary>
        /// dvno and trid are by reference, so the driver can fill both alongside the polled
        /// message.
        /// </summary>
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_PollPort(int ptno, ref int dvno, ref DSHMSG msg, [MarshalAs(UnmanagedType.I4)]ref int trid);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_PollPort(int ptno, ref int dvno, IntPtr smsg, [MarshalAs(UnmanagedType.I4)]ref int trid);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_PollDevice(int dvno, ref DSHMSG msg, [MarshalAs(UnmanagedType.I4)]ref int trid);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_PollDevice(int dvno, IntPtr msg, [MarshalAs(UnmanagedType.I4)]ref int trid);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_FreeTrid(int trid);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_CheckTridBusy(uint trid);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_InitItemGet(ref DSHMSG msg);

        /// <summary>
        /// D_GetItem has one overload per destination type. C# picks the overload by argument type,
        /// and all of them call the same native export. size is the room in the destination, which
        /// is how D_GetItemExtA compares it with the returned count.
        /// </summary>
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem(ref DSHMSG msg, int icode, byte[] data, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem(ref DSHMSG msg, int icode, ref byte data, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem(ref DSHMSG msg, int icode, char[] data, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem(ref DSHMSG msg, int icode, ref short data, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem(ref DSHMSG msg, int icode, ref UInt16 data, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem(ref DSHMSG msg, int icode, ref int data, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem(ref DSHMSG msg, int icode, ref uint data, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem(ref DSHMSG msg, int icode, ref Int64 data, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem(ref DSHMSG msg, int icode, ref UInt64 data, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem(ref DSHMSG msg, int icode, ref Single data, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem(ref DSHMSG msg, int icode, ref Double data, int size);

        /// <summary>
        /// A StringBuilder is marshalled as an output buffer of its current capacity. Its capacity
        /// must be set large enough before the call.
        /// </summary>
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem(ref DSHMSG msg, int icode, System.Text.StringBuilder data, int size);

        /// <summary>
        /// ref bool uses the default P/Invoke bool marshalling, a four-byte Win32 BOOL. The _BOOL
        /// and _B variants further down pass a single byte instead.
        /// </summary>
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem(ref DSHMSG msg, int icode, ref bool data, int size);

        /// <summary>
        /// With IntPtr.Zero and size 1, this overload is how D_GetITEM_L and D_GetITEM_LX read a
        /// list header, which has no data to copy.
        /// </summary>
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem(ref DSHMSG msg, int icode, IntPtr data, int size);

        /// <summary>
        /// The suffixed names bind through EntryPoint to the same native D_GetItem. Each fixes one
        /// destination type, so the intended format shows in the method name at the call site.
        /// </summary>
        [DllImport("dshdr2-64.dll", EntryPoint = "D_GetItem", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem_A(ref DSHMSG msg, int icode, System.Text.StringBuilder data, int size);
        
        [DllImport("dshdr2-64.dll", EntryPoint = "D_GetItem", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem_A(ref DSHMSG msg, int icode, IntPtr data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_GetItem", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem_B(ref DSHMSG msg, int icode, ref byte data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_GetItem", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem_BOOL(ref DSHMSG msg, int icode, ref byte data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_GetItem", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem_I1(ref DSHMSG msg, int icode, ref byte data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_GetItem", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem_I2(ref DSHMSG msg, int icode, ref short data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_GetItem", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem_I4(ref DSHMSG msg, int icode, ref int data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_GetItem", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem_I8(ref DSHMSG msg, int icode, ref Int64 data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_GetItem", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem_U1(ref DSHMSG msg, int icode, ref byte data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_GetItem", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem_U2(ref DSHMSG msg, int icode, ref UInt16 data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_GetItem", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem_U4(ref DSHMSG msg, int icode, ref uint data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_GetItem", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem_U8(ref DSHMSG msg, int icode, ref UInt64 data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_GetItem", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem_F4(ref DSHMSG msg, int icode, ref Single data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_GetItem", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem_F8(ref DSHMSG msg, int icode, ref Double data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_GetItem", CharSet = CharSet.Ansi)]
        public static extern int D_GetItem_Bool(ref DSHMSG msg, int icode, ref bool data, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_InitItemPut(ref DSHMSG msg);

        /// <summary>
        /// D_PutItem mirrors D_GetItem overload for overload. For the string form, the ANSI bytes
        /// of data are sent, and D_PutITEM_A supplies their byte count as size.
        /// </summary>
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem(ref DSHMSG msg, int icode, byte[] data, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem(ref DSHMSG msg, int icode, ref byte data, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem(ref DSHMSG msg, int icode, ref short data, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem(ref DSHMSG msg, int icode, ref UInt16 data, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem(ref DSHMSG msg, int icode, ref int data, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem(ref DSHMSG msg, int icode, ref uint data, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem(ref DSHMSG msg, int icode, ref Int64 data, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem(ref DSHMSG msg, int icode, ref UInt64 data, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem(ref DSHMSG msg, int icode, ref Single data, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem(ref DSHMSG msg, int icode, ref Double data, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem(ref DSHMSG msg, int icode, string data, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem(ref DSHMSG msg, int icode, ref bool data, int size);

        /// <summary>
        /// Called with IntPtr.Zero, this form writes a list header. D_PutITEM_L puts the element
        /// count in size.
        /// </summary>
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem(ref DSHMSG msg, int icode, IntPtr data, int size);

        /// <summary>
        /// As with the get side, these suffixed names share the native D_PutItem export and differ
        /// only in parameter type.
        /// </summary>
        [DllImport("dshdr2-64.dll", EntryPoint = "D_PutItem", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem_A(ref DSHMSG msg, int icode, string data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_PutItem", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem_B(ref DSHMSG msg, int icode, ref byte data, int size);

        /// <summary>
        /// The value is passed by reference, like the other typed put entries.
        /// </summary>
        [DllImport("dshdr2-64.dll", EntryPoint = "D_PutItem", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem_BOOL(ref DSHMSG msg, int icode, ref byte data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_PutItem", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem_I1(ref DSHMSG msg, int icode, ref byte data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_PutItem", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem_I2(ref DSHMSG msg, int icode, ref short data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_PutItem", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem_I4(ref DSHMSG msg, int icode, ref int data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_PutItem", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem_I8(ref DSHMSG msg, int icode, ref Int64 data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_PutItem", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem_U1(ref DSHMSG msg, int icode, ref byte data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_PutItem", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem_U2(ref DSHMSG msg, int icode, ref UInt16 data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_PutItem", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem_U4(ref DSHMSG msg, int icode, ref uint data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_PutItem", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem_U8(ref DSHMSG msg, int icode, ref UInt64 data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_PutItem", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem_F4(ref DSHMSG msg, int icode, ref Single data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_PutItem", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem_F8(ref DSHMSG msg, int icode, ref Double data, int size);

        [DllImport("dshdr2-64.dll", EntryPoint = "D_PutItem", CharSet = CharSet.Ansi)]
        public static extern int D_PutItem_Bool(ref DSHMSG msg, int icode, ref bool data, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_GetItemCodeSize(int icode);

        /// <summary>
        /// GetItemCodeSize calls this once per candidate format and treats any non-negative result
        /// as a match.
        /// </summary>
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_GetItemSize(ref DSHMSG msg, int icode, int maxcount);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_CheckReady(int dvno);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_ChangePortInfo(int ptno, int PortParaId, int para);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_ChangeDeviceInfo(int dvno, int DeviceParaId, int para);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_SetPortEvent(int ptno, UInt32 Evt);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_SetDeviceEvent(int dvno, UInt32 Evt);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_StartTimer(int tvalue, uint Evt);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_StopTimer(UInt32 Evt);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_GetDebugInfo(int item_info, ref int value);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_GetDebugInfo(int item_info, byte[] value);

        /// <summary>
        /// Byte-array parameters are passed as a pointer to the first element. The caller must do
        /// the text encoding and add any terminating zero itself.
        /// </summary>
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern void D_SetLogFile(byte[] NewFileName, byte[] OldFileName);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern void D_SetLogPara(int max_line, int margine);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern void D_PrintLog(byte[] s);
        
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern void D_LogFormat(int dsh_fmt);

        /// <summary>
        /// No length is passed with the buffer, so the array the caller supplies must already be
        /// large enough for what the driver writes.
        /// </summary>
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern void D_GetSerialNo(byte[] buff);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern void D_GetSerialNo(IntPtr buff);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern void D_SetDebugMode(int flag);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int D_GetMaxMsgLength();

        //1.0.7->
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int DSH_set_form_handle(IntPtr h, int wm_msg_id);
    
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern void DSH_free_from_app(IntPtr smsg_ptr);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int DSH_get_max_transaction();

        /// <summary>
        /// Sequential layout makes the field order and sizes match what DSH_GetTrInfo fills. The
        /// IntPtr fields are 8 bytes under this 64-bit driver, so reordering or retyping a field
        /// shifts every field after it.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
        public struct TTR_INFO
        {
            public int flag;
            public int state;
            public int port;
            public int device;
            public IntPtr msg;
            public IntPtr RMIPtr;
            public int attr;
            public int next;
        };

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int DSH_GetTrInfo(int x, ref TTR_INFO info);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int DSH_get_sendlist_count(int port);

        /// <summary>
        /// int[] is blittable and passed as a pointer to its elements, so size must not exceed
        /// buff.Length.
        /// </summary>
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int DSH_get_trid_free_list(int[] buff, int size);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern void DSH_trid_GC();

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int DSH_COMM_GetStatus(int port);
        //1.0.7<-

        //1.1.0.7->
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern void D_set_fpt_flag(int flag);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern int get_s9fx_list(ref class_S9Fx_poll.TS9Fx_INFO info);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern void get_s9fx_status(ref int mode, ref int state, ref int count);

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern void enable_s9fx_collection();

        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern void disable_s9fx_collection();

        /// <summary>
        /// Returns an IntPtr for a DSHMSG, which is the form the IntPtr overloads above accept.
        /// </summary>
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern IntPtr dsh_to_ptr(ref DSHMSG smsg);
        //1.1.0.7<-

        //1.1.0.11->
        [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
        public static extern void D_SetDshdr2Test(int flag);
        //1.1.0.11<-

        #endregion

        public struct T_ICODE_NAME
        {
            public int icode;
            public String iname;
        }

        /// <summary>
        /// Sixteen name entries filled by init_icode_name. Until then every slot has icode 0 and a
        /// null name, which is why both lookups fill the table first.
        /// </summary>
        static T_ICODE_NAME[] ic_name_tab = new T_ICODE_NAME[16];

        /// <summary>
        /// 0 until the first lookup. Set to 1 right after init_icode_name runs, so later lookups
        /// skip refilling the table.
        /// </summary>
        static int init_flag = 0;

        /// <summary>
        /// Writes all sixteen slots, one per format plus ICODE_END in slot 15. Calling it again
        /// only rewrites the same pairs.
        /// </summary>
        public static void init_icode_name()
        {
            ic_name_tab[0].icode = ICODE_L;
            ic_name_tab[0].iname = "L";

            ic_name_tab[1].icode = ICODE_A;
            ic_name_tab[1].iname = "A";

            ic_name_tab[2].icode = ICODE_J;
            ic_name_tab[2].iname = "J";

            ic_name_tab[3].icode = ICODE_B;
            ic_name_tab[3].iname = "B";

            ic_name_tab[4].icode = ICODE_BOOLEAN;
            ic_name_tab[4].iname = "BOOL";

            ic_name_tab[5].icode = ICODE_I1;
            ic_name_tab[5].iname = "I1";

            ic_name_tab[6].icode = ICODE_I2;
            ic_name_tab[6].iname = "I2";

            ic_name_tab[7].icode = ICODE_I4;
            ic_name_tab[7].iname = "I4";

            ic_name_tab[8].icode = ICODE_I8;
            ic_name_tab[8].iname = "I8";

            ic_name_tab[9].icode = ICODE_U1;
            ic_name_tab[9].iname = "U1";

            ic_name_tab[10].icode = ICODE_U2;
            ic_name_tab[10].iname = "U2";

            ic_name_tab[11].icode = ICODE_U4;
            ic_name_tab[11].iname = "U4";

            ic_name_tab[12].icode = ICODE_U8;
            ic_name_tab[12].iname = "U8";

            ic_name_tab[13].icode = ICODE_F4;
            ic_name_tab[13].iname = "F4";

            ic_name_tab[14].icode = ICODE_F8;
            ic_name_tab[14].iname = "F8";

            ic_name_tab[15].icode = ICODE_END;
            ic_name_tab[15].iname = "END";
        }

        /// <summary>
        /// Linear search from slot 0, and the first matching code wins. The codes are distinct, so
        /// at most one slot matches. For example, 28 stops at slot 7 and gives "I4", while 99 scans
        /// all sixteen slots and gives "???".
        /// </summary>
        public static String get_ic_name(int icode)
        {
            int i;

            if (init_flag == 0)
            {
                init_icode_name();
                init_flag = 1;
            }

            // ICODE_A is 16 and serves here as the table length, so the END slot is included and
            // get_ic_name(61) gives "END".
            for (i = 0; i < ICODE_A; i++)
            {
                if (ic_name_tab[i].icode == icode)
                {
                    return ic_name_tab[i].iname;
                }
            }

            return "???";
        }

        /// <summary>
        /// The inverse of get_ic_name; "Boolean" (the editors' format list) also gives ICODE_BOOLEAN.
        /// Unknown names give -1.
        /// </summary>
        public static int get_format_by_name(String name)
        {
            if (init_flag == 0)
            {
                init_icode_name();
                init_flag = 1;
            }
            // Checked before the table scan because the table spells the boolean format "BOOL".
            // Either spelling gives 9, and the string comparison is case-sensitive, so "bool"
            // gives -1.
            if (name == "Boolean") return ICODE_BOOLEAN;
            // The bound ICODE_A - 1 is 15, which stops before the END slot. So "END" gives -1,
            // even though get_ic_name(61) returns "END".
            for (int i = 0; i < ICODE_A - 1; i++)
            {
                if (ic_name_tab[i].iname == name) return ic_name_tab[i].icode;
            }
            return -1;
        }

        /// <summary>
        /// Finds an item's format by trying each known format code until the driver accepts one. It
        /// returns the size the driver reports and writes the winning code into icode.
        /// </summary>
        public static int GetItemCodeSize(ref DSHMSG smsg, ref int icode)
        {
            // Fifteen candidate formats with the list code first. The order decides which format
            // wins if more than one probe succeeds.
            int[] icode_tab =
			{
                0, //ICODE_LIST
				ICODE_A,
                ICODE_J,
				ICODE_B,			/*  8  */
				ICODE_BOOLEAN,		/*  9  */
				ICODE_I1,			/*  25 */
				ICODE_I2,			/*  26 */
				ICODE_I4,			/*  28 */
				ICODE_I8,			/*  24 */
				ICODE_U1,			/*  41 */
				ICODE_U2,			/*  42 */
				ICODE_U4,			/*  44 */
				ICODE_U8,			/*  40 */
				ICODE_F4,			/*  36 */
				ICODE_F8			/*  32 */
		    };
            int i, n;

            // 15 is the length of icode_tab. Every probe passes 10000 as maxcount.
            for (i = 0; i < 15; i++)
            {
                n = D_GetItemSize(ref smsg, icode_tab[i], 10000);
                if (n >= 0)
                {
                    // icode is written only on a match. When all fifteen probes fail, the method
                    // returns -1 and the caller's icode is left as it was.
                    icode = icode_tab[i];
                    return n;
                }
            }

            return (-1);
        }

        /// <summary>
        /// Reads one item into a native buffer, then zero-terminates ASCII and JIS-8 results so the
        /// buffer can be read as a C string. Other formats return the driver's count untouched.
        /// </summary>
        public static int D_GetItemExtA(ref DSHMSG smsg, int icode, IntPtr buff, int bfsize)
        {
            int rc;
            byte[] s;

            rc = D_GetItem(ref smsg, icode, buff, bfsize);
            if ((icode == ICODE_A) || (icode == ICODE_J))
            {
                // A terminator is added only when rc is below bfsize, so the extra byte fits. The
                // copy out, the appended zero and the copy back together write 0 at offset rc.
                // With rc 5 and bfsize 64, byte 5 becomes 0. With rc 64 or more, or a negative rc,
                // the buffer stays exactly as the driver left it.
                if ((rc > 0) && (rc < bfsize))
                {
                    s = new byte[rc + 1];
                    Marshal.Copy(buff, s, 0, rc);
                    s[rc] = 0;
                    Marshal.Copy(s, 0, buff, rc + 1);
                }
                else if (rc == 0)
                {
                    // An empty item puts a single zero at offset 0, so the buffer reads as "".
                    // This needs bfsize of at least 1.
                    byte[] s0 = new byte[1];
                    s0[0] = 0;
                    Marshal.Copy(s0, 0, buff, 1);
                }
            }

            return rc;
        }

        /// <summary>
        /// Forwards to D_GetItemExtA unchanged, so it gets the same terminator handling for ASCII
        /// and JIS-8.
        /// </summary>
        public static int D_GetItemExt(ref DSHMSG smsg, int icode, IntPtr buff, int bfsize)
        {
            int rc;

            rc = D_GetItemExtA(ref smsg, icode, buff, bfsize);

            return rc;
        }

        /// <summary>
        /// Reads a list header with no data buffer. The result is what D_GetITEM_LX compares with
        /// an expected element count.
        /// </summary>
        public static int D_GetITEM_L(ref DSHMSG smsg)
        {
            int rc;

            rc = D_GetItem(ref smsg, ICODE_L, IntPtr.Zero, 1);

            return rc;
        }

        /// <summary>
        /// Returns 0 only when the driver's result equals n. With n 3, a result of 3 gives 0, and a
        /// result of 2 gives -1. A negative driver error also gives -1 unless n is that same
        /// negative value.
        /// </summary>
        public static int D_GetITEM_LX(ref DSHMSG smsg, int n)
        {
            int rc;

            rc = D_GetItem(ref smsg, ICODE_L, IntPtr.Zero, 1);
            if (rc != n)
            {
                return -1;
            }

            return 0;
        }

        /// <summary>
        /// n goes into size because a list header carries a count instead of data.
        /// </summary>
        public static int D_PutITEM_L(ref DSHMSG smsg, int n)
        {
            int rc;

            rc = D_PutItem(ref smsg, ICODE_L, IntPtr.Zero, n);

            return rc;
        }

        /// <summary>
        /// Reads one ASCII item into str through a temporary native buffer. It returns the driver's
        /// byte count, 0 for an empty item with str set to "", or -1 on any failure.
        /// </summary>
        public static int D_GetITEM_A(ref DSHMSG smsg, ref string str)
        {
            int rc = 0;
            int size;
            IntPtr buff;

            // The buffer is the whole message length plus 256 bytes, so it is larger than the
            // message itself. A 100-byte message gets 356 bytes.
            size = smsg.length + 256;
            buff = DSH_Malloc.AllocMem(size, 9090);
            rc = D_GetItem(ref smsg, ICODE_A, buff, size);

            // This path calls D_GetItem directly, not D_GetItemExtA, so no terminator is added
            // after the item's bytes.
            if (rc == 0)
            {
                str = "";
            }
            else if (rc > 0)
            {
                // PtrToStringAnsi reads up to the first zero byte, which can lie past the item's
                // rc bytes. The string is then cut back to rc bytes, measured with the same
                // byte-length helper. If the buffer held "ABCxyz" after a 3-byte item, str ends as
                // "ABC".
                str = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(buff);
                int t = class_str.get_str_byte_length(str);
                if (t > rc)
                {
                    str = class_str.adjust_str_byte_length(str, rc);
                }
            }
            else
            {
                // Every negative driver code is flattened to -1, so the specific EI_ error is
                // lost. str keeps whatever the caller passed in.
                rc = (-1);
            }

            // Reached on every return path, so the buffer is released whether the read succeeded,
            // was empty or failed.
            DSH_Malloc.FreeMemory(buff);
            return rc;
        }

        public static int D_PutITEM_A(ref DSHMSG smsg, string data)
        {
            int rc;
            int l;
            byte[] s;

            s = new byte[smsg.length];
            Marshal.Copy(smsg.buffer, s, 0, smsg.length);

            l = class_str.get_str_byte_length(data);
            // size is the byte length from class_str, not data.Length. That is the same measure
            // D_GetITEM_A uses when it compares a string with the driver's count.
            rc = D_PutItem(ref smsg, ICODE_A, data, l);

            s = new byte[smsg.length];
            Marshal.Copy(smsg.buffer, s, 0, smsg.length);
            return rc;
        }

        /// <summary>
        /// Reads whatever item comes next, using the format code the message reports, without the
        /// caller naming the format.
        /// </summary>
        public static int D_GetItemNext(ref DSHMSG smsg, IntPtr buff, int bfsize)
        {
            int rc;
            int icode;

            // smsg.next holds the format code of the coming item. ICODE_END there means nothing is
            // left, and the method returns -1 before calling the driver.
            icode = smsg.next;
            if (icode == ICODE_END)
            {
                return (-1);
            }

            // Goes through D_GetItemExtA, so ASCII and JIS-8 items come back zero-terminated when
            // they fit in bfsize.
            rc = D_GetItemExtA(ref smsg, icode, buff, bfsize);
            return rc;
        }

        /// <summary>
        /// Decodes the data length of the item whose header byte work1 points at, following the
        /// SECS-II item header layout. fmt is taken from smsg.next, not from the header byte.
        /// </summary>
        public static int get_fmt_data_size(ref DSHMSG smsg, ref int fmt, ref int size)
        {
            int fmt_sz;
            byte[] b = new byte[4];
            IntPtr p;

            fmt = smsg.next;
            p = smsg.work1;
            Marshal.Copy(p, b, 0, 1);
            // The low two bits give the number of length bytes (0 to 3) that follow the header
            // byte. The upper six bits are not used here.
            fmt_sz = b[0] & 0x3;

            switch (fmt_sz)
            {
                // With no length bytes, the item carries no data, so size is 0. The mask limits
                // fmt_sz to 0 through 3, so the four cases cover every value.
                case 0:
                    size = 0;
                    break;

                // One length byte: header bytes 0x41 0x05 give size 5.
                case 1:
                    Marshal.Copy(p, b, 0, 2);
                    size = b[1];
                    break;

                // Two big-endian length bytes: 0x42 0x01 0x2C give 1*256 + 44 = 300.
                case 2:
                    Marshal.Copy(p, b, 0, 3);
                    size = b[1] * 256 + b[2];
                    break;

                // Three big-endian length bytes: 0x43 0x01 0x00 0x00 give 65536.
                case 3:
                    Marshal.Copy(p, b, 0, 4);
                    size = b[1] * 65536 + b[2] * 256 + b[3];
                    break;
            }

            // size is both written through the ref parameter and returned, so callers may use
            // either.
            return size;
        }
	}
}
