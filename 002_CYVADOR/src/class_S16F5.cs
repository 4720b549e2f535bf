/*
 * Handles stream 16 functions 5 and 6. F5 sends a data id, a project id, a command name and a list
 * of named parameters, each parameter value carrying its own item format. The F6 reply body is
 * built and parsed entirely by class_S16F11.EncodeS16Fxx and DecodeS16Fxx, and this class only
 * sets up or initialises the message around them. PRILAVEL_Malloc provides the temporary value
 * buffer during decoding and releases the buffer of a failed F5 encode.
 */
using System;


namespace CYVADOR
{
    public class class_S16F5
    {
        static int BUFF_SIZE = 4096;
        /// <summary>
        /// Expects L[4]{dataid, ASCII prjid, ASCII cmd, L[n]{L[2]{ASCII cpname, value}}}. info is
        /// created when null and otherwise cleared. The data id is read into a local and not kept.
        /// </summary>
        public static int DecodeS16F5(ref DSHMSG smsg , ref TPRJ_CMD_INFO info)
        {
            if (info == null) info = new TPRJ_CMD_INFO();
            else info.clear();
            int rc = 0;
            // One native buffer is reused for every parameter value. Each value is converted to a
            // managed object before the next read overwrites the buffer, and the buffer is freed
            // after the loop.
            IntPtr ptr = PRILAVEL_Malloc.AllocMem(BUFF_SIZE, 9160);

            uint prj_dataid = 0;
            
            HSMS.D_InitItemGet(ref smsg);
            while (true)
            {
                rc = HSMS.D_GetITEM_LX(ref smsg, 4);
                if (rc < 0) break;
                rc = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_dataid_format(), ref prj_dataid, 1);
                if (rc <= 0) break;
                rc = HSMS.D_GetITEM_A(ref smsg, ref info.prjid);
                if (rc < 0) break;

                rc = HSMS.D_GetITEM_A(ref smsg, ref info.cmd);
                if (rc < 0) break;

                // The command text is mapped to an index through class_PRJ_TAB.get_cmd_index as
                // soon as it is read, so callers can work with cmd_index.
                info.cmd_index = class_PRJ_TAB.get_cmd_index(info.cmd);

                rc = HSMS.D_GetITEM_L(ref smsg);
                if (rc < 0) break;
                info.count = rc;
                if (rc > 0)
                {
                    info.list = new TCMD_PARA[rc];
                    for (int loop = 0; loop < info.count; loop++)
                    {
                        info.list[loop] = new TCMD_PARA();
                        rc = HSMS.D_GetITEM_LX(ref smsg, 2);
                        if (rc < 0) break;
                        rc = HSMS.D_GetITEM_A(ref smsg, ref info.list[loop].cpname);
                        if (rc < 0) break;

                        // The format is taken from smsg.next before the read, so each parameter
                        // keeps the item format it arrived in.
                        info.list[loop].cpval_fmt = smsg.next;
                        rc = HSMS.D_GetItem(ref smsg, smsg.next, ptr, BUFF_SIZE);
                        if (rc < 0) break;
                        info.list[loop].cpval_size = rc;
                        // A zero-size value leaves cpval unset, and cpval_size 0 records that the
                        // value was empty.
                        if (rc > 0)
                        {
                            info.list[loop].cpval = class_data_lib.PtrToFormatData(ptr, info.list[loop].cpval_fmt, rc, 5544);
                        }
                    } // for
                    if (rc < 0) break;
                }   // if
                break;
            } // while

            PRILAVEL_Malloc.FreeMemory(ptr);

            // On failure info is not cleared and keeps whatever fields were decoded before the
            // error.
            if (rc < 0) return -1;
            return 0;
        }
        /// <summary>
        /// The reply header is set up here, and the body is written by the shared class_S16F11
        /// encoder. If that encoder fails, the message is released through HSMS_LIB.free_DSHMSG.
        /// </summary>
        public static int EncodeS16F6(ref DSHMSG smsg , TPRJ_ERR_INFO rsp_info)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 16, 6, 0, BUFF_SIZE);

            int rc = class_S16F11.EncodeS16Fxx(ref smsg, rsp_info);
            if (rc < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }

            return 0;

        }
        public static int EncodeS16F5(ref DSHMSG smsg , TPRJ_CMD_INFO info)
        {
            int rc = 0;

            HSMS_LIB.setup_DSHMSG(ref smsg, 16, 5, 1, BUFF_SIZE);
            uint pid = HSMS_LIB.get_dataid(16);
            while (true)
            {
                rc = HSMS.D_PutITEM_L(ref smsg, 4);
                if (rc < 0) break;
                rc = HSMS.D_PutItem(ref smsg, HSMS_LIB.get_dataid_format(), ref pid, 1);
                if (rc <= 0) break;
                rc = HSMS.D_PutITEM_A(ref smsg, info.prjid);
                if (rc < 0) break;

                rc = HSMS.D_PutITEM_A(ref smsg, info.cmd);
                if (rc < 0) break;
               
                rc = HSMS.D_PutITEM_L(ref smsg, info.count);
                if (rc < 0) break;

                // With a count of 0 only the L[0] header is written. Otherwise list must hold
                // count entries, each with a format, value and size matching what DecodeS16F5
                // produces.
                if (info.count > 0)
                {
                    for (int loop = 0; loop < info.count; loop++)
                    {
                        rc = HSMS.D_PutITEM_L(ref smsg, 2);
                        if (rc < 0) break;
                        rc = HSMS.D_PutITEM_A(ref smsg, info.list[loop].cpname);
                        if (rc < 0) break;

                        rc = HSMS.D_PutItem(ref smsg, info.list[loop].cpval_fmt, info.list[loop].cpval, info.list[loop].cpval_size);
                        if (rc < 0) break;
                    }
                }
                break;
            } // while

            if (rc < 0)
            {
                PRILAVEL_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            return 0;
        }
        /// <summary>
        /// The reader is initialised first, and then parsing is left to the shared decoder. info is
        /// passed by reference, so that decoder may replace the object.
        /// </summary>
        public static int DecodeS16F6(ref DSHMSG smsg ,ref TPRJ_ERR_INFO info)
        {
            HSMS.D_InitItemGet(ref smsg);
            int rc = class_S16F11.DecodeS16Fxx(ref smsg, ref info);
            if (rc < 0)
            {              
                return -1;
            }
            return 0;

        }
    } // class class_S16F5
}
