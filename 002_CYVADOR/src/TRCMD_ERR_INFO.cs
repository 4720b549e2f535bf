/*
 * Holds a host command acknowledgement code with a growable list of name/ack error pairs, and
 * defines the pair type. add_err grows err_list by exactly one slot per call, so err_count equals
 * the array length after any add, and err_list stays null until the first add. Both types empty
 * their contents through clear. Dispose calls clear at most once thanks to the disposed flag. The
 * finalizer goes through the same Dispose, and GC.SuppressFinalize there stops a second run after
 * an explicit Dispose.
 */
using System;

namespace CYVADOR
{
    public class TRCMD_ERR_INFO : IDisposable
    {
        public int hc_ack;
        public int err_count;
        public TCP_ACK_INFO[] err_list;

        /// <summary>
        /// Á×§K±¼¸¹®É¡Aw¦¸½s¸¹¦b  ~classÂsÄòŒI¥s
        /// </summary>
        bool disposed = false;
        public TRCMD_ERR_INFO()
        {

        }
        public TRCMD_ERR_INFO(int hc_ack)
        {
            this.hc_ack = hc_ack;
        }
        ~TRCMD_ERR_INFO()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!this.disposed)
            {
                this.clear();
                disposed = true;
                GC.SuppressFinalize(this);
            }
        }
        //-------------------------------------
        public void clear()
        {
            this.err_list = null;
            this.err_count = 0;
            this.hc_ack = 0;
        }
        //-------------------------------------
        public void add_err(string name, int ack)
        {
            // The first error allocates a one-element array and later ones resize to err_count +
            // 1. For example, with two stored errors the array grows to three and the new pair
            // lands at index 2.
            if (this.err_count == 0)
            {
                this.err_list = new TCP_ACK_INFO[1];
            }
            else System.Array.Resize<TCP_ACK_INFO>(ref this.err_list, this.err_count + 1);
            this.err_list[this.err_count] = new TCP_ACK_INFO(name, ack);
            this.err_count++;
        }
        //-------------------------------------
        public static int copy(ref TCP_ACK_INFO dst, TCP_ACK_INFO src)
        {
            // Returns -1 without touching dst when src is null. Otherwise dst is created on
            // demand, so a null reference passed in comes back filled, and 0 is returned.
            if (src == null) return (-1);
            if (dst == null) dst = new TCP_ACK_INFO();
            dst.cp_name = src.cp_name;
            dst.cp_ack = src.cp_ack;
            return (0);
        }
    }
    public class TCP_ACK_INFO : IDisposable
    {
        public string cp_name;
        public int cp_ack;

        /// <summary>
        /// Á×§K±¼¸¹®É¡Aw¦¸½s¸¹¦b  ~classÂsÄòŒI¥s
        /// </summary>
        bool disposed = false;
        public TCP_ACK_INFO()
        {

        }
        public TCP_ACK_INFO(string name, int ack)
        {
            this.cp_name = name;
            this.cp_ack = ack;
        }
        ~TCP_ACK_INFO()
        {
            Dispose();
        }
        public void Dispose()
        {
            if (!this.disposed)
            {
                this.clear();
                disposed = true;
                GC.SuppressFinalize(this);
            }
        }
        //---------------------------------------
        public void clear()
        {
            this.cp_name = null;
            this.cp_ack = 0;
        }
    }
}
