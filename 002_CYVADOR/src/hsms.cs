/*
 * Declares the item-type codes, return codes and mode constants used with a native SECS/HSMS
 * message driver, binds that driver's exported functions through P/Invoke, and adds two helpers
 * over its item calls. Many native exports are bound several times under different managed
 * signatures, so one native function can receive a byte array, a typed scalar, a string, a
 * StringBuilder or a raw pointer. The signature chosen decides how many bytes the native side sees
 * behind each pointer. get_ic_name turns an item code into a short name through a static table
 * that it fills on first use. GetItemCodeSize probes a message with each known item code until the
 * driver reports a size.
 */
using System;
using System.Runtime.InteropServices;
using CyvaDorine;

namespace CYVADOR
{
	public partial class HSMS
	{
		/// <summary>
		/// Value 0 here differs from HSMS_SELECTED below, which is 2, so the two constants are not
		/// interchangeable when comparing a status.
		/// </summary>
		public const int HSMS_ST_SELECTED = 0;

		/// <summary>
		/// Item-type codes passed as icode to the D_GetItem and D_PutItem families. The name table
		/// in init_icode_name and the probe list in GetItemCodeSize both repeat these values, so a
		/// new code has to be added there as well.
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
		/// Not an item type: D_GetItemNext returns -1 without calling the driver when the message's
		/// next code equals this value, and GetItemCodeSize leaves it out of its probe list.
		/// </summary>
		public const int ICODE_END = 61;

		/* ＥＩコード */
		public const int EI_NORMAL = 0;
		public const int EI_POLL_TRUE = 1;
		public const int EI_SEND_OK = 2;
		public const int EI_SEND_W2_OK = 3;
		public const int EI_NMGR_MSG = 4;

		/// <summary>
		/// Every failure code from here down is negative, while EI_NORMAL and the codes just above
		/// are zero or positive, so a sign test on a driver return separates the two groups.
		/// </summary>
		public const int EI_ERROR = -1;		/* エラー */
		public const int EI_DVR_NOT_OPENED = -2;		/* ドライバ未オープン */
		public const int EI_DVR_ALREADY_OPENED = -3;		/* ドライバ既にオープン済 */
		public const int EI_DEVICE_NOT_OPENED = -4;		/* デバイス未スタート */
		public const int EI_DEVICE_ALREADY_OPENED = -5;		/* デバイス既にオープンしてい */
		public const int EI_DEVICE_UNDEFINED = -6;		/* デバイスNo未定義 */
		public const int EI_PORT_NOT_OPENED = -7;		/* ポート未オープン */
		public const int EI_PORT_ALREADY_OPENED = -8;		/* ポート既にオープン */
		public const int EI_PORT_UNDEFINED = -9;		/* ポートNo未定義 */
		public const int EI_POLL_FALSE = -10;		/* TID受信なし */
		public const int EI_SEND_FAIL = -11;		/* 送信失敗 */
		public const int EI_TRID_BUSY = -12;		/* TID割り当て不能 */
		public const int EI_TRID_NOT_FOUND = -13;	/* 指定のTID存在せず */
		public const int EI_TR_TIMEOUT = -14;		/* トランザクションタイムアウ */
		public const int EI_ABORT = -15;		/* TR ABORT */
		public const int EI_DATA_ITEM_ERR = -16;		/* データアイテムエラー */
		public const int EI_TYPE_ERR = -17;		/* データタイプエラー */
		public const int EI_ITEM_POS_ERR = -18;		/* アイテムポジションエラー */
		public const int EI_ARRAY_SIZE_ERR = -19;		/* 配列サイズエラー */
		public const int EI_MSG_FORMAT_ERR = -20;		/* ふぉーまっとエラー */
		public const int EI_MSG_SIZE_ERR = -21;		/* サイズエラー */
		public const int EI_SEND_W2_FAIL = -22;		/* Ｗビットオンの判定エラー */

		/* ＤＳＨＥＮＧ３推奨関数ＥＩコード */
		public const int EI_NOT_READY = 1;		/* 未初期化 */

		/* TCP/IPステータス */
		public const int TCPIP_NOT_CONNECTED = 0;
		public const int HSMS_NOT_SELECTED = 1;
		public const int HSMS_SELECTED = 2;

		/* プロトコル */
		public const int DSH_P_SECS = 0;
		/// <summary>
		/// The protocol, protocol-mode and connection-mode groups each use only 0 and 1, so a value
		/// taken from the wrong group still looks valid; nothing here checks which group a value
		/// came from.
		/// </summary>
		public const int DSH_P_HSMS = 1;

		/* プロトコルモード */
		public const int DSH_P_EQUPMENT = 0;
		public const int DSH_P_HOST = 1;

		/* コネクションモード */
		public const int DSH_P_ACTIVE = 0;
		public const int DSH_P_PASSIVE = 1;

		/// <summary>
		/// Bound with an undecorated entry name, unlike every other import here, which uses the
		/// _Name@N form where N is the stdcall argument size in bytes. A wrong N makes the lookup
		/// fail with EntryPointNotFoundException on the first call.
		/// </summary>
		[DllImport("dshdr2.dll", EntryPoint = "D_CyvaDor3", CharSet = CharSet.Ansi)]
		public static extern void D_CyvaDor3();

		[DllImport("dshdr2.dll", EntryPoint = "_D_CyvaDor3Port@0", CharSet = CharSet.Ansi)]
		public static extern void D_CyvaDor3Port();

		/// <summary>
		/// This overload passes the address of a single byte, so the caller hands in the first
		/// element of a byte buffer holding the file name. The String overload below reaches the
		/// same export, with the runtime converting the text to an ANSI copy.
		/// </summary>
		[DllImport("dshdr2.dll", EntryPoint = "_D_StartDriver@4", CharSet = CharSet.Ansi)]
		public static extern int D_StartDriver(ref byte ConfigFile);

		[DllImport("dshdr2.dll", EntryPoint = "_D_StartDriver@4", CharSet = CharSet.Ansi)]
		public static extern int D_StartDriver(String ConfigFile);
		[DllImport("dshdr2.dll", EntryPoint = "_D_StopDriver@0", CharSet = CharSet.Ansi)]
		public static extern int D_StopDriver();
		[DllImport("dshdr2.dll", EntryPoint = "_D_StartPort@4", CharSet = CharSet.Ansi)]
		public static extern int D_StartPort(int ptno);
		[DllImport("dshdr2.dll", EntryPoint = "_D_StopPort@4", CharSet = CharSet.Ansi)]
		public static extern int D_StopPort(int ptno);
		[DllImport("dshdr2.dll", EntryPoint = "_D_StartDevice@4", CharSet = CharSet.Ansi)]
		public static extern int D_StartDevice(int dvno);
		[DllImport("dshdr2.dll", EntryPoint = "_D_StopDevice@4", CharSet = CharSet.Ansi)]
		public static extern int D_StopDevice(int dvno);
		/// <summary>
		/// tridptr is passed by reference so the driver can write back the transaction id for this
		/// request. The DSHMSG is passed by reference, so changes the driver makes to it are
		/// visible to the caller after the call.
		/// </summary>
		[DllImport("dshdr2.dll", EntryPoint = "_D_SendRequest@12", CharSet = CharSet.Ansi)]
		public static extern int D_SendRequest(int dvno, ref DSHMSG msg, ref int tridptr);
		/// <summary>
		/// The IntPtr overloads take a DSHMSG that the caller has already placed in unmanaged
		/// memory and still owns, so the marshaller copies nothing in or out.
		/// </summary>
		[DllImport("dshdr2.dll", EntryPoint = "_D_SendRequest@12", CharSet = CharSet.Ansi)]
		public static extern int D_SendRequest(int dvno, IntPtr smsg, ref int tridptr);	// UPDATE 06.01.19 a+
		/// <summary>
		/// Responds under an existing transaction id, whereas D_SendResponseExt below is keyed by a
		/// device number.
		/// </summary>
		[DllImport("dshdr2.dll", EntryPoint = "_D_SendResponse@8", CharSet = CharSet.Ansi)]
		public static extern int D_SendResponse(ref DSHMSG msg, int trid);
		[DllImport("dshdr2.dll", EntryPoint = "_D_SendResponse@8", CharSet = CharSet.Ansi)]
		public static extern int D_SendResponse(IntPtr msg, int trid);	// UPDATE 06.01.19 a+
		[DllImport("dshdr2.dll", EntryPoint = "_D_SendResponseExt@8", CharSet = CharSet.Ansi)]
		public static extern int D_SendResponseExt(ref DSHMSG msg, int device);
		[DllImport("dshdr2.dll", EntryPoint = "_D_SendResponseExt@8", CharSet = CharSet.Ansi)]
		public static extern int D_SendResponseExt(IntPtr msg, int device);	// UPDATE 06.01.19 a+
		[DllImport("dshdr2.dll", EntryPoint = "_D_Receive@8", CharSet = CharSet.Ansi)]
		public static extern int D_Receive(int trid, ref DSHMSG msg);
		[DllImport("dshdr2.dll", EntryPoint = "_D_Receive@8", CharSet = CharSet.Ansi)]
		public static extern int D_Receive(int trid, IntPtr smsg);	// UPDATE 06.01.19 a+
		/// <summary>
		/// dvno, msg and trid are all by reference, so a single poll can report which device
		/// produced a message, the message itself and its transaction id.
		/// </summary>
		[DllImport("dshdr2.dll", EntryPoint = "_D_PollPort@16", CharSet = CharSet.Ansi)]
		public static extern int D_PollPort(int ptno, ref int dvno, ref DSHMSG msg, ref int trid);
		[DllImport("dshdr2.dll", EntryPoint = "_D_PollPort@16", CharSet = CharSet.Ansi)]
		public static extern int D_PollPort(int ptno, ref int dvno, IntPtr smsg, ref int trid);		// UPDATE 06.01.19 a+
		[DllImport("dshdr2.dll", EntryPoint = "_D_PollDevice@12", CharSet = CharSet.Ansi)]
		public static extern int D_PollDevice(int dvno, ref DSHMSG msg, ref int trid);
		[DllImport("dshdr2.dll", EntryPoint = "_D_PollDevice@12", CharSet = CharSet.Ansi)]
		public static extern int D_PollDevice(int dvno, IntPtr msg, ref int trid);	// UPDATE 06.01.19 a+
		[DllImport("dshdr2.dll", EntryPoint = "_D_FreeTrid@4", CharSet = CharSet.Ansi)]
		public static extern int D_FreeTrid(int trid);
		[DllImport("dshdr2.dll", EntryPoint = "_D_CheckTridBusy@4", CharSet = CharSet.Ansi)]
		public static extern int D_CheckTridBusy(uint trid);

		[DllImport("dshdr2.dll", EntryPoint = "_D_InitItemGet@4", CharSet = CharSet.Ansi)]
		public static extern int D_InitItemGet(ref DSHMSG msg);
		/// <summary>
		/// byte[] is blittable, so the array is pinned and the native code writes straight into it.
		/// size is the buffer length passed alongside it, as D_GetItemExtA does with bfsize.
		/// </summary>
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem(ref DSHMSG msg, int icode, byte[] data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem(ref DSHMSG msg, int icode, ref byte data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem(ref DSHMSG msg, int icode, char[] data, int size);
		/// <summary>
		/// Each typed ref overload gives the driver the address of a single managed variable, so
		/// the storage behind the pointer is exactly that variable's width, e.g. 2 bytes for short
		/// and 8 for long or double.
		/// </summary>
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem(ref DSHMSG msg, int icode, ref short data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem(ref DSHMSG msg, int icode, ref ushort data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem(ref DSHMSG msg, int icode, ref int data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem(ref DSHMSG msg, int icode, ref uint data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem(ref DSHMSG msg, int icode, ref long data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem(ref DSHMSG msg, int icode, ref ulong data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem(ref DSHMSG msg, int icode, ref float data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem(ref DSHMSG msg, int icode, ref double data, int size);
		/// <summary>
		/// The marshaller gives native code an ANSI buffer sized from the StringBuilder's capacity
		/// and converts it back afterwards, so the capacity must be at least size.
		/// </summary>
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem(ref DSHMSG msg, int icode, System.Text.StringBuilder data, int size);	// UPDATE 06.01.19
		/// <summary>
		/// By default a ref bool is marshalled as a 4-byte Win32 BOOL, not as one byte.
		/// </summary>
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem(ref DSHMSG msg, int icode, ref bool data, int size);	// UPDATE 06.01.19
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem(ref DSHMSG msg, int icode, IntPtr data, int size);	// UPDATE 06.01.19
		/// <summary>
		/// The suffixed names from here on are aliases of the same _D_GetItem@16 export. Their only
		/// effect is to fix the managed parameter type, so the argument type cannot pick a
		/// different overload by accident.
		/// </summary>
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem_A(ref DSHMSG msg, int icode, System.Text.StringBuilder data, int size);	// UPDATE 06.01.19 a+
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem_A(ref DSHMSG msg, int icode, IntPtr data, int size);	// UPDATE 06.01.19 a+
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem_B(ref DSHMSG msg, int icode, ref byte data, int size);
		/// <summary>
		/// D_GetItem_BOOL passes one byte, while D_GetItem_Bool further down passes a 4-byte BOOL,
		/// so the two differ in width despite their near-identical names.
		/// </summary>
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem_BOOL(ref DSHMSG msg, int icode, ref byte data, int size);
		/// <summary>
		/// D_GetItem_I1 uses ref byte, so a negative value arrives as 128 to 255 and has to be cast
		/// to sbyte to recover its sign, e.g. 0xFF read as 255 is -1.
		/// </summary>
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem_I1(ref DSHMSG msg, int icode, ref byte data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem_I2(ref DSHMSG msg, int icode, ref short data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem_I4(ref DSHMSG msg, int icode, ref int data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem_I8(ref DSHMSG msg, int icode, ref long data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem_U1(ref DSHMSG msg, int icode, ref byte data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem_U2(ref DSHMSG msg, int icode, ref ushort data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem_U4(ref DSHMSG msg, int icode, ref uint data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem_U8(ref DSHMSG msg, int icode, ref ulong data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem_F4(ref DSHMSG msg, int icode, ref float data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem_F8(ref DSHMSG msg, int icode, ref double data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_GetItem_Bool(ref DSHMSG msg, int icode, ref bool data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_InitItemPut@4", CharSet = CharSet.Ansi)]
		public static extern int D_InitItemPut(ref DSHMSG msg);
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem(ref DSHMSG msg, int icode, byte[] data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem(ref DSHMSG msg, int icode, ref byte data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem(ref DSHMSG msg, int icode, ref short data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem(ref DSHMSG msg, int icode, ref ushort data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem(ref DSHMSG msg, int icode, ref int data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem(ref DSHMSG msg, int icode, ref uint data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem(ref DSHMSG msg, int icode, ref long data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem(ref DSHMSG msg, int icode, ref ulong data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem(ref DSHMSG msg, int icode, ref float data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem(ref DSHMSG msg, int icode, ref double data, int size);
		/// <summary>
		/// The string is converted to an ANSI copy, so size has to be its length in bytes after
		/// conversion. D_PutITEM_A measures that length with class_str.get_str_byte_length.
		/// </summary>
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem(ref DSHMSG msg, int icode, string data, int size);	// UPDATE 06.01.19
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem(ref DSHMSG msg, int icode, ref bool data, int size);	// UPDATE 06.01.19
		/// <summary>
		/// D_PutITEM_L passes IntPtr.Zero as data through this overload, so the size argument
		/// carries a list's element count instead of a buffer length.
		/// </summary>
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem(ref DSHMSG msg, int icode, IntPtr data, int size);	// UPDATE 06.01.19
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem_A(ref DSHMSG msg, int icode, string data, int size);	// UPDATE 06.01.19
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem_B(ref DSHMSG msg, int icode, ref byte data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem_BOOL(ref DSHMSG msg, int icode, ref byte data, int size);
		/// <summary>
		/// As with the getter, D_PutItem_I1 takes a byte, so a negative sbyte has to be cast first,
		/// e.g. -1 is passed as 255.
		/// </summary>
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem_I1(ref DSHMSG msg, int icode, ref byte data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem_I2(ref DSHMSG msg, int icode, ref short data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem_I4(ref DSHMSG msg, int icode, ref int data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem_I8(ref DSHMSG msg, int icode, ref long data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem_U1(ref DSHMSG msg, int icode, ref byte data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem_U2(ref DSHMSG msg, int icode, ref ushort data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem_U4(ref DSHMSG msg, int icode, ref uint data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem_U8(ref DSHMSG msg, int icode, ref ulong data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem_F4(ref DSHMSG msg, int icode, ref float data, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem_F8(ref DSHMSG msg, int icode, ref double data, int size);
		/// <summary>
		/// Passes a 4-byte BOOL, unlike D_PutItem_BOOL above, which passes a single byte.
		/// </summary>
		[DllImport("dshdr2.dll", EntryPoint = "_D_PutItem@16", CharSet = CharSet.Ansi)]
		public static extern int D_PutItem_Bool(ref DSHMSG msg, int icode, ref bool data, int size);
		/// <summary>
		/// This native export is keyed only by an item code. The managed GetItemCodeSize further
		/// down is a separate helper that probes a message; it does not wrap this export.
		/// </summary>
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItemCodeSize@4", CharSet = CharSet.Ansi)]
		public static extern int D_GetItemCodeSize(int icode);
		/// <summary>
		/// GetItemCodeSize calls this with maxcount 10000 for each candidate code and treats any
		/// non-negative result as a match.
		/// </summary>
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetItemSize@12", CharSet = CharSet.Ansi)]
		public static extern int D_GetItemSize(ref DSHMSG msg, int icode, int maxcount);
		[DllImport("dshdr2.dll", EntryPoint = "_D_CheckReady@4", CharSet = CharSet.Ansi)]
		public static extern int D_CheckReady(int dvno);
		[DllImport("dshdr2.dll", EntryPoint = "_D_ChangePortInfo@12", CharSet = CharSet.Ansi)]
		public static extern int D_ChangePortInfo(int ptno, int PortParaId, int para);
		[DllImport("dshdr2.dll", EntryPoint = "_D_ChangeDeviceInfo@12", CharSet = CharSet.Ansi)]
		public static extern int D_ChangeDeviceInfo(int dvno, int DeviceParaId, int para);
		[DllImport("dshdr2.dll", EntryPoint = "_D_SetPortEvent@8", CharSet = CharSet.Ansi)]
		public static extern int D_SetPortEvent(int ptno, uint Evt);
		[DllImport("dshdr2.dll", EntryPoint = "_D_SetDeviceEvent@8", CharSet = CharSet.Ansi)]
		public static extern int D_SetDeviceEvent(int dvno, uint Evt);
		[DllImport("dshdr2.dll", EntryPoint = "_D_StartTimer@8", CharSet = CharSet.Ansi)]
		public static extern int D_StartTimer(int tvalue, uint Evt);
		[DllImport("dshdr2.dll", EntryPoint = "_D_StopTimer@4", CharSet = CharSet.Ansi)]
		public static extern int D_StopTimer(uint Evt);
		/// <summary>
		/// Two bindings of the same export: one receives a single int by reference, the other
		/// passes a byte array the driver can write into. The caller picks the form that fits the
		/// item_info requested.
		/// </summary>
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetDebugInfo@8", CharSet = CharSet.Ansi)]
		public static extern int D_GetDebugInfo(int item_info, ref int value);
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetDebugInfo@8", CharSet = CharSet.Ansi)]
		public static extern int D_GetDebugInfo(int item_info, byte[] value);
		/// <summary>
		/// byte[] arguments are pinned and passed as raw pointers, and the marshaller adds no
		/// terminator, so a trailing zero byte is present only if the array itself includes one.
		/// </summary>
		[DllImport("dshdr2.dll", EntryPoint = "_D_SetLogFile@8", CharSet = CharSet.Ansi)]
		public static extern void D_SetLogFile(byte[] NewFileName, byte[] OldFileName);
		[DllImport("dshdr2.dll", EntryPoint = "_D_SetLogPara@8", CharSet = CharSet.Ansi)]
		public static extern void D_SetLogPara(int max_line, int margine);
		[DllImport("dshdr2.dll", EntryPoint = "_D_PrintLog@4", CharSet = CharSet.Ansi)]
		public static extern void D_PrintLog(byte[] s);
		[DllImport("dshdr2.dll", EntryPoint = "_D_LogFormat@4", CharSet = CharSet.Ansi)]
		public static extern void D_LogFormat(int dsh_fmt);
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetSerialNo@4", CharSet = CharSet.Ansi)]
		public static extern void D_GetSerialNo(byte[] buff);	// UPDATE 06.01.19 a+
		[DllImport("dshdr2.dll", EntryPoint = "_D_GetSerialNo@4", CharSet = CharSet.Ansi)]
		public static extern void D_GetSerialNo(IntPtr buff);	// UPDATE 06.01.19 a+
		[DllImport("dshdr2.dll", EntryPoint = "_D_SetDebugMode@4", CharSet = CharSet.Ansi)]
		public static extern void D_SetDebugMode(int flag);	// UPDATE 06.01.19 a+

		[DllImport("dshdr2.dll", EntryPoint = "_D_GetMaxMsgLength@0", CharSet = CharSet.Ansi)]
		public static extern int D_GetMaxMsgLength();

		[DllImport("dshdr2.dll", EntryPoint = "_DSH_set_form_handle@8", CharSet = CharSet.Ansi)]
		public static extern int DSH_set_form_handle(IntPtr h, int wm_msg_id);
		[DllImport("dshdr2.dll", EntryPoint = "_DSH_free_from_app@4", CharSet = CharSet.Ansi)]
		public static extern void DSH_free_from_app(IntPtr smsg_ptr);
		[DllImport("dshdr2.dll", EntryPoint = "_DSH_get_max_transaction@0", CharSet = CharSet.Ansi)]
		public static extern int DSH_get_max_transaction();

		[DllImport("dshdr2.dll", EntryPoint = "_DSH_GetTrInfo@8", CharSet = CharSet.Ansi)]
		public static extern int DSH_GetTrInfo(int x, ref TTR_INFO info);	// UPDATE 06.01.23
		[DllImport("dshdr2.dll", EntryPoint = "_DSH_get_sendlist_count@4", CharSet = CharSet.Ansi)]
		public static extern int DSH_get_sendlist_count(int port);
		/// <summary>
		/// int[] is blittable and pinned, so the driver can fill buff in place. size is passed
		/// separately because the native side sees only a pointer.
		/// </summary>
		[DllImport("dshdr2.dll", EntryPoint = "_DSH_get_trid_free_list@8", CharSet = CharSet.Ansi)]
		public static extern int DSH_get_trid_free_list(int[] buff, int size);
		[DllImport("dshdr2.dll", EntryPoint = "_DSH_trid_GC@0", CharSet = CharSet.Ansi)]
		public static extern void DSH_trid_GC();

		[DllImport("dshdr2.dll", EntryPoint = "_DSH_COMM_GetStatus@4", CharSet = CharSet.Ansi)]
		public static extern int DSH_COMM_GetStatus(int port);				// at 06.01.22


		[DllImport("dshdr2.dll", EntryPoint = "_D_set_fpt_flag@4", CharSet = CharSet.Ansi)]
		public static extern void D_set_fpt_flag(int flag);					// UPDATE 06.01.23 a+

		/// <summary>
		/// Structs use sequential layout by default, so the field order and types must match the
		/// native record that DSH_GetTrInfo fills by reference. The two IntPtr fields make its size
		/// depend on process bitness: six ints and two 4-byte pointers give 32 bytes in a 32-bit
		/// process, and 40 bytes with 8-byte pointers in a 64-bit process.
		/// </summary>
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
		}

		/// <summary>
		/// Holds 16 code/name pairs, one slot for each entry written by init_icode_name. The array
		/// exists from class load, but its entries keep default values until that call.
		/// </summary>
		static T_ICODE_NAME[] ic_name_tab = new T_ICODE_NAME[16];

		/// <summary>
		/// get_ic_name sets this to 1 after the first fill, so the table is written only once.
		/// </summary>
		static int init_flag = 0;

		/// <summary>
		/// Writes each of the 16 slots in a fixed order. get_ic_name returns the first match, and
		/// no code appears twice, so this order does not change any result.
		/// </summary>
		public static void init_icode_name()
		{
			/* ＩコードとＩコード名対照表 */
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

		public static string get_ic_name(int icode)
		{
			if (init_flag == 0)
			{
				init_icode_name();
				init_flag = 1;
			}

			// The bound ICODE_A has the value 16, which equals the table length, so all 16
			// entries, END included, are scanned.
			for (int i = 0; i < ICODE_A; i++)
			{
				// e.g. icode 28 matches slot 7 and returns "I4".
				if (ic_name_tab[i].icode == icode) return ic_name_tab[i].iname;
			}

			// Any code not in the table, such as 99, falls through to this placeholder rather than
			// to null.
			return "???";
		}

		/// <summary>
		/// Asks D_GetItemSize about each candidate code in turn. On the first non-negative answer
		/// it stores that code in icode and returns the size. e.g. if L and A return negative and J
		/// returns 12, icode becomes 17 and 12 is returned. icode is left unchanged when every
		/// probe fails.
		/// </summary>
		public static int GetItemCodeSize(ref DSHMSG smsg, ref int icode)
		{
			int[] icd_table = { ICODE_L, ICODE_A, ICODE_J, ICODE_B, ICODE_BOOLEAN, ICODE_I1, ICODE_I2, ICODE_I4, ICODE_I8, 
								ICODE_U1, ICODE_U2, ICODE_U4, ICODE_U8, ICODE_F4, ICODE_F8 };
			int ret;

			// 15 is the length of icd_table, so adding a code to the table also means raising this
			// count.
			for (int i = 0; i < 15; i++)
			{
				ret = D_GetItemSize(ref smsg, icd_table[i], 10000);

				if (ret >= 0)
				{
					icode = icd_table[i];
					return ret;
				}
			}

			// Returned when no candidate code gives a non-negative size.
			return -1;
		}
	}
}
