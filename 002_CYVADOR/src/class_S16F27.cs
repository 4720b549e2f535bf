/*
 * Handles stream 16 functions 27 and 28. F27 names a control job, a U1 command and an optional
 * single command parameter, and F28 replies with an acknowledge boolean and an optional U1 code /
 * ASCII text error. Each optional part is written as L[0] when absent and as L[2] when present.
 * The decoders accept exactly those two lengths and reject any other. A parameter value of any
 * item format is read into a temporary 512-byte native buffer and then converted to a managed
 * value by class_data_lib.PtrToFormatData.
 */
using System;


namespace CYVADOR
{
    public class class_S16F27
    {
        static int BUFF_SIZE = 512;
        /// <summary>
        /// Expects L[3]{ASCII ctljobid, U1 cmd, L[0] or L[2]{ASCII cpname, value}}. info is created
        /// when null and otherwise cleared.
        /// </summary>
        public static int DecodeS16F27(ref DSHMSG smsg , ref TCJ_CMD_INFO info)
        {
            if (info == null) info = new TCJ_CMD_INFO();
            else info.clear();

            // The native buffer is freed after the loop on every path. The value therefore has to
            // be copied out by PtrToFormatData before that point.
            IntPtr ptr = DSH_Malloc.AllocMem(BUFF_SIZE, 9140);
            HSMS.D_InitItemGet(ref smsg);
            int rc = 0;

            while (true)
            {
                rc = HSMS.D_GetITEM_LX(ref smsg, 3);
                if (rc < 0) break;
                rc = HSMS.D_GetITEM_A(ref smsg, ref info.ctljobid);
                if (rc < 0) break;
                rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.cmd, 1);
                if (rc < 0) break;

                rc = HSMS.D_GetITEM_L(ref smsg);      // L[0]: no parameter (as EncodeS16F27 puts it)
                // A zero-length parameter list ends decoding with success, leaving cp_info as
                // clear() left it.
                if (rc == 0) break;
                if (rc != 2) { rc = -1; break; }
                info.cp_info = new TCMD_PARA();
                rc = HSMS.D_GetITEM_A(ref smsg, ref info.cp_info.cpname);
                if (rc < 0) break;             

                // The format code of the upcoming item is taken from smsg.next before it is read.
                // This lets a value of any format be accepted, and the recorded format lets
                // EncodeS16F27 write it back in the same form.
                int fmt = info.cp_info.cpval_fmt = smsg.next;
                rc = HSMS.D_GetItem(ref smsg, fmt, ptr, BUFF_SIZE);
                if (rc < 0) break;
                // The count D_GetItem returns is kept as cpval_size and also passed to
                // PtrToFormatData.
                info.cp_info.cpval_size = rc;

                info.cp_info.cpval = class_data_lib.PtrToFormatData(ptr, fmt, rc, 5543);

                break;
            } // while
            DSH_Malloc.FreeMemory(ptr);

            if (rc < 0)
            {
                info.clear();
                return -1;
            }
            return 0;
        }
        /// <summary>
        /// Writes L[2]{boolean acka, L[0] or L[2]{U1 errcode, ASCII errtext}}. A null rsp_info
        /// selects the empty form. On failure the message is released through HSMS_LIB.free_DSHMSG.
        /// </summary>
        public static int EncodeS16F28(ref DSHMSG smsg , TCJ_CMD_ERR_INFO info)
        {
            int rc = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 16, 28, 0, BUFF_SIZE);
            while (true)
            {
                rc = HSMS.D_PutITEM_L(ref smsg, 2);
                if (rc < 0) break;
                rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_BOOLEAN, ref info.acka, 1);
                if (rc < 0) break;
                if (info.rsp_info == null)
                    rc = HSMS.D_PutITEM_L(ref smsg, 0);
                else
                {
                    rc = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (rc < 0) break;
                    rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.rsp_info.errcode, 1);
                    if (rc < 0) break;
                    rc = HSMS.D_PutITEM_A(ref smsg, info.rsp_info.errtext);
                }
                break;
            } // while


            if (rc < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }
        public static int EncodeS16F27(ref DSHMSG smsg ,TCJ_CMD_INFO info)
        {
            int rc = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 16, 27, 1, BUFF_SIZE);
            while (true)
            {
                rc = HSMS.D_PutITEM_L(ref smsg, 3);
                if (rc < 0) break;
                rc = HSMS.D_PutITEM_A(ref smsg, info.ctljobid);
                if (rc < 0) break;
                rc = HSMS.D_PutItem(ref smsg, HSMS.ICODE_U1, ref info.cmd, 1);
                if (rc < 0) break;
                if (info.cp_info == null)
                    rc = HSMS.D_PutITEM_L(ref smsg, 0);
                else
                {
                    rc = HSMS.D_PutITEM_L(ref smsg, 2);
                    if (rc < 0) break;
                    rc = HSMS.D_PutITEM_A(ref smsg, info.cp_info.cpname);
                    if (rc < 0) break;
                    // cpval_fmt, cpval and cpval_size are the three values DecodeS16F27 stores, so
                    // a decoded command can be re-encoded without change.
                    rc = HSMS.D_PutItem(ref smsg, info.cp_info.cpval_fmt, info.cp_info.cpval, info.cp_info.cpval_size);
                }
                break;
            } // while


            if (rc < 0)
            {
                DSH_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            return 0;
        }
        /// <summary>
        /// info.clear() is called before anything else, so info must not be null. rsp_info is
        /// written into without being created here, so it must already exist.
        /// </summary>
        public static int DecodeS16F28(ref DSHMSG smsg , ref TCJ_CMD_ERR_INFO info)
        {
            int rc = 0;
            info.clear();
            HSMS.D_InitItemGet(ref smsg);

            while (true)
            {
                rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (rc < 0) break;
                rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_BOOLEAN, ref info.acka, 1);
                if (rc < 0) break;

                rc = HSMS.D_GetITEM_L(ref smsg);
                if (rc < 0) break;

                // An error pair is read only when the inner list has length 2. A length of 0 means
                // no error, and any other length is turned into -1.
                if (rc == 2)
                {
                    rc = HSMS.D_GetItem(ref smsg, HSMS.ICODE_U1, ref info.rsp_info.errcode, 1);
                    if (rc < 0) break;
                    rc = HSMS.D_GetITEM_A(ref smsg, ref info.rsp_info.errtext);
                }
                else if (rc != 0)
                   rc = -1;

                break;
            } // while

            if (rc < 0)
            {
                info.clear();
                return -1;
            }
            return 0;
        }
    } // class class_S16F27
}
