''' <summary>
''' Sets the HSMS item format used for eight identifier kinds and then logs what the library
''' reports. setup_data_format writes the formats through HSMS_LIB.set_data_format and always
''' finishes by calling show_data_format. That method reads each kind back with get_data_format and
''' prints one line per kind to formMain's log, so the listing shows the library's actual state, not
''' the requested one.
''' </summary>
Class class_DataFormat
    ''' <summary>
    ''' fmt_index 2 applies one format code (U2) to eight identifier kinds; any other index puts them
    ''' back to U4. The formats are logged at the end.
    ''' </summary>
    Public Shared Sub setup_data_format(ByVal fm As formMain, ByVal gem_class As CYVADOR.EngAPI, ByVal fmt_index As Integer)

        If (fmt_index = 2) Then
            ' The U2 branch passes HSMS.ICODE_U2 codes, while the other branch and the check in
            ' show_data_format use HSMS_LIB.DSH_FMT_U4.
            CYVADOR.HSMS_LIB.set_data_format(CYVADOR.HSMS_LIB.DSH_FMT_ALID, CYVADOR.HSMS.ICODE_U2)
            CYVADOR.HSMS_LIB.set_data_format(CYVADOR.HSMS_LIB.DSH_FMT_RPID, CYVADOR.HSMS.ICODE_U2)
            CYVADOR.HSMS_LIB.set_data_format(CYVADOR.HSMS_LIB.DSH_FMT_CEID, CYVADOR.HSMS.ICODE_U2)
            CYVADOR.HSMS_LIB.set_data_format(CYVADOR.HSMS_LIB.DSH_FMT_VID, CYVADOR.HSMS.ICODE_U2)
            CYVADOR.HSMS_LIB.set_data_format(CYVADOR.HSMS_LIB.DSH_FMT_ECID, CYVADOR.HSMS.ICODE_U2)
            CYVADOR.HSMS_LIB.set_data_format(CYVADOR.HSMS_LIB.DSH_FMT_SVID, CYVADOR.HSMS.ICODE_U2)
            CYVADOR.HSMS_LIB.set_data_format(CYVADOR.HSMS_LIB.DSH_FMT_DVID, CYVADOR.HSMS.ICODE_U2)
            CYVADOR.HSMS_LIB.set_data_format(CYVADOR.HSMS_LIB.DSH_FMT_DATAID, CYVADOR.HSMS.ICODE_U2)
            ' This heading is printed only after switching to U2; the U4 path goes straight to the
            ' listing.
            fm.OutLog("** data format after setting")
        Else
            ' All eight kinds are reset together, so no kind keeps a U2 setting from an earlier
            ' call.
            For Each kind As Integer In New Integer() {CYVADOR.HSMS_LIB.DSH_FMT_ALID, CYVADOR.HSMS_LIB.DSH_FMT_RPID, CYVADOR.HSMS_LIB.DSH_FMT_CEID, CYVADOR.HSMS_LIB.DSH_FMT_VID,
                                                CYVADOR.HSMS_LIB.DSH_FMT_ECID, CYVADOR.HSMS_LIB.DSH_FMT_SVID, CYVADOR.HSMS_LIB.DSH_FMT_DVID, CYVADOR.HSMS_LIB.DSH_FMT_DATAID}
                CYVADOR.HSMS_LIB.set_data_format(kind, CYVADOR.HSMS_LIB.DSH_FMT_U4)
            Next
        End If

        show_data_format(fm, gem_class)

    End Sub



    ''' <summary>
    ''' For each kind, the label is "U4 " only when the code read back equals DSH_FMT_U4; any other
    ''' code, even one that is not a U2 code, is labelled "U2 ". The raw number follows the label so
    ''' such a case can still be seen. Kinds are listed in the order VID, ECID, SVID, DVID, ALID,
    ''' RPID, CEID, DATAID.
    ''' </summary>
    Private Shared Sub show_data_format(ByVal fm As formMain, ByVal gem_class As CYVADOR.EngAPI)
        Dim rc As Integer
        Dim fmt As String
        fm.OutLog("")
        fm.OutLog("----- Data Format ------------------------" + ControlChars.Lf)
        rc = CYVADOR.HSMS_LIB.get_data_format(CYVADOR.HSMS_LIB.DSH_FMT_VID)
        If (rc = CYVADOR.HSMS_LIB.DSH_FMT_U4) Then
            fmt = "U4 "
        Else
            fmt = "U2 "
        End If
        fm.OutLog(" VID format    = " + fmt + rc.ToString())
        rc = CYVADOR.HSMS_LIB.get_data_format(CYVADOR.HSMS_LIB.DSH_FMT_ECID)
        If (rc = CYVADOR.HSMS_LIB.DSH_FMT_U4) Then
            fmt = "U4 "
        Else
            fmt = "U2 "
        End If
        fm.OutLog(" ECID format   = " + fmt + rc.ToString())
        rc = CYVADOR.HSMS_LIB.get_data_format(CYVADOR.HSMS_LIB.DSH_FMT_SVID)
        If (rc = CYVADOR.HSMS_LIB.DSH_FMT_U4) Then
            fmt = "U4 "
        Else
            fmt = "U2 "

        End If
        fm.OutLog(" SVID format   = " + fmt + rc.ToString())
        rc = CYVADOR.HSMS_LIB.get_data_format(CYVADOR.HSMS_LIB.DSH_FMT_DVID)
        If (rc = CYVADOR.HSMS_LIB.DSH_FMT_U4) Then
            fmt = "U4 "
        Else
            fmt = "U2 "
        End If
        fm.OutLog(" DVID format   = " + fmt + rc.ToString())
        rc = CYVADOR.HSMS_LIB.get_data_format(CYVADOR.HSMS_LIB.DSH_FMT_ALID)
        If (rc = CYVADOR.HSMS_LIB.DSH_FMT_U4) Then
            fmt = "U4 "
        Else
            fmt = "U2 "
        End If
        fm.OutLog(" ALID format   = " + fmt + rc.ToString())
        rc = CYVADOR.HSMS_LIB.get_data_format(CYVADOR.HSMS_LIB.DSH_FMT_RPID)
        If (rc = CYVADOR.HSMS_LIB.DSH_FMT_U4) Then
            fmt = "U4 "
        Else
            fmt = "U2 "
        End If
        fm.OutLog(" RPID format   = " + fmt + rc.ToString())

        rc = CYVADOR.HSMS_LIB.get_data_format(CYVADOR.HSMS_LIB.DSH_FMT_CEID)
        If (rc = CYVADOR.HSMS_LIB.DSH_FMT_U4) Then
            fmt = "U4 "
        Else
            fmt = "U2 "
        End If
        fm.OutLog(" CEID format   = " + fmt + rc.ToString())

        rc = CYVADOR.HSMS_LIB.get_data_format(CYVADOR.HSMS_LIB.DSH_FMT_DATAID)
        If (rc = CYVADOR.HSMS_LIB.DSH_FMT_U4) Then
            fmt = "U4 "
        Else
            fmt = "U2 "
        End If
        fm.OutLog(" DATAID format = " + fmt + rc.ToString())

    End Sub

End Class
