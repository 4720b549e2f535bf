''' <summary>
''' Logs trace definitions and trace sample data through DshLog. disp_TTRACE_INFO prints a trace's
''' settings and the name of every SVID, looked up through TV_INFO. disp_TTRACE_DATA first confirms
''' the trace id through EngAPI.M_TRACE.get, then prints each sample's SVID name and hands the
''' sample to disp_a_trace_data. That method prints scalar values and recurses into list values,
''' indenting one level deeper each time.
''' </summary>
Friend Class disp_trace_info

    Private Shared Sub OutLog(str As String)
        ' Appends a line feed Chr(10) to every line before it goes to DshLog.
        DshLog.log(str & Chr(10))
    End Sub
    ''' <summary>表示 TTRACE_INFO Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TTRACE_INFO(info As CYVADOR.TTRACE_INFO)

        OutLog("----- TTRACE_INFO Class Information -----")
        OutLog("    traceid      = " & info.trid)
        OutLog("    dsper        = " & info.dsper)
        OutLog("    total_sample = " & info.totsmp.ToString)
        OutLog("    group size   = " & info.repgsz.ToString)
        OutLog("    svid_count   = " & info.svid_count.ToString)

        If info.svid_count > 0 Then
            Dim vinfo As CYVADOR.TV_INFO

            For a = 0 To info.svid_count - 1
                ' A TV_INFO is built from every SVID to get its name, and disposed in the same
                ' iteration. The id is padded to five characters so the names line up.
                vinfo = New CYVADOR.TV_INFO(info.svid_list(a))
                OutLog("      " & a.ToString & ". " & vinfo.vid.ToString.PadRight(5) & "  " & vinfo.name)

                vinfo.Dispose()
            Next
        End If
    End Sub

    ''' <summary>表示 TTRACE_DATA Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TTRACE_DATA(info As CYVADOR.TTRACE_DATA)
        OutLog("----- TTRACE_DATAs Class Information -----")
        OutLog("    traceid   = " & info.trid)
        OutLog("    smpln     = " & info.smpln.ToString)
        OutLog("    stime     = " & info.stime)

        Dim i As Integer
        Dim ret As Integer
        Dim idx As Integer

        ' The sample total is held in ts_count, which bounds both loops below.
        Dim ts_count As Integer = info.count
        OutLog("    count     = " & ts_count.ToString)

        Dim tinfo As New CYVADOR.TTRACE_INFO
        ' The trace is looked up by id. A negative return logs a message, disposes the lookup
        ' record and leaves without printing any samples.
        ret = CYVADOR.EngAPI.M_TRACE.get(info.trid, tinfo)
        If ret < 0 Then
            OutLog("!!! this traceid not DllNotFoundException traceid = " & info.trid)
            tinfo.Dispose()
            Exit Sub
        End If

        ' idx walks sv_list across both loops and stops both at ts_count. With a count of 3, group
        ' g-0 takes samples 0 to 2, and the outer loop then exits at i = 1.
        idx = 0
        For i = 0 To ts_count - 1
            If idx >= ts_count Then Exit For

            OutLog("     g-" & i.ToString)
            Dim vinfo As New CYVADOR.TV_INFO
            For ee = 0 To info.count - 1
                If idx >= ts_count Then Exit For

                ' The SVID name is fetched into the one reused vinfo, which is cleared after
                ' printing so the next fetch starts from an empty record.
                ret = CYVADOR.EngAPI.M_SV.get(info.sv_list(idx).svid, vinfo)
                OutLog("        " & ee.ToString & ". svid = " & vinfo.vid.ToString & "  " & vinfo.name)
                vinfo.clear()
                ' Each sample starts at nesting level 0.
                disp_a_trace_data(info, info.sv_list(idx), 0)
                idx = idx + 1

            Next
            vinfo.Dispose()
        Next
        tinfo.Dispose()

    End Sub

    ''' <summary>
    ''' Prints one sample value. Each level of nesting adds two spaces in front of the line.
    ''' </summary>
    Shared Sub disp_a_trace_data(info As CYVADOR.TTRACE_DATA, tvinfo As CYVADOR.TTRACE_SV, lvl As Integer)

        Dim tinfo As New CYVADOR.TV_INFO(tvinfo.svid)
        Dim fmt As Integer = tvinfo.format
        Dim ss As String

        ' A value that is not of HSMS.ICODE_L format is formatted from its raw pointer with its
        ' own format and asize.
        If fmt <> CYVADOR.HSMS.ICODE_L Then
            ss = class_dsh_lib.ptr_to_string_by_format(tvinfo.sv, tvinfo.format, tvinfo.asize)
            ss = "           sval = " & ss
            Dim i As Integer
            ' lvl is the recursion depth. At lvl 2 the line gains four leading spaces.
            For i = 0 To lvl - 1
                ss = "  " & ss
            Next
            OutLog(ss)

        Else
            ' The list size and items are taken from the sample itself.
            Dim lvcount As Integer = tvinfo.link_count
            ss = lvcount.ToString()
            ss = "           L-size = " & ss

            Dim i As Integer
            For i = 0 To lvl - 1
                ss = "  " & ss
            Next
            OutLog(ss)

            ' Each list element is passed back into this method with lvl + 1, so lists inside
            ' lists print their own L-size lines one level further in.
            If lvcount > 0 Then
                For i = 0 To lvcount - 1
                    disp_a_trace_data(info, tvinfo.link_list(i), lvl + 1)
                Next
            End If
        End If
        tinfo.Dispose()

    End Sub

End Class
