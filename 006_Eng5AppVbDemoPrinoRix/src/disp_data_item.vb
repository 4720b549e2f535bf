' Formats a raw block of native values as text and logs it through the main form. disp_item_data
' copies size elements from the pointer into a typed buffer chosen by the format code. Where the
' unsigned type is read through its signed twin, the bits are then reinterpreted. The values are
' joined with spaces, with a line break after every 16. It then logs a header naming the format,
' the value lines and a blank line.
Imports CyvaDor5
Imports System.Runtime.InteropServices
Imports Eng5AppVbDemo

Public Class disp_data_item
    ''' <summary>
    ''' size counts elements, not bytes, and must not exceed 512, the length of every buffer.
    ''' Marshal.Copy throws if asked for more. A format matching no case logs an empty type name and
    ''' an indent with no values.
    ''' </summary>
    Public Shared Sub disp_item_data(dptr As IntPtr, format As Integer, size As Integer)
        Dim rtn As String = ""
        Dim val(511) As Byte        ' 512 byte
        Dim sval(511) As SByte      ' 512 sbyte
        Dim uval(511) As UShort     ' 512 ushort
        Dim ival(511) As Short      ' 512 short
        Dim uival(511) As UInteger  ' 512 uint
        Dim iival(511) As Integer   ' 512 int
        Dim luval(511) As ULong     ' 512 ulong
        Dim lival(511) As Long     ' 512 long
        Dim fval(511) As Single     ' 512 float
        Dim dval(511) As Double     ' 512 double
        Dim bval(511) As Boolean
        Dim valn As Integer = 512
        Dim vstr As String = ""
        Dim dspv As String = "    "

        valn = size
        Dim ln As Integer = 0
        Select Case format
            Case CYVADOR.DshFmt.FMT_B
                vstr = "B"
                Call Marshal.Copy(dptr, val, 0, size)
                For i As integer = 0 To valn - 1
                    dspv = dspv & val(i).ToString()
                    dspv = dspv & " "

                    ' (i + 1) And &HF is zero when i + 1 is a multiple of 16. At i = 15 it gives
                    ' 16 And 15 = 0, so a break follows the 16th value; at i = 16 it gives 1.
                    ln = (i + 1) And &HF
                    If ln = 0 Then
                        dspv = dspv & vbCrLf
                    End if
                Next

            Case CYVADOR.DshFmt.FMT_U1
                vstr = "U1"
                Call Marshal.Copy(dptr, val, 0, size)
                For i As integer = 0 To valn - 1
                    dspv = dspv & val(i).ToString()
                    dspv = dspv & " "

                    ln = (i + 1) And &HF
                    If ln = 0 Then
                        dspv = dspv & vbCrLf
                    End if
                Next

            Case CYVADOR.DshFmt.FMT_I1
                vstr = "I1"
                Call Marshal.Copy(dptr, val, 0, size)
                ' BlockCopy reinterprets the bytes as signed, so a byte of 255 prints as -1.
                Call System.Buffer.BlockCopy(val, 0, sval, 0, size)
                For i As integer = 0 To valn - 1
                    dspv = dspv & sval(i).ToString()
                    dspv = dspv & " "

                    ln = (i + 1) And &HF
                    If ln = 0 Then
                        dspv = dspv & vbCrLf
                    End if
                Next

            Case CYVADOR.DshFmt.FMT_U2
                vstr = "U2"
                ' Values are copied as Short, then reinterpreted as UShort by copying size * 2
                ' bytes, so a stored -1 prints as 65535.
                Call Marshal.Copy(dptr, ival, 0, size)
                Call System.Buffer.BlockCopy(ival, 0, uval, 0, size * 2)
                For i As integer = 0 To valn - 1
                    dspv = dspv & uval(i).ToString()
                    dspv = dspv & " "

                    ln = (i + 1) And &HF
                    If ln = 0 Then
                        dspv = dspv & vbCrLf
                    End if
                Next

            Case CYVADOR.DshFmt.FMT_I2
                vstr = "I2"
                Call Marshal.Copy(dptr, ival, 0, size)
                For i As integer = 0 To valn - 1
                    dspv = dspv & ival(i).ToString()
                    dspv = dspv & " "

                    ln = (i + 1) And &HF
                    If ln = 0 Then
                        dspv = dspv & vbCrLf
                    End if
                Next

            Case CYVADOR.DshFmt.FMT_U4
                vstr = "U4"
                Call Marshal.Copy(dptr, iival, 0, size)
                ' The same reinterpretation with four-byte elements: a stored -1 prints as
                ' 4294967295.
                Call System.Buffer.BlockCopy(iival, 0, uival, 0, size * 4)
                For i As integer = 0 To valn - 1
                    dspv = dspv & uival(i).ToString()
                    dspv = dspv & " "

                    ln = (i + 1) And &HF
                    If ln = 0 Then
                        dspv = dspv & vbCrLf
                    End if
                Next

            Case CYVADOR.DshFmt.FMT_I4
                vstr = "I4"
                Call Marshal.Copy(dptr, iival, 0, size)
                For i As integer = 0 To valn - 1
                    dspv = dspv & iival(i).ToString()
                    dspv = dspv & " "

                    ln = (i + 1) And &HF
                    If ln = 0 Then
                        dspv = dspv & vbCrLf
                    End if
                Next

            Case CYVADOR.DshFmt.FMT_U8
                vstr = "U8"
                Call Marshal.Copy(dptr, lival, 0, size)
                ' Eight-byte elements are reinterpreted from Long to ULong, with size * 8 bytes
                ' copied.
                Call System.Buffer.BlockCopy(lival, 0, luval, 0, size * 8)
                For i As integer = 0 To valn - 1
                    dspv = dspv & luval(i).ToString()
                    dspv = dspv & " "

                    ln = (i + 1) And &HF
                    If ln = 0 Then
                        dspv = dspv & vbCrLf
                    End if
                Next

            Case CYVADOR.DshFmt.FMT_I8
                vstr = "I8"
                Call Marshal.Copy(dptr, lival, 0, size)
                For i As integer = 0 To valn - 1
                    dspv = dspv & lival(i).ToString()
                    dspv = dspv & " "

                    ln = (i + 1) And &HF
                    If ln = 0 Then
                        dspv = dspv & vbCrLf
                    End if
                Next

            Case CYVADOR.DshFmt.FMT_F4
                vstr = "F4"
                Call Marshal.Copy(dptr, fval, 0, size)
                For i As integer = 0 To valn - 1
                    dspv = dspv & fval(i).ToString()
                    dspv = dspv & " "

                    ln = (i + 1) And &HF
                    If ln = 0 Then
                        dspv = dspv & vbCrLf
                    End if
                Next

            Case CYVADOR.DshFmt.FMT_F8
                vstr = "F8"
                Call Marshal.Copy(dptr, dval, 0, size)
                ' Unlike every other format, the F8 output starts with no four-space indent.
                dspv = ""
                For i As integer = 0 To valn - 1
                    dspv = dspv & dval(i).ToString()
                    dspv = dspv & " "

                    ' Newline; decide every 16 elements.
                    ln = (i + 1) And &HF
                    If ln = 0 Then
                        dspv = dspv & vbCrLf
                    End if
                Next

            Case CYVADOR.DshFmt.FMT_BOOLEAN
                vstr = "BOOLEAN"
                ' Boolean values are copied as bytes and printed as their numbers, not as True or
                ' False.
                Call Marshal.Copy(dptr, val, 0, size)
                For i As integer = 0 To valn - 1
                    dspv = dspv & val(i).ToString()
                    dspv = dspv & " "

                    ln = (i + 1) And &HF
                    If ln = 0 Then
                        dspv = dspv & vbCrLf
                    End if
                Next

        End Select

        ' PadRight(10) pads the format name, so "U2" gains eight spaces and "value :" lines up for
        ' every format.
        rtn = "    " & vstr.PadRight(10) & "value : "
        Call OutLog(rtn)
        Call OutLog(dspv)
        Call OutLog("")
    End Sub

    ''' <summary>
    ''' Sends each line to formMain.fm.OutLog with a trailing line feed, rather than to DshLog.log.
    ''' </summary>
    Private Shared Sub OutLog(ByVal str As String)
        Call formMain.fm.OutLog(str & vbLf)
    End Sub

End Class
