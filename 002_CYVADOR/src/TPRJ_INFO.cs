/*
 * Holds one process job: its ids, a carrier list, a list of material ids, recipe info and a list
 * of pause event ids, with each array paired with a count. The add methods keep each array and its
 * count in step by growing the array one slot per call. A record can be filled by id through
 * EngAPI.M_PRJ in the constructor, copied field by field from another instance, or reset through
 * clear and init_set. Dispose runs clear only once and stops the finalizer from running. Two enums
 * give names to the numeric control job and process job states.
 */
using System;

namespace CYVADOR
{
    public class TPRJ_INFO : IDisposable
    {
        public int index;
        public int state;
        public string name;
        public string prjid;
        public int mf;
        public int cj_index;
        public int car_count;
        private TCAR_INFO[] car_tab;
        // Setting car_list sets car_count to its length, so car_list += car (a copy appended) keeps both in step.
        public TCAR_INFO[] car_list { get { return car_tab; } set { car_tab = value; car_count = (value == null) ? 0 : value.Length; } }
        public int mid_count;
        public string[] mid_list;
        public int prrecipemethod;
        public TRCP_INFO rcp_info;
        public int prprocessstart;
        public int ceid_count;
        public uint[] pause_ceid_list;
        private string rcpid;
        public CTRLJOB_STATE c_state, pre_c_state;
        public PRJOB_STATE pre_pj_state;
        /// <summary>
        /// Stored as the int state, so setting pj_state to WaitingForStart puts 2 in state, and
        /// copy carries the state over through that int.
        /// </summary>
        public PRJOB_STATE pj_state { get { return (PRJOB_STATE)state; } set { state = (int)value; } }
        public string stime;

        private bool disposed = false;

        public TPRJ_INFO()
        {
        }

        /// <summary>
        /// If the lookup finds nothing, only prjid is set and every other field keeps its default.
        /// If it finds a record, copy replaces all fields, prjid included, with the values from
        /// that record.
        /// </summary>
        public TPRJ_INFO(string id)
        {
            prjid = id;

            var getInfo = (EngAPI.M_PRJ.get_TPRJ_INFO(id));

            if (getInfo == null) return;

            copy(getInfo);
        }

        ~TPRJ_INFO()
        {
            if (!disposed)
                Dispose();
        }

       //IDisposable的方法
       public void Dispose()
       {
            if (!disposed)
            {  
                clear();

                // The disposed flag makes later Dispose calls and the finalizer do nothing, so
                // clear runs at most once.
                GC.SuppressFinalize(this);

                disposed = true;
            }
        }

        /// <summary>
        /// Leaves index, name, rcpid, stime and the control and process job state snapshots as they
        /// are. rcp_info is cleared before its reference is dropped.
        /// </summary>
        public void clear()
        {
            state = 0;
            prjid = null;
            mf = 0;
            cj_index = 0;
            car_count = 0;
            car_list = null;
            mid_count = 0;
            mid_list = null;
            prrecipemethod = 0;
            if (rcp_info != null)
            {
                rcp_info.clear();
                rcp_info = null;
            }
            prprocessstart = 0;
            ceid_count = 0;
            pause_ceid_list = null;
        }

        public void init_set(string prjid, int mf, int prrecipemethod,
            string rcpid, int prprocessstart)
        {
            // Clearing first wipes the lists, counts and recipe info, so the record then holds
            // only the five values passed in.
            clear();

            this.prjid = prjid;
            this.mf = mf;
            this.prrecipemethod = prrecipemethod;
            this.rcpid = rcpid;
            this.prprocessstart = prprocessstart;
        }

        public void add_car_list(TCAR_INFO car_info)
        {
            // Going through the car_list setter here also resets car_count to 0. Array.Resize then
            // works on car_tab directly, so the count stays the same until the increment below.
            if (car_list == null)
            {
                car_list = new TCAR_INFO[0];
            }

            Array.Resize(ref car_tab, car_count + 1);

            // A new TCAR_INFO receives a copy of the argument, so later changes to the caller's
            // object do not reach this list.
            car_list[car_count] = new TCAR_INFO();
            TCAR_INFO.copy(ref car_list[car_count], car_info);

            car_count++;
        }

        public void add_mid_list(string mid)
        {
            if (mid_list == null)
            {
                mid_list = new string[0];
            }

            Array.Resize(ref mid_list, mid_count + 1);

            mid_list[mid_count] = mid;
            mid_count++;
        }

        /// <summary>
        /// Returns -1 for a null source and otherwise the result of TRCP_INFO.copy. An rcp_info
        /// that already exists is reused as the target.
        /// </summary>
        public int set_rcp_info(TRCP_INFO src_info)
        {
            int ret = 0;

            if (src_info == null) return -1;

            if (rcp_info == null)
            {
                rcp_info = new TRCP_INFO();
            }

            ret = TRCP_INFO.copy(ref rcp_info, src_info);

            return ret;
        }

        public void add_ceid_list(uint ceid)
        {
            if (pause_ceid_list == null)
            {
                pause_ceid_list = new uint[0];
            }

            // With ceid_count 2, the array grows to 3, the new id goes into index 2, and
            // ceid_count becomes 3.
            Array.Resize(ref pause_ceid_list, ceid_count + 1);

            pause_ceid_list[ceid_count++] = ceid;
        }

        // ceid_list += ceid appends ceid through add_ceid_list; ceid_list itself stands for this object.
        public TPRJ_INFO ceid_list { get { return this; } set { } }
        /// <summary>
        /// Changes the left operand in place and returns that same object, so info + ceid also
        /// appends to info.
        /// </summary>
        public static TPRJ_INFO operator +(TPRJ_INFO info, uint ceid) { info.add_ceid_list(ceid); return info; }

        /// <summary>
        /// Gives 0 on success and -1 when the source is null. Carriers are copied one by one into
        /// new TCAR_INFO objects, and the mid and ceid arrays are copied through the class_data_lib
        /// helpers using the source counts.
        /// </summary>
        public int copy(TPRJ_INFO src_info)
        {
            int ret = 0;

            if (src_info == null) return -1;

            this.state = src_info.state;
            this.prjid = src_info.prjid;
            this.mf = src_info.mf;
            this.cj_index = src_info.cj_index;

            if ((this.car_count = src_info.car_count) > 0)
            {
                // Assigning through the setter sets car_count again to the array length, which
                // equals the count just copied.
                this.car_list = new TCAR_INFO[this.car_count];

                for (int i = 0; i < this.car_count; i++)
                {
                    this.car_list[i] = new TCAR_INFO();
                    TCAR_INFO.copy(ref this.car_list[i], src_info.car_list[i]);
                }
            }
            this.mid_count = src_info.mid_count;
            class_data_lib.copy_string_list(ref this.mid_list, src_info.mid_list, this.mid_count);

            this.prrecipemethod = src_info.prrecipemethod;
            TRCP_INFO.copy(ref this.rcp_info, src_info.rcp_info);
            this.prprocessstart = src_info.prprocessstart;

            this.ceid_count = src_info.ceid_count;
            class_data_lib.copy_uint_list(ref this.pause_ceid_list, src_info.pause_ceid_list, src_info.ceid_count);

            return ret;
        }

        public static int copy(ref TPRJ_INFO dst_info, TPRJ_INFO src_info)
        {
            int ret = 0;

            if (src_info == null) return -1;
            // Because dst_info is passed by ref, a caller that passes null gets back the newly
            // created instance.
            if (dst_info == null) dst_info = new TPRJ_INFO();

            dst_info.state = src_info.state;
            dst_info.prjid = src_info.prjid;
            dst_info.mf = src_info.mf;
            dst_info.cj_index = src_info.cj_index;

            if ((dst_info.car_count = src_info.car_count) > 0)
            {
                dst_info.car_list = new TCAR_INFO[dst_info.car_count];

                for (int i = 0; i < dst_info.car_count; i++)
                {
                    dst_info.car_list[i] = new TCAR_INFO();
                    TCAR_INFO.copy(ref dst_info.car_list[i], src_info.car_list[i]);
                }
            }
            dst_info.mid_count = src_info.mid_count;
            class_data_lib.copy_string_list(ref dst_info.mid_list, src_info.mid_list, dst_info.mid_count);
            
            dst_info.prrecipemethod = src_info.prrecipemethod;
            TRCP_INFO.copy(ref dst_info.rcp_info, src_info.rcp_info);
            dst_info.prprocessstart = src_info.prprocessstart;

            dst_info.ceid_count = src_info.ceid_count;
            class_data_lib.copy_uint_list(ref dst_info.pause_ceid_list, src_info.pause_ceid_list, src_info.ceid_count);

            return ret;
        }
    }
    // Job states as the demos number them (ST_CJ_Queued 0, ST_CJ_Selected 1; ST_PRJ_Pooled 0, ST_PRJ_WaitingForHost 2).
    public enum CTRLJOB_STATE { Queued = 0, Selected = 1 }
    public enum PRJOB_STATE { Queued = 0, WaitingForStart = 2 }
}
