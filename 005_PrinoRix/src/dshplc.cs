/*
 * Declares P/Invoke bindings to native functions exported by dshplcV1.dll, along with constants
 * for use with them. One group of calls is prefixed UPLC_ (plus two block-send calls) and returns
 * int; the other is prefixed QBF_ and returns short. Most QBF_ calls take a UInt32 path first, the
 * same type QBF_Open receives by reference. Entry points use decorated names whose @ suffix counts
 * argument bytes. Many functions have two overloads bound to one entry point, so callers can pass
 * a byte array, a string or an unmanaged pointer. Every member is static, so no instance is
 * needed.
 */
using System;
using System.Runtime.InteropServices;

namespace PrinoRix
{
    public class dshplc
    {
        /// <summary>
        /// Zero-and-one selector pair; INPUT and OUTPUT below follow the same 0/1 pattern.
        /// </summary>
        public const int SIDE_APP = 0;
        public const int SIDE_PLC = 1;

        public const int INPUT = 0;
        public const int OUTPUT = 1;

        /// <summary>
        /// Input and output share the limit 0x1800; nothing in this class checks addresses against
        /// it, so range checks fall to callers.
        /// </summary>
        public const int MAX_IN_BIT_ADDRESS = 0x1800;
        public const int MAX_OUT_BIT_ADDRESS = 0x1800;

        /// <summary>
        /// Named return codes; the five listed here are negative.
        /// </summary>
        public const int QBF_ERR_UNIT = -201;
        public const int QBF_ERR_DRV_NOTRDY = -217;
        public const int QBF_ERR_ALREADY_OPENED = -218;
        public const int QBF_ERR_IO_NO = -205;
        public const int QBF_ERR_BUS = -202;
        /// <summary>
        /// Unlike the five codes above, this one is positive, so a check for negative results alone
        /// will not flag it.
        /// </summary>
        public const int QBF_ERR_MEM_SHORT = 0x4d;


        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_CkCommReady@0", CharSet = CharSet.Ansi)]
        public static extern int UPLC_CkCommReady();
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_setup@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_setup([MarshalAs(UnmanagedType.LPArray)] byte[] sfile, int flag);
        /// <summary>
        /// Same entry point as above; the marshaller copies the string into a temporary
        /// zero-terminated ANSI buffer that is freed after the call, so the native side must not
        /// keep the pointer.
        /// </summary>
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_setup@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_setup([MarshalAs(UnmanagedType.LPStr)] string sfile, int flag);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_Open@12", CharSet = CharSet.Ansi)]
        public static extern int UPLC_Open(int port, [MarshalAs(UnmanagedType.LPArray)] byte[] ip, int opt);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_Open@12", CharSet = CharSet.Ansi)]
        public static extern int UPLC_Open(int port, [MarshalAs(UnmanagedType.LPStr)] string ip, int opt);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_Close@0", CharSet = CharSet.Ansi)]
        public static extern int UPLC_Close();
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_XBitRead@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_XBitRead(ushort addr, ref ushort data);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_YBitRead@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_YBitRead(ushort addr, ref ushort data);
        /// <summary>
        /// Writes pass data by value, so only the int status comes back.
        /// </summary>
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_XBitWrite@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_XBitWrite(ushort addr, ushort data);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_YBitWrite@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_YBitWrite(ushort addr, ushort data);
        /// <summary>
        /// Change variants have the same shape as the write pair, with address and value both by
        /// value.
        /// </summary>
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_XBitChange@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_XBitChange(ushort addr, ushort data);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_YBitChange@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_YBitChange(ushort addr, ushort data);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_XBitSyncReq@0", CharSet = CharSet.Ansi)]
        public static extern int UPLC_XBitSyncReq();
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_YBitSyncReq@0", CharSet = CharSet.Ansi)]
        public static extern int UPLC_YBitSyncReq();
        /// <summary>
        /// These two entry points carry no UPLC_ prefix; each takes a start address and a size as
        /// ushort.
        /// </summary>
        [DllImport("dshplcV1.dll", EntryPoint = "_SendInBlkBit@8", CharSet = CharSet.Ansi)]
        public static extern int SendInBlkBit(ushort addr, ushort size);
        [DllImport("dshplcV1.dll", EntryPoint = "_SendOutBlkBit@8", CharSet = CharSet.Ansi)]
        public static extern int SendOutBlkBit(ushort addr, ushort size);
        /// <summary>
        /// LPArray passes the address of the first element; a byte array is pinned for the call, so
        /// native writes land in the caller's array, which must be large enough for them.
        /// </summary>
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_CarIdRead@4", CharSet = CharSet.Ansi)]
        public static extern int UPLC_CarIdRead([MarshalAs(UnmanagedType.LPArray)] byte[] id);
        /// <summary>
        /// IntPtr overload of the same entry point, for a buffer the caller allocates in unmanaged
        /// memory, for example with Marshal.AllocHGlobal, and must free itself.
        /// </summary>
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_CarIdRead@4", CharSet = CharSet.Ansi)]
        public static extern int UPLC_CarIdRead(IntPtr id);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_CarIdReadX@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_CarIdReadX(int x, [MarshalAs(UnmanagedType.LPArray)] byte[] id);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_CarIdReadX@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_CarIdReadX(int x, IntPtr id);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_CarIdWrite@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_CarIdWrite(int x, [MarshalAs(UnmanagedType.LPArray)] byte[] id);
        /// <summary>
        /// The string overload converts text to the process ANSI code page, so characters outside
        /// it may not reach the native side unchanged.
        /// </summary>
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_CarIdWrite@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_CarIdWrite(int x, [MarshalAs(UnmanagedType.LPStr)] string id);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_CarIdSet@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_CarIdSet(int x, [MarshalAs(UnmanagedType.LPArray)] byte[] id);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_CarIdSet@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_CarIdSet(int x, [MarshalAs(UnmanagedType.LPStr)] string id);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_CarIdSelect@4", CharSet = CharSet.Ansi)]
        public static extern int UPLC_CarIdSelect(int x);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_ProcDataRead@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_ProcDataRead(int x, [MarshalAs(UnmanagedType.LPArray)] byte[] data);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_ProcDataRead@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_ProcDataRead(int x, IntPtr data);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_ProcDataWrite@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_ProcDataWrite(int x, [MarshalAs(UnmanagedType.LPArray)] byte[] data);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_ProcDataWrite@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_ProcDataWrite(int x, [MarshalAs(UnmanagedType.LPStr)] string data);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_ProcDataSet@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_ProcDataSet(int x, [MarshalAs(UnmanagedType.LPArray)] byte[] id);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_ProcDataSet@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_ProcDataSet(int x, [MarshalAs(UnmanagedType.LPStr)] string data);
        /// <summary>
        /// d is one int by reference; if the native side reads or writes more than one, pass ref to
        /// the first element of an int array big enough for it.
        /// </summary>
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_SlotmapRead@4", CharSet = CharSet.Ansi)]
        public static extern int UPLC_SlotmapRead(ref int d);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_SlotmapWrite@4", CharSet = CharSet.Ansi)]
        public static extern int UPLC_SlotmapWrite(ref int d);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_SlotmapSet@4", CharSet = CharSet.Ansi)]
        public static extern int UPLC_SlotmapSet(ref int d);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_RequestData@0", CharSet = CharSet.Ansi)]
        public static extern int UPLC_RequestData();
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_SetXBitEvent@4", CharSet = CharSet.Ansi)]
        public static extern int UPLC_SetXBitEvent(uint evt);
        /// <summary>
        /// xaddr and onoff are both passed by reference, so the native side can fill two caller
        /// variables in one call.
        /// </summary>
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_GetXBitEventAddr@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_GetXBitEventAddr(ref ushort xaddr, ref ushort onoff);
        /// <summary>
        /// If the native side writes a zero-terminated ANSI name into buff, the byte[] form needs
        /// decoding up to the first zero byte, while the IntPtr form can be read with
        /// Marshal.PtrToStringAnsi.
        /// </summary>
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_GetXDvName@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_GetXDvName(ushort addr, [MarshalAs(UnmanagedType.LPArray)] byte[] buff);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_GetXDvName@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_GetXDvName(ushort addr, IntPtr buff);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_GetYDvName@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_GetYDvName(ushort addr, [MarshalAs(UnmanagedType.LPArray)] byte[] buff);
        [DllImport("dshplcV1.dll", EntryPoint = "_UPLC_GetYDvName@8", CharSet = CharSet.Ansi)]
        public static extern int UPLC_GetYDvName(ushort addr, IntPtr buff);
        /// <summary>
        /// The only QBF_ binding returning ushort; it takes a single int and no path.
        /// </summary>
        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_ei_convert@4", CharSet = CharSet.Ansi)]
        public static extern ushort QBF_ei_convert(int ei);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_SetIOFile@12", CharSet = CharSet.Ansi)]
        public static extern short QBF_SetIOFile([In] byte[] pFileName, [In] byte[] ip, Int32 port);
        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_SetIOFile@12", CharSet = CharSet.Ansi)]
        public static extern short QBF_SetIOFile([In, MarshalAs(UnmanagedType.LPStr)] string pFileName, [In, MarshalAs(UnmanagedType.LPStr)] string ip, Int32 port);

        /// <summary>
        /// No path argument, like QBF_SetIOFile above.
        /// </summary>
        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_CkCommReady@0", CharSet = CharSet.Ansi)]
        public static extern short QBF_CkCommReady();

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_Open@8", CharSet = CharSet.Ansi)]
        public static extern short QBF_Open(short unit, ref UInt32 path);
        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_Close@4", CharSet = CharSet.Ansi)]
        public static extern short QBF_Close(UInt32 path);
        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_X_In_BitEx@16", CharSet = CharSet.Ansi)]
        public static extern short QBF_X_In_BitEx(UInt32 path, short sFlg, UInt16 usXno, ref UInt16 pusData);

        /// <summary>
        /// pusDataBuf is a ref to one UInt16. To read usSize words, pass ref to the first element
        /// of a UInt16 array and give its size in usBufSize; the marshaller itself checks neither.
        /// </summary>
        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_X_In_WordEx@24", CharSet = CharSet.Ansi)]
        public static extern short QBF_X_In_WordEx(UInt32 path, short sFlg, UInt16 usXno, UInt16 usSize, ref UInt16 pusDataBuf, UInt16 usBufSize);

        /// <summary>
        /// The output bit is sent by value; the Y_In_ variants below read the output side back
        /// through a reference.
        /// </summary>
        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_Y_Out_BitEx@16", CharSet = CharSet.Ansi)]
        public static extern short QBF_Y_Out_BitEx(UInt32 path, short sFlg, UInt16 usYno, UInt16 usData);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_Y_Out_WordEx@24", CharSet = CharSet.Ansi)]
        public static extern short QBF_Y_Out_WordEx(UInt32 path, short sFlg, UInt16 usYno, UInt16 usSize, ref UInt16 pusDataBuf, UInt16 usBufSize);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_Y_In_BitEx@16", CharSet = CharSet.Ansi)]
        public static extern short QBF_Y_In_BitEx(UInt32 path, short sFlg, UInt16 usYno, ref UInt16 pusData);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_Y_In_WordEx@24", CharSet = CharSet.Ansi)]
        public static extern short QBF_Y_In_WordEx(UInt32 path, short sFlg, UInt16 usYno, UInt16 usSize, ref UInt16 pusDataBuf, UInt16 usBufSize);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_ToBuf@24", CharSet = CharSet.Ansi)]
        public static extern short QBF_ToBuf(UInt32 path, UInt16 usIoNo, UInt32 ulOffset, UInt32 ulSize, ref UInt16 pusDataBuf, UInt32 ulBufSize);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_FromBuf@24", CharSet = CharSet.Ansi)]
        public static extern short QBF_FromBuf(UInt32 path, UInt16 usIoNo, UInt32 ulOffset, UInt32 ulSize, ref UInt16 pusDataBuf, UInt32 ulBufSize);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_RefreshLinkDevice@8", CharSet = CharSet.Ansi)]
        public static extern short QBF_RefreshLinkDevice(UInt32 path, UInt16 usIoNo);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_WriteLinkDevice@28", CharSet = CharSet.Ansi)]
        public static extern short QBF_WriteLinkDevice(UInt32 path, UInt16 usIoNo, short sDevType, UInt32 ulDevNo, UInt32 ulSize, ref UInt16 pusDataBuf, UInt32 ulBufSize);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_ReadLinkDevice@28", CharSet = CharSet.Ansi)]
        public static extern short QBF_ReadLinkDevice(UInt32 path, UInt16 usIoNo, short sDevType, UInt32 ulDevNo, UInt32 ulSize, ref UInt16 pusDataBuf, UInt32 ulBufSize);

        /// <summary>
        /// Control data and additional info are both refs to Int16; to pass more than one value,
        /// use ref to the first element of an Int16 array.
        /// </summary>
        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_SEND@24", CharSet = CharSet.Ansi)]
        public static extern short QBF_SEND(UInt32 path, UInt16 usIoNo, ref Int16 psControlData, ref UInt16 pusDataBuf, UInt32 ulBufSize, ref Int16 psAddInfo);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_RECV@24", CharSet = CharSet.Ansi)]
        public static extern short QBF_RECV(UInt32 path, UInt16 usIoNo, ref Int16 psControlData, ref UInt16 pusDataBuf, UInt32 ulBufSize, ref Int16 psAddInfo);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_UnitInfo@8", CharSet = CharSet.Ansi)]
        public static extern short QBF_UnitInfo(UInt32 path, ref UInt16 pusUnitInfo);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_StartWDT@12", CharSet = CharSet.Ansi)]
        public static extern short QBF_StartWDT(UInt32 path, short sType, short sInterval);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_ResetWDT@8", CharSet = CharSet.Ansi)]
        public static extern short QBF_ResetWDT(UInt32 path, short sType);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_StopWDT@8", CharSet = CharSet.Ansi)]
        public static extern short QBF_StopWDT(UInt32 path, short sType);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_EntryWDTInt@12", CharSet = CharSet.Ansi)]
        public static extern short QBF_EntryWDTInt(UInt32 path, short sType, byte[] pFuncPtr);

        /// <summary>
        /// plEvent is a plain Int32 by value despite its p prefix, so nothing comes back through
        /// it.
        /// </summary>
        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_EntryTimerEvent@8", CharSet = CharSet.Ansi)]
        public static extern short QBF_EntryTimerEvent(UInt32 path, Int32 plEvent);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_WaitTimerEvent@8", CharSet = CharSet.Ansi)]
        public static extern short QBF_WaitTimerEvent(UInt32 path, Int32 lEventNo);

        /// <summary>
        /// plInfo is one UInt32 by reference; to read more, pass ref to the first element of a
        /// UInt32 array and its size in pulBufSize.
        /// </summary>
        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_ReadStatusEx@12", CharSet = CharSet.Ansi)]
        public static extern short QBF_ReadStatusEx(UInt32 path, ref UInt32 plInfo, UInt32 pulBufSize);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_ControlLED@8", CharSet = CharSet.Ansi)]
        public static extern short QBF_ControlLED(UInt32 path, UInt16 usLedInfo);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_Reset@4", CharSet = CharSet.Ansi)]
        public static extern short QBF_Reset(UInt32 path);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_Control@8", CharSet = CharSet.Ansi)]
        public static extern short QBF_Control(UInt32 path, short sCode);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_ControlEx@12", CharSet = CharSet.Ansi)]
        public static extern short QBF_ControlEx(UInt32 path, Int32 sCpuNo, short sCode);

        /// <summary>
        /// Byte arrays marshal as a pointer to their first element with or without the LPArray
        /// attribute, so pcSrcStr and pcAddMsg behave the same and need their own terminating zero
        /// if read as C strings.
        /// </summary>
        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_RegistEventLog@20", CharSet = CharSet.Ansi)]
        public static extern short QBF_RegistEventLog(UInt32 path, short sFlg, [MarshalAs(UnmanagedType.LPArray)] byte[] pcSrcStr, Int32 lEventNo, byte[] pcAddMsg);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_MountCfCard@8", CharSet = CharSet.Ansi)]
        public static extern short QBF_MountCfCard(UInt32 path, short sDrive);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_UnmountCfCard@8", CharSet = CharSet.Ansi)]
        public static extern short QBF_UnmountCfCard(UInt32 path, short sDrive);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_ShutdownRom@8", CharSet = CharSet.Ansi)]
        public static extern short QBF_ShutdownRom(UInt32 path, short sMode);

        /// <summary>
        /// psSetData is a ref to Int16; to send several fields, pass ref to the first element of an
        /// Int16 array.
        /// </summary>
        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_SetTime@8", CharSet = CharSet.Ansi)]
        public static extern short QBF_SetTime(UInt32 path, ref Int16 psSetData);

        /// <summary>
        /// psGetdata is passed by reference, so the time data comes back to the caller through this
        /// declaration.
        /// </summary>
        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_GetTime@8", CharSet = CharSet.Ansi)]
        public static extern short QBF_GetTime(UInt32 path, ref Int16 psGetdata);

        /// <summary>
        /// The SRAM calls take a byte[] instead of a ref UInt16, so the buffer is counted in bytes.
        /// The array is pinned, so data a read writes into it is visible afterwards.
        /// </summary>
        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_WriteSRAM@24", CharSet = CharSet.Ansi)]
        public static extern short QBF_WriteSRAM(UInt32 path, short sFlg, UInt32 ulOffset, UInt32 ulSize, byte[] pcDataBuf, UInt32 ulBufSize);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_ReadSRAM@24", CharSet = CharSet.Ansi)]
        public static extern short QBF_ReadSRAM(UInt32 path, short sFlg, UInt32 ulOffset, UInt32 ulSize, byte[] pcDataBuf, UInt32 ulBufSize);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_WaitUnitEvent@16", CharSet = CharSet.Ansi)]
        public static extern short QBF_WaitUnitEvent(UInt32 path, ref Int16 psEvent, uint ulTimeout, ref Int16 psSetEventNo);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_WaitEvent@16", CharSet = CharSet.Ansi)]
        public static extern short QBF_WaitEvent(UInt32 path, ref Int16 psEvent, uint ulTimeout, ref Int16 psSetEventNo);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_GINT@12", CharSet = CharSet.Ansi)]
        public static extern short QBF_GINT(UInt32 path, short sCpuNo, short sEventNo);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_ControlProgram@20", CharSet = CharSet.Ansi)]
        public static extern short QBF_ControlProgram(UInt32 path, short sCpuNo, byte[] pcProgramName, short sType, Int32 lInterval);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_MotionSFCS@16", CharSet = CharSet.Ansi)]
        public static extern short QBF_MotionSFCS(UInt32 path, short sCpuNo, short sProgramNo, Int32 ulTimeout);

        /// <summary>
        /// psAxisno is a ref to Int16, whereas CHGA, CHGV and CHGT take one short axis number by
        /// value; to pass several values, use ref to the first element of an Int16 array.
        /// </summary>
        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_MotionSVST@20", CharSet = CharSet.Ansi)]
        public static extern short QBF_MotionSVST(UInt32 path, short sCpuNo, ref Int16 psAxisno, short sProgramNo, uint ulTimeout);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_MotionCHGA@20", CharSet = CharSet.Ansi)]
        public static extern short QBF_MotionCHGA(UInt32 path, short sCpuNo, short sAxisNo, Int32 lData, uint ulTimeout);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_MotionCHGV@20", CharSet = CharSet.Ansi)]
        public static extern short QBF_MotionCHGV(UInt32 path, short sCpuNo, short sAxisNo, Int32 lData, uint ulTimeout);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_MotionCHGT@20", CharSet = CharSet.Ansi)]
        public static extern short QBF_MotionCHGT(UInt32 path, short sCpuNo, short sAxisNo, Int32 lData, uint ulTimeout);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_MotionDDWR@32", CharSet = CharSet.Ansi)]
        public static extern short QBF_MotionDDWR(UInt32 path, short sCpuNo, short sDevType, UInt32 ulDevNo, UInt32 ulSize, ref UInt16 pusDataBuf, UInt32 ulBufSize, uint ulTimeout);

        [DllImport("dshplcV1.dll", EntryPoint = "_QBF_MotionDDRD@32", CharSet = CharSet.Ansi)]
        public static extern short QBF_MotionDDRD(UInt32 path, short sCpuNo, short sDevType, UInt32 ulDevNo, UInt32 ulSize, ref UInt16 pusDataBuf, UInt32 ulBufSize, uint ulTimeout);

    }
}
