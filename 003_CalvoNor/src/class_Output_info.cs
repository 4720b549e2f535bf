/*
 * Dumps the equipment definitions held by EngAPI into one text file, using a def_xx name{ ... }
 * block per item. DshWriteEqInfo opens the file, writes a dashed title line, then calls the ten
 * section writers in a fixed order (EC, SV, DV, CE, RP, AL, PP, FPP, RCP, TRACE) and closes the
 * writer. Each section writer prints a dashed header and fills a shared static id buffer from its
 * module's get_id_list. It then fetches each item's info by id and prints its attributes; EC, SV
 * and DV share output_v_info for their attribute bodies. The numeric-id sections reuse id_list and
 * the string-id sections reuse aid_list, so the buffers hold only the current section's ids and
 * calls must not overlap.
 */
using System;
using CYVADOR;
using System.IO;

namespace CalvoNor
{
    public class class_Output_info
    {
        private const string pad = "       ";
        /// <summary>
        /// Column that id lines are padded to before their trailing // comment. PadRight adds
        /// nothing when the text is already this long, so a long line gets the comment appended
        /// directly.
        /// </summary>
        private static int indent = 50;
        /// <summary>
        /// Width of every dashed header. "//----- EC - Equipment Constant " is 32 characters, so
        /// PadRight(78, '-') appends 46 dashes.
        /// </summary>
        private static int LSIZE = 78;
        /// <summary>
        /// Capacity of both id buffers and the capacity argument passed to every get_id_list call.
        /// </summary>
        private static int MAX_SIZE = 1024;
        /// <summary>
        /// Shared buffer for numeric ids. Each numeric section overwrites it through get_id_list
        /// and reads only the first res entries, so ids left from an earlier section beyond that
        /// count are not read.
        /// </summary>
        private static uint[] id_list = new uint[MAX_SIZE];
        /// <summary>
        /// Set by DshWriteEqInfo. The section writers take a parameter of the same name that hides
        /// this field, so they write to whichever writer they are passed.
        /// </summary>
        private static StreamWriter strmW;
        private static string curr_dir;

        /// <summary>
        /// Holds the string identifiers (PP, FPP, RCP, TRACE); it has MAX_SIZE (1024) slots, matching
        /// the capacity passed to get_id_list.
        /// </summary>
        private static string[] aid_list = new string[MAX_SIZE];

        /// <summary>
        /// Returns 0 once every section is written. The StreamWriter(string) constructor creates
        /// the file at sfile or overwrites an existing one.
        /// </summary>
        public static int DshWriteEqInfo(string sfile)
        {
            curr_dir = Directory.GetCurrentDirectory();
            // open file for client equipment
            strmW = new StreamWriter(sfile);
            // writeout  EC, SV, DV, CE, RP, AL, PP, FPP, RCP, TRACE
            string str_file = "//----- " + sfile;
            // The appended "\n" plus WriteLine's own line end leaves a blank line after the title;
            // every section header follows the same pattern.
            str_file = str_file.PadRight(LSIZE, '-') + "\n";
            strmW.WriteLine(str_file);
 
            // The call order fixes the section order in the file. Each writer refills the id
            // buffer it uses, so none relies on what an earlier writer left there.
            write_EC(strmW);
            write_SV(strmW);
            write_DV(strmW);
            write_CE(strmW);
            write_RP(strmW);
            write_AL(strmW);
            write_PP(strmW);
            write_FPP(strmW);
            write_RCP(strmW);
            write_TRACE(strmW);
            // close file
            strmW.Close();
            return 0;
        }
        // -----------------------------------------------------------
        // write EC Information to strmW
        // -----------------------------------------------------------
        public static int write_EC( StreamWriter strmW)
        {
            string line;
            TV_INFO vinfo = new TV_INFO();

            // EC
            line = "//----- EC - Equipment Constant ";
            line = line.PadRight(LSIZE, '-') + "\n";
            strmW.WriteLine(line);

            // res is the count of ids written into id_list, and the loop reads only that many.
            // With 0, the EC section has only its header and no "No information" line.
            int res = EngAPI.M_EC.get_id_list(id_list, MAX_SIZE);
            int ret = 0;
            for (int i = 0; i < res; i++)
            {
               
                ret = EngAPI.M_EC.get(id_list[i], ref vinfo);
                // A negative result ends the whole section, so ids after the first failing one are
                // not written.
                if ( ret < 0)
                    break;
                // Only entries whose flag is 0 are written; any other flag value skips the entry.
                if (vinfo.flag == 0)
                {
                    line = "def_ec  " + vinfo.name +"{";
						strmW.WriteLine(line);
						line = "        ecid:     " + id_list[i].ToString();
						// Pads to column 50, then adds the id as eight hex digits. For example, id
						// 1001 gives "// 0x000003E9".
						line = line.PadRight( indent) +"// 0x" +  id_list[i].ToString("X8");
						strmW.WriteLine(line);
						// Kind 0 tells output_v_info that this is an EC, so no event lines are
						// added. That call also writes the block's closing brace.
						output_v_info( 0, strmW, vinfo);
                }
				}
          
            return 0;
        }//write_EC( )
         // -----------------------------------------------------------
         // write SV Information to strmW
         // -----------------------------------------------------------
        public static int write_SV(StreamWriter strmW)
        {
            string line;
            TV_INFO vinfo = new TV_INFO();

            // SV
            line = "//----- SV - Equipment Status Variable ";
            line = line.PadRight(LSIZE, '-') + "\n";
            strmW.WriteLine(line);

            // Same loop as write_EC, but with the SV module and kind 1, so each variable's linked
            // collection events are listed too.
            int res = EngAPI.M_SV.get_id_list(id_list, MAX_SIZE);
            int ret = 0;
            for (int i = 0; i < res; i++)
            {

                ret = EngAPI.M_SV.get(id_list[i], ref vinfo);
                if (ret < 0)
                    break;
                if (vinfo.flag == 0)
                {
                    line = "def_sv  " + vinfo.name + "{";
						strmW.WriteLine(line);
						line = "        svid:     " + id_list[i].ToString();
                        line = line.PadRight( indent) +"// 0x" +  id_list[i].ToString("X8");
						strmW.WriteLine(line);
						output_v_info( 1, strmW, vinfo);
                }
				}
           
            return 0;
        }//write_SV( )


         // -----------------------------------------------------------
         // write DV Information to strmW
         // -----------------------------------------------------------
        public static int write_DV( StreamWriter strmW)
        {
            string line;
            TV_INFO vinfo = new TV_INFO();

            // DV
            line = "//----- DV - Data Variable ";
            line = line.PadRight(LSIZE, '-') + "\n";
            strmW.WriteLine(line);

            // DV entries follow the same loop as EC and SV; kind 2, like kind 0, adds no event
            // lines.
            int res = EngAPI.M_DV.get_id_list(id_list, MAX_SIZE);
            int ret = 0;
            for (int i = 0; i < res; i++)
            {

                ret = EngAPI.M_DV.get(id_list[i], ref vinfo);
                if (ret < 0)
                    break;
                if (vinfo.flag == 0)
                {
                    line = "def_dv  " + vinfo.name + "{";
						strmW.WriteLine(line);
						line = "        dvid:     " + (id_list[i]).ToString();
						line = line.PadRight( indent) +"// 0x" + id_list[i].ToString("X8");
						strmW.WriteLine(line);
						output_v_info( 2, strmW, vinfo);
                }
				}
          
            return 0;
        }//write_DV( )


        /*****************************************************************************
          PURPOSE: write variables' attributes to strmW
          PARAMETERS:
          kind : EC == 0, SV == 1, DV == 2
        */
        public static void output_v_info(int kind, StreamWriter strmW, TV_INFO vinfo)
        {
            string line = "";
            int i, j;
            string str_temp;

	        // A and J formats print the allowed size range, so sizes 0 and 32 give "[0..32]".
	        // Every other format prints its single asize, such as "[1]".
	        if( vinfo.format == HSMS.ICODE_A || vinfo.format == HSMS.ICODE_J)
	        {
		        line = "        format:   " + HSMS.get_ic_name( vinfo.format) + "[" + vinfo.min_asize.ToString()
                        + ".." + vinfo.max_asize.ToString() + "]";
				strmW.WriteLine(line);
	        }
	        else
	        {
		        line = "        format:   " + HSMS.get_ic_name( vinfo.format) + "[" + vinfo.asize.ToString()  + "]";
				strmW.WriteLine( line);
	        }
	        // The units line is always written inside quotes; a null units value prints as "".
	        if (vinfo.units == null)
		        vinfo.units = ""; 


	        line = "        units:    ";
                line = line + "\"" + vinfo.units +"\"";
				strmW.WriteLine( line);
	        
            // min
            if( vinfo.min != IntPtr.Zero)
	        {
                str_temp = class_data_lib.ptr_to_string_by_format( vinfo.min, vinfo.format, vinfo.asize);
                strmW.WriteLine("        min:      " + str_temp);
	        }
            if( vinfo.max != IntPtr.Zero)
	        {    str_temp = class_data_lib.ptr_to_string_by_format( vinfo.max, vinfo.format, vinfo.asize);
                strmW.WriteLine("        max:      " + str_temp);
	        }
            // Unlike min and max, nominal is always written; it is an empty quoted string when its
            // pointer is zero.
            if( vinfo.nominal == IntPtr.Zero)
	        {
                   strmW.WriteLine("        nominal:  \"\"");
	        }
	        else
	        {
                    str_temp = class_data_lib.ptr_to_string_by_format(vinfo.nominal, vinfo.format, vinfo.asize);
                    strmW.WriteLine("        nominal:  \"" + str_temp + "\"");
	        }

           // write V-link id list
	        if( vinfo.format == HSMS.ICODE_L)
	        {
		        for( i = 0; i < vinfo.link_v_count; i++)
		        {
			        line = "          vid:    " + vinfo.link_vname_list[i];
					        strmW.WriteLine(line);
		        } 

	        } 
	        else
	        {   // limit attribute
		        // Each limit prints as "limit: id, lower, upper". The bounds use the overload of
		        // ptr_to_string_by_format that takes no size. A null limit writes nothing.
		        if(vinfo.limit != null)
		        {
			        var tmp_info = vinfo.limit;
			        for( j = 0; j < tmp_info.limitid_count; j++)
			        {    line = "        limit:    " + tmp_info.limitid_list[j].limit_id.ToString() +", ";
				        str_temp = class_data_lib.ptr_to_string_by_format( tmp_info.limitid_list[j].lowerdb, vinfo.format);
                        line = line + str_temp + ", ";
				        str_temp = class_data_lib.ptr_to_string_by_format( tmp_info.limitid_list[j].upperdb, vinfo.format);
				        line = line + str_temp;
						        strmW.WriteLine(line);
			        }    
		        }
	        }


	        // OUTPUT  CEID list for SV
	        if( kind == 1)
	        {
		        for( i = 0; i < vinfo.ce_count; i++)
		        {
			        line = "        event:   " + vinfo.ce_name_list[i];
				        strmW.WriteLine(line);
		        }
	        } 
             // Closes the def block; the extra "\n" leaves a blank line between blocks.
             strmW.WriteLine("        }\n");
        }//output_v_info()





        // -----------------------------------------------------------
        // write CE Information to strmW
        // -----------------------------------------------------------
        public static int write_CE(StreamWriter strmW)
        {
            string line;
            TCE_INFO ceinfo = new TCE_INFO();

            // CE
            line = "//----- CE - Collection Event ";
            line = line.PadRight(LSIZE, '-') + "\n";
            strmW.WriteLine(line);
            int res = EngAPI.M_CE.get_id_list(id_list, MAX_SIZE);
            // Unlike EC, SV and DV, an empty id list writes a "No CE Information" line under the
            // header and returns early.
            if (res == 0)
            {
                strmW.WriteLine("//  No CE Information ");
                return 0;
            }
            for (int i = 0; i < res; i++)
            {

                // The return value is not checked, so a failed get writes whatever the reused
                // ceinfo struct already holds. A deleted CE (flag 1) is not written.
                EngAPI.M_CE.get(id_list[i], ref ceinfo);
                if (ceinfo.flag != 0) continue;
                line = "def_ce  " + ceinfo.name + "{";
			    strmW.WriteLine(line);
			    line = "        ceid:     " + ceinfo.ceid.ToString();
			    // This hex form uses "X" with no width, so ceid 255 prints "// 0xFF" rather than
			    // eight digits.
			    line = line.PadRight( indent) + "// 0x" + ceinfo.ceid.ToString("X");
			    strmW.WriteLine(line);
			    // The bool enabled is written as 1 or 0 rather than as its text.
			    int enabled = 0;
			    if ( ceinfo.enabled) 
				    enabled = 1;
			    line = "        enabled:  " + enabled.ToString();
			    strmW.WriteLine(line);
			    // write RP list
			    if ( ceinfo.rp_count > 0)
			    {
				    for(int j =0; j < ceinfo.rp_count; j++)
				    {
					    uint rpid = ceinfo.rpid_list[j];
					    string name = EngAPI.M_RP.get_name( rpid);
					    line = "        rptname: " + name;
						    line = line.PadRight( indent)+"// rpid=" +rpid.ToString();
						    strmW.WriteLine(line);
				    }
			    }
			    strmW.WriteLine("        }\n");
            }
            return 0;
        }// write_CE()

        // -----------------------------------------------------------
        // write RP Information to strmW
        // -----------------------------------------------------------
        public static int write_RP( StreamWriter strmW)
        {
            string line;
            TRP_INFO rpinfo = new TRP_INFO();
	        // RP
	        line = "//----- RP - Report";
			    line = line.PadRight( LSIZE,'-') + "\n";
			strmW.WriteLine(line);

            // Same early-return rule as write_CE when no report ids come back.
            int res = EngAPI.M_RP.get_id_list(id_list, MAX_SIZE);
            if (res == 0)
            {
                strmW.WriteLine("//  No Report Information ");
                return 0;
            }
            for (int i = 0; i < res; i++)
            {

                EngAPI.M_RP.get(id_list[i], ref rpinfo);
                if (rpinfo.flag != 0) continue;     // 削除済み
                line = "def_report " + rpinfo.name + "{";
			    strmW.WriteLine(line);
			    line = "        rptid:   " + rpinfo.rpid.ToString();
			    // Report lines pad to column 48 (indent-2), two columns left of the other
			    // sections, and prefix the hex id with "=0x".
			    line = line.PadRight( indent-2) +"// =0x" +  rpinfo.rpid.ToString("X8");
                strmW.WriteLine(line);
			    // write V list
			    if ( rpinfo.v_count >0)
			    {
				    // Each variable id in the report is printed as a quoted name from
				    // class_V.get_name, followed by its numeric vid.
				    for(int j =0; j < rpinfo.v_count; j++)
				    {
					    uint vid = rpinfo.vid_list[j];
					    string str_name = class_V.get_name( vid);
					    line = "        vname:   \"" + str_name + "\"";
						    line = line.PadRight( indent-2) + "// vid=" + vid.ToString();
						    strmW.WriteLine(line);
				    }
			    }
			    strmW.WriteLine("        }\n");
            }
	        return 0;
        }// write_RP()

        // -----------------------------------------------------------
        // write AL Information to strmW
        // -----------------------------------------------------------
        public static int write_AL(StreamWriter strmW)
        {
            string line;
	        TAL_INFO alinfo = new TAL_INFO();
	        // AL
	        line = "//----- AL - Alarm";
			    line = line.PadRight( LSIZE,'-') + "\n";
			strmW.WriteLine(line);
            // An empty alarm list writes "No Alarm Information" and returns, as in the other event
            // and report sections.
            int res = EngAPI.M_AL.get_id_list(id_list, MAX_SIZE);
            if (res == 0)
            {
                strmW.WriteLine("//  No Alarm Information ");
                return 0;
            }
            for (int i = 0; i < res; i++)
            {

                EngAPI.M_AL.get(id_list[i], ref alinfo);
                if (alinfo.flag != 0) continue;     // 削除済み
                line = "def_alarm  " + alinfo.name + "{";
			    strmW.WriteLine(line);
			    line = "        alid:     " + alinfo.alid.ToString();
			    line = line.PadRight( indent) +"// =0x" +  alinfo.alid.ToString("X8");
			    strmW.WriteLine(line);
			    // enabled is printed with its own ToString here, unlike write_CE, which maps it to
			    // 1 or 0.
			    line = "        enabled:  " + alinfo.enabled.ToString();
			    strmW.WriteLine(line);
			    line = "        alcd:     \"" + alinfo.alcd.ToString() + "\"";
			    strmW.WriteLine(line);
			    line = "        altx:     \"" + alinfo.altx + "\"";
			    strmW.WriteLine(line);

			    // A ceid of uint.MaxValue means no linked event, so the line is skipped.
			    if ( alinfo.ceid_on != uint.MaxValue) {
				    // The linked event prints as a quoted name, with its numeric ceid after column
				    // 50; ce_off below uses the same layout.
				    line = "        ce_on:    \"" + alinfo.ceon_name + "\"";
						line = line.PadRight(indent) + "// =" + alinfo.ceid_on.ToString();
						strmW.WriteLine(line);
			    }
			    if ( alinfo.ceid_off != uint.MaxValue) {
				    line = "        ce_off:   \"" +  alinfo.ceoff_name + "\"";
						line = line.PadRight(indent) + "// =" + alinfo.ceid_off.ToString();
						strmW.WriteLine(line);
			    }
			    strmW.WriteLine("        }\n");
            }
	        return 0;
        }// write_AL()

        // -----------------------------------------------------------
        // write PP Information to strmW
        // -----------------------------------------------------------
        public static int write_PP( StreamWriter strmW)
        {
            string line;
            string val_str;
            int max_len = 0;
            TPP_INFO ppinfo = new TPP_INFO();
	        // PP
	        line = "//----- PP - Process Program";
			    line = line.PadRight( LSIZE,'-') + "\n";
			strmW.WriteLine(line);
            // String ids fill aid_list instead of id_list, and each entry is passed back to get as
            // the lookup key.
            int res = EngAPI.M_PP.get_id_list(aid_list, MAX_SIZE);
            if (res == 0)
            {
                strmW.WriteLine("//  No PP Information ");
                return 0;
            }
            for (int i = 0; i < res; i++)
            {
                // -----------
                EngAPI.M_PP.get(aid_list[i], ref ppinfo);
                // name is replaced by ppid, so the def_pp header shows the process program id.
                ppinfo.name = ppinfo.ppid;
                line = "def_pp  " + ppinfo.name + "{";
			    strmW.WriteLine(line);
			    // The number in A[n] is the value class_str.get_str_byte_length returns for the
			    // ppid; the body's size below is found the same way.
			    max_len = class_str.get_str_byte_length( ppinfo.ppid);
			    val_str = max_len.ToString();
			    line = "        ppid:     A[" +val_str + "],\"" + ppinfo.ppid + "\"";
			    strmW.WriteLine(line);
			    max_len = class_str.get_str_byte_length( ppinfo.ppbody);
			    val_str = max_len.ToString();
			    line = "        ppbody:   A[" + val_str + "],\"" + ppinfo.ppbody + "\"";
			    strmW.WriteLine(line);
			    strmW.WriteLine("        }\n");

            }
	        return 0;
        }// write_PP()

        // -----------------------------------------------------------
        // write FPP Information to strmW
        // -----------------------------------------------------------
        public static int write_FPP( StreamWriter strmW)
        {
            string line;
	        string val_str;
	        int max_len = 0;
            string str_part1;
            string str_part2;
            TFPP_INFO fppinfo = new TFPP_INFO();

	        // FPP
	        line = "//----- FPP - Formatted Process Program";
			    line = line.PadRight( LSIZE,'-') + "\n";
			strmW.WriteLine(line);
            // FPP ids also go into aid_list, overwriting the PP ids read in the previous section.
            int res = EngAPI.M_FPP.get_id_list(aid_list, MAX_SIZE);
            if (res == 0)
            {
                strmW.WriteLine("//  No FPP Information ");
                return 0;
            }
            for (int i = 0; i < res; i++)
            {
                // -----------
                EngAPI.M_FPP.get(aid_list[i], ref fppinfo);
                if (fppinfo.flag != 0) continue;    // 削除済み
                // As in write_PP, name is replaced by the fppid for the header.
                fppinfo.name = fppinfo.fppid;
                line = "def_fpp " + fppinfo.name + "{";
			    strmW.WriteLine(line);

			    // The ppid line gets its A[n] size from class_str.get_str_byte_length, as in
			    // write_PP.
			    max_len = class_str.get_str_byte_length(fppinfo.fppid);
			    val_str = max_len.ToString();
			    line = "        ppid:     A[" +val_str + "],\"" + fppinfo.fppid + "\"";
			    strmW.WriteLine(line);
			    line = "        mdln:     \"" + fppinfo.mdln +"\"";
			    strmW.WriteLine(line);
			    line = "        softrev:  \"" + fppinfo.softrev +"\"";
			    strmW.WriteLine(line);
			    // Each command code prints as "ccode: FMT[size], "value"". Its own parameter lines
			    // follow at once in the same form, so parameters stay grouped under their code.
			    if ( fppinfo.ccode_count > 0)
			    {
				    for(int j = 0; j < fppinfo.ccode_count; j++)
				    {
					    line = "        ccode:    ";
					    str_part1 = HSMS.get_ic_name( fppinfo.ccode_list[j].ccode_fmt) 
						    + "[" + fppinfo.ccode_list[j].ccode_size.ToString() + "], ";

                        str_part2 = "\"" + class_data_lib.ptr_to_string_by_format(fppinfo.ccode_list[j].ccode, fppinfo.ccode_list[j].ccode_fmt,
                                fppinfo.ccode_list[j].ccode_size) + "\"";
                        strmW.WriteLine(line + str_part1 + str_part2);
					    if ( fppinfo.ccode_list[j].para_count > 0)
					    {
						    // Parameters of command code j are indexed with k, up to that code's
						    // para_count.
						    for(int k = 0; k < fppinfo.ccode_list[j].para_count; k++)
						    {
							    line = "        pparam:   ";
							    str_part1 = HSMS.get_ic_name( fppinfo.ccode_list[j].para_list[k].para_fmt) 
								    + "[" + fppinfo.ccode_list[j].para_list[k].para_size.ToString() + "], ";

                                str_part2 = "\"" + class_data_lib.ptr_to_string_by_format(fppinfo.ccode_list[j].para_list[k].para,
                                        fppinfo.ccode_list[j].para_list[k].para_fmt, fppinfo.ccode_list[j].para_list[k].para_size) + "\"";
							    strmW.WriteLine( line + str_part1 + str_part2);
						    }
					    }
				    }
			    }
			    strmW.WriteLine("        }\n");
            }
	        return 0;
        }// write_FPP()

        // -----------------------------------------------------------
        // write RCP Information to strmW
        // -----------------------------------------------------------
        public static int write_RCP(StreamWriter strmW)
        {
            string line,str_part1,str_part2;
            TRCP_INFO rcpinfo = new TRCP_INFO();

	        // RCP
	        line = "//----- RCP - Recipe";
			    line = line.PadRight( LSIZE,'-') + "\n";
			strmW.WriteLine(line);
            int res = EngAPI.M_RCP.get_id_list(aid_list, MAX_SIZE);
            if (res == 0)
            {
                strmW.WriteLine("//  No RCP Information ");
                return 0;
            }
            for (int i = 0; i < res; i++)
            {
                // -----------
                EngAPI.M_RCP.get(aid_list[i], ref rcpinfo);
                // The header uses the name returned by get as is, unlike PP and FPP, which
                // substitute the id.
                line = "def_rcp " + rcpinfo.name + "{";
			    strmW.WriteLine(line);
			    line = "        rcpid:      \"" + rcpinfo.rcpid +"\"";
			    strmW.WriteLine(line);
			    line = "        rcpbody:    \"" + rcpinfo.rcpbody +"\"";
			    strmW.WriteLine(line);
			    // Each recipe parameter writes two lines: its quoted attrid, then its value with
			    // format name and size, read from attrdata.
			    if ( rcpinfo.para_count > 0)
			    {
				    for(int k = 0; k < rcpinfo.para_count; k++)
				    {
					    line = "        rcpparname: ";
					    str_part1 = "\"" + rcpinfo.attr_list[k].attrid +"\"";
					    strmW.WriteLine( line + str_part1);

					    line = "        rcpparval:  ";
					    str_part1 = HSMS.get_ic_name( rcpinfo.attr_list[k].format) 
						    + "[" + rcpinfo.attr_list[k].asize.ToString() + "], ";
                        str_part2 = "\"" + class_data_lib.ptr_to_string_by_format(rcpinfo.attr_list[k].attrdata
                            , rcpinfo.attr_list[k].format, rcpinfo.attr_list[k].asize) + "\"";
					    strmW.WriteLine( line + str_part1 + str_part2);
				    }
			    }
			    strmW.WriteLine("        }\n");
            }
	        return 0;
        }  // write_RCP()

        // -----------------------------------------------------------
        // write TRACE Information to strmW
        // -----------------------------------------------------------
        public static int write_TRACE(StreamWriter strmW)
        {
            string line;
	        string val_str;
	        int max_len = 0;
            TTRACE_INFO traceinfo = new TTRACE_INFO();

	        // TRACE
	        line = "//----- TRACE - Trace";
			    line = line.PadRight( LSIZE,'-') + "\n";
			strmW.WriteLine(line);
            int res = EngAPI.M_TRACE.get_id_list(aid_list, MAX_SIZE);
            if (res == 0)
            {
                strmW.WriteLine("//  No TRACE Information ");
                return 0;
            }
            for (int i = 0; i < res; i++)
            {
                // -----------
                EngAPI.M_TRACE.get(aid_list[i], ref traceinfo);
                if (traceinfo.flag != 0) continue;  // 削除済み
                line = "def_trace " + traceinfo.name + "{";
			    strmW.WriteLine(line);

			    // The trid line gets its A[n] size from class_str.get_str_byte_length, as the PP
			    // and FPP ids do.
			    max_len = class_str.get_str_byte_length(traceinfo.trid);
			    val_str = max_len.ToString();
			    line = "        trid:         A[" +val_str + "],\"" + traceinfo.trid + "\"";
			    strmW.WriteLine(line);
                // dsper is left-padded with zeros to at least 8 characters, so "100" becomes
                // "00000100"; a longer value is kept whole.
                string str_dsper = traceinfo.dsper.PadLeft(8, '0');
                line = "        dsper:         \"" + str_dsper + "\"";
			    strmW.WriteLine(line);
			    line = "        totsmp:        \"" + traceinfo.totsmp.ToString() +"\"";
			    strmW.WriteLine(line);
			    line = "        repgsz:        \"" + traceinfo.repgsz.ToString() +"\"";
			    strmW.WriteLine(line);
			    // Each traced status variable is written by the name from M_SV.get_name, not by
			    // its numeric id.
			    if ( traceinfo.svid_count > 0)
			    {
				    for(int j = 0; j < traceinfo.svid_count; j++)
				    {
					    line = "        svname:       ";
                        string str_name = EngAPI.M_SV.get_name(traceinfo.svid_list[j]);
					    string str_part1 = "\"" + str_name +"\"";
					    strmW.WriteLine( line + str_part1);
				    }
			    }
			    // Closing brace and blank line, as in every other def block.
			    strmW.WriteLine("        }\n");
            }
	        return 0;
        }// write_trace()
    }
}
