''' <summary>
''' Logs spool records through DshLog in two layouts, plus a spool error reply. disp_DshSpool scans
''' a fixed 128 slots of stre_list, skipping empty ones, and takes each stream number from the
''' entry. disp_TSPOOL_INFO walks s_count entries and treats the array index itself as the stream
''' number. Both print every function as "S&lt;stream&gt;F&lt;function&gt;".
''' </summary>
Friend Class disp_spool
    Private Shared Sub OutLog(str As String)
        ' Appends a line feed Chr(10) to every line and passes it to DshLog.
        DshLog.log(str & Chr(10))
    End Sub

    ''' <summary>表示 DshSpool Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_DshSpool(info As CYVADOR.TSPOOL_INFO)
        OutLog("----- TSPOOL_INFO Class Information -----")

        Dim i As Integer = 0
        ' The bound is 128 slots, not a count taken from info, so every slot up to index 127 is
        ' examined.
        While i < 128
            Dim b As Integer
            ' Slots holding Nothing are stepped past. i is advanced before Continue While, or the
            ' loop would never move on.
            If info.stre_list(i) Is Nothing Then
                i = i + 1
                Continue While
            End If

            ' Streams with no functions are skipped silently. Only the non-empty ones print the
            ' stream, the function count and the function list.
            If info.stre_list(i).f_count <> 0 Then
                Dim stream As Integer = info.stre_list(i).stream
                OutLog("      stream  = S" & stream.ToString())
                OutLog("      f count = " & info.stre_list(i).f_count.ToString())
                For b = 0 To info.stre_list(i).f_count - 1
                    OutLog("      " & b.ToString() & ". S" & stream.ToString() & "F" & info.stre_list(i).func_list(b).ToString())
                Next
                OutLog("")
            End If

            i = i + 1
        End While
        OutLog("")
    End Sub

    ''' <summary>表示 TSPOOL_INFO Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TSPOOL_INFO(info As CYVADOR.TSPOOL_INFO)
        OutLog("----- TSPOOL_INFO  Class Information -----")
        ' cnt numbers only the streams that are printed, starting at 1. If entries 1 and 6 are the
        ' only non-empty ones, the lines read "1 stream = S1" and "2 stream = S6".
        Dim cnt As Integer = 1
        Dim b As Integer
        Dim f As Integer
        For b = 0 To info.s_count - 1
            If info.stre_list(b).f_count = 0 Then
                Continue For
            End If

            ' The stream number shown is the loop index b, not a stream field of the entry.
            OutLog(" " & cnt.ToString & " stream  = S" & b.ToString)
            cnt += 1
            For f = 0 To info.stre_list(b).f_count - 1
                OutLog("      S" & b.ToString & "F" & info.stre_list(b).func_list(f))
            Next
        Next
        OutLog("")
    End Sub

    ''' <summary>表示 TSPOOL_ERR_INFO Class </summary>
    ''' <remarks></remarks>
    Shared Sub disp_TSPOOL_ERR_INFO(info As CYVADOR.TSPOOL_ERR_INFO)

        OutLog("----- TSPOOL_ERR_INFO Class Information -----")
        OutLog("    rsack   = " & info.rsack.ToString)
        OutLog("    count   = " & info.err_count.ToString)
        Dim b As Integer
        ' For every error entry, the stream taken from the entry, its strack code and its
        ' functions are printed.
        For a As Integer = 0 To info.err_count - 1
            Dim stream As Integer = info.stre_list(a).stream
            OutLog("      stream  = S" & stream.ToString)
            OutLog("      strack  = " & info.stre_list(a).strack.ToString)
            OutLog("      f count = " & info.stre_list(a).f_count.ToString)
            For b = 0 To info.stre_list(a).f_count - 1
                OutLog("      " & b.ToString() & "  S" & stream.ToString() & "F" & info.stre_list(a).func_list(b).ToString())
            Next
        Next
        OutLog("")
    End Sub

End Class
