''' <summary>
''' Logs process-job records through DshLog: a full job description, a dequeue id list, single- and
''' multi-job error responses labelled by their S16 function number, a state list, and a job command
''' with its parameters. Each method prints a header, walks its counted lists by index and closes
''' with a blank line. Command parameter values are raw data formatted by
''' class_dsh_lib.ptr_to_string_by_format using each value's format and size.
''' </summary>
Friend Class disp_prj_info

    Private Shared Sub OutLog(str As String)
        ' Appends a line feed Chr(10) to every line and sends it to DshLog.
        DshLog.log(str & Chr(10))
    End Sub
#Region "process job Class"
    ''' <summary>表示 class_PRJ Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_class_PRJ(info As CYVADOR.TPRJ_INFO)

        OutLog("----- class_PRJ Class Information -----")
        OutLog("    prjid          = " & info.prjid)
        OutLog("    state          = " & info.state.ToString)
        OutLog("    mf             = " & info.mf.ToString())
        OutLog("    carid_count    = " & info.car_count.ToString())
        ' One counter i is reset to 0 before each of the three While loops: carriers, material ids
        ' and pause CEIDs. Each loop prints entries 0 to its count minus one.
        Dim i As Integer = 0
        While i < info.car_count
            OutLog("       " & i.ToString & ". " & info.car_list(i).carid)
            i = i + 1
        End While

        OutLog("    mid_count      = " & info.mid_count.ToString())
        i = 0
        While i < info.mid_count
            OutLog("       " & i.ToString & ". " & info.mid_list(i))
            i = i + 1
        End While

        OutLog("    prrecipemethod = " & info.prrecipemethod.ToString)
        ' The recipe id is read from the nested rcp_info record, not from a field of the job
        ' itself.
        OutLog("    rcpid          = " & info.rcp_info.rcpid)
        OutLog("    prprocessstart = " & info.prprocessstart.ToString)
        OutLog("    ceid_count     = " & info.ceid_count.ToString())
        i = 0
        While i < info.ceid_count
            OutLog("       " & i.ToString & ". " & info.pause_ceid_list(i).ToString())
            i = i + 1
        End While
        OutLog("")
    End Sub

    ''' <summary>表示 TPRJ_DEQ_INFO Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TPRJ_DEQ_INFO(info As CYVADOR.TPRJ_DEQ_INFO)
        OutLog("----- TPRJ_DEQ_INFO Class Information -----")
        OutLog("    id count = " & info.prj_count.ToString())

        For i As Integer = 0 To info.prj_count - 1
            OutLog("      " & i.ToString & ". " & info.prj_list(i))
        Next

        OutLog("")
    End Sub

    ''' <summary>表示 TPRJ_ERR_INFO Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TPRJ_ERR_INFO(func As Integer, info As CYVADOR.TPRJ_ERR_INFO)
        ' func is only used to build the header label and choose fields. A func of 6 gives
        ' "S16F6".
        OutLog("----- TPRJ_ERR_INFO Class - S16F" & func.ToString & " -----")
        ' The job id is printed only when func is 6. Any other function number leaves it out.
        If func = 6 Then
            OutLog("    prjobid   = " & info.prjid)
        End If
        ' acka is written as lowercase true or false by the branch, not through Boolean.ToString.
        If info.acka = True Then
            OutLog("    acka      = true")
        Else
            OutLog("    acka      = false")
        End If
        Dim count As Integer = info.err_count
        OutLog("    err_count = " & count.ToString)
        If count > 0 Then
            For a As Integer = 0 To count - 1
                OutLog("      " & a.ToString & ". errcode = " & info.err_list(a).errcode.ToString)
                OutLog("         errtext = " & info.err_list(a).errtext)
            Next
        End If
        OutLog("")
    End Sub

    ''' <summary>表示 TMPRJ_ERR_INFO Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TMPRJ_ERR_INFO(func As Integer, info As CYVADOR.TMPRJ_ERR_INFO)
        OutLog("----- TMPRJ_ERR_INFO Class - S16F" & func.ToString & " -----")
        Dim count As Integer = info.prj_count
        OutLog("    prj_count = " & count.ToString)

        For a As Integer = 0 To count - 1
            OutLog("      " & a.ToString & ". prjid   = " & info.prj_list(a))
        Next

        If info.acka = True Then
            OutLog("    acka      = true")
        Else
            OutLog("    acka      = false")
        End If
        ' The count variable is reused for the error total. The errors sit one level deeper,
        ' inside info.err_list.err_list.
        count = info.err_count
        OutLog("    err_count = " & count.ToString())
        For a As Integer = 0 To count - 1
            OutLog("      " & a.ToString & ". errcode = " & info.err_list.err_list(a).errcode.ToString)
            OutLog("         errtext = " & info.err_list.err_list(a).errtext)
        Next

        OutLog("")
    End Sub

    ''' <summary>表示 TPRJ_STATE_LIST Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TPRJ_STATE_LIST(info As CYVADOR.TPRJ_STATE_LIST)
        ' Each job id is followed by its state on the next line.
        OutLog("----- TPRJ_STATE_LIST Class -----")
        Dim c As Integer = info.count
        OutLog("   count      = " & c.ToString())
        For i As Integer = 0 To c - 1
            OutLog("      " & i.ToString & ".prjid   = " & info.prj_state_list(i).prjid)
            OutLog("        state   = " & info.prj_state_list(i).state.ToString())
        Next

        OutLog("")
    End Sub

    ''' <summary>表示 TPRJ_CMD_INFO Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TPRJ_CMD_INFO(info As CYVADOR.TPRJ_CMD_INFO)
        OutLog("----- TPRJ_CMD_INFO Class -----")
        OutLog("    prjobid  = " & info.prjid)
        OutLog("    command  = " & info.cmd)
        OutLog("    cp count = " & info.count.ToString)
        ' Each command parameter prints its name, then its value, formatted with the parameter's
        ' own cpval_fmt and cpval_size.
        For i As Integer = 0 To info.count - 1
            OutLog("      " & i.ToString & ". cpname = " & info.list(i).cpname)
            Dim fstr As String = class_dsh_lib.ptr_to_string_by_format(info.list(i).cpval, info.list(i).cpval_fmt, info.list(i).cpval_size)
            OutLog("         cpval  = " & fstr)
        Next
        OutLog("")
    End Sub
#End Region
End Class
