using System;
using System.Windows.Forms;

namespace CYVADOR
{
    /// <summary>
    /// Recipe (process program) record. It holds the id, the body text and the body's byte length
    /// in asize.
    /// </summary>
    public class TPP_INFO : IDisposable
    {
        /// <summary>
        /// PP NAME, 42 byte max
        /// </summary>
        public string name;
        /// <summary>
        /// PP ID, max 80 + 1
        /// </summary>
        public string ppid;
        /// <summary>
        /// PP Body string, max 128 k+1
        /// </summary>
        public string ppbody;
        /// <summary>
        /// state is not copied by either copy method, and clear leaves it untouched.
        /// </summary>
        public int state;
        /// <summary>
        /// PP Body String -> prilavel_format_type을 체크해서 뿍 사이즈 결정
        /// string -> prilavel_format_A
        /// bin -> prilavel_format_B
        /// </summary>
        public int format;
        /// <summary>
        /// Byte length from class_str.get_str_byte_length, which may differ from ppbody.Length.
        /// Keep it in sync by going through set_ppbody.
        /// </summary>
        public int asize;    // ppbody asii string length
        
        /// <summary>
        /// PP Change Flag,
        /// 0은 수정되지 않음
        /// 1은 수정됨
        /// </summary>
        public int flag = 0;		// 0 : nochange  1 : changed
        //--------------------------------

        private bool disposed = false;

        /// <summary>
        /// Defaults to the string format A. copy overwrites this with the source's format.
        /// </summary>
        public TPP_INFO()
        {
            format = (int)prilavel_format_type.prilavel_format_A;
        }

        /// <summary>
        /// Recipe 메모리 관리 모듈에서 Recipe Id로
        /// 동일 메모리를 카피해서 리턴
        /// </summary>
        public TPP_INFO(string id)
        {
            // If the id is not found, the object is left with null ppid and ppbody rather than
            // signalling failure.
            TPP_INFO info;

            if ((info = EngAPI.M_PP.get_TPP_INFO(id)) == null) return;

            copy(info);
        }

        /// <summary>
        /// Recipe 메모리를 제거
        /// </summary>
        public void Dispose()
        {
            // Idempotent. Dispose only drops references, since no unmanaged memory is held here.
            if (!this.disposed)
            {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
            }
        }

        public void clear()
        {
            ppid = null;
            ppbody = null;
        }

        /// <summary>
        /// set PP info from Recipe ID and BODY
        /// </summary>
        /// <param name="id">PP ID</param>
        /// <param name="body">PP BODY</param>
        /// <returns>success =  0<br/>
        /// error = -1</returns>
        public int set(string id, string body)
        {
            // Rejects a null id or an empty body, but a null body passes and set_ppbody turns it
            // into "" with asize 0.
            if (id == null || body == "") return -1;
            ppid = id;
            set_ppbody(body);

            return 0;
        }

        /// <summary>
        /// Despite the name, this reads: it copies ppid and ppbody out into the caller's variables.
        /// </summary>
        public void set(ref string id, ref string body)
        {
            id = ppid;
            body = ppbody;
        }

        /// <summary>
        /// A null body is normalised to "" with asize 0, so ppbody is never null after this call.
        /// </summary>
        public void set_ppbody(string body)
        {
            ppbody = body;

            if (body == null)
            {
                ppbody = "";
                asize = 0;
            }
            else
            {
                asize = class_str.get_str_byte_length(body);
            }
        }

        public void get_ppbody(ref string body)
        {
            body = ppbody;
        }

        /// <summary>
        /// copy into gem info
        /// </summary>
        /// <param name="src_info">원본 Info메모리</param>
        /// <returns>success =  0<br/>
        /// error = -1</returns>
        public int copy(TPP_INFO src_info)
        {
            // Copies name-independent fields only. name, state and flag are left as they were in
            // the destination.
            if (src_info == null) return -1;

            ppid = src_info.ppid;
            ppbody = src_info.ppbody;
            format = src_info.format;
            asize = src_info.asize;

            return 0;
        }

        /// <summary>
        /// copy into gem info
        /// </summary>
        /// <param name="dst_info">복사될 INFO</param>
        /// <param name="src_info">원본 INFO</param>
        public static int copy(ref TPP_INFO dst_info, TPP_INFO src_info)
        {
            // Allocates the destination when the caller passes null, so the ref argument may come
            // back as a new object.
            if (src_info == null) return -1;

            if (dst_info == null) dst_info = new TPP_INFO();

            dst_info.ppid = src_info.ppid;
            dst_info.ppbody = src_info.ppbody;
            dst_info.format = src_info.format;
            dst_info.asize = src_info.asize;

            return 0;
        }
    }
}
