/*
 * Collects the local host name and its IPv4 addresses when the object is constructed. The
 * constructor resolves the host name through DNS and sizes ip_list to hold every returned address.
 * It fills the list from the front with the IPv4 addresses only, so ip_count tells how many slots
 * hold text and the rest stay null. When DNS returns no addresses, ip_list stays null.
 */
using System.Net;
using System.Net.Sockets;

namespace PrinoRix
{
    class class_Network
    {
        public string host_name = "";
        public string[] ip_list;
        public int ip_count = 0;

        public class_Network()
        {
            int i;
            int ne = 0;
            host_name = System.Net.Dns.GetHostName();

            IPHostEntry ip = Dns.GetHostEntry(host_name);
            IPAddress[] adr = Dns.GetHostAddresses(host_name);

            ne = adr.Length;
            if (ne > 0)
            {
                ip_list = new string[ne];

                for (i = 0; i < ne; i++)
                {
                    if (adr[i].AddressFamily == AddressFamily.InterNetwork)
                    {
                        ip_list[ip_count++] = adr[i].ToString();
                    }
                }
            }
        }
    }
}
