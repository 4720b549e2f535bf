/*
 * Holds only a private helper that writes one line to DshLog.
 */
using CYVADOR;

namespace PrinoRix
{
class disp_rtc_info
{

	private static void OutLog(string str)
		{DshLog.log(str + "\n");}
}
}
