namespace CYVADOR

{
    /// <summary>
    /// Message attribute codes and slot states for the engine. Values are compared as plain ints,
    /// so each must stay distinct within its group.
    /// </summary>
    public class COMM_CONST
    {
	//! enum   TMSG_COMM_ATTR
	//PGM-->TMSG_COMM_ATTR
	public const int ATR_SND_REQ	=	1;		//Send Request
	public const int ATR_SND_RSP	=	2;		//Send Response
	public const int ATR_SELF_REQ	=	3;		//Send Request to self
	public const int ATR_SELF_RSP	=	4;		//Send Response to self
	public const int ATR_PASS_REQ	=	5;		//Pass Request
	public const int ATR_PASS_RSP	=	6;		//Pass Response
	public const int ATR_SND_S5F1	=	7;		//Send S5F1(Alarm)
	public const int ATR_SND_S6F11  =   8;		//Send S6F11(Collection Event Report)
	public const int ATR_SND_GEN	=	9;		//Send Generic(sdDebug, sdInform)
	public const int ATR_SND_S7F5	=	10;		//Send S7F5(Recipe Message)
	/// <summary>
	/// No attribute uses 11. Keep existing numbers unchanged, since stored attr fields are compared
	/// against them.
	/// </summary>
	public const int ATR_SND_S10F1	=	12;		//Send S10F1(Terminal)
	public const int ATR_SND_SXFY	=	13;		//Send SxFy
	public const int ATR_SND_OBJ	=	14;		//Send Any by ACT_OBJ
	public const int ATR_SND_S15F13	=	15;		//Send S15F13(Generic Message)
	public const int ATR_SND_GENERIC =	16;		//Send Generic(Conf. Msg. + Recipe Msg.)
    public const int ATR_SELF_S6F11  = 17;		//Send S6F11(Collection Event Report) temp
	public const int ATR_SND_SXFX    = 18;		//Send SxFx 
	//PGM-->TMSG_BUF == -1, -2, -3
	public const int DA_STS_RDY  =   0;  //-->Ready State
	public const int DA_STS_BUSY =   1;  //-->Busy  state
	/// <summary>
	/// send_rsp sets this once a reply is attached to a slot.
	/// </summary>
	public const int DA_STS_SENT =   2;  //-->Sent  State
	public const int DA_STS_RCVD =   3;  //-->Recived State
	public const int DA_STS_ERR  =  10;  //-->Error  State

	public const int ENABLE_COMMAND        =  0x5555;
    }

}
