/*
 * Two fixed-size name tables translate small integer codes to names and back, one for carrier
 * actions and one for carrier attributes. Each table has a template array that an init method
 * copies into a working array. The set methods overwrite slots in the working array, the get-name
 * methods read a slot by index, and the get-index methods search by name. Because the action table
 * stays null until init_cact_action_tab runs, that init must come before any action lookup.
 */
namespace CYVADOR
{
    public class class_CACT_TAB
    {
        /// <summary>
        /// Each action code is an index into ca_action_tab; for example, after init CA_CarrierIn =
        /// 6 names "CarrierIn".
        /// </summary>
        public const int CA_Bind = 0;
        public const int CA_CancelBind = 1;
        public const int CA_CancelCarrier = 2;
        public const int CA_CancelCarrierAtPort = 3;
        public const int CA_CancelCarrierNotification = 4;
        public const int CA_CancelCarrierOut = 5;
        public const int CA_CarrierIn = 6;
        public const int CA_CarrierNotification = 7;
        public const int CA_CarrierOut = 8;
        public const int CA_CarrierReCreate = 9;
        public const int CA_CarrierRelease = 10;
        public const int CA_ProceedWithCarrier = 11;
        /// <summary>
        /// Fixed length of the action table; slots 12 to 15 start empty and can be given names with
        /// set_cact_actin_name.
        /// </summary>
        public const int MAX_CA_ACTION_TAB = 16;

        public static int maxca_action_tab = 16;
        /// <summary>
        /// Working table, null until init_cact_action_tab runs, so a lookup before then throws
        /// NullReferenceException.
        /// </summary>
        public static string[] ca_action_tab;
        /// <summary>
        /// Template that init copies; the empty strings mark free slots, and the index search stops
        /// at the first of them.
        /// </summary>
        public static string[] ca_action_tab_org = {
            "Bind",
            "CancelBind",
            "CancelCarrier",
            "CancelCarrierAtPort",
            "CancelCarrierNotification",
            "CancelCarrierOut",
            "CarrierIn",
            "CarrierNotification",
            "CarrierOut",
            "CarrierReCreate",
            "CarrierRelease",
            "ProceedWithCarrier",
            "",
            "",
            "",
            "",
        };

        /// <summary>
        /// Builds a new working array from the template, so any names set earlier are dropped.
        /// </summary>
        public static void init_cact_action_tab()
        {
            ca_action_tab = new string[MAX_CA_ACTION_TAB];
            for (int i = 0; i < MAX_CA_ACTION_TAB; i++)
            {
                ca_action_tab[i] = ca_action_tab_org[i];
            }
        }

        /// <summary>
        /// Returns -1 and changes nothing for an index outside 0 to 15, otherwise 0; writing ""
        /// into a slot makes the index search stop there and hides any names after it.
        /// </summary>
        public static int set_cact_actin_name(int index, string action)
        {
            if (index < 0 || index >= MAX_CA_ACTION_TAB) return -1;
            ca_action_tab[index] = action;
            return 0;
        }


        /// <summary>
        /// Linear scan that returns the first matching slot and stops at the first empty entry;
        /// e.g. "CarrierOut" gives 8, while an unknown name reaches slot 12, breaks, and gives -1.
        /// </summary>
        public static int get_cact_action_index(string action)
        {
            for (int i = 0; i < MAX_CA_ACTION_TAB; i++)
            {
                if (ca_action_tab[i] == "")
                {
                    break;
                }
                if (ca_action_tab[i] == action) return i;
            }
            return -1;
        }


        /// <summary>
        /// An out-of-range index gives "" rather than throwing, which is the same value a free slot
        /// returns.
        /// </summary>
        public static string get_cact_action_name(int index)
        {
            if (index < 0 || index >= MAX_CA_ACTION_TAB) return "";
            return ca_action_tab[index];
        }




        /// <summary>
        /// Attribute codes index ca_attrid_tab the same way the action codes index ca_action_tab;
        /// e.g. CA_SlotMap = 7 names "SlotMap".
        /// </summary>
        public const int CA_ObjType = 0;
        public const int CA_ObjId = 1;
        public const int CA_Capacity = 2;
        public const int CA_CarrierAccessingStatus = 3;
        public const int CA_CarrierIDStatus = 4;
        public const int CA_ContentMap = 5;
        public const int CA_LocationID = 6;
        public const int CA_SlotMap = 7;
        public const int CA_SlotMapStatus = 8;
        public const int CA_SubStrateCount = 9;
        public const int CA_Usage = 10;
        public const int MAX_CA_ATTRID_TAB = 16;

        public static int max_ca_attrid_tab = 16;
        /// <summary>
        /// Allocated when the class loads, but its entries stay null until init_cact_attrid_tab;
        /// before then no entry equals "", so a search scans all 16 slots.
        /// </summary>
        public static string[] ca_attrid_tab = new string[MAX_CA_ATTRID_TAB];
        /// <summary>
        /// This template has 18 entries, and init copies only the first MAX_CA_ATTRID_TAB (16) of
        /// them.
        /// </summary>
        public static string[] ca_attrid_tab_org = {
            "ObjType",
            "ObjId",
            "Capacity",
            "CarrierAccessingStatus",
            "CarrierIDStatus",
            "ContentMap",
            "LocationID",
            "SlotMap",
            "SlotMapStatus",
            "SubStrateCount",
            "Usage",
            "",
            "",
            "",
            "",
            "",
            "",
            "",
        };

        public static void init_cact_attrid_tab()
        {
            ca_attrid_tab = new string[MAX_CA_ATTRID_TAB];
            for (int i = 0; i < MAX_CA_ATTRID_TAB; i++)
            {
                ca_attrid_tab[i] = ca_attrid_tab_org[i];
            }
        }

        /// <summary>
        /// Same contract as set_cact_actin_name: -1 for an index outside 0 to 15, otherwise 0.
        /// </summary>
        public static int set_attrid(int index, string attrid)
        {
            if (index < 0 || index >= MAX_CA_ATTRID_TAB) return -1;
            ca_attrid_tab[index] = attrid;
            return 0;
        }

        /// <summary>
        /// Same first-match scan that stops at an empty slot; e.g. "SlotMap" gives 7, and "Usage"
        /// gives 10.
        /// </summary>
        public static int get_cact_attrid_index(string attrid)
        {
            for (int i = 0; i < MAX_CA_ATTRID_TAB; i++)
            {
                if (ca_attrid_tab[i] == "") break;
                if (ca_attrid_tab[i] == attrid) return i;
            }
            return -1;
        }


        /// <summary>
        /// Gives "" for an index outside 0 to 15, otherwise the slot's current name.
        /// </summary>
        public static string get_cact_attrid_name(int index)
        {
            if (index < 0 || index >= MAX_CA_ATTRID_TAB) return "";
            return ca_attrid_tab[index];
        }
    }
}
