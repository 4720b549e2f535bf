/*
 * Answers an S7F5 request. class_S7F5.DecodeS7F5 reads one ASCII item as ppid. S7F5_r_proc looks
 * that ppid up through EngAPI.M_PP. EncodeS7F6 builds a reply holding a two-item list of ppid and
 * body, which is sent back under the request's trid. EncodeS7F5 and DecodeS7F6 cover the other
 * direction with the same item layouts. Both encoders reset the message with setup_DSHMSG and
 * BUFF_SIZE before putting any item.
 */
using CYVADOR.BelviRen;
using System;
using HANDLE = System.IntPtr;

namespace CYVADOR
{
    public class class_S7F5
    {
        public static int DecodeS7F5(ref DSHMSG smsg, ref String ppid)
        {
            int rett = 0;
            // The item cursor is reset before the first read. Any negative result from D_GetITEM_A
            // is reported as -1.
            HSMS.D_InitItemGet(ref smsg);

            rett = HSMS.D_GetITEM_A(ref smsg, ref ppid);

            if (rett < 0) return -1;

            return 0;
        }
        
        public static int EncodeS7F5(ref DSHMSG smsg, String ppid)
        {
            int rett = 0;

            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 5, 1, BUFF_SIZE);

            rett = HSMS.D_PutITEM_A(ref smsg, ppid);
            if (rett < 0) return -1;
            return 0;
        }

        public static int EncodeS7F6(ref DSHMSG smsg, TPP_INFO info)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 7, 6, 0, BUFF_SIZE);

            // The results of the put calls are not checked, so this method returns 0 in every
            // case.
            HSMS.D_PutITEM_L(ref smsg, 2);
            HSMS.D_PutITEM_A(ref smsg, info.ppid);
            HSMS.D_PutITEM_A(ref smsg, info.ppbody);

            return 0;
        }

        public static int DecodeS7F6(ref DSHMSG smsg, ref TPP_INFO info)
        {
            int rett = 0;
            HSMS.D_InitItemGet(ref smsg);

            // A null info is replaced here so the decoded values reach the caller through the ref
            // parameter.
            if (info == null)
            {
                info = new TPP_INFO();
            }

            // The loop body runs once. Each break leaves rett holding either the first negative
            // result or, when all three reads succeed, the last read's result.
            while (true)
            {
                rett = HSMS.D_GetITEM_LX(ref smsg, 2);
                if (rett < 0) break;

                rett = HSMS.D_GetITEM_A(ref smsg, ref info.ppid);
                if (rett < 0) break;

                rett = HSMS.D_GetITEM_A(ref smsg, ref info.ppbody);
                if (rett < 0) break;

                break;
            }
            if (rett < 0) return -1;

            return 0;
        }

        /// <summary>
        /// Buffer size passed to setup_DSHMSG by both encoders.
        /// </summary>
        static int BUFF_SIZE = 4096;
    }

    public class S7F5_Proc
    {
        public static int S7F5_r_proc(ref DSHMSG smsg, int trid)
        {
            DSHMSG s6_smsg = new DSHMSG();
            int rett = 0;

            string ppid = "";

            TPP_INFO info = null;
            
            rett = class_S7F5.DecodeS7F5(ref smsg, ref ppid);
            // The lookup runs only when decoding succeeded. On failure ppid stays empty, and the
            // reply below carries an empty ppid.
            if (rett == 0)
            {
                info = EngAPI.M_PP.get_TPP_INFO(ppid);
            }

            // A failed decode or an unknown ppid still gets an S7F6 reply, carrying the requested
            // ppid and an empty body.
            if (info == null)
            {
                info = new TPP_INFO();
                info.ppid = ppid;
                info.ppbody = "";
            }

            class_S7F5.EncodeS7F6(ref s6_smsg, info);
            // The handler returns the result of SendResponse. EncodeS7F6's return value is not
            // needed because it is always 0.
            rett = EngAPI.SendResponse(ref s6_smsg, (uint)trid);

            return rett;
        }
    }
}
