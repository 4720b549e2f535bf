/*
 * Checks a protection key through a native library and, on failure, starts a separate error
 * program. check_protect_key first initializes the library, then checks the key at index
 * IX_CYVADOR4, returning 0 when the key is found and -1 after launching the error program.
 */
using System.Diagnostics;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    internal class PrilavelLockStar
    {
        [DllImport("PrilavelLockDll.dll", EntryPoint = "_PrilavelLockStarKeyCheck@8", CharSet = CharSet.Ansi)]
        public static extern int PrilavelLockStarKeyCheck(int index, char[] err_str);

        [DllImport("PrilavelLockDll.dll", EntryPoint = "_PrilavelInit_LockStar@4", CharSet = CharSet.Ansi)]
        public static extern int PrilavelInit_LockStar(char[] err_str);

        [DllImport("PrilavelLockDll.dll", EntryPoint = "_PrilavelCheckLockKey@8", CharSet = CharSet.Ansi)]
        public static extern int PrilavelCheckLockKey(int index, char[] err_str);

        /// <summary>
        /// Launched by file name alone, with no directory, when the key check fails.
        /// </summary>
        private static string program_name = "cyvador5_keyerr.exe";
        /// <summary>
        /// Index values for the native key check; only IX_CYVADOR4 is used in this class.
        /// </summary>
        public const int IX_SHDVR = 0;
        public const int IX_DSHDR2 = 1;
        public const int IX_CYVADOR3 = 2;
        public const int IX_DSHCENG = 3;
        public const int IX_DSHGEMLIB = 4;
        public const int IX_CYVADOR4 = 5;

        public static int check_protect_key()
        {
            // Buffer of 256 chars that the native calls receive for error text; nothing here reads
            // it afterwards.
            char[] err_str = new char[256];
            int ret = (PrilavelInit_LockStar(err_str));
            // The init result is overwritten here, so only this key check for IX_CYVADOR4 decides
            // the outcome; zero means the key is present.
            ret = PrilavelCheckLockKey(IX_CYVADOR4, err_str);
            if (ret == 0)
            {
                return 0;
            }
            else
            {
                // The process is started but not waited on, so the caller gets -1 at once while
                // the error program runs separately.
                Process p = new Process();
                p.StartInfo.FileName = program_name;
                p.Start();
                return -1;
            }
        }
    }
}
