' Converts between .NET values or text and unmanaged buffers holding SECS data items in a given
' HSMS.SECS_FMT_* format. Writers (StringToFormatData, the set_value_to_ptr overloads,
' IntsToFormatData) allocate with Marshal.AllocCoTaskMem or StringToCoTaskMemAnsi and hand the
' block to the caller, who must release it with Marshal.FreeCoTaskMem. Readers (the IntPtr_to_*
' functions, ptr_to_string_by_format, FormatDataToString, DshPtrToString) only read the given
' pointer and never free it. Most copies use the machine's byte order through typed Marshal.Copy,
' while the UInt16, Int16 and Int64 ByRef writers lay bytes out low byte first.
Imports System.Runtime.InteropServices
Imports CYVADOR

Public Class class_dsh_lib
    ''' <summary>
    ''' Parses str by the rules of fmt into a newly allocated block of that format's size and
    ''' returns it; text that does not parse becomes 0, and LIST or unlisted formats allocate
    ''' nothing and return IntPtr.Zero.
    ''' </summary>
    Shared Function StringToFormatData(ByVal str As String, ByVal fmt As Integer) As IntPtr
        Dim v32 As Integer
        Dim ptr As IntPtr = IntPtr.Zero

        ' For every format except ASCII and JIS8, a blank or whitespace-only string is replaced by
        ' "0" before parsing.
        If fmt <> HSMS.SECS_FMT_ASCII AndAlso (fmt <> HSMS.SECS_FMT_JIS8 And str.Trim = "") Then
            str = "0"
        End If

        Select Case fmt
            ' One byte keeps only the low 8 bits of the parsed Integer: "300" gives 300 And 255 =
            ' 44, and "-1" gives 255.
            Case HSMS.SECS_FMT_BIN, HSMS.SECS_FMT_BOOLEAN, HSMS.SECS_FMT_i1, HSMS.SECS_FMT_u1
                v32 = int32_value(str)
                Dim w(0) As Byte
                w(0) = v32 And &HFF
                ptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(GetType(Byte)))
                Marshal.Copy(w, 0, ptr, 1)

            Case HSMS.SECS_FMT_i2, HSMS.SECS_FMT_u2
                v32 = int32_value(str)
                Dim w(0) As Int16
                ' Xor and subtract sign-extend the low 16 bits so CShort cannot overflow: "40000"
                ' gives 40000 Xor 32768 = 7232, minus 32768 = -25536, whose bits are the same
                ' 0x9C40 an unsigned 40000 has.
                w(0) = CShort(((v32 And &HFFFF) Xor &H8000) - &H8000)
                ptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(GetType(Int16)))
                Marshal.Copy(w, 0, ptr, 1)

            Case HSMS.SECS_FMT_LIST

            ' u4 parses through Integer, so values above 2147483647 fail to parse and are stored
            ' as 0; u8 likewise parses through Int64.
            Case HSMS.SECS_FMT_i4, HSMS.SECS_FMT_u4
                Dim w(0) As Integer
                w(0) = int32_value(str)
                ptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(GetType(Integer)))
                Marshal.Copy(w, 0, ptr, 1)

            Case HSMS.SECS_FMT_i8, HSMS.SECS_FMT_u8
                Dim w(0) As Int64
                w(0) = int64_value(str)
                ptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(GetType(Int64)))
                Marshal.Copy(w, 0, ptr, 1)

            Case HSMS.SECS_FMT_f4    'float
                Dim w(0) As Single
                ' Single.TryParse and Double.TryParse use the thread's current culture, so the
                ' expected decimal separator follows it.
                w(0) = float_value(str)
                ptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(GetType(Single)))
                Marshal.Copy(w, 0, ptr, 1)

            Case HSMS.SECS_FMT_f8    'double
                Dim w(0) As Double
                w(0) = double_value(str)
                ptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(GetType(Double)))
                Marshal.Copy(w, 0, ptr, 1)

            Case HSMS.SECS_FMT_ASCII, HSMS.SECS_FMT_JIS8
                ' Text is stored as ANSI bytes with a terminating zero byte.
                ptr = Marshal.StringToCoTaskMemAnsi(str)

        End Select
        Return ptr
    End Function

    ''' <summary>
    ''' The TryParse result is ignored; on failure i32 is left at 0, and that becomes the stored
    ''' value.
    ''' </summary>
    Private Shared Function int32_value(ByVal str As String) As Integer
        Dim i32 As Integer = 0
        Integer.TryParse(str, i32)
        Return i32
    End Function

    Private Shared Function int64_value(ByVal str As String) As Int64
        Dim i64 As Int64 = 0
        Int64.TryParse(str, i64)
        Return i64
    End Function

    Private Shared Function float_value(ByVal str As String) As Single
        Dim f32 As Single = 0
        Single.TryParse(str, f32)
        Return f32
    End Function

    Private Shared Function double_value(ByVal str As String) As Double
        Dim f64 As Double = 0
        Double.TryParse(str, f64)
        Return f64
    End Function

#Region "ptr_to_string"
    ''' <summary>
    ''' Delegates to CYVADOR.class_data_lib; the sized ASCII branch of ptr_to_string_by_format
    ''' relies on it.
    ''' </summary>
    Public Shared Function ptr_to_string_by_length(ByVal ptr As IntPtr, ByVal length As Integer) As String
        Dim str As String = CYVADOR.class_data_lib.ptr_to_string_by_length(ptr, length)
        Return str
    End Function
#End Region

#Region "set_value_to_ptr"

    ' IntPtr にデータをセット
    Public Shared Function set_value_to_ptr(ByVal value As String) As IntPtr
        Dim ptr As IntPtr = Marshal.StringToCoTaskMemAnsi(value)
        Return ptr
    End Function

    ''' <summary>
    ''' This and the following value overloads allocate exactly the value's size and copy it in
    ''' machine byte order; the returned block belongs to the caller.
    ''' </summary>
    Public Shared Function set_value_to_ptr(ByVal value As Byte) As IntPtr
        Dim ptr As IntPtr = Marshal.AllocCoTaskMem(1)
        Dim w(0) As Byte
        w(0) = value
        Marshal.Copy(w, 0, ptr, 1)
        Return ptr
    End Function

    Public Shared Function set_value_to_ptr(ByVal value As Boolean) As IntPtr
        Dim ptr As IntPtr = Marshal.AllocCoTaskMem(1)
        Dim w(0) As Byte
        ' Convert.ToByte maps True to 1 and False to 0.
        w(0) = Convert.ToByte(value)
        Marshal.Copy(w, 0, ptr, 1)
        Return ptr
    End Function

    Public Shared Function set_value_to_ptr(ByVal value As Int16) As IntPtr
        Dim ptr As IntPtr = Marshal.AllocCoTaskMem(2)
        Dim w(0) As Int16
        w(0) = value
        Marshal.Copy(w, 0, ptr, 1)
        Return ptr
    End Function

    Public Shared Function set_value_to_ptr(ByVal value As Int32) As IntPtr
        Dim ptr As IntPtr = Marshal.AllocCoTaskMem(4)
        Dim w(0) As Int32
        w(0) = value
        Marshal.Copy(w, 0, ptr, 1)
        Return ptr
    End Function

    Public Shared Function set_value_to_ptr(ByVal value As Int64) As IntPtr
        Dim ptr As IntPtr = Marshal.AllocCoTaskMem(8)
        Dim w(0) As Int64
        w(0) = value
        Marshal.Copy(w, 0, ptr, 1)
        Return ptr
    End Function

    Public Shared Function set_value_to_ptr(ByVal value As Single) As IntPtr
        Dim ptr As IntPtr = Marshal.AllocCoTaskMem(4)
        Dim w(0) As Single
        w(0) = value
        Marshal.Copy(w, 0, ptr, 1)
        Return ptr
    End Function

    Public Shared Function set_value_to_ptr(ByVal value As Double) As IntPtr
        Dim ptr As IntPtr = Marshal.AllocCoTaskMem(8)
        Dim w(0) As Double
        w(0) = value
        Marshal.Copy(w, 0, ptr, 1)
        Return ptr
    End Function

    ' 引数dst_ptrにデータをセット
    Public Shared Function set_value_to_ptr(ByRef dst_ptr As IntPtr, ByVal value As String) As Integer
        ' The ByRef overloads store a new block in dst_ptr without releasing what it held, so it
        ' should not own memory on entry; each returns 0, and allocation failures surface as
        ' exceptions.
        dst_ptr = Marshal.StringToCoTaskMemAnsi(value)
        Return 0
    End Function

    Public Shared Function set_value_to_ptr(ByRef dst_ptr As IntPtr, ByVal value As Byte) As Integer
        dst_ptr = Marshal.AllocCoTaskMem(1)
        Dim w(0) As Byte
        w(0) = value
        Marshal.Copy(w, 0, dst_ptr, 1)
        Return 0
    End Function

    Public Shared Function set_value_to_ptr(ByRef dst_ptr As IntPtr, ByVal value As SByte) As Integer
        dst_ptr = Marshal.AllocCoTaskMem(1)
        Dim w(0) As Byte
        ' SByte is widened to Integer for the And, giving its two's-complement byte: -1 becomes
        ' 255 and -128 becomes 128.
        w(0) = CByte(value And &HFF)
        Marshal.Copy(w, 0, dst_ptr, 1)
        Return 0
    End Function

    Public Shared Function set_value_to_ptr(ByRef dst_ptr As IntPtr, ByVal value As Boolean) As Integer
        Dim b As Byte = Convert.ToByte(value)
        Dim ei As Integer = set_value_to_ptr(dst_ptr, b)
        Return ei
    End Function

    Public Shared Function set_value_to_ptr(ByRef dst_ptr As IntPtr, ByVal value As UInt16) As Integer
        dst_ptr = Marshal.AllocCoTaskMem(2)
        Dim w(1) As Byte
        ' Bytes are written low first regardless of machine order: 0x1234 is stored as 0x34 then
        ' 0x12.
        w(0) = value And &HFF
        w(1) = (value >> 8) And &HFF
        Marshal.Copy(w, 0, dst_ptr, 2)
        Return 0
    End Function

    Public Shared Function set_value_to_ptr(ByRef dst_ptr As IntPtr, ByVal value As Int16) As Integer
        dst_ptr = Marshal.AllocCoTaskMem(2)
        Dim w(1) As Byte
        w(0) = value And &HFF
        ' The shift on Int16 is arithmetic, so -2 gives low byte 254 and high byte 255, the same
        ' bits an unsigned 0xFFFE has.
        w(1) = (value >> 8) And &HFF
        Marshal.Copy(w, 0, dst_ptr, 2)
        Return 0
    End Function

    Public Shared Function set_value_to_ptr(ByRef dst_ptr As IntPtr, ByVal value As Int32) As Integer
        dst_ptr = Marshal.AllocCoTaskMem(4)
        Dim w(0) As Int32
        w(0) = value
        Marshal.Copy(w, 0, dst_ptr, 1)
        Return 0
    End Function

    Public Shared Function set_value_to_ptr(ByRef dst_ptr As IntPtr, ByVal value As Int64) As Integer
        dst_ptr = Marshal.AllocCoTaskMem(8)
        Dim w(7) As Byte
        ' Eight bytes low first; for example, 1 is stored as 0x01 followed by seven zero bytes,
        ' and -1 as eight 0xFF bytes.
        w(0) = value And &HFF
        w(1) = (value >> 8) And &HFF
        w(2) = (value >> 16) And &HFF
        w(3) = (value >> 24) And &HFF
        w(4) = (value >> 32) And &HFF
        w(5) = (value >> 40) And &HFF
        w(6) = (value >> 48) And &HFF
        w(7) = (value >> 56) And &HFF
        Marshal.Copy(w, 0, dst_ptr, 8)
        Return 0
    End Function

    Public Shared Function set_value_to_ptr(ByRef dst_ptr As IntPtr, ByVal value As Single) As Integer
        dst_ptr = Marshal.AllocCoTaskMem(4)
        Dim w(0) As Single
        w(0) = value
        Marshal.Copy(w, 0, dst_ptr, 1)
        Return 0
    End Function

    Public Shared Function set_value_to_ptr(ByRef dst_ptr As IntPtr, ByVal value As Double) As Integer
        dst_ptr = Marshal.AllocCoTaskMem(8)
        Dim w(0) As Double
        w(0) = value
        Marshal.Copy(w, 0, dst_ptr, 1)
        Return 0
    End Function
#End Region

#Region "IntPtr_to_int32"

    ''' <summary>
    ''' One- and two-byte formats are read as unsigned even when signed, so an i1 holding -1 returns
    ''' 255 and an i2 holding -1 returns 65535; four-byte formats are read as signed, and every
    ''' other format returns 0 without reading.
    ''' </summary>
    Public Shared Function IntPtr_to_int_by_format(ByVal ptr As IntPtr, ByVal format As Integer) As Integer
        Dim value As Integer = 0
        Select Case format
            Case HSMS.SECS_FMT_BIN, HSMS.SECS_FMT_BOOLEAN, HSMS.SECS_FMT_u1, HSMS.SECS_FMT_i1
                value = IntPtr_to_u8(ptr)
            Case HSMS.SECS_FMT_u2, HSMS.SECS_FMT_i2
                value = IntPtr_to_u16(ptr)
            Case HSMS.SECS_FMT_u4, HSMS.SECS_FMT_i4
                value = IntPtr_to_i32(ptr)
        End Select
        Return value
    End Function

    Public Shared Function IntPtr_to_i8(ByVal p As IntPtr) As SByte
        Dim bytes(0) As Byte
        Marshal.Copy(p, bytes, 0, 1)
        ' Bytes above 127 are shifted down by 256, so 200 becomes -56.
        Return CSByte(If(bytes(0) > 127, bytes(0) - 256, CInt(bytes(0))))
    End Function

    Public Shared Function IntPtr_to_u8(ByVal p As IntPtr) As Byte
        Dim bytes(0) As Byte
        Marshal.Copy(p, bytes, 0, 1)
        Return bytes(0)
    End Function

    Public Shared Function IntPtr_to_i16(ByVal p As IntPtr) As Int16
        Dim bytes(0) As Int16
        Marshal.Copy(p, bytes, 0, 1)
        Return bytes(0)
    End Function

    Public Shared Function IntPtr_to_u16(ByVal p As IntPtr) As UInt16
        Dim bytes(0) As Int16
        Marshal.Copy(p, bytes, 0, 1)
        ' Int16 And the Integer &HFFFF widens to Integer, turning -1 into 65535 before the UShort
        ' conversion.
        Return CUShort(bytes(0) And &HFFFF)
    End Function

    Public Shared Function IntPtr_to_i32(ByVal p As IntPtr) As Int32
        Dim bytes(0) As Int32
        Marshal.Copy(p, bytes, 0, 1)
        Return bytes(0)
    End Function

    Public Shared Function IntPtr_to_u32(ByVal p As IntPtr) As UInt32
        Dim bytes(0) As Int32
        Marshal.Copy(p, bytes, 0, 1)
        ' The Long mask turns a negative Int32 into its unsigned value, so -1 becomes 4294967295.
        Return CUInt(bytes(0) And &HFFFFFFFFL)
    End Function

    Public Shared Function IntPtr_to_i64(ByVal p As IntPtr) As Int64
        Dim bytes(0) As Int64
        Marshal.Copy(p, bytes, 0, 1)
        Return bytes(0)
    End Function

    Public Shared Function IntPtr_to_u64(ByVal p As IntPtr) As UInt64
        Dim bytes(0) As Int64
        Marshal.Copy(p, bytes, 0, 1)
        ' BitConverter reinterprets the eight bytes unchanged, so -1 reads as
        ' 18446744073709551615.
        Return BitConverter.ToUInt64(BitConverter.GetBytes(bytes(0)), 0)
    End Function

    Public Shared Function IntPtr_to_float(ByVal p As IntPtr) As Single
        Dim f32(0) As Single
        Marshal.Copy(p, f32, 0, 1)
        Return f32(0)
    End Function

    Public Shared Function IntPtr_to_double(ByVal p As IntPtr) As Double
        Dim f64(0) As Double
        Marshal.Copy(p, f64, 0, 1)
        Return f64(0)
    End Function
#End Region

    ''' <summary>
    ''' Reads one value of format fmt at ptr and formats it with ToString; a zero pointer gives
    ''' "(null)", and JIS8 or any unlisted format gives "null(error". A LIST buffer is read as one
    ''' signed 4-byte integer, and ASCII text is read up to its first zero byte.
    ''' </summary>
    Public Shared Function ptr_to_string_by_format(ByVal ptr As IntPtr, ByVal fmt As Integer) As String
        If ptr = IntPtr.Zero Then
            Return "(null)"
        End If
        Select Case fmt

            Case HSMS.SECS_FMT_LIST
                Return IntPtr_to_i32(ptr).ToString
            Case HSMS.SECS_FMT_BIN
                Return IntPtr_to_u8(ptr).ToString
            Case HSMS.SECS_FMT_i1
                Return IntPtr_to_i8(ptr).ToString
            Case HSMS.SECS_FMT_u1
                Return IntPtr_to_u8(ptr).ToString

            Case HSMS.SECS_FMT_BOOLEAN
                Return IntPtr_to_u8(ptr).ToString

            Case HSMS.SECS_FMT_i2
                Return IntPtr_to_i16(ptr).ToString
            Case HSMS.SECS_FMT_u2
                Return IntPtr_to_u16(ptr).ToString

            Case HSMS.SECS_FMT_i4
                Return IntPtr_to_i32(ptr).ToString
            Case HSMS.SECS_FMT_u4
                Return IntPtr_to_u32(ptr).ToString

            Case HSMS.SECS_FMT_i8
                Return IntPtr_to_i64(ptr).ToString
            Case HSMS.SECS_FMT_u8
                Return IntPtr_to_u64(ptr).ToString

            Case HSMS.SECS_FMT_f4
                ' Floating-point text uses the current culture's decimal separator.
                Return IntPtr_to_float(ptr).ToString

            Case HSMS.SECS_FMT_f8
                Return IntPtr_to_double(ptr).ToString

            Case HSMS.SECS_FMT_ASCII
                Return Marshal.PtrToStringAnsi(ptr)

            Case Else
                Return "null(error"
        End Select
    End Function

    ''' <summary>
    ''' Same conversion as the two-argument overload, except that ASCII is read as exactly size
    ''' bytes through ptr_to_string_by_length; size is ignored for every other format.
    ''' </summary>
    Public Shared Function ptr_to_string_by_format(ByVal ptr As IntPtr, ByVal fmt As Integer, ByVal size As Integer) As String
        If ptr = IntPtr.Zero Then
            Return "(null)"
        End If
        Select Case fmt

            Case HSMS.SECS_FMT_LIST
                Return IntPtr_to_i32(ptr).ToString
            Case HSMS.SECS_FMT_BIN
                Return IntPtr_to_u8(ptr).ToString
            Case HSMS.SECS_FMT_i1
                Return IntPtr_to_i8(ptr).ToString
            Case HSMS.SECS_FMT_u1
                Return IntPtr_to_u8(ptr).ToString

            Case HSMS.SECS_FMT_BOOLEAN
                Return IntPtr_to_u8(ptr).ToString

            Case HSMS.SECS_FMT_i2
                Return IntPtr_to_i16(ptr).ToString
            Case HSMS.SECS_FMT_u2
                Return IntPtr_to_u16(ptr).ToString

            Case HSMS.SECS_FMT_i4
                Return IntPtr_to_i32(ptr).ToString
            Case HSMS.SECS_FMT_u4
                Return IntPtr_to_u32(ptr).ToString

            Case HSMS.SECS_FMT_i8
                Return IntPtr_to_i64(ptr).ToString
            Case HSMS.SECS_FMT_u8
                Return IntPtr_to_u64(ptr).ToString

            Case HSMS.SECS_FMT_f4
                Return IntPtr_to_float(ptr).ToString

            Case HSMS.SECS_FMT_f8
                Return IntPtr_to_double(ptr).ToString

            Case HSMS.SECS_FMT_ASCII
                Return ptr_to_string_by_length(ptr, size)

            Case Else
                Return "null(error"
        End Select
    End Function

    ''' <summary>
    ''' Returns at most fixed_length characters from ptr. The bytes are copied into an array one
    ''' byte longer, whose last byte stays 0, so the ANSI decode always finds a terminator. A zero
    ''' byte within the first fixed_length bytes ends the text earlier; for "ABCD" with fixed_length
    ''' 2 the result is "AB". A zero pointer or fixed_length 0 returns an empty string.
    ''' </summary>
    Public Shared Function DshPtrToString(ByVal ptr As IntPtr, ByVal max_size As Integer, ByVal fixed_length As Integer) As String
        If ptr = IntPtr.Zero Then Return ""
        If fixed_length = 0 Then Return ""
        Dim bytes(fixed_length + 1 - 1) As Byte
        Marshal.Copy(ptr, bytes, 0, fixed_length)
        ' The temporary block is freed before returning, and the caller's ptr is left untouched.
        Dim ptr2 As IntPtr = Marshal.AllocCoTaskMem(fixed_length + 1)
        Marshal.Copy(bytes, 0, ptr2, fixed_length + 1)
        Dim str As String = Marshal.PtrToStringAnsi(ptr2)
        Marshal.FreeCoTaskMem(ptr2)
        Return str
    End Function

    ''' <summary>
    ''' The count elements at ptr in format fmt (the format's size each) as text, each followed by ", ".
    ''' </summary>
    Public Shared Function FormatDataToString(ByVal ptr As IntPtr, ByVal count As Integer, ByVal fmt As Integer) As String
        ' Element i is read at ptr + fsize * i, so with an fsize of 2 and count 3 the reads start
        ' at offsets 0, 2 and 4. The trailing ", " stays on the result, and count 0 returns an
        ' empty string.
        Dim fsize As Integer = HSMS_LIB.get_data_fmt_size(fmt)
        Dim str As String = ""
        For i As Integer = 0 To count - 1
            str &= ptr_to_string_by_format(ptr + fsize * i, fmt) & ", "
        Next
        Return str
    End Function

    ''' <summary>
    ''' Writes count elements of list in format fmt (the format's size each) into a newly allocated
    ''' block, with a 0 byte after the last one.
    ''' </summary>
    Public Shared Function IntsToFormatData(ByVal list() As Integer, ByVal count As Integer, ByVal fmt As Integer) As IntPtr
        ' The block holds count * fsize bytes plus one; count 3 and fsize 2 give 7 bytes with the
        ' zero at offset 6. The caller frees it with Marshal.FreeCoTaskMem.
        Dim fsize As Integer = HSMS_LIB.get_data_fmt_size(fmt)
        Dim p As IntPtr = Marshal.AllocCoTaskMem(count * fsize + 1)
        Marshal.WriteByte(p, count * fsize, 0)
        For i As Integer = 0 To count - 1
            ' Each Integer goes through StringToFormatData, so its narrowing rules apply (300 as
            ' u1 is stored as 44); the temporary block is freed once its fsize bytes are copied.
            Dim one As IntPtr = StringToFormatData(list(i).ToString(), fmt)
            class_data_lib.copy_memory(p + fsize * i, one, fsize)
            Marshal.FreeCoTaskMem(one)
        Next
        Return p
    End Function

End Class
