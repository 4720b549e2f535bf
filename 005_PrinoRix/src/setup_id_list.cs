/*
 * Copies the id/name pairs held by EngAPI.M_AL or EngAPI.M_CE into a DshIdList, and shows a
 * DshIdList's names in a WinForms ComboBox.
 */
using CYVADOR;

namespace PrinoRix
{
    class setup_id_list
    {  
        public static int setup_al_list(DshIdList id_list)
        {
            int cnt;
            // Resetting before reading the count means a count of zero or less returns 0 with an
            // empty list rather than old entries.
            id_list.init_list(0, 0, 0);

            cnt = EngAPI.M_AL.id_count;
            if (cnt <= 0) return 0;

            // The list is sized to the count first so the engine call has room for cnt ids and
            // names.
            id_list.init_list(cnt, 0, cnt);
            EngAPI.M_AL.get_id_name_list(id_list.id_list, id_list.name_list, cnt);

            return id_list.get_id_count();
        }

        public static int setup_ce_list(DshIdList id_list)
        {
            int cnt;
            id_list.init_list(0, 0, 0);

            cnt = EngAPI.M_CE.id_count;
            if (cnt <= 0) return 0;

            id_list.init_list(cnt, 0, cnt);
            EngAPI.M_CE.get_id_name_list(id_list.id_list, id_list.name_list, cnt);

            return id_list.get_id_count();
        }

        public static void setup_cb_items(System.Windows.Forms.ComboBox cb, DshIdList list)
        {
            cb.Items.Clear();

            if (list.get_id_count() > 0)
            {

                for (int i = 0; i < list.get_id_count(); i++)
                {
                    cb.Items.Add(list.get_name(i));
                }

                // Selects the first name when any exist; an empty list shows the "(----)" text
                // instead.
                cb.SelectedIndex = 0;
            }
            else
            {
                cb.Text = "(----)";
            }
        }
    }
}
