' Logs a carrier action record: the action name, the carrier id and each attribute it carries. For
' every attribute the attrid is printed, then attr_index picks the single field of that entry to
' show. Content maps and slot maps are expanded into indexed lists. An attr_index that matches no
' case prints only the attrid line.
Imports CyvaDor5
Imports Eng5AppVbDemo

Class disp_car_act_info
    Private Shared sub OutLog(ByVal str As String)
        Call DshLog.log(str & vbLf)
    End sub

    Public Shared Sub disp_class_CARdAction(info as CYVADOR.TCACT_INFO)
        Call OutLog("----- TCACT_INFO Class Information -----")
        Call OutLog("    action    = " & info.action)
        Call OutLog("    carid     = " & info.carid)
        Call OutLog("    attr count= " & info.attr_count.ToString)
        Dim i As integer
        ' Loops attr_count times over attr_list(0) to attr_list(attr_count - 1). A count of 0
        ' prints only the header lines and the closing blank line.
        For i=0 to info.attr_count - 1
            Call OutLog("      " & i.ToString & ". attrid    = " & info.attr_list(i).attrid)

            Select case info.attr_list(i).attr_index
            Case CYVADOR.TCACT_INFO_DEFINE.TCACT_OBJTYPE
                Call OutLog("         objtype   = " & info.attr_list(i).objtype)
            Case CYVADOR.TCACT_INFO_DEFINE.TCACT_OBJID
                Call OutLog("         objid     = " & info.attr_list(i).objid)

            Case CYVADOR.TCACT_INFO_DEFINE.TCACT_CAPACITY
                Call OutLog("         capacity  = " & info.attr_list(i).capacity.ToString)

            Case CYVADOR.TCACT_INFO_DEFINE.TCACT_CAR_ACCESS_STATUS
                Call OutLog("         access_status = " & info.attr_list(i).car_access_status.ToString)

            Case CYVADOR.TCACT_INFO_DEFINE.TCACT_ID_STATUS
                Call OutLog("         id_status = " & info.attr_list(i).id_status.ToString)

            ' lotid_list and substid_list are read with the same index j, so both must hold at
            ' least content_map.count entries. Entry j pairs lotid j with substid j.
            Case CYVADOR.TCACT_INFO_DEFINE.TCACT_CONTENT_MAP
                Dim j As integer
                Call OutLog("         contentnmap ")
                Call OutLog("           count  = " & info.attr_list(i).content_map.count.ToString)
                for j=0 to info.attr_list(i).content_map.count - 1
                    Call OutLog("             " & j.ToString & ". lotid   = " & info.attr_list(i).content_map.lotid_list(j))
                    Call OutLog("                substid = " & info.attr_list(i).content_map.substid_list(j))
                Next

            Case CYVADOR.TCACT_INFO_DEFINE.TCACT_LOCATION
                Call OutLog("         location  = " & info.attr_list(i).location)

            ' Slot ids are listed by position. For example, a count of 3 prints entries 0, 1 and 2
            ' from slot_list.
            Case CYVADOR.TCACT_INFO_DEFINE.TCACT_SLOT_MAP
                Call OutLog("         slotmap ")
                Dim j As Integer
                Call OutLog("           count   = " & info.attr_list(i).slot_map.count.ToString)
                for j=0 to info.attr_list(i).slot_map.count - 1
                    Call OutLog("             " & j.ToString & ". slotid   =" & info.attr_list(i).slot_map.slot_list(j).ToString)
                Next

            Case CYVADOR.TCACT_INFO_DEFINE.TCACT_SLOTMAP_STATUS
                Call OutLog("         map_status= " & info.attr_list(i).map_status.ToString)

            Case CYVADOR.TCACT_INFO_DEFINE.TCACT_SUBST_COUNT
                Call OutLog("         subst count= " & info.attr_list(i).subst_count.ToString)

            Case CYVADOR.TCACT_INFO_DEFINE.TCACT_USAGE
                Call OutLog("         usage     = " & info.attr_list(i).usage)

            End Select

        Next
        ' The blank line ends this record in the log, so the next record starts apart from it.
        Call OutLog("")
    End Sub
End Class
