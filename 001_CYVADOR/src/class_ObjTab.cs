/*
 * Keeps five static name tables and converts between a name and its slot number in each: object
 * types, ControlJob attribute IDs, Substrate attribute IDs, ControlJob commands and Substrate
 * commands. Every table has the same lifecycle. An Init method first calls the matching Term
 * method, then allocates an array sized by a MAX constant and copies the matching _org list up to
 * its null terminator. Term clears the slots, sets the capacity field to 0 and drops the array.
 * Substrate attribute numbers carry an offset of 16 in all three of their methods, Substrate
 * command lookups add 16 to their result, and ControlJob attribute numbers passed in are masked to
 * their low four bits. Lookups read the arrays directly, so the matching Init, or
 * InitObjTypeAndAttrIdTab for the first three tables, must run before them.
 */
using System;

namespace CYVADOR {
    /// <summary>
    /// ObjectType命令の名前をコード上の名前に変換するためのテーブル
    /// </summary>
    public class class_ObjTab {

        /// <summary>
        /// Capacity of the object type table; only two names are copied, so slots 2 and 3 stay
        /// null, and slot 2 is where the GetObjTypeIndex scan stops.
        /// </summary>
        public const int MAX_OBJ_TYPE_TAB = 4;
        /// <summary>
        /// Capacity of the ControlJob attribute table; the 12 default names fill slots 0 to 11, and
        /// slots 12 and 13 stay null.
        /// </summary>
        public const int MAX_CJ_ATTRID_TAB = 14;
        /// <summary>
        /// Capacity of the Substrate attribute table; its 14 default names fill every slot, so that
        /// table has no null slot and its lookup relies on the array length to stop.
        /// </summary>
        public const int MAX_SUBST_ATTRID_TAB = 14;

        /// <summary>
        /// Capacity of the ControlJob command table; the eight default names leave slots 8 and 9
        /// null.
        /// </summary>
        public const int MAX_CJ_CMD_TAB = 10;
        /// <summary>
        /// Capacity of the Substrate command table; the four default names leave slots 4 and 5
        /// null.
        /// </summary>
        public const int MAX_SBS_CMD_TAB = 6;

        // ObjectType名のテーブル
        private static string[] obj_type_tab = null;
        /// <summary>
        /// Default names copied by InitObjTypeTab; the trailing null stops the copy, so ControlJob
        /// gets slot 0 and Substrate slot 1.
        /// </summary>
        private static string[] obj_type_tab_org = new string[] {
            "ControlJob", "Substrate", null
        };
        // ObjectType名のテーブルに格納できる最大数
        private static int max_obj_type_tab;

        // ObjectAttributeIDの名前のテーブル
        private static int max_cj_attrid_tab = MAX_CJ_ATTRID_TAB;
        /// <summary>
        /// Working copy filled by InitCjObjAttrIdTab and changed by SetCjObjAttrIdName; it is null
        /// until initialised and again after TermCjObjAttrIdTab.
        /// </summary>
        public static string[] cj_attrid_tab = null;
        /// <summary>
        /// Defaults for the ControlJob attribute table; a name's position in this list is the
        /// number GetCjObjAttrIdIndex returns, e.g. PauseEvent is 6.
        /// </summary>
        public static string[] cj_attrid_tab_org = new string[] {
            "ObjID",
            "CarrierInputSpec",
            "CurrentPRJob",
            "DataCollectionPlan",
            "MtrlOutByStatus",
            "MtrlOutSpec",
            "PauseEvent",
            "ProcessingCtrlSpec",
            "ProcessOrderMgmt",
            "PRJobStatusList",
            "StartMethod",
            "State",
            null,
        };

        // ObjectAttributeIDの名前のテーブル
        private static int max_subst_attrid_tab = MAX_SUBST_ATTRID_TAB;
        public static string[] subst_attrid_tab = null;
        /// <summary>
        /// Defaults for the Substrate attribute table; a name's position plus 16 is its number,
        /// e.g. LocID at position 3 is 19.
        /// </summary>
        public static string[] subst_attrid_tab_org = new string[] {
            "ObjID",
            "AcquiredID",
            "BatchLocID",
            "LocID",
            "MaterialStatus",
            "SubstDestination",
            "SubstHistry",
            "SubstIDStatus",
            "SubstLocID",
            "SubstProcState",
            "SubstSource",
            "SubstState",
            "SubstType",
            "SubstUsage",
            null,
        };

        // ObjectCommandの名前のテーブル
        private static int max_cj_cmd_tab = MAX_CJ_CMD_TAB;
        public static string[] cj_cmd_tab = null;
        /// <summary>
        /// Defaults for the ControlJob command table; a name's position is its command number, e.g.
        /// CjCancel is 3.
        /// </summary>
        public static string[] cj_cmd_tab_org = new string[] {
            "CjStart",
            "CjPause",
            "CjResume",
            "CjCancel",
            "CjDeselect",
            "CjStop",
            "CjAbort",
            "CJHOQ",
            null,
        };

        private static int max_sbs_cmd_tab = MAX_SBS_CMD_TAB;
        public static string[] sbs_cmd_tab = null;
        /// <summary>
        /// Defaults for the Substrate command table; GetSubstCmdIndex reports position plus 16,
        /// e.g. ProceedWithSubstrate gives 18.
        /// </summary>
        public static string[] sbs_cmd_tab_org = new string[] {
            "CancelSubstrate",
            "ChangeSubstrateState",
            "ProceedWithSubstrate",
            "UpdateSubstrateObject",
            null
        };



        /// <summary>
        /// ObjectTypeの名前のテーブルを初期化する
        /// </summary>
        public static void InitObjTypeTab() {

            // Discards any existing table first, so re-initialising replaces names changed through
            // SetObjTypeName with the defaults.
            TermObjTypeTab();

            // Restores the capacity that TermObjTypeTab set to 0; SetObjTypeName checks indices
            // against this field.
            max_obj_type_tab = MAX_OBJ_TYPE_TAB;

            obj_type_tab = new string[max_obj_type_tab];

            for (int ii = 0; ii < max_obj_type_tab &&
                obj_type_tab_org[ii] != null; ii++) {
                obj_type_tab[ii] = obj_type_tab_org[ii];
            }
        }

        /// <summary>
        /// ObjectTypeの名前のテーブルを破棄する。
        /// </summary>
        public static void TermObjTypeTab() {

            // Returns early when nothing is allocated, leaving the capacity field as it is.
            if (obj_type_tab == null) {
                return;
            }

            // Clears each slot before dropping the array; the stored capacity equals the array
            // length that InitObjTypeTab allocated.
            for (int ii = 0; ii < max_obj_type_tab; ii++) {
                if (obj_type_tab[ii] != null) {
                    obj_type_tab[ii] = null;
                }
            }
            // With capacity 0, every SetObjTypeName call returns -1 until InitObjTypeTab runs
            // again; this also holds before the first init, since the field starts at 0.
            max_obj_type_tab = 0;
            obj_type_tab = null;
        }

        /// <summary>
        /// ObjectType名のテーブルにObjectType名を登録する
        /// </summary>
        /// <param name="index">テーブルに格納するインデックス</param>
        /// <param name="name">ObjectType名(例: ControlJob, Substrate)</param>
        /// <returns>0 : 正常に登録完了</returns>
        /// <returns>-1 : 引数エラー</returns>
        public static int SetObjTypeName(int index, string name) {

            // The bound comes from the live capacity, so indices 0 to 3 are accepted after init; a
            // stored null ends later name scans at that slot.
            if (index < 0 || index >= max_obj_type_tab) {
                return (-1);
            }

            obj_type_tab[index] = name;

            return 0;
        }

        /// <summary>
        /// ObjectType名のテーブルから、与えられた名前を検索して、そのIndexを返す
        /// (例 : ControlJob -> 0, Substrate -> 1)
        /// </summary>
        /// <param name="objtype">ObjectType名</param>
        /// <returns>0 以上 : 見つかったインデックス</returns>
        /// <returns>0 未満 : 引数エラー</returns>
        public static int GetObjTypeIndex(string objtype) {

            // The scan ends at a null slot or at the end of the table, whichever comes first.
            for (int ii = 0; ii < obj_type_tab.Length && obj_type_tab[ii] != null; ii++) {
                // The comparison is ordinal and case-sensitive, unlike GetCjObjAttrIdIndex; e.g.
                // "controljob" gives -1.
                if (obj_type_tab[ii] == objtype) {
                    return ii;
                }
            }
            return (-1);
        }

        /// <summary>
        /// 与えられたIndexに対応するObjectType名を返す。
        /// </summary>
        /// <param name="index">Index(0: ControlJob, 1: Substrate)</param>
        /// <returns>0 以外 : ObjectType名(例 ControlJob, Substrate)</returns>
        /// <returns>0 : 引数エラー</returns>
        public static string GetObjTypeByIndex(int index) {

            // Accepts 0 to 2 (MAX_OBJ_TYPE_TAB - 2); slot 2 holds null after init, so only 0 and 1
            // give a name.
            if (index < 0 || index > (MAX_OBJ_TYPE_TAB - 2) ) {
                return (null);
            }

            return obj_type_tab[index];
        }

        /// <summary>
        /// ControlJobのObjectAttributeID名のテーブルを初期化する
        /// </summary>
        public static void InitCjObjAttrIdTab() {

            // Discards any current table, so names set earlier are replaced by the defaults.
            TermCjObjAttrIdTab();

            // The capacity is restored from the constant because TermCjObjAttrIdTab leaves it at
            // 0.
            max_cj_attrid_tab = MAX_CJ_ATTRID_TAB;

            cj_attrid_tab = new string[max_cj_attrid_tab];

            for (int ii = 0; ii < max_cj_attrid_tab &&
                cj_attrid_tab_org[ii] != null; ii++) {
                cj_attrid_tab[ii] = cj_attrid_tab_org[ii];
            }
        }

        /// <summary>
        /// ControlJobのObjectAttributeID名のテーブルを破棄する。
        /// </summary>
        public static void TermCjObjAttrIdTab() {

            if (cj_attrid_tab == null) {
                return;
            }

            for (int ii = 0; ii < max_cj_attrid_tab; ii++) {
                if (cj_attrid_tab[ii] != null) {
                    cj_attrid_tab[ii] = null;
                }
            }
            // Capacity 0 makes SetCjObjAttrIdName reject every index until the table is
            // initialised again.
            max_cj_attrid_tab = 0;
            cj_attrid_tab = null;
        }

        /// <summary>
        /// ControlJobのObjectAttributeID名のテーブルに文字列を登録する
        /// </summary>
        /// <param name="index">テーブルに格納するインデックス</param>
        /// <param name="name">ObjectAttributeID名(例: ObjID, CarrierInputSpec)</param>
        /// <returns>0 : 正常に登録完了</returns>
        /// <returns>-1 : 引数エラー</returns>
        public static int SetCjObjAttrIdName(int index, string name) {

            // Keeps only the low four bits, so the result is 0 to 15 and never negative; e.g. 0x1B
            // (27) becomes 11, State, while 14 and 15 fail the capacity check below.
            index &= 0x0F;

            if (index < 0 || index >= max_cj_attrid_tab) {
                return (-1);
            }

            cj_attrid_tab[index] = name;

            return 0;
        }

        /// <summary>
        /// ControlJobのObjectAttributeID名のテーブルから、与えられた文字列を
        /// 検索して、そのIndexを返す
        /// (例 : ObjID -> 0, CarrierInputSpec -> 1)
        /// </summary>
        /// <param name="attrid">ObjectAttributeID名</param>
        /// <returns>0 以上 : 見つかったインデックス</returns>
        /// <returns>0 未満 : 引数エラー</returns>
        public static int GetCjObjAttrIdIndex(string attrid) {

            int ii;

            // Both sides are upper-cased before comparing, so "objid" matches ObjID and returns 0.
            string attridUp = attrid.ToUpper();

            // Stops at the first null slot, which is slot 12 after init, or at the end of the
            // array.
            for (ii = 0; ii < cj_attrid_tab.Length && cj_attrid_tab[ii] != null; ii++) {
                string attridTabUp = cj_attrid_tab[ii].ToUpper();
                if (attridUp == attridTabUp) {
                    return ii;
                }
            }
            return (-1);
        }

        /// <summary>
        /// 与えられたIndexに対応するControlJobのObjectAttributeID名を返す。
        /// </summary>
        /// <param name="index">Index(0: ObjID, 1: CarrierInputSpec, ...)</param>
        /// <returns>0 以外 : ObjectAttributeID名</returns>
        /// <returns>0 : 引数エラー</returns>
        public static string GetCjObjAttrIdByIndex(int index) {

            // Masked as in SetCjObjAttrIdName, so 0x10 and 0 both address ObjID.
            index &= 0x0F;

            // The upper bound is 14 - 1 - 2 = 11, so only the twelve default slots are readable;
            // e.g. 11 gives State and 12 gives null.
            if (index < 0 || index > (MAX_CJ_ATTRID_TAB - 1 - 2)) {
                return (null);
            }

            return cj_attrid_tab[index];
        }

        /// <summary>
        /// SubstrateのObjectAttributeID名のテーブルを初期化する
        /// </summary>
        public static void InitSubstAttrIdTab() {

            TermSubstAttrIdTab();

            max_subst_attrid_tab = MAX_SUBST_ATTRID_TAB;

            subst_attrid_tab = new string[max_subst_attrid_tab];

            // All 14 default names fit, so the copy ends on the capacity test rather than on the
            // null terminator.
            for (int ii = 0; ii < max_subst_attrid_tab && 
                subst_attrid_tab_org[ii] != null; ii++) {
                subst_attrid_tab[ii] = subst_attrid_tab_org[ii];
            }
        }

        /// <summary>
        /// SubstrateのObjectAttributeID名のテーブルを破棄する
        /// </summary>
        public static void TermSubstAttrIdTab() {

            if (subst_attrid_tab == null) {
                return;
            }

            for (int ii = 0; ii < max_subst_attrid_tab; ii++) {
                if (subst_attrid_tab[ii] != null) {
                    subst_attrid_tab[ii] = null;
                }
            }
            // Capacity 0 makes SetSubstObjAttrIdName reject every number afterwards.
            max_subst_attrid_tab = 0;
            subst_attrid_tab = null;
        }

        /// <summary>
        /// SubstrateのObjectAttributeID名のテーブルに文字列を登録する
        /// </summary>
        /// <param name="index">テーブルに格納するインデックス</param>
        /// <param name="name">
        ///     ObjectAttributeID名(例: ObjID, AcquiredID, BatchLocID, LocID, 
        /// MaterialStatus...)
        /// </param>
        /// <returns>0 : 正常に登録完了</returns>
        /// <returns>-1 : 引数エラー</returns>
        public static int SetSubstObjAttrIdName(int index, string name) {

            // Substrate attribute numbers start at 16; e.g. 16 maps to slot 0 and 29 to slot 13,
            // while 30 and any number below 16 return -1.
            index -= 16;

            if (index < 0 || index >= max_subst_attrid_tab) {
                return (-1);
            }

            subst_attrid_tab[index] = name;

            return 0;
        }

        /// <summary>
        /// SubstrateのObjectAttributeID名のテーブルから、与えられた文字列を
        /// 検索して、そのIndexを返す
        /// (例 : ObjID -> 16, AcquiredID -> 17, BatchLocID -> 18, LocID -> 19, 
        /// MaterialStatus -> 20, ...)
        /// </summary>
        /// <param name="attrid">ObjectAttributeID名</param>
        /// <returns>0 以上 : 見つかったインデックス</returns>
        /// <returns>0 未満 : 引数エラー</returns>
        public static int GetSubstObjAttrIdIndex(string attrid) {

            int ii = 0;

            // Exact, case-sensitive compare; the length bound matters here because a freshly
            // initialised table has no null slot.
            for (ii = 0; ii < subst_attrid_tab.Length &&
                subst_attrid_tab[ii] != null; ii++) {
                if (subst_attrid_tab[ii] == attrid) {
                    // Adds the same offset of 16 that the Set and ByIndex methods subtract, e.g.
                    // BatchLocID in slot 2 returns 18.
                    return (ii + 16);
                }
            }
            return (-1);
        }

        /// <summary>
        /// 与えられたIndexに対応するSubstrateのObjectAttributeID名を返す。
        /// </summary>
        /// <param name="index">Index(16: ObjID, 17: AcquiredID, 18: BatchLocID, 19: LocID, ...)</param>
        /// <returns>0 以外 : ObjectAttributeID名</returns>
        /// <returns>0 : 引数エラー</returns>
        public static string GetSubstAttrIdByIndex(int index) {

            index -= 16;

            // Accepts 16 to 29, one number for each slot of the 14-slot table.
            if (index < 0 || index > (MAX_SUBST_ATTRID_TAB - 1)) {
                return (null);
            }

            return subst_attrid_tab[index];
        }

        /// <summary>
        /// ControlJobのObjectCommand名のテーブルを初期化する
        /// </summary>
        public static void InitCjCmdTab() {

            // Discards any current table first, so names set by SetCjCmdName are replaced by the
            // defaults.
            TermCjCmdTab();

            max_cj_cmd_tab = MAX_CJ_CMD_TAB;

            cj_cmd_tab = new string[max_cj_cmd_tab];

            // Copying starts at slot 0, so CjStart through CJHOQ land in slots 0 to 7.
            for (int ii = 0; ii < max_cj_cmd_tab
                && cj_cmd_tab_org[ii] != null; ii++) {
                cj_cmd_tab[ii] = cj_cmd_tab_org[ii];
            }
        }

        /// <summary>
        /// ControlJobのObjectCommand名のテーブルを破棄する
        /// </summary>
        public static void TermCjCmdTab() {

            if (cj_cmd_tab == null) {
                return;
            }

            for (int ii = 0; ii < max_cj_cmd_tab; ii++) {
                if (cj_cmd_tab[ii] != null) {
                    cj_cmd_tab[ii] = null;
                }
            }
            max_cj_cmd_tab = 0;
            cj_cmd_tab = null;
        }

        /// <summary>
        /// ControlJobのObjectCommand名のテーブルに文字列を登録する
        /// </summary>
        /// <param name="index">テーブルに格納するインデックス</param>
        /// <param name="name">ObjectCommand名(例: CjStart, CjStop, ...)</param>
        /// <returns>0 : 正常に登録完了</returns>
        /// <returns>-1 : 引数エラー</returns>
        public static int SetCjCmdName(int index, string name) {

            // Accepts 0 to 9 after init; the check uses the live capacity, which is 0 after
            // TermCjCmdTab.
            if (index < 0 || index >= max_cj_cmd_tab) {
                return (-1);
            }

            cj_cmd_tab[index] = name;

            return 0;
        }

        /// <summary>
        /// ControlJobのObjectCommand名のテーブルから、与えられた文字列を
        /// 検索して、そのIndexを返す
        /// (例 : CjStart -> 0, CjPause -> 1, ...)
        /// </summary>
        /// <param name="cmd">ObjectCommand名</param>
        /// <returns>0 以上 : 見つかったインデックス</returns>
        /// <returns>0 未満 : 引数エラー</returns>
        public static int GetCjCmdIndex(string cmd) {

            // There is no length bound here: the scan stops only at a null slot or a match, and
            // after init slot 8 is the first null.
            for (int ii = 0; cj_cmd_tab[ii] != null; ii++) {
                if (cj_cmd_tab[ii] == cmd) {
                    return ii;
                }
            }
            return (-1);
        }

        /// <summary>
        /// 与えられたIndexに対応するControlJobのObjectCommand名を返す。
        /// </summary>
        /// <param name="index">Index(0: CjStart, 1: CjPause, ...)</param>
        /// <returns>0 以外 : ObjectCommand名(例 CjStart, CjStop, ...)</returns>
        /// <returns>0 : 引数エラー</returns>
        public static string GetCjCmdByIndex(int index) {

            // Out-of-range indices give an empty string, while slots 8 and 9 are in range but hold
            // null after init, so callers may receive either.
            if (index < 0 || index >= MAX_CJ_CMD_TAB) {
                return ("");
            }

            return cj_cmd_tab[index];
        }

        /// <summary>
        /// SubstrateのObjectCommand名のテーブルを初期化する
        /// </summary>
        public static void InitSubstCmdTab() {

            // Discards any current table first, so names set by SetSubstCmdName are replaced by
            // the defaults.
            TermSubstCmdTab();

            max_sbs_cmd_tab = MAX_SBS_CMD_TAB;

            sbs_cmd_tab = new string[max_sbs_cmd_tab];

            // Copying starts at slot 0 as in InitCjCmdTab. CancelSubstrate through
            // UpdateSubstrateObject land in slots 0 to 3.
            for (int ii = 0; ii < max_sbs_cmd_tab
                && sbs_cmd_tab_org[ii] != null; ii++) {
                sbs_cmd_tab[ii] = sbs_cmd_tab_org[ii];
            }
        }

        /// <summary>
        /// SubstrateのObjectCommand名のテーブルを破棄する。
        /// </summary>
        public static void TermSubstCmdTab() {

            if (sbs_cmd_tab == null) {
                return;
            }

            for (int ii = 0; ii < max_sbs_cmd_tab; ii++) {
                if (sbs_cmd_tab[ii] != null) {
                    sbs_cmd_tab[ii] = null;
                }
            }
            max_sbs_cmd_tab = 0;
            sbs_cmd_tab = null;
        }

        /// <summary>
        /// SubstrateのObjectCommand名のテーブルに文字列を登録する
        /// </summary>
        /// <param name="index">テーブルに格納するインデックス</param>
        /// <param name="name">ObjectCommand名</param>
        /// <returns>0 : 正常に登録完了</returns>
        /// <returns>-1 : 引数エラー</returns>
        public static int SetSubstCmdName(int index, string name) {

            // Accepts zero-based slots 0 to 5 with no 16 offset, although GetSubstCmdIndex reports
            // slot numbers plus 16.
            if (index < 0 || index >= max_sbs_cmd_tab) {
                return (-1);
            }

            sbs_cmd_tab[index] = name;

            return 0;
        }

        /// <summary>
        /// SubstrateのObjectCommand名のテーブルから、与えられた文字列を
        /// 検索して、そのIndexを返す
        /// </summary>
        /// <param name="cmd">ObjectCommand名</param>
        /// <returns>0 以上 : 見つかったインデックス</returns>
        /// <returns>0 未満 : 引数エラー</returns>
        public static int GetSubstCmdIndex(string cmd) {

            // As in GetCjCmdIndex, the scan depends on reaching a null slot; slot 4 is the first
            // one after init.
            for (int ii = 0; sbs_cmd_tab[ii] != null; ii++) {
                if (sbs_cmd_tab[ii] == cmd) {
                    // E.g. CancelSubstrate in slot 0 returns 16.
                    return (ii + 16);
                }
            }
            return (-1);
        }

        /// <summary>
        /// 与えられたIndexに対応するSubstrateのObjectCommand名を返す。
        /// </summary>
        /// <param name="index">Index</param>
        /// <returns>0 以外 : ObjectCommand名</returns>
        /// <returns>0 : 引数エラー</returns>
        public static string GetSubstCmdByIndex(int index) {

            // Takes a zero-based slot and accepts 0 to 4 (MAX_SBS_CMD_TAB - 2); slot 4 is null
            // after init, and the 16-based numbers from GetSubstCmdIndex fall outside this range.
            if (index < 0 || index > (MAX_SBS_CMD_TAB - 2)) {
                return (null);
            }

            return sbs_cmd_tab[index];
        }

        /// <summary>
        /// ObjectType名とObjectAttributeID名のテーブルが未初期化なら初期化する
        /// </summary>
        public static void InitObjTypeAndAttrIdTab() {

            // Each table is initialised only when it is absent, so names already set are kept; the
            // two command tables are not handled here and need InitCjCmdTab and InitSubstCmdTab.
            if (obj_type_tab == null) {
                InitObjTypeTab();
            }
            if (class_ObjTab.cj_attrid_tab == null) {
                class_ObjTab.InitCjObjAttrIdTab();
            }
            if (class_ObjTab.subst_attrid_tab == null) {
                class_ObjTab.InitSubstAttrIdTab();
            }
        }
    }
}
