' Logs collection event reports and the variables inside them. disp_TCE_CONTENT prints an event's
' id and name and, unless the main form's display mode is 0, each report with its variables.
' disp_TRP_CONTENT prints a single report the same way. Both pass each variable to
' disp_TV_CONTENT, which recurses through list-format values and indents deeper items further.
' Names come from TCE_INFO, TRP_INFO and TV_INFO objects built from the ids and disposed after
' use.
Imports CyvaDor5
Imports Eng5AppVbDemo

Class disp_ce_info

    Private shared sub OutLog(ByVal str As String)
        Call DshLog.log(str & vbLf)
    End sub


    Public Shared Sub disp_TCE_CONTENT(info as CYVADOR.TCE_CONTENT)
        Call OutLog("----- TCE_CONTENT Class Information-----")
        ' Built from the ceid only to fetch its name. It is disposed on the early-return path and
        ' at the end.
        Dim ce_info as New CYVADOR.TCE_INFO(info.ceid)
        Call OutLog("  ceid      = " & info.ceid.ToString & "  " & ce_info.name)

        ' Display mode 0 limits the output to the ceid line.
        if formMain.fm.get_s6f11_disp_mode = 0 Then
            ce_info.Dispose()
            return
        End If

        Dim i As Integer
        Dim vi As Integer
        Dim rp_count as Integer
        Dim v_count as Integer

        rp_count = info.rp_count
        Call OutLog("  rp count  = " & rp_count.ToString)
        If rp_count > 0 Then
            for i=0 to rp_count - 1
                ' Each report gets its own name lookup, disposed before the next iteration.
                Dim rp_info As New CYVADOR.TRP_INFO(info.rp_list(i).rpid)
                Call OutLog("  " & i.ToString & ". " & info.rp_list(i).rpid.ToString & "  " & rp_info.name)
                v_count = info.rp_list(i).v_count
                Call OutLog("    v count = " & v_count.ToString)
                If v_count > 0 Then
                    For vi = 0 To v_count - 1
                        Dim v_content As CYVADOR.TV_CONTENT
                        v_content = info.rp_list(i).v_list(vi)
                        Call disp_TV_CONTENT(v_content, vi, 0)
                    Next
                End If

                rp_info.Dispose()
            Next
        End if

        ce_info.Dispose()
    End Sub

    Public Shared Sub disp_TRP_CONTENT(info as CYVADOR.TRP_CONTENT)
        Call OutLog("----- TRP_CONTENT Class Information-----")
        Dim rp_info As New CYVADOR.TRP_INFO(info.rpid)
        Call OutLog("    rpid      = " & info.rpid.ToString & "  " & rp_info.name)
        Dim v_count As integer = info.v_count
        Call OutLog("    v count   = " & v_count.ToString)
        If v_count > 0 Then
            Dim vi As Integer
            For vi = 0 To v_count - 1
                Dim v_content As CYVADOR.TV_CONTENT
                v_content = info.v_list(vi)
                Call disp_TV_CONTENT(v_content, vi, 0)
            Next
        End If
        rp_info.Dispose()
    End Sub


    Public Shared Sub disp_TV_CONTENT(info as CYVADOR.TV_CONTENT, i as integer, lvl as integer)
        Dim v_info As New CYVADOR.TV_INFO(info.vid)
        Dim space AS String
        space = ""
        dim j as integer
        ' Each level adds four spaces, so lvl 2 puts eight spaces ahead of the usual indent.
        for j=0 to lvl - 1
            space = "    " & space
        Next

        Call OutLog(space & "    " & i.ToString & ". vid =" & info.vid.ToString & "  " & v_info.name)
        Call OutLog(space & "       format = " & info.format.ToString)
        Call OutLog(space & "       size   = " & info.size.ToString)
        Dim vi As Integer
        Dim vc as Integer
        ' A list item has no value of its own. Its count children are shown from link_list one
        ' level deeper, each numbered from 0.
        If info.format = CYVADOR.HSMS.ICODE_L Then
            vc = info.count
            For vi = 0 To vc - 1
                Call disp_TV_CONTENT(info.link_list(vi), vi, lvl + 1)
            Next
        Else
            Dim v_val AS String
            ' Any other format is turned into text from the raw pointer, using format and size.
            v_val = class_dsh_lib.ptr_to_string_by_format(info.value, info.format, info.size)
            Call OutLog(space & "       v value= " & v_val)
        End If

        v_info.Dispose()
    End Sub

End Class
