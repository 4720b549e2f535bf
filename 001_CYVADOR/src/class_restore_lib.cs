/*
 * Shared restore helpers: read_backup_file loads a length-prefixed backup file into a DSHMSG
 * buffer, and get_id_count reads its header to give the entry count that the restore loops iterate
 * over.
 */
using System.Runtime.InteropServices;
using System;
using System.IO;
namespace CYVADOR
{
    class class_restore_lib
    {
        /* size of the message buffer allocated by each restore class */
        private const int BUFF_SIZE = 0x10000;

        public static int read_backup_file(string fname, ref DSHMSG smsg 
                    )
        {
            FileStream f_stream=new FileStream(fname,FileMode.Open);

            byte[] bytes=new byte[4];

            int n = f_stream.Read(bytes, 0, 4);

            if(n != 4)
            {
                f_stream.Close();
                return -1;
            }

            // The 4-byte prefix is little-endian; for example bytes {0x10, 0x27, 0, 0} give 10000.
            // A top byte of 0x80 or more overflows int to a negative size, which the check below
            // rejects.
            int size=bytes[3]*256*256*256 + 
                        bytes[2]*256*256 +
                        bytes[1]*256 +
                        bytes[0];

            if(size < 0 || size > BUFF_SIZE ||
               size > f_stream.Length - 4)
            {
                f_stream.Close();
                return -1;
            }

            smsg.length = size;

            byte[] t_buff=new byte[size];

            n = f_stream.Read(t_buff, 0, size);

            if(n != size)
            {
                f_stream.Close();
                return -1;
            }

            Marshal.Copy(t_buff, 0, smsg.buffer, size);

            f_stream.Close();

            return 0;
        }

        /// <summary>
        /// Expects L,2 {version string, L,n} and returns n. Returns -1 if the header does not have
        /// that shape or if smsg.next is nonzero after the version.
        /// </summary>
        public static int get_id_count(ref DSHMSG smsg)
        {
            int r = HSMS.D_GetITEM_LX(ref smsg, 2);

            if(r < 0)
                return -1;

            string ver = "";

            r = HSMS.D_GetITEM_A(ref smsg, ref ver);

            if(r < 0)
                return -1;

            if(smsg.next != 0) // is not last element
            {
                return -1;
            }

            r = HSMS.D_GetItem(ref smsg, HSMS.ICODE_L, IntPtr.Zero, 1);

            if(r < 0)
                return -1;

            return r;
        }


    }
}
