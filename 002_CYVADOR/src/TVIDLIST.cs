/*
 * Holds variable-ID lists. TVID_LIST.add grows id_list by one slot per call and returns the new
 * count, and clear empties it.
 */
using System;

namespace CYVADOR
{
    public class TLIST_V_INFO
    {
        public int next;      ///< 포인터 next, 통신쪽 확인 요
        public UInt32[] vid_list; ///< For SVIDV Vid 리스트
        public string[,] vname_list; ///< For SVIDV DV_NAME
        public TV_INFO[,] info_ptr;
    }

    public class TVID_LIST
    {
        public int count;
        public UInt32[] id_list;

        public void clear()
        {
            this.count = 0;
            this.id_list = new UInt32[0];
        }

        public int add(UInt32 vid)
        {
            // When count is 0, id_list may be null or empty, so a fresh one-slot array is made
            // instead of resizing.
            if (count == 0)
                this.id_list = new UInt32[1];
            else
                Array.Resize(ref id_list, count + 1);

            this.id_list[count] = vid;
            this.count++;

            return this.count;
        }
    }
}
