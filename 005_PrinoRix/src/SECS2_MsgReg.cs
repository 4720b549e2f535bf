/*
 * Registers a fixed list of SECS-II stream/function pairs through class_TPRI_PASS.set_stream_func.
 * comm_side chooses one of two side-specific lists, and then a common list is registered for both
 * sides. Registration stops at the first call that returns nonzero, and that code is returned.
 */
using CYVADOR;

namespace PrinoRix
{
    public class SECS2_MsgReg
    {
        /// <summary>
        /// Instance field; the static set_SECS2_msg does not read it.
        /// </summary>
        public class_TPRI_PASS eng_class;

        public SECS2_MsgReg()
        {
        }

        /// <summary>
        /// Returns 0 when every pair registers. Otherwise it returns the first nonzero code, and no
        /// later pair is attempted. For example, if (2, 23) returns -1 on side 1, the method
        /// returns -1 and neither the remaining side-1 pairs nor the common pairs are registered.
        /// </summary>
        public static int set_SECS2_msg(int comm_side)
        {
            int ret_code = 0;

            // The loop body runs once. It exists so that any failed call can break straight to the
            // return; the break at the end stops a second pass.
            while (true)
            {
                // Only the value 1 selects this list. Any other value, including 0 or 2, takes the
                // else list.
                if (1 == comm_side)
                {
                    // Each line assigns the call's result to ret_code and tests it in one step, so
                    // ret_code holds the failing code at the break.
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(1, 15))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(1, 17))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(2, 17))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(2, 23))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(2, 41))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(2, 43))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(2, 45))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(2, 49))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(3, 17))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(3, 23))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(3, 25))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(3, 27))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(3, 35))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(10, 3))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(10, 5))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(14, 9))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(14, 11))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(14, 19))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(16, 5))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(16, 11))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(16, 15))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(16, 17))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(16, 27))) break;
                }
                else
                {

                    // The list for any comm_side other than 1.
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(1, 65))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(5, 1))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(6, 1))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(6, 11))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(6, 13))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(7, 27))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(7, 29))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(10, 1))) break;
                    if (0 != (ret_code = class_TPRI_PASS.set_stream_func(14, 21))) break;
                }
                // Common pairs for both sides, reached only after every side-specific pair has
                // returned 0.
                if (0 != (ret_code = class_TPRI_PASS.set_stream_func(7, 1))) break;
                if (0 != (ret_code = class_TPRI_PASS.set_stream_func(7, 3))) break;
                if (0 != (ret_code = class_TPRI_PASS.set_stream_func(7, 5))) break;
                if (0 != (ret_code = class_TPRI_PASS.set_stream_func(7, 23))) break;
                if (0 != (ret_code = class_TPRI_PASS.set_stream_func(15, 3))) break;
                if (0 != (ret_code = class_TPRI_PASS.set_stream_func(15, 5))) break;
                if (0 != (ret_code = class_TPRI_PASS.set_stream_func(15, 13))) break;
                // Leaves the single-pass loop with ret_code still 0 from the last successful call.
                break;
            }
            return ret_code;
        }
    }
}
