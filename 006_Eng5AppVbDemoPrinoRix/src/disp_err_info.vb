' Logs one error's code and text.
Imports CyvaDor5

Class disp_err_info
    Private Shared Sub OutLog(ByVal str As String)
        Call DshLog.log(str & vbLf)
    End Sub

    Public Shared Sub disp_TERR_INFO(i as Integer, byref info as CYVADOR.TERR_INFO)
        ' i is passed by value, so adding 1 changes only the printed number: index 0 prints as 1.
        i = i+1
        Dim errtext As String
        errtext = info.errtext
        Call OutLog("    " & i.ToString & ". errcode = " & info.errcode.ToString)
        Call OutLog("       errtext = " & errtext)
    End Sub

End Class
