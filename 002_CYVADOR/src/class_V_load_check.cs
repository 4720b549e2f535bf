/*
 * Resolves the names read for variables, alarms, collection events and reports into numeric ids.
 * link_var_check walks the EC, SV and DV tables. For each variable with linked children, it looks
 * up each child name across the EC, SV and DV name tables, in that order, and stores the id found.
 * al_ce_check, ce_rp_check and rp_v_check do the same for alarm on/off events, event report lists
 * and report variable lists. All tables and name lookups go through EngAPI, so the names being
 * looked up must already be in those tables before these run.
 */
using CYVADOR;

namespace CYVADOR
{
    class class_V_load_check
    {
        //
        //========================================================================
        // check Variable - Link V var id

        public static int link_var_check()
        {
            int ret = 0;

            ret = check_EC_info();
            if (ret != 0) return 0;
            ret = check_SV_info();
            if (ret != 0) return 0;
            ret = check_DV_info();
            return ret;
        }

        private static int check_EC_info()
        {
            int ret = 0;

            // Empty slots and variables without links are skipped; the second argument to
            // check_v_info identifies the table being walked.
            for (int i = 0; i < EngAPI.M_EC.max_count; i++) // Link  EC var check
            {
                if (EngAPI.M_EC.v_info_tab[i] == null) continue;
                if (EngAPI.M_EC.v_info_tab[i].link_v_count == 0) continue;
                check_v_info(EngAPI.M_EC.v_info_tab[i], 0);
            }
            return ret;

        }

        private static int check_SV_info()
        {
            int ret = 0;

            for (int i = 0; i < EngAPI.M_SV.max_count; i++) // Link  SV var check
            {
                if (EngAPI.M_SV.v_info_tab[i] == null) continue;
                if (EngAPI.M_SV.v_info_tab[i].link_v_count == 0) continue;
                check_v_info(EngAPI.M_SV.v_info_tab[i], 1);
            }
            return ret;
        }

        private static int check_DV_info()
        {
            int ret = 0;

            for (int i = 0; i < EngAPI.M_DV.max_count; i++) // Link  DV var check
            {
                if (EngAPI.M_DV.v_info_tab[i] == null) continue;
                if (EngAPI.M_DV.v_info_tab[i].link_v_count == 0) continue;
                check_v_info(EngAPI.M_DV.v_info_tab[i], 2);
            }
            return ret;

        }



        /// <summary>
        /// Stops at the first empty name, so later slots up to link_v_count keep their previous
        /// ids. Each id is stored at the same index as its name, and the return value is the result
        /// of the last lookup made.
        /// </summary>
        private static int check_v_info(TV_INFO info, int cmd)
        {
            int ret = 0;
            if (info.link_v_count != 0)
            {
                for (int i = 0; i < info.link_v_count; i++)
                {
                    string vname = info.link_vname_list[i];
                    if (vname == "") break;
                    uint vid = 0;
                    ret = get_vid_by_vname(vname, ref vid, cmd);
                    info.link_vid_list[i] = vid;   // var id 
                }
            }
            return ret;
        }

        /// <summary>
        /// The first table that knows the name wins, so a name present in both EC and SV resolves
        /// to the EC id; a negative result means none of the three tables has it.
        /// </summary>
        private static int get_vid_by_vname(string vname, ref uint id, int cmd)
        {
            int ret = 0;

            ret = EngAPI.M_EC.get_id_by_name(vname, ref id);
            if (ret >= 0) return 0;
            ret = EngAPI.M_SV.get_id_by_name(vname, ref id);
            if (ret >= 0) return 0;
            ret = EngAPI.M_DV.get_id_by_name(vname, ref id);

            return ret;

        }
        //
        //========================================================================
        // alarm structure CE var id check
        public static int al_ce_check()
        {
            uint vid = 0;
            int ret = 0;

            // Each alarm may name one event for set and one for clear. An empty name leaves that
            // id untouched, and an unknown name is logged and left as it was.
            for (int i = 0; i < EngAPI.M_AL.max_count; i++)
            {
                if (EngAPI.M_AL.al_info_tab[i] == null) continue;
                if (EngAPI.M_AL.al_info_tab[i].ceon_name != "")
                {
                    ret = EngAPI.M_CE.get_id_by_name(EngAPI.M_AL.al_info_tab[i].ceon_name, ref vid);
                    if (ret < 0) EngAPI.OutLog("al_ce_check() : " + EngAPI.M_AL.al_info_tab[i].ceon_name + " not found");
                    else EngAPI.M_AL.al_info_tab[i].ceid_on = vid;
                }
                if (EngAPI.M_AL.al_info_tab[i].ceoff_name != "")
                {
                    ret = EngAPI.M_CE.get_id_by_name(EngAPI.M_AL.al_info_tab[i].ceoff_name, ref vid);
                    if (ret < 0) EngAPI.OutLog("al_ce_check() : " + EngAPI.M_AL.al_info_tab[i].ceoff_name + " not found");
                    else EngAPI.M_AL.al_info_tab[i].ceid_off = vid;
                }
            }
            return ret;
        }
        //
        //========================================================================
        // ce structure RP var id check
        public static int ce_rp_check()
        {
            uint rpvid = 0;
            int ret = 0;
            TRP_INFO rp_info;
            int rp_count;

            // Each event lists its reports by name; each name is turned into an id and then
            // checked against the report table before rpid_list is written.
            for (int i = 0; i < EngAPI.M_CE.max_count; i++)
            {
                if (EngAPI.M_CE.ce_info_tab[i] == null) continue;
                rp_count = EngAPI.M_CE.ce_info_tab[i].rp_count;
                if (rp_count == 0) continue;

                for (int j = 0; j < rp_count; j++)
                {
                    ret = EngAPI.M_RP.get_id_by_name(EngAPI.M_CE.ce_info_tab[i].rpname_list[j], ref rpvid);
                    // A name that does not resolve leaves that slot of rpid_list unchanged.
                    if (ret < 0) continue;
                    rp_info = EngAPI.M_RP.get_TRP_INFO(rpvid);
                    // The name resolved but no report info came back, so the slot is skipped and
                    // ret is marked as failed.
                    if (rp_info == null)
                    {
                        ret = -1;
                        continue;
                    }
                    EngAPI.M_CE.ce_info_tab[i].rpid_list[j] = rp_info.rpid;   // rp var id 
                }

            }
            return ret;

        }
        //
        //========================================================================
        // rp structure var 이 variable 인 경우 id check 
        public static int rp_v_check()
        {
            uint rpvid = 0;
            int ret = 0;
            int rp_count;

            for (int i = 0; i < EngAPI.M_RP.max_count; i++)
            {
                if (EngAPI.M_RP.rp_info_tab[i] == null) continue;
                rp_count = EngAPI.M_RP.rp_info_tab[i].v_count;
                if (rp_count == 0) continue;

                for (int j = 0; j < rp_count; j++)
                {
                    // Report variables are looked up across EC, SV and DV in that order, the same
                    // as linked children.
                    ret = get_vid_by_vname(EngAPI.M_RP.rp_info_tab[i].vname_list[j], ref rpvid, 0);
                    if (ret < 0)
                    {
                        ret = -1;
                        continue;
                    }
                    // vid_list stays aligned by index with vname_list; a name that fails to
                    // resolve keeps its old slot value.
                    EngAPI.M_RP.rp_info_tab[i].vid_list[j] = rpvid;   // var id 
                }

            }
            return ret;

        }


    }
}
