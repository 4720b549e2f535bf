/*
 * Keeps a static, process-wide set of SECS stream/function pairs, each packed into one int as
 * stream * 256 + function, and answers whether a message's pair is in that set.
 */
using System;

namespace CYVADOR
{
    public class class_TPRI_PASS
    {
        static public int smid_count = 0;  // 通过主信息数目
        static public int[] pri_pass_list;   // 通过主信息数组

        // 初始化
        static public void init_pri_msg_list()
        {
            smid_count = 0;
            pri_pass_list = new int[0];
        }

        static public int set_stream_func(int stream, int function)
        {
            // For example, stream 6 and function 11 pack to 1547. Returns 1 without adding when
            // the pair is already listed; otherwise appends it and returns 0.
            int sm = stream * 256 + function;
            for (int i = 0; i < smid_count; i++)
            {
                if (pri_pass_list[i] == sm)
                    return 1;
            }
            if (smid_count == 0) pri_pass_list = new int[1];
            else Array.Resize(ref pri_pass_list, smid_count + 1);
            pri_pass_list[smid_count] = sm;
            smid_count++;
            return 0;
        }

        static public int get_stream_func(int[] msgid_list, int max_count)
        {
            // Copies at most max_count ids but returns the full count, which can be larger than
            // the number copied.
            for (int i = 0; i < smid_count && i < max_count; i++)
            {
                msgid_list[i] = pri_pass_list[i];
            }
            return smid_count;

        }

        static public bool check_pass_msgid(int stream, int function)
        {
            int sm = stream * 256 + function;

            // Linear search over the packed ids; with no registered pairs it returns false.
            for (int i = 0; i < smid_count; i++)
            {
                if (sm == pri_pass_list[i])
                    return true;
            }

            return false;
        }
    }
}
