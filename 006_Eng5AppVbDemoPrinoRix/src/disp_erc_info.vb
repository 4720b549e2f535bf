' Logs a remote command: its object spec, its command name and each parameter. Each parameter's
' value is printed according to its link_case. Case 0 prints one value, and CASE_2 prints one
' numbered line per linked item. Both go through disp_TDATA_ITEM.
Imports CyvaDor5
Imports Eng5AppVbDemo

Class disp_erc_info
    Private Shared Sub OutLog(ByVal str As String)
        Call DshLog.log(str & vbLf)
    End Sub

    Public Shared sub disp_TERCMD_INFO(info As CYVADOR.TERCMD_INFO)
        Call OutLog("----- TERCMD_INFO Class Information -----")
        Call OutLog("    objspec    = " & info.objspec)
        Call OutLog("    command    = " & info.rcmd)
        Call OutLog("    para count = " & info.count.ToString)

        Dim i As integer
        for i=0 to info.count - 1
            Dim pi As Integer
            Dim obj_para As CYVADOR.TOBJ_PARA

            obj_para = info.list(i)
            Call OutLog("      " & i.ToString & ". cpname = " & info.list(i).name)
            Dim di As CYVADOR.TDATA_ITEM
            di = obj_para.val_data
            ' CASE_3 prints only its header, and a link_case that matches no case prints nothing
            ' beyond the parameter name.
            Select Case di.link_case
            Case 0 ' .cpval is stored directly.
                Call OutLog("   ----- " & i.ToString & " CASE_1 -----")
                Call disp_TDATA_ITEM(i, "        ", di.format, di.size, di.value)
            Case CYVADOR.DshProcessDataLinkCase.CASE_2
                Call OutLog("   ----- " & i.ToString & " CASE_2 -----")
                for pi = 0 To di.link_size - 1
                    Call disp_TDATA_ITEM(pi, "        ", di.link_list(pi).format, di.link_list(pi).size, di.link_list(pi).value)
                Next
            Case CYVADOR.DshProcessDataLinkCase.CASE_3
                Call OutLog("   ----- " & i.ToString & " CASE_3 -----")
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Converts the pointer to text using format and size, then prints it after the given indent
    ''' and index.
    ''' </summary>
    Public Shared sub disp_TDATA_ITEM(x as integer, space as string, format as integer, size as integer, val as IntPtr)
        Dim val_str AS String
        val_str = class_dsh_lib.ptr_to_string_by_format(val, format, size)
        Call OutLog(space & x.ToString & ". " & val_str)
    End sub

End Class
