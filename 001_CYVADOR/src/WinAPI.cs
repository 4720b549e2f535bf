/*
 * Declares native entry points for window messaging, mutexes, events, waits and raw memory copy, a
 * helper that sends a managed string as a message's wParam, and the sequential DSHMSG record that
 * dsh_to_ptr receives by reference.
 */
using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
  public class WinAPI
  {
    [DllImport("dshdr2-64.dll", CharSet = CharSet.Ansi)]
    public static extern IntPtr dsh_to_ptr(ref DSHMSG smsg);

    [DllImport("USER32.dll")]
    public static extern IntPtr SendMessage(IntPtr hWnd, int msg, Int32 wp, Int32 lp);
    [DllImport("USER32.dll")]
    public static extern IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wp, Int32 lp);
    [DllImport("USER32.dll")]
    public static extern IntPtr SendMessage(IntPtr hWnd, int msg, Int32 wp, IntPtr lp);
    [DllImport("USER32.dll")]
    public static extern IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wp, IntPtr lp);

    /// <summary>
    /// The byte[] overload hands the array's bytes over as they are, so the name must end with its
    /// own zero byte.
    /// </summary>
    [DllImport("kernel32.dll")]
    public static extern IntPtr CreateMutex(IntPtr attr, bool own, byte[] name);
    [DllImport("kernel32.dll")]
    public static extern IntPtr CreateMutex(IntPtr attr, bool own, string name);

    [DllImport("kernel32.dll")]
    public static extern IntPtr CreateEvent(int security, bool man_reset,
                                            bool init_state, IntPtr  evt_name);
    [DllImport("kernel32.dll")]
    public static extern bool SetEvent(IntPtr hevent);
    [DllImport("kernel32.dll")]
    public static extern bool ResetEvent(IntPtr hevent);

    /// <summary>
    /// The timeout is in milliseconds; compare the result with WAIT_TIMEOUT to tell expiry apart
    /// from a signaled object.
    /// </summary>
    [DllImport("kernel32.dll")]
    public static extern UInt32 WaitForSingleObject(IntPtr h, UInt32 t);
    [DllImport("kernel32.dll")]
    public static extern void ReleaseMutex(IntPtr h);

    [DllImport("kernel32.dll")]
    public static extern bool CloseHandle(IntPtr h);
    [DllImport("kernel32.dll")]
    public static extern int GetLastError();

    public static int WM_log = 3000+1;

    public const UInt32 WAIT_TIMEOUT = 0x00000102;

    [DllImport("Kernel32.Dll", EntryPoint = "RtlMoveMemory")]
    public static extern void CopyMemory(IntPtr outDest, IntPtr inSrc, UInt32 inNumOfBytes);

    public static void SendMessage(IntPtr handle, int msg, string str)
    {
        IntPtr lp = Marshal.StringToCoTaskMemAnsi(str);
        // SendMessage returns only after the target window has handled the message, so the buffer
        // is freed after use; a receiver must copy the text to keep it.
        SendMessage(handle, msg, lp, 0);
        Marshal.FreeCoTaskMem(lp);
    }
  }
  /// <summary>
  /// In a 64-bit process the layout takes 64 bytes: four ints fill 0–15, buffer 16, error and next
  /// 24–31, txtp 32, txtc 40 plus 4 padding bytes, work1 48 and work2 56.
  /// </summary>
  [StructLayout(LayoutKind.Sequential, CharSet=CharSet.Ansi)]
  public struct DSHMSG
  {
    public int     stream  ;
    public int     function;
    public int     wbit    ;
    public int     length  ;
    public IntPtr  buffer  ;
    public int     error   ;
    public int     next    ;
    public IntPtr  txtp    ;
    public int     txtc    ;
    public IntPtr  work1   ;
    public IntPtr  work2   ;
  }

   // リストなどで使用する, コード番号と名称(表示名)のペア
  public struct T_ICODE_NAME
  {
    public int    icode   ;
    public string iname   ;
  }

}
