/*
 * Defines records for PPID inquiries and replies: one PPID with a stated length, a growable list
 * of PPID strings, ack/sequence/error entries, and a PPID paired with an array of those entries.
 * Each class resets its fields in clear, and Dispose calls clear only on its first call, tracked
 * by a private flag. The static copy methods return 0, or -1 when the source is null. The list
 * copies give the destination its own entry objects, while strings are shared by reference.
 */
using System;
using System.Collections.Generic;

namespace CYVADOR {
    public class TPPINQ_INFO : IDisposable {
        public string ppid;
        public uint length;	// length of PPID

        /// <summary>
        /// Stops a second Dispose call from clearing fields that were set again after the first
        /// one.
        /// </summary>
        private bool disposed = false;
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                disposed = true;
            }
        }

        public void clear()
        {
            ppid = null;
            length = 0;
        }

        // 인자값 설정 함수
        public void set(string ppid, uint len)
        {
            this.ppid = ppid;
            this.length = len;
        }
    }


    /// <summary>
    /// PCR 서버 응답 데이터(PPID List)
    /// </summary>
    public class TPPID_LIST : IDisposable {
        public int count;           /// 응답 받은 수
        public string[] ppid_list;      /// PPID LIST

        private bool disposed = false;
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                System.GC.SuppressFinalize(this);
                disposed = true;
            }
        }

        public void clear()
        {
            count = 0;
            ppid_list = null;
        }

        /// <summary>
        /// Grows the array by exactly one slot per call and writes at index count. This relies on
        /// ppid_list's length matching count. Example: count 2 resizes to 3, stores at index 2, and
        /// count becomes 3.
        /// </summary>
        public void add(string ppid)
        {
            if (ppid_list == null) {
                ppid_list = new string[0];
            }
            Array.Resize(ref ppid_list, count + 1);
            ppid_list[count++] = ppid;
        }

        /// <summary>
        /// 구조체(TPPID_LIST : PPID List) 복사 함수
        /// </summary>
        /// <param name="dst_info">복사 받는 구조체 참조</param>
        /// <param name="src_info">복사 Array 참조</param>
        /// <returns>0 : 정상 , -1 : 복사 오류</returns>
        public static int copy(ref TPPID_LIST dst_info, TPPID_LIST src_info)
        {
            int ret = 0;

            if(src_info == null)
                return -1;

            // When the source count is zero or less, the destination's ppid_list is left as it
            // was, so it may still hold earlier strings.
            dst_info.count = src_info.count;
            if (src_info.count > 0)
            {
                // A fresh array is built, so later add calls on either list do not change the
                // other; the strings themselves are shared.
                dst_info.ppid_list = new string[src_info.count];
                for (int i = 0; i < src_info.count; i++)
                {
                    dst_info.ppid_list[i] = src_info.ppid_list[i];
                }
            }

            return ret;
        }
    }


    /// <summary>
    /// PPID당 정보 구조체
    /// </summary>
    public class TPP_PVS_INFO : IDisposable {
        public int ackc7a;
        public int seqnum;
        public string errw7;

        private bool disposed = false;
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                System.GC.SuppressFinalize(this);
                disposed = true;
            }
        }

        /// <summary>
        /// 멤버 변수 초기화 함수
        /// </summary>
        public void clear()
        {
            ackc7a = 0;
            seqnum = 0;
            errw7 = null;
        }

        public void set(int ack, int seq, string err)
        {
            ackc7a = ack;
            seqnum = seq;
            errw7 = err;
        }

        /// <summary>
        /// The parameter is passed by ref so that, when the caller passes null, the newly made
        /// entry reaches the caller.
        /// </summary>
        public static int copy(ref TPP_PVS_INFO dst_info, TPP_PVS_INFO src_info)
        {
            if(src_info == null)
                return -1;

            if(dst_info == null)
                dst_info = new TPP_PVS_INFO();

            dst_info.ackc7a = src_info.ackc7a;
            dst_info.seqnum = src_info.seqnum;
            dst_info.errw7 = src_info.errw7;

            return 0;
        }

    }

    /// <summary>
    /// PPID 데이터 정보 및 에러리스트
    /// </summary>
    public class TPP_PVS_LIST : IDisposable {
        public string ppid;                 /// PPID 문자열
        public int err_count;               /// 에러리스트 갯수
        public TPP_PVS_INFO[] err_list;       /// PPID 별 에러리스트

        private bool disposed = false;
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                System.GC.SuppressFinalize(this);
                disposed = true;
            }
        }

        public void clear()
        {
            ppid = null;

            // Relies on err_list holding at least err_count non-null entries, which set and copy
            // ensure.
            if(err_count > 0)
            {
                for(int i=0; i<err_count; i++)
                {
                    // Clearing each entry also affects any other holder of the same entry objects.
                    err_list[i].clear();
                }
            }

            err_count = 0;
            err_list = null;
        }

        /// <summary>
        /// Each source entry is copied into a new object, so e_list can be changed or cleared
        /// afterwards without touching this list. When e_count is zero or less, err_list keeps
        /// whatever it held before.
        /// </summary>
        public int set(string id, int e_count, TPP_PVS_INFO[] e_list)
        {
            int ret = 0;

            ppid = id;
            err_count = e_count;

            if(e_count > 0)
            {
                err_list = new TPP_PVS_INFO[e_count];
                for(int i=0; i<e_count; i++)
                {
                    err_list[i] = new TPP_PVS_INFO();
                    // A null source entry makes copy return -1 and stops the loop, setting
                    // err_count to the number of entries copied before it.
                    // Example: e_count 3 with e_list[1] null gives err_count 1.
                    ret = TPP_PVS_INFO.copy(ref err_list[i], e_list[i]);
                    if(ret < 0) {
                        err_count = i;
                        break;
                    }
                }
            }

            // Gives 0 when every entry was copied, or -1 from the copy that stopped the loop.
            return ret;
        }

        public static int copy(ref TPP_PVS_LIST dst_info, TPP_PVS_LIST src_info)
        {
            if(src_info == null)
                return -1;

            if(dst_info == null)
                dst_info = new TPP_PVS_LIST();

            dst_info.ppid = src_info.ppid;
            dst_info.err_count = src_info.err_count;
            // Reuses the destination array when it already has enough slots. Any slots past
            // err_count keep their old entries.
            if (dst_info.err_list == null || dst_info.err_list.Length < src_info.err_count)
                dst_info.err_list = new TPP_PVS_INFO[src_info.err_count];
            for(int i=0; i<src_info.err_count; i++)
            {
                // Each slot gets a new entry before copying, even in a reused array, so the source
                // and destination never share entry objects.
                dst_info.err_list[i] = new TPP_PVS_INFO();
                TPP_PVS_INFO.copy(ref dst_info.err_list[i], src_info.err_list[i]);
            }
            return 0;
        }
    }
}
