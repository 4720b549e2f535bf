/*
 * Records errors per stream, where stream indexes 0 to 127 each keep a growing list of function
 * codes from 0 to 255. Construct with rsack or call init before set_strack or add_err, because the
 * default constructor leaves stre_list null. Entries are created lazily on first use.
 */
using System;

namespace CYVADOR
{
    public class TSPOOL_ERR_INFO
    {
        public int rsack;
        public int err_count;
        public TSTRE_ERR_INFO[] stre_list;

        public TSPOOL_ERR_INFO()
        {            
        }

        public TSPOOL_ERR_INFO(int rsack)
        {
            this.rsack = rsack;
            // The 128 slots match the stream bound checked in set_strack and add_err.
            stre_list = new TSTRE_ERR_INFO[128];
        }

        public void init(int rsack)
        {
            this.rsack = rsack;
            stre_list = new TSTRE_ERR_INFO[128];
        }

        public void clear()
        {
            this.rsack = 0;
            this.err_count = 0;
            this.stre_list = new TSTRE_ERR_INFO[0];
        }
        public int set_strack(int stream, int strack)
        {
            // A stream outside 0 to 127 returns -1 and changes nothing; a valid one gets its entry
            // created if absent.
            if (stream < 0 || stream >= 128)
                return -1;
            if (this.stre_list[stream] == null)
                this.stre_list[stream] = new TSTRE_ERR_INFO();
            this.stre_list[stream].strack = strack;
            return 0;
        }

        public int add_err(int stream, int func)
        {
            if (stream < 0 || stream >= 128 || func < 0 || func >= 256)
                return -1;

            if (this.stre_list[stream] == null)
                this.stre_list[stream] = new TSTRE_ERR_INFO();

            // err_count grows only on a stream's first error, so two errors on stream 5 give
            // err_count 1 and f_count 2.
            if (this.stre_list[stream].f_count == 0)
            {
                this.stre_list[stream].func_list = new int[1];
                this.err_count++;
            }
            else
            {
                //func list size resize
                Array.Resize(ref this.stre_list[stream].func_list, this.stre_list[stream].f_count+1);
            }

            // After the resize, f_count is still the old length, so it indexes the new last slot.
            this.stre_list[stream].func_list[this.stre_list[stream].f_count] = func;
            this.stre_list[stream].f_count++;
            this.stre_list[stream].flag = 1;

            return 0;
        }
    }

    public class TSTRE_ERR_INFO
    {
        public int flag;
        public int strack;
        public int stream;
        public int f_count;
        public int[] func_list;
    }
    
}
