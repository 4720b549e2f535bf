using System;

namespace CYVADOR
{
    //TR SV ID 상세 구성 형식
    public class TTR_SVID_LIST
    {
        //연속되는 GPR ID
        public uint svid;
        //SV format - 0:array
        public int fmt;
        //array 경우 size -1:variable length array(Blob, Fixed String)
        public int asize;
        //현재 레벨의 연속된 하위 갯수
        public int next_count;
        //연속된 하위 포인터
        public TTR_SVID_LIST[] next_list;
        /// <summary>
        /// Recursively clears the first next_count children, then replaces next_list with an empty
        /// array and sets next_count to 0.
        /// </summary>
        public void clear()
        {
            int i;
            svid = 0;
            // When next_count is zero or negative, the loop is skipped and only the list is
            // replaced.
            if (next_count > 0)
            {
                for (i = 0; i < next_count; i++)
                {
                    if (next_list[i] == null)
                        continue;
                    next_list[i].clear();
                }                
            }
            next_list = new TTR_SVID_LIST[0];            
            next_count = 0;
        }
    }
}
