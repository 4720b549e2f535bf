/*
 * Handles incoming S6F11 event reports. It classifies the CEID through the WP_MSG scans, and for
 * chosen CEIDs it searches the report's variables for given VIDs and copies each match into
 * class_V. The load-port events go through RP_LoadPortProc, which pulls seven load-port status
 * variables into DshWpInfo fields; two of these events also refresh the carrier ID when the CEID
 * was classified. scan_ce_link, scan_rp_link and scan_set_v form a depth-first search over
 * reports, variables and nested lists that stops at the first stored match. The classification is
 * kept in a static field, so the value returned reflects only the latest call.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;

using CYVADOR;
using DshDgvLib;

namespace PrinoRix {
    class CE_proc {

		/// <summary>
		/// Appends a newline before handing the text to DshLog.log, so each call writes one log
		/// line.
		/// </summary>
		private static void OutLog(String str) {
			DshLog.log(str + "\n");
		}

        /*----------------------------------------------------------------
		 * 非同期処理用
		 ---------------------------------------------------------------*/
        private const int PT_1 = 1;
        private const int PT_2 = 2;


        /// <summary>
        /// Classification of the last CE seen by S6F11_Process: 0 none, 1 load, 2 proc, 3 unload,
        /// following the order of the WP_MSG scans. Being static, it is shared by every call and
        /// overwritten each time.
        /// </summary>
        private static int trig_request = 0;


        /*****************************************************************
		 * [S6F11] CE善reportを受信したときに実行する。
		　　　　 obj: S6F11 動的配列linkした構造体
		　*****************************************************************/
		public static int S6F11_Process(ref TCE_CONTENT info)
		{
            uint cd;
            if(info.ceid==15799){
                cd = info.ceid;
            }

            // Reset before classifying, so a CEID that matches no scan returns 0 rather than the
            // previous event's class. The scans are tried in order and the first hit wins: a CEID
            // found by both the load and unload scans yields 1.
            trig_request = 0;

            if (WP_MSG.scan_ce_for_load(info.ceid) == 1) {
			    trig_request = 1;
            }else if(WP_MSG.scan_ce_for_proc(info.ceid)==1){
                trig_request = 2;
            }else if(WP_MSG.scan_ce_for_unload(info.ceid)==1){
                trig_request = 3;
            }


			/*===================================================
			 * CE毎の処理
			 * ------ S6F11のCE埋め込みリポートID（CEID)を切り分け==
            * ここでは簡単のため自分の知りたいCEIDに絞る （UImake専用）
			 * ------ CEの仕様に従う。各CEはリポートにVIDを含む
			 ====================================================*/
			int ei;
			uint vid;
			TCE_INFO ce_class = EngAPI.M_CE.get_TCE_INFO(info.ceid);


			// Only CEIDs 2, 100, 2200 and 15792 through 15800 do work here; every other CEID,
			// listed or not, leaves the switch with no action, and nothing in the switch changes
			// trig_request.
			switch(info.ceid){

				/*---------------------------------
				 * 15600 PJ_ProcessStart 
				 --------------------------------*/
				case 15600:	
					break;
				/*---------------------------------
				 * 15801 装置が複数のcarrierをハンドリング可能な場合の
				 *  event WaferID mapping
				--------------------------------*/
				case 15801:
					break;

				/*---------------------------------
				 * 15808 LoadportのCarrierIDが変化
				 * lot中にcarIDを読む 同じマガジンのcarrierに
				 * 変わっているのを拾ってしまったりする。
				 --------------------------------*/
				case 15808:
					break;


				/*----------------------------------
				 * 15809 WaferIDを纏めて read失敗した場合
				 * ---------------------------------*/
				case 15809:
					break;
				
				/*---------------------------------
				 * 15810 Loadportに置かれた新しいCarrierのlabelReader初回読込に失敗したが
				 * labelReaderをreissue==> 読めたアップデート情報
				 * ---------------------------------*/
				case 15810:
					break;
				/*---------------------------------
				 *15811 ic識児系（C+recipe)がビジー中で装置がprepare出来ていない
				 *　状態
				 * ---------------------------------*/
				case 15811:
					break;
				/*---------------------------------
				 ***** ceid= 15812,15813,15814,15815 強制終了されたlotに関して
				 * 無視
				 * ---------------------------------*/
				case 15812:
                    break;
				case 15813:
					break;
				case 15814:
					break;
				case 15815:
					break;
				/*---------------------------------
				 ***** ceid=15816 wafer ID の読込みを行わない場合
				 * ---------------------------------*/
				case 15816:
					break;
				/*---------------------------------
				 * 15817 CarrierIDがunknownであることをCMSに通知。
				 * ---------------------------------*/
				case 15817:
					break;
				/*---------------------------------
				 * 15829 OOC状態を解消
				 * ---------------------------------*/
				case 15829:
					break;

				/*---------------------------------
				 * ***製品異常に関する本類↓
				 * ---------------------------------*/
				/*---------------------------------
				 * 15818 WaferID読込み異常。
				 ---------------------------------*/
				case 15818:
					break;
				/*---------------------------------
				 * 15819 wafer 数の異常。
				 ---------------------------------*/
				case 15819:
					break;
				/*---------------------------------
				 * 15820 実績読みwaferと仕掛り情報のwafer IDの
				 *　一致数が小さすぎる場合
				 ---------------------------------*/
				case 15820:
					break;
				/*---------------------------------
				 * 15821 実読WaferID数が受入可能WaferID数より多いということ
				 * 過剰wafer＋重複wafer読み込みによる。製品イリーガル。
				 ---------------------------------*/
				case 15821:
					break;
				/*---------------------------------
				 * 15822 MDC等で mapping Skip
                 * ---------------------------------*/
				case 15822:
					break;
				/*---------------------------------
				 * 15823 CarrierIdReader,labelReader故障 
				 * ---------------------------------*/
				case 15823:
					break;
				/*---------------------------------
				 * 15860 ALLwafer Unknown の時
				 * ---------------------------------*/
				case 15860:
					break;
				/*---------------------------------
				 * 15861 UK比率がsetmap terに10in15を超えた時
				 * ---------------------------------*/
				case 15861:
					break;

				/*===============================================
				 *===============================================
				 |--- STATUS CE
				 |----------------------------------
				 =================================================
				 * 2 ONLINE
				 ---------------------------------*/
				case 2:
					//2 ONLINE_DSH/LOCAL_RMT は HOST設備管理から
					ei = scan_ce_link(ref info , 8194);
					if (ei == 0) {
						;
					}
					break;
				/*---------------------------------
				 * 999 ( TransferStopRequest
				 ---------------------------------*/
				case 999:
					break;

				/*---------------------------------
				 * CEID=100
				 ---------------------------------*/
				case 100:
					// Like case 2, this looks for VID 8194 anywhere in the report and copies its
					// value into class_V. The return code is not acted on, so a report without
					// 8194 leaves class_V's entry for it untouched by this call.
					vid = 8194;
					ei = scan_ce_link(ref info, vid);
					if (ei == 0) {
					}
					break;
				/*---------------------------------
				 * CEID=200 (Process State)
				 ---------------------------------*/
				case 200:
					break;
				/*---------------------------------
				 * CEID=201 (MaterialStatusChange)
				 ---------------------------------*/
				case 201:

					break;
				/*---------------------------------
				 * CEID=2200 ExecJobStart (Process State)
				 ---------------------------------*/
				case 2200:
					// Same search for VID 256; a match is stored in class_V.
					vid = 256;
					ei = scan_ce_link(ref info, vid);
					if (ei == 0) {
					}
					break;
				/*---------------------------------
				 * CEID=2201
				 ---------------------------------*/
				case 2201:
					break;
				/*---------------------------------
				 * CEID=2202
				 ---------------------------------*/
				case 2202:
					break;

				/*===============================================
				 *===============================================
				 * |-------- Carrier系CE
				 *|--CarrierEventReport TSC仕様
				 ============================================*/
				/*---------------------------------
				 * CEID=15792 CE_LoadCarrierStart (TSCトリガ)
				 ---------------------------------*/
				case 15792:
					// RP_LoadPortProc returns -1 when any of its seven load-port VIDs is absent
					// from the report, so this logs a partial report; the values that were found
					// have already been stored.
					ei = RP_LoadPortProc(ref info);
					if (ei != 0) {
						OutLog("  ????????????? RpPortProc() ei=" + ei.ToString());
					}
					break;
				/*---------------------------------
				*CEID=15793 CE_CarrierLoaded
				 ---------------------------------*/
				case 15793:
					ei = RP_LoadPortProc(ref info);
					break;
				/*---------------------------------
				 * CEID=15794 LoadPortにCARが置かれた　CARID読み取り中
				 * 　CE_LoadWaitingForHost
				 ---------------------------------*/
				case 15794:
					// RP_LoadPortProc must run first, because its search for VID 8201 is what
					// stores the carrier ID into class_V, which get_value reads below.
					ei = RP_LoadPortProc(ref info);
					if (ei != 0) {
						OutLog("**** CE_LoadWaitingForHost Rp_LoadPortProc() error ei=" + ei.ToString());
					} else {
						// The carrier ID is taken only when all seven VIDs were found and the CEID
						// passed one of the WP_MSG scans.
						if (trig_request != 0) {
							string st = "";
							ei = CYVADOR.class_V.get_value(8201 , ref st);
							DshWpInfo.set_carid(st);
							formMain.fm.OutLog("==> CE_LoadWaitingForHost");
						}
					}
					break;
				/*---------------------------------
				 * CEID=15795 CE_CarrierAssociated
				 ---------------------------------*/
				case 15795:
					// Unlike 15794, the carrier ID is read whether or not RP_LoadPortProc found
					// every VID; if 8201 was missing from this report, this call did not update
					// class_V's entry for 8201, so the value read comes from an earlier report.
					ei = RP_LoadPortProc(ref info);
					if (trig_request != 0) {
						string st = "";
						ei = CYVADOR.class_V.get_value(8201 , ref st);
						DshWpInfo.set_carid(st);
						if (trig_request != 0) {
							TCAR_INFO car_class = new TCAR_INFO(st);
						}
						formMain.fm.OutLog("==> CE_LoadAssociated 受信 triger");
					}
					break;
				/*---------------------------------
				 * CEID=15796 CarloadCompleted
				 ---------------------------------*/
				case 15796:
					ei = RP_LoadPortProc(ref info);
					if (trig_request != 0) {
						if (ei == 0) {
						}
					}
					break;

				case 15799:
					ei = RP_LoadPortProc(ref info);
					break;
				/*------------------------------------
				 * 15800 (LoadCarierComplete
				 *------------------------------------*/
				case 15800:
					ei = RP_LoadPortProc(ref info);
					break;

				/*===============================================
				 *=============================================*/
				/*---------------------------------
				 * CEID=15797 CE_UnLoadingCarrier
				  ---------------------------------*/
				case 15797:
					ei = RP_LoadPortProc(ref info);
					break;
				/*---------------------------------
				 *CEID=15798 CE_CarrierUnloaded
				 ---------------------------------*/
				case 15798:
					ei = RP_LoadPortProc(ref info);
					break;

				/*======================
				 * CE_CarrierEvent系   Standard
				========================*/

				/*---------------------------------
				 * CEID=15802 CE_CarrierIDReadingStart
			　	　設備がCarrierIDの読み取りを開始
				 ---------------------------------*/
				case 15802:
					break;
				/*---------------------------------
				 * CEID=15803 CE_LoadportReservationStateChange
				 ---------------------------------*/
				case 15803:
					break;
				/*---------------------------------
				 * CEID=15804 読み取りに失敗した時に発行される CE_CarrierIDReadFail
				 ---------------------------------*/
				case 15804:
					break;
				/*---------------------------------
				 * CEID=15805 CE_CarrierIDRead
				 * Carrier IDが読み取られる
				 ---------------------------------*/
				case 15805:
					break;
				/*---------------------------------
				 * CEID=15806 CE_CarrierIDWaitingForHost
				 * ---------------------------------*/
				case 15806:
					break;
				/*---------------------------------
				 * CEID=15807 CE_CarrierIDWaitingForReissue( only barcode) 
				 * 無視する
				 * ---------------------------------*/
				case 15807:
					break;


				/*===============================================
				 * |--mapping CE
				 *===============================================*/
				/*---------------------------------
				 * 15824 CE_SlotMapReadingStart
				 * mapping開始
				 ---------------------------------*/
				case 15824:
					break;
				/*---------------------------------
				 * CE_SlotMapDuplicates. データがおかしい
				 ---------------------------------*/
				case 15825:
					break;
				/*---------------------------------
				 * CE_SlotMapReadFail
				 ---------------------------------*/
				case 15826:
					break;
				/*---------------------------------
				 * 15827 destinationOngoing
				 ---------------------------------*/
				case 15827:

					break;
				/*---------------------------------
				 *15828  sourceOngoing
				 ---------------------------------*/
				case 15828:
					break;


				/*=============
				 *15856  スロットマップのリードインタイムアウト
				 *スロットマップリードに失敗。。。
				 * ------------*/
				case 15856:
					break;

				/*=============
				 *15857 スロットマップ最終リード完了
				 ------------*/
				case 15857:
					break;

				/*=============
				 *15858 15859 スロットマップ最終リード失敗
				 ------------*/
				case 15858:
					break;
				case 15859:
					break;

				default:
					break;	/* do not process here */

			}// end of switch ---------------------
            // The result is the 0 to 3 classification set at the top, not the outcome of any
            // report parsing in the switch.
            return trig_request;
    
        }


        /***********************************************************
		*********** CE を解析して、指定 vid の値をセットする
		************************************************************/
		static int scan_ce_link(ref TCE_CONTENT info , UInt32 vid) {

			// Searches the reports in list order and stops at the first one whose variables yield
			// a stored match, returning 0. It returns -1 when there are no reports or when no
			// report holds vid with a successful store.
			if (info.rp_count == 0) {
				return -1;
			}

			for (int i = 0; i < info.rp_count; i++) {
				int ret = scan_rp_link(ref info.rp_list[i] , vid);
				if (ret == 0) {
					return 0;
				}
			}//	----------------
			return -1;
		}

		static int scan_rp_link(ref TRP_CONTENT rinfo , uint vid) {
			// Same search one level down: variables are tried in order, 0 is returned at the first
			// successful store, and -1 when the report has no variables or none matched.
			if (rinfo.v_count == 0) {
				return -1;
			}

			for (int i = 0; i < rinfo.v_count; i++) {
				int ret = scan_set_v(rinfo.v_list[i] , vid);
				if (ret == 0) return 0;
			}
			return -1;
		}

		static int scan_set_v(TV_CONTENT vinfo , uint vid) {

			int ret;
			// A direct hit stores the raw value pointer in class_V and passes set_value's code
			// back. A non-zero code makes the callers keep looking in later variables and reports,
			// so the search ends only at a hit that stored with 0.
			if (vinfo.vid == vid) { // =====
				ret = CYVADOR.class_V.set_value(vid , vinfo.value);
				return ret;
			} else {
				// A list item holds its children as an array of size pointers in value. Each
				// pointer is marshaled into the matching link_list entry, which must exist for
				// every index below size, and is then searched recursively, depth first. Searching
				// 8201 in L[2]{8200, 8201}: the list itself does not match, 8200 is not a list and
				// returns -1, then 8201 matches and is stored. Any other non-matching item returns
				// -1.
				if (vinfo.format == HSMS.ICODE_L) {
					int n = vinfo.size;
					// An empty list holds no match, so -1 lets the search go on with the next
					// variable.
					if (n == 0) return -1;
					IntPtr[] ptr_list = new IntPtr[n];
					Marshal.Copy(vinfo.value , ptr_list , 0 , n);
					for (int i = 0; i < n; i++) {
						TV_CONTENT cv = vinfo.link_list[i];
						Marshal.PtrToStructure(ptr_list[i] , cv);
						ret = scan_set_v(cv , vid);
						if (ret == 0) return 0;
					}
				}
				return -1;
			}
		}


		/************************************
		 * 事象発生時のData set関数
		 * LoadPort関連CEStatusスキャン
		 * ALはここに置かない
		 * obj vid
		 ***********************************/
		static int RP_LoadPortProc(ref TCE_CONTENT info) {
			Int32 ival;
			int ei;
			uint vid;
			/*-----------------------------------
			 * ret_value にエラー発生で-1 正常で0を格納し、戻す
			 -----------------------------------*/
			int ret_value = 0;

			// One TV_INFO is reused for all seven reads; clear() is called after each read and
			// Dispose at the end.
			TV_INFO vinfo = new TV_INFO();


			/*-----------------------*
			#1 装置　状態　定数の更新
			 +-----------------------*/

			/*-----------------------------------
			 * VID=8199 SV_LoadportTransferStatus
			 -----------------------------------*/
			vid = 8199;
			// Each block follows the same pattern. It searches the report for the VID, which
			// copies the value into class_V, and only if the VID is found reads it back through
			// EngAPI.M_SV.get, converts it by its format and stores it in DshWpInfo. A missing VID
			// sets the result to -1 but does not stop the remaining blocks, and that VID's
			// DshWpInfo field keeps its earlier value.
			ei = scan_ce_link(ref info , vid);
			if (ei == 0) {
				EngAPI.M_SV.get(vid , ref vinfo);
				DshWpInfo.v_transfer_status = class_dsh_lib.IntPtr_to_int_by_format(vinfo.value , vinfo.format);
				vinfo.clear();
			} else {
				ret_value = -1;
			}
			//=====================
			/*-----------------------------------
			 * VID=8200 SV_LoadportID
			 -----------------------------------*/
			vid = 8200;
			ei = scan_ce_link(ref info , vid);
			if (ei == 0) {
				EngAPI.M_SV.get(vid , ref vinfo);
				ival = class_dsh_lib.IntPtr_to_int_by_format(vinfo.value , vinfo.format);
				// The port number is stored through set_port rather than by a field assignment.
				DshWpInfo.set_port(ival);
				vinfo.clear();

			} else {
				ret_value = -1;
			}


			//=====================
			/*-----------------------------------
			 * VID=8201 SV_LoadPortCarrierID
			 ------------------*-----------------*/
			vid = 8201;
			ei = scan_ce_link(ref info , vid);
			if (ei == 0) {
				EngAPI.M_SV.get(vid , ref vinfo);
				// The carrier ID is an ANSI string pointer, so it is read as text rather than
				// converted by format; it is read once for the log and again for v_carid.
				OutLog("  S6F11 SV_LoadCarId = " + Marshal.PtrToStringAnsi(vinfo.value));
				DshWpInfo.v_carid = Marshal.PtrToStringAnsi(vinfo.value);
				vinfo.clear();
			} else {
				ret_value = -1;
			}


			//=====================
			/*-----------------------------------
			 * VID=8202 SV_LoadIDReaderStatus
			 -----------------------------------*/
			vid = 8202;
			ei = scan_ce_link(ref info , vid);
			if (ei == 0) {
				EngAPI.M_SV.get(vid , ref vinfo);
				DshWpInfo.v_load_carid_status = class_dsh_lib.IntPtr_to_int_by_format(vinfo.value , vinfo.format);
				vinfo.clear();
			} else {
				ret_value = -1;
			}


			//=====================
			/*-----------------------------------
			 * VID=8203 SV_LoadportSlotMapStatus
			 -----------------------------------*/
			vid = 8203;
			ei = scan_ce_link(ref info , vid);
			if (ei == 0) {
				EngAPI.M_SV.get(vid , ref vinfo);
				DshWpInfo.v_slotmap_status = class_dsh_lib.IntPtr_to_int_by_format(vinfo.value , vinfo.format);
				vinfo.clear();
			} else {
				ret_value = -1;
			}


			//=====================
			/*-----------------------------------
			 * VID=8204 SV_LoadportReservationState
			 -----------------------------------*/
			vid = 8204;
			ei = scan_ce_link(ref info , vid);
			if (ei == 0) {
				EngAPI.M_SV.get(vid , ref vinfo);
				DshWpInfo.v_association_status = class_dsh_lib.IntPtr_to_int_by_format(vinfo.value , vinfo.format);
				vinfo.clear();
			} else {
				ret_value = -1;
			}


			//=====================
			/*-----------------------------------
			 * VID=8205 SV_LoadportAccessStatus
			 -----------------------------------*/
			vid = 8205;
			ei = scan_ce_link(ref info , vid);
			if (ei == 0) {
				EngAPI.M_SV.get(vid , ref vinfo);
				DshWpInfo.v_access_status = class_dsh_lib.IntPtr_to_int_by_format(vinfo.value , vinfo.format);
				vinfo.clear();
			} else {
				ret_value = -1;
			}


			vinfo.Dispose();
			// The result is 0 only when all seven VIDs (8199 to 8205) were found; one or more
			// missing gives -1.
			return ret_value;

		}

    }//========== end of class
}
