/*
 * Allocates unmanaged memory through the CoTaskMem API. When EngAPI.get_mleak_check_flag() is
 * nonzero, it also records each block in a fixed table used for leak reports. Each record takes
 * one of 20000 slots: free slot numbers wait in q_list, and hash_addr_x maps an address to its
 * slot, so recording and removing need no scan. init must run before anything is recorded. term
 * dumps the blocks still held to mleak.log, frees them and rebuilds the slots, and one Monitor
 * lock guards the table throughout.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Threading;

namespace CYVADOR
{
    public class DSH_Malloc
    {
        public enum EXMALLOC_RESULT { S2F15_PROC = 9201 }
        struct ADDR_X_TAB
        {
            public int busy;
            public IntPtr addr;
            public int size;
            public int tag;
        }

        /// <summary>
        /// addr_x_list is indexed by slot number; q_list hands slots out in FIFO order, so a freed
        /// slot is reused only after every slot queued before it.
        /// </summary>
        private static DSH_Malloc.ADDR_X_TAB[] addr_x_list;
        private static Queue<int> q_list;
        public static StreamWriter strmW;

        private static bool ENABLE_FLAG = true;
        private static bool ADDR_PRINT_FLAG = false;
        private static Object syncObject = new Object();
        private static Hashtable hash_addr_x = new Hashtable();
        /// <summary>
        /// busy_count equals the number of addresses in hash_addr_x; mon_count rises and falls
        /// inside put_addr_x and rmv_addr_x.
        /// </summary>
        private static int busy_count = 0;
        private static int mon_count = 0;

        private static void get_mutex()
        {
            Monitor.Enter(syncObject);
        }
        public static void rls_mutex()
        {
            Monitor.Exit(syncObject);
        }
        private static int MAX_SLOT = 20000;
        /// <summary>
        /// Queues slots 0 to 19999 in order, so the first record lands in slot 0; hash_addr_x and
        /// busy_count are left as they are.
        /// </summary>
        public static void init()
        {
            q_list = new Queue<int>(MAX_SLOT);
            addr_x_list = new ADDR_X_TAB[MAX_SLOT];
            for (int i = 0; i < MAX_SLOT; i++)
            {
                addr_x_list[i] = new ADDR_X_TAB();
                q_list.Enqueue(i);
            }
        }

        public static void term()
        {
            if (q_list == null)
            {
                return;
            }
            // Monitor locks are re-entrant, so the nested get_mutex in rmv_addr_x, reached through
            // FreeMemory, does not block this thread.
            get_mutex();
            try
            {
                // Dumped before freeing so that the log lists every block still busy.
                dump_memory_leak();
                for (int i = 0; i < MAX_SLOT; i++)
                {
                    if (addr_x_list[i].busy != 0)
                    {
                        FreeMemory(addr_x_list[i].addr);
                    }
                }
                init();
            }
            finally
            {
                rls_mutex();
            }
        }

        public static void OutLog(string str)
        {
            EngAPI.OutLog(str);
        }

        public static void dump_memory_leak()
        {
            // A StreamWriter given only a path overwrites mleak.log in the working directory; this
            // method takes no lock of its own, but term calls it while holding one.
            strmW = new StreamWriter("mleak.log");
            try
            {
                strmW.WriteLine("***** memory leak list *****");

                strmW.WriteLine(" leak count = " + busy_count.ToString());

                int j = 0;
                for (int i = 0; i < MAX_SLOT; i++)
                {
                    if (addr_x_list[i].busy != 0)
                    {
                        strmW.WriteLine(" " + j + "\taddr = " + addr_x_list[i].addr.ToString("X8") + " tag=" + addr_x_list[i].tag + " size=" + addr_x_list[i].size);
                        j++;
                    }
                }
                strmW.WriteLine("");
            }
            finally
            {
                strmW.Close();
            }
        }

        public static IntPtr AllocMem(int size, int tag)
        {
            // The flag is read on each call. A block allocated while it is 0 is never recorded,
            // and freeing it later while the flag is nonzero makes rmv_addr_x return false, so
            // FreeCoTaskMem is skipped.
            int flag = EngAPI.get_mleak_check_flag();

            if (flag == 0)
            {
                return Marshal.AllocCoTaskMem(size);
            }
            else
            {
                IntPtr ptr = Marshal.AllocCoTaskMem(size);
                // If all 20000 slots are busy, put_addr_x logs an overflow and the block is
                // returned untracked.
                put_addr_x(ptr, size, tag);
                return ptr;
            }
        }

        public static IntPtr CAllocMem(int size, int tag)
        {
            IntPtr ptr = AllocMem(size, tag);
            // A new byte array is all zeros, so copying it over the block zero-fills size bytes.
            byte[] c_data = new byte[size];
            Marshal.Copy(c_data, 0, ptr, size);
            return ptr;
        }
        public static IntPtr StrToTasmMem(string str, int tag)
        {
            int memsize = class_str.get_str_byte_length(str);

            IntPtr addr = Marshal.StringToCoTaskMemAnsi(str);

            int flag = EngAPI.get_mleak_check_flag();
            if (flag != 0)
            {
                put_addr_x(addr, memsize, tag);
            }
            return addr;
        }

        public static void FreeMemory(IntPtr addr)
        {
            int flag = EngAPI.get_mleak_check_flag();
            if (flag == 0)
            {
                Marshal.FreeCoTaskMem(addr);
                return;
            }
            else
            {
                if (addr == IntPtr.Zero)
                {
                    return;
                }

                bool ret = rmv_addr_x(addr);
                if (ret == true)
                {
                    Marshal.FreeCoTaskMem(addr);
                }
            }
        }

        /// <summary>
        /// PutMemoryTag and AllocMemory record a block allocated elsewhere; AllocMemory returns the
        /// same pointer, so it can wrap the allocating call.
        /// </summary>
        public static void PutMemoryTag(IntPtr ptr, int size, int tag)
        {
            put_addr_x(ptr, size, tag);
        }

        public static bool put_addr_x(IntPtr addr, int size, int x)
        {

            if (!ENABLE_FLAG)
            {
                return true;
            }

            get_mutex();
            mon_count++;

            if (q_list.Count == 0)
            {
                OutLog(" x =" + x + " Malloc over flow");
                mon_count--;
                rls_mutex();
                return false;
            }

            int slot = q_list.Dequeue();

            addr_x_list[slot].addr = addr;
            addr_x_list[slot].tag = x;
            addr_x_list[slot].size = size;
            addr_x_list[slot].busy = 1;

            bool c_flag = hash_addr_x.ContainsKey(addr);

            // A duplicate address keeps its old slot. The slot just taken is cleared and queued
            // again at the back, the existing slot gets the new tag and size, and busy_count is
            // unchanged. Example: address A, held in slot 5 with tag 1500 and recorded again with
            // tag 20, takes slot 6, gives it back and leaves slot 5 with tag 20.
            if (c_flag)
            {
                bool g_flag = false;
                addr_x_list[slot].addr = IntPtr.Zero;
                addr_x_list[slot].tag = 0;
                addr_x_list[slot].busy = 0;
                q_list.Enqueue(slot);
                OutLog("!!!-- MALLOC - addr = " + addr.ToString("X6") + " tag=" + x);

                // The new slot was cleared first, so this scan can only match the earlier record
                // and log its old tag.
                for (int i = 0; i < MAX_SLOT; i++)
                {
                    if (addr_x_list[i].addr == addr)
                    {
                        int pr_tag = addr_x_list[i].tag;
                        OutLog("!!!--  previous tag=" + pr_tag);
                        g_flag = true;
                        break;
                    }
                }
                if (g_flag == false)
                {
                    OutLog("!!!--  previous tag not found");
                }
                int k = (int)hash_addr_x[addr];
                addr_x_list[k].tag = x;
                addr_x_list[k].size = size;
            }
            else
            {
                hash_addr_x.Add(addr, slot);
                if (ADDR_PRINT_FLAG)
                {
                    OutLog(">> addr=" + addr.ToString("X6") + " tag=" + x + " added");
                }
                busy_count++;
            }
            mon_count--;
            rls_mutex();
            return true;
        }

        /// <summary>
        /// Returns true when the address is in hash_addr_x, whether or not its slot was busy, and
        /// false for an unknown address. Only a busy slot is released, and busy_count then falls by
        /// one.
        /// </summary>
        public static bool rmv_addr_x(IntPtr addr)
        {
            if (!ENABLE_FLAG)
            {
                return true;
            }

            get_mutex();
            mon_count++;

            bool error_inv = true;
            if (hash_addr_x.ContainsKey(addr))
            {
                int slot = (int)hash_addr_x[addr];
                if (slot >= 0 && slot < MAX_SLOT)
                {
                    if (addr_x_list[slot].busy != 0)
                    {

                        hash_addr_x.Remove(addr);
                        if (ADDR_PRINT_FLAG)
                        {
                            OutLog("<< addr=" + addr.ToString("X6") + " tag=" + addr_x_list[slot].tag + " removed");
                        }
                        addr_x_list[slot].addr = IntPtr.Zero;
                        addr_x_list[slot].tag = 0;
                        addr_x_list[slot].busy = 0;
                        busy_count--;
                        q_list.Enqueue((slot));
                    }
                    else
                    {
                        // A known address whose slot is not busy is only logged; its hash entry
                        // stays.
                        OutLog(" |||| addr=" + addr.ToString("x6") + " out of control");
                    }
                }
            }
            else
            {
                error_inv = false;
            }
            mon_count--;
            rls_mutex();
            return error_inv;
        }
        public static IntPtr AllocMemory(IntPtr ptr, int size, int tag)
        {
            put_addr_x(ptr, size, tag);
            return ptr;
        }

        public static int malloc_busy_count
        { get {
            get_mutex();
            int flag = busy_count;
            rls_mutex();
            return flag;
        } }

        /// <summary>
        /// Writes the busy records to the engine log rather than mleak.log, numbered from 0001, and
        /// holds the lock for the whole listing.
        /// </summary>
        public static void OutPutMmeoryLeak()
        {
            get_mutex();
            OutLog("----- memory leak data -----");
            OutLog("  leak count = " + busy_count);

            int _cnt = 0;
            for (int i = 0; i < MAX_SLOT; i++)
            {
                if (addr_x_list[i].busy == 1)
                {
                    OutLog((_cnt + 1).ToString("D4") + ".  addr = " + addr_x_list[i].addr.ToString("X5") + "  size = " + addr_x_list[i].size.ToString("D5") + " tag = " + addr_x_list[i].tag.ToString("D5"));
                    _cnt++;
                }
            }
            OutLog("----------------------------");

            rls_mutex();
        }
    }
}
