namespace CYVADOR
{
    public class class_S5F5
    {
        //default values
        private static int MAX_COUNT = 8000;
        private static int BUFF_SIZE = 65536;         //1024 * 64
                     
        //A2.4.4	  - dynamically C memory allocation
        public static void set_S5F5_MSG_size(int buff_size)
        {
            if (buff_size <= 256)
                BUFF_SIZE = 256;
            else
                BUFF_SIZE = buff_size;
        }

        //------------------------------------------------------------------
        //    Host to Tool Request for List of Alarms Enabled
        //    Alarm Code
        //    Bit 0 - specifies if alarm is set (false = alarm reset)
        //    Bit 1 - spesifies if Alarm has no text  (true = no text)
        //    Bits 2-7 provide a 6 bit alarm code
        //
        //  $VariableName = "smsg"
        //  HST->TOO :: Request Alarm
        public static int DecodeS5F5(ref DSHMSG smsg, ref TAL_S5F5_INFO info)      //"alid_list"
        {
            int ret = 0;
            int count = 0;

            HSMS.D_InitItemGet(ref smsg);
            int format = HSMS_LIB.get_ALID_format();
            if (EngAPI.config.s5f5_mode == 0)       //customer A
            {       //--- no lower bound - return all AL_ID value by * A2.3.0508 - implicit mode 0
                if (smsg.length < 4)             //A2.4.0 - peculiar semi case for !list
                {
                    info.count = count = EngAPI.M_AL.id_count;
                    info.alid_list = new uint[count];
                    EngAPI.M_AL.get_id_list(info.alid_list, count);      //--------------
                }
                else
                {
                    info.alid_list = new uint[MAX_COUNT];
                    for (int i = 0; i < MAX_COUNT; ++i)
                    {     // * A2.4.3 - size limited
                        ret = HSMS.D_GetItem(ref smsg, format, ref info.alid_list[i], 1);
                        if (ret < 0)
                        {
                            info.count = count;
                            break;
                        }
                        else
                            count++;
                    }
                }
            }   //semi-standard !list
            else                                        //Customer A
            {       //standard S5F5
                ret = HSMS.D_GetITEM_L(ref smsg);
                if (ret < 0)
                    return -1;
                if (ret == 0)
                {                                    //empty, all
                    info.count = count = EngAPI.M_AL.id_count;
                    info.alid_list = new uint[count];
                    EngAPI.M_AL.get_id_list(info.alid_list, count);
                }
                else
                {
                    info.count = count = ret;
                    info.alid_list = new uint[count];
                    for (int j = 0; j < count; ++j)
                        ret = HSMS.D_GetItem(ref smsg, format, ref info.alid_list[j], 1);
                }
            }
            return 0;
        }
        //------------------------------------------------------------------
        //    Tool to Host LIST OF ALARMS ENABLED
        //    Send the pot elems
        //  $VariableName = "echo_buff
        //  TOO->HST :: ListAlarm
        //A2.4.4	  - dynamically C memory allocation
        public static int EncodeS5F6(ref DSHMSG smsg, TAL_S5F6_LIST list)
        {
            int ret = 0;
            HSMS_LIB.setup_DSHMSG(ref smsg, 5, 6, 0, BUFF_SIZE);
            HSMS.D_PutITEM_L(ref smsg, list.count);
            if (list.count != 0)
            {
                for (int i = 0; i < list.count; ++i)
                {
                    ret = HSMS.D_PutITEM_L(ref smsg, 3);
                    if (ret < 0)
                        break;
                    HSMS.D_PutItem(ref smsg, HSMS_LIB.x_Binary, ref list.list[i].alcd, 1);
                    HSMS.D_PutItem(ref smsg, HSMS_LIB.get_ALID_format(), ref list.list[i].alid, 1);
                    string tmp = class_AL.normalize_altx(list.list[i].altx);
                    ret = HSMS.D_PutITEM_A(ref smsg, tmp);
                    if (ret < 0)
                        break;
                }
            }
            if (ret < 0)
            {
                HSMS.D_InitItemPut(ref smsg);
                HSMS.D_PutITEM_L(ref smsg, 0);
            }
            return 0;
        }     //end

        //------------------------------------------------------------------
        //    Host to Tool Request for List of Alarms Enabled
        //    Alarm Code
        //    Bit 0 - set for Alarm set, false = alarm reset
        //    Bit 1 - no text  (true = no text)
        //    Bits 2-7 = 6 bit code
        //
        //  $VariableName = "smsg"
        //  HST->TOO :: Request Alarm
        //A2.4.4  - dynamically C memory allocation
        public static int EncodeS5F5(ref DSHMSG smsg, TAL_S5F5_INFO info)
        {
            int ret = 0;
            int format = HSMS_LIB.get_ALID_format();

            HSMS_LIB.setup_DSHMSG(ref smsg, 5, 5, 1, BUFF_SIZE); // no text infomation
            if (EngAPI.config.s5f5_mode == 0)       //customer A
            {       //--- no lower bound - return all AL_ID value by * A2.3.0508 - implicit mode 0
                if (info.count != 0)
                {
                    for (int i = 0; i < info.count; ++i)
                    {       //    <UB ALID         ;UI1 ALID
                        ret = HSMS.D_PutItem(ref smsg, format, ref info.alid_list[i], 1);
                        if (ret < 0)
                            break;
                    }
                }
            }       //end if in semi standard
            else                                        //customer A
            {       //    STANDARD S5F5
                if (info.count == 0)
                {               //empty, all
                    HSMS.D_PutITEM_L(ref smsg, 0);
                }
                else
                {
                    HSMS.D_PutITEM_L(ref smsg, info.count);
                    for (int i = 0; i < info.count; ++i)
                    {       //<UB ALID   ;UI1 ALID
                        ret = HSMS.D_PutItem(ref smsg, format, ref info.alid_list[i], 1);
                        if (ret < 0)
                            break;
                    }
                }
            }       //semi or standard list item
            if (ret < 0)
            {
                PRILAVEL_Malloc.FreeMemory(smsg.buffer);
                return -1;
            }
            return 0;
        }


        //July 06, 2005 - 2.3.3o

        //------------------------------------------------------------------
        //    Tool to Host LIST OF ALARMS ENABLED
        //
        //    <L[n]            ;L
        //      <L[3]          ;L,3    S5F501
        //        <B ALCD>     ;U,1    S5F502
        //        <UIn ALID>   ;UIn    S5F503  ;n = 1, 2, or 3
        //        <A ALTX>     ;A      S5F504
        //      >    
        //    >       
        //
        //  $VariableName = "echo_buff
        //  TOO->HST :: ListAlarm
        public static int DecodeS5F6(ref DSHMSG smsg, ref TAL_S5F6_LIST list)
        {
            int format = HSMS_LIB.get_ALID_format();
            HSMS.D_InitItemGet(ref smsg);

            int ret = HSMS.D_GetITEM_L(ref smsg);
            if (ret >= 0)
            {        //count
                list.count = ret;                         //S5F6     <L[n0]
                list.list = new TAL_S5F6_INFO[ret];
                for (int i = 0; i < list.count; ++i)
                {
                    list.list[i] = new TAL_S5F6_INFO();
                    ret = HSMS.D_GetITEM_L(ref smsg);                               //<L[3]
                    if (ret < 0)
                        break;
                    ret = HSMS.D_GetItem(ref smsg, HSMS_LIB.x_Binary, ref list.list[i].alcd, 1);                //S5F502     <B ALCD
                    if (ret < 0)
                        break;
                    ret = HSMS.D_GetItem(ref smsg, format, ref list.list[i].alid, 1);           //S5F503     <U4 ALID
                    if (ret < 0)
                        break;
                    ret = HSMS.D_GetITEM_A(ref smsg, ref list.list[i].altx);                        //  <A ALTX
                    if (ret < 0)
                        break;
                }           //for (int i = 0; i < (int)list._count; ++i) {
            }               //if (ret >= 0)
            if (ret < 0)
                return -1;
            return 0;
        }
    }      //class
}
