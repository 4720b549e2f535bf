/*
 * Holds an object's index, type name, attribute count, index pointer and attribute ids.
 */
namespace CYVADOR
{
    using System;

    public class TATTR_INFO
    {
        public int      obj_index;
        public string   objtype;
        public int      attr_count;
        public IntPtr   attr_index;

        public string[] attrid;
    }
}
