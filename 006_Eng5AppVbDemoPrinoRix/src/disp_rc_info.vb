''' <summary>
''' Logs a remote command and its error reply through DshLog. The command display prints each
''' parameter's name and value. A value of list format is shown as its item count, followed by one
''' line for each element.
''' </summary>
Friend Class disp_rc_info

    Private Shared Sub OutLog(str As String)
        DshLog.log(str & Chr(10))
    End Sub

    ''' <summary>表示 TRCMD_INFO Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TRCMD_INFO(info As CYVADOR.TRCMD_INFO)

        OutLog("----- TRCMD_INFO Class Information -----")
        OutLog("    rcmd       = " & info.cmd)
        OutLog("    para count = " & info.count.ToString())
        ''----- list
        Dim fstr As String = ""
        ' The list is walked up to info.count, and each entry prints a name line and then a value
        ' line.
        For b = 0 To info.count - 1
            OutLog("      " & b.ToString() & ". cp name = " & info.list(b).name)
            ' For an HSMS.ICODE_L value the element count link_count is printed in place of the
            ' value. Any other format is formatted from its raw pointer.
            If info.list(b).val_data.format = HSMS.ICODE_L Then
                fstr = info.list(b).val_data.link_count.ToString()
            Else
                fstr = class_dsh_lib.ptr_to_string_by_format(info.list(b).val_data.value, info.list(b).val_data.format, info.list(b).val_data.size)
            End If
            OutLog("         cp val  = " & fstr)

            If info.list(b).val_data.format = HSMS.ICODE_L Then
                ''----- list element
                For e = 0 To info.list(b).val_data.link_size - 1
                    fstr = class_dsh_lib.ptr_to_string_by_format(info.list(b).val_data.link_list(e).value, info.list(b).val_data.link_list(e).format, info.list(b).val_data.link_list(e).size)
                    OutLog("        " & e.ToString & ". value = " & fstr)
                Next
            End If

        Next

        OutLog("")
    End Sub

    ''' <summary>表示 TRCMD_ERR_INFO Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TRCMD_ERR_INFO(info As CYVADOR.TRCMD_ERR_INFO)

        ' Prints the hc_ack code, then each rejected parameter's name with its cp_ack code.
        OutLog("----- TRCMD_ERR_INFO Class Information -----")
        OutLog("    hcack  = " & info.hc_ack.ToString())
        OutLog("    count  = " & info.err_count.ToString())
        For i As Integer = 0 To info.err_count - 1
            OutLog("      " & i.ToString & ". cp_name = " & info.err_list(i).cp_name)
            OutLog("         cp_ack   = " & info.err_list(i).cp_ack.ToString)
        Next
        OutLog("")
    End Sub
End Class
