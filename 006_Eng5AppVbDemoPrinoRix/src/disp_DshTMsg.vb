' Writes the fields of TTERM_INFO and TTERM_MULTI_INFO objects to DshLog one line at a time,
' adding a line feed to each, so nothing appears unless DshLog has a window handle and dbg is
' non-zero.
Imports CYVADOR

Class disp_DshTMsg
    Private Shared Sub OutLog(str As String)
        DshLog.log(str & vbLf)
    End Sub

    Public Shared Sub disp_TTERM_INFO(info As TTERM_INFO)
        OutLog("----- TTERM_INFO Class Information -----")
        OutLog("    tid   = " & info.tid.ToString)
        OutLog("    text  = " & info.text)
        OutLog("")
    End Sub

    Public Shared Sub disp_TTERM_MULTI_INFO(info As TTERM_MULTI_INFO)
        OutLog("----- TTERM_MULTI_INFO Class Information -----")
        OutLog("    tid   = " & info.tid.ToString)
        OutLog("    count = " & info.count.ToString)
        For i As Integer = 0 To info.count - 1
            OutLog("      " & i.ToString & ". " & info.list(i))
        Next
        OutLog("")
    End Sub
End Class
