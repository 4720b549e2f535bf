/*
 * Keeps five static string tables (object types, control-job attribute ids, substrate attribute
 * ids, control-job commands and substrate commands) that map names to numeric indexes and back.
 * Each table has an Init method and a Term method. Init copies names from the matching "_org" list
 * into a new array sized by a MAX constant, stopping at the list's null entry. Term empties the
 * table and sets its size to zero. Set methods rename a slot, and Get methods turn a name into an
 * index or an index into a name; name searches stop at the first null slot. Init must run before
 * the lookups, which index the arrays directly.
 */
using System;

namespace CYVADOR
{
  public class class_ObjTab
  {
    /// <summary>
    /// Array length for obj_type_tab; the source list has two names, so slots 2 and 3 stay null and
    /// the name search ends at slot 2.
    /// </summary>
    public const int MAX_OBJ_TYPE_TAB = 4;
    /// <summary>
    /// Zero until InitObjTypeTab runs, so SetObjTypeName rejects every index before then.
    /// </summary>
    private static int max_obj_type_tab = 0;
    private static string[] obj_type_tab = null;
    /// <summary>
    /// Null marks the end of each "_org" list; Init copies up to it.
    /// </summary>
    private static string[] obj_type_tab_org = { "ControlJob", "Substrate", null };

    /* CjObjAttributeId setting values */
    public const int MAX_CJ_ATTRID_TAB = 14;
    /// <summary>
    /// Starts at the full size even before InitCjObjAttrIdTab runs, and drops to 0 in
    /// TermCjObjAttrIdTab.
    /// </summary>
    private static int max_cj_attrid_tab = MAX_CJ_ATTRID_TAB;
    public static string[] cj_attrid_tab = null;
    /// <summary>
    /// Twelve names, so after Init slots 12 and 13 stay null and end GetCjObjAttrIdIndex's search.
    /// </summary>
    public static string[] cj_attrid_tab_org =
        new string[] {"ObjID","CarrierInputSpec","CurrentPRJob","DataCollectionPlan",
      "MtrlOutByStatus","MtrlOutSpec","PauseEvent","ProcessingCtrlSpec",
      "ProcessOrderMgmt","PRJobStatusList","StartMethod",
      "State",null};

    /* SbstObjAttributeId setting values */
    public const int MAX_SUBST_ATTRID_TAB = 14;
    private static int max_subst_attrid_tab = MAX_SUBST_ATTRID_TAB;
    public static string[] subst_attrid_tab = null;
    /// <summary>
    /// Fourteen names fill all 14 slots, so the copy loop ends on the array length rather than on
    /// the null, and GetSubstObjAttrIdIndex stops on its max_subst_attrid_tab bound.
    /// </summary>
    public static string[] subst_attrid_tab_org =
      new string[] {"ObjID","AcquiredID","BatchLocID","LocID",
      "MaterialStatus","SubstDestination","SubstHistry","SubstIDStatus",
      "SubstLocID","SubstProcState","SubstSource","SubstState","SubstType",
      "SubstUsage",null};

    /* CJ_Command setting values */
    public const int MAX_CJ_CMD_TAB = 10;
    private static int max_cj_cmd_tab = MAX_CJ_CMD_TAB;
    public static string[] cj_cmd_tab = null;
    /// <summary>
    /// Eight names in a 10-slot table, leaving two null slots at the end.
    /// </summary>
    public static string[] cj_cmd_tab_org = {"CjStart","CjPause","CjResume",
      "CjCancel","CjDeselect","CjStop","CjAbort","CJHOQ",null};

		/* Subst_Command setting values */
    public const int MAX_SBS_CMD_TAB = 6;
    private static int max_sbs_cmd_tab = MAX_SBS_CMD_TAB;
    public static string[] sbs_cmd_tab = null;
    /// <summary>
    /// Four names in a 6-slot table.
    /// </summary>
    public static string[] sbs_cmd_tab_org = {"CancelSubstrate",
			"ChangeSubstrateState","ProceedWithSubstrate",
			"UpdateSubstrateObject",null};

		//--------  Object_Type  -------------------------------
    public static void InitObjTypeTab()
    {
      // Clears any earlier table first, so Init also resets names changed by SetObjTypeName.
      TermObjTypeTab();
      max_obj_type_tab = MAX_OBJ_TYPE_TAB;

      obj_type_tab = new string[max_obj_type_tab];
      for (int i = 0; i < max_obj_type_tab; i++)
      {
        if (obj_type_tab_org[i] == null) break;
        obj_type_tab[i] = obj_type_tab_org[i];
      }
    }
    //--------
    public static void TermObjTypeTab()
    {
      // Nothing to clear when Init never ran or Term already ran, so a repeated call returns at
      // once.
      if (obj_type_tab == null) return;

      for (int i = 0; i < max_obj_type_tab; i++)
      {
        if (obj_type_tab[i] != null)
        {
          obj_type_tab[i] = null;
        }
      }
      // With the size at 0, Set calls fail with -1 until the next Init.
      max_obj_type_tab = 0;
      obj_type_tab = null;
    }
    //--------
    public static int SetObjTypeName(int index, string name)
    {
      // Returns 0 on success and -1 for an index outside the current table; storing null shortens
      // the searchable list, since lookups stop at the first null slot.
      if (index < 0 || index >= max_obj_type_tab) return (-1);
      obj_type_tab[index] = name;
      return (0);
    }
    //--------
    public static int GetObjTypeIndex(string objtype)
    {
      // Has no upper bound and depends on a null slot after the last name; the match is exact,
      // case-sensitive string equality.
      for (int i = 0; ; i++)
      {
        if (obj_type_tab[i] == null) break;
        if (obj_type_tab[i] == objtype) return (i);
      }
      return (-1);
    }
		
    public static string GetObjTypeByIndex(int index)
    {
      // Accepts only 0 and 1, the positions of the two names Init fills; anything else gives null.
      if (index < 0 || index >= 2) return (null);
      return (obj_type_tab[index]);
    }

    //-------- CjObjAttributeId --------------------------------
    public static void InitCjObjAttrIdTab()
    {
      TermCjObjAttrIdTab();
      max_cj_attrid_tab = MAX_CJ_ATTRID_TAB;

      cj_attrid_tab = new string[max_cj_attrid_tab];
      for (int i = 0; i < max_cj_attrid_tab; i++)
      {
        if (cj_attrid_tab_org[i] == null) break;
        cj_attrid_tab[i] = cj_attrid_tab_org[i];
      }
    }
    //--------
    public static void TermCjObjAttrIdTab()
    {
      if (cj_attrid_tab == null) return;

      for (int i = 0; i < max_cj_attrid_tab; i++)
      {
        if (cj_attrid_tab[i] != null)
        {
          cj_attrid_tab[i] = null;
        }
      }
      max_cj_attrid_tab = 0;
      cj_attrid_tab = null;
    }
    //--------
    public static int SetCjObjAttrIdName(int index, string name)
    {
      // Keeps only the low four bits, so an id such as 0x13 maps to slot 3 and a negative value
      // becomes 0..15; 14 and 15 then fail the size check.
      index &= 0x000F;
      if (index < 0 || index >= max_cj_attrid_tab) return (-1);
      cj_attrid_tab[index] = name;
      return (0);
    }
    //--------
    public static int GetCjObjAttrIdIndex(string attrid)
    {
      int j;
      // Both sides are upper-cased, so "objid" matches "ObjID" and returns 0; the other tables'
      // searches are case-sensitive.
      string attrupr = attrid.ToUpper();
      j = 0;
      while (true)
      {
        if (cj_attrid_tab[j] == null) break;
        string cjattrupr = cj_attrid_tab[j].ToUpper();
        if (attrupr == cjattrupr)
        {
          return (j);
        }
        j++;
      }
      return (-1);
    }
    //--------
    public static string GetCjObjAttrIdByIndex(int index)
    {
      // Same four-bit mask as the setter; only slots 0..11, the twelve names from Init, return a
      // name.
      index &= 0x000F;
      if (index < 0 || index > 11) return (null);

      return (cj_attrid_tab[index]);
    }
    //-------- SubstObjAttributeId --------------------------------
    public static void InitSubstAttrIdTab()
    {
      TermSubstAttrIdTab();
      max_subst_attrid_tab = MAX_SUBST_ATTRID_TAB;

      subst_attrid_tab = new string[max_subst_attrid_tab];
      for (int i = 0; i < max_subst_attrid_tab; i++)
      {
        if (subst_attrid_tab_org[i] == null) break;
        subst_attrid_tab[i] = subst_attrid_tab_org[i];
      }
    }
    //--------
    public static void TermSubstAttrIdTab()
    {
      if (subst_attrid_tab == null) return;

      for (int i = 0; i < max_subst_attrid_tab; i++)
      {
        if (subst_attrid_tab[i] != null)
        {
          subst_attrid_tab[i] = null;
        }
      }
      max_subst_attrid_tab = 0;
      subst_attrid_tab = null;
    }
    //--------
    public static int SetSubstObjAttrIdName(int index, string name)
    {
      // Substrate attribute ids start at 0x10, so id 0x12 addresses slot 2 ("BatchLocID" after
      // Init); ids below 0x10 become negative and return -1.
      index -= 0x0010;
      if (index < 0 || index >= max_subst_attrid_tab) return (-1);
      subst_attrid_tab[index] = name;
      return (0);
    }
    //--------
    public static int GetSubstObjAttrIdIndex(string attrid)
    {
      int j;
      for (j = 0; j < max_subst_attrid_tab; j++)
      {
        if (subst_attrid_tab[j] == null) break;
        if (subst_attrid_tab[j] == attrid)
        {
          // Adds back the 0x10 offset, e.g. "LocID" in slot 3 yields 0x13 (19), which
          // SetSubstObjAttrIdName and GetSubstAttrIdByIndex take back to slot 3.
          return (j+0x0010);
        }
      }
      return (-1);
    }
    //--------
    public static string GetSubstAttrIdByIndex(int index)
    {
      // Removes the 0x10 offset the same way as SetSubstObjAttrIdName.
      index -= 0x0010;
      if (index < 0 || index > 29) return (null);

      return (subst_attrid_tab[index]);
    }



		//-------- CJ_Command --------------------------------
    public static void InitCjCmdTab()
    {
      TermCjCmdTab();
      max_cj_cmd_tab = MAX_CJ_CMD_TAB;

      cj_cmd_tab = new string[max_cj_cmd_tab];
      for (int i = 0; i < max_cj_cmd_tab; i++)
      {
        if (cj_cmd_tab_org[i] == null) break;
        cj_cmd_tab[i] = cj_cmd_tab_org[i];
      }
    }
    //--------
    public static void TermCjCmdTab()
    {
      if (cj_cmd_tab == null) return;

      for (int i = 0; i < max_cj_cmd_tab; i++)
      {
        if (cj_cmd_tab[i] != null)
        {
          cj_cmd_tab[i] = null;
        }
      }
      max_cj_cmd_tab = 0;
      cj_cmd_tab = null;
    }
    //--------
    public static int SetCjCmdName(int index, string name)
    {
      if (index < 0 || index >= max_cj_cmd_tab) return (-1);
      cj_cmd_tab[index] = name;
      return (0);
    }
    //--------
    public static int GetCjCmdIndex(string cmd)
    {
      int j;
      for (j = 0; ; j++)
      {
        if (cj_cmd_tab[j] == null) break;
        if (cj_cmd_tab[j] == cmd)
        {
          return (j);
        }
      }
      return (-1);
    }
    //--------
    public static string GetCjCmdByIndex(int index)
    {
			// Returns an empty string, not null, for an index outside 0..9.
			if (index < 0 || index >= MAX_CJ_CMD_TAB) return "";
			return (cj_cmd_tab[index]);
    }
		//-------- Subst_Command --------------------------------
    public static void InitSubstCmdTab()
    {
      TermSubstCmdTab();
      max_sbs_cmd_tab = MAX_SBS_CMD_TAB;

      sbs_cmd_tab = new string[max_sbs_cmd_tab];
      for (int i = 0; i < max_sbs_cmd_tab; i++)
      {
        if (sbs_cmd_tab_org[i] == null) break;
        sbs_cmd_tab[i] = sbs_cmd_tab_org[i];
      }
    }
    //--------
    public static void TermSubstCmdTab()
    {
      if (sbs_cmd_tab == null) return;

      for (int i = 0; i < max_sbs_cmd_tab; i++)
      {
        if (sbs_cmd_tab[i] != null)
        {
          sbs_cmd_tab[i] = null;
        }
      }
      max_sbs_cmd_tab = 0;
      sbs_cmd_tab = null;
    }
    //--------
    public static int SetSubstCmdName(int index, string name)
    {
      if (index < 0 || index >= max_sbs_cmd_tab) return (-1);
      sbs_cmd_tab[index] = name;
      return (0);
    }
    //--------
    public static int GetSubstCmdIndex(string cmd)
    {
      int j;
      for (j = 0; ; j++)
      {
        if (sbs_cmd_tab[j] == null) break;
				if (sbs_cmd_tab[j] == cmd)
        {
          // Reports the slot plus 0x10, e.g. "ChangeSubstrateState" in slot 1 gives 0x11 (17);
          // GetSubstCmdByIndex takes the plain slot number without this offset.
          return (j + 0x0010);
        }
      }
      return (-1);
    }
    //--------
    public static string GetSubstCmdByIndex(int index)
    {
      // Only slots 0..4 pass; slot 4 holds null after Init, since the list has four names.
      if (index < 0 || index > 4) return (null);
			return (sbs_cmd_tab[index]);
    }
    //--------  init tables  before subwindows  --------
    public static void InitObjTypeAndAttrIdTab()
    {
      // Initializes only tables that are still null, so names changed through the Set methods
      // survive a repeated call; the two command tables are not set up here.
      if (obj_type_tab == null) InitObjTypeTab();
      if (cj_attrid_tab == null) InitCjObjAttrIdTab();
      if (subst_attrid_tab == null) InitSubstAttrIdTab();
    }

    //------------------------------------------------
  }
}
