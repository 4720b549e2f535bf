/*
 * Encodes and decodes the S5F1 alarm report and its S5F2 acknowledge. Bit 7 of the ALCD byte
 * carries the set/clear state: EncodeS5F1 ORs in 0x80 when on_off is non-zero, and DecodeS5F1
 * splits it back out and keeps the low seven bits. For example, alarm code 0x05 reported as set
 * travels as 0x85 and decodes to on_off 1 and alcd 5.
 */
namespace CYVADOR
{
    public class class_S5F1
    {
        private static int BUFF_SIZE = 256;

        public static int alcd_fmt = HSMS_LIB.x_Binary;

        public static int EncodeS5F1(ref DSHMSG smsg, uint id, int on_off)
        {
            TAL_INFO info = new TAL_INFO();
            // An ID unknown to EngAPI.M_AL returns -1 before any message buffer is set up.
            info = EngAPI.M_AL.get_TAL_INFO(id);
            if (info == null)
                return -1;

            HSMS_LIB.setup_DSHMSG(ref smsg, 5, 1, 1, BUFF_SIZE);
            int ret = 0;

            ret = HSMS.D_PutITEM_L(ref smsg, 3);
            //S5F201  - L,3
            byte tmp = (byte)info.alcd;
            if (on_off != 0)                                                    //set
                tmp = (byte)(tmp | 0x80);
            // Results are combined with bitwise OR. A negative int has its sign bit set, so if any
            // put fails the combined value stays negative and the single check below catches it.
            ret = ret | HSMS.D_PutItem(ref smsg, HSMS_LIB.x_Binary, ref tmp, 1);
            //S5F202<B ALCD
            ret = ret | HSMS.D_PutItem(ref smsg, HSMS_LIB.get_data_format(HSMS_LIB.X_FMT_ALID), ref id, 1);
            //S5F203 <U[4] ALID 
            string text = EngAPI.arrange_altx(info.altx);
            // The text goes through EngAPI.arrange_altx and is written with the length from
            // get_altx_size rather than the string's own length.
            ret = ret | HSMS.D_PutItem(ref smsg, HSMS_LIB.x_ASCII, text, EngAPI.get_altx_size());
            //<A ALTX       
            if (ret < 0)
            {
                HSMS_LIB.free_DSHMSG(ref smsg);
                return -1;
            }
            return 0;
        }

        public static int DecodeS5F2(ref DSHMSG smsg, ref int ack)
        {
            HSMS.D_InitItemGet(ref smsg);
            // S5F2 is a single binary ack with no surrounding list.
            int ret = HSMS.D_GetItem(ref smsg, HSMS_LIB.x_Binary, ref ack, 1);
            if (ret < 0)
                return -1;
            else
                return 0;
        }
        //---------------------------------------------
        //    Host -> Tool ALARMS ENABLED  set Alarm 
        //    $VariableName = "smsg"
        //    <L[3]             ;L,3       S5F201
        //        <B ALCD>      ;U,1       S5F202          bit 7 - set / reset
        //        <UBn ALID>    ;UBn       S5F203          where n = 1, 2, or 3 
        //        <A ALTX>      ;A         S5F204
        //    >
        //      
        //    HST -> TOO ::  Enable Alarm
        public static int DecodeS5F1(ref DSHMSG smsg, ref TAL_INFO info, ref int on_off)             //"alid"
        {
            HSMS.D_InitItemGet(ref smsg);
            if (info == null)
                info = new TAL_INFO();

            int ret = 0;
            ret = HSMS.D_GetITEM_LX(ref smsg, 3);
            if (ret >= 0)
            {
                ret = ret | HSMS.D_GetItem(ref smsg, HSMS_LIB.x_Binary, ref info.alcd, 1);
                //<B ALCD
                if (ret >= 0)
                {
                    // Bit 7 gives on_off and is then masked off, so alcd holds only bits 0 to 6.
                    if ((info.alcd & 0x80) == 0)         //set
                        on_off = 0; //off
                    else
                        on_off = 1; // on

                    info.alcd = info.alcd & 0x7F;
                    ret = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_data_format(HSMS_LIB.X_FMT_ALID), ref info.alid, 1);
                    //<UB  ALID
                    if (ret >= 0)
                        ret = HSMS.D_GetITEM_A(ref smsg, ref info.altx);
                    //<A ALTX
                }
            }
            if (ret < 0)
            {
                // On failure, info is cleared so the caller sees no partly read alarm.
                info.clear();
                return -1;
            }               //If (ret < 0) Then
            return 0;
        }

        //-----------------------------------------------
        //    Tool -> Host Alarm Report Acknowledge data          S5F202
        //     
        //    TOO -> HST :: ACKC5
        public static int EncodeS5F2(ref DSHMSG smsg, int ack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 5, 2, 0, BUFF_SIZE);

            int ret = HSMS.D_PutItem(ref smsg, HSMS_LIB.x_Binary, ref ack, 1);
            //ACKC5     S5F202->6->B/$OFF/Required
            if (ret < 0)
            {
                // On failure, the message buffer is released and -1 is returned.
                PRILAVEL_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            return 0;
        }

    }                                                       //class
}
