''' <summary>
''' Logs a substrate record through DshLog. One method prints every state and location field
''' followed by the location history. The other prints only the history from the same record type.
''' </summary>
Friend Class disp_substrate_info

    Private Shared Sub OutLog(str As String)
        ' Every line has a line feed Chr(10) appended before it goes to DshLog.
        DshLog.log(str & Chr(10))
    End Sub

    ''' <summary>表示 TSUBST_INFO Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TSUBST_INFO(info As CYVADOR.TSUBST_INFO)

        OutLog("----- TSUBST_INFO Class Information ----")
        ' Enumerated fields are printed through ToString, while the id and location fields are
        ' printed as stored.
        OutLog("   state           = " & info.state.ToString)
        OutLog("   acquired_id     = " & info.acquired_id)
        OutLog("   lot_id          = " & info.lotid)
        OutLog("   location        = " & info.location)
        OutLog("   source          = " & info.source)
        OutLog("   destination     = " & info.destination)
        OutLog("   batch_location  = " & info.batch_location)
        OutLog("   pos_in_batch    = " & info.pos_in_batch)
        OutLog("   id_status       = " & info.id_status.ToString)
        OutLog("   material_status = " & info.material_status.ToString)
        OutLog("   proc_state      = " & info.proc_state.ToString)
        OutLog("   loc_state       = " & info.loc_state.ToString)
        OutLog("   usage           = " & info.usage.ToString)
        OutLog("   type            = " & info.type.ToString)
        ' history entries 0 to hist_count minus one are printed, each giving its location, time in
        ' and time out. The times appear as the stored strings.
        OutLog("   hist_count      = " & info.hist_count.ToString)
        For a = 0 To info.hist_count - 1
            OutLog("    " & a.ToString & ".")
            OutLog("      location : " & info.hist_list(a).location)
            OutLog("      time_in  : " & info.hist_list(a).time_in)
            OutLog("      time_out : " & info.hist_list(a).time_out)
        Next
    End Sub

    ''' <summary>表示 TSUBST_LOC_HIST Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TSUBST_LOC_HIST(info As CYVADOR.TSUBST_INFO)

        ' Takes a full TSUBST_INFO but reads only hist_count and hist_list.
        OutLog("----- TSUBST_INFO - LocHist information -----")
        OutLog("  hist count = " & info.hist_count.ToString())
        ' The guard and the loop bound agree, so a hist_count of zero prints only the count line.
        If info.hist_count > 0 Then
            For a = 0 To info.hist_count - 1
                OutLog("    " & a.ToString() & ". Location = " & info.hist_list(a).location)
                OutLog("       TimeIn     = " & info.hist_list(a).time_in)
                OutLog("       TimeOut    = " & info.hist_list(a).time_out)
            Next
        End If
    End Sub
End Class
