/*
 * Holds a ceed flag and a growable list of CE ids whose count always equals the array length; add
 * appends an id and returns the new count.
 */
using System;

namespace CYVADOR
{
    public class TEDER_INFO
    {
        public bool ceed;   //CEID Link Update(G)/Clear(R)
        public int count;   // # of CEID List
        public UInt32[] id_list;    // CEID List

        public void clear()
        {
            ceed = false;
            count = 0;
            id_list = new UInt32[0];
        }

        public int add(UInt32 id)
        {
            // A count of 0 starts a fresh array, which drops any leftover or null contents.
            if(count == 0)
                id_list = new UInt32[0];

            Array.Resize(ref id_list, count + 1);
            id_list[count] = id;
            count++;

            return count;
        }
    }
}
