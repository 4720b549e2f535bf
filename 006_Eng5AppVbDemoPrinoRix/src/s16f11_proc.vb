''' <summary>
''' S16F11 Create Prjob Request Proc. 
''' </summary>
''' <remarks></remarks>
Friend Class s16f11_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    ''' <summary>
    ''' Decodes a process job and stores it in M_PRJ, then replies S16F12 with acka and the prjid. A
    ''' decode or store failure forces acka False with error code 1.
    ''' </summary>
    Public Shared Sub s16f11(ByVal trid As UInt32, ByRef smsg As CYVADOR.DSHMSG)
        Call OutLog("  S16F11 : PRJob Create")

        ' True when the formAckSet value is nonzero, and this value becomes acka in the reply.
        Dim ack As Boolean = formAckSet.get_ack_data(formAckSet.ACK_S16F11) <> 0
        Dim rtn As Integer
        Dim err_info As CYVADOR.TPRJ_ERR_INFO
        Dim errcode As Integer
        Dim tPRJ As CYVADOR.TPRJ_INFO
        Dim prjid As String
        Dim rmsg As CYVADOR.DSHMSG = Nothing

        prjid = ""
        errcode = 1 'Attribute Error
        tPRJ = New CYVADOR.TPRJ_INFO
        err_info = New CYVADOR.TPRJ_ERR_INFO
        rtn = 0

        rtn = CYVADOR.class_S16F11.DecodeS16F11(smsg, tPRJ)
        ' Any negative result counts as decode failure and nothing is stored.
        If rtn < 0 Then
            ack = False
            ' On a decode failure no id has been read, so the error entry and the reply carry
            ' prjid's initial value.
            err_info.add_err(errcode, prjid)
        Else
            err_info.prjid = tPRJ.prjid
            prjid = tPRJ.prjid
            ' Stored under the decoded prjid; a negative result refuses the job even though
            ' decoding succeeded.
            rtn = CYVADOR.EngAPI.M_PRJ.set(tPRJ.prjid, tPRJ)
            If rtn < 0 Then
                ack = False
                errcode = 1 'Attribute Error
                err_info.add_err(errcode, prjid)
            End If
        End If

        '
        ' エラー応答リード設定
        '
        err_info.acka = ack
        ' Overwrites the prjid set at decode time with the same value, or with the initial value
        ' after a failure.
        err_info.prjid = prjid
        CYVADOR.class_S16F11.EncodeS16F12(rmsg, err_info)

        ' Send response message
        rtn = CYVADOR.EngAPI.SendResponse(rmsg, trid)

        '-----------------------------------
        ' host command
        '-----------------------------------
        If ack = True AndAlso DshWpInfo.wp_proc IsNot Nothing Then
            Dim proc_state As Integer = DshWpInfo.get_proc_state()
            ' Only when the WP proc is waiting for a process job are the current-recipe prjid SV
            ' and the WP prjid set and the proc notified.
            If proc_state = DshWpInfo.SOPE_WAIT_FOR_PRJ Then
                CYVADOR.EngAPI.M_SV.set_value(CYVADOR.DSHCONST.SVID_CURR_RECIPE_PRJID, tPRJ.prjid)
                DshWpInfo.set_prjid(tPRJ.prjid)
                DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_MSG_S16F11, 0, 0, IntPtr.Zero, IntPtr.Zero)
            End If
        End If

        tPRJ.Dispose()
        err_info.Dispose()
    End Sub

End Class
