' Logs carrier information: first the carrier fields, then one block per slot. disp_TCAR_INFO and
' disp_car_slot both print slots through disp_slot_info. The second prints only the slot count and
' the slots.
Imports CyvaDor5
Imports Eng5AppVbDemo

Class disp_car_info

    Private shared sub OutLog(ByVal str As String)
        Call DshLog.log(str & vbLf)
    End sub

    Public Shared Sub disp_TCAR_INFO(byref info as CYVADOR.TCAR_INFO)
        Call OutLog("----- TCAR_INFO Class information -----")
        Call OutLog("    carid      = " & info.carid)
        Call OutLog("    capacity   = " & info.capacity.ToString)
        Call OutLog("    usage      = " & info.usage)
        Call OutLog("    location   = " & info.location)
        Call OutLog("    map status = " & info.map_status.ToString)
        Call OutLog("    acc status = " & info.acc_status.ToString)
        Call OutLog("    Id  status = " & info.id_status.ToString)
        Call OutLog("    slot count = " & info.slot_count.ToString)
        ' With slot_count 0 no slot lines appear. Otherwise slot_list must hold at least
        ' slot_count entries.
        if info.slot_count > 0 Then
            Dim i As Integer
            for i = 0 to info.slot_count - 1
                Call disp_slot_info(i, info.slot_list(i))
            Next
        End if
        Call OutLog("")
    End Sub

    Public Shared Sub disp_car_slot(byref info as CYVADOR.TCAR_INFO)
        Call OutLog("----- class_CAR.slot_list Information -----")
        Call OutLog("    slot count = " & info.slot_count.ToString)
        if info.slot_count > 0 Then
            Dim i As Integer
            for i = 0 to info.slot_count - 1
                Call disp_slot_info(i, info.slot_list(i))
            Next
        End if
        Call OutLog("")
    End Sub

    Public shared sub disp_slot_info(i as integer, byref info AS CYVADOR.TSLOT_INFO)
        ' PadLeft(2) right-aligns the index to two characters, so 3 prints as " 3" and 12 as "12".
        ' This keeps the columns level up to 99.
        Call OutLog("     " & i.ToString.PadLeft(2) & ". slotid     = " & info.slotid.ToString)
        Call OutLog("        mid         = " & info.mid)
        Call OutLog("        substid     = " & info.substid)
        Call OutLog("        location    = " & info.location)
    End sub
End Class
