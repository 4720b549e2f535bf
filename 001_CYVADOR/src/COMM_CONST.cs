/*
 * Shared integer constants: ATR_ codes from 1 to 18, a DA_STS_ status set and the ENABLE_COMMAND
 * value. All are public const, so callers compile them in as literals.
 */
using HANDLE = System.IntPtr;
using System;
using System.Net.Sockets;

namespace CYVADOR
{ 
	public class COMM_CONST
	{
	public const int ATR_SND_REQ = 1;
	public const int ATR_SND_RSP = 2;
	public const int ATR_SELF_REQ = 3;
	public const int ATR_SELF_RSP = 4;
	public const int ATR_PASS_REQ = 5;
	public const int ATR_PASS_RSP = 6;
	public const int ATR_SND_S5F1 = 7;
	public const int ATR_SND_S6F11 = 8;
	public const int ATR_SND_GEN = 9;
	public const int ATR_SND_S7F5 = 10;
	/// <summary>
	/// No ATR_ constant has the value 11; the sequence jumps from 10 to 12.
	/// </summary>
	public const int ATR_SND_S10F1 = 12;
	public const int ATR_SND_SXFY = 13;
	public const int ATR_SND_OBJ = 14;
	public const int ATR_SND_S15F13 = 15;
	public const int ATR_SND_GENERIC = 16;
	public const int ATR_SELF_S6F11 = 17;
	public const int ATR_SND_SXFX = 18;
	
	//	define da status
	public const int DA_STS_RDY = 0;
	public const int DA_STS_BUSY = 1;
	public const int DA_STS_SENT = 2;
	public const int DA_STS_RCVD = 3;
	public const int DA_STS_ERR = 10;
	
	public const int ENABLE_COMMAND = 0x5555;
	}

} // end of namespace
