Imports CyvaDor5
Imports Eng5AppVbDemo

Class disp_alarm
    Private shared sub OutLog(ByVal str As String)
        Call DshLog.log(str & vbLf)
    End sub

    ''' <summary>
    ''' Writes one alarm to the log, with on_off 1 for a set and 0 for a clear. alcd is shown as
    ''' two lowercase hex digits, so 10 prints as 0x0a.
    ''' </summary>
    Public Shared Sub disp_S5F1(info as CYVADOR.TAL_INFO, on_off As Integer)
        Call OutLog("----- DshAlarm Class Information -----")
        Call OutLog("    alid  = " & info.alid.ToString & "  " & info.name)
        Call OutLog("    on_off= " & on_off.ToString)
        Call OutLog("    alcd  = 0x" & info.alcd.ToString("x2"))
        Call OutLog("    altx  = " & info.altx)
        Call OutLog("")
    End Sub


    ''' <summary>
    ''' Logs count entries from list, so count must not exceed the list length. A count of zero
    ''' logs only the header and the count line.
    ''' </summary>
    Public Shared Sub disp_DshAlarmList(info as CYVADOR.TAL_S5F6_LIST)
        Call OutLog("----- DshAlarmList Class Information -----")
        Call OutLog("    count  = " & info.count.ToString)
        Dim i As Integer
        For i = 0 to info.count - 1
            Call OutLog("      " & i.ToString & ". alcd = 0x" & info.list(i).alcd.ToString("x2"))
            Call OutLog("         alid = " & info.list(i).alid.ToString & " ")
            Call OutLog("         altx = " & info.list(i).altx)
        Next
        Call OutLog("")
    End Sub
End Class
