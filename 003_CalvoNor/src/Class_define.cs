using System;
using System.Threading;

namespace CalvoNor
{
    /// <summary>
    /// formVSet の変数種別 (vtype)：0 = EC, 1 = SV, 2 = DV
    /// </summary>
    public enum VTYPE
    {
        EC_TYPE = 0,
        SV_TYPE = 1,
        DVVAL_TYPE = 2,
    }

    /// <summary>
    /// DshPtrToData の書式コード：SECS 項目コード (CYVADOR.HSMS.ICODE_*) と同じ値
    /// </summary>
    public class DSH_ConstDef
    {
        public const int D_L = 0;
        public const int D_B = 8;
        public const int D_Boolean = 9;
        public const int D_A = 16;
        public const int D_J = 17;
        public const int D_I8s = 24;
        public const int D_I1s = 25;
        public const int D_I2s = 26;
        public const int D_I4s = 28;
        public const int D_F8s = 32;
        public const int D_F4s = 36;
        public const int D_U8s = 40;
        public const int D_U1s = 41;
        public const int D_U2s = 42;
        public const int D_U4s = 44;
    }

    public class dsh_lib
    {
        /// <summary>
        /// count 回、interval ms 間隔で音を出す (DshBeep(1, 50) = 1 回)
        /// </summary>
        public static void DshBeep(int count, int interval)
        {
            for (int i = 0; i < count; i++) {
                Console.Beep();
                Thread.Sleep(interval);
            }
        }
    }
}

// formReport.cs が using する名前空間 (中の型は使われていない)
namespace DSH_GUI
{
}
