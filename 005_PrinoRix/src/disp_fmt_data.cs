/*
 * Holds only a private helper that adds a newline and writes through DshLog.log.
 */
using PrinoRix;

namespace PrinoRix
{
    class disp_fmt_data
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
    }
}
