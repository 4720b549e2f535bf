/*
 * Holds one fixed string value, returned unchanged by a static getter.
 */
namespace BelviRen
{
    public class product_info
    {
        private static string sn = "1524124494-1";

        public static string get_sn()
        {
            return sn;
        }
    }
}
