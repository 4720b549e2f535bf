/*
 * Holds one limit crossing event as plain managed data: the variable id, its format and size, its
 * value as text, the limit id and the direction. class_LimitLib fills one and queues it for
 * class_LimitMonitor. The monitor thread passes its fields to the handler and then calls clear. It
 * owns no unmanaged memory, so Dispose only resets the fields.
 */
using System;

namespace CYVADOR
{
    public class	TVLIMIT_EVENT_INFO:IDisposable
    {
        public uint		vid=0;
        public int		format=0;
        public int 		asize=0;
        public string	value;
        public int		limitid=0;
        public int		dir=0;
        private bool	isDisposed = false;

        public TVLIMIT_EVENT_INFO()
        {
        }
        //-----------------
        ~TVLIMIT_EVENT_INFO()
        {
            Dispose();
        }
        //--------------------
        public void Dispose()
        {
            if(! isDisposed) {
                clear();
                isDisposed = true;
            }
        }

        //--------------------	
        public void clear()
        {
            vid = 0;
            format = 0;
            asize = 0;
            value = "";
            limitid = 0;
            dir = 0;
        }
    }
}
