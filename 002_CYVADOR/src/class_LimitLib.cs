/*
 * Checks a variable's new value against its limit bands and raises a limit event when the value
 * crosses one. do_v_limit_check keeps a running minimum and maximum (old_min, old_max) since the
 * last crossing. An upward crossing needs old_min at or below a band's lowerdb and the new value
 * at or above its upperdb; a downward crossing is the mirror. On a crossing it picks one band,
 * marks the limit out of range, reseeds min and max with the current value and calls
 * limit_send_s6f11. That method fills reserved status variables, queues the event to
 * class_LimitMonitor and sends S6F11 when a reserved CEID exists. Without a crossing, min and max
 * only widen.
 */
using System;

namespace CYVADOR
{
	public class class_LimitLib
	{

		public static void do_v_limit_check( uint vid, TV_INFO info, IntPtr old_value)
		{ 
			int i;
			TLIMIT_ID_INFO pInfo;


			int chk_flp = 0;
			int dir = 0;
			int chk_top = 0;
			
			int sel_no = 0;

			int f_index = info.format;
			
			// One slot per band: -1 means the band was not crossed, otherwise it holds the
			// crossing direction.
			int[] lmtflag = new int[8];
			for(i = 0; i < 8; i++ ) lmtflag[i] = -1;
			
            int upper_c = 0, lower_c = 0;
  
			
			// With no previous value or no limit configuration, the method returns without
			// touching the state or min and max.
			if(old_value == IntPtr.Zero) return ;
			if( info.limit == null) return;
            
			EngAPI.UpLog_ptr_to_str_by_format("      old_value =", old_value , info.format);
			// After a reset, the current value seeds both old_min and old_max and no crossing is
			// tested, so the first check can never raise an event.
			if( info.limit.lmt_state == class_const.ST_LIMIT_RESET)
			{
				//初期状態
				info.limit.lmt_state =class_const.ST_LIMIT_IN_RANGE;
				//min max初期状態
				put_old_min_val(info, info.value);
				put_old_max_val(info, info.value);
                EngAPI.UpLog(" 初期状態");

                EngAPI.OutLog("----- limit init vale -----");
                EngAPI.UpLog_ptr_to_str_by_format("init old_min_val =", info.old_min, info.format);
                EngAPI.UpLog_ptr_to_str_by_format("init old_max_val =", info.old_max, info.format);


			}
		    else if(TV_INFO.compare_vdval(old_value, info.value, f_index, info.asize) == 0 )
            {
                //変化なし
                EngAPI.UpLog(" value not changed");
			}

			else
			{
                EngAPI.UpLog(" value changed");

				//変化あり
				info.limit.lmt_state = class_const.ST_LIMIT_IN_RANGE;

				//limit 判定
				upper_c= lower_c = 0;
				// At most eight bands are read, matching the eight slots of lmtflag. A null entry
				// ends the scan, so bands after a gap are never checked.
				for(i = 0; i < info.limit.limitid_count && i < 8; i++)
				{
					pInfo =  info.limit.limitid_list[i];
					if(pInfo == null) {
						break;
					}
                    EngAPI.UpLog(" 上方向 check");
                    EngAPI.UpLog_ptr_to_str_by_format("value       =", info.value, info.format);
                    EngAPI.UpLog_ptr_to_str_by_format("old_min_val =", info.old_min, info.format);
                    EngAPI.UpLog_ptr_to_str_by_format("old_max_val =", info.old_max, info.format);

                    EngAPI.UpLog_ptr_to_str_by_format("lowerdb     =", pInfo.lowerdb, info.format);
                    EngAPI.UpLog_ptr_to_str_by_format("upperdb     =", pInfo.upperdb, info.format);


					//上方向 
					chk_flp = TV_INFO.compare_vdval(info.old_min, pInfo.lowerdb, f_index, info.asize);
					// Example: a band with lowerdb 10 and upperdb 20, old_min 8 and new value 21
					// gives 8 <= 10 and 21 >= 20, so the band is marked up. If old_min had stayed
					// at 12, rising to 21 would raise nothing.
					if( chk_flp  <= 0 )
					{
						//以前のmin が 下限値 以下
                        EngAPI.UpLog(  "old_min <= lowerdb ");

						chk_flp = TV_INFO.compare_vdval(info.value, pInfo.upperdb, f_index, info.asize);
						if( chk_flp >= 0 )
						{
							// 新しい値 が 上限値以上  上方向のリミットチェック
							 lmtflag[i] = class_const.DIR_LIMIT_UP; //上方向
							 upper_c++;
                            

                        }

					}


					 // A downward crossing is the mirror case: the running max was at or above
					 // upperdb and the new value is at or below lowerdb. If both tests hit for the
					 // same band, the downward mark overwrites the upward one in lmtflag, but
					 // upper_c has already been counted.
					 chk_flp = TV_INFO.compare_vdval(info.old_max, pInfo.upperdb, f_index, info.asize);
					if( chk_flp >= 0 )
					{
						//以前のmax が 上限値 以上
                        EngAPI.UpLog(  "old_max <= upperdb - 上、 val <= upper");


                        chk_flp = TV_INFO.compare_vdval(info.value, pInfo.lowerdb, f_index, info.asize);
						if( chk_flp  <= 0 )
						{
							// 新しい値 が 下限値以下		下方向のリミットチェック
							 lmtflag[i] = class_const.DIR_LIMIT_DOWN; //下方向
							 lower_c++;


						}

					}
				}

				// 上限方向のリミット判定
				if(upper_c > 0)
				{
					// The first upward band becomes sel_no, and a later upward band replaces it
					// only when its upperdb is strictly larger. If bands 0 and 2 crossed with
					// upperdb 20 and 30, band 2 wins; on a tie the earlier band stays.
					for(i = 0; i < 8; i++) 
					{
						if(lmtflag[i] == class_const.DIR_LIMIT_UP)
						{
							sel_no = i;
							break;
						}
					}

					for(i = sel_no + 1; i < 8; i++) 
					{
						if(lmtflag[i] == class_const.DIR_LIMIT_UP)
						{
							//大きい値がリミットチェックの条件になる
							//もとめた値をリミットに上限値とする
							if(TV_INFO.compare_vdval(info.limit.limitid_list[sel_no].upperdb,
								info.limit.limitid_list[i].upperdb, f_index, info.asize) < 0)
							{
								sel_no = i;
							}
						}
					}
					//アクションあり
					chk_top = 1;
					//上判定
					dir  = class_const.DIR_LIMIT_UP;
			

					info.limit.c_limitid = info.limit.limitid_list[sel_no].limit_id;
				}
				else if(lower_c > 0)
				{
					// 下限方向のリミット判定
					for(i = 0; i < 8; i++) 
					{
						// This branch runs only when no band crossed upward, so an upward crossing
						// takes precedence. The band with the smallest lowerdb wins, and a tie
						// keeps the earlier band.
						if(lmtflag[i] == class_const.DIR_LIMIT_DOWN)
						{
							sel_no = i;
							break;
						}
					}

					for(i = sel_no + 1; i < 8; i++) 
					{
						if(lmtflag[i] == class_const.DIR_LIMIT_DOWN)
						{
							// 小さい値がリミットチェックの条件になる
							//もとめた値をリミットに下限値とする
							if(TV_INFO.compare_vdval(info.limit.limitid_list[sel_no].lowerdb,
									info.limit.limitid_list[i].lowerdb, f_index, info.asize) > 0)
							{
								sel_no = i;
							}
						}
					}
					//アクションあり
					chk_top = 1;
					//下判定
					dir = class_const.DIR_LIMIT_DOWN;

					info.limit.c_limitid = info.limit.limitid_list[sel_no].limit_id;
				}

				
				// Reseeding min and max with the crossing value means the next event needs a fresh
				// swing through the opposite bound.
				if(chk_top != 0)
				{
					//上下どちらかのリミットにかかっていた
					info.limit.lmt_state = class_const.ST_LIMIT_OUT_RANGE;
					//min値を設定
					put_old_min_val(info, info.value);
					//max値を設定
					put_old_max_val(info, info.value);
					//接続性限界イベント出力
					limit_send_s6f11( info, dir, info.limit.c_limitid);

				}
				else
				{
					//min_max値の更新
					//アクションなし

					chk_flp = TV_INFO.compare_vdval(info.value, info.old_max, f_index, info.asize);
					// With no crossing, old_max rises and old_min falls to include the new value;
					// neither ever narrows here.
					if(chk_flp > 0)
						//max値を設定
						put_old_max_val(info, info.value);

					chk_flp  = TV_INFO.compare_vdval(info.value, info.old_min, f_index, info.asize);
					if(chk_flp < 0 )
						//min値を設定
						put_old_min_val(info, info.value);
				}

			}
	
		}

        /// <summary>
        /// Frees the current old_min buffer through DSH_Malloc before replacing it with the buffer
        /// PtrToFormatData returns for val, so repeated calls do not accumulate old buffers.
        /// </summary>
        public static void put_old_min_val(TV_INFO info, IntPtr val)
        {
            if (info.old_min != IntPtr.Zero)
            {
                DSH_Malloc.FreeMemory(info.old_min);
            }

            int max_alloc_len = HSMS_LIB.get_data_fmt_size(info.format);
            info.old_min = class_data_lib.PtrToFormatData(val, info.format, 1, 5568);


        }


        /// <summary>
        /// Same as put_old_min_val, but for old_max.
        /// </summary>
        public static void put_old_max_val(TV_INFO info, IntPtr val)
        {
            if (info.old_max != IntPtr.Zero)
            {
                DSH_Malloc.FreeMemory(info.old_max);
            }

            int max_alloc_len = HSMS_LIB.get_data_fmt_size(info.format);
            info.old_max = class_data_lib.PtrToFormatData(val, info.format, 1, 5569);



        }

        /// <summary>
        /// Each reserved SVID that resolves (ret 0) is set to one of four values: the limited
        /// variable's id, the direction as a byte, the current value as a string, or the limit id
        /// as a byte. An id that does not resolve is skipped. The queue entry is always posted, but
        /// S6F11 is sent only when the limit CEID resolves.
        /// </summary>
        public static void limit_send_s6f11( TV_INFO info, int dir, int limitid)
		{ 
			uint ceid =0;
			int snd_s6f11 =0, ret;
			uint vid = 0, dir_id = 0, value_id = 0, id_id = 0;
			IntPtr value = IntPtr.Zero;

			TVLIMIT_EVENT_INFO q_info = new TVLIMIT_EVENT_INFO();

			ret = class_Reserved_V.get_reserved_CEID(class_const.CEX_RSV_LIMIT, ref ceid);
			if( ret == 0 )snd_s6f11 = 1;

			ret = class_Reserved_V.get_reserved_SVID(class_const.SVX_RSV_LIMIT_VID, ref vid);
			if( ret == 0 )
			{
				EngAPI.M_SV.set_value(vid, info.vid);
			}
			ret = class_Reserved_V.get_reserved_SVID(class_const.SVX_RSV_LIMIT_DIR, ref dir_id);
			if( ret == 0 )
			{
                EngAPI.M_SV.set_value(dir_id, (byte)dir);
			}
			ret  = class_Reserved_V.get_reserved_SVID(class_const.SVX_RSV_LIMIT_DVVAL, ref value_id);
			if( ret == 0 )
			{
                string v =  class_data_lib.ptr_to_string_by_format(info.value, info.format, info.asize);
				EngAPI.M_SV.set_value(value_id, v);
			}

			ret = class_Reserved_V.get_reserved_SVID(class_const.SVX_RSV_LIMIT_ID, ref id_id);
			if( ret == 0 )
			{
				EngAPI.M_SV.set_value(id_id, (byte)limitid);
			}

			q_info.vid = info.vid;
			q_info.format = info.format;
			q_info.asize =  info.asize;
			 q_info.value = class_data_lib.ptr_to_string_by_format(info.value, info.format, info.asize);
			q_info.limitid = limitid;
			q_info.dir = dir;


			class_LimitMonitor.put_req_queue(q_info);

			if( snd_s6f11 == 1 )
			{
				class_SendS6F11 s6f11  = new class_SendS6F11();
				s6f11.SendS6F11(ceid, cback, 50611);
			}
		}

        /// <summary>
        /// S6F12 reply handler passed to SendS6F11; it ignores the acknowledge code and returns 0.
        /// </summary>
        private static int callback(int end_status, int ack6, uint ceid, uint upara)
		{ //S6F12 
	
			int ack12 = ack6;

			return 0;
		}
        /// <summary>
        /// Converts the pointed-to value to a string using format and writes it to OutLog with its
        /// name.
        /// </summary>
        public static void OutLog_ptr_to_str_by_format(string name, IntPtr ptr, int format)
        {
            string str = class_data_lib.ptr_to_string_by_format(ptr, format);
            EngAPI.OutLog(" data :  " + name +" 値 =" + str);
        }

        public class_LimitLib()
        {
        }


        /// <summary>
        /// Static delegate handed to SendS6F11 as the reply callback.
        /// </summary>
        static class_CALLBACK.callback_S6F12 cback = new class_CALLBACK.callback_S6F12(callback);
	}
}
