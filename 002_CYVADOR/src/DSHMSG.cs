using System.Windows.Forms;
using System;

namespace CYVADOR
{
    /// <summary>
    /// The field order and types set the memory layout shared with the engine, so do not reorder or
    /// retype the fields.
    /// </summary>
    public struct DSHMSG
    {
        public int stream;
        public int function;
        public int wbit;
        public int length;
        public IntPtr buffer;
        public int error;
        public int next;

        public int txtp;
        public int txtc;
        public int work1;
        public int work2;
    }
    /// <summary>
    /// An entry ties a request's trid to its sent message, its result message and the callback that
    /// reports the result.
    /// </summary>
    public struct TMSG_QUEUE_INFO
    {
        public int trid;        // 요청한 TrID
        public IntPtr smsg;       // 송신 메시지
        public IntPtr prmsg;      // 처리 결과 메시지
        public class_CALLBACK.CallbackDefault callback;   // 처리 결과를 통보할 콜백함수   
    }
    public struct T_ICODE_NAME
    {
        public int icode;       // 종목코드
        public string iname;  // 종목코드에 대응되는 종목명
    }
}
