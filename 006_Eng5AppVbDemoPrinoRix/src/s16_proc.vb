''' <summary>
''' Handles the S16 job requests: S16F15 stores each decoded process job, S16F17 deletes the listed
''' jobs, and S16F27 and S16F5 check their request and answer with an ack. Each handler decodes the
''' request into a CYVADOR structure and sets the ack from formAckSet or from the decode and store
''' results. It then encodes the paired reply, sends it under the caller's trid and frees the
''' structures. Only S16F15 goes further: after the reply, an accepted request with at least one job
''' moves the process wait procedure from ready to starting, using the first job's id.
''' </summary>
Friend Class s16f15_proc
#Region "log"
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + ControlChars.Lf)
    End Sub
#End Region
    Public Shared Sub s16f15(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        OutLog("  S16F15 : Multi PRJob Create")

        ' acka starts from the form's S16F15 code turned into a Boolean (nonzero is True). It is
        ' forced False by a decode failure or by any job that fails to store.
        Dim acka As Boolean = formAckSet.get_ack_data(formAckSet.ACK_S16F15) <> 0
        Dim ret As Integer
        Dim terr_info As CYVADOR.TMPRJ_ERR_INFO
        Dim errcode As Integer
        Dim prjinfo As CYVADOR.TPRJ_INFO
        Dim prj_list As CYVADOR.TPRJ_LIST
        Dim prjid As String

        '----- response message set -----
        Dim ackmsg As New CYVADOR.DSHMSG
        prjid = ""
        ' errcode 1 is used only for the single entry written on decode failure; store failures
        ' write 1 directly.
        errcode = 1
        '----- decode -----
        prj_list = New CYVADOR.TPRJ_LIST
        terr_info = New CYVADOR.TMPRJ_ERR_INFO  'error
        ret = 0
        ret = CYVADOR.class_S16F15.DecodeS16F15(smsg, prj_list)
        ' On decode failure the reply carries one error entry with code 1 and empty text, and no
        ' jobs are stored.
        If ret < 0 Then
            acka = False
            terr_info.err_count = 1
            terr_info.err_list.err_list = New CYVADOR.TERR_INFO(0) {}
            terr_info.err_list.err_list(0) = New CYVADOR.TERR_INFO
            terr_info.err_list.err_list(0).errcode = errcode
            terr_info.err_list.err_list(0).errtext = ""
        ElseIf prj_list.prj_count > 0 Then
            Dim i As Integer

            ' S16F16 lists the jobs stored.
            ReDim terr_info.prj_list(prj_list.prj_count - 1)
            For i = 0 To prj_list.prj_count - 1
                prjid = prj_list.prj_list(i).prjid
                ' An existing job with the same id has its info cleared before set stores the new
                ' definition, so a repeated id replaces the old job.
                prjinfo = CYVADOR.EngAPI.M_PRJ.get_TPRJ_INFO(prjid)
                If prjinfo IsNot Nothing Then
                    prjinfo.clear()
                End If
                ret = CYVADOR.EngAPI.M_PRJ.set(prjid, prj_list.prj_list(i))
                If ret < 0 Then
                    ' The error array is created at size 1 for the first failure and grown by one
                    ' for each later failure, so its length matches err_count. For example,
                    ' failures on jobs 0 and 2 give two entries, each with its job id as text.
                    If terr_info.err_count = 0 Then
                        terr_info.err_list.err_list = New CYVADOR.TERR_INFO(0) {}
                    Else
                        Array.Resize(terr_info.err_list.err_list, terr_info.err_count + 1)
                    End If
                    terr_info.err_list.err_list(terr_info.err_count) = New CYVADOR.TERR_INFO
                    terr_info.err_list.err_list(terr_info.err_count).errcode = 1
                    terr_info.err_list.err_list(terr_info.err_count).errtext = prjid
                    terr_info.err_count += 1
                    acka = False
                Else
                    ' Stored ids are packed from index 0 by prj_count. With three jobs where the
                    ' second fails, prj_list holds the first and third at 0 and 1, and the
                    ' remaining slot stays empty.
                    terr_info.prj_list(terr_info.prj_count) = prjid
                    terr_info.prj_count += 1
                End If
            Next
        End If
        ' A request that decodes with zero jobs keeps the acka set on formAckSet.
        terr_info.acka = acka
        CYVADOR.class_S16F15.EncodeS16F16(ackmsg, terr_info)
        ret = CYVADOR.EngAPI.SendResponse(ackmsg, trid)
        ' The start runs only after the reply is sent. It needs every job stored (acka still
        ' True), a non-empty list, a process wait procedure and the ready state.
        If acka AndAlso prj_list.prj_count > 0 AndAlso DshWpInfo.wp_proc IsNot Nothing Then
            Dim proc_state As Integer = DshWpInfo.get_proc_state
            If proc_state = DshWpInfo.WPST_PROC_RDY Then
                ' The status variable, the state and the wait procedure's job id are all set to
                ' the first job in the request before PROCWP_START is sent.
                CYVADOR.EngAPI.M_SV.set_value(CYVADOR.DSHCONST.SVID_CURR_RECIPE_PRJID, prj_list.prj_list(0).prjid)
                DshWpInfo.set_proc_state(DshWpInfo.WPST_PROC_STARTING)
                DshWpInfo.set_prjid(prj_list.prj_list(0).prjid)
                DshWpInfo.send_wp_msg(DshWpInfo.WPTYPE_PROC, DshWpInfo.PROCWP_START, 0, 0, IntPtr.Zero, IntPtr.Zero)
            End If
        End If
        prj_list.Dispose()
        terr_info.Dispose()
    End Sub
End Class
Friend Class s16f17_proc
    '-----------------------------------------------------------------------
    '   log
    '-----------------------------------------------------------------------
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + ControlChars.Lf)
    End Sub
    '-----------------------------------------------------------------------
    '   S16F17 : Delete Job Command Received
    '-----------------------------------------------------------------------
    Public Shared Sub s16f17(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        OutLog("  S16F17 : PRJob Dequeue")

        Dim ret As Integer
        Dim rsp As CYVADOR.TMPRJ_ERR_INFO
        Dim deq_prj_info As CYVADOR.TPRJ_DEQ_INFO
        Dim i As Integer
        Dim ackmsg As New CYVADOR.DSHMSG

        deq_prj_info = New CYVADOR.TPRJ_DEQ_INFO
        rsp = New CYVADOR.TMPRJ_ERR_INFO
        ret = 0
        '-----------------------------------------------------
        '   decode
        '-----------------------------------------------------
        ret = CYVADOR.class_S16F17.DecodeS16F17(smsg, deq_prj_info)
        If ret < 0 Then
            rsp.acka = False
        Else
            '-----------------------------------------------------
            '   delete prj
            '-----------------------------------------------------
            For i = 0 To deq_prj_info.prj_count - 1
                ' Each decoded id is deleted in turn, and the reply is built from the request list
                ' rather than from the delete results.
                CYVADOR.EngAPI.M_PRJ.delete(deq_prj_info.prj_list(i))
            Next
            ' rsp.set copies the request's ids and count into the reply, with the form's S16F17
            ' code as a Boolean ack. On decode failure only acka False is set.
            rsp.set(deq_prj_info.prj_list, deq_prj_info.prj_count, formAckSet.get_ack_data(formAckSet.ACK_S16F17) <> 0)
        End If
        '-----------------------------------------------------
        '   make S16F18 message 
        '-----------------------------------------------------
        CYVADOR.class_S16F17.EncodeS16F18(ackmsg, rsp)
        '-----------------------------------------------------
        '   send S16F18
        '-----------------------------------------------------
        ret = CYVADOR.EngAPI.SendResponse(ackmsg, trid)
        deq_prj_info.clear()
        rsp.Dispose()
    End Sub

End Class
Friend Class s16f27_proc
    '-----------------------------------------------------------------------
    '   log
    '-----------------------------------------------------------------------
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + ControlChars.Lf)
    End Sub
    '-----------------------------------------------------------------------
    '   S16F27 : Control Command Request
    '----------------------------------------------------------------------- 
    Public Shared Sub s16f27(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        OutLog("  S16F27 : Control Command Request")

        Dim ret As Integer
        Dim err As CYVADOR.TCJ_CMD_ERR_INFO
        Dim cmd_info As CYVADOR.TCJ_CMD_INFO

        Dim ackmsg As New CYVADOR.DSHMSG
        cmd_info = New CYVADOR.TCJ_CMD_INFO

        err = New CYVADOR.TCJ_CMD_ERR_INFO
        ret = 0
        '----------------------------------------------------------------
        '   decode
        '----------------------------------------------------------------
        ret = CYVADOR.class_S16F27.DecodeS16F27(smsg, cmd_info)
        If ret < 0 Then
            ' Unlike S16F15 and S16F5, acka here is the integer form code. A decode failure gives
            ' 0 plus one entry with code 1 and whatever ctljobid the decode left.
            err.acka = 0
            err.rsp_info = New CYVADOR.TERR_INFO
            err.rsp_info.errcode = 1
            err.rsp_info.errtext = cmd_info.ctljobid
        Else
            err.acka = formAckSet.get_ack_data(formAckSet.ACK_S16F27)
        End If
        ret = CYVADOR.class_S16F27.EncodeS16F28(ackmsg, err)
        ret = CYVADOR.EngAPI.SendResponse(ackmsg, trid)

        cmd_info.clear()
        err.clear()
    End Sub
End Class
Friend Class s16f5_proc
#Region "log"
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + ControlChars.Lf)
    End Sub
#End Region
    Public Shared Sub s16f5(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        OutLog("  S16F5 : PRJob Command Requeset")

        Dim acka As Boolean = False
        Dim ret As Integer
        Dim terr_info As CYVADOR.TPRJ_ERR_INFO
        Dim errcode As Integer
        Dim prjcmd As CYVADOR.TPRJ_CMD_INFO
        Dim prj_info As CYVADOR.TPRJ_INFO
        Dim prjid As String

        '----- response message set -----
        Dim ackmsg As New CYVADOR.DSHMSG
        prjcmd = New CYVADOR.TPRJ_CMD_INFO
        terr_info = New CYVADOR.TPRJ_ERR_INFO  'error
        prjid = ""
        errcode = 1
        ret = 0
        '----- decode -----
        ret = CYVADOR.class_S16F5.DecodeS16F5(smsg, prjcmd)
        If ret < 0 Then
            acka = False
            ' On decode failure the error entry carries the empty prjid.
            terr_info.add_err(errcode, prjid)
        Else
            prjid = prjcmd.prjid
            ' The lookup only tests that the job exists; the command itself is not acted on. When
            ' the job exists, the ack comes from the form.
            prj_info = CYVADOR.EngAPI.M_PRJ.get_TPRJ_INFO(prjcmd.prjid)
            If prj_info Is Nothing Then
                acka = False
                errcode = 1
                terr_info.add_err(errcode, prjid)
            Else
                acka = formAckSet.get_ack_data(formAckSet.ACK_S16F5) <> 0
            End If
        End If
        terr_info.acka = acka
        terr_info.prjid = prjid
        CYVADOR.class_S16F5.EncodeS16F6(ackmsg, terr_info)
        ret = CYVADOR.EngAPI.SendResponse(ackmsg, trid)
        prjcmd.clear()
        terr_info.Dispose()
    End Sub

End Class
