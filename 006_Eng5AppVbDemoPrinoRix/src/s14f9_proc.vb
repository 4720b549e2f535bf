''' <summary>
''' S14F9 Create Object Request(Cj) Proc.
''' </summary>
''' <remarks></remarks>
Friend Class s14f9_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    ''' <summary>
    ''' Decodes a control job and stores it in M_CJ under its cjid. If decoding or storing fails,
    ''' objack is 1 with one error entry (code 1, text cjid). Otherwise objack comes from
    ''' formAckSet, and any nonzero value adds an "intentional error" entry.
    ''' </summary>
    Public Shared Sub s14f9(ByVal trid As UInt32, ByRef smsg As CYVADOR.DSHMSG)
        Call OutLog("  S14F9 : Create Object Request(Cj)")


        Dim rtn As Integer
        Dim ack As CYVADOR.TOBJ_S14_ERR_INFO
        Dim cj As CYVADOR.TCJ_INFO
        Dim rmsg As CYVADOR.DSHMSG = Nothing

        cj = New CYVADOR.TCJ_INFO
        ack = New CYVADOR.TOBJ_S14_ERR_INFO
        rtn = 0

        rtn = CYVADOR.class_S14F9.DecodeS14F9(smsg, cj)
        If rtn < 0 Then
            ack.objack = 1 'Not denied.
            ack.err_list.err_count = 1
            ' ReDim makes exactly one slot, which matches the err_count of 1 set above.
            ReDim ack.err_list.err_list(0)
            ack.err_list.err_list(0).errcode = 1 'Attribute error.
            ack.err_list.err_list(0).errtext = cj.cjid

        Else
            rtn = CYVADOR.EngAPI.M_CJ.set(cj.cjid, cj)
            If rtn < 0 Then
                ack.objack = 1 'Not denied.
                ack.err_list.err_count = 1
                ReDim ack.err_list.err_list(0)
                ack.err_list.err_list(0).errcode = 1
                ack.err_list.err_list(0).errtext = cj.cjid

            Else
                Dim objack As Integer = formAckSet.get_ack_data(formAckSet.ACK_S14F9)
                ack.objack = objack
                If objack <> 0 Then ack.add_err_info(1, "intentional error")
            End If
        End If
        '
        CYVADOR.class_S14F9.EncodeS14F10(rmsg, ack)
        ' rtn still holds the M_CJ.set result, or the decode result if decoding failed, so it is 0
        ' only when the job was stored.
        If rtn = 0 Then
            ack.cj_info = cj
        Else
            ack.cj_info = Nothing
        End If

        ' Send response message
        rtn = CYVADOR.EngAPI.SendResponse(rmsg, trid)

        ' Runs after the reply has been sent. With a WP proc waiting for a CJ, the cjid goes into
        ' SV 8229 and DshWpInfo and the proc is notified; with no WP proc, the job is only
        ' displayed.
        If ack.objack = 0 Then
            If DshWpInfo.wp_proc IsNot Nothing Then
                Dim proc_state As Integer = DshWpInfo.get_proc_state()
                If proc_state = DshWpInfo.SOPE_WAIT_FOR_CJ Then
                    ' 8229UI is the SV id that receives the new cjid.
                    CYVADOR.EngAPI.M_SV.set_value(8229UI, cj.cjid)
                    DshWpInfo.set_cjid(cj.cjid)
                    DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_MSG_S14F9, 0, 0, IntPtr.Zero, IntPtr.Zero)
                End If
            Else
                disp_cj_info.disp_class_CJ(cj)
            End If
        End If

        cj.Dispose()
        ack.Dispose()

    End Sub

End Class
