/*
 * Holds the shared tables and helpers for HSMS message building. dsh_fmt_tab stores the item
 * format for each identifier kind, indexed by the X_FMT_* constants and read through the
 * get_*_format wrappers. The FMT_* names map to the HSMS item codes. get_dataid hands out
 * per-stream counters. The DSHMSG helpers set up, free, deep-copy, encode and decode messages
 * whose buffers come from DSH_Malloc, so each buffer they allocate must later go through
 * free_DSHMSG or FreeMemory.
 */
using System;

namespace CYVADOR
{   //  fmt id名  
	public class	HSMS_LIB
	{
        /// <summary>
        /// This table has 23 entries, indexed by the X_FMT_* constants below. It is static and
        /// shared by every caller, so a format set through set_data_format applies everywhere.
        /// </summary>
        public static int[] dsh_fmt_tab = {
            44,
            44,
            44,
            44,
            44,
            8,
            16,
            42,
            44,
            44,
            44,
            16,
            16,
            44,
            41,
            44,
            44,
            41,
            16,
            44,
            16,
            16,
            16
            };

        public const int X_FMT_ALID = 0;
        public const int X_FMT_VID = 1;
        public const int X_FMT_ECID = 2;
        public const int X_FMT_DVID = 3;
        public const int X_FMT_SVID = 4;
        public const int X_FMT_LIMITID = 5;
        public const int X_FMT_TRID= 6;
        public const int X_FMT_SMPLN = 7;
        public const int X_FMT_RPID = 8;
        public const int X_FMT_CEID = 9;
        public const int X_FMT_DATAID = 10;
        public const int X_FMT_PPID = 11;
        public const int X_FMT_PPBODY = 12;
        public const int X_FMT_LENGTH = 13;
        public const int X_FMT_PTN = 14;
        public const int X_FMT_DATALENGTH = 15;
        public const int X_FMT_OPID = 16;
        public const int X_FMT_ERRCODE = 17;
        public const int X_FMT_CCODE = 18;
        public const int X_FMT_REPGSZ = 19;
        /// <summary>
        /// These are aliases, so DSH_FMT_VID and X_FMT_VID select the same table slot.
        /// </summary>
        public const int DSH_FMT_ALID = X_FMT_ALID, DSH_FMT_VID = X_FMT_VID, DSH_FMT_ECID = X_FMT_ECID, DSH_FMT_DVID = X_FMT_DVID, DSH_FMT_SVID = X_FMT_SVID;
        public const int DSH_FMT_RPID = X_FMT_RPID, DSH_FMT_CEID = X_FMT_CEID, DSH_FMT_DATAID = X_FMT_DATAID, DSH_FMT_U4 = HSMS.ICODE_U4;
        public const int ITEM_TYPE_LIST = HSMS.ICODE_L, ITEM_TYPE_ASCII = HSMS.ICODE_A;
        public const int FMT_L = HSMS.ICODE_L, FMT_A = HSMS.ICODE_A, FMT_J = HSMS.ICODE_J, FMT_B = HSMS.ICODE_B, FMT_BOOL = HSMS.ICODE_BOOLEAN;
        public const int FMT_I1 = HSMS.ICODE_I1, FMT_I2 = HSMS.ICODE_I2, FMT_I4 = HSMS.ICODE_I4, FMT_I8 = HSMS.ICODE_I8, FMT_F4 = HSMS.ICODE_F4, FMT_F8 = HSMS.ICODE_F8;
        public const int FMT_U1 = HSMS.ICODE_U1, FMT_U2 = HSMS.ICODE_U2, FMT_U4 = HSMS.ICODE_U4, FMT_U8 = HSMS.ICODE_U8, FMT_1B = HSMS.ICODE_B, x_Binary = HSMS.ICODE_B;

        public static string get_fmt_name(int icode)
        {
            return HSMS.get_ic_name(icode);
        }

        /// <summary>
        /// Gives the byte size of one element of a format. A list gives 0, and a code not handled
        /// here gives -1. Example: ICODE_I8 gives 8, so three I8 values take 24 bytes.
        /// </summary>
        public static int get_data_fmt_size(int fmt)
        {
            int len = 0;
	        switch(fmt) {
	        case HSMS.ICODE_L:
                len = 0;
		        break;
	        case HSMS.ICODE_B:
	        case HSMS.ICODE_BOOLEAN:
	        case HSMS.ICODE_A:
                len = 1;
		        break;
	        case HSMS.ICODE_I1:
	        case HSMS.ICODE_U1:
                len = 1;
		        break;
	        case HSMS.ICODE_I2:
	        case HSMS.ICODE_U2:
                len = 2;
		        break;
	        case HSMS.ICODE_I4:
	        case HSMS.ICODE_U4:
                len = 4;
		        break;
	        case HSMS.ICODE_I8:
	        case HSMS.ICODE_U8:
                len = 8;
		        break;
	        case HSMS.ICODE_F4:
                len = 4;
		        break;
	        case HSMS.ICODE_F8:
                len =8;
                break;
	        default:
                len = -1;
        		break;
	        }
            return len;
        }

        /**************
        
           データ形式情報を設定する

        **************/
        public static int set_data_format(int index, int format)
        {
            if (index < 0 || index >= 22)
            {
                return (-1);
            }
            dsh_fmt_tab[index] = format;
            return (0);
        }

        /********
           データ形式情報を取得する
        **********/
        public static int get_data_format(int index)
        {
            if ((index < 0) || (index >= 22))
            {
                return (-1);
            }
            return (dsh_fmt_tab[index]);
        }
        /**************
        
           データ形式情報を返す

        **************/
        public static int get_VID_format()
        {
	        return(get_data_format(X_FMT_VID));
        }
        public static int get_ECID_format()
        {
            return (get_data_format(X_FMT_ECID));
        }
        public static int get_SVID_format()
        {
            return (get_data_format(X_FMT_SVID));
        }
        public static int get_DVID_format()
        {
            return (get_data_format(X_FMT_DVID));
        }
        public static int get_TRID_format()
        {
	        return( get_data_format(X_FMT_TRID));
        }
        public static int get_TOTSMP_format()
        {
            return (get_data_format(X_FMT_SMPLN));
        }
        public static int get_REPGSZ_format()
        {
            return (get_data_format(X_FMT_REPGSZ));
        }
        public static int get_RPID_format()
        {
            return (get_data_format(X_FMT_RPID));
        }
        public static int get_CEID_format()
        {
            return (get_data_format(X_FMT_CEID));
        }
        public static int get_ALID_format()
        {
            return (get_data_format(X_FMT_ALID));
        }
        public static int get_dataid_format()
        {
	        return(  get_data_format(X_FMT_DATAID));
        }
        public static int get_errcode_format()
        {
	        return(  get_data_format(X_FMT_ERRCODE));
        }

        public static int get_ccode_format()
        {
	        return(  get_data_format(X_FMT_CCODE));
        }

        /* ============================
                        Formatの設定
           ============================ */
        public static void	set_dataid_format(int fmt)
        {
	        dsh_fmt_tab[X_FMT_DATAID] = fmt;
        }
        /************

            outstrm番目の送信データIDを返す

        **************/
        private static uint[]	dataid_tab = new uint[128];

        /// <summary>
        /// Masking to 7 bits folds the stream into the counter range; for example 0x86 (134) uses
        /// counter 6. The counter's value is returned and then incremented, and it wraps to 0 after
        /// 0xFFFFFFFF. Two threads calling at once for the same stream are not serialized here.
        /// </summary>
        public static UInt32 get_dataid(int stream)
        {
            stream &= 0x7f;
            return (dataid_tab[stream]++);
        }
        /***************
            DSHMSG関連関数
        *****************/
        public static void	setup_DSHMSG(ref DSHMSG smsg, int s, int f,
            int w, int buff_size)
        {
	        smsg.stream = s;
	        smsg.function =f;
	        smsg.wbit = w;
	        smsg.length = buff_size;
            if (buff_size == 0)
            {
                smsg.buffer = IntPtr.Zero;
            }
            else {
                smsg.buffer = DSH_Malloc.AllocMem(buff_size, 9020);
            }
	        HSMS.D_InitItemPut(ref smsg);
        }
        /// <summary>
        /// The data id is taken before setup, so each call uses up one counter value for stream s
        /// even if the message is never sent.
        /// </summary>
        public static void	setup_DSHMSG_dataid(ref DSHMSG smsg, int s, int f,
            int w, int buff_size, ref uint dataid)
        {
	        dataid = get_dataid(s);
	        setup_DSHMSG(ref smsg, s,f,w,buff_size);
        }

        /// <summary>
        /// Does nothing when the buffer is already zero, so calling it twice on the same message is
        /// harmless.
        /// </summary>
        public static void	free_DSHMSG(ref DSHMSG smsg)
        {
	        if(smsg.buffer != IntPtr.Zero) {
		        DSH_Malloc.FreeMemory(smsg.buffer);
		        smsg.buffer = IntPtr.Zero;
		        smsg.length = 0;
	        }
        }
        /// <summary>
        /// Makes a deep copy: every field is copied, then dst gets its own buffer holding
        /// src.length bytes, passed through a managed array. Any buffer dst pointed to before is
        /// overwritten without being freed, so release it first if dst owned one.
        /// </summary>
        public static int	copy_DSHMSG(ref DSHMSG dst, DSHMSG src)
        {
		        dst = src;
		        if(src.length > 0) {
			        dst.buffer = DSH_Malloc.AllocMem(src.length, 9021);
			        byte[] bt = new byte[src.length];
        			System.Runtime.InteropServices.Marshal.Copy(src.buffer, bt, 0, src.length);
			        System.Runtime.InteropServices.Marshal.Copy(bt, 0, dst.buffer, src.length);
        		}
		        else {
			        dst.buffer = IntPtr.Zero;
		        }
	        return(0);
        }
        /// <summary>
        /// The struct written to dst points at a newly allocated buffer. Whoever reads the struct
        /// from dst takes ownership of that buffer. Because fDeleteOld is false, whatever dst held
        /// before is not released.
        /// </summary>
        public static void copy_DSHMSG_to_ptr(IntPtr dst, DSHMSG smsg)
        {
	        DSHMSG tmp = new DSHMSG();
            copy_DSHMSG(ref tmp, smsg);
	        System.Runtime.InteropServices.Marshal.StructureToPtr(tmp, dst, false);
        }
        /// <summary>
        /// Allocates a 4-byte buffer with the wait bit off, then writes ack as one binary item of
        /// length 1.
        /// </summary>
        public static int	Encode_ack(ref DSHMSG smsg, int s, int f, int ack)
        {
	        setup_DSHMSG(ref smsg, s,f,0,4);

	        int	err = HSMS.D_PutItem(ref smsg,HSMS.ICODE_B,ref ack,1);

	        return(err);
        }
        /// <summary>
        /// Resets the read cursor first, so the ack is read from the start of the message whatever
        /// was read before.
        /// </summary>
        public static int Decode_ack(ref DSHMSG smsg, ref int ack)
        {
	        HSMS.D_InitItemGet(ref smsg);
	        int err = HSMS.D_GetItem(ref smsg,HSMS.ICODE_B, ref ack, 1);
	        return(err);
        }
    }
}
