/*
 * Holds up to three lists that share indexes: numeric ids, string ids and names. The search
 * methods return an index, and that index then reads the entry at the same place in another list,
 * as get_id_by_name and get_name_by_id do. Out-of-range reads return sentinels rather than
 * throwing.
 */
namespace PrinoRix
{
	public class DshIdList
	{
		public uint[] id_list;
		public string[] str_id_list;
		public string[] name_list;

		/// <summary>
		/// Counts bound the index checks and search loops; the constructor leaves a list null when
		/// its count is zero or less.
		/// </summary>
		private int id_count = 0;
		private int str_id_count = 0;
		private int name_count = 0;

		public DshIdList(int n1, int n2, int n3)
		{
			id_count = n1;
			if (n1 > 0)
				id_list = new uint[n1];
			str_id_count = n2;
			if (n2 > 0)
				str_id_list = new string[n2];
			name_count = n3;
			if (n3 > 0)
				name_list = new string[n3];
		}

		~DshIdList()
		{
		}

		/// <summary>
		/// Only lists with a positive count are reallocated; for zero or less the new count is
		/// stored but the earlier array stays in place.
		/// </summary>
		public void init_list(int n1, int n2, int n3)
		{
			id_count = n1;
			if (n1 > 0)
			{
				id_list = new uint[n1];
				id_count = n1;
			}
			str_id_count = n2;
			if (n2 > 0)
			{
				str_id_list = new string[n2];
				str_id_count = n2;
			}
			name_count = n3;
			if (n3 > 0)
				name_list = new string[n3];
		}


		private bool ck_i(int i)
		{
			if ((i < 0) || (i >= id_count))
				return false;
			else
				return true;
		}

		public void set_id(int i, uint id)
		{
			if (ck_i(i))
				id_list[i] = id;
		}

		public void set_id(int i, string id)
		{
			if (ck_i(i))
				str_id_list[i] = id;
		}

		public uint get_id(int i)
		{
			if (!ck_i(i))
				return uint.MaxValue;
			else
				return id_list[i];
		}

		public string get_str_id(int i)
		{
			if (!ck_i(i))
				return "";
			else
				return str_id_list[i];
		}

		public void set_name(int i, string id)
		{
			if (ck_i(i))
				name_list[i] = id;
		}

		public string get_name(int i)
		{
			if (!ck_i(i))
				return "";
			else
				return name_list[i];
		}

		public int search_id(uint id)
		{
			// Linear scan: with duplicates the lowest index wins, and -1 means no match.
			for (int i = 0; i != id_count; i++)
				if (id_list[i] == id)
					return i;

			return -1;

		}

		public int search_str_id(string id)
		{
			for (int i = 0; i != str_id_count; i++)
				if (str_id_list[i] == id)
					return i;

			return -1;

		}


		public int search_name(string name)
		{
			for (int i = 0; i != name_count; i++)
				if (name_list[i] == name)
					return i;

			return -1;

		}

		public uint get_id_by_name(string name)
		{
			int i = search_name(name);
			if (i != -1)
				return id_list[i];
			// Here i is -1, and casting it to uint gives 4294967295, the same uint.MaxValue that
			// get_id returns out of range.
			return (uint)i;
		}

		public string get_name_by_id(uint id)
		{
			int i = search_id(id);
			if (i != -1)
				return name_list[i];
			return "";
		}

		public int get_id_count()
		{
			return (id_count);
		}


	}
}
