using System.Windows.Forms;

namespace CYVADOR
{
    public class class_S5F3
    {
        private static int BUFF_SIZE = 16;
        //-------------------------------------------------------------------
        //    Host to Tool Enable / Disable Alarm Send
        //    $VariableName = "smsg"
        //    <L,[2]         ;L2    S5F301
        //       <B ALED>    ;BIN   S5F302       0 or non-zero
        //       <UB ALID>   ;UI1   S5F303       0 -> all, otherwise specific
        //    >
        //    HST->TOO :: EnableDisable Alarm
        public static int DecodeS5F3(ref DSHMSG smsg, ref TAL_S5F3_INFO info)
        {
            int ret;
            uint tmp_id = 0;
            if (info == null)
                info = new TAL_S5F3_INFO();
            else
                info.count = 0;     //all

            HSMS.D_InitItemGet(ref smsg);
            ret = HSMS.D_GetITEM_LX(ref smsg, 2);
            //<L[2]         S5F301
            if (ret >= 0)
            {
                ret = HSMS.D_GetItem(ref smsg, HSMS_LIB.x_Binary, ref info.enabled, 1);
                //<B ALED    S5F302
                if (ret >= 0)
                {
                    ret = HSMS.D_GetItem(ref smsg, HSMS_LIB.get_ALID_format(), ref tmp_id, 1); //<UI1 ALID   S5F303
                    if (ret >= 0)
                    {
                        //0 -> All
                        if (ret == 0)
                        { //all
                            //A2.2000.0105 - size limit
                            info.count = EngAPI.M_AL.id_count;
                            info.alid_list = new uint[info.count];
                            EngAPI.M_AL.get_id_list(info.alid_list, info.count);
                        }
                        else
                        { //A2.2000.0105 - size limit
                            info.add_id(tmp_id);
                        }
                    }
                }
            }
            return 0;
        }
        //----------------------------------------------
        //    Tool -> Host ENABLE/DISABLE ALARM ACKNOWLEDGE
        //    $VariableName = "smsg"
        //
        //     TOO->HST :: ACKC5
        public static int EncodeS5F4(ref DSHMSG smsg, int ack)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 5, 4, 0, BUFF_SIZE);

            int ret = HSMS.D_PutItem(ref smsg, HSMS_LIB.x_Binary, ref ack, 1);

            return ret;
        }
        //-------------------------------------------------------------------
        //    Host to Tool Enable / Disable Alarm Send
        //    $VariableName = "smsg"
        //     <L,[2]          ;L2    S5F301 
        //       <B ALED>      ;BIN   S5F302       0 or non-zero
        //       <UB ALID>     ;UI1   S5F303       0 -> all, otherwise specific
        //     >
        //     HST->TOO :: EnableDisable Alarm
        public static int EncodeS5F3(ref DSHMSG smsg, TAL_S5F3_INFO info)
        {
            int ret = 0;

            int format = HSMS_LIB.get_ALID_format();

            HSMS_LIB.setup_DSHMSG(ref smsg, 5, 3, 1, BUFF_SIZE);
            ret = HSMS.D_PutITEM_L(ref smsg, 2);                                        //S5F301     <L[2]
            ret = HSMS.D_PutItem(ref smsg, HSMS_LIB.x_Binary, ref info.enabled, 1);                    //S5F302     <B ALED 0 or non-zero
            if (ret >= 0)
            {
                if (info.count == 0)
                {
                    //AL_ID production count. if zero, empty is needed
                    info.alid_list = new uint[1];
                    ret = HSMS.D_PutItem(ref smsg, format, ref info.alid_list[0], 0);
                    //S5F303     <UI1 ALID 0 -> all, otherwise specific
                }
                else
                {
                    ret = HSMS.D_PutItem(ref smsg, format, ref info.alid_list[0], 1);
                }
            }

            if (ret < 0)
            {
                PRILAVEL_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            else
                return 0;
        }
        //-------------------------------------------------------------
        //   Parse ENABLE/DISABLE ALARM response
        //   $VariableName = "smsg"
        //  TOO->HST :: ACKC5
        public static int DecodeS5F4(ref DSHMSG smsg, ref int ack)
        {
            int ret;

            HSMS.D_InitItemGet(ref smsg);
            ret = HSMS.D_GetItem(ref smsg, HSMS_LIB.x_Binary, ref ack, 1);
            //S5F4  <B ACKC5    S5F303->6>

            if (ret < 0)
                return -1;
            else
                return 0;
        }
    }                  //class

}
