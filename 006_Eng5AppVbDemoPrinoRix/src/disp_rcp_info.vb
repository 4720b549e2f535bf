''' <summary>
''' Logs recipe records and S15 reply data through DshLog. The S15F4, F6, F8, F10 and F14 displays
''' each print a header line and any extra fields, then call disp_S15_RSP_COMMON, which prints the
''' shared ack code and error list and writes the closing blank line. disp_attr_list prints a
''' counted attribute list with deeper indentation. Raw values are formatted by
''' class_dsh_lib.ptr_to_string_by_format.
''' </summary>
Friend Class disp_rcp_info

    Private Shared Sub OutLog(str As String)
        ' Appends a line feed Chr(10) to every line before it goes to DshLog.
        DshLog.log(str & Chr(10))
    End Sub

    ''' <summary>表示 class_recipe - recipe_info() </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TRCP_INFO(info As CYVADOR.TRCP_INFO)

        OutLog("----- Class TRCP_INFO - recipe_info() -----")
        OutLog("    id        = " & info.rcpid)
        OutLog("    name      = " & info.name)
        OutLog("    rcpbody   = " & info.rcpbody)
        OutLog("    state     = " & info.state.ToString)
        OutLog("    attr_count= " & info.para_count.ToString())
        ' Attributes are walked up to para_count. Each value is formatted with that attribute's
        ' own format and asize.
        For a = 0 To info.para_count - 1
            OutLog("     " & a.ToString() & ". attr name  = " & info.attr_list(a).attrid)
            Dim fstr As String = class_dsh_lib.ptr_to_string_by_format(info.attr_list(a).attrdata, info.attr_list(a).format, info.attr_list(a).asize)
            OutLog("        attr value = " & fstr)
        Next
        OutLog("")
    End Sub

    ''' <summary>表示 TRCP_ACT_INFO Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TRCP_ACT_INFO(info As CYVADOR.TRCP_ACT_INFO)
        ' Prints the spec and command fields, under the same header text that
        ' disp_TRCP_RENAME_INFO uses.
        OutLog("----- Class TRCP_INFOnameAction -----")
        OutLog("    id        = " & info.rmnsspec)
        OutLog("    cmd       = " & info.rmnscmd.ToString)
        OutLog("")
    End Sub

    ''' <summary>表示 TRCP_RENAME_INFO Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TRCP_RENAME_INFO(info As CYVADOR.TRCP_RENAME_INFO)
        ' Shows the current spec followed by the new name.
        OutLog("----- Class TRCP_INFOnameAction -----")
        OutLog("    id        = " & info.rmnsspec)
        OutLog("    new id    = " & info.rmnewns)
        OutLog("")
    End Sub

    ''' <summary>表示 TRCP_S15F4_INFO Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TRCP_S15F4_INFO(info As CYVADOR.TRCP_ERR_INFO)
        OutLog("----- S15F4  -----")
        ' The F4, F6 and F14 displays pass their TRCP_ERR_INFO on unchanged. Only the header line
        ' differs between them.
        disp_S15_RSP_COMMON(info)
    End Sub

    ''' <summary>表示 TRCP_S15F6_INFO Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TRCP_S15F6_INFO(info As CYVADOR.TRCP_ERR_INFO)
        OutLog("----- S15F6  -----")
        disp_S15_RSP_COMMON(info)
    End Sub

    ''' <summary>表示 TRCP_S15F8_INFO Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TRCP_S15F8_INFO(info As CYVADOR.TRCP_S15F8_INFO)
        OutLog("----- TRCP_S15F8_INFO  -----")
        OutLog("    rmspace   = " & info.rmspace.ToString)
        ' F8 and F10 print their own fields first, then pass the nested rcp_rsp record on to the
        ' common error display.
        disp_S15_RSP_COMMON(info.rcp_rsp)
    End Sub

    ''' <summary>表示 TRCP_S15F10_INFO Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TRCP_S15F10_INFO(info As CYVADOR.TRCP_S15F10_INFO)
        OutLog("----- S15F10  -----")
        OutLog("    rcpstate  = " & info.rcpstat.ToString)
        OutLog("    rcpver    = " & info.rcpver)
        disp_S15_RSP_COMMON(info.rcp_rsp)
    End Sub

    ''' <summary>表示 TRCP_S15F14_INFO Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TRCP_S15F14_INFO(info As CYVADOR.TRCP_ERR_INFO)
        OutLog("----- S15F14  -----")
        disp_S15_RSP_COMMON(info)
    End Sub

    ''' <summary>
    ''' Prints rmack and the error list, and ends every S15 reply display with a blank line. The
    ''' reply headers above do not add their own.
    ''' </summary>
    Shared Sub disp_S15_RSP_COMMON(info As CYVADOR.TRCP_ERR_INFO)
        OutLog("    rmack     = " & info.rmack.ToString())
        OutLog("    err_count = " & info.err_count.ToString)
        Dim count As Integer = info.err_count
        ' A count of zero skips the loop, so only the rmack and err_count lines appear before the
        ' blank line.
        If count > 0 Then
            For a As Integer = 0 To count - 1
                OutLog("      " & a.ToString() & ". errcode = " & info.err_list(a).errcode.ToString)
                OutLog("         errtext = " & info.err_list(a).errtext)
            Next
        End If
        OutLog("")
    End Sub

    ''' <summary>表示 class_RCPRetrieve Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TRCP_RETRIEVE_INFO(info As CYVADOR.TRCP_RETRIEVE_INFO)

        ' Prints the recipe id and the numeric seccode.
        OutLog("----- class_RCPRetrieve Class Information -----")
        OutLog("    id      = " & info.rcpid)
        OutLog("    seccode = " & info.seccode.ToString)
        OutLog("")
    End Sub

    ''' <summary>表示 TRCP_S15F18_INFO Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TRCP_S15F18_INFO(ByRef info As CYVADOR.TRCP_S15F18_INFO)

    End Sub

    ''' <summary>
    ''' Takes the count separately from the array and trusts it as the loop bound. Entries past
    ''' count are never read.
    ''' </summary>
    Shared Sub disp_attr_list(count As Integer, list() As CYVADOR.TOBJ_PARA)

        OutLog("        attr count = " & count.ToString())
        ' With a count of zero only the count line is printed, and the method returns before
        ' touching list.
        If count = 0 Then
            Return
        End If

        For a As Integer = 0 To count - 1
            OutLog("          " & a.ToString() & ". attr name  = " & list(a).name)
            Dim fstr As String = class_dsh_lib.ptr_to_string_by_format(list(a).val_data.value, list(a).val_data.format, list(a).val_data.size)
            OutLog("             attr value = " & fstr)
        Next
    End Sub

End Class
