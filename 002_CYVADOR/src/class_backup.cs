/*
 * Writes rotating backup files for a set of indexed data categories (EC, SV, DV, RP, CE, PP, FPP,
 * RCP, PRJ and others), each saved as an HSMS-style message behind a 4-byte length prefix. A
 * background thread started by start_backup_thread visits one category per time slot. When that
 * category's v_change flag is set and its enable_list entry is nonzero, the thread calls the
 * category's backup_info; backup_all does the same for every changed category at once, and both
 * hold backup_lock so their writes never overlap. Each backup_info builds a list of a timestamp
 * plus one entry per item and, only if every entry encoded, shifts the four generation files down
 * and writes generation 0. setup_all_backup_file must run before any backup so that name_list
 * holds the paths, and nothing is written in edit mode.
 */
using System;
using System.Threading;
using System.Windows.Forms;
using System.IO;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    /// <summary>
    /// Static-only service: the public constructor sets nothing, and every field and method below
    /// is static and shared by all callers and by the backup thread.
    /// </summary>
    public class class_backup
    {
        //	---- V-INFO ---------
        public const int BE_EC = (0);
        public const int BE_SV = (1);
        public const int BE_DV = (2);

        //	---- RP-INFO ---------
        public const int BE_RP = (3);

        //	---- CEID-INFO ---------
        public const int BE_CE = (4);

        //	---- PPID-INFO ---------
        public const int BE_PP = (5);

        //	---- FPPID-INFO ---------
        public const int BE_FPP = (6);

        //	---- RCPID-INFO ---------
        public const int BE_RCP = (7);

        //	---- CAR-INFO ---------
        public const int BE_CAR = (8);

        //	---- SUBST(CST)-INFO ---------
        public const int BE_SUBST = (9);

        //	---- PRJ-INFO ---------
        public const int BE_PRJ = (10);

        //	---- CJ-INFO ---------
        public const int BE_CJ = (11);

        //	---- RECIPE-TIMER-CID ---------
        public const int BE_RTC = (12);

        //	---- POD(port)-INFO ---------
        public const int BE_POD = (13);

        /// <summary>
        /// Number of category codes, BE_EC (0) through BE_POD (13); it sizes enable_list and the
        /// first dimension of name_list, and the index checks below reject codes outside 0..13.
        /// </summary>
        private const int MAX_BE_COUNT = (14);
        
        /// <summary>
        /// Any nonzero value enables a category, because the thread tests get_backup_flag(...) !=
        /// 0. All entries start at 0, so automatic backups stay off until init_backup_flag or
        /// set_backup_flag turns them on.
        /// </summary>
        private static int[] enable_list = new int[MAX_BE_COUNT]; // 0:백업안함 1:백업함

        public const int K_SLEEP = (100);
        public const int K_INT = (20);

        /// <summary>
        /// Slot numbers of backup_thread's pass counter at which each category is checked. At about
        /// 100 ms per pass, neighbouring slots are roughly 2 s apart, and one full cycle up to
        /// K_CE_TIME (280) takes about 28 s.
        /// </summary>
        public const int K_EC_TIME = (20);
        public const int K_SV_TIME = (40);
        public const int K_DV_TIME = (60);
        public const int K_PP_TIME = (80);
        public const int K_FPP_TIME = (100);
        public const int K_RCP_TIME = (120);
        public const int K_CAR_TIME = (140);
        public const int K_SUBST_TIME = (160);
        public const int K_CJ_TIME = (180);
        public const int K_PRJ_TIME = (200);
        public const int K_RTC_TIME = (220);
        public const int K_POD_TIME = (240);

        public const int K_RP_TIME = (260);
        public const int K_CE_TIME = (280);

        public const int BKUP_INTERVAL = (600); // 600 ==> 1분

        /// <summary>
        /// Generations kept per category: files _bkup0 (newest) to _bkup3 (oldest). Each new backup
        /// makes shift_backup_file drop the oldest one.
        /// </summary>
        public const int MAX_BACKUP_GENERATION = (4);

        /// <summary>
        /// Handle of the most recently started backup thread; start_backup_thread overwrites it on
        /// each call, and stop_backup_thread does not wait on it.
        /// </summary>
        private static Thread thread;
        /// <summary>
        /// Set to 1 by stop_backup_thread. The loop polls it after every 10 ms sleep and at the top
        /// of each pass, so the thread ends shortly after its current pass.
        /// </summary>
        private static int abort_flag = 0;
        /// <summary>
        /// Becomes 1 when backup_thread enters its loop and returns to 0 only after the loop exits.
        /// A caller can poll it through get_active_flag to learn when the thread has really
        /// stopped.
        /// </summary>
        private static int active_flag = 0;
        /// <summary>
        /// Serialises a backup_thread pass with backup_all, so one category's shift and write never
        /// run twice at the same time. The thread sleeps outside the lock, so backup_all normally
        /// gets it within one pass.
        /// </summary>
        private static readonly object backup_lock = new object();

        //-------------------------------- backup for MEM init ------------------
        private static T_RESTORE_OPTION list;
        /// <summary>
        /// Twelve per-category restore flags, kept in the private static list. The struct has no
        /// field for RTC or POD, so set_restore_flag ignores those codes and get_restore_flag reads
        /// them as 0.
        /// </summary>
        public struct T_RESTORE_OPTION
        {
            public int EC_flag;
            public int SV_flag;
            public int DV_flag;
            public int RP_flag;
            public int CE_flag;
            public int PP_flag;
            public int FPP_flag;
            public int RCP_flag;

            public int PRJ_flag;
            public int CJ_flag;
            public int CAR_flag;
            public int SUBST_flag;
        };

        //-------- sxfy's function code and base function code
        public static int S_EC = 99;
        /// <summary>
        /// Stream and function numbers that setup_DSHMSG puts in each category's backup message
        /// header. Every category uses stream 99 with its own function number (EC 1, SV 3, ...
        /// SUBST 23).
        /// </summary>
        public static int F_EC = 1;
        public static int S_SV = 99;
        public static int F_SV = 3;
        public static int S_DV = 99;
        public static int F_DV = 5;
        public static int S_RP = 99;
        public static int F_RP = 7;
        public static int S_CE = 99;
        public static int F_CE = 9;
        public static int S_PP = 99;
        public static int F_PP = 11;
        public static int S_FPP = 99;
        public static int F_FPP = 13;
        public static int S_RCP = 99;
        public static int F_RCP = 15;
        public static int S_PRJ = 99;
        public static int F_PRJ = 17;
        public static int S_CJ = 99;
        public static int F_CJ = 19;
        public static int S_CAR = 99;
        public static int F_CAR = 21;
        public static int S_SUBST = 99;
        public static int F_SUBST = 23;

        /// <summary>
        /// Base file names in BE_ code order (EC is 0, POD is 13). setup_all_backup_file pairs
        /// entry i with code i, so reordering this list changes which file each category writes.
        /// </summary>
        public static String[] top_name_list = { "EC", "SV", "DV", "RP", "CE", "PP", "FPP", "RCP", "CAR", "SUBST", "PRJ", "CJ", "RTC", "POD" };
        /// <summary>
        /// Full backup paths indexed by [category code, generation] and filled by
        /// setup_backup_file; every entry stays null until then.
        /// </summary>
        public static String[,] name_list = new String[MAX_BE_COUNT, MAX_BACKUP_GENERATION];

        public class_backup()
        {
        }

        /// <summary>
        /// Same values as the BE_ codes, category for category.
        /// </summary>
        public const int K_EC_BKUP = (0);
        public const int K_SV_BKUP = (1);
        public const int K_DV_BKUP = (2);
        public const int K_RP_BKUP = (3);
        public const int K_CE_BKUP = (4);
        public const int K_PP_BKUP = (5);
        public const int K_FPP_BKUP = (6);
        public const int K_RCP_BKUP = (7);
        public const int K_CAR_BKUP = (8);
        public const int K_SUBST_BKUP = (9);
        public const int K_PRJ_BKUP = (10);
        public const int K_CJ_BKUP = (11);
        public const int K_RTC_BKUP = (12);
        public const int K_POD_BKUP = (13);
        public const int K_NO_OF_BKUP = ( 14);

        public const int MAX_GEN = (4);

        /// <summary>
        /// Sets one enable value for all fourteen category codes; for example, init_backup_flag(1)
        /// turns on automatic backup for every category the thread visits.
        /// </summary>
        public static void init_backup_flag(int flag)
        {
            for (int i = 0; i < MAX_BE_COUNT; i++)
            {
                enable_list[i] = flag;
            }            
        }

        /// <summary>
        /// Returns -1 and changes nothing for a code outside 0..13; otherwise stores flag and
        /// returns 0.
        /// </summary>
        public static int set_backup_flag(int v_index, int flag)
        {
            if (v_index < 0 || v_index >= MAX_BE_COUNT) return -1;
            enable_list[v_index] = flag;
            return 0;
        }
        
        /// <summary>
        /// Returns -1 for a code outside 0..13. Because -1 is nonzero, a caller that only tests !=
        /// 0 reads an invalid code as enabled.
        /// </summary>
        public static int get_backup_flag(int v_index)
        {
            if (v_index < 0 || v_index >= MAX_BE_COUNT) return -1;            
            return enable_list[v_index];
        }

        /// <summary>
        /// Clears abort_flag only when a backup path is configured; otherwise it returns with
        /// abort_flag unchanged.
        /// </summary>
        public static void init_backup_service()
        {
            if (EngAPI.config.bkup_path == "") return;
            abort_flag = 0;
        }

        /// <summary>
        /// Does nothing in edit mode. Otherwise it clears abort_flag and starts a new foreground
        /// thread running backup_thread, which keeps the process alive until abort_flag is set.
        /// </summary>
        public static void start_backup_thread()
        {
            if (EngAPI.get_edit_mode() != 0) return;
            abort_flag = 0;
            thread = new Thread(backup_thread);
            thread.Start();
            EngAPI.OutLog( " <thread>  backup_thread() start");
        }

        public static void stop_backup_thread()
        {
            // backup_all takes backup_lock, so if the thread is mid-pass this first waits for that
            // pass to finish. Flushing here, before abort_flag is raised, saves changes made since
            // each category's last slot. The method returns without waiting for the thread to
            // exit.
            backup_all();
            abort_flag = 1;
        }

        public static int get_active_flag()
        {
            return (active_flag);
        }

        /// <summary>
        /// Each pass does three things: under backup_lock it increments the slot counter, backs up
        /// the category whose K_*_TIME equals the counter if its data changed, then sleeps and
        /// wraps. Trace: pass 20 checks EC, 40 SV, 60 DV, and so on up to 280 for CE. Pass 281
        /// resets the counter, so each category is checked once per 281 passes.
        /// </summary>
        private static void backup_thread()
        {
            EngAPI.OutLog( " <thread>  backup_thread() start");
            active_flag = 1;
            int ec_i_time = 0;
            int i = 0;

            // Ten sleeps of 10 ms make one pass about 100 ms. Checking abort_flag after each sleep
            // lets a stop take effect within about 10 ms instead of a whole pass.
            int k_int = 10; // 초 10ms

            while (abort_flag == 0)
            {
                lock (backup_lock)
                {
                // The slot times are distinct, so at most one branch matches per pass. The
                // branches are not in slot order (CE and RP are tested before PP), but that does
                // not change which pass handles which category.
                ec_i_time++;
                //---------- EC ------------                
                if (ec_i_time == K_EC_TIME)
                {
                    // EC clears v_change before testing the enable flag, and the other categories
                    // clear it after. Either way the flag ends at 0, so a change seen while a
                    // category is disabled is dropped and backup_all will not pick it up later.
                    if (class_EC.v_change != 0)
                    {                        
                        class_EC.v_change = 0;
                        if (get_backup_flag(BE_EC) != 0)
                        {
                            // backup_info runs with backup_lock held, so a slow file write also
                            // delays backup_all and the next sleep.
                            class_backup_EC.backup_info();
                        }
                    }
                }

                //---------- SV ------------                
                else if (ec_i_time == K_SV_TIME)
                {
                    if (class_SV.v_change != 0)
                    {
                        if (get_backup_flag(BE_SV) != 0)
                        {
                            class_backup_SV.backup_info();
                        }
                        class_SV.v_change = 0;
                    }
                }

                //---------- DV ------------                
                else if (ec_i_time == K_DV_TIME)
                {
                    if (class_DV.v_change != 0)
                    {                        
                        if (get_backup_flag(BE_DV) != 0)
                        {
                            class_backup_DV.backup_info();
                        }
                        class_DV.v_change = 0;
                    }
                }

                //---------- CE ------------                
                else if (ec_i_time == K_CE_TIME)
                {
                    if (class_CE.v_change != 0)
                    { 
                        if (get_backup_flag(BE_CE) != 0)
                        {
                            class_backup_CE.backup_info();
                        }
                        class_CE.v_change = 0;
                    }
                }

                //---------- RP ------------                
                else if (ec_i_time == K_RP_TIME)
                {
                    if (class_Report.v_change != 0)
                    {                        
                        if (get_backup_flag(BE_RP) != 0)
                        {
                            class_backup_RP.backup_info();
                        }
                        class_Report.v_change = 0;
                    }
                }

                //---------- PP ------------                
                else if (ec_i_time == K_PP_TIME)
                {
                    if (class_PP.v_change != 0)
                    {                        
                        if (get_backup_flag(BE_PP) != 0)
                        {
                            class_backup_PP.backup_info();
                        }
                        class_PP.v_change = 0;
                    }
                }

                //---------- FPP ------------                
                else if (ec_i_time == K_FPP_TIME)
                {
                    if (class_FPP.v_change != 0)
                    { 
                        if (get_backup_flag(BE_FPP) != 0)
                        {
                            class_backup_FPP.backup_info();
                        }
                        class_FPP.v_change = 0;
                    }
                }

                //---------- RCP ------------                
                else if (ec_i_time == K_RCP_TIME)
                {
                    if (class_RCP.v_change != 0)
                    {                        
                        if (get_backup_flag(BE_RCP) != 0)
                        {
                            class_backup_RCP.backup_info();
                        }
                        class_RCP.v_change = 0;
                    }
                }

                //---------- CAR ------------                
                else if (ec_i_time == K_CAR_TIME)
                {
                    if (class_CAR.v_change != 0)
                    {
                        if (get_backup_flag(BE_CAR) != 0)
                        {
                            class_backup_CAR.backup_info();
                        }
                        class_CAR.v_change = 0;
                    }
                }
                //---------- SUBST ------------                
                else if (ec_i_time == K_SUBST_TIME)
                {
                    if (class_SUBST.v_change != 0)
                    { 
                        if (get_backup_flag(BE_SUBST) != 0)
                        {
                            class_backup_SUBST.backup_info();
                        }
                        class_SUBST.v_change = 0;
                    }
                }
                //---------- CJ ------------                
                else if (ec_i_time == K_CJ_TIME)
                {
                    if (class_CJ.v_change != 0)
                    {                        
                        if (get_backup_flag(BE_CJ) != 0)
                        {
                            class_backup_CJ.backup_info();
                        }
                        class_CJ.v_change = 0;
                    }
                }
                //---------- PRJ ------------                
                else if (ec_i_time == K_PRJ_TIME)
                {
                    if (class_PRJ.v_change != 0)
                    {                        
                        if (get_backup_flag(BE_PRJ) != 0)
                        {
                            class_backup_PRJ.backup_info();
                        }
                        class_PRJ.v_change = 0;
                    }
                }
                } // lock

                for (i = 0; i < 10; i++)
                {
                    Thread.Sleep(k_int);
                    if (abort_flag != 0) break;
                }

                // Wraps after the largest slot, K_CE_TIME (280): the counter reaches 281, resets
                // to 0, and the next pass makes it 1. A new slot time above K_CE_TIME would never
                // match unless this bound is raised.
                if (ec_i_time > K_CE_TIME) ec_i_time = 0;
            }
            EngAPI.OutLog( " <thread>  backup_thread() end");
            active_flag = 0;
        }

        /// <summary>
        /// Unlike the thread, this ignores enable_list: every category whose v_change is set is
        /// backed up and cleared, all in one locked pass. In edit mode it returns at once and
        /// leaves the v_change flags set.
        /// </summary>
        public static void backup_all()
        {            
            if (EngAPI.get_edit_mode() != 0) return;

            lock (backup_lock)
            {
            //---------- EC ------------                
            if (class_EC.v_change != 0)
            {                
                class_backup_EC.backup_info();
                class_EC.v_change = 0;
            }
            //---------- SV ------------                
            if (class_SV.v_change != 0)
            {                
                class_backup_SV.backup_info();
                class_SV.v_change = 0;
            }
            //---------- DV ------------                
            if (class_DV.v_change != 0)
            {                
                class_backup_DV.backup_info();
                class_DV.v_change = 0;
            }
            //---------- CE ------------                
            if (class_CE.v_change != 0)
            {                
                class_backup_CE.backup_info();
                class_CE.v_change = 0;
            }
            //---------- RP ------------                
            if (class_Report.v_change != 0)
            {                
                class_backup_RP.backup_info();
                class_Report.v_change = 0;
            }
            //---------- PP ------------                
            if (class_PP.v_change != 0)
            {                
                class_backup_PP.backup_info();
                class_PP.v_change = 0;
            }
            //---------- FPP ------------                
            if (class_FPP.v_change != 0)
            {                
                class_backup_FPP.backup_info();
                class_FPP.v_change = 0;
            }
            //---------- RCP ------------                
            if (class_RCP.v_change != 0)
            {                
                class_backup_RCP.backup_info();
                class_RCP.v_change = 0;
            }
            //---------- CAR ------------                
            if (class_CAR.v_change != 0)
            {                
                class_backup_CAR.backup_info();
                class_CAR.v_change = 0;
            }
            //---------- SUBST ------------                
            if (class_SUBST.v_change != 0)
            {                
                class_backup_SUBST.backup_info();
                class_SUBST.v_change = 0;
            }
            //---------- CJ ------------                
            if (class_CJ.v_change != 0)
            {                
                class_backup_CJ.backup_info();
                class_CJ.v_change = 0;
            }
            //---------- PRJ ------------                
            if (class_PRJ.v_change != 0)
            {                
                class_backup_PRJ.backup_info();
                class_PRJ.v_change = 0;
            }
            } // lock

        }
        
        public static string make_backup_file_name(string fname)
        {            
            // Reads the backup directory at call time, so paths built by setup_backup_file use the
            // directory that was current when setup ran; for example, "EC" becomes the directory
            // followed by "\EC".
            return EngAPI.get_backup_dir() + "\\" + fname;
        }

        //========================== BACKUP SERVICE ========================================

        public static void setup_all_backup_file()
        {
            // Rebuilds all 14 × 4 paths and must run before the first backup or file lookup,
            // because name_list entries are null until then.
            for (int i = 0; i < MAX_BE_COUNT; i++)
            {
                setup_backup_file(i, top_name_list[i]);
            }
        }

        public static void setup_backup_file(int index, String top_name)
        {
            for (int i = 0; i < MAX_BACKUP_GENERATION; i++)
            {
                // Example: code BE_EC with "EC" fills name_list[0, 0..3] with EC_bkup0.bkp through
                // EC_bkup3.bkp in the backup directory. index must be 0..13, or this array write
                // throws IndexOutOfRangeException.
                name_list[index, i] = make_backup_file_name(top_name) + "_bkup" + i.ToString() + ".bkp";
            }            
        }

        public static String get_backup_file_name(int index, int gen)
        {
            // Returns an empty string for an out-of-range generation or code, and null for a valid
            // slot that setup has not filled yet.
            if (gen < 0 || gen >= MAX_BACKUP_GENERATION) return "";            
            if (index < 0 || index >= MAX_BE_COUNT) return "";
            return name_list[index, gen];            
        }

        public static int shift_backup_file(int index)
        {
            if (index < 0 || index >= MAX_BE_COUNT) return -1;
            // Works from the oldest generation down: for i = 3, 2, 1 it deletes file i, then
            // renames file i-1 into its place. Example with _bkup0 to _bkup2 present: the old
            // _bkup3 is deleted, _bkup3 gets the old _bkup2, _bkup2 the old _bkup1, _bkup1 the old
            // _bkup0, and _bkup0 is left free for the caller. Missing files are skipped, and file
            // errors propagate as exceptions.
            for (int i = (MAX_BACKUP_GENERATION - 1); i > 0; i--)
            {
                String old = name_list[index, i];
                if (File.Exists(old))
                {
                    File.Delete(old);                    
                }
                String cur = name_list[index, i - 1];
                if (File.Exists(cur))
                {
                    File.Move(cur, old);                    
                }
            }
            return 0;
        }

        public static String get_effective_backup_file(int index)
        {
            // Returns the newest existing generation, which is _bkup0 if present, otherwise
            // _bkup1, and so on. It returns an empty string when none exists. index is used as an
            // array subscript without a check, so it must be 0..13.
            for (int i = 0; i < MAX_BACKUP_GENERATION; i++)
            {
                if (File.Exists(name_list[index, i]))
                {
                    return name_list[index, i];
                }
            }
            return "";
        }

        //----- write backup file   
        public static int write_backup_file(String fname, ref DSHMSG smsg)
        {                        
            // In edit mode nothing is written, yet 0 is still returned. FileMode.Create replaces
            // an existing file, which is why the backup classes call shift_backup_file before
            // writing generation 0.
            if (EngAPI.get_edit_mode() == 0)
            {
                FileStream fi = new FileStream(fname, FileMode.Create);
                BinaryWriter bwo = new System.IO.BinaryWriter(fi);

                byte[] byt_temp = new byte[4];
                // Writes smsg.length as four little-endian bytes, and each (byte) cast keeps only
                // the low 8 bits of its quotient. Example: length 300 gives bytes 44, 1, 0, 0.
                byt_temp[3] = (byte)(smsg.length / 16777216);
                byt_temp[2] = (byte)(smsg.length / 65536);
                byt_temp[1] = (byte)(smsg.length / 256);
                byt_temp[0] = (byte)(smsg.length & 255);
                bwo.Write(byt_temp, 0, 4);
                //----------------------------------------------
                byte[] tmp = new byte[smsg.length];
                // Copies smsg.length bytes from the message's native buffer into a managed array,
                // so the file holds exactly the 4-byte prefix followed by the encoded body.
                Marshal.Copy(smsg.buffer, tmp, 0, smsg.length);
                bwo.Write(tmp, 0, smsg.length);
                bwo.Close();
                fi.Close();
            }
            // Returns 0 in every case that does not throw.
            return 0;
        }

        //---------------------------------
        public static T_RESTORE_OPTION restore_flag
        { set {
            // Write-only property: assigning a T_RESTORE_OPTION copies its twelve flags into list,
            // and get_restore_flag reads them back.
            T_RESTORE_OPTION src = value;
            list.EC_flag = src.EC_flag;
            list.SV_flag = src.SV_flag;
            list.DV_flag = src.DV_flag;
            list.RP_flag = src.RP_flag;
            list.CE_flag = src.CE_flag;
            list.PP_flag = src.PP_flag;
            list.FPP_flag = src.FPP_flag;
            list.RCP_flag = src.RCP_flag;

            list.PRJ_flag = src.PRJ_flag;
            list.CJ_flag = src.CJ_flag;
            list.CAR_flag = src.CAR_flag;
            list.SUBST_flag = src.SUBST_flag;
        } }

        //---------------------------------
        public static void get_restore_flag(ref T_RESTORE_OPTION dst)
        {
            // Overwrites all twelve fields of the caller's struct with the stored flags.
            dst.EC_flag = list.EC_flag;
            dst.SV_flag = list.SV_flag;
            dst.DV_flag = list.DV_flag;
            dst.RP_flag = list.RP_flag;
            dst.CE_flag = list.CE_flag;
            dst.PP_flag = list.PP_flag;
            dst.FPP_flag = list.FPP_flag;
            dst.RCP_flag = list.RCP_flag;

            dst.PRJ_flag = list.PRJ_flag;
            dst.CJ_flag = list.CJ_flag;
            dst.CAR_flag = list.CAR_flag;
            dst.SUBST_flag = list.SUBST_flag;
        }

        //---------------------------------
        public static void init_restore_flag(int flag)
        {
            // Gives every one of the twelve restore flags the same value.
            list.EC_flag = flag;
            list.SV_flag = flag;
            list.DV_flag = flag;
            list.RP_flag = flag;
            list.CE_flag = flag;
            list.PP_flag = flag;
            list.FPP_flag = flag;
            list.RCP_flag = flag;

            list.PRJ_flag = flag;
            list.CJ_flag = flag;
            list.CAR_flag = flag;
            list.SUBST_flag = flag;

        }

        public static void set_restore_flag(int bk_code, int flag)
        {
            // Maps a BE_ code to its field. BE_RTC, BE_POD and any other value match no branch and
            // change nothing.
            if (bk_code == BE_EC)
                list.EC_flag = flag;
            else if (bk_code == BE_SV)
                list.SV_flag = flag;
            else if (bk_code == BE_DV)
                list.DV_flag = flag;
            else if (bk_code == BE_RP)
                list.RP_flag = flag;
            else if (bk_code == BE_CE)
                list.CE_flag = flag;
            else if (bk_code == BE_PP)
                list.PP_flag = flag;
            else if (bk_code == BE_FPP)
                list.FPP_flag = flag;
            else if (bk_code == BE_RCP)
                list.RCP_flag = flag;
            else if (bk_code == BE_PRJ)
                list.PRJ_flag = flag;
            else if (bk_code == BE_CJ)
                list.CJ_flag = flag;
            else if (bk_code == BE_CAR)
                list.CAR_flag = flag;
            else if (bk_code == BE_SUBST)
                list.SUBST_flag = flag;
        }

        public static int get_restore_flag(int bk_code)
        {
            // Returns the matching field, or 0 for BE_RTC, BE_POD or any unknown code, so an
            // unknown code reads the same as a cleared flag.
            if (bk_code == BE_EC) return list.EC_flag;
            else if (bk_code == BE_SV)
                return list.SV_flag;
            else if (bk_code == BE_DV)
                return list.DV_flag;
            else if (bk_code == BE_RP)
                return list.RP_flag;
            else if (bk_code == BE_CE)
                return list.CE_flag;
            else if (bk_code == BE_PP)
                return list.PP_flag;
            else if (bk_code == BE_FPP)
                return list.FPP_flag;
            else if (bk_code == BE_RCP)
                return list.RCP_flag;
            else if (bk_code == BE_PRJ)
                return list.PRJ_flag;
            else if (bk_code == BE_CJ)
                return list.CJ_flag;
            else if (bk_code == BE_CAR)
                return list.CAR_flag;
            if (bk_code == BE_SUBST)
                return list.SUBST_flag;
            return 0;
        }


    }


    /// <summary>
    /// Builds the FPP backup from EngAPI.M_FPP while holding class_FPP's mutex for the whole build.
    /// It then releases the mutex and writes a new generation 0 only if every entry encoded.
    /// </summary>
    class class_backup_FPP
    {
        /// <summary>
        /// Capacity passed to setup_DSHMSG for the message buffer; every backup class here uses
        /// 65536.
        /// </summary>
        public static int BUFF_SIZE = 65536;

        public static void backup_info()
        {
            class_FPP.get_mutex();
            int count;
            int ret = 0;

            DSHMSG smsg = new DSHMSG();
            HSMS_LIB.setup_DSHMSG(ref smsg, class_backup.S_FPP, class_backup.F_FPP, 0, BUFF_SIZE);

            DateTime localDate = DateTime.Now;
            // The yyyyMMddHHmmssff format gives 16 digits of local time, from the year down to
            // hundredths of a second.
            String tstamp = localDate.ToString("yyyyMMddHHmmssff");

            // The body is L,2 { A timestamp, L,count { entries } }. A list header is written
            // before its items, so exactly two items must follow this one.
            HSMS.D_PutITEM_L(ref smsg, 2);
            HSMS.D_PutITEM_A(ref smsg, tstamp);

            // The inner list length is fixed here from get_id_count, so the number of entries
            // written below must equal it for the message to parse.
            HSMS.D_PutITEM_L(ref smsg, count = EngAPI.M_FPP.get_id_count());

            // Walks slots up to max_count and skips null ones; count drops by one per entry
            // written, and the loop ends early only if count goes below 0 or an encode fails.
            for (int i = 0; i < EngAPI.M_FPP.max_count && count >= 0; i++)
            {
                if (EngAPI.M_FPP.fppid_list[i] == null) continue;
                String id = EngAPI.M_FPP.fppid_list[i];
                TFPP_INFO info = EngAPI.M_FPP.get_TFPP_INFO(id);
                // Each entry is L,4: index and state as single U4 values, the id as ASCII, then
                // one more item appended by EncodeTFPP_INFO.
                HSMS.D_PutITEM_L(ref smsg, 4);
                HSMS.D_PutItem(ref smsg, FORMAT_TYPE.U4, ref info.index, 1);
                HSMS.D_PutItem(ref smsg, FORMAT_TYPE.U4, ref info.state, 1);
                HSMS.D_PutITEM_A(ref smsg, info.fppid);
                ret = class_FPP_lib.EncodeTFPP_INFO(ref smsg, info);
                // A negative result stops the loop and leaves ret negative, so nothing is shifted
                // or written and the existing generations stay as they were.
                if (ret < 0) break;
                count--;
            }
            // The mutex is released before any file I/O, so writing the file does not block other
            // users of class_FPP.
            class_FPP.rls_mutex();
            if (ret >= 0)
            {
                class_backup.shift_backup_file(class_backup.BE_FPP);
                String fname = class_backup.get_backup_file_name(class_backup.BE_FPP, 0);
                class_backup.write_backup_file(fname, ref smsg);
                disp_DSHMSG.disp_msg_detail(ref smsg, "backup FPP");
            }
            // The message is freed on both paths, after any write.
            HSMS_LIB.free_DSHMSG(ref smsg);
        }
    }
    /// <summary>
    /// Same layout and locking as the FPP backup, except that each entry is exactly what
    /// EncodeTPP_INFO writes, with no wrapper list added here.
    /// </summary>
    class class_backup_PP
    {
        public static int BUFF_SIZE = 65536;

        public static void backup_info()
        { 
            class_PP.get_mutex();
			int count;
            int ret = 0;
            DSHMSG smsg = new DSHMSG();
            HSMS_LIB.setup_DSHMSG(ref smsg, class_backup.S_PP, class_backup.F_PP, 0, BUFF_SIZE);

            DateTime localDate = DateTime.Now;
            String tstamp = localDate.ToString("yyyyMMddHHmmssff");

            HSMS.D_PutITEM_L(ref smsg, 2);
            HSMS.D_PutITEM_A(ref smsg, tstamp);

            HSMS.D_PutITEM_L(ref smsg, count = EngAPI.M_PP.get_id_count());

            for (int i = 0; i < EngAPI.M_PP.max_count && count >= 0; i++)
            {
                if (EngAPI.M_PP.ppid_list[i] == null) continue;
                String id = EngAPI.M_PP.ppid_list[i];
                TPP_INFO info = EngAPI.M_PP.get_TPP_INFO(id);
                ret = class_PP_lib.EncodeTPP_INFO(ref smsg, info);
                if (ret < 0) break;
                count--;
            }
            class_PP.rls_mutex();
            if (ret >= 0)
            {
                class_backup.shift_backup_file(class_backup.BE_PP);
                String fname = class_backup.get_backup_file_name(class_backup.BE_PP, 0);
                class_backup.write_backup_file(fname, ref smsg);
                disp_DSHMSG.disp_msg_detail(ref smsg, "backup");
            }
            HSMS_LIB.free_DSHMSG(ref smsg); 
        }
    }
    /// <summary>
    /// Reads the live ids by position and takes class_CE's mutex once per entry inside
    /// do_backup_ce, rather than around the whole build.
    /// </summary>
    public class class_backup_CE
    {
        public static int BUFF_SIZE = 65536;

        public static void backup_info()
        {
            int count;
            int ret = 0;

            DSHMSG smsg = new DSHMSG();
            HSMS_LIB.setup_DSHMSG(ref smsg, class_backup.S_CE, class_backup.F_CE, 0, BUFF_SIZE);

            DateTime localDate = DateTime.Now;
            String tstamp = localDate.ToString("yyyyMMddHHmmssff");

            HSMS.D_PutITEM_L(ref smsg, 2);
            HSMS.D_PutITEM_A(ref smsg, tstamp);


            HSMS.D_PutITEM_L(ref smsg, count = EngAPI.M_CE.get_id_count());
            // Treats the first count entries of ceid_list as the ids to save.
            for (int i = 0; i < count; i++)
            {
                UInt32 id = EngAPI.M_CE.ceid_list[i];
                TCE_INFO info = EngAPI.M_CE.get_TCE_INFO(id);
                ret = do_backup_ce(ref smsg, info);
                if (ret < 0) break;
            }
            if (ret >= 0)
            {
                class_backup.shift_backup_file(class_backup.BE_CE);
                String fname = class_backup.get_backup_file_name(class_backup.BE_CE, 0);
                class_backup.write_backup_file(fname, ref smsg);
                disp_DSHMSG.disp_msg_detail(ref smsg, "backup");
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
        }

        /// <summary>
        /// Holds class_CE's mutex only around the encode call and maps any negative result to -1,
        /// anything else to 0.
        /// </summary>
        public static int do_backup_ce(ref DSHMSG smsg, TCE_INFO info)
        {
            int ret = 0;
            class_CE.get_mutex();
            ret = class_CE_lib.EncodeTCE_INFO(ref smsg, info);
            class_CE.rls_mutex();
            if (ret < 0) return -1;
            return 0;
        }
    }
    /// <summary>
    /// Takes class_PRJ's mutex before setting up the message and holds it until every entry is
    /// built.
    /// </summary>
    class class_backup_PRJ
    {
        public static int BUFF_SIZE = 65536;

        public static void backup_info()
        {
            int count;
            int ret = 0;
            class_PRJ.get_mutex();
            DSHMSG smsg = new DSHMSG();
            HSMS_LIB.setup_DSHMSG(ref smsg, class_backup.S_PRJ, class_backup.F_PRJ, 0, BUFF_SIZE);

            DateTime localDate = DateTime.Now;
            String tstamp = localDate.ToString("yyyyMMddHHmmssff");

            HSMS.D_PutITEM_L(ref smsg, 2);
            HSMS.D_PutITEM_A(ref smsg, tstamp);

            HSMS.D_PutITEM_L(ref smsg, count = EngAPI.M_PRJ.get_id_count());

            for (int i = 0; i < EngAPI.M_PRJ.max_count && count >= 0; i++)
            {
                if (EngAPI.M_PRJ.prjid_list[i] == null) continue;
                String id = EngAPI.M_PRJ.prjid_list[i];
                TPRJ_INFO info = EngAPI.M_PRJ.get_TPRJ_INFO(id);

                // Each entry is L,3 { U4 index, U4 state, L,6 }. The L,6 header is written here,
                // so EncodePrj must append exactly six items.
                HSMS.D_PutITEM_L(ref smsg, 3);
                HSMS.D_PutItem(ref smsg, FORMAT_TYPE.U4, ref info.index, 1);
                HSMS.D_PutItem(ref smsg, FORMAT_TYPE.U4, ref info.state, 1);
                HSMS.D_PutITEM_L(ref smsg, 6);
                ret = class_S16F11.EncodePrj(ref smsg, info);
                if (ret < 0) break;
                count--;
            }
            class_PRJ.rls_mutex();
            if (ret >= 0)
            {
                class_backup.shift_backup_file(class_backup.BE_PRJ);
                String fname = class_backup.get_backup_file_name(class_backup.BE_PRJ, 0);
                class_backup.write_backup_file(fname, ref smsg);
                disp_DSHMSG.disp_msg_detail(ref smsg, "backup");
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
        }
    }
    /// <summary>
    /// Same slot walk and locking as the FPP backup, reading EngAPI.M_RCP under class_RCP's mutex.
    /// </summary>
    class class_backup_RCP
    {
        public static int BUFF_SIZE = 65536;

        public static void backup_info()
        {
            class_RCP.get_mutex();
            int count;
            int ret = 0;

            DSHMSG smsg = new DSHMSG();
            HSMS_LIB.setup_DSHMSG(ref smsg, class_backup.S_RCP, class_backup.F_RCP, 0, BUFF_SIZE);

            DateTime localDate = DateTime.Now;
            String tstamp = localDate.ToString("yyyyMMddHHmmssff");

            HSMS.D_PutITEM_L(ref smsg, 2);
            HSMS.D_PutITEM_A(ref smsg, tstamp);

            count = EngAPI.M_RCP.get_id_count();
            HSMS.D_PutITEM_L(ref smsg, count);
            for (int i = 0; i < EngAPI.M_RCP.max_count && count >= 0; i++)
            {
                if (EngAPI.M_RCP.rcpid_list[i] == null) continue;
                String id = EngAPI.M_RCP.rcpid_list[i];
                TRCP_INFO info = EngAPI.M_RCP.get_TRCP_INFO(id);
                // Entry is L,6; index, state and rcpid are written here, so EncodeTRCP_INFO
                // supplies the remaining three items.
                HSMS.D_PutITEM_L(ref smsg, 6);
                HSMS.D_PutItem(ref smsg, FORMAT_TYPE.U4, ref info.index, 1);
                HSMS.D_PutItem(ref smsg, FORMAT_TYPE.U4, ref info.state, 1);
                HSMS.D_PutITEM_A(ref smsg, info.rcpid);
                ret = class_RCP_lib.EncodeTRCP_INFO(ref smsg, info);
                if (ret < 0) break;
                count--;
            }
            class_RCP.rls_mutex();
            if (ret >= 0)
            {
                class_backup.shift_backup_file(class_backup.BE_RCP);
                String fname = class_backup.get_backup_file_name(class_backup.BE_RCP, 0);
                class_backup.write_backup_file(fname, ref smsg);
                disp_DSHMSG.disp_msg_detail(ref smsg, "backup");
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
        }
    }
    /// <summary>
    /// Builds the report backup by scanning slots, taking class_Report's mutex per entry inside
    /// do_backup_rp.
    /// </summary>
    class class_backup_RP
    {
        public static int BUFF_SIZE = 65536;

        public static void backup_info()
        {
            int count;
            int ret = 0;

            DSHMSG smsg = new DSHMSG();
            HSMS_LIB.setup_DSHMSG(ref smsg, class_backup.S_RP, class_backup.F_RP, 0, BUFF_SIZE);

            DateTime localDate = DateTime.Now;
            String tstamp = localDate.ToString("yyyyMMddHHmmssff");

            HSMS.D_PutITEM_L(ref smsg, 2);
            HSMS.D_PutITEM_A(ref smsg, tstamp);


            HSMS.D_PutITEM_L(ref smsg, count = EngAPI.M_RP.get_id_count());
            // Keeps each slot whose rp_info_tab entry is non-null and reads the id from rpid_list
            // at the same position. count is not decremented, so only max_count and an encode
            // failure end the loop.
            for (int i = 0; i < EngAPI.M_RP.max_count; i++)
            {
                if (EngAPI.M_RP.rp_info_tab[i] == null) continue;
                UInt32 id = EngAPI.M_RP.rpid_list[i];
                TRP_INFO info = EngAPI.M_RP.get_TRP_INFO(id);
                ret = do_backup_rp(ref smsg, info);
                if (ret < 0) break;
            }
            if (ret >= 0)
            {
                class_backup.shift_backup_file(class_backup.BE_RP);
                String fname = class_backup.get_backup_file_name(class_backup.BE_RP, 0);
                class_backup.write_backup_file(fname, ref smsg);
                disp_DSHMSG.disp_msg_detail(ref smsg, "backup");
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
        }

        /// <summary>
        /// Holds class_Report's mutex just around the encode and returns its result unchanged, so
        /// any negative value cancels the whole backup.
        /// </summary>
        public static int do_backup_rp(ref DSHMSG smsg, TRP_INFO info)
        {
            int ret = 0;
            class_Report.get_mutex();
            ret = class_RP_lib.EncodeTRP_INFO(ref smsg, info);
            class_Report.rls_mutex();
            return ret;
        }
    }
    /// <summary>
    /// Encodes the first count ids of vid_list through backup_V.do_backup_v, without taking a mutex
    /// of its own here.
    /// </summary>
    class class_backup_EC
    {        
        public static int BUFF_SIZE = 65536;

        public static void backup_info()
        {
            int count;
            int ret = 0;

            DSHMSG smsg = new DSHMSG();
            HSMS_LIB.setup_DSHMSG(ref smsg, class_backup.S_EC, class_backup.F_EC, 0, BUFF_SIZE);

            DateTime localDate = DateTime.Now;
            String tstamp = localDate.ToString("yyyyMMddHHmmssff");

            HSMS.D_PutITEM_L(ref smsg, 2);
            HSMS.D_PutITEM_A(ref smsg, tstamp);


            // With zero ids the inner list is L,0 and ret stays 0, so a file is still written:
            // after shifting, an empty table becomes the new generation 0.
            HSMS.D_PutITEM_L(ref smsg, count = EngAPI.M_EC.get_id_count());
            for (int i = 0; i < count; i++)
            {
                UInt32 id = EngAPI.M_EC.vid_list[i];
                TV_INFO info = EngAPI.M_EC.get_TV_INFO(id);
                ret = backup_V.do_backup_v(ref smsg, info);
                if (ret < 0) break;
            }
            if (ret >= 0)
            {
                class_backup.shift_backup_file(class_backup.BE_EC);
                String fname = class_backup.get_backup_file_name(class_backup.BE_EC, 0);
                class_backup.write_backup_file(fname, ref smsg);
                disp_DSHMSG.disp_msg_detail(ref smsg, "backup");
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
        }
    }
    /// <summary>
    /// Same as the EC backup but reads EngAPI.M_SV and stamps S_SV and F_SV in the header.
    /// </summary>
    class class_backup_SV
    {
        public static int BUFF_SIZE = 65536;

        public static void backup_info()
        {
            int count;
            int ret = 0;

            DSHMSG smsg = new DSHMSG();
            HSMS_LIB.setup_DSHMSG(ref smsg, class_backup.S_SV, class_backup.F_SV, 0, BUFF_SIZE);

            DateTime localDate = DateTime.Now;
            String tstamp = localDate.ToString("yyyyMMddHHmmssff");

            HSMS.D_PutITEM_L(ref smsg, 2);
            HSMS.D_PutITEM_A(ref smsg, tstamp);


            HSMS.D_PutITEM_L(ref smsg, count = EngAPI.M_SV.get_id_count());
            for (int i = 0; i < count; i++)
            {
                UInt32 id = EngAPI.M_SV.vid_list[i];
                TV_INFO info = EngAPI.M_SV.get_TV_INFO(id);
                ret = backup_V.do_backup_v(ref smsg, info);
                if (ret < 0) break;
            }
            if (ret >= 0)
            {
                class_backup.shift_backup_file(class_backup.BE_SV);
                String fname = class_backup.get_backup_file_name(class_backup.BE_SV, 0);
                class_backup.write_backup_file(fname, ref smsg);
                disp_DSHMSG.disp_msg_detail(ref smsg, "backup");
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
        }
    }
    /// <summary>
    /// Same as the EC backup but reads EngAPI.M_DV and stamps S_DV and F_DV in the header.
    /// </summary>
    class class_backup_DV
    {
        public static int BUFF_SIZE = 65536;

        public static void backup_info()
        {
            int      count;
            int      ret = 0;

            DSHMSG smsg = new DSHMSG();
            HSMS_LIB.setup_DSHMSG(ref smsg, class_backup.S_DV, class_backup.F_DV, 0, BUFF_SIZE);

            DateTime localDate = DateTime.Now;
            String tstamp = localDate.ToString("yyyyMMddHHmmssff");

            HSMS.D_PutITEM_L(ref smsg, 2);
            HSMS.D_PutITEM_A(ref smsg, tstamp);

            HSMS.D_PutITEM_L(ref smsg, count = EngAPI.M_DV.get_id_count());
            for (int i = 0; i < count; i++)
            {
                UInt32 id = EngAPI.M_DV.vid_list[i];
                TV_INFO info = EngAPI.M_DV.get_TV_INFO(id);
                ret = backup_V.do_backup_v(ref smsg, info);
                if (ret < 0) break;
            }
            if (ret >= 0)
            {
                class_backup.shift_backup_file(class_backup.BE_DV);
                String fname = class_backup.get_backup_file_name(class_backup.BE_DV, 0);
                class_backup.write_backup_file(fname, ref smsg);
                disp_DSHMSG.disp_msg_detail(ref smsg, "backup");
            }
            HSMS_LIB.free_DSHMSG(ref smsg);
        }
    }
}
