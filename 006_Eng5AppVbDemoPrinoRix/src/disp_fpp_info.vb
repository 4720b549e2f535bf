''' <summary>
''' Writes an FPP_INFO record to the main form's log as indented text: the identity fields and the
''' state come first, then each ccode, then that ccode's parameter list. Every raw value is turned
''' into text by class_dsh_lib.ptr_to_string_by_format, using the format code and size stored next
''' to it.
''' </summary>
Friend Class disp_fpp_info

    Private Shared Sub OutLog(str As String)
        ' Unlike the other display classes here, output goes to the main form's log rather than
        ' DshLog, with a line feed Chr(10) appended to each line.
        formMain.fm.OutLog(str & Chr(10))
    End Sub

    ''' <summary>表示 class_FPP - FPP_info() </summary>
    ''' <remarks></remarks>
    Shared Sub disp_class_FPP(info As CYVADOR.TFPP_INFO)

        OutLog("----- Class class_FPP - FPP_info() -----")
        OutLog("    id         = " & info.fppid)
        OutLog("    mdln       = " & info.mdln)
        OutLog("    softrev    = " & info.softrev)
        OutLog("    state      = " & info.state.ToString())
        OutLog("    ccode_count= " & info.ccode_count.ToString())

        ' A ccode_count of zero skips both loops. For each ccode, its parameters use their own
        ' para_fmt and para_size, not the ccode's format.
        For a = 0 To info.ccode_count - 1
            OutLog("     " & a.ToString() & ". ccode  = " & class_dsh_lib.ptr_to_string_by_format(info.ccode_list(a).ccode, info.ccode_list(a).ccode_fmt, info.ccode_list(a).ccode_size))
            OutLog("      para_count = " & info.ccode_list(a).para_count.ToString())
            For b = 0 To info.ccode_list(a).para_count - 1
                OutLog("        " & b.ToString() & ". para = " & class_dsh_lib.ptr_to_string_by_format(info.ccode_list(a).para_list(b).para, info.ccode_list(a).para_list(b).para_fmt, info.ccode_list(a).para_list(b).para_size))
            Next
        Next
        OutLog("")
    End Sub

End Class
