''' <summary>
''' Logs limit-monitoring records as indented text through DshLog. disp_TLIMIT_LIST walks vid_count
''' entries and hands each one to disp_TLIMIT_INFO, so a list prints as one summary header followed
''' by one block per VID. The error and response variants each print their own nested lists. Raw
''' limit values are formatted by class_dsh_lib.ptr_to_string_by_format using the record's format
''' code. The error display also looks up each VID's name through a TV_INFO it creates and disposes
''' per entry.
''' </summary>
Friend Class disp_limit_info

    Private Shared Sub OutLog(str As String)
        ' Each line handed in gets a line feed Chr(10) appended before it goes to DshLog.
        DshLog.log(str & Chr(10))
    End Sub

    ''' <summary>表示 TLIMIT_LIST Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TLIMIT_LIST(info As CYVADOR.TLIMIT_LIST)

        OutLog("===== TLIMIT_LIST Information =====")
        OutLog("    vid count  = " & info.vid_count.ToString())

        ' A vid_count of zero logs only the header, the count and a blank line. Each entry gets
        ' its own header from disp_TLIMIT_INFO.
        For a = 0 To info.vid_count - 1
            disp_TLIMIT_INFO(info.limit_list(a))
        Next
        OutLog("")
    End Sub
    ''' <summary>
    ''' Prints one VID and its limit IDs. The VID has a single format code, shared by every upper
    ''' and lower deadband value.
    ''' </summary>
    Shared Sub disp_TLIMIT_INFO(info As CYVADOR.TLIMIT_INFO)

        OutLog("----- TLIMIT_INFO Class Information -----")
        OutLog("    vid            = " & info.vid.ToString())
        OutLog("    limitid count  = " & info.limitid_count.ToString())
        ''----- limitid_list
        If info.limitid_count > 0 Then
            Dim fstr As String

            ' Walks limitid_list by index up to limitid_count. With limitid_count 2, indices 0 and
            ' 1 each print a limit id followed by its upperdb and lowerdb lines.
            Dim b As Integer = 0
            While b < info.limitid_count
                OutLog("      " & b.ToString() & ". limit id = " & info.limitid_list(b).limit_id.ToString())
                ''----- upper
                fstr = class_dsh_lib.ptr_to_string_by_format(info.limitid_list(b).upperdb, info.format, 1)
                ' The upper and lower values are formatted with the VID-wide info.format and a
                ' fixed size of 1, so each is read as a single item.
                OutLog("         upperdb  = " & fstr)

                ''----- lower
                fstr = class_dsh_lib.ptr_to_string_by_format(info.limitid_list(b).lowerdb, info.format, 1)
                OutLog("         lowerdb  = " & fstr)

                b = b + 1
            End While
        End If
        OutLog("")
    End Sub

    ''' <summary>表示 TLIMIT_ERR_LIST Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TLIMIT_ERR_LIST(info As CYVADOR.TLIMIT_ERR_LIST)

        Dim b As Integer

        OutLog("----- TLIMIT_ERR_LIST Class Information -----")
        OutLog("    vlaack   = " & info.vlaack.ToString())
        OutLog("    count    = " & info.err_count.ToString())

        ' For every error entry, a TV_INFO is built from its vid to get a display name printed
        ' beside the number. It is disposed at the end of the same iteration.
        For a = 0 To info.err_count - 1
            Dim vinfo As New CYVADOR.TV_INFO(info.limit_list(a).vid)
            OutLog("    " & a.ToString() & ". vid    = " & info.limit_list(a).vid.ToString() & "  " & vinfo.name)
            OutLog("       lvack  = " & info.limit_list(a).lvack.ToString())
            OutLog("       idcount= " & info.limit_list(a).lmt_count.ToString())

            ' limit_id(b) and limitack(b) are read at the same index, so both arrays are walked in
            ' step up to lmt_count.
            For b = 0 To info.limit_list(a).lmt_count - 1
                OutLog("         " & b.ToString() & ". limitid = " & info.limit_list(a).limit_id(b).ToString())
                OutLog("            limitack= " & info.limit_list(a).limitack(b).ToString())
            Next
            vinfo.Dispose()
        Next

    End Sub

    ''' <summary>表示 TLIMIT_RSP_LIST Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TLIMIT_RSP_LIST(info As CYVADOR.TLIMIT_RSP_LIST)

        ' Each VID prints its units and overall limit_max and limit_min, then every limit id with
        ' its deadbands.
        OutLog("----- TLIMIT_RSP_LIST Class Information -----")
        OutLog("    count    = " & info.vid_count.ToString())

        For index = 0 To info.vid_count - 1
            OutLog("        " & index.ToString() & ". vid   = " & info.limit_list(index).vid.ToString())
            OutLog("           units = " & info.limit_list(index).units)
            OutLog("           limitid count  = " & info.limit_list(index).limitid_count.ToString())
            ' Both the overall limits and the per-limit deadbands use the VID's format with size
            ' 1, just as in disp_TLIMIT_INFO.
            Dim fstr As String = class_dsh_lib.ptr_to_string_by_format(info.limit_list(index).limit_max, info.limit_list(index).format, 1)
            OutLog("           limit_max      = " & fstr)
            fstr = class_dsh_lib.ptr_to_string_by_format(info.limit_list(index).limit_min, info.limit_list(index).format, 1)
            OutLog("           limit_min      = " & fstr)

            ''-- limitid_list
            For c = 0 To info.limit_list(index).limitid_count - 1
                OutLog("           " & c.ToString() & ". limit id = " & info.limit_list(index).limitid_list(c).limit_id.ToString())
                ''----- upperdb
                fstr = class_dsh_lib.ptr_to_string_by_format(info.limit_list(index).limitid_list(c).upperdb, info.limit_list(index).format, 1)
                OutLog("              upperdb  = " & fstr)
                ''----- lowerdb
                fstr = class_dsh_lib.ptr_to_string_by_format(info.limit_list(index).limitid_list(c).lowerdb, info.limit_list(index).format, 1)
                OutLog("              lowerdb  = " & fstr)
            Next
        Next
    End Sub

End Class
