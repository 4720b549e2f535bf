/*
 * Shared helpers for the restore classes. read_backup_file loads a length-prefixed backup file
 * into the caller's message buffer. get_id_count then reads past the file header to the entry list
 * and returns how many entries follow. The restore classes point smsg.buffer at RESTORE_BUFF_SIZE
 * bytes and call HSMS.D_InitItemGet between the two calls.
 */
using System;
using HSMSdotnet;
using System.Runtime.InteropServices;
using System.IO;


namespace CYVADOR
{
    class class_restore_lib
    {
        // size of the message buffer allocated by the restore routines
        private static readonly int RESTORE_BUFF_SIZE = 512 * 128;

        public static int read_backup_file(string fname,ref DSHMSG smsg)
        {
            // FileMode.Open throws if the file does not exist, rather than returning -1.
            FileStream dst = new FileStream(fname, FileMode.Open);
            byte[] fix_data = new byte[4];
            dst.Read(fix_data, 0, 4);
            // The length is stored least significant byte first: bytes 10 00 00 00 give 16, so 16
            // bytes are copied into smsg.buffer and smsg.length is set to 16.
            int fix_length = (int)fix_data[3] << 24 | (int)fix_data[2] << 16 | (int)fix_data[1] << 8 | (int)fix_data[0] & 0xff;
            // A length with the top bit set comes out negative. That, a length over 65536, or one
            // longer than the bytes after the prefix returns -1 before anything is copied.
            if (fix_length < 0 || fix_length > RESTORE_BUFF_SIZE || fix_length > dst.Length - 4)
            {
                dst.Close();
                return -1;
            }
            smsg.length = fix_length;
            byte[] buff = new byte[fix_length];
            dst.Read(buff, 0, fix_length);
            Marshal.Copy(buff, 0, smsg.buffer, fix_length);
            dst.Close();
            return 0;
        }

        public static int get_id_count(ref DSHMSG smsg)
        {
            // Expects a two-element list made of an ASCII item and then the entry list; any
            // mismatch gives -1.
            int rtn = HSMS.D_GetITEM_LX(ref smsg, 2);
            if (rtn < 0) return -1;
            //skip 'backup'
            string dummy_str = "";
            rtn = HSMS.D_GetITEM_A(ref smsg, ref dummy_str);
            if (rtn < 0) return -1;
            // Only a next-item format of 0 is accepted before the list header is read.
            if (smsg.next != 0) return -1;
            // The value returned for the list header is passed back as the number of entries that
            // the restore loop decodes.
            rtn = HSMS.D_GetItem(ref smsg, (int)SECS_ELEMENT.LIST, IntPtr.Zero);
            if (rtn < 0) return -1;
            return rtn;
        }

    }
}
