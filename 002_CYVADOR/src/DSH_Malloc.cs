/*
 * Keeps a table of live unmanaged COM task-memory blocks so that leaks can be listed. The
 * allocation helpers call Marshal's CoTaskMem functions and register each address with a tag in
 * one of 20000 slots. A queue hands out free slot indices, and a hashtable maps each address to
 * its slot. FreeMemory releases a block only after rmv_addr_x finds and removes its address. Until
 * init fills the queue no block gets a slot, so none is tracked and FreeMemory leaves them
 * allocated.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections;
using System.IO;

namespace CYVADOR
{
	public class DSH_Malloc
	{
		public static StreamWriter strmW;
		
		/// <summary>
		/// If this were false, put_addr_x and rmv_addr_x would return true at once, so nothing is
		/// tracked and FreeMemory frees any non-zero address.
		/// </summary>
		static bool
		ENABLE_FLAG = true;

		private static object syncObject = new object();
		static int
		MAX_SLOT = 20000;

		static Hashtable hash_addr_x = new Hashtable();
		static int busy_count = 0;
		/// <summary>
		/// One slot: busy is 1 while addr is registered, and 0 once the index is back in q_list.
		/// </summary>
		struct ADDR_X_TAB {
			public int busy;
			public IntPtr addr;
			public int size;
			public int tag;
		}
		static ADDR_X_TAB[] addr_x_list = new ADDR_X_TAB[MAX_SLOT];

		static Queue q_list = new Queue(MAX_SLOT);
		static int mon_count = 0;

		public static void init()
		{
			for (int i=0; i<MAX_SLOT; i++){
				addr_x_list[i] = new ADDR_X_TAB();
				q_list.Enqueue(i);
			}
		}

		public static void term()
		{
			if (q_list == null){
				return;
			}

			// Taking and at once releasing the lock makes term wait until no other thread is
			// inside a locked section.
			System.Threading.Monitor.Enter(syncObject);
			System.Threading.Monitor.Exit(syncObject);
		}

		public static void OutLog( string str)
		{
			EngAPI.OutLog( str);
		}
		public static void dump_memory_leak()
		{
			int cou = 0;

			// Creates or overwrites mleak.log in the working directory and lists each busy slot,
			// numbered from 0.
			strmW = new StreamWriter("mleak.log");

			strmW.WriteLine("***** memory leak list *****");
			strmW.WriteLine(" leak count = " + busy_count.ToString());
			for (int i=0; i<MAX_SLOT; i++){
				if (addr_x_list[i].busy == 0){
					continue;
				}

				strmW.WriteLine(" "+cou + "\taddr = "
					+ addr_x_list[i].addr.ToString("X8") 
					+ " tag=" + addr_x_list[i].tag.ToString()
					+ " size=" + addr_x_list[i].size.ToString());
				cou++;
			}	
			strmW.WriteLine("");

			strmW.Close();
		}

		public static IntPtr AllocMem(int size, int tag)
		{
			// If no slot is free the block is still returned, untracked, and FreeMemory will later
			// not release it.
			IntPtr ptr = Marshal.AllocCoTaskMem(size);

			put_addr_x(ptr, size, tag);

			return ptr;
		}
		public static IntPtr CAllocMem(int size, int tag)
		{
			IntPtr ptr = AllocMem(size, tag);

			// A new byte array is all zeros, so copying it over the block zero-fills it; size 16
			// writes 16 zero bytes.
			byte[]	data = new byte[size];
			Marshal.Copy( data, 0, ptr, size);

			return ptr;
		}

		public static IntPtr StrToTasmMem(string str, int tag)
		{
			int clength = class_str.get_str_byte_length(str);

			// The recorded size is the count from get_str_byte_length, while StringToCoTaskMemAnsi
			// also stores a terminating zero byte.
			IntPtr ptr = Marshal.StringToCoTaskMemAnsi(str);

			put_addr_x(ptr, clength, tag);

			return ptr;
		}

		public static void FreeMemory(IntPtr addr)
		{
			if (addr == IntPtr.Zero){
				return;
			}

			// Freed only when the address was registered, so an unknown or already freed address
			// is left alone.
			bool rc = rmv_addr_x(addr);

			if (rc==true){
				Marshal.FreeCoTaskMem(addr);
			}
		}

		// tag change
		public static void PutMemoryTag(IntPtr ptr, int size, int tag)
		{
			// For an address already registered, this only updates the tag and size of its
			// existing slot.
			put_addr_x(ptr, size, tag);
		}

		public static bool put_addr_x(IntPtr addr, int size, int x)
		{
			if (ENABLE_FLAG==false){
				return true;
			}

			System.Threading.Monitor.Enter(syncObject);
			mon_count++;

			if (q_list.Count == 0){
				OutLog(" x =" + x.ToString() + " Malloc over flow");
				mon_count--;
				System.Threading.Monitor.Exit(syncObject);
				return false;
			}
			else {
				// queue から空きスロットを取る
				int i = (int) q_list.Dequeue();
				addr_x_list[i].addr = addr;
				addr_x_list[i].tag = x;
				addr_x_list[i].size = size;
				addr_x_list[i].busy = 1;
				bool err = hash_addr_x.ContainsKey(addr);
				if (err == true){
					bool found = false;
					// The slot just filled is cleared before the scan, so the scan finds the
					// earlier slot holding this address.
					addr_x_list[i].addr = IntPtr.Zero;
					addr_x_list[i].tag = 0;
					addr_x_list[i].busy = 0;
					q_list.Enqueue(i);
					OutLog("!!!-- MALLOC - addr = " + addr.ToString("X6")
						+ " tag=" + x.ToString());
					for (int j=0; j<MAX_SLOT; j++){
						if (addr_x_list[j].addr == addr){
							int cou = addr_x_list[j].tag;
							OutLog("!!!--  previous tag=" + cou.ToString());
							found = true;
							break;
						}
					}
					if (found==false){
						OutLog("!!!--  previous tag not found");
					}
					// The address keeps its single earlier slot, which takes the new tag and size;
					// busy_count is unchanged.
					int k = (int)hash_addr_x[addr];
					addr_x_list[k].tag = x;
					addr_x_list[k].size = size;
				}
				else {
					hash_addr_x.Add(addr, i);
					busy_count++;
				}
			
				mon_count--;
				System.Threading.Monitor.Exit(syncObject);

				return true;
			}
		}
		public static bool rmv_addr_x(IntPtr addr)
		{
			if (ENABLE_FLAG==false){
				return true;
			}
			System.Threading.Monitor.Enter(syncObject);
			mon_count++;
			bool ei = true;

			// Returns true for any registered address and frees its slot only if the index is in
			// range and busy; false means unregistered.
			if (hash_addr_x.ContainsKey(addr) == true){
				int i = (int)hash_addr_x[addr];

				if (i>=0 && i<MAX_SLOT){
					if (addr_x_list[i].busy != 0){
						hash_addr_x.Remove(addr);
						addr_x_list[i].addr = IntPtr.Zero;
						addr_x_list[i].tag = 0;
						addr_x_list[i].busy = 0;
						busy_count--;
						q_list.Enqueue(i);
					}
				}
			}
			else {
				ei = false;
			}
			mon_count--;
			System.Threading.Monitor.Exit(syncObject);

			return ei;
		}

		public static IntPtr AllocMemory(IntPtr ptr, int size, int tag)
		{
			put_addr_x(ptr, size, tag);

			return ptr;
		}

		public static void OutPutMmeoryLeak()
		{
			// Holding the lock for the whole listing keeps the count and entries consistent.
			System.Threading.Monitor.Enter(syncObject);

			OutLog("----- memory leak data -----");

			OutLog("  leak count = " + busy_count.ToString());
			int j = 0;
			for (int i=0; i<MAX_SLOT; i++){
				if (addr_x_list[i].busy == 1){
					OutLog((j+1).ToString("D4") 
						+ ".  addr = " + addr_x_list[i].addr.ToString("X5")
						+ "  size = " + addr_x_list[i].size.ToString("D5")
						+ " tag = " + addr_x_list[i].tag.ToString("D5"));
					j++;
				}
			}

			OutLog("----------------------------");

			System.Threading.Monitor.Exit(syncObject);
		}

	}
}
