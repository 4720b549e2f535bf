namespace CYVADOR
{
    //USE transaction library
    public class class_S5F7
    {
        private static int BUFF_SIZE = 131072;          //65536 * 2
        //A2.4.4	  
        //set new message size
        public static void set_S5F7_MSG_size(int buff_size)
        {
            BUFF_SIZE = buff_size;
        }

        //-------------------------------------------------------------------
        //    Host to Tool Request for List of Alarms Enabled
        //
        //  $VariableName = "smsg"
        //  HST->TOO ::  Request Alarm List
        public static int DecodeS5F7(ref DSHMSG smsg)             // "alid_list")
        {
            return 0;                                           //Always return 0
        }

        //------------------------------------------------------------------
        //    Tool to Host LIST OF ALARMS ENABLED
        //    Send the pot elems
        //  $VariableName = "echo_buff
        //  TOO->HST :: ListAlarm
        //A2.4.4	  - dynamically C memory allocation
        public static int EncodeS5F8(ref DSHMSG smsg, TAL_S5F6_LIST list)
        {
            int ret = 0;

            HSMS_LIB.setup_DSHMSG(ref smsg, 5, 8, 0, BUFF_SIZE);        //A2.4.4
            HSMS.D_PutITEM_L(ref smsg, list.count);
            if (list.count != 0)
            {   
                for (int i = 0; i < list.count; ++i)
                {
                    ret = HSMS.D_PutITEM_L(ref smsg, 3);
                    if (ret < 0)
                        break;
                    HSMS.D_PutItem(ref smsg, HSMS_LIB.x_Binary, ref list.list[i].alcd, 1);              //S5F502     <B ALCD
                    HSMS.D_PutItem(ref smsg, HSMS_LIB.get_ALID_format(), ref list.list[i].alid, 1);     //S5F503     <U4 ALID
                    string tmp = class_AL.normalize_altx(list.list[i].altx);
                    ret = HSMS.D_PutITEM_A(ref smsg, tmp);                  // S5F504     <A(40) ALTX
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
              //
              //  $VariableName = "smsg"
              //  HST->TOO :: Request Alarm
        public static int EncodeS5F7(ref DSHMSG smsg)
        {
            HSMS_LIB.setup_DSHMSG(ref smsg, 5, 7, 1, 0);          //no text infomation, no data
            return 0;
        }


        //    July 07, 2005 - 2.3.3o

        //------------------------------------------------------------------
        //    Tool to Host LIST OF ALARMS ENABLED
        //
        //    <L[n]            ;L - smg.length
        //      <L[3]          ;L,3    S5F501
        //        <B ALCD>     ;U,1    S5F502
        //        <UIn ALID>   ;UIn    S5F503  ;n = 1, 2, or 3
        //        <A ALTX>     ;A      S5F504
        //      >    
        //    >       
        //
        //  $VariableName = "echo_buff
        //  TOO->HST :: ListAlarm
        public static int DecodeS5F7(ref DSHMSG smsg, ref TAL_S5F6_LIST list)
        {
            int format = HSMS_LIB.get_ALID_format();
            HSMS.D_InitItemGet(ref smsg);

            int ret = HSMS.D_GetITEM_L(ref smsg);                               //S5F6     <L[n0]
            if (ret >= 0)
            {        //count
                list.count = ret;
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
                    ret = HSMS.D_GetITEM_A(ref smsg, ref list.list[i].altx);                        //S5F504 <A ALTX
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
