namespace CYVADOR
{
    public class S2F47_Proc
    {
        public static int S2F47_r_proc ( ref DSHMSG smsg, int trid )
        {
            DSHMSG rsp;
            int ret = 0;

            TVID_LIST reqlist = new TVID_LIST();

            rsp = new DSHMSG();
            ret = class_S2F47.DecodeS2F47 ( ref smsg, ref reqlist );

            // A decode failure is answered as an empty request instead of dropping the reply.
            if ( ret < 0 ) reqlist.count = 0;

            ret = class_S2F47.EncodeS2F48 ( ref rsp, reqlist );
            // A failed encode has freed its buffer, so it is answered as an empty request too.
            if ( ret < 0 )
            {
                reqlist.count = 0;
                ret = class_S2F47.EncodeS2F48 ( ref rsp, reqlist );
            }

            ret = EngAPI.SendResponse ( ref rsp, (uint)trid );

            return ret;
        }
    }
}
