/*
 * Static helpers for building, copying and freeing DSHMSG messages, plus a shared table of item
 * format codes indexed by the X_FMT_ constants. setup_DSHMSG allocates a message buffer through
 * DSH_Malloc and resets item writing with HSMS.D_InitItemPut. free_DSHMSG releases that buffer,
 * and copy_DSHMSG makes an independent deep copy with its own buffer. dsh_fmt_tab is process-wide
 * mutable state: set_data_format and set_dataid_format change what the matching getters return
 * from then on. get_dataid hands out per-stream counters, and Encode_ack and Decode_ack write and
 * read a single one-element B item.
 */
using System;
using System.Runtime.InteropServices;

using System.Runtime.InteropServices.ComTypes;

namespace CYVADOR
{
    public class HSMS_LIB
    {
        /// <summary>
        /// Indices into dsh_fmt_tab. X_FMT_END equals the last named index, X_FMT_REPGSZ (19).
        /// </summary>
        public const int X_FMT_ALID = 0;
        public const int X_FMT_VID = 1;
        public const int X_FMT_ECID = 2;
        public const int X_FMT_DVID = 3;
        public const int X_FMT_SVID = 4;
        public const int X_FMT_LIMITID = 5;
        public const int X_FMT_TRID = 6;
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
        public const int X_FMT_END = X_FMT_REPGSZ;

        /// <summary>
        /// Format code for each X_FMT_ index, read by the get_*_format methods and replaceable at
        /// runtime. The array holds 23 entries, more than the 20 named indices.
        /// </summary>
        public static int[] dsh_fmt_tab = new int[] {44, 44,
                    44, 44, 44, 8,
                    16, 42, 44, 44,
                    44, 16, 16, 44,
                    41, 44, 44,
                    41, 16, 44, 16, 16, 16};
        public static string get_fmt_name(int icode)
        {
            return HSMS.get_ic_name(icode);
        }
        /////////////////////////
        // method : get_data_fmt_size()
        /////////////////////////
        public static int get_data_fmt_size(int fmt)
        {
            // Returns the byte size of one element of an item format: 0 for a list, 1 for B,
            // BOOLEAN, A, I1 and U1, up to 8 for the eight-byte types, and -1 for any code not
            // listed. Callers multiply it by an element count; for example, ICODE_U4 with 5
            // elements gives 20 bytes.
            int icount = 0;
            switch (fmt)
            {
                case HSMS.ICODE_L:
                    icount = 0;
                    break;
                case HSMS.ICODE_B:
                case HSMS.ICODE_BOOLEAN:
                    icount = 1;
                    break;
                case HSMS.ICODE_A:
                    icount = 1;
                    break;
                case HSMS.ICODE_I1:
                    icount = 1;
                    break;
                case HSMS.ICODE_I2:
                    icount = 2;
                    break;
                case HSMS.ICODE_I4:
                    icount = 4;
                    break;
                case HSMS.ICODE_I8:
                    icount = 8;
                    break;
                case HSMS.ICODE_U1:
                    icount = 1;
                    break;
                case HSMS.ICODE_U2:
                    icount = 2;
                    break;
                case HSMS.ICODE_U4:
                    icount = 4;
                    break;
                case HSMS.ICODE_U8:
                    icount = 8;
                    break;
                case HSMS.ICODE_F4:
                    icount = 4;
                    break;
                case HSMS.ICODE_F8:
                    icount = 8;
                    break;
                default:
                    icount = -1;
                    break;
            }
            return icount;

        }

        /////////////////////////
        // method : set_data_format()
        /////////////////////////
        public static int set_data_format(int index, int format)
        {
            // Accepts only indices 0 through 21 and returns -1 otherwise without writing. A
            // successful store returns 0 and changes the result of every later call to the
            // matching getter.
            if( index < X_FMT_ALID || index >= 22) return -1;
            dsh_fmt_tab[index] = format;
            return 0;
        }
        public static int get_data_format(int index)
        {
            // Uses the same 0 to 21 range as set_data_format; -1 flags an out-of-range index.
            if (index < X_FMT_ALID || index >= 22) return -1;
            return dsh_fmt_tab[index];
        }
        public static int get_VID_format()
        {
            return  dsh_fmt_tab[X_FMT_VID];
        }
        public static int get_ECID_format()
        {
            return dsh_fmt_tab[X_FMT_ECID];
        }
        public static int get_SVID_format()
        {
            return dsh_fmt_tab[X_FMT_SVID];
        }
        public static int get_DVID_format()
        {
            return dsh_fmt_tab[X_FMT_DVID];
        }
        public static int get_TRID_format()
        {
            return dsh_fmt_tab[X_FMT_TRID];
        }
        public static int get_TOTSMP_format()
        {
            return dsh_fmt_tab[ X_FMT_SMPLN];
        }
        public static int get_REPGSZ_format()
        {
            return dsh_fmt_tab[ X_FMT_REPGSZ];
        }
        public static int get_RPID_format()
        {
            return dsh_fmt_tab[X_FMT_RPID];
        }
        public static int get_CEID_format()
        {
            return dsh_fmt_tab[X_FMT_CEID];
        }
        public static int get_ALID_format()
        {
            return dsh_fmt_tab[X_FMT_ALID];
        }
        public static int get_dataid_format()
        {
            return dsh_fmt_tab[X_FMT_DATAID];
        }
        public static int get_errcode_format()
        {
            return dsh_fmt_tab[X_FMT_ERRCODE];
        }
        public static int get_ccode_format()
        {
            return dsh_fmt_tab[X_FMT_CCODE];
        }

        public static void set_dataid_format(int fmt)
        {
            dsh_fmt_tab[X_FMT_DATAID] = fmt;
        }

        /// <summary>
        /// One counter per stream number, 128 in all, each starting at 0.
        /// </summary>
        static uint[] dataid_tab = new uint[128];
        public static uint get_dataid(int stream)
        {
            // Masking with 127 keeps only the low seven bits, so streams 130 and 2 share counter 2
            // and the index always stays inside the array.
            int strid = stream & 127;
            // Post-increment: the first call for a stream returns 0, the next returns 1, and so
            // on.
            return (dataid_tab[strid]++);
        }

        /////////////////////////
        // method : setup_DSHMSG()
        /////////////////////////
        public static void setup_DSHMSG(ref DSHMSG smsg, int s, int f, int w, int buff_size)
        {
            smsg.stream = s;
            smsg.function = f;
            smsg.wbit = w;
            smsg.length = buff_size;
            // A zero size leaves the message with a null buffer, which free_DSHMSG then skips.
            if (buff_size == 0)
                smsg.buffer = (IntPtr)0;
            else
            { 
               // The message owns this buffer until free_DSHMSG releases it. The log line prints
               // the address and the S/F pair, with the stream masked to seven bits.
               smsg.buffer = DSH_Malloc.AllocMem(buff_size, 9020);
                EngAPI.OutLog("****** setup_DSHMSG ptr = 0x " + smsg.buffer.ToString("X") + " S"+(smsg.stream & 127).ToString() + "F"+((int)smsg.function).ToString());
            }
            // Called after the buffer is assigned, so item writing starts at the beginning of that
            // buffer.
            HSMS.D_InitItemPut(ref smsg);
        }

        public static void setup_DSHMSG_dataid(ref DSHMSG smsg, int s, int f, int w, int buff_size, ref uint dataid)
        {
            // The DATAID is drawn from the stream's counter before the message is built.
            // setup_DSHMSG does not write it into the message body itself.
            dataid = get_dataid(s);
            HSMS_LIB.setup_DSHMSG(ref smsg, s,f,w,buff_size);
        }
        public static void free_DSHMSG(ref DSHMSG smsg)
        {
            // Zeroing the pointer after freeing turns a second call into a no-op.
            if (smsg.buffer != (IntPtr)0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                smsg.buffer = (IntPtr)0;
            }
        }
        /////////////////////////
        // Method : copy_DSHMSG()
        /////////////////////////
        public static int copy_DSHMSG(ref DSHMSG dst, DSHMSG src)
        {
            DSHMSG? dd = src;
            if (!dd.HasValue) return -1;

            // Copies every struct field first, including the source buffer pointer. That pointer
            // is then replaced, so dst never shares memory with src.
            dst = src;

            // src.length bytes are copied through a managed array into a newly allocated block,
            // and a zero length gives dst a null buffer. The copy must be freed separately from
            // src.
            if (src.length > 0)
            {
                dst.buffer = DSH_Malloc.AllocMem(src.length, 9021);
                byte[] org = new byte[src.length];

                Marshal.Copy(src.buffer, org, 0, (int)src.length);

                Marshal.Copy(org, 0, dst.buffer, (int)src.length);
            }
            else
            {
                dst.buffer = (IntPtr)0;
            }
            return 0;

        }

        /////////////////////////////////////////////////
        // Method : copy_DSHMSG_to_ptr()
        /////////////////////////////////////////////////
        public static void copy_DSHMSG_to_ptr(IntPtr dst, DSHMSG smsg)
        {
            // The message is deep-copied first, so the structure written to dst owns its own
            // buffer instead of pointing at smsg's.
            DSHMSG tmp = new DSHMSG();
            copy_DSHMSG(ref tmp, smsg);
            // fDeleteOld is false, so nothing already stored at dst is released. dst must have
            // room for a whole DSHMSG.
            Marshal.StructureToPtr(tmp, dst, false); 
        }
        //////////////////////////
        // method : Encode_ack()
        //////////////////////////
        public static int Encode_ack(ref DSHMSG smsg, int s, int f, int ack)
        {
            int d;

            // Setup allocates a 4-byte buffer, which is released on the next line and replaced
            // with another 4-byte block. D_InitItemPut is repeated so writing starts on the
            // replacement pointer.
            HSMS_LIB.setup_DSHMSG(ref smsg, s, f, 0, 4);

            free_DSHMSG(ref smsg);
            smsg.buffer = DSH_Malloc.AllocMem(4, 0x5b9d);
            HSMS.D_InitItemPut(ref smsg);

            // Writes one B element from ack; a negative result is passed back to the caller
            // unchanged.
            d = HSMS.D_PutItem(ref smsg, HSMS.ICODE_B, ref ack, 1);

            return d;
        }

        //////////////////////////
        // method : Decode_ack()
        //////////////////////////
        public static int Decode_ack(ref DSHMSG smsg, ref int ack)
        {
            int d;
            // Resets the read position so the ack comes from the first item, then reads a single B
            // element into ack.
            HSMS.D_InitItemGet(ref smsg);
            d = HSMS.D_GetItem(ref smsg, HSMS.ICODE_B, ref ack, 1);

            return d;
        }

    }
}
