/*
 * Verifies a protection key through a native library: check_protect_key initialises the library,
 * checks the IX_CYVADOR5 slot, and returns 0 on success; otherwise it launches a separate
 * executable and returns -1.
 */
using System.Runtime.InteropServices;

namespace CYVADOR {
  class DshLockStar
  {
    public const int IX_SHDVR     = 0;
    public const int IX_DSHDR2    = 1;
    public const int IX_CYVADOR3   = 2;
    public const int IX_DSHCENG   = 3;
    public const int IX_DSHGEMLIB = 4;
    public const int IX_CYVADOR4   = 5;

    public const int IX_CYVADOR5     = 12;
    public const int IX_CYVADOR5_EXT = 13;

    // **** check
    [DllImport("DshLockDll-64.dll", CharSet = CharSet.Ansi)]
    static public extern int DshLockStarKeyCheck(int index, char[] err_str);

    // **** init
    [DllImport("DshLockDll-64.dll", CharSet = CharSet.Ansi)]
    static public extern int DshInit_LockStar(char[] err_str);

    // **** being checked
    [DllImport("DshLockDll-64.dll", CharSet = CharSet.Ansi)]
    static public extern int DshCheckLockKey(int index, char[] err_str);

    // **** check key ****
    // 0が返ってきたら認証OK
    static string program_name = "cyvador5_keyerr.exe";
    static public int check_protect_key()
    {
      // One 256-char buffer collects error text from both native calls.
      var err_str = new char[256];
      int ret = DshInit_LockStar(err_str);
      // Only this result decides the outcome; the value from the init call is replaced here.
      ret = DshCheckLockKey(IX_CYVADOR5, err_str);
      if(ret == 0) return 0;
      var process = new System.Diagnostics.Process();
      process.StartInfo.FileName = program_name;
      // The launched process is not awaited, so -1 is returned at once.
      process.Start();
      return(-1);
    }
  }
}
