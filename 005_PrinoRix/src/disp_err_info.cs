/*
 * Logs one error entry as a code and a text. The zero-based i is printed one-based, so an i of 0
 * appears as "1.".
 */
namespace PrinoRix
{
    class disp_err_info
    {
        static void OutLog(string str)
        {
            DshLog.log(str + "\n");
            return;
        }
        public static void disp_TERR_INFO(int i, ref CYVADOR.TERR_INFO info)
        {
            i++;
            string errtext = info.errtext;

            OutLog("    " + i.ToString() + ". errcode = " + info.errcode.ToString());
            OutLog("       errtext = " + errtext);
        }
    }

}
