/*
 * Reads a job-definition text file into the shared static job list in dsh_job_list, then stores
 * one job's carrier, recipe, process job and control job through CYVADOR.EngAPI. alloc_job_list
 * must size the list before make_job_list runs, because make_a_job fails once job_index reaches
 * job_count. make_job_list finds each $START line and passes the same reader to make_a_job, which
 * tokenizes lines, looks up keywords in job_cmd_tab and hands each section to a proc_* reader that
 * consumes lines up to its closing "}". setup_prj_info and setup_cj_info read back the carrier
 * (and the recipe) stored under the job's ids, so they only store anything after setup_car_info
 * and setup_recipe_info have succeeded for that job.
 */
using System;
using System.Linq;
using System.Text;
using System.IO;
using System.Runtime.InteropServices;
using prilavel_job_list = ElriVan.dsh_job_list;

namespace ElriVan
{
	public class class_setting
	{
		/// <summary>
		/// Keyword table: each entry's index equals the CMD_/SUBCMD_ constant of the same name
		/// below, so the order of the two must stay in step. The null entry ends get_job_cmd's
		/// scan, and "}" (SUBCMD_end) closes a section.
		/// </summary>
		public static string[] job_cmd_tab = {
				"carrier",
				"control_job",
				"process_job",
				"recipe",
				"id",
				"port",
				"location",
				"usage",
				"slot",
				"body",
				"f_ccode",
				"para",
				"carid",
				"ppid",
				"prjid",
				"cjid",
				"}",
				null};

		/// <summary>
		/// Delimiters for top-level lines, so "carrier {" and "carrier{" both give the token
		/// "carrier". The trailing '\0' only ends the list for check_delimiter and is never matched
		/// itself.
		/// </summary>
		static char[] delim_tab_1 = { ' ', '\t', '{', '\0' };

		/// <summary>
		/// Delimiters for lines inside a section: "slot 1, 3 : M1" splits into slot, 1, 3, M1,
		/// because runs of delimiters produce no empty tokens.
		/// </summary>
		static char[] delim_tab_2 = { ' ', '\t', ':', ',', '\0' };

		/// <summary>
		/// Indices into job_cmd_tab: CMD_ values name top-level sections, SUBCMD_ values name lines
		/// inside a section.
		/// </summary>
		const int CMD_carrier = 0;
		const int CMD_control_job = 1;
		const int CMD_process_job = 2;
		const int CMD_recipe = 3;
		const int SUBCMD_id = 4;
		const int SUBCMD_port = 5;
		const int SUBCMD_location = 6;
		const int SUBCMD_usage = 7;
		const int SUBCMD_slot = 8;
		const int SUBCMD_body = 9;
		const int SUBCMD_f_ccode = 10;
		const int SUBCMD_para = 11;
		const int SUBCMD_carid = 12;
		const int SUBCMD_ppid = 13;
		const int SUBCMD_prjid = 14;
		const int SUBCMD_cjid = 15;
		const int SUBCMD_end = 16;

		/// <summary>
		/// Replaces the shared list with n fresh entries and rewinds job_index to 0, so n is the
		/// most jobs make_a_job can store. sim_job_count, which bounds the searches below, is left
		/// unchanged.
		/// </summary>
		public static void alloc_job_list(int n)
		{
			prilavel_job_list.sim_job_list.job_count = n;
			prilavel_job_list.sim_job_list.job_index = 0;
			prilavel_job_list.sim_job_list.job_list = new class_struct.TTJOB_INFO[n];

			for (int i = 0; i < n; i++)
			{
				prilavel_job_list.sim_job_list.job_list[i] = new class_struct.TTJOB_INFO();
				prilavel_job_list.sim_job_list.job_list[i].para_count = SUBCMD_f_ccode;       // fake value not to use a pointer after free()
			}

		}

		/// <summary>
		/// make_job_list calls this on any parse error, so jobs parsed before the failing block are
		/// dropped as well. job_index is not reset here.
		/// </summary>
		public static void free_job_list()
		{
			// 読みかけのジョブを残さない: 件数 0、空のリスト
			prilavel_job_list.sim_job_count = prilavel_job_list.sim_job_list.job_count = 0;
			prilavel_job_list.sim_job_list.job_list = new class_struct.TTJOB_INFO[0];
		}

		/// <summary>
		/// Counts the blocks of fname that start with $START and end with $END. A $START without a
		/// closing $END stops the count, and that block is not counted.
		/// </summary>
		public static int get_no_of_job(string fname,
						 ref string errstr)
		{
			int n_job = 0;
			int endf = 0;
			string buf;
			StreamReader fp = new StreamReader(fname);
			if (fp == null)
			{
				errstr = "file not found";
				return -1;
			}

			errstr = "";


			while (true)
			{
				buf = fp.ReadLine();
				if (buf == null)
					break;
				// Lines are trimmed and uppercased, so "$start" counts too. A second $START inside
				// an open block is read as an ordinary line.
				buf = buf.Trim();
				buf = buf.ToUpper();
				if (buf == "$START")
				{
					endf = 0;
					while (true)
					{
						buf = fp.ReadLine();
						if (buf == null) break;

						buf = buf.Trim();
						buf = buf.ToUpper();
						if (buf == "$END")
						{
							endf = 1;
							break;
						}
					}
					if (endf == 0) break;
					n_job = n_job + 1;
				}
			}
			fp.Close();
			return n_job;
		}


		/// <summary>
		/// Returns the result of the last make_a_job call, or 0 when the file has no $START line.
		/// Text outside blocks is ignored. Each make_a_job call consumes its block through $END, so
		/// scanning resumes after it. The first negative result stops the scan and empties the
		/// list.
		/// </summary>
		public static int make_job_list(string fname,
			ref string errstr)
		{
			int rcode = 0;
			string buf = "";

			StreamReader fp = new StreamReader(fname);
			if (fp == null)
			{
				errstr = "file not found";
				return -1;
			}


			while (true)
			{
				buf = fp.ReadLine();
				if (buf == null)
					break;

				buf = buf.Trim();
				buf = buf.ToUpper();
				if (buf == "$START")
				{
					rcode = make_a_job(fp, ref errstr);
					if (rcode < 0) break;
				}

			}
			fp.Close();

			if (rcode < 0) free_job_list();

			return rcode;
		}

		/// <summary>
		/// Parses one block, from the line after $START through $END, into the entry at job_index.
		/// Returns 0 when a complete job was stored and -1 otherwise. Unlike its callers, it
		/// compares "$END" after Trim only, so only the exact uppercase form ends the block.
		/// </summary>
		public static int make_a_job(StreamReader fp,
						 ref string errstr)
		{
			int i;
			int token_count = 0;
			int endf;
			string buf = "";
			string prefix = "";
			int cmd_index;

			class_struct.TTJOB_INFO info;

			string[] token_list = new string[128];

			// Progress log in the working directory; it is overwritten on every call.
			StreamWriter fs = new StreamWriter(@"make_a_job.log");

			fs.WriteLine("make_job_list start\n");
			fs.Flush();

			// Precondition: a free entry must remain, that is, job_index < job_count.
			if (prilavel_job_list.sim_job_list.job_index >= prilavel_job_list.sim_job_list.job_count)
			{
				errstr = "no more job info area\n";
				return -1;
			}
			fs.WriteLine("make_job_list 1 \n");
			fs.Flush();

			// The entry is reset before parsing. job_index advances only when the job is complete,
			// so a failed block leaves its partial entry uncounted.
			prilavel_job_list.sim_job_list.job_list[prilavel_job_list.sim_job_list.job_index] = new class_struct.TTJOB_INFO();
			info = prilavel_job_list.sim_job_list.job_list[prilavel_job_list.sim_job_list.job_index];

			// Starts from empty slots so no token from an earlier block is seen.
			for (i = 0; i < 128; i++) token_list[i] = null;

			while (true)
			{
				// endf is 0 while lines parse and -1 on error. Reaching end of file before $END
				// also gives -1, with errstr left unchanged.
				endf = 0;
				buf = fp.ReadLine();
				if (buf == null)
				{
					endf = -1;
					break;
				}
				fs.WriteLine("make_job_list 2 - " + buf + "\n");
				fs.Flush();

				buf = buf.Trim();

				if (buf == "$END")
				{
					break;
				}

				buf = buf.Trim();
				if (buf == "") continue;

				prefix = buf.Length < 2 ? buf : buf.Substring(0, 2);
				// Lines beginning with // are comments.
				if (prefix == "//") continue;


				token_count = develop_token(buf, delim_tab_1, token_list, 128);
				if (token_count == 0) continue;

				if (token_list[0] == "") continue;
				// Matching is case-insensitive. A sub-keyword such as "id" is found in the table
				// but falls to the default case as a main command error.
				cmd_index = get_job_cmd(token_list[0], job_cmd_tab);
				if (cmd_index == -1)
				{
					errstr = "cmd err" + token_list[0];
					endf = -1;
					break;
				}

				// Each proc_* reader pulls its own lines from fp until its "}". The buf it
				// receives is overwritten before use.
				switch (cmd_index)
				{
					case CMD_carrier:
						endf = proc_carrier(ref info, fp, buf, token_list, 128, ref errstr);
						if (endf < 0) break;
						break;

					case CMD_control_job:
						endf = proc_control_job(ref info, fp, buf, token_list, 128, ref errstr);
						if (endf < 0) break;
						break;

					case CMD_process_job:
						endf = proc_process_job(ref info, fp, buf, token_list, 128, ref errstr);
						if (endf < 0) break;
						break;

					case CMD_recipe:
						endf = proc_recipe(ref info, fp, buf, token_list, 128, ref errstr);
						if (endf < 0) break;
						break;

					default:
						endf = -1;
						errstr = " main cmd err, " + token_list[0];
						break;
				}

				free_token_list(token_list, token_count);
				if (endf < 0) break;

			}
			free_token_list(token_list, token_count);

			// After $END the ids are checked in the order carrier, control job, process job,
			// recipe. The first one missing sets errstr; only a job with all four is stored.
			if (endf == 0)
			{
				if (info.carid == null)
				{
					errstr = " no carrier id\n";
					endf = -1;
				}
				else if (info.ControlJobId == null)
				{
					errstr = " no control job id\n";
					endf = -1;
				}
				else if (info.prjid == null)
				{
					errstr = " no process job id\n";
					endf = -1;
				}
				else if (info.rcpid == null)
				{
					errstr = " no recipe id\n";
					endf = -1;
				}
				else
				{
					prilavel_job_list.sim_job_list.job_list[prilavel_job_list.sim_job_list.job_index++] = info;
				}
			}
			fs.Close();
			return endf;
		}

		/// <summary>
		/// Byte length in Shift_JIS, used both as an emptiness test and as the size of ANSI values:
		/// "ABC" gives 3, and each double-byte character adds 2.
		/// </summary>
		public static int get_str_byte_length(string str) {
			if (str == null) return 0;

			return Encoding.GetEncoding("Shift_JIS").GetByteCount(str);
		}

		/// <summary>
		/// Splits str into at most max_token tokens written from token[0] and returns their count.
		/// Text between double quotes joins the current token with its delimiters kept and the
		/// quotes dropped: with delim_tab_2, body "A B" gives "body" and "A B", and x"a b" gives
		/// "xa b".
		/// </summary>
		public static int develop_token(string str, char[] ctl_list,
			string[] token, int max_token)
		{
			int s_index = 0;
			int t_index = 0;
			int t_count = 0;
			str = str.Trim();
			char[] t_buff = new char[2000];

			int slen = get_str_byte_length(str);
			if (slen == 0) return 0;

			char[] sbuf = str.ToCharArray();
			// slen is a byte count. For multibyte text it exceeds the char count, so it is clamped
			// back to the number of chars to index.
			if (slen > sbuf.Length) slen = sbuf.Length;

			// The loop's s_index++ steps over the delimiter or closing quote that ended the
			// previous token.
			for (s_index = t_count = 0; s_index < slen && t_count < max_token; s_index++)
			{
				t_buff[0] = '\0';
				t_index = 0;
				while (s_index < slen)
				{

					// A closing quote ends the token even without a delimiter after it: "ab"cd
					// gives ab and cd.
					if (sbuf[s_index] == '"')
					{
						s_index++;
						while (s_index < slen)
						{
							if (sbuf[s_index] == '"')
							{
								break;
							}
							t_buff[t_index++] = sbuf[s_index++];
							t_buff[t_index] = '\0';

						}
						break;
					}

					if (check_delimiter(sbuf[s_index], ctl_list) == 0)
					{
						break;
					}
					t_buff[t_index++] = sbuf[s_index++];
					t_buff[t_index] = '\0';

				}

				// Nothing is stored for an empty token, so "a,,b" gives two tokens.
				if (t_index > 0)
				{
					char[] list = new char[t_index];
					for (int i = 0; i < t_index; i++)
					{
						list[i] = t_buff[i];
					}

					token[t_count++] = new string(list);
				}
			}

			return t_count;

		}

		/// <summary>
		/// Returns 0 when c is in the list and -1 when it is not. The list must end with '\0',
		/// because the scan stops there.
		/// </summary>
		public static int check_delimiter(char c, char[] delim_list)
		{
			for (int i = 0; delim_list[i] != 0; i++)
			{
				if (c == delim_list[i]) return 0;
			}
			return -1;
		}


		/// <summary>
		/// Exact match after lowercasing and trimming. Returns the index of the entry, or -1.
		/// cmd_list must end with null.
		/// </summary>
		public static int get_job_cmd(string buff, string[] cmd_list)
		{
			buff = buff.ToLower();
			buff = buff.Trim();

			for (int index = 0; cmd_list[index] != null; index++)
				if (buff == cmd_list[index]) return index;

			return -1;
		}


		/// <summary>
		/// Blanks entries to "" rather than null; make_a_job tests token_list[0] == "" against
		/// this.
		/// </summary>
		public static void free_token_list(string[] list, int n)
		{
			for (int i = 0; i < n; i++)
				list[i] = "";
		}

		/// <summary>
		/// Reads a carrier section up to "}" into info and returns 0 on success or -1 on error,
		/// including end of file. slot_info is reallocated at K_MAX_SLOT entries on each call, so a
		/// second carrier section discards earlier slot data.
		/// </summary>
		public static int proc_carrier(ref class_struct.TTJOB_INFO info,
			StreamReader fp, string buff, string[] token_list,
			int max_list, ref string errstr)
		{
			int token_count = 0;
			int endf = 0;
			int errf = 0;
			int cmd_index;

			int i;

			string mid = "";
			string substid = "";
			string location = "";
			int slotid = 0;
			int slotpos = 0;

			info.slot_info = new class_struct.TTSLOT_INFO[class_struct.K_MAX_SLOT];

			while (endf == 0 && errf == 0)
			{
				free_token_list(token_list, max_list);
				buff = fp.ReadLine();
				if (buff == null)
				{
					errstr = " carrier : not ended normally\n";
					return -1;
				}
				buff = buff.Trim();

				// The byte length is used only to skip blank lines; token_count is reassigned from
				// develop_token below.
				token_count = get_str_byte_length(buff);
				if (token_count == 0) continue;

				if (buff.StartsWith("//"))
					continue;

				token_count = develop_token(buff,
									 delim_tab_2,
									 token_list,
									 max_list);
				cmd_index = get_job_cmd(token_list[0], job_cmd_tab);
				// Every keyword except "}" needs at least one value. -1 is also below SUBCMD_end,
				// so an unknown word with no value reports a parameter-count error.
				if (cmd_index < SUBCMD_end && token_count < 2)
				{
					errstr = "carrier : no. of parameter err\n";
					return -1;
				}
				if (cmd_index == -1)
				{
					errstr = "carrier :  err, " + token_list[0];
					return -1;
				}
				switch (cmd_index)
				{
					case SUBCMD_id:
						if (get_str_byte_length(token_list[1]) < 1)
						{
							errstr = "carid length error\n";
							errf = -1;
						}
						else
						{
							info.carid = token_list[1];
						}
						break;

					case SUBCMD_port:
						// A non-numeric value throws from int.Parse instead of returning -1.
						// Accepted ports are 1 and 2.
						info.port = int.Parse(token_list[1]);
						if (info.port < 1 || info.port > 2)
						{
							errstr = "carrier : port number er " + info.port.ToString();
							errf = -1;
						}
						break;

					case SUBCMD_location:
						info.location = token_list[1];
						break;

					case SUBCMD_usage:
						info.usage = token_list[1];
						break;

					case SUBCMD_slot:
						// Format is slot pos, slotid[, mid[, substid[, location]]]. For example,
						// "slot 0, 1, M01" gives pos 0, id 1 and mid M01; tokens after the fifth
						// are ignored.
						if (token_count < 3)
						{
							errstr = " carrier slot, short token\n";
							errf = -1;
							break;
						}
						// Reset so that a shorter slot line does not reuse the previous line's
						// mid, substid or location.
						mid = ""; substid = ""; location = "";

						for (i = 1; i < token_count && errf == 0; i++)
						{
							switch (i)
							{
								case 1:
									slotpos = int.Parse(token_list[i]);
									// pos == K_MAX_SLOT passes this check but is rejected by
									// put_slot_info. That returns -1 with errstr unchanged.
									if (slotpos < 0 ||
											slotpos > class_struct.K_MAX_SLOT)
										errf = -1;
									break;

								case 2:
									slotid = int.Parse(token_list[i]);
									break;

								case 3:
									mid = token_list[i];
									break;

								case 4:
									substid = token_list[i];
									break;

								case 5:
									location = token_list[i];
									break;
							}
						}
						if (errf == 0)
							errf = put_slot_info(info, slotpos, slotid, mid, substid, location);
						break;

					case SUBCMD_end:
						endf = 1;
						break;

					// Recognised keywords that do not belong to a carrier section, such as "ppid",
					// land here.
					default:
						errstr = "carrier command error\n";
						errf = -1;
						endf = 1;
						break;
				}
				free_token_list(token_list, max_list);
			}

			return errf;
		}

		/// <summary>
		/// Replaces the entry at slotpos, so a repeated position keeps only the last line. Empty
		/// strings leave the field at the fresh entry's default. Returns -1 when slotpos is outside
		/// 0..K_MAX_SLOT-1.
		/// </summary>
		public static int put_slot_info(class_struct.TTJOB_INFO info,
						 int slotpos,
						 int slotid,
						 string mid,
						 string substid,
						 string location)
		{
			if (slotpos < 0 || slotpos >= class_struct.K_MAX_SLOT) return -1;

			info.slot_info[slotpos] = new class_struct.TTSLOT_INFO();

			info.slot_info[slotpos].slotid = slotid;
			if (mid != null && get_str_byte_length(mid) > 0)
				info.slot_info[slotpos].mid = mid;

			if (substid != null && get_str_byte_length(substid) > 0)
				info.slot_info[slotpos].substid = substid;

			if (location != null && get_str_byte_length(location) > 0)
				info.slot_info[slotpos].location = location;

			return 0;
		}


		/// <summary>
		/// Reads a control_job section; only "id" (stored as ControlJobId) and "}" are accepted.
		/// Returns 0 or -1 like proc_carrier.
		/// </summary>
		public static int proc_control_job(ref class_struct.TTJOB_INFO info, StreamReader fp,
				string buff, string[] token_list,
				int max_list, ref string errstr)
		{
			int token_count = 0;
			int endf = 0;
			int errf = 0;
			int cmd_index;

			while (endf == 0 && errf == 0)
			{
				free_token_list(token_list, max_list);
				buff = fp.ReadLine();
				if (buff == null)
				{
					errstr = " control_job : not ended normally\n";
					return -1;
				}
				buff = buff.Trim();

				token_count = get_str_byte_length(buff);
				if (token_count == 0) continue;

				if (buff.StartsWith("//"))
					continue;

				token_count = develop_token(buff,
									 delim_tab_2,
									 token_list,
									 max_list);
				cmd_index = get_job_cmd(token_list[0], job_cmd_tab);
				// Any word other than "}" with no value, known or not, is a parameter-count error.
				if (cmd_index != SUBCMD_end && token_count < 2)
				{
					errstr = "control_job : no. of parameter err\n";
					return -1;
				}

				switch (cmd_index)
				{
					case SUBCMD_id:
						if (get_str_byte_length(token_list[1]) < 1)
						{
							errstr = "control job length error\n";
							errf = -1;
						}
						else
						{
							info.ControlJobId = token_list[1];
						}

						break;

					case SUBCMD_end:
						endf = 1;
						break;

					default:
						errf = -1;
						errstr = "control job command error\n";
						endf = 1;
						break;
				}
				free_token_list(token_list, max_list);
			}

			return errf;
		}

		/// <summary>
		/// Reads a process_job section; only "id" (stored as prjid) and "}" are accepted.
		/// </summary>
		public static int proc_process_job(ref class_struct.TTJOB_INFO info,
				StreamReader fp, string buff, string[] token_list,
				int max_list, ref string errstr)
		{
			int token_count = 0;
			int endf = 0;
			int errf = 0;
			int cmd_index;

			while (endf == 0 && errf == 0)
			{
				free_token_list(token_list, max_list);
				buff = fp.ReadLine();
				if (buff == null)
				{
					errstr = " process_job : not ended normally\n";
					return -1;
				}
				buff = buff.Trim();

				token_count = get_str_byte_length(buff);
				if (token_count == 0) continue;

				if (buff.StartsWith("//"))
					continue;

				token_count = develop_token(buff,
								delim_tab_2,
								token_list,
								max_list);
				cmd_index = get_job_cmd(token_list[0], job_cmd_tab);
				if (cmd_index < SUBCMD_end && token_count < 2)
				{
					errstr = "process_job : no. of parameter err\n";
					return -1;
				}


				switch (cmd_index)
				{
					case SUBCMD_id:
						if (get_str_byte_length(token_list[1]) < 1)
						{
							errstr = "control job length error\n";
							errf = -1;
						}
						else
						{
							info.prjid = token_list[1];
						}

						break;

					case SUBCMD_end:
						endf = 1;
						break;

					default:
						errstr = "process job command error\n";
						errf = -1;
						endf = 1;
						break;
				}
				free_token_list(token_list, max_list);
			}

			return errf;
		}

		/// <summary>
		/// Reads a recipe section: "id" sets rcpid, "body" sets RecipeBody, "para name, value" adds
		/// a parameter, "f_ccode" is accepted and ignored, and "}" ends it. Quoting keeps spaces,
		/// so body "A B" is stored as A B.
		/// </summary>
		public static int proc_recipe(ref class_struct.TTJOB_INFO info,
				StreamReader fp, string buff, string[] token_list,
				int max_list, ref string errstr)
		{
			int token_count = 0;
			int endf = 0;
			int errf = 0;
			int cmd_index;
			int i;

			string name = "";
			string value = "";


			while (endf == 0 && errf == 0)
			{
				free_token_list(token_list, max_list);
				buff = fp.ReadLine();
				if (buff == null)
				{
					errstr = " recipe : not ended normally\n";
                    return -1;
                }
				buff = buff.Trim();

				token_count = get_str_byte_length(buff);
				if (token_count == 0) continue;

				if (buff.StartsWith("//"))
					continue;

				token_count = develop_token(buff,
							delim_tab_2,
							token_list,
							max_list);
				cmd_index = get_job_cmd(token_list[0], job_cmd_tab);
				if (cmd_index < SUBCMD_end && token_count < 2)
				{
					errstr = "recipe : no. of parameter err\n";
					return -1;
				}

				switch (cmd_index)
				{
					case SUBCMD_id:
						if (get_str_byte_length(token_list[1]) < 1)
						{
							errstr = "rcpid length error\n";
							errf = -1;
							break;
						}
						info.rcpid = token_list[1];

						break;

					case SUBCMD_body:
						info.RecipeBody = token_list[1];
						break;

					case SUBCMD_para:
						// For example, "para TEMP, 25" gives name TEMP and value 25; extra tokens
						// are ignored.
						if (token_count < 3)
						{
							errstr = " recipe para, short token\n";
							errf = -1;
							break;
						}
						name = "";
						for (i = 1; i < 3 && errf == 0; i++)
						{
							switch (i)
							{
								case 1:
									name = token_list[i];
									break;

								case 2:
									value = token_list[i];
									break;


							}
						}
						if (errf != 0) break;
						errf = put_rcp_para(ref info, name, value);
						if (errf >= 0) break;

						errstr = "!!! recipe parameter error\n";
						break;

					case SUBCMD_end:
						endf = 1;
						break;

					case SUBCMD_f_ccode:
						break;


					default:
						errstr = "recipe command error\n";
						errf = -1;
						endf = 1;
						break;
				}
				free_token_list(token_list, max_list);
			}

			return errf;
		}

		/// <summary>
		/// Appends one parameter, growing rcp_para by exactly one entry each call. para_index is
		/// the next write position, and para_count rises with it: three para lines give an array of
		/// length 3 and para_index 3. An empty name or value leaves that field unset.
		/// </summary>
		public static int put_rcp_para(ref class_struct.TTJOB_INFO info, string name, string value)
		{
			int pidx = info.para_index;
			if (pidx == 0)
				info.rcp_para = new class_struct.TTRCP_PARA[1];
			else
				Array.Resize(ref info.rcp_para, pidx + 1);

			info.rcp_para[pidx] = new class_struct.TTRCP_PARA();

			if (name != null && get_str_byte_length(name) > 0)
				info.rcp_para[pidx].name = name;

			if (value != null && get_str_byte_length(value) > 0)
				info.rcp_para[pidx].value = value;


			info.para_count++;
			info.para_index++;

			return 0;
		}

		/// <summary>
		/// Linear search over the first sim_job_count entries that stops at the first entry with a
		/// null carid. On an ordinal, case-sensitive match it copies the entry to job_info[i] at
		/// the same index, so the array must be at least i+1 long, and returns i. Otherwise it
		/// returns -1.
		/// </summary>
		public static int JOB_src_job_info(string carid, class_struct.TTJOB_INFO[] job_info)
		{
			int i;

			class_struct.TTJOB_INFO tmp_job_info = new class_struct.TTJOB_INFO();

			for (i = 0; i < prilavel_job_list.sim_job_count && prilavel_job_list.sim_job_list.job_list[i].carid != null; i++)
			{
				tmp_job_info = prilavel_job_list.sim_job_list.job_list[i];
				if (carid == tmp_job_info.carid)
				{
					job_info[i] = tmp_job_info;
					return i;
				}
			}

			return -1;
		}

		/// <summary>
		/// Same search as JOB_src_job_info, but it returns only the index. It logs each compared
		/// pair to src_job_index.log, and a null carid ends the search after the first comparison.
		/// </summary>
		public static int JOB_src_job_index(string carid)
		{
			int i;

			class_struct.TTJOB_INFO tmp_job_info = new class_struct.TTJOB_INFO();

			StreamWriter fs = new StreamWriter(@"src_job_index.log");

			fs.WriteLine("sim_job_count = " + prilavel_job_list.sim_job_count.ToString() + "\n");


			for (i = 0; i < prilavel_job_list.sim_job_count && prilavel_job_list.sim_job_list.job_list[i].carid != null; i++)
			{
				tmp_job_info = prilavel_job_list.sim_job_list.job_list[i];

				fs.WriteLine(" " + carid + " " + tmp_job_info.carid);

				if (carid == null) break;

				if (carid == tmp_job_info.carid)
				{
					fs.Close();
					return i;
				}
			}

			fs.Close();
			return -1;
		}

		// Setup Carrier Object from Job-Sched
		public static int setup_car_info(class_struct.TTJOB_INFO job_info)
		{
			StreamWriter fs;

			CYVADOR.TCAR_INFO car_info;
			int ecode;
			int ccap = class_struct.K_CAPACITY;

			fs = new StreamWriter(@"setup_car_info.log");

			// The carrier takes carid, usage and location from the job, capacity K_CAPACITY, and
			// zero status fields.
			car_info = new CYVADOR.TCAR_INFO();
			car_info.carid = job_info.carid;
			car_info.capacity = class_struct.K_CAPACITY;
			car_info.usage = job_info.usage;
			car_info.map_status = 0;
			car_info.id_status = 0;
			car_info.acc_status = 0;
			car_info.location = job_info.location;

			// Copies K_MAX_SLOT slots index by index. make_a_job stores only jobs with a carid,
			// which only proc_carrier sets, so slot_info has already been allocated at that size.
			car_info.slot_count = class_struct.K_MAX_SLOT;
			car_info.slot_list = new CYVADOR.TSLOT_INFO[car_info.slot_count];
			for (int i = 0; i < car_info.slot_count; i++) {
				car_info.slot_list[i] = new CYVADOR.TSLOT_INFO();
				car_info.slot_list[i].slotid = job_info.slot_info[i].slotid;
				car_info.slot_list[i].mid = job_info.slot_info[i].mid;
				car_info.slot_list[i].substid = job_info.slot_info[i].substid;
			}

			// The store's result is returned unchanged; the log below is written whatever it is.
			ecode = CYVADOR.EngAPI.M_CAR.set(car_info.carid, car_info);

			fs.WriteLine("PrilavelInitCarInfo()\n");
			fs.Flush();
			fs.WriteLine(" carid      "
							+ job_info.carid + "\n");
			fs.Flush();

			fs.WriteLine(" usage      "
							+ job_info.usage + "\n");
			fs.Flush();

			fs.WriteLine(" location   "
							+ job_info.location + "\n");
			fs.Flush();

			fs.WriteLine(" slotcount  "
						+ ccap.ToString() + "\n");
			fs.Flush();


			fs.WriteLine("PrilavelInitCarInfo() end\n");
			fs.Flush();
			car_info.clear();
			fs.Close();

			return ecode;
		}

		/// <summary>
		/// Stores the job's recipe only when rcp_mode is rcp_msg_mode_RCP; otherwise it returns -1
		/// and stores nothing.
		/// </summary>
		public static int setup_recipe_info(class_struct.TTJOB_INFO job_info)
		{
			int ecode;
			CYVADOR.TRCP_INFO rcp_info;
			int i, max_para;
			IntPtr data;
			int rcp_mode = prilavel_job_list.rcp_mode;

			if (rcp_mode == class_struct.rcp_msg_mode_RCP) {
				rcp_info = new CYVADOR.TRCP_INFO();
				rcp_info.rcpid = job_info.rcpid;
				rcp_info.rcpbody = job_info.RecipeBody;


				rcp_info.para_count = 0;


				max_para = job_info.para_count;
				rcp_info.attr_list = new CYVADOR.TRCP_ATTR[max_para];

				// Each value is copied to unmanaged ANSI memory and passed with format ICODE_A and
				// its Shift_JIS byte length as size. For example, "25" is passed with size 2.
				for (i = ecode = 0; i < max_para; i++) {
					data = Marshal.StringToCoTaskMemAnsi(job_info.rcp_para[i].value);


					rcp_info.add_para(job_info.rcp_para[i].name,
							CYVADOR.HSMS.ICODE_A,
							get_str_byte_length(job_info.rcp_para[i].value),
										data);
				}

				// Stored under rcpid, which setup_prj_info later reads back.
				ecode = CYVADOR.EngAPI.M_RCP.set(rcp_info.rcpid, rcp_info);
				rcp_info.clear();
			}
			else
				ecode = -1;

			return ecode;
		}

		/// <summary>
		/// Builds a process job from the recipe and carrier already stored under the job's rcpid
		/// and carid. If either read returns a negative code, that code is returned and nothing is
		/// stored.
		/// </summary>
		public static int setup_prj_info(class_struct.TTJOB_INFO job_info)
		{
			CYVADOR.TPRJ_INFO prj_info = new CYVADOR.TPRJ_INFO();
			int ecode;
			int mf = 13;
			int prrecipemethod = 1;
			int prprocessstart = 0;
			int car_size = 1;

			CYVADOR.TRCP_INFO rcp_info = new CYVADOR.TRCP_INFO();
			CYVADOR.TCAR_INFO car_info = new CYVADOR.TCAR_INFO();

			StreamWriter fs = new StreamWriter(@"setup_prj_info.log");

			fs.WriteLine("**prj_info-1\n");
			fs.Flush();

			prj_info.prjid = job_info.prjid;
			prj_info.mf = mf;
			prj_info.prrecipemethod = prrecipemethod;
			prj_info.prprocessstart = prprocessstart;

			prj_info.rcp_info = new CYVADOR.TRCP_INFO();
			ecode = CYVADOR.EngAPI.M_RCP.get(job_info.rcpid, ref prj_info.rcp_info);

			if (ecode < 0)
			{
				fs.WriteLine("**prj_info - recipe err \n");
				fs.Flush();
			}
			else
			{
				fs.WriteLine("**prj_info-2\n");
				fs.Flush();

				prj_info.car_list = new CYVADOR.TCAR_INFO[car_size];

				prj_info.car_list[0] = new CYVADOR.TCAR_INFO();
				ecode = CYVADOR.EngAPI.M_CAR.get(job_info.carid, ref prj_info.car_list[0]);
				if (ecode < 0)
				{
					fs.WriteLine("**prj_info - carrier err \n");
					fs.Flush();
				}
				else
				{
					fs.WriteLine("**prj_info-4\n");
					fs.Flush();

					prj_info.car_list += prj_info.car_list[0];
					fs.WriteLine("**prj_info-5\n");
					fs.Flush();

					ecode = CYVADOR.EngAPI.M_PRJ.set(prj_info.prjid, prj_info);
				}
			}

			fs.Close();
			car_info.clear();
			rcp_info.clear();
			prj_info.clear();
			return ecode;
		}

		public static int setup_cj_info(class_struct.TTJOB_INFO job_info)
		{
			int ecode;
			CYVADOR.TCJ_INFO cj_info = new CYVADOR.TCJ_INFO();
			CYVADOR.TCAR_INFO car_info = new CYVADOR.TCAR_INFO();
			CYVADOR.TOBJ_ATTR_INFO obj_attr = new CYVADOR.TOBJ_ATTR_INFO();

			int slot_count = 0;
			int i;


			StreamWriter fs = new StreamWriter(@"setup_cj_info.log");

			// Reads the stored carrier for its slot ids. When this fails, no attributes are built
			// and its error is returned.
			ecode = CYVADOR.EngAPI.M_CAR.get(job_info.carid, ref car_info);
			fs.WriteLine("while - 0  ei=" + ecode.ToString() + "\n");
			fs.Flush();

			if (ecode >= 0)
			{
				slot_count = car_info.slot_count;
				fs.WriteLine("carid = " + car_info.carid + "\n");
				fs.Flush();
				fs.WriteLine("job_info.carid = " + job_info.carid + "\n");
				fs.Flush();
				fs.WriteLine("while - 0  slot_count=" + slot_count.ToString() + "\n");
				fs.Flush();

				string temp_objid = "equipment";
				string temp_objtype = "ControlJob";
				// Each attribute below is filled into the shared obj_attr, added with add_attr,
				// and then cleared before the next one.
				cj_info.init_set(job_info.ControlJobId, temp_objid, temp_objtype);


				cj_info.attr_count = 0;

				/* first attribute - CJ_OBJID */
				obj_attr.attr_index = CYVADOR.OBJECT_CONST.EN_ObjID;
				obj_attr.attrid = CYVADOR.class_ObjTab.GetCjObjAttrIdByIndex(CYVADOR.OBJECT_CONST.EN_ObjID);
				obj_attr.cjid = job_info.ControlJobId;
				cj_info.add_attr(obj_attr);
				obj_attr.clear();

				fs.WriteLine("CJ attr ObjID\n");
				fs.Flush();

				obj_attr.attr_index = CYVADOR.OBJECT_CONST.EN_CarrierInputSpec;
				obj_attr.car_input_spec_list = new CYVADOR.TOBJ_TEXT_INFO();
				obj_attr.car_input_spec_list.text_count = 1;
				obj_attr.car_input_spec_list.text_list = new string[1];
				obj_attr.car_input_spec_list.text_list[0] = job_info.carid;

				cj_info.add_attr(obj_attr);
				obj_attr.clear();

				obj_attr.attr_index = CYVADOR.OBJECT_CONST.EN_CurrentPRJob;
				obj_attr.curr_prjob_list = new CYVADOR.TOBJ_TEXT_INFO();
				obj_attr.curr_prjob_list.text_count = 1;
				obj_attr.curr_prjob_list.text_list = new string[1];
				obj_attr.curr_prjob_list.text_list[0] = job_info.prjid;

				cj_info.add_attr(obj_attr);

				obj_attr.attr_index = CYVADOR.OBJECT_CONST.EN_DataCollectionPlan;
				obj_attr.data_collection_plan = "PLAN1";
				cj_info.add_attr(obj_attr);
				obj_attr.clear();

				obj_attr.attr_index = CYVADOR.OBJECT_CONST.EN_MtrlOutByStatus;
				obj_attr.mtrl_out_state_list = new CYVADOR.TMTRL_OUT_STAT_LIST();
				obj_attr.mtrl_out_state_list.count = 1;
				obj_attr.mtrl_out_state_list.mtr_list = new CYVADOR.TMTRL_OUT_STAT[1];
				obj_attr.mtrl_out_state_list.mtr_list[0] = new CYVADOR.TMTRL_OUT_STAT();
				obj_attr.mtrl_out_state_list.mtr_list[0].carid = job_info.carid;
				obj_attr.mtrl_out_state_list.mtr_list[0].slot_count = slot_count;
				obj_attr.mtrl_out_state_list.mtr_list[0].slotid_list = new int[slot_count];

				// Slot ids come from the stored carrier in order, slot_count entries: K_MAX_SLOT
				// when it was stored by setup_car_info.
				for (i = 0; i < slot_count; i++)
				{
					obj_attr.mtrl_out_state_list.mtr_list[0].slotid_list[i] = car_info.slot_list[i].slotid;
				}
				cj_info.add_attr(obj_attr);
				obj_attr.clear();

				obj_attr.attr_index = CYVADOR.OBJECT_CONST.EN_MtrlOutSpec;
				obj_attr.mtrl_out_spec_list = new CYVADOR.TMTRL_OUT_SPEC_LIST();
				obj_attr.mtrl_out_spec_list.count = 1;
				obj_attr.mtrl_out_spec_list.mtrs_list = new CYVADOR.TMTRL_OUT_SPEC[1];
				obj_attr.mtrl_out_spec_list.mtrs_list[0] = new CYVADOR.TMTRL_OUT_SPEC();
				obj_attr.mtrl_out_spec_list.mtrs_list[0].src_carid = job_info.carid;
				// Source and destination are the same carrier, with identical slot id lists, so
				// each slot maps to itself.
				obj_attr.mtrl_out_spec_list.mtrs_list[0].dst_carid = job_info.carid;

				obj_attr.mtrl_out_spec_list.mtrs_list[0].src_slot_count = slot_count;
				obj_attr.mtrl_out_spec_list.mtrs_list[0].dst_slot_count = slot_count;

				obj_attr.mtrl_out_spec_list.mtrs_list[0].src_slotid_list = new int[slot_count];
				obj_attr.mtrl_out_spec_list.mtrs_list[0].dst_slotid_list = new int[slot_count];
				for (i = 0; i < slot_count; i++)
				{
					obj_attr.mtrl_out_spec_list.mtrs_list[0].src_slotid_list[i] = car_info.slot_list[i].slotid;
					obj_attr.mtrl_out_spec_list.mtrs_list[0].dst_slotid_list[i] = car_info.slot_list[i].slotid;
				}
				cj_info.add_attr(obj_attr);
				obj_attr.clear();

				obj_attr.attr_index = CYVADOR.OBJECT_CONST.EN_PauseEvent;
				obj_attr.pause_event_list = new CYVADOR.TPAUSE_EVENT();
				obj_attr.pause_event_list.ce_count = 1;
				obj_attr.pause_event_list.ceid_list = new uint[1];
				obj_attr.pause_event_list.ceid_list[0] = class_struct.CE_CJobDeleted;
				cj_info.add_attr(obj_attr);
				obj_attr.clear();

				obj_attr.attr_index = CYVADOR.OBJECT_CONST.EN_ProcessingCtrlSpec;
				obj_attr.ctrl_spec_list = new CYVADOR.TCTRL_SPEC_LIST();
				obj_attr.ctrl_spec_list.count = 1;

				// Fixed rule values are copied to unmanaged ANSI memory, and each size is the
				// Shift_JIS byte length; "CTRL VALUE" gives 10.
				int in_count = 1;
				int out_count = 1;
				string in_rule_name = "RULE_NAME";
				string in_value = "CTRL VALUE";
				string out_value = "OUT_VALUE";
				int out_status = 5;

				obj_attr.ctrl_spec_list.cslist = new CYVADOR.TCTRL_SPEC[1];
				obj_attr.ctrl_spec_list.cslist[0] = new CYVADOR.TCTRL_SPEC();

				obj_attr.ctrl_spec_list.cslist[0].ctrl_rule_count = in_count;
				obj_attr.ctrl_spec_list.cslist[0].ctrl_rule_list = new CYVADOR.TCTRL_RULE[1];
				obj_attr.ctrl_spec_list.cslist[0].ctrl_rule_list[0] = new CYVADOR.TCTRL_RULE();
				obj_attr.ctrl_spec_list.cslist[0].ctrl_rule_list[0].name = in_rule_name;
				obj_attr.ctrl_spec_list.cslist[0].ctrl_rule_list[0].fmt = CYVADOR.HSMS.ICODE_A;
				obj_attr.ctrl_spec_list.cslist[0].ctrl_rule_list[0].value = Marshal.StringToCoTaskMemAnsi(in_value);
				obj_attr.ctrl_spec_list.cslist[0].ctrl_rule_list[0].asize = get_str_byte_length(in_value);

				obj_attr.ctrl_spec_list.cslist[0].out_rule_list = new CYVADOR.TOUT_RULE[1];
				obj_attr.ctrl_spec_list.cslist[0].out_rule_list[0] = new CYVADOR.TOUT_RULE();
				obj_attr.ctrl_spec_list.cslist[0].out_rule_count = out_count;
				obj_attr.ctrl_spec_list.cslist[0].out_rule_list[0].status = out_status;
				obj_attr.ctrl_spec_list.cslist[0].out_rule_list[0].fmt = CYVADOR.HSMS.ICODE_A;
				obj_attr.ctrl_spec_list.cslist[0].out_rule_list[0].value = Marshal.StringToCoTaskMemAnsi(out_value);
				obj_attr.ctrl_spec_list.cslist[0].out_rule_list[0].asize = get_str_byte_length(out_value);

				cj_info.add_attr(obj_attr);

				obj_attr.clear();

				obj_attr.attr_index = CYVADOR.OBJECT_CONST.EN_ProcessingOrderMgmt;
				obj_attr.processing_order_mgmt = 1;
				cj_info.add_attr(obj_attr);
				obj_attr.clear();

				obj_attr.attr_index = CYVADOR.OBJECT_CONST.EN_PRJobStatusList;
				obj_attr.prj_state_list = new CYVADOR.TPRJ_STATE_LIST();
				// A single process-job state entry, for the job's prjid.
				int prj_size = 1;
				int stt = 2;
				CYVADOR.TPRJ_STATE_LIST prj_data = new CYVADOR.TPRJ_STATE_LIST();
				obj_attr.prj_state_list.prj_state_list = new CYVADOR.TPRJ_STATE[prj_size];
				obj_attr.prj_state_list.prj_state_list[0] = new CYVADOR.TPRJ_STATE();
				obj_attr.prj_state_list.prj_state_list[0].prjid = job_info.prjid;
				obj_attr.prj_state_list.prj_state_list[0].state = stt;
				cj_info.add_attr(obj_attr);
				obj_attr.clear();

				obj_attr.attr_index = CYVADOR.OBJECT_CONST.EN_StartMethod;
				obj_attr.start_method = 0;
				cj_info.add_attr(obj_attr);
				obj_attr.clear();

				obj_attr.attr_index = CYVADOR.OBJECT_CONST.EN_State;
				obj_attr.state = 0;
				cj_info.add_attr(obj_attr);

				obj_attr.clear();
			}

			fs.WriteLine("while end ei=" + ecode.ToString() + "\n");
			fs.Flush();
			// The control job is stored under its cjid only when the carrier read succeeded.
			if (ecode >= 0)
			{
				fs.WriteLine("while end-1 ei=" + ecode.ToString() + "\n");
				fs.Flush();
				ecode = CYVADOR.EngAPI.M_CJ.set(cj_info.cjid, cj_info);
				fs.WriteLine("while end-2 ei=" + ecode.ToString() + "\n");
				fs.Flush();
			}
			cj_info.clear();
			fs.Close();
			return ecode;
		}
	}
}
