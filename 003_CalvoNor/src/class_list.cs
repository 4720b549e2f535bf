/*
 * Keeps a text file as a most-recent-first list of at most max lines. update_ListBoxFile reads the
 * file, puts name on top, drops older copies of it, cuts the list to max and writes it back. For
 * example, a file holding a, b, c with max 3 and name c becomes c, a, b.
 */
using System;
using System.IO;
using System.Windows.Forms;

using CYVADOR;

namespace CalvoNor
{
	internal class class_list
	{
		//ファイルから配列へ
		public static int read_ListBoxFile(int max, string fname, string[] list){
			// list must have at least max slots; a missing file gives a count of 0.
			if(!File.Exists(fname)){
				return 0;
			}
			StreamReader sr = new StreamReader(fname);
			string buf;
			int cnt = 0;
			for(int i=0; i<max; i++){
				if ((buf = sr.ReadLine()) == null) {
					break;
				}
				list[cnt++] = buf;
			}
			sr.Close();
			return cnt;
		}

		//配列からファイルへ
		public static int write_ListBoxFile(int max, string fname, string[] list){
			StreamWriter sw = new StreamWriter(fname);
			for(int i=0; i<max; i++){
				// Writing stops at the first null, so unused slots of list are not written.
				if(list[i]== null){
					break;
				}
				sw.WriteLine(list[i]);
			}
			sw.Close();
			return 0;
		}

		public static void update_ListBoxFile(int max, string fname, string name)
		{
			if(fname.Trim() == "") {
				return;
			}
			// The ListBox serves only as a growable list and is never shown.
			ListBox lb = new ListBox();
			string[] list = new string[max];
			int n = read_ListBoxFile(max, fname, list);
			lb.Items.Add(name);
			for(int i=0; i<n; i++){
				if (name != list[i]) {
					lb.Items.Add(list[i]);
				}
			}
			n = Math.Min(lb.Items.Count, max);
			for(int i=0; i<n; i++){
				list[i] = lb.Items[i].ToString();
			}
			write_ListBoxFile(max, fname, list);
		}
	}
}
