using System;
using System.Runtime.InteropServices;

namespace CYVADOR
{
    /// <summary>
    /// Variable operation class file
    /// </summary>
    public class class_V_ope
    {

        //---------------------------------------------
        // Variable value operation method
        // Value : value
        //---------------------------------------------
        /// <summary>
        /// Sets the value of the variable.
        /// </summary>
        /// <param name="info">Variable information object</param>
        /// <param name="val">Value to be set</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO info, IntPtr val)
        {
            // The current value becomes last_value and the older last_value is freed, so each
            // variable keeps exactly one earlier value. Only info.value and last_value are
            // touched; nominal, min and max stay as they are.
            if (info == null || val == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            class_V.get_mutex();
            if (info.last_value != IntPtr.Zero)
            {
                DSH_Malloc.FreeMemory(info.last_value);
            }
            // This must run after the free above. Doing it the other way round would free the
            // buffer that was just moved into last_value.
            info.last_value = info.value;
            // info.value is cleared before the copy so CopyPtrToFormatData, which takes it by ref,
            // fills a fresh buffer and never writes into the block now held by last_value.
            info.value = IntPtr.Zero;
            // The free, the handoff to last_value above and the copy all run under the mutex.
            // The result code from the copy is returned as is. When the copy fails, info.value may
            // stay IntPtr.Zero while the old value remains in last_value.
            int result = class_data_lib.CopyPtrToFormatData(ref info.value, val, info.format, info.asize);
            class_V.rls_mutex();
            return result;
        }

        /// <summary>
        /// Sets the value of the variable.
        /// </summary>
        /// <param name="info">Variable information object</param>
        /// <param name="val">Value to be set</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO info, string val)
        {
            // ASCII-only overload. It follows the same one-step history rule as the IntPtr
            // overload, but it always reports Success once the format check passes.
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_ASCII) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            // Here the mutex covers the free, the handoff to last_value and the new allocation as
            // one step.
            class_V.get_mutex();
            if (info.last_value != IntPtr.Zero)
            {
                DSH_Malloc.FreeMemory(info.last_value);
            }
            info.last_value = info.value;
            // The string is copied into engine-allocated memory. 1339 is passed through exactly as
            // given to StrToTasmMem.
            info.value = DSH_Malloc.StrToTasmMem(val, 1339);
            class_V.rls_mutex();
            return (int)CyvaDorConstants.VAR_VALUE.Success;
        }
        /// <summary>
        /// Gets the value of the variable.
        /// </summary>
        /// <param name="info">Variable information object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_value(TV_INFO info, ref IntPtr val)
        {
            // Return rule: a negative code means failure, Success means there is no value, and any
            // other result is the byte count of the converted data.
            int result = 0;
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            // A variable with no value buffer returns Success without touching val, so callers
            // must tell "empty" apart from "copied" by the return code.
            if (info.value == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // no value
            // Convert the data format and return is as void*
            result = class_data_lib.CopyPtrToFormatData(ref info.value, val, info.format, info.asize);
            // A successful copy result is replaced by a size. For LIST it is the element count
            // asize. For other formats it is the element width times asize, so a 4-byte format
            // with asize 3 reports 12.
            if (result >= (int)CyvaDorConstants.VAR_VALUE.Success)
            {
                if (info.format == HSMS_LIB.SRC_FORMAT_LIST) { result = info.asize; }
                else { result = HSMS_LIB.get_data_fmt_size(info.format) * info.asize; }
            }
            return result;
        }
        /// <summary>
        /// Gets the value of the variable.
        /// (ASCII)
        /// </summary>
        /// <param name="info">Variable information object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_value(TV_INFO info, ref string val)
        {
            // Returns the character count asize on success. Success comes back, and val is left
            // unchanged, when the buffer is missing or empty.
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_ASCII) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            // Both a null buffer and asize 0 count as "no value" here. This keeps the string
            // conversion below from running on an empty variable.
            if (info.value == IntPtr.Zero || info.asize == 0) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // no value
            val = class_data_lib.ptr_to_string_by_format(info.value, info.format, info.asize);

            return info.asize;
        }
        /// <summary>
        /// Gets the value of the variable.
        /// (Boolean)
        /// </summary>
        /// <param name="info">Variable information object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_value_bool(TV_INFO info, ref bool val)
        {
            // The scalar getters below share one pattern. They check the format first, reset val,
            // report Success with val at its default when there is no data, and otherwise read
            // element 0 only and return 1 as the count read.
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_BOOLEAN) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            // val is reset before the empty check, so a caller sees false rather than a stale
            // value whenever Success is returned.
            val = false;
            if (info.value == IntPtr.Zero || info.asize == 0) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // no value
            byte[] buf = new byte[1];
            Marshal.Copy(info.value, buf, 0, 1);
            // Convert.ToBoolean treats any nonzero byte as true, so a stored 2 reads back as true.
            val = Convert.ToBoolean(buf[0]);

            return 1;
        }
        /// <summary>
        /// Gets the value of the variable.
        /// (U8 or B)
        /// </summary>
        /// <param name="info">Variable information object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_value_8(TV_INFO info, ref byte val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            // U8 and BINARY share this getter because both are stored one byte per element.
            if (info.format != HSMS_LIB.SRC_FORMAT_U8 && info.format != HSMS_LIB.SRC_FORMAT_BINARY) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.value == IntPtr.Zero || info.asize == 0) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // no value
            class_data_lib.get_ptr_to_value(info.value, ref val);

            return 1;
        }
        /// <summary>
        /// Gets the value of the variable.
        /// (I8)
        /// </summary>
        /// <param name="info">Variable information object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_value_8(TV_INFO info, ref SByte val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_I8) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.value == IntPtr.Zero || info.asize == 0) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // no value
            // There is no signed overload of get_ptr_to_value used here. The byte is read and then
            // reinterpreted, so a stored 0xFF becomes -1.
            byte val8 = 0;
            class_data_lib.get_ptr_to_value(info.value, ref val8);
            val = (SByte)val8;

            return 1;
        }
        /// <summary>
        /// Gets the value of the variable.
        /// (I16)
        /// </summary>
        /// <param name="info">Variable information object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_value_16(TV_INFO info, ref Int16 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_I16) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.value == IntPtr.Zero || info.asize == 0) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // no value
            class_data_lib.get_ptr_to_value(info.value, ref val);

            return 1;
        }
        /// <summary>
        /// Gets the value of the variable.
        /// (U16)
        /// </summary>
        /// <param name="info">Variable information object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_value_16(TV_INFO info, ref UInt16 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_U16) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.value == IntPtr.Zero || info.asize == 0) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // no value
            // The unsigned value is read through the signed 16-bit helper and cast back. The bit
            // pattern is kept, so a stored -1 comes back as 65535.
            Int16 val16 = 0;
            class_data_lib.get_ptr_to_value(info.value, ref val16);
            val = (UInt16)val16;

            return 1;
        }
        /// <summary>
        /// Gets the value of the variable.
        /// (I32)
        /// </summary>
        /// <param name="info">Variable information object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_value_32(TV_INFO info, ref Int32 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_I32) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.value == IntPtr.Zero || info.asize == 0) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // no value
            class_data_lib.get_ptr_to_value(info.value, ref val);

            return 1;
        }
        /// <summary>
        /// Gets the value of the variable.
        /// (U32)
        /// </summary>
        /// <param name="info">Variable information object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_value_32(TV_INFO info, ref UInt32 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_U32) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.value == IntPtr.Zero || info.asize == 0) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // no value
            // Read through Int32 and cast back to UInt32, keeping the bits: -1 becomes 4294967295.
            Int32 val32 = 0;
            class_data_lib.get_ptr_to_value(info.value, ref val32);
            val = (UInt32)val32;

            return 1;
        }
        /// <summary>
        /// Gets the variable value.
        /// (I64)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be retrieved</param>
        /// <returns>Result value</returns>
        public static int get_value_64(TV_INFO info, ref Int64 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_I64) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.value == IntPtr.Zero || info.asize == 0) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // no value
            class_data_lib.get_ptr_to_value(info.value, ref val);

            return 1;
        }
        /// <summary>
        /// Gets the variable value.
        /// (U64)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be retrieved</param>
        /// <returns>Result value</returns>
        public static int get_value_64(TV_INFO info, ref UInt64 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_U64) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.value == IntPtr.Zero || info.asize == 0) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // no value
            // Read through Int64 and cast back to UInt64, keeping the bits: -1 becomes
            // 18446744073709551615.
            Int64 val64 = 0;
            class_data_lib.get_ptr_to_value(info.value, ref val64);
            val = (UInt64)val64;

            return 1;
        }
        /// <summary>
        /// Gets the variable value.
        /// (F32)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be retrieved</param>
        /// <returns>Result value</returns>
        public static int get_value_float(TV_INFO info, ref float val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_F32) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.value == IntPtr.Zero || info.asize == 0) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // no value
            class_data_lib.get_ptr_to_value(info.value, ref val);

            return 1;
        }
        /// <summary>
        /// Gets the variable value.
        /// (F64)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be retrieved</param>
        /// <returns>Result value</returns>
        public static int get_value_64(TV_INFO info, ref double val)
        {
            // This F64 getter shares the name get_value_64 with the I64 and U64 getters. Overload
            // resolution picks it by the ref double parameter.
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_F64) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.value == IntPtr.Zero || info.asize == 0) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // no value
            class_data_lib.get_ptr_to_value(info.value, ref val);

            return 1;
        }

        /// <summary>
        /// Gets the nominal value of the variable.
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_nominal_value(TV_INFO info, ref IntPtr val)
        {
            // Nominal getters follow the same return rules as the value getters, but they read
            // info.nominal instead.
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.nominal == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have nominal value
            // Convert the nominal value to a matching data format before returning
            int result = class_data_lib.CopyPtrToFormatData(ref info.nominal, val, info.format, info.asize);
            if (result >= (int)CyvaDorConstants.VAR_VALUE.Success)
            {
                // A LIST reports its element count, and other formats report bytes, which is width
                // times asize.
                if (info.format == HSMS_LIB.SRC_FORMAT_LIST) { result = info.asize; }
                else { result = HSMS_LIB.get_data_fmt_size(info.format) * info.asize; }
            }

            return result;
        }
        /// <summary>
        /// Retrieves the nominal value of the variable info object.
        /// (ASCII)
        /// </summary>
        /// <param name="info">The variable object to get the nominal value from.</param>
        /// <param name="val">A reference to the output string value.</param>
        /// <returns>An integer indicating the success of the operation.</returns>
        public static int get_nominal_value(TV_INFO info, ref string val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_ASCII) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            // Unlike the value, min and max ASCII getters, a missing nominal sets val to ""
            // instead of leaving it unchanged.
            if (info.nominal == IntPtr.Zero) { val = ""; return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have nominal value
            val = class_data_lib.ptr_to_string_by_format(info.nominal, info.format, info.asize);

            return info.asize;
        }
        /// <summary>
        /// Gets the nominal value of the variable.
        /// (Boolean)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_nominal_value(TV_INFO info, ref bool val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_BOOLEAN) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = false;
            // Both a null nominal buffer and asize 0 are treated as "no nominal", and the caller
            // gets the reset default.
            if (info.nominal == IntPtr.Zero || info.asize == 0) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have nominal value
            byte[] buf = new byte[1];
            Marshal.Copy(info.nominal, buf, 0, 1);
            val = Convert.ToBoolean(buf[0]);
            return 1;
        }
        /// <summary>
        /// Gets the nominal value of a variable (U8 or B)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be retrieved</param>
        /// <returns>Result value</returns>
        public static int get_nominal_value(TV_INFO info, ref byte val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_U8 && info.format != HSMS_LIB.SRC_FORMAT_BINARY) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.nominal == IntPtr.Zero || info.asize == 0) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // no value
            class_data_lib.get_ptr_to_value(info.nominal, ref val);
            return 1;
        }
        /// <summary>
        /// Gets the nominal value of a variable (I8)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be retrieved</param>
        /// <returns>Result value</returns>
        public static int get_nominal_value(TV_INFO info, ref SByte val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_I8) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.nominal == IntPtr.Zero || info.asize == 0) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // no value
            // The signed byte is obtained by reinterpreting an unsigned read.
            byte val8 = 0;
            class_data_lib.get_ptr_to_value(info.nominal, ref val8);
            val = (SByte)val8;
            return 1;
        }
        /// <summary>
        /// Gets the nominal value of a variable (I16)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be retrieved</param>
        /// <returns>Result value</returns>
        public static int get_nominal_value(TV_INFO info, ref Int16 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_I16) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.nominal == IntPtr.Zero || info.asize == 0) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // no value
            class_data_lib.get_ptr_to_value(info.nominal, ref val);
            return 1;
        }
        /// <summary>
        /// Gets the nominal value of a variable (U16)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be retrieved</param>
        /// <returns>Result value</returns>
        public static int get_nominal_value(TV_INFO info, ref UInt16 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_U16) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.nominal == IntPtr.Zero || info.asize == 0) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // no value
            // The signed read is cast back to unsigned, keeping the bit pattern.
            Int16 val16 = 0;
            class_data_lib.get_ptr_to_value(info.nominal, ref val16);
            val = (UInt16)val16;
            return 1;
        }
        /// <summary>
        /// Gets the nominal value of a variable (I32)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be retrieved</param>
        /// <returns>Result value</returns>
        public static int get_nominal_value(TV_INFO info, ref Int32 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_I32) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.nominal == IntPtr.Zero || info.asize == 0) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // no value
            class_data_lib.get_ptr_to_value(info.nominal, ref val);
            return 1;
        }
        /// <summary>
        /// Gets the nominal value of a variable (U32)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be retrieved</param>
        /// <returns>Result value</returns>
        public static int get_nominal_value(TV_INFO info, ref UInt32 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_U32) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.nominal == IntPtr.Zero || info.asize == 0) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // no value
            // The 32-bit signed read is cast back to unsigned.
            Int32 val32 = 0;
            class_data_lib.get_ptr_to_value(info.nominal, ref val32);
            val = (UInt32)val32;
            return 1;
        }
        /// <summary>
        /// Gets the nominal value of a variable (I64)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be retrieved</param>
        /// <returns>Result value</returns>
        public static int get_nominal_value(TV_INFO info, ref Int64 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_I64) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.nominal == IntPtr.Zero || info.asize == 0) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // no value
            class_data_lib.get_ptr_to_value(info.nominal, ref val);
            return 1;
        }
        /// <summary>
        /// Gets the nominal value of a variable (U64)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be retrieved</param>
        /// <returns>Result value</returns>
        public static int get_nominal_value(TV_INFO info, ref UInt64 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_U64) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.nominal == IntPtr.Zero || info.asize == 0) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // no value
            // The 64-bit signed read is cast back to unsigned.
            Int64 val64 = 0;
            class_data_lib.get_ptr_to_value(info.nominal, ref val64);
            val = (UInt64)val64;
            return 1;
        }
        /// <summary>
        /// Gets the nominal value of a variable (F32)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be retrieved</param>
        /// <returns>Result value</returns>
        public static int get_nominal_value(TV_INFO info, ref float val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_F32) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.nominal == IntPtr.Zero || info.asize == 0) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // no value
            class_data_lib.get_ptr_to_value(info.nominal, ref val);
            return 1;
        }
        /// <summary>
        /// Gets the nominal value of a variable (F64)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be retrieved</param>
        /// <returns>Result value</returns>
        public static int get_nominal_value(TV_INFO info, ref double val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_F64) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.nominal == IntPtr.Zero || info.asize == 0) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // no value
            class_data_lib.get_ptr_to_value(info.nominal, ref val);
            return 1;
        }
        /// <summary>
        /// Gets the minimum value of the variable.
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_min_value(TV_INFO info, ref IntPtr val)
        {
            // Min getters follow the same return rules as the value getters, but they read
            // info.min.
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            // A missing min is reported as Success with val untouched. Callers cannot tell "no
            // limit" from a copy by anything but the return code.
            if (info.min == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have min value 
            // Convert to matching data format and return min value
            int result = class_data_lib.CopyPtrToFormatData(ref info.min, val, info.format, info.asize);
            if (result >= (int)CyvaDorConstants.VAR_VALUE.Success)
            {
                if (info.format == HSMS_LIB.SRC_FORMAT_LIST) { result = info.asize; }
                else { result = HSMS_LIB.get_data_fmt_size(info.format) * info.asize; }
            }

            return result;
        }
        /// <summary>
        /// Gets the minimum value of a variable.
        /// (ASCII)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_min_value(TV_INFO info, ref string val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_ASCII) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            // Only the min pointer is checked here. asize is not tested, unlike the value and
            // nominal string getters.
            if (info.min == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have min value 
            val = class_data_lib.ptr_to_string_by_format(info.min, info.format, info.asize);
            return info.asize;
        }
        /// <summary>
        /// Gets the Min value of the variable.
        /// (Boolean)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_min_value(TV_INFO info, ref bool val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_BOOLEAN) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = false;
            // Only the pointer decides "no min" in the min getters. asize is not consulted.
            if (info.min == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have min value 
            byte[] buf = new byte[1];
            Marshal.Copy(info.min, buf, 0, 1);
            val = Convert.ToBoolean(buf[0]);
            return 1;
        }
        /// <summary>
        /// Gets the Min value of the variable.
        /// (U8 or B)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_min_value(TV_INFO info, ref byte val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_U8 && info.format != HSMS_LIB.SRC_FORMAT_BINARY) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.min == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have min value 
            class_data_lib.get_ptr_to_value(info.min, ref val);
            return 1;
        }
        /// <summary>
        /// Gets the Min value of the variable.
        /// (I8)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_min_value(TV_INFO info, ref SByte val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_I8) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.min == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have min value 
            // The signed byte is obtained by reinterpreting an unsigned read.
            byte val8 = 0;
            class_data_lib.get_ptr_to_value(info.min, ref val8);
            val = (SByte)val8;
            return 1;
        }
        /// <summary>
        /// Gets the Min value of the variable.
        /// (I16)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_min_value(TV_INFO info, ref Int16 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_I16) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.min == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have min value 
            class_data_lib.get_ptr_to_value(info.min, ref val);
            return 1;
        }
        /// <summary>
        /// Gets the Min value of the variable.
        /// (U16)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_min_value(TV_INFO info, ref UInt16 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_U16) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.min == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have min value 
            // The signed 16-bit read is cast back to unsigned.
            Int16 val16 = 0;
            class_data_lib.get_ptr_to_value(info.min, ref val16);
            val = (UInt16)val16;
            return 1;
        }
        /// <summary>
        /// Gets the Min value of the variable.
        /// (I32)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_min_value(TV_INFO info, ref Int32 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_I32) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.min == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have min value 
            class_data_lib.get_ptr_to_value(info.min, ref val);
            return 1;
        }
        /// <summary>
        /// Gets the Min value of the variable.
        /// (U32)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_min_value(TV_INFO info, ref UInt32 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_U32) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.min == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have min value 
            // The signed 32-bit read is cast back to unsigned.
            Int32 val32 = 0;
            class_data_lib.get_ptr_to_value(info.min, ref val32);
            val = (UInt32)val32;
            return 1;
        }
        /// <summary>
        /// Gets the Min value of the variable.
        /// (I64)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_min_value(TV_INFO info, ref Int64 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_I64) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.min == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have min value 
            class_data_lib.get_ptr_to_value(info.min, ref val);
            return 1;
        }
        /// <summary>
        /// Gets the Min value of the variable.
        /// (U64)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_min_value(TV_INFO info, ref UInt64 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_U64) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.min == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have min value 
            // The signed 64-bit read is cast back to unsigned.
            Int64 val64 = 0;
            class_data_lib.get_ptr_to_value(info.min, ref val64);
            val = (UInt64)val64;
            return 1;
        }
        /// <summary>
        /// Gets the Min value of the variable.
        /// (F32)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_min_value(TV_INFO info, ref float val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_F32) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.min == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have min value 
            class_data_lib.get_ptr_to_value(info.min, ref val);
            return 1;
        }
        /// <summary>
        /// Gets the Min value of the variable.
        /// (F64)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_min_value(TV_INFO info, ref double val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_F64) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.min == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have min value 
            class_data_lib.get_ptr_to_value(info.min, ref val);
            return 1;
        }
        /// <summary>
        /// Gets the maximum value of a variable.
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_max_value(TV_INFO info, ref IntPtr val)
        {
            // Max getters follow the same return rules as the min getters, but they read info.max.
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            // A missing max is reported as Success with val untouched.
            if (info.max == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have Max value 
            // Convert to matching data format and return max value
            int result = class_data_lib.CopyPtrToFormatData(ref info.max, val, info.format, info.asize);
            if (result >= (int)CyvaDorConstants.VAR_VALUE.Success)
            {
                if (info.format == HSMS_LIB.SRC_FORMAT_LIST) { result = info.asize; }
                else { result = HSMS_LIB.get_data_fmt_size(info.format) * info.asize; }
            }

            return result;
        }
        /// <summary>
        /// Gets the Max value of the variable.
        /// (ASCII)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_max_value(TV_INFO info, ref string val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_ASCII) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            // Only the max pointer is checked here. asize is not tested.
            if (info.max == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have Max value 
            val = class_data_lib.ptr_to_string_by_format(info.max, info.format, info.asize);

            return info.asize;
        }
        /// <summary>
        /// Gets the Max value of the variable.
        /// (Boolean)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_max_value(TV_INFO info, ref bool val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_BOOLEAN) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = false;
            // Only the pointer decides "no max" in the max getters.
            if (info.max == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have Max value 
            byte[] buf = new byte[1];
            Marshal.Copy(info.max, buf, 0, 1);
            val = Convert.ToBoolean(buf[0]);
            return 1;
        }
        /// <summary>
        /// Gets the Max value of the variable.
        /// (U8 or B)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_max_value(TV_INFO info, ref byte val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_U8 && info.format != HSMS_LIB.SRC_FORMAT_BINARY) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.max == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have Max value 
            class_data_lib.get_ptr_to_value(info.max, ref val);
            return 1;
        }
        /// <summary>
        /// Gets the Max value of the variable.
        /// (I8)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_max_value(TV_INFO info, ref SByte val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_I8) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.max == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have Max value 
            // The signed byte is obtained by reinterpreting an unsigned read.
            byte val8 = 0;
            class_data_lib.get_ptr_to_value(info.max, ref val8);
            val = (SByte)val8;
            return 1;
        }
        /// <summary>
        /// Gets the Max value of the variable.
        /// (I16)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_max_value(TV_INFO info, ref Int16 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_I16) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.max == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have Max value 
            class_data_lib.get_ptr_to_value(info.max, ref val);
            return 1;
        }
        /// <summary>
        /// Gets the Max value of the variable.
        /// (U16)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_max_value(TV_INFO info, ref UInt16 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_U16) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.max == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have Max value 
            // The signed 16-bit read is cast back to unsigned.
            Int16 val16 = 0;
            class_data_lib.get_ptr_to_value(info.max, ref val16);
            val = (UInt16)val16;
            return 1;
        }
        /// <summary>
        /// Gets the Max value of the variable.
        /// (I32)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_max_value(TV_INFO info, ref Int32 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_I32) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.max == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have Max value 
            class_data_lib.get_ptr_to_value(info.max, ref val);
            return 1;
        }
        /// <summary>
        /// Gets the Max value of the variable.
        /// (U32)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_max_value(TV_INFO info, ref UInt32 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_U32) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.max == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have Max value 
            // The signed 32-bit read is cast back to unsigned.
            Int32 val32 = 0;
            class_data_lib.get_ptr_to_value(info.max, ref val32);
            val = (UInt32)val32;
            return 1;
        }
        /// <summary>
        /// Gets the Max value of the variable.
        /// (I64)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_max_value(TV_INFO info, ref Int64 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_I64) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.max == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have Max value 
            class_data_lib.get_ptr_to_value(info.max, ref val);
            return 1;
        }
        /// <summary>
        /// Gets the Max value of the variable.
        /// (U64)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_max_value(TV_INFO info, ref UInt64 val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_U64) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.max == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have Max value 
            // The signed 64-bit read is cast back to unsigned.
            Int64 val64 = 0;
            class_data_lib.get_ptr_to_value(info.max, ref val64);
            val = (UInt64)val64;
            return 1;
        }
        /// <summary>
        /// Gets the Max value of the variable.
        /// (F32)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_max_value(TV_INFO info, ref float val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_F32) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.max == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have Max value 
            class_data_lib.get_ptr_to_value(info.max, ref val);
            return 1;
        }
        /// <summary>
        /// Gets the Max value of the variable.
        /// (F64)
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">Value to be acquired</param>
        /// <returns>Result value</returns>
        public static int get_max_value(TV_INFO info, ref double val)
        {
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (info.format != HSMS_LIB.SRC_FORMAT_F64) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            val = 0;
            if (info.max == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.Success; } // Not have Max value 
            class_data_lib.get_ptr_to_value(info.max, ref val);
            return 1;
        }
        /// <summary>
        /// Check if the value exceeds the min/max range.
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="val">The value to be check</param>
        /// <returns>Result value</returns>
        public static int check_val_min_max(TV_INFO info, IntPtr val)
        {
            // The candidate is checked as a single element (count 1) against the variable's own
            // min and max pointers. Which of min and max apply when one is absent is decided
            // inside dsh_check_min_max.
            return class_data_lib.dsh_check_min_max(info.format, val, info.min, info.max, 1);
        }
        /// <summary>
        /// Resizes the value array of the variable.
        /// </summary>
        /// <param name="info">Variable info object</param>
        /// <param name="new_size">New variable size</param>
        /// <returns>Result value</returns>
        public static int resize_V_array(TV_INFO info, int new_size)
        {
            // Only info.value is reallocated. nominal, min, max and last_value keep their old
            // element counts.
            int result = class_data_lib.realloc_v_data(info.format, ref info.value, info.asize, new_size);
            if (result == (int)CyvaDorConstants.VAR_VALUE.Success)
            {
                // asize changes only when the reallocation succeeds, so asize always matches the
                // buffer that realloc_v_data left in info.value.
                info.asize = new_size;
            }

            return result;
        }

        /// <summary>
        /// Resize the size of the linked list in the V variable
        /// </summary>
        /// <param name="v_info">Information object of V variables</param>
        /// <param name="new_size">The new size</param>
        /// <returns>Result value</returns>
        public static int resize_V_Linklist(TV_INFO v_info, int new_size)
        {
            // This rebuilds the link arrays from scratch. Every previously linked vid and name is
            // discarded, and link_v_count restarts at 0.
            if (v_info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (v_info.format != HSMS_LIB.SRC_FORMAT_LIST) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            int result = (int)CyvaDorConstants.VAR_VALUE.Success;
            // If new_size is 0, you don't need to create a linked list
            if (new_size == 0)
            {
                // With size 0 the arrays become empty but not null, so later loops over them
                // simply do nothing.
                v_info.link_v_count = 0;
                v_info.link_v_size = new_size;
                v_info.link_vid_list = new uint[new_size];
                v_info.link_vname_list = new string[new_size];
                // For a LIST variable with no links, the value buffer is released too and left as
                // IntPtr.Zero.
                if (v_info.value != IntPtr.Zero) { DSH_Malloc.FreeMemory(v_info.value); }
                v_info.value = IntPtr.Zero;
                return result;
            }
            // If the new_size is not 0, create a linked list
            v_info.link_v_count = 0;                     // Initial number information
            // link_v_size is the capacity. link_v_count is how many slots add_V_Linklist has
            // filled from the front.
            v_info.link_v_size = new_size;
            v_info.link_vid_list = new uint[new_size];   // Expanded array
            v_info.link_vname_list = new string[new_size];
            // Set all elements of the array to max value
            for (int i = 0; i < new_size; i++)
            {
                // UInt32.MaxValue marks a slot that has no linked vid yet.
                v_info.link_vid_list[i] = UInt32.MaxValue;
            }

            return result;
        }

        /// <summary>
        /// Used to add V or V array vid object to V variable LinkList
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="vid">The V or V array vid object</param>
        /// <returns>Result value</returns>
        public static int add_V_Linklist(TV_INFO vinfo, uint vid)
        {
            // This appends at position link_v_count and advances the count by one. When count
            // reaches link_v_size the call fails with V_OUT_OF_RANGE and nothing changes.
            if (vinfo == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int result = (int)CyvaDorConstants.VAR_VALUE.Success;
            // Check the format of the V variable and return an error if it is not a linked list
            if (vinfo.format != HSMS_LIB.SRC_FORMAT_LIST) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            // If the current count is greater than or equal to the number of sizes, return an error
            if (vinfo.link_v_count >= vinfo.link_v_size) { return (int)CyvaDorConstants.VAR_VALUE.V_OUT_OF_RANGE; }
            // The vid must resolve to a registered variable. An unknown vid returns V_PTR_NULL and
            // leaves the list and the count as they were.
            TV_INFO info = class_V.get_TV_INFO(vid);
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }

            // Add v_info of V-variable in linked list position 'v_info.link_v_count'
            vinfo.link_vid_list[vinfo.link_v_count++] = vid;

            return result;
        }


        /// <summary>
        /// Adds a V or V array vid object to the V variable LinkList at the specified position.
        /// </summary>
        /// <param name="v_info">The V variable information object to which the vid object will be added.</param>
        /// <param name="xid">The V or V array vid object to be added.</param>
        /// <param name="pos">The position in the linked list where the v_info of the V variable will be added.</param>
        /// <returns>The result value of the operation.</returns>
        public static int set_V_Linklist(TV_INFO v_info, UInt32 xid, int pos)
        {
            // This overwrites one slot directly. A write at link_v_count (the next free slot)
            // extends the list count by one; a write below it keeps the count.
            if (v_info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int result = (int)CyvaDorConstants.VAR_VALUE.Success;
            // Check the format of the V variable and return an error if it is not a linked list.
            if (v_info.format != HSMS_LIB.SRC_FORMAT_LIST) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            // If the current number is bigger than the maximum number, return an error
            if (pos >= v_info.link_v_size) { return (int)CyvaDorConstants.VAR_VALUE.V_OUT_OF_RANGE; }
            // As with add_V_Linklist, the vid must resolve to a registered variable before the
            // slot is written.
            TV_INFO info = class_V.get_TV_INFO(xid);
            if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }

            // Add v_info in the specified position
            v_info.link_vid_list[pos] = xid;
            if (pos == v_info.link_v_count) v_info.link_v_count++;

            return result;
        }

        /// <summary>
        /// Sets V or V array vid object to the V variable LinkList
        /// </summary>
        /// <param name="v_info">V or V array vid object</param>
        /// <param name="vid_list">V variable information objects</param>
        /// <param name="size">Number of objects</param>
        /// <returns>Result value</returns>
        public static int set_V_Linklist_all(TV_INFO v_info, UInt32[] vid_list, int size)
        {
            // All-or-nothing replacement. Every vid is checked before the list is rebuilt, so one
            // unknown vid leaves the existing links intact.
            if (vid_list == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (v_info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int i;
            // Check the format of the V variable and return an error if it is not a linked list
            if (v_info.format != HSMS_LIB.SRC_FORMAT_LIST) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            // If the current count is greater than or equal to the number of sizes, return an error
            if (v_info.link_v_size < size) { return (int)CyvaDorConstants.VAR_VALUE.V_OUT_OF_RANGE; }
            // Check V variable pointer
            for (i = 0; i < size; i++)
            {
                TV_INFO info = class_V.get_TV_INFO(vid_list[i]);
                if (info == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            }

            // remalloc the LinkList
            resize_V_Linklist(v_info, size);

            for (i = 0; i < size; i++)
            {
                v_info.link_vid_list[i] = vid_list[i];
            }
            // Afterwards the list is full, with count equal to capacity equal to size, so
            // add_V_Linklist will fail until the list is resized.
            v_info.link_v_count = v_info.link_v_size = size;   // The LinkList information 

            return (int)CyvaDorConstants.VAR_VALUE.Success;
        }
        /// <summary>
        /// check_format
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="format">Data types</param>
        /// <param name="size">Number of value</param>
        /// <returns>Result value</returns>
        public static int check_format(TV_INFO vinfo, int format, int size)
        {
            // This guards the array setters. The format must match exactly, and size must be
            // within 1..asize. An out-of-range size returns -2, not a named code.
            if (vinfo == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (vinfo.format != format) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            if (size < 1 || size > vinfo.asize) { return -2; }

            return (int)CyvaDorConstants.VAR_VALUE.Success;
        }

        /// <summary>
        /// Sets a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The size you want to set.</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, IntPtr value, int size)
        {
            // No format or size check is made here. fsize is the element width times size, and
            // exactly that many bytes are copied from value into the start of vinfo.value.
            if (vinfo == null || value == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }

            int fsize = HSMS_LIB.get_data_fmt_size(vinfo.format) * size;
            // The copy goes through a managed buffer because Marshal.Copy has no
            // pointer-to-pointer overload.
            byte[] buf = new byte[fsize];
            Marshal.Copy(value, buf, 0, fsize);
            Marshal.Copy(buf, 0, vinfo.value, fsize);
            return (int)CyvaDorConstants.VAR_VALUE.Success;
        }

        /// <summary>
        /// Sets a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The size you want to set.</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, bool[] value, int size)
        {
            // The array setters write the first size elements in place, from element 0. Elements
            // from size to asize - 1 keep their old contents, and last_value is not updated.
            if (vinfo == null || value == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rt = check_format(vinfo, HSMS_LIB.SRC_FORMAT_BOOLEAN, size);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }

            byte[] buf = new byte[size];
            for (int i = 0; i < size; i++)
            {
                // Booleans are stored as one byte each, with 1 for true and 0 for false.
                if (value[i] == true) { buf[i] = 1; }
                else { buf[i] = 0; }
            }
            Marshal.Copy(buf, 0, vinfo.value, size);
            return rt;
        }
        /// <summary>
        /// Sets a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The size you want to set.</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, sbyte[] value, int size)
        {
            if (vinfo == null || value == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rt = check_format(vinfo, HSMS_LIB.SRC_FORMAT_I8, size);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }

            byte[] buf = new byte[size];
            for (int i = 0; i < size; i++)
            {
                // The sbyte is reinterpreted as a byte, so -1 is stored as 0xFF.
                buf[i] = (byte)value[i];
            }
            Marshal.Copy(buf, 0, vinfo.value, size);
            return rt;
        }
        /// <summary>
        /// Sets a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The size you want to set.</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, byte[] value, int size)
        {
            if (vinfo == null || value == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            // Only U8 passes this check. BINARY variables, which the scalar U8 getters accept, are
            // rejected by this overload.
            int rt = check_format(vinfo, HSMS_LIB.SRC_FORMAT_U8, size);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }

            Marshal.Copy(value, 0, vinfo.value, size);
            return rt;
        }
        /// <summary>
        /// Sets a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The size you want to set.</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, Int16[] value, int size)
        {
            if (vinfo == null || value == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rt = check_format(vinfo, HSMS_LIB.SRC_FORMAT_I16, size);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }

            Marshal.Copy(value, 0, vinfo.value, size);
            return rt;
        }
        /// <summary>
        /// Sets a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The size you want to set.</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, UInt16[] value, int size)
        {
            if (vinfo == null || value == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rt = check_format(vinfo, HSMS_LIB.SRC_FORMAT_U16, size);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }

            // Marshal.Copy has no ushort overload, so values are cast to Int16 with the bits kept.
            // 65535 is stored as the bit pattern of -1.
            Int16[] conv;
            conv = new Int16[size];
            for (int i = 0; i < size; i++)
            {
                conv[i] = (Int16)value[i];
            }
            Marshal.Copy(conv, 0, vinfo.value, size);
            return rt;
        }
        /// <summary>
        /// Sets a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The size you want to set.</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, Int32[] value, int size)
        {
            if (vinfo == null || value == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rt = check_format(vinfo, HSMS_LIB.SRC_FORMAT_I32, size);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }

            Marshal.Copy(value, 0, vinfo.value, size);
            return rt;
        }
        /// <summary>
        /// Sets a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The size you want to set.</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, UInt32[] value, int size)
        {
            if (vinfo == null || value == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rt = check_format(vinfo, HSMS_LIB.SRC_FORMAT_U32, size);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }

            // Cast to Int32 for Marshal.Copy, keeping the bits.
            Int32[] conv;
            conv = new Int32[size];
            for (int i = 0; i < size; i++)
            {
                conv[i] = (Int32)value[i];
            }
            Marshal.Copy(conv, 0, vinfo.value, size);
            return rt;
        }
        /// <summary>
        /// Sets a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The size you want to set.</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, Int64[] value, int size)
        {
            if (vinfo == null || value == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rt = check_format(vinfo, HSMS_LIB.SRC_FORMAT_I64, size);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }

            Marshal.Copy(value, 0, vinfo.value, size);
            return rt;
        }
        /// <summary>
        /// Sets a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The size you want to set.</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, UInt64[] value, int size)
        {
            if (vinfo == null || value == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rt = check_format(vinfo, HSMS_LIB.SRC_FORMAT_U64, size);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }

            // Cast to Int64 for Marshal.Copy, keeping the bits.
            Int64[] conv;
            conv = new Int64[size];
            for (int i = 0; i < size; i++)
            {
                conv[i] = (Int64)value[i];
            }
            Marshal.Copy(conv, 0, vinfo.value, size);
            return rt;
        }
        /// <summary>
        /// Sets a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The size you want to set.</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, float[] value, int size)
        {
            if (vinfo == null || value == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rt = check_format(vinfo, HSMS_LIB.SRC_FORMAT_F32, size);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }

            Marshal.Copy(value, 0, vinfo.value, size);
            return rt;
        }
        /// <summary>
        /// Sets a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The size you want to set.</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, double[] value, int size)
        {
            if (vinfo == null || value == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rt = check_format(vinfo, HSMS_LIB.SRC_FORMAT_F64, size);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }

            Marshal.Copy(value, 0, vinfo.value, size);
            return rt;
        }

        /// <summary>
        /// Check Data types and number
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="format">Data types</param>
        /// <param name="pos">Position in the array</param>
        /// <returns>Result value</returns>
        public static int check_format_pos(TV_INFO vinfo, int format, int pos)
        {
            // This guards the single-element accessors. The format must match and pos must be
            // within 0..asize-1. An out-of-range pos returns -3, not a named code.
            if (vinfo == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (vinfo.format != format) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            if (pos < 0 || pos >= vinfo.asize) { return -3; }

            return (int)CyvaDorConstants.VAR_VALUE.Success;
        }
        /// <summary>
        /// Set a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">The array position</param>
        /// <param name="value">The value to store</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, int pos, IntPtr value)
        {
            // The element width comes from get_data_fmt_size, so the byte offset is width times
            // pos. For example, a 4-byte format at pos 3 starts at byte 12.
            if (vinfo == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (value == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }

            // The format is checked, and pos must lie within 0..asize-1.
            int rc = class_V.check_num_format(vinfo.format);
            if (rc < (int)CyvaDorConstants.VAR_VALUE.Success) { return rc; }
            if (pos < 0 || pos >= vinfo.asize) { return (int)CyvaDorConstants.VAR_VALUE.V_OUT_OF_RANGE; }
            int fsize = HSMS_LIB.get_data_fmt_size(vinfo.format);
            class_data_lib.copy_memory(vinfo.value + fsize * pos, value, fsize);
            return rc;
        }
        /// <summary>
        /// Set a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">The array position</param>
        /// <param name="value">The value to store</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, bool value, int pos)
        {
            // The element setters below write one element in place at byte offset width times pos,
            // with the width fixed by the type.
            int rt = check_format_pos(vinfo, HSMS_LIB.SRC_FORMAT_BOOLEAN, pos);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }
            byte[] buf = new byte[1];
            if (value == true) { buf[0] = 1; }
            else { buf[0] = 0; }
            // A boolean is one byte wide, so the element offset is pos itself.
            Marshal.Copy(buf, 0, vinfo.value + pos, 1);
            return rt;
        }

        /// <summary>
        /// Set a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">The array position</param>
        /// <param name="value">The value to store</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, sbyte value, int pos)
        {
            int rt = check_format_pos(vinfo, HSMS_LIB.SRC_FORMAT_I8, pos);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }
            byte[] buf = new byte[1];
            buf[0] = (byte)value;
            Marshal.Copy(buf, 0, vinfo.value + pos, 1);
            return rt;
        }
        /// <summary>
        /// Set a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">The array position</param>
        /// <param name="value">The value to store</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, byte value, int pos)
        {
            int rt = check_format_pos(vinfo, HSMS_LIB.SRC_FORMAT_U8, pos);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }
            byte[] buf = new byte[1];
            buf[0] = value;
            Marshal.Copy(buf, 0, vinfo.value + pos, 1);
            return rt;
        }
        /// <summary>
        /// Set a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">The array position</param>
        /// <param name="value">The value to store</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, Int16 value, int pos)
        {
            int rt = check_format_pos(vinfo, HSMS_LIB.SRC_FORMAT_I16, pos);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }
            Int16[] buf = new Int16[1];
            buf[0] = value;
            // Each element is 2 bytes wide, so pos 5 is at byte 10.
            Marshal.Copy(buf, 0, vinfo.value + (2 * pos), 1);
            return rt;
        }
        /// <summary>
        /// Set a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">The array position</param>
        /// <param name="value">The value to store</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, UInt16 value, int pos)
        {
            int rt = check_format_pos(vinfo, HSMS_LIB.SRC_FORMAT_U16, pos);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }
            Int16[] buf = new Int16[1];
            // The cast keeps the bits, so 65535 is stored as the bit pattern of -1.
            buf[0] = (Int16)value;
            Marshal.Copy(buf, 0, vinfo.value + (2 * pos), 1);
            return rt;
        }
        /// <summary>
        /// Set a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">The array position</param>
        /// <param name="value">The value to store</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, Int32 value, int pos)
        {
            int rt = check_format_pos(vinfo, HSMS_LIB.SRC_FORMAT_I32, pos);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }
            Int32[] buf = new Int32[1];
            buf[0] = value;
            // Each element is 4 bytes wide, so pos 3 is at byte 12.
            Marshal.Copy(buf, 0, vinfo.value + (4 * pos), 1);
            return rt;
        }
        /// <summary>
        /// Set a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">The array position</param>
        /// <param name="value">The value to store</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, UInt32 value, int pos)
        {
            int rt = check_format_pos(vinfo, HSMS_LIB.SRC_FORMAT_U32, pos);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }
            Int32[] buf = new Int32[1];
            // The cast keeps the bits, which is needed because Marshal.Copy takes Int32, not
            // UInt32.
            buf[0] = (Int32)value;
            Marshal.Copy(buf, 0, vinfo.value + (4 * pos), 1);
            return rt;
        }
        /// <summary>
        /// Set a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">The array position</param>
        /// <param name="value">The value to store</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, Int64 value, int pos)
        {
            int rt = check_format_pos(vinfo, HSMS_LIB.SRC_FORMAT_I64, pos);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }
            Int64[] buf = new Int64[1];
            buf[0] = value;
            // Each element is 8 bytes wide, so pos 2 is at byte 16.
            Marshal.Copy(buf, 0, vinfo.value + (8 * pos), 1);
            return rt;
        }
        /// <summary>
        /// Set a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">The array position</param>
        /// <param name="value">The value to store</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, UInt64 value, int pos)
        {
            int rt = check_format_pos(vinfo, HSMS_LIB.SRC_FORMAT_U64, pos);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }
            Int64[] buf = new Int64[1];
            // The cast keeps the bits, which is needed because Marshal.Copy takes Int64, not
            // UInt64.
            buf[0] = (Int64)value;
            Marshal.Copy(buf, 0, vinfo.value + (8 * pos), 1);
            return rt;
        }
        /// <summary>
        /// Set a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">The array position</param>
        /// <param name="value">The value to store</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, float value, int pos)
        {
            int rt = check_format_pos(vinfo, HSMS_LIB.SRC_FORMAT_F32, pos);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }
            float[] buf = new float[1];
            buf[0] = (float)value;
            // F32 elements are 4 bytes wide.
            Marshal.Copy(buf, 0, vinfo.value + (4 * pos), 1);
            return rt;
        }
        /// <summary>
        /// Set a number of values of a specified variable to a CSP V object
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">The array position</param>
        /// <param name="value">The value to store</param>
        /// <returns>Result value</returns>
        public static int set_value(TV_INFO vinfo, double value, int pos)
        {
            int rt = check_format_pos(vinfo, HSMS_LIB.SRC_FORMAT_F64, pos);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }
            double[] buf = new double[1];
            buf[0] = (double)value;
            // F64 elements are 8 bytes wide.
            Marshal.Copy(buf, 0, vinfo.value + (8 * pos), 1);
            return rt;
        }

        /// <summary>
        /// Check Data types and Rerieve Size
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="format">Data types</param>
        /// <param name="size">Number of values requested</param>
        /// <returns>Result value</returns>
        public static int check_format_get(TV_INFO vinfo, int format, int size)
        {
            // This compares the requested size with asize. A larger asize gives V_IGNORE, meaning
            // only size elements are returned. A smaller asize gives V_MINIMUM, meaning the caller
            // should shrink the copy to asize.
            if (vinfo == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            if (vinfo.format != format) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            if (vinfo.asize > size) { return (int)CyvaDorConstants.VAR_VALUE.V_IGNORE; }
            if (vinfo.asize < size) { return (int)CyvaDorConstants.VAR_VALUE.V_MINIMUM; }
            // This check runs only when size equals asize, so it catches a zero or negative size
            // on an empty variable.
            if (size < 1) { return -2; }

            return (int)CyvaDorConstants.VAR_VALUE.Success;
        }
        /// <summary>
        /// Returns the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The number of values requested</param>
        /// <returns>Result value and size</returns>
        public static int get_value(TV_INFO vinfo, IntPtr value, int size)
        {
            // The returned code tells the caller whether the copied count was clipped relative to
            // asize.
            if (vinfo == null || value == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }

            int rc = class_V.check_num_format(vinfo.format);
            if (rc < (int)CyvaDorConstants.VAR_VALUE.Success) { return rc; }
            // On V_MINIMUM the copy is limited to the elements the variable holds.
            if (vinfo.asize < size) { rc = (int)CyvaDorConstants.VAR_VALUE.V_MINIMUM; size = vinfo.asize; }
            // The byte count is the element width times size. For example, a 2-byte format with
            // size 4 gives 8 bytes.
            int fsize = HSMS_LIB.get_data_fmt_size(vinfo.format) * size;
            byte[] buf = new byte[fsize];
            Marshal.Copy(vinfo.value, buf, 0, fsize);
            Marshal.Copy(buf, 0, value, fsize);

            if (vinfo.asize < size) { return (int)CyvaDorConstants.VAR_VALUE.V_MINIMUM; }
            if (vinfo.asize > size) { return (int)CyvaDorConstants.VAR_VALUE.V_IGNORE; }

            return rc;
        }
        /// <summary>
        /// Returns the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The number of values requested</param>
        /// <returns>Result value and size</returns>
        public static int get_value(TV_INFO vinfo, bool[] value, int size)
        {
            // The array getters copy min(size, asize) elements into value, starting from element
            // 0. The destination array must hold at least that many.
            if (vinfo == null || value == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rc = check_format_get(vinfo, HSMS_LIB.SRC_FORMAT_BOOLEAN, size);
            if (rc < (int)CyvaDorConstants.VAR_VALUE.Success) { return rc; }
            // On V_MINIMUM, size becomes asize. If the variable has 2 elements and 5 are asked
            // for, 2 are copied and V_MINIMUM is returned.
            if (rc == (int)CyvaDorConstants.VAR_VALUE.V_MINIMUM) { size = vinfo.asize; }

            byte[] buf = new byte[size];
            Marshal.Copy(vinfo.value, buf, 0, size);
            bool val;
            for (int i = 0; i < size; i++)
            {
                // Any nonzero stored byte reads as true.
                if (buf[i] == 0) { val = false; }
                else { val = true; }
                value[i] = val;
            }
            return rc;
        }
        /// <summary>
        /// Returns the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The number of values requested</param>
        /// <returns>Result value and size</returns>
        public static int get_value(TV_INFO vinfo, SByte[] value, int size)
        {
            if (vinfo == null || value == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rc = check_format_get(vinfo, HSMS_LIB.SRC_FORMAT_I8, size);
            if (rc < (int)CyvaDorConstants.VAR_VALUE.Success) { return rc; }
            if (rc == (int)CyvaDorConstants.VAR_VALUE.V_MINIMUM) { size = vinfo.asize; }

            byte[] buf = new byte[size];
            Marshal.Copy(vinfo.value, buf, 0, size);
            for (int i = 0; i < size; i++)
            {
                // Each byte is reinterpreted as sbyte, so 0xFF becomes -1.
                value[i] = (SByte)buf[i];
            }
            return rc;
        }
        /// <summary>
        /// Returns the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The number of values requested</param>
        /// <returns>Result value and size</returns>
        public static int get_value(TV_INFO vinfo, byte[] value, int size)
        {
            if (vinfo == null || value == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rc = check_format_get(vinfo, HSMS_LIB.SRC_FORMAT_U8, size);
            if (rc < (int)CyvaDorConstants.VAR_VALUE.Success) { return rc; }
            if (rc == (int)CyvaDorConstants.VAR_VALUE.V_MINIMUM) { size = vinfo.asize; }

            Marshal.Copy(vinfo.value, value, 0, size);
            return rc;
        }
        /// <summary>
        /// Returns the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The number of values requested</param>
        /// <returns>Result value and size</returns>
        public static int get_value(TV_INFO vinfo, Int16[] value, int size)
        {
            if (vinfo == null || value == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rc = check_format_get(vinfo, HSMS_LIB.SRC_FORMAT_I16, size);
            if (rc < (int)CyvaDorConstants.VAR_VALUE.Success) { return rc; }
            if (rc == (int)CyvaDorConstants.VAR_VALUE.V_MINIMUM) { size = vinfo.asize; }

            Marshal.Copy(vinfo.value, value, 0, size);
            return rc;
        }
        /// <summary>
        /// Returns the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The number of values requested</param>
        /// <returns>Result value and size</returns>
        public static int get_value(TV_INFO vinfo, UInt16[] value, int size)
        {
            if (vinfo == null || value == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rc = check_format_get(vinfo, HSMS_LIB.SRC_FORMAT_U16, size);
            if (rc < (int)CyvaDorConstants.VAR_VALUE.Success) { return rc; }
            if (rc == (int)CyvaDorConstants.VAR_VALUE.V_MINIMUM) { size = vinfo.asize; }

            // Values are read as Int16 because Marshal.Copy lacks a ushort overload, then cast
            // back with the bits kept.
            Int16[] conv = new Int16[size];
            Marshal.Copy(vinfo.value, conv, 0, size);
            for (int i = 0; i < size; i++)
            {
                value[i] = (UInt16)conv[i];
            }
            return rc;
        }
        /// <summary>
        /// Returns the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The number of values requested</param>
        /// <returns>Result value and size</returns>
        public static int get_value(TV_INFO vinfo, Int32[] value, int size)
        {
            if (vinfo == null || value == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rc = check_format_get(vinfo, HSMS_LIB.SRC_FORMAT_I32, size);
            if (rc < (int)CyvaDorConstants.VAR_VALUE.Success) { return rc; }
            if (rc == (int)CyvaDorConstants.VAR_VALUE.V_MINIMUM) { size = vinfo.asize; }

            Marshal.Copy(vinfo.value, value, 0, size);
            return rc;
        }
        /// <summary>
        /// Returns the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The number of values requested</param>
        /// <returns>Result value and size</returns>
        public static int get_value(TV_INFO vinfo, UInt32[] value, int size)
        {
            if (vinfo == null || value == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rc = check_format_get(vinfo, HSMS_LIB.SRC_FORMAT_U32, size);
            if (rc < (int)CyvaDorConstants.VAR_VALUE.Success) { return rc; }
            if (rc == (int)CyvaDorConstants.VAR_VALUE.V_MINIMUM) { size = vinfo.asize; }

            // Values are read as Int32, then cast back to UInt32 with the bits kept.
            Int32[] conv = new Int32[size];
            Marshal.Copy(vinfo.value, conv, 0, size);
            for (int i = 0; i < size; i++)
            {
                value[i] = (UInt32)conv[i];
            }
            return rc;
        }
        /// <summary>
        /// Returns the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The number of values requested</param>
        /// <returns>Result value and size</returns>
        public static int get_value(TV_INFO vinfo, Int64[] value, int size)
        {
            if (vinfo == null || value == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rc = check_format_get(vinfo, HSMS_LIB.SRC_FORMAT_I64, size);
            if (rc < (int)CyvaDorConstants.VAR_VALUE.Success) { return rc; }
            if (rc == (int)CyvaDorConstants.VAR_VALUE.V_MINIMUM) { size = vinfo.asize; }

            Marshal.Copy(vinfo.value, value, 0, size);

            return rc;
        }
        /// <summary>
        /// Returns the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The number of values requested</param>
        /// <returns>Result value and size</returns>
        public static int get_value(TV_INFO vinfo, UInt64[] value, int size)
        {
            if (vinfo == null || value == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rc = check_format_get(vinfo, HSMS_LIB.SRC_FORMAT_U64, size);
            if (rc < (int)CyvaDorConstants.VAR_VALUE.Success) { return rc; }
            if (rc == (int)CyvaDorConstants.VAR_VALUE.V_MINIMUM) { size = vinfo.asize; }

            // Values are read as Int64, then cast back to UInt64 with the bits kept.
            Int64[] conv = new Int64[size];
            Marshal.Copy(vinfo.value, conv, 0, size);
            for (int i = 0; i < size; i++)
            {
                value[i] = (UInt64)conv[i];
            }
            Marshal.Copy(conv, 0, vinfo.value, size);
            return rc;
        }
        /// <summary>
        /// Returns the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The number of values requested</param>
        /// <returns>Result value and size</returns>
        public static int get_value(TV_INFO vinfo, float[] value, int size)
        {
            if (vinfo == null || value == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rc = check_format_get(vinfo, HSMS_LIB.SRC_FORMAT_F32, size);
            if (rc < (int)CyvaDorConstants.VAR_VALUE.Success) { return rc; }
            if (rc == (int)CyvaDorConstants.VAR_VALUE.V_MINIMUM) { size = vinfo.asize; }

            Marshal.Copy(vinfo.value, value, 0, size);

            return rc;
        }
        /// <summary>
        /// Returns the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="value">The data object to store</param>
        /// <param name="size">The number of values requested</param>
        /// <returns>Result value and size</returns>
        public static int get_value(TV_INFO vinfo, double[] value, int size)
        {
            if (vinfo == null || value == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rc = check_format_get(vinfo, HSMS_LIB.SRC_FORMAT_F64, size);
            if (rc < (int)CyvaDorConstants.VAR_VALUE.Success) { return rc; }
            if (rc == (int)CyvaDorConstants.VAR_VALUE.V_MINIMUM) { size = vinfo.asize; }

            Marshal.Copy(vinfo.value, value, 0, size);

            return rc;
        }
        /// <summary>
        /// Receives the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">Position in the array</param>
        /// <param name="value">An object locator that can store data</param>
        /// <returns>Results message</returns>
        public static int get_value(TV_INFO vinfo, int pos, IntPtr value)
        {
            // This reads one element of any numeric format into raw memory at value. The width
            // comes from get_data_fmt_size.
            if (vinfo == null || value == IntPtr.Zero) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            // Any failure from check_num_format is reported as V_UNSUPPORT_FORMAT, whatever code
            // it returned.
            if (class_V.check_num_format(vinfo.format) < (int)CyvaDorConstants.VAR_VALUE.Success) { return (int)CyvaDorConstants.VAR_VALUE.V_UNSUPPORT_FORMAT; }
            // A bad pos here returns V_OUT_OF_RANGE. The typed element getters below return -3
            // from check_format_pos instead.
            if (pos < 0 || pos >= vinfo.asize) { return (int)CyvaDorConstants.VAR_VALUE.V_OUT_OF_RANGE; }
            int fsize = HSMS_LIB.get_data_fmt_size(vinfo.format);
            byte[] buf = new byte[fsize];
            // The byte offset is pos times the width. For example, an 8-byte format at pos 2 reads
            // bytes 16 to 23.
            Marshal.Copy(vinfo.value + pos * fsize, buf, 0, fsize);
            Marshal.Copy(buf, 0, value, fsize);
            return (int)CyvaDorConstants.VAR_VALUE.Success;
        }
        /// <summary>
        /// Receives the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">Position in the array</param>
        /// <param name="value">V variable value to receive</param>
        /// <returns>Results message</returns>
        public static int get_value(TV_INFO vinfo, ref bool value, int pos)
        {
            // The element getters below read one element at byte offset width times pos. value is
            // written only on success.
            if (vinfo == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rt = check_format_pos(vinfo, HSMS_LIB.SRC_FORMAT_BOOLEAN, pos);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }
            byte[] buf = new byte[1];
            Marshal.Copy(vinfo.value + pos, buf, 0, 1);
            bool val;
            // Any nonzero byte reads as true.
            if (buf[0] == 0) { val = false; }
            else { val = true; }
            value = val;
            return rt;
        }

        /// <summary>
        /// Receives the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">Position in the array</param>
        /// <param name="value">V variable value to receive</param>
        /// <returns>Results message</returns>
        public static int get_value(TV_INFO vinfo, ref SByte value, int pos)
        {
            if (vinfo == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rt = check_format_pos(vinfo, HSMS_LIB.SRC_FORMAT_I8, pos);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }
            byte[] buf = new byte[1];
            Marshal.Copy(vinfo.value + pos, buf, 0, 1);
            // The byte is reinterpreted, so 0xFF becomes -1.
            value = (SByte)buf[0];
            return rt;
        }
        /// <summary>
        /// Receives the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">Position in the array</param>
        /// <param name="value">V variable value to receive</param>
        /// <returns>Results message</returns>
        public static int get_value(TV_INFO vinfo, ref byte value, int pos)
        {
            if (vinfo == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rt = check_format_pos(vinfo, HSMS_LIB.SRC_FORMAT_U8, pos);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }
            byte[] buf = new byte[1];
            Marshal.Copy(vinfo.value + pos, buf, 0, 1);
            value = buf[0];
            return rt;
        }
        /// <summary>
        /// Receives the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">Position in the array</param>
        /// <param name="value">V variable value to receive</param>
        /// <returns>Results message</returns>
        public static int get_value(TV_INFO vinfo, ref Int16 value, int pos)
        {
            if (vinfo == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rt = check_format_pos(vinfo, HSMS_LIB.SRC_FORMAT_I16, pos);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }
            Int16[] buf = new Int16[1];
            // Each element is 2 bytes wide, so pos 5 is read from byte 10.
            Marshal.Copy(vinfo.value + 2 * pos, buf, 0, 1);
            value = (Int16)buf[0];
            return rt;
        }
        /// <summary>
        /// Receives the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">Position in the array</param>
        /// <param name="value">V variable value to receive</param>
        /// <returns>Results message</returns>
        public static int get_value(TV_INFO vinfo, ref UInt16 value, int pos)
        {
            if (vinfo == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rt = check_format_pos(vinfo, HSMS_LIB.SRC_FORMAT_U16, pos);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }
            Int16[] buf = new Int16[1];
            Marshal.Copy(vinfo.value + 2 * pos, buf, 0, 1);
            // The signed read is cast back with the bits kept, so -1 becomes 65535.
            value = (UInt16)buf[0];
            return rt;
        }
        /// <summary>
        /// Receives the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">Position in the array</param>
        /// <param name="value">V variable value to receive</param>
        /// <returns>Results message</returns>
        public static int get_value(TV_INFO vinfo, ref Int32 value, int pos)
        {
            if (vinfo == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rt = check_format_pos(vinfo, HSMS_LIB.SRC_FORMAT_I32, pos);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }
            Int32[] buf = new Int32[1];
            // Each element is 4 bytes wide, so pos 3 is read from byte 12.
            Marshal.Copy(vinfo.value + 4 * pos, buf, 0, 1);
            value = buf[0];
            return rt;
        }
        /// <summary>
        /// Receives the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">Position in the array</param>
        /// <param name="value">V variable value to receive</param>
        /// <returns>Results message</returns>
        public static int get_value(TV_INFO vinfo, ref UInt32 value, int pos)
        {
            if (vinfo == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rt = check_format_pos(vinfo, HSMS_LIB.SRC_FORMAT_U32, pos);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }
            Int32[] buf = new Int32[1];
            Marshal.Copy(vinfo.value + 4 * pos, buf, 0, 1);
            // The signed read is cast back with the bits kept.
            value = (UInt32)buf[0];
            return rt;
        }
        /// <summary>
        /// Receives the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">Position in the array</param>
        /// <param name="value">V variable value to receive</param>
        /// <returns>Results message</returns>
        public static int get_value(TV_INFO vinfo, ref Int64 value, int pos)
        {
            if (vinfo == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rt = check_format_pos(vinfo, HSMS_LIB.SRC_FORMAT_I64, pos);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }
            Int64[] buf = new Int64[1];
            // Each element is 8 bytes wide, so pos 2 is read from byte 16.
            Marshal.Copy(vinfo.value + 8 * pos, buf, 0, 1);
            value = buf[0];
            return rt;
        }
        /// <summary>
        /// Receives the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">Position in the array</param>
        /// <param name="value">V variable value to receive</param>
        /// <returns>Results message</returns>
        public static int get_value(TV_INFO vinfo, ref UInt64 value, int pos)
        {
            if (vinfo == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rt = check_format_pos(vinfo, HSMS_LIB.SRC_FORMAT_U64, pos);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }
            Int64[] buf = new Int64[1];
            Marshal.Copy(vinfo.value + 8 * pos, buf, 0, 1);
            // The signed read is cast back with the bits kept.
            value = (UInt64)buf[0];
            return rt;
        }
        /// <summary>
        /// Receives the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">Position in the array</param>
        /// <param name="value">V variable value to receive</param>
        /// <returns>Results message</returns>
        public static int get_value(TV_INFO vinfo, ref float value, int pos)
        {
            if (vinfo == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rt = check_format_pos(vinfo, HSMS_LIB.SRC_FORMAT_F32, pos);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }
            float[] buf = new float[1];
            // F32 elements are 4 bytes wide.
            Marshal.Copy(vinfo.value + 4 * pos, buf, 0, 1);
            value = (float)buf[0];
            return rt;
        }
        /// <summary>
        /// Receives the value(s) stored in a CSP V object by a specified variable
        /// </summary>
        /// <param name="vinfo">V variable information object</param>
        /// <param name="pos">Position in the array</param>
        /// <param name="value">V variable value to receive</param>
        /// <returns>Results message</returns>
        public static int get_value(TV_INFO vinfo, ref double value, int pos)
        {
            if (vinfo == null) { return (int)CyvaDorConstants.VAR_VALUE.V_PTR_NULL; }
            int rt = check_format_pos(vinfo, HSMS_LIB.SRC_FORMAT_F64, pos);
            if (rt < (int)CyvaDorConstants.VAR_VALUE.Success) { return rt; }
            double[] buf = new double[1];
            // F64 elements are 8 bytes wide.
            Marshal.Copy(vinfo.value + 8 * pos, buf, 0, 1);
            value = (double)buf[0];
            return rt;
        }
    }
}
