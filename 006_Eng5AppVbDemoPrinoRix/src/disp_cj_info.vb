' Logs control job information and its parts. disp_class_CJ prints the job's header fields, then
' walks its attribute list. Keyed by attr_index, it hands each attribute to the matching helper
' for process job states, text lists, material output states and specs, pause events or control
' specs. Further routines print an S14 error reply, a control job command and a command error
' reply. All output goes line by line to DshLog through OutLog, and indentation marks nesting.
Imports CyvaDor5
Imports Eng5AppVbDemo

Class disp_cj_info

    Private shared sub OutLog(ByVal str As String)
        Call DshLog.log(str & vbLf)
    End sub

    Public Shared Sub disp_class_CJ(info as CYVADOR.TCJ_INFO)

        Call OutLog("----- class_CJ - Control Job Class Information")
        Call OutLog("    objspec    = " & info.objspec)
        Call OutLog("    objtype    = " & info.objtype)
        Call OutLog("    objid      = " & info.cjid)
        Call OutLog("    state      = " & info.state.ToString)
        Call OutLog("    attr_count = " & info.attr_count.ToString)
        Dim i As Integer

        for i=0 to info.attr_count - 1
            ' Each attribute line also shows attr_index as x=, the value the Select switches on.
            ' An index with no case prints only this line.
            Call OutLog("      " & i.ToString & ". attrid  = " & info.attr_list(i).attrid & " x=" & info.attr_list(i).attr_index.ToString)
            Select case info.attr_list(i).attr_index
            Case CYVADOR.TCJ_INFO_DEFINE.IX_CJID
                Call OutLog("         cjid    = " & info.attr_list(i).cjid)
            Case CYVADOR.TCJ_INFO_DEFINE.IX_CAR_IN_SPEC_LIST
                Call disp_TOBJ_TEXT_INFO(info.attr_list(i).car_input_spec_list)
            Case CYVADOR.TCJ_INFO_DEFINE.IX_CURR_PRJOB_LIST
                Call disp_TOBJ_TEXT_INFO(info.attr_list(i).curr_prjob_list)
            Case CYVADOR.TCJ_INFO_DEFINE.IX_DC_PLAN
                Call OutLog("         plan    = " & info.attr_list(i).data_collect_plan)

            Case CYVADOR.TCJ_INFO_DEFINE.IX_MTRL_OUT_STATE_LIST
                ' The count is read from the list and passed separately, so the helper loops over
                ' that many entries of mtr_list.
                Call disp_TMTRL_OUT_STAT(info.attr_list(i).mtrl_out_state_list.count, info.attr_list(i).mtrl_out_state_list.mtr_list)

            Case CYVADOR.TCJ_INFO_DEFINE.IX_MTRL_OUT_SPEC_LIST
                Call disp_TMTRL_OUT_SPEC(info.attr_list(i).mtrl_out_spec_list.count, info.attr_list(i).mtrl_out_spec_list.mtrs_list)

            Case CYVADOR.TCJ_INFO_DEFINE.IX_PAUSE_EVENTS
                Call disp_TPAUSE_EVENT(info.attr_list(i).pause_event_list)

            Case CYVADOR.TCJ_INFO_DEFINE.IX_CTRL_SPEC_LIST
                ' The whole list object is passed along with its count, and the helper reads
                ' entries from its cslist array.
                Call disp_DshProcControlSpec(info.attr_list(i).ctrl_spec_list.count, info.attr_list(i).ctrl_spec_list)

            Case CYVADOR.TCJ_INFO_DEFINE.IX_PRCS_ORDER_MGMT
                Call OutLog("         order mgmt   = " & info.attr_list(i).processing_order_mgmt.ToString)

            Case CYVADOR.TCJ_INFO_DEFINE.IX_PRJOB_STATE
                Call disp_TPRJ_STATE_LIST(info.attr_list(i).prj_state_list)

            Case CYVADOR.TCJ_INFO_DEFINE.IX_START_METHOD
                ' start_method 0 prints False and any other value prints True.
                If info.attr_list(i).start_method = 0 then
                    Call OutLog("         start method = False")
                Else
                    Call OutLog("         start method = True")
                End if
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Prints each process job's id and state. A count of 0 prints only the count line.
    ''' </summary>
    Public shared sub disp_TPRJ_STATE_LIST(info as CYVADOR.TPRJ_STATE_LIST)
        Call OutLog("         count   = " & info.count.ToString)
        if info.count > 0 Then
            Dim i As Integer
            for i=0 to info.count - 1
                Call OutLog("           " & i.ToString & ". prjid = " & info.prj_state_list(i).prjid)
                Call OutLog("              state  = " & info.prj_state_list(i).state.ToString)
            Next
        End if
    End sub

    ''' <summary>
    ''' Prints text_count strings from text_list, numbered from 0.
    ''' </summary>
    Public Shared sub disp_TOBJ_TEXT_INFO(info as CYVADOR.TOBJ_TEXT_INFO)
        Call OutLog("         count   = " & info.text_count.ToString)
        if info.text_count > 0 Then
            Dim i As Integer
            for i=0 to info.text_count - 1
                Call OutLog("           " & i.ToString & ". " & info.text_list(i))
            Next
        End if
    End sub

    ''' <summary>
    ''' Each output state lists its own slot ids. A state with slot_count 2 prints two indented slot
    ''' lines under its carrier id.
    ''' </summary>
    Public shared sub disp_TMTRL_OUT_STAT(count as integer, list() as CYVADOR.TMTRL_OUT_STAT)
        Call OutLog("         count   = " & count.ToString)
        Dim i As integer
        Dim j As integer
        for i=0 to count - 1
            Call OutLog("           " & i.ToString & ". status    = " & list(i).mtrl_status.ToString)
            Call OutLog("              carid     = " & list(i).carid)
            Call OutLog("              slotcount = " & list(i).slot_count.ToString)
            for j=0 to list(i).slot_count - 1
                Call OutLog("                " & j.ToString & ". " & list(i).slotid_list(j).ToString)
            Next
        Next
    End sub

    ''' <summary>
    ''' Prints each spec's source carrier and slots, then its destination carrier and slots. The two
    ''' slot lists have separate counts and can differ in length.
    ''' </summary>
    Public shared sub disp_TMTRL_OUT_SPEC(count as integer, list() as CYVADOR.TMTRL_OUT_SPEC)
        Call OutLog("         count   = " & count.ToString)
        Dim i As integer
        Dim j As integer
        for i=0 to count - 1
            Call OutLog("           " & i.ToString & ".")
            Call OutLog("              src carid = " & list(i).src_carid)
            Call OutLog("              slotcount = " & list(i).src_slot_count.ToString)
            for j=0 to list(i).src_slot_count - 1
                Call OutLog("                " & j.ToString & ". " & list(i).src_slotid_list(j).ToString)
            Next

            Call OutLog("              dst carid = " & list(i).dst_carid)
            Call OutLog("              slotcount = " & list(i).dst_slot_count.ToString)

            for j=0 to list(i).dst_slot_count - 1
                Call OutLog("                " & j.ToString & ". " & list(i).dst_slotid_list(j).ToString)
            Next
        Next
    End sub

    Public shared sub disp_TPAUSE_EVENT(info as CYVADOR.TPAUSE_EVENT)
        Call OutLog("         count   = " & info.ce_count.ToString)
        if info.ce_count > 0 Then
            Dim i As Integer
            for i=0 to info.ce_count - 1
                Dim ei As Integer
                Dim ce_info as New CYVADOR.TCE_INFO
                ' Each event id is looked up to get its name, and only a SUCCESS result prints a
                ' line. A failed lookup leaves a gap in the numbering, for example entries 0 and 2
                ' with no 1.
                ei = CYVADOR.EngAPI.M_CE.get(info.ceid_list(i), ce_info)
                if ei = CYVADOR.DSHEI.SUCCESS Then
                    Call OutLog("           " & i.ToString & ". " & info.ceid_list(i).ToString & "  " & ce_info.name)
                End if
                ' Disposed whether or not the lookup succeeded.
                ce_info.Dispose()
            Next
        End if
    End sub

    ''' <summary>
    ''' count comes from the caller, and list.cslist must hold at least that many entries. Each
    ''' entry prints its control rules, then its output rules, and each rule's value is converted
    ''' from a pointer by its fmt.
    ''' </summary>
    Public shared sub disp_DshProcControlSpec(count as integer, list as CYVADOR.TCTRL_SPEC_LIST)
        Call OutLog("         count   = " & count.ToString)
        if count > 0 Then
            dim i as integer
            dim n as integer
            for i=0 to count - 1
                Call OutLog("           " & i.ToString & ". prjid =  " & list.cslist(i).prjid)
                Dim ci as Integer
                Dim v   as String

                n = list.cslist(i).ctrl_rule_count
                Call OutLog("             control rule count = " & n.ToString)
                ci = 0
                do While ci < n
                    Dim ctrl_rule as CYVADOR.TCTRL_RULE
                    ctrl_rule = list.cslist(i).ctrl_rule_list(ci)
                    Call OutLog("              " & ci.ToString & ". name  = " & ctrl_rule.name)
                    ' The pointer is converted with its format only; no size argument is passed.
                    v = class_dsh_lib.ptr_to_string_by_format(ctrl_rule.value, ctrl_rule.fmt)
                    Call OutLog("                 value = " & v)
                    ci = ci + 1
                loop

                n = list.cslist(i).out_rule_count
                Call OutLog("             output rule count  = " & n.ToString)
                ci = 0
                Do While ci < n
                    Dim sp_rule as CYVADOR.TOUT_RULE
                    sp_rule = list.cslist(i).out_rule_list(ci)
                    Call OutLog("              " & ci.ToString & ". material status = " & sp_rule.status.ToString)
                    v = class_dsh_lib.ptr_to_string_by_format(sp_rule.value, sp_rule.fmt)
                    Call OutLog("                 value = " & v)
                    ci = ci + 1
                Loop
            Next
        End if
    End sub

    Public shared sub disp_TOBJ_S14_ERR_INFO(func as Integer, byref info as CYVADOR.TOBJ_S14_ERR_INFO)
        ' func names the message in the header, so 2 gives S14F2.
        Call OutLog("----- Class TOBJ_S14_ERR_INFO - S14F" & func.ToString & " -----")
        Call OutLog("    objack    = " & info.objack.ToString)
        Call OutLog("    err_count = " & info.err_list.err_count.ToString)

        dim n as integer
        n = info.err_list.err_count
        if n > 0 Then
            dim i as integer
            for i=0 to n-1
                Call OutLog("      " & i.ToString & ". errcode = " & info.err_list.err_list(i).errcode.ToString)
                Call OutLog("         errtext = " & info.err_list.err_list(i).errtext)
            Next
        End if
        Call OutLog("")
    End sub

    Public Shared Sub disp_TCJ_CMD_INFO(byref info as CYVADOR.TCJ_CMD_INFO)
        Call OutLog("----- Class TCJ_CMD_INFO - S16F27 Information")
        Call OutLog("    cjid    = " & info.ctljobid)
        Call OutLog("    cmd     = " & info.cmd.ToString)
        ' cp_info is optional. Without it, only the job id and the command are printed.
        if info.cp_info Is Nothing = False Then
            Call OutLog("    cpname = " & info.cp_info.cpname)
            dim v as String
            v = class_dsh_lib.ptr_to_string_by_format(info.cp_info.cpval, info.cp_info.cpval_fmt)
            Call OutLog("    cpval  = " & v)
        End if
    End Sub

    Public Shared Sub disp_TCJ_CMD_ERR_INFO(byref info as CYVADOR.TCJ_CMD_ERR_INFO)
        Call OutLog("----- Class TCJ_CMD_ERR_INFO ------")
        ' Any acka other than FALSE_VAL is shown as true.
        if info.acka = CYVADOR.DSHTF.FALSE_VAL then
            Call OutLog("    acka      = false")
        else
            Call OutLog("    acka      = true")
        End if

        ' The error code and text appear only when acka is false and rsp_info is present. A true
        ' acka prints OK.
        if info.acka = CYVADOR.DSHTF.FALSE_VAL then
            if info.rsp_info Is Nothing = false then
                Call OutLog("    errcode = " & info.rsp_info.errcode.ToString)
                Call OutLog("    errtext = " & info.rsp_info.errtext)
            Else
                Call OutLog("   no erro code, text")
            End if
        Else
            Call OutLog("    OK")
        End if
        Call OutLog("")
    End Sub
End Class
