''' <summary>
''' Logs process-program records through DshLog: a single program's id and body, an inquiry's id and
''' length, a list of program ids, and a verification result with per-item errors. Each method
''' prints a header line, its fields and any indexed list, then closes with a blank line. The
''' exception is disp_TPP_INFO, which prints no blank line.
''' </summary>
Friend Class disp_pp_info

    Private Shared Sub OutLog(str As String)
        ' Every line has a line feed Chr(10) appended before it goes to DshLog.
        DshLog.log(str & Chr(10))
    End Sub

#Region "process program Class"
    ''' <summary>表示 class_PP Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_class_PP(info As CYVADOR.TPP_INFO)
        ' ppbody is printed whole on one line, after ppid.
        OutLog("----- class_PP Class Infromation -----")
        OutLog("    ppid    = " & info.ppid)
        OutLog("    ppbody  = " & info.ppbody)
        OutLog("")
    End Sub

    ''' <summary>表示 TPPINQ_INFO Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TPPINQ_INFO(info As CYVADOR.TPPINQ_INFO)
        OutLog("----- TPPINQ_INFO Class Information -----")
        OutLog("    ppid   = " & info.ppid)
        OutLog("    length = " & info.length.ToString)
        OutLog("")
    End Sub

    ''' <summary>表示 DshStrList Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_DshStrList(info As CYVADOR.TPPID_LIST)
        OutLog("----- DshStrList Class Infromation -----")
        OutLog("    count   = " & info.count.ToString)

        ' The list is walked up to info.count, and each id is printed after its zero-based index.
        For a = 0 To info.count - 1
            OutLog("      " & a.ToString & ". " & info.ppid_list(a))
        Next
        OutLog("")
    End Sub

    ''' <summary>表示 TPP_PVS_LIST Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TPP_PVS_LIST(list As CYVADOR.TPP_PVS_LIST)
        ' For each error, the ackc7a code, the seqnum and the errw7 text are printed. An err_count
        ' of zero leaves only the ppid and count lines.
        OutLog("----- DshPSVList Class Infromation -----")
        OutLog("    ppid    = " & list.ppid)
        OutLog("    count   = " & list.err_count.ToString)

        For a = 0 To list.err_count - 1
            OutLog("      " & a.ToString & ". ackc7a = " & list.err_list(a).ackc7a.ToString())
            OutLog("         seqnum = " & list.err_list(a).seqnum.ToString)
            OutLog("         errw7  = " & list.err_list(a).errw7)
        Next
        OutLog("")
    End Sub

    ''' <summary>
    ''' Shows the same two fields as disp_class_PP under a different header, and without a trailing
    ''' blank line.
    ''' </summary>
    Shared Sub disp_TPP_INFO(info As CYVADOR.TPP_INFO)
        OutLog("----- PP Information -----")
        OutLog("   ppid   = " & info.ppid)
        OutLog("   ppbody = " & info.ppbody)
    End Sub
#End Region
End Class
