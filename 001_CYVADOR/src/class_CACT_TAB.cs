/*
 * Keeps two name tables, one for carrier actions and one for carrier attribute IDs. Each is a
 * 16-slot string array that its init method copies from a fixed original; after that, names can be
 * replaced by index and looked up in either direction. The CA_ constants are positions in these
 * tables, so CA_CarrierIn (6) names "CarrierIn" and CA_SlotMap (7) names "SlotMap". Lookups by
 * name stop at the first empty slot, so the names in use must stay packed at the front.
 * init_cact_action_tab must run before any other call on the action table, which is null until
 * then.
 */
using System;



namespace CYVADOR
{
    public class class_CACT_TAB
    {
        /// <summary>
        /// Action indices run from 0 to 11; slots 12 to 15 of the 16-slot table start empty.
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
        /// Slot count of the action table; set_cact_actin_name accepts indices 0 to 15 and returns
        /// -1 outside that range.
        /// </summary>
        public const int MAX_CA_ACTION_TAB = 16;
        //
        // ObjAttributeID (= SEMI AttributeID) Table
        //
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
        /// <summary>
        /// Slot count of the attribute table; 11 names are defined, so slots 11 to 15 are empty
        /// after init.
        /// </summary>
        public const int MAX_CA_ATTRID_TAB = 16;

        public static string[] ca_action_tab;
        /// <summary>
        /// Builds a fresh array instead of pointing at ca_action_tab_org, so renames made through
        /// set_cact_actin_name leave the original names intact; calling it again discards those
        /// renames.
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
        /// Overwrites the name at index and returns 0, or returns -1 and changes nothing when index
        /// is outside 0..15. Setting a slot to "" hides every later slot from
        /// get_cact_action_index.
        /// </summary>
        public static int set_cact_actin_name(int index, string action)
        {
            if (index < 0 || index >= MAX_CA_ACTION_TAB)
            {
                return -1;
            }

            ca_action_tab[index] = action;
            return 0;
        }

        /// <summary>
        /// Linear search that returns the first matching index, or -1. The scan ends at the first
        /// "" entry, so a name stored after an empty slot (for example at 14 while 12 is empty) is
        /// never found.
        /// </summary>
        public static int get_cact_action_index(string action)
        {
            for (int i = 0; i < MAX_CA_ACTION_TAB; i++)
            {
                if (ca_action_tab[i] == "")
                {
                    break;
                }

                if (ca_action_tab[i] == action)
                {
                    return i;
                }
            }

            return -1;
        }

        /// <summary>
        /// Returns "" for an index outside 0..15, which is the same value an unused slot holds, so
        /// callers cannot tell the two cases apart.
        /// </summary>
        public static string get_cact_action_name(int index)
        {
            if (index < 0 || index >= MAX_CA_ACTION_TAB)
            {
                return "";
            }

            return ca_action_tab[index];
        }

        /// <summary>
        /// Copies only the first 16 entries of the original, since the table has 16 slots.
        /// </summary>
        public static void init_cact_attrid_tab()
        {
            ca_attrid_tab = new string[MAX_CA_ATTRID_TAB];

            for (int i = 0; i < MAX_CA_ATTRID_TAB; i++)
            {
                ca_attrid_tab[i] = ca_attrid_tab_org[i];
            }
        }
        /// <summary>
        /// Same contract as set_cact_actin_name, applied to the attribute table.
        /// </summary>
        public static int set_attrid(int index, string attrid)
        {
            if (index < 0 || index >= MAX_CA_ATTRID_TAB)
            {
                return -1;
            }

            ca_attrid_tab[index] = attrid;

            return 0;
        }

        /// <summary>
        /// Until init_cact_attrid_tab runs, every slot is null, so a non-null name is never found
        /// and the result is -1.
        /// </summary>
        public static int get_cact_attrid_index(string attrid)
        {
            for (int i = 0; i < MAX_CA_ATTRID_TAB; i++)
            {
                if (ca_attrid_tab[i] == "")
                {
                    break;
                }
                if (ca_attrid_tab[i] == attrid)
                {
                    return i;
                }
            }
            return -1;
        }

        public static string get_cact_attrid_name(int index)
        {
            if (index < 0 || index >= MAX_CA_ATTRID_TAB)
            {
                return "";
            }

            return ca_attrid_tab[index];
        }


        //================== Define Table for CA Action ===========================
        public static int maxca_action_tab = MAX_CA_ACTION_TAB;

        public static string[] ca_action_tab_org = new string[MAX_CA_ACTION_TAB]
        {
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
            ""
        };

        //================== Define Table for CA Attribute ID ====================
        public static int max_ca_attrid_tab = MAX_CA_ATTRID_TAB;

        public static string[] ca_attrid_tab = new string[MAX_CA_ATTRID_TAB];

        /// <summary>
        /// Holds 18 entries, more than the table's 16 slots; the trailing empty entries past slot
        /// 15 are never copied.
        /// </summary>
        public static string[] ca_attrid_tab_org = new string[]
        {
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
            ""
        };

    }
}
