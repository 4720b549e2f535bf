/*
 * Wraps the native item calls for common cases: reading an item into an unmanaged buffer and
 * ending text items with a zero byte, reading or writing list counts and ASCII strings, taking the
 * next item by the code stored in the message, and decoding an item's length bytes from the
 * message's work pointer. D_GetItemNext and D_GetItemExt both route through D_GetItemExtA, so its
 * terminator handling applies to them too.
 */
using System;
using System.Runtime.InteropServices;
using CyvaDorine;

namespace CYVADOR
{
    public partial class HSMS
    {
        const int BUFF_A_SIZE = (4096);             /* ダマックメッセージのA型アイテムの最大値 */

        /// Ａｓｃｉｉの文字列を返却する
        /// 引数：dshengipc.DSHMSG smsg
        /// 引数：ptr buff
        /// 引数：int	bfsize
        /// 返却：int
        public static int D_GetItemExtA(ref DSHMSG smsg, int icode, IntPtr buff, int bfsize)
        {
            int size;
            byte[] tmpbuff;

            // The driver fills the caller's buffer and returns the item length. For A and J items
            // the steps below then add a zero byte after the text, so the buffer can be read as a
            // C string.
            size = D_GetItem(ref smsg, icode, buff, bfsize);

            if (icode == ICODE_A || icode == ICODE_J)
            {
                // A terminator is written only when there is room: e.g. size 5 with bfsize 16
                // keeps bytes 0-4 and writes 0 at byte 5. When size reaches bfsize no terminator
                // is written, and a negative size leaves the buffer untouched.
                if (size > 0 && size < bfsize)
                {
                    tmpbuff = new byte[size + 1];

                    System.Runtime.InteropServices.Marshal.Copy(buff, tmpbuff, 0, size);
                    tmpbuff[size] = 0;
                    System.Runtime.InteropServices.Marshal.Copy(tmpbuff, 0, buff, size + 1);
                }
                else if (size == 0)
                {
                    // An empty item still gets a zero at byte 0, so a later read sees an empty
                    // string rather than stale bytes.
                    tmpbuff = new byte[1];
                    tmpbuff[0] = 0;
                    System.Runtime.InteropServices.Marshal.Copy(tmpbuff, 0, buff, 1);
                }
            }
            // The driver's result is returned unchanged, negative error codes included.
            return size;
        }

        /// Ａｓｃｉｉの文字列を返却する
        /// 引数：dshengipc.DSHMSG smsg
        /// 引数：ptr buff
        /// 引数：int bfsize
        /// 返却：int
        public static int D_GetItemExt(ref DSHMSG smsg, int icode, IntPtr buff, int bfsize)
        {
			return D_GetItemExtA(ref smsg, icode, buff, bfsize);
        }

        /// バイナリリストの個数を返却する
        /// 引数：dshengipc.DSHMSG smsg
        /// 返却：int
        public static int D_GetITEM_L(ref DSHMSG smsg)
        {
            // No buffer is passed, with size 1, so the driver's return value is itself the result.
            return D_GetItem(ref smsg, ICODE_L, IntPtr.Zero, 1);
        }

        /// バイナリリストの個数を返却する
        /// 引数：dshengipc.DSHMSG smsg
        /// 返却：int
        public static int D_GetITEM_LX(ref DSHMSG smsg, int n)
        {
            int c;

            c = D_GetItem(ref smsg, ICODE_L, IntPtr.Zero, 1);

            // Any other result, a negative driver error included, collapses to -1, so the caller
            // cannot tell which EI code occurred.
            if (c != n)
            {
                return -1;
            }
            return 0;
        }

        /// バイナリリストを出力する
        /// 引数：dshengipc.DSHMSG smsg
        /// 引数：int
        /// 返却：int
        public static int D_PutITEM_L(ref DSHMSG smsg, int n)
        {
            return D_PutItem(ref smsg, ICODE_L, IntPtr.Zero, n);
        }

        /// ＡＳＣＩＩ文字列を返却する
        /// 引数：dshengipc.DSHMSG smsg
        /// 参照：String str
        /// 返却：int
        public static int D_GetITEM_A(ref DSHMSG smsg, ref String str)
        {
            int size = 0;

            IntPtr buff = DSH_Malloc.AllocMem(BUFF_A_SIZE, 9090);

            size = D_GetItem(ref smsg, ICODE_A, buff, BUFF_A_SIZE);

            // A driver error becomes -1 and leaves str unchanged. Every branch falls through to
            // the FreeMemory call below, so the buffer is released on all paths.
            if (size == 0)
            {
				str = "";
            }
            else if (size > 0)
            {
				// The driver may fill all 4096 bytes without adding a terminator. If that happens,
				// only BUFF_A_SIZE bytes are read here, and the next step trims the string to
				// size bytes.
				str = (size < BUFF_A_SIZE) ? Marshal.PtrToStringAnsi(buff) : Marshal.PtrToStringAnsi(buff, BUFF_A_SIZE);

				int olen = class_str.get_str_byte_length(str);

				if (olen > size) str = class_str.adjust_str_byte_length(str, size);
            }
            else
            {
                /* エラー */
                size = -1;
            }

            DSH_Malloc.FreeMemory(buff);
            return size;
        }

        /// ＡＳＣＩＩ文字列を出力する
        /// 引数：dshengipc.DSHMSG smsg
        /// 引数：String data
		/// 返却：int
        public static int D_PutITEM_A(ref DSHMSG smsg, String data)
        {
			byte[] smg_buf = new byte[smsg.length];
			Marshal.Copy(smsg.buffer, smg_buf, 0, smsg.length);

			int size = class_str.get_str_byte_length(data);
            int ret = D_PutItem(ref smsg, ICODE_A, data, size);

			byte[] smg_buf2 = new byte[smsg.length];
			Marshal.Copy(smsg.buffer, smg_buf2, 0, smsg.length);
			
			return ret;
        }

        /// ＩＴＥＭ２取出：ネクスト
        /// 引数：dshengipc.DSHMSG smsg
        /// 引数：ptr buff
        /// 引数：int bfsize
        /// 返却：int
        public static int D_GetItemNext(ref DSHMSG smsg, IntPtr buff, int bfsize)
        {
            // smsg.next holds the code of the item to be read next, so the caller does not need to
            // know the item type in advance.
            int icode = smsg.next;

            if (icode == ICODE_END) return -1;

            return D_GetItemExtA(ref smsg, icode, buff, bfsize);
        }

        /// ＩＴＥＭ２取出：ネクスト
        /// 引数：dshengipc.DSHMSG smsg
        /// 参照：int fmt			アイテム情報（リストとか）
        /// 参照：int size	アイテムの長さ（文字列とか）
        /// 返却：int
        public static int get_fmt_data_size(ref DSHMSG smsg, ref int fmt, ref int size)
        {
			fmt = smsg.next;

            byte[]	tmpbuff = new byte[4];
            IntPtr	ptr = new IntPtr(smsg.work1);

            /* 下位２ビット抽出 */
            Marshal.Copy(ptr , tmpbuff , 0 , 1);

            // The low two bits of the first byte give how many length bytes follow, and those
            // bytes are read big-endian: e.g. the bytes 0x02 0x01 0x2C mean two length bytes,
            // giving 1*256+44 = 300.
            switch(tmpbuff[0] & 0x3){
            /* なし */
            case 0 :
                size = 0;
                break;
            /* １バイト */
            case 1 :
                Marshal.Copy(ptr , tmpbuff , 0 , 2);
                size = tmpbuff[1];
                break;
            /* ２バイト */
            case 2 :
                Marshal.Copy(ptr , tmpbuff , 0 , 3);
                size = tmpbuff[1] * 256 + tmpbuff[2];
                break;
            /* ３バイト */
            case 3 :
                Marshal.Copy(ptr , tmpbuff , 0 , 4);
                size = tmpbuff[1]* 256 * 256 + tmpbuff[2] * 256 + tmpbuff[3];
                break;
            }
			// size is also written back through the ref parameter, so callers can use either.
			return size;
        }
    }
}
