/*
 * Stores one static string and returns it through a static getter.
 */
using System;

namespace QuaviTro
{
    public class class_SN
    {
        public static String get_sn()
        {
            return class_SN.sn;
        }

        /// <summary>
        /// Public and writable, so get_sn returns whatever was last assigned.
        /// </summary>
        public static string sn = "1645663498-1";
    }
}
