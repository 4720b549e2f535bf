/*
 * Writes a readable trace of an HSMS (SECS-II) message to the engine log, one line per item.
 * disp_msg_detail resets the message's item cursor and then keeps reading the next item's type
 * code. It hands each code to the matching disp_ reader, which fetches the item through HSMS and
 * formats it as text such as <U1[2] = 1,2>. Nested lists are tracked in the static level and L_n
 * fields: each item counts down its enclosing list, and ck_level appends the closing > marks when
 * a list finishes. The walk stops at the end-of-message code or at any unknown code.
 */
using System;
using System.Runtime.InteropServices;
using CYVADOR;

namespace CYVADOR
{
    public class disp_DSHMSG
    {
        /// <summary>
        /// Byte capacity for B, A and J items; A and J allocate one byte more for the terminating
        /// zero.
        /// </summary>
        private const int ITEM_BUFF_SIZE = 262144;
        private const string S_MSG = "send";
        private const string R_MSG = "recv";

        /// <summary>
        /// Item type codes as reported by rmsg.next.
        /// </summary>
        private const int ITEM_L = 0;
        private const int ITEM_B = 8;
        private const int ITEM_BOOL = 9;
        private const int ITEM_A = 16;
        private const int ITEM_J = 17;
        private const int ITEM_I8 = 24;
        private const int ITEM_I1 = 25;
        private const int ITEM_I2 = 26;
        private const int ITEM_I4 = 28;
        private const int ITEM_F8 = 32;
        private const int ITEM_F4 = 36;
        private const int ITEM_U8 = 40;
        private const int ITEM_U1 = 41;
        private const int ITEM_U2 = 42;
        private const int ITEM_U4 = 44;
        private const int ITEM_ENDMSG = 61;

        /// <summary>
        /// Current list depth; L_n[d] is the number of items still to come in the open list at
        /// depth d. Lists start at depth 1, so no list ever sets L_n[0].
        /// </summary>
        private static int level;
	    private static int[] L_n = new int[64];

	    /// <summary>
	    /// When false, disp_msg_detail returns right after resetting the item cursor and logs
	    /// nothing.
	    /// </summary>
	    private static bool DISP_FLAG = false; 

        private static void PutLog(string str)
        {
        }
        private static void OutLog(string str)
        {
            EngAPI.OutLog(str);
        }
        
        /// <summary>
        /// Appends two spaces per level to msg_str through the ref argument and returns it; callers
        /// use it for that side effect.
        /// </summary>
        private static string make_indent(int n,ref string msg_str)
        {
            while (n > 0)
            {
                msg_str = msg_str + "  ";
                n--;
            }

            return msg_str;
        }

        /// <summary>
        /// Counts one finished item against the current list. When the count reaches 0, the list
        /// closes: depth drops, an indented " &gt;" is appended, and the recursion counts the
        /// closed list as one item of its parent. Example: &lt;L 2&gt; holding a U1 and an &lt;L
        /// 1&gt; that holds an A. The U1 leaves 1, the A empties the inner list, and closing the
        /// inner list empties the outer one, so both " &gt;" marks land on the A line.
        /// </summary>
        private static void ck_level(ref string str)
        {
            string indent= "";
            if (level < 0) return;

            L_n[level] = L_n[level] - 1;
            if (L_n[level] == 0)
            {
                level--;
                indent = make_indent(level, ref indent);
                
                str = str + indent + " >";
                if (level > 0) ck_level(ref str);
            }
        }
    
        public static  void disp_msg_detail(ref DSHMSG rmsg, string s_r_msg)
        {
            Int32 item,ret=0;
	        string msg_str="";

	        // The cursor reset comes before the flag check, so it happens even when nothing is
	        // displayed.
	        HSMS.D_InitItemGet(ref rmsg);

            if (DISP_FLAG == false) return;

            // Header line, for example " S1F3  recv length=10" when s_r_msg is "recv".
            OutLog(" S" + rmsg.stream + "F" + rmsg.function + "  " + s_r_msg + " length=" + rmsg.length);

            ret=0;
            // Each message starts at depth 0; L_n is not cleared, because each list sets its own
            // slot when it opens.
            level = 0;

			while (ret == 0)
			{
			    msg_str="";
                item=rmsg.next;

			    switch(item)
			    {
				    // A non-empty list opens a new depth with its item count and is counted
				    // against its parent only when it closes in ck_level. An empty list is printed
				    // whole and is counted at once.
				    case ITEM_L			: ret=disp_L(ref rmsg,ref msg_str);
							    if(ret>0)
							    {
								    level ++;
								    L_n[level]=ret;
								    ret=0;

							    }
							    else if(ret==0) ck_level(ref msg_str);
							    break;
				    case ITEM_B			: disp_B(ref rmsg,ref msg_str);
							    ck_level(ref msg_str);
							    break;
				    case ITEM_A			: disp_A(ref rmsg,ref msg_str);
							    ck_level(ref msg_str);
							    break;
				    case ITEM_J			: disp_J(ref rmsg,ref msg_str);
							    ck_level(ref msg_str);
							    break;
				    case ITEM_BOOL		: disp_BOOL(ref rmsg,ref msg_str);
							    ck_level(ref msg_str);
							    break;
				    case ITEM_I1			: disp_I1(ref rmsg,ref msg_str);
							    ck_level(ref msg_str);
							    break;
				    case ITEM_I2			: disp_I2(ref rmsg,ref msg_str);
							    ck_level(ref msg_str);
							    break;
			        case ITEM_I4			: disp_I4(ref rmsg,ref msg_str);
							    ck_level(ref msg_str);
							    break;
				    case ITEM_I8			: disp_I8(ref rmsg,ref msg_str);
							    ck_level(ref msg_str);
							    break;
				    case ITEM_U1			: disp_U1(ref rmsg,ref msg_str);
							    ck_level(ref msg_str);
							    break;
				    case ITEM_U2			: disp_U2(ref rmsg,ref msg_str);
							    ck_level(ref msg_str);
							    break;
				    case ITEM_U4			: disp_U4(ref rmsg,ref msg_str);
							    ck_level(ref msg_str);
							    break;
				    case ITEM_U8			: disp_U8(ref rmsg,ref msg_str);
							    ck_level(ref msg_str);
							    break;
				    case ITEM_F4			: disp_F4(ref rmsg,ref msg_str);
							    ck_level(ref msg_str);
							    break;
				    case ITEM_F8			: disp_F8(ref rmsg,ref msg_str);
							    ck_level(ref msg_str);
							    break;
				    // The end code or an unknown code ends the loop; the final line is still
				    // logged, and for the end code it is empty.
				    case ITEM_ENDMSG		: ret=1;
							    break;
				    default			: msg_str=" ItemError "+rmsg.next;
							    ret=1;
							    break;
			    }
                // Every pass logs one line, including any closing marks that ck_level appended to
                // it.
                OutLog(msg_str);
            }
        }
        /// <summary>
        /// Returns the list's element count from D_GetItem, called with no buffer; an empty list
        /// gets its closing " &gt;" here.
        /// </summary>
        private static int  disp_L(ref DSHMSG rmsg,ref string msg_str)
        {
            int ret;
	        ret=HSMS.D_GetItem(ref rmsg,rmsg.next,IntPtr.Zero,0);
            PutLog(make_indent(level, ref msg_str));
            msg_str = msg_str + " <L " + ret;
            if (ret == 0)
            {
                PutLog(make_indent(level, ref msg_str));
                msg_str = msg_str + " >";
            }
            return(ret);
        }

        /// <summary>
        /// Item bytes are printed as comma-separated decimal numbers, for example &lt;B[3] =
        /// 1,2,255&gt;. On error the indent is dropped and only the error text is kept.
        /// </summary>
        private static void disp_B(ref DSHMSG rmsg,ref string msg_str)
        {
	        int j=0,ret;
            byte[] h_buff=new byte[ITEM_BUFF_SIZE];
            ret=HSMS.D_GetItem_B(ref rmsg,rmsg.next,ref h_buff[0],ITEM_BUFF_SIZE);
            PutLog(make_indent(level, ref msg_str));
	        if(ret==0)
                msg_str = msg_str + " <B[0]>";
	        else if(ret>0)
	        {
                string wkstr = " <B["+ret+"] = ";

		        for(j=0;j<ret;j++)
		        {
		        	if(j>0)wkstr = wkstr + ",";
                    wkstr = wkstr +h_buff[j];
		        }
                msg_str = msg_str + wkstr + ">";
	        }
	        else msg_str = "ITEM_B get error";
        }

        /// <summary>
        /// Each BOOL element is printed as its raw byte value, read into a 1024-byte buffer.
        /// </summary>
        private static void disp_BOOL(ref DSHMSG rmsg,ref string msg_str)
        {
	        int j=0,ret;
            byte[] h_buff=new byte[1024];
            ret=HSMS.D_GetItem_BOOL(ref rmsg,rmsg.next,ref h_buff[0],1024);
            PutLog(make_indent(level, ref msg_str));
	        if(ret==0)
                msg_str = msg_str + " <BOOL[0]>";
	        else if(ret>0)
	        {
                string wkstr = " <BOOL["+ret+"] = ";

		        for(j=0;j<ret;j++)
		        {
		        	if(j>0)wkstr = wkstr + ",";
                    wkstr = wkstr + h_buff[j];
		        }
                msg_str = msg_str + wkstr + ">";
	        }
	        else msg_str = "ITEM_BOOL get error";
        }
        /// <summary>
        /// The item is read into unmanaged memory with one spare byte, so a zero can be written
        /// right after its ret bytes to end the ANSI string there. An item with an embedded zero
        /// comes back shorter and is padded with spaces to ret characters: 5 bytes "AB", 0, "CD"
        /// show as "AB   ". The memory is freed before returning.
        /// </summary>
        private static void disp_A(ref DSHMSG rmsg,ref string msg_str)
        {
	        int ret,sz;
            IntPtr h_buff = DSH_Malloc.AllocMem(ITEM_BUFF_SIZE + 1,9080);

	        ret=HSMS.D_GetItem(ref rmsg,rmsg.next,h_buff,ITEM_BUFF_SIZE);
            PutLog(make_indent(level, ref msg_str));
	        if(ret==0)
                msg_str = " <A[0]>";
	        else if(ret>0)
	        {
                Marshal.WriteByte(h_buff, ret, 0x00);
                string wkstr = Marshal.PtrToStringAnsi(h_buff);
                sz = wkstr.Length;
                while (sz < ret) { wkstr += " "; sz++; }
                msg_str = msg_str + " <A[" + ret + "] = \"" + wkstr + "\">";
	        }
	        else msg_str = msg_str +  " ITEM_A get error";
            DSH_Malloc.FreeMemory(h_buff);
        }
        /// <summary>
        /// Reads J items the same way disp_A reads A items.
        /// </summary>
        private static void disp_J(ref DSHMSG rmsg,ref string msg_str)
        {
	        int ret,sz;
            IntPtr h_buff = DSH_Malloc.AllocMem(ITEM_BUFF_SIZE + 1, 9081);

	        ret=HSMS.D_GetItem(ref rmsg,rmsg.next,h_buff,ITEM_BUFF_SIZE);
            PutLog(make_indent(level, ref msg_str));
	        if(ret==0)
                msg_str = " <J[0]>";
	        else if(ret>0)
	        {
                Marshal.WriteByte(h_buff, ret, 0x00);
                string wkstr = Marshal.PtrToStringAnsi(h_buff);
                sz = wkstr.Length;
                while (sz < ret) { wkstr += " "; sz++; }
                msg_str = msg_str + " <J[" + ret + "] = \"" + wkstr + "\">";
            }
	        else msg_str = msg_str +  " ITEM_A get error";
            DSH_Malloc.FreeMemory(h_buff);
        }

        private static void disp_I1(ref DSHMSG rmsg,ref string msg_str)
        {
	        int ret,j;
            byte[] h_buff=new byte[1024];
            ret=HSMS.D_GetItem_I1(ref rmsg,rmsg.next,ref h_buff[0],1024);
            PutLog(make_indent(level, ref msg_str));
	        if(ret==0)
                msg_str = " <I1[0]>";
	        else if(ret>0)
	        {
                string wkstr = " <I1["+ret+"] = ";

		        for(j=0;j<ret;j++)
		        {
		        	if(j>0)wkstr = wkstr + ",";
                    wkstr = wkstr + h_buff[j];
		        }
                msg_str = msg_str + wkstr + ">";
	        }
	        else
	        {
                msg_str = msg_str +  "ITEM_I1 get error";
            }
        }
        /// <summary>
        /// The reader's last argument, 2048, is the byte size of 1024 Int16 elements; ret is used
        /// as the number of elements to print.
        /// </summary>
        private static void disp_I2(ref DSHMSG rmsg,ref string msg_str)
        {
	        int ret,j;
            Int16[] h_buff= new Int16[1024];
            ret=HSMS.D_GetItem_I2(ref rmsg,rmsg.next,ref h_buff[0],2048);
            PutLog(make_indent(level, ref msg_str));
	        if(ret==0)
                msg_str = " <I2[0]>";
	        else if(ret>0)
	        {
                string wkstr = " <I2["+ret+"] = ";

		        for(j=0;j<ret;j++)
		        {
		        	if(j>0)wkstr = wkstr + ",";
                    wkstr =wkstr + h_buff[j];
		        }
                msg_str = msg_str + wkstr + ">";
	        }
	        else
	        {
                msg_str = msg_str + "ITEM_I2 get error";
            }
        }

        /// <summary>
        /// 4096 is the byte size of 1024 Int32 elements.
        /// </summary>
        private static void disp_I4(ref DSHMSG rmsg,ref string msg_str)
        {
	        int ret,j;
            Int32[] h_buff= new Int32[1024];
            ret=HSMS.D_GetItem_I4(ref rmsg,rmsg.next,ref h_buff[0],4096);
            PutLog(make_indent(level, ref msg_str));
	        if(ret==0)
                msg_str = " <I4[0]>";
	        else if(ret>0)
	        {
                string wkstr = " <I4["+ret+"] = ";

		        for(j=0;j<ret;j++)
		        {
		        	if(j>0)wkstr = wkstr + ",";
                    wkstr = wkstr + h_buff[j];
		        }
                msg_str = msg_str + wkstr + ">";
	        }
	        else
	        {
                msg_str = msg_str + "ITEM_I4 get error";
            }
        }

        /// <summary>
        /// 8192 is the byte size of 1024 Int64 elements; a count of 0 prints &lt;I8[0]&gt; after
        /// the indent.
        /// </summary>
        private static void disp_I8(ref DSHMSG rmsg,ref string msg_str)
        {
	        int ret,j;
            Int64[] h_buff= new Int64[1024];
            ret=HSMS.D_GetItem_I8(ref rmsg,rmsg.next,ref h_buff[0],8192);
            PutLog(make_indent(level, ref msg_str));
	        if(ret==0)
                msg_str = msg_str + " <I8[0]>";
	        else if(ret>0)
	        {
                string wkstr = " <I8["+ret+"] = ";

		        for(j=0;j<ret;j++)
		        {
		        	if(j>0)wkstr = wkstr + ",";
                    wkstr = wkstr + h_buff[j];
		        }
                msg_str = msg_str + wkstr + ">";
	        }
	        else
	        {
                msg_str = msg_str + "ITEM_I8 get error";
            }
        }

        /// <summary>
        /// U1 values are printed from a byte array, so they range from 0 to 255.
        /// </summary>
        private static void disp_U1(ref DSHMSG rmsg,ref string msg_str)
        {
	        int ret,j;
            byte[] h_buff=new byte[1024];
            ret=HSMS.D_GetItem_U1(ref rmsg,rmsg.next,ref h_buff[0],1024);
            PutLog(make_indent(level, ref msg_str));
	        if(ret==0)
                msg_str = msg_str + " <U1[0]>";
	        else if(ret>0)
	        {
                string wkstr = " <U1["+ret+"] = ";

	        	for(j=0;j<ret;j++)
	        	{
		        	if(j>0)wkstr = wkstr +  ",";
                    wkstr = wkstr + h_buff[j];
		        }
                msg_str = msg_str + wkstr + ">";
	        }
	        else
	        {
                msg_str = msg_str + "ITEM_I1 get error";
            }
        }
        /// <summary>
        /// 2048 is the byte size of 1024 UInt16 elements.
        /// </summary>
        private static void disp_U2(ref DSHMSG rmsg,ref string msg_str)
        {
	        int ret,j;
            UInt16[] h_buff=new UInt16[1024];
            ret=HSMS.D_GetItem_U2(ref rmsg,rmsg.next,ref h_buff[0],2048);
            PutLog(make_indent(level, ref msg_str));
	        if(ret==0)
                msg_str = msg_str + " <U2[0]>";
	        else if(ret>0)
	        {
                string wkstr = " <U2["+ret+"] = ";

	        	for(j=0;j<ret;j++)
	        	{
		        	if(j>0) wkstr = wkstr + ",";
                    wkstr = wkstr + h_buff[j];
		        }
                msg_str = msg_str + wkstr + ">";
	        }
	        else
	        {
                msg_str = msg_str + "ITEM_U2 get error";
            }
        }

        /// <summary>
        /// 4096 is the byte size of 1024 UInt32 elements.
        /// </summary>
        private static void disp_U4(ref DSHMSG rmsg,ref string msg_str)
        {
	        int ret,j;
            UInt32[] h_buff=new UInt32[1024];
            ret=HSMS.D_GetItem_U4(ref rmsg,rmsg.next,ref h_buff[0],4096);
            PutLog(make_indent(level, ref msg_str));
	        if(ret==0)
                msg_str = msg_str + " <U4[0]>";
	        else if(ret>0)
	        {
                string wkstr = " <U4["+ret+"] = ";

	        	for(j=0;j<ret;j++)
	        	{
		        	if(j>0)wkstr = wkstr + ",";
                    wkstr = wkstr + h_buff[j];
		        }
                msg_str = msg_str + wkstr + ">";
	        }
	        else
	        {
                msg_str = msg_str + "ITEM_U4 get error";
            }
        }
        private static void disp_U8(ref DSHMSG rmsg,ref string msg_str)
        {
	        int ret,j;
            UInt64[] h_buff=new UInt64[1024];
            ret=HSMS.D_GetItem_U8(ref rmsg,rmsg.next,ref h_buff[0],8192);
            PutLog(make_indent(level, ref msg_str));
	        if(ret==0)
                    msg_str = msg_str + " <U8[0]>";
	        else if(ret>0)
	        {
                string wkstr = " <U8["+ret+"] = ";

	        	for(j=0;j<ret;j++)
	        	{
		        	if(j>0)wkstr = wkstr + ",";
                    wkstr = wkstr + h_buff[j];
		        }
                msg_str = msg_str + wkstr + ">";
	        }
	        else
	        {
                msg_str = msg_str + "ITEM_U8 get error";
            }
        }
        private static void disp_F4(ref DSHMSG rmsg,ref string msg_str)
        {
	        int ret,j;
            float[] h_buff=new float[1024];
            ret=HSMS.D_GetItem_F4(ref rmsg,rmsg.next,ref h_buff[0],2048);
            PutLog(make_indent(level, ref msg_str));
	        if(ret==0)
                msg_str = msg_str + " <F4[0]>";
	        else if(ret>0)
	        {
                string wkstr = " <F4["+ret+"] = ";

		        for(j=0;j<ret;j++)
		        {
		        	if(j>0) wkstr = wkstr + ",";
                    wkstr =wkstr + h_buff[j];
		        }
                msg_str = msg_str + wkstr + ">";
	        }
	        else
	        {
                msg_str = msg_str + "ITEM_F4 get error";
            }
        }
        /// <summary>
        /// Values are concatenated using the current culture's number format, so under a
        /// decimal-comma culture 1.5 prints as 1,5, which uses the same character as the value
        /// separator; 8192 is the byte size of 1024 doubles.
        /// </summary>
        private static void disp_F8(ref DSHMSG rmsg,ref string msg_str)
        {
	        int ret,j;
            double[] h_buff=new double[1024];
            ret=HSMS.D_GetItem_F8(ref rmsg,rmsg.next,ref h_buff[0],8192);
            PutLog(make_indent(level, ref msg_str));
	        if(ret==0)
                msg_str = msg_str + " <F8[0]>";
	        else if(ret>0)
	        {
                string wkstr = " <F8["+ret+"] = ";

		        for(j=0;j<ret;j++)
		        {
		        	if(j>0) wkstr = wkstr + ",";
                    wkstr = wkstr + h_buff[j];
		        }
                msg_str = msg_str + wkstr + ">";
	        }
	        else
	        {
                msg_str = msg_str + "ITEM_F8 get error";
            }
        }
    }
}
