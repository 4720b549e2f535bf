/*
 * Keeps a growing list of message IDs, each packed as stream*256+function, whose primaries are
 * marked for automatic pass. The count, not the array length, bounds every scan of the list.
 */
using System;

namespace CYVADOR
{
    public class class_TPRI_PASS
    {
        public static int smid_count = 0;
        public static int[] pri_pass_list;

        public static void init_pri_msg_list()
        {
            smid_count = 0;
            pri_pass_list = new int[0];
        }

        /// <summary>
        /// SxFx 을 받았을 시 Primary를 자동 Pass하도록 하는 함수
        /// </summary>
        public static int set_stream_func(int stream, int function)
        {
            int msgid;

            // For S6F11, 6*256+11 gives 1547. An ID already in the list returns 1 and is not added
            // a second time.
            msgid = stream * 256 + function;

            for (int i = 0; i < smid_count; i++)
            {
                if (pri_pass_list[i] == msgid)
                    return 1;
            }
            // With no entries, a fresh one-element array is made, so the list need not exist
            // beforehand. Otherwise the array grows by one element for each new ID.
            if (smid_count == 0)
            {
                pri_pass_list = new int[1];
            }
            else
            {
                System.Array.Resize(ref pri_pass_list, smid_count + 1);
            }
            pri_pass_list[smid_count] = msgid;
            smid_count++;

            return (int)eERROR.SUCCESS;
        }

        /// <summary>
        /// SxFx에 대해 Primary 자동 전송이 허용되어있는 sxfx을
        /// 보낸다.
        /// </summary>
        public static int get_stream_func(int[] msgid_list, int max_count) // size = max_count
        {
            for (int i = 0; i < smid_count && i < max_count; i++)
            {
                msgid_list[i] = pri_pass_list[i];
            }

            // Returns the full count even when max_count limited how many IDs were copied, so a
            // result above max_count means the caller's list was cut short.
            return smid_count;
        }

        /// <summary>
        /// stream,function이 setting되어 있는지 확인
        /// </summary>
        /// <returns>true면 setting된 상태, false면 미설정</returns>
        public static bool check_pass_msgid(int stream, int function)
        {
            int msgid;

            msgid = stream * 256 + function;

            for (int i = 0; i < smid_count; i++)
            {
                if (msgid == pri_pass_list[i])
                {
                    return true;
                }
            }
            return false;
        }
    }
}
