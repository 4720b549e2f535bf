''' <summary>
''' S15F13 create or update recipe request proc. 
''' </summary>
''' <remarks></remarks>
Friend Class s15f13_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    ''' <summary>
    ''' Decodes a recipe and stores it in M_CJ's recipe counterpart, M_RCP, under its rcpid. The
    ''' reply carries rmack, plus an error entry whenever rmack is nonzero.
    ''' </summary>
    Public Shared Sub s15f13(ByVal trid As UInt32, ByRef smsg As CYVADOR.DSHMSG)
        Call OutLog("  S15F13 : Create / Update Recipe Request")

        ' Starts from the formAckSet value; a decode or store failure replaces it with 1.
        Dim rmack As Integer = formAckSet.get_ack_data(formAckSet.ACK_S15F13)
        Dim rtn As Integer
        Dim err_info As CYVADOR.TRCP_ERR_INFO
        ' Used as the error code of the single entry added on refusal.
        Dim err_param_num As Integer = 1
        Dim rcpinfo As CYVADOR.TRCP_INFO
        Dim rcp_id As String
        Dim rDms As CYVADOR.DSHMSG = Nothing

        rtn = 0
        rcpinfo = New CYVADOR.TRCP_INFO
        err_info = New CYVADOR.TRCP_ERR_INFO
        Dim multi_head As Boolean = False
        rcp_id = ""

        rtn = CYVADOR.class_S15F13.DecodeS15F13(smsg, rcpinfo, multi_head)
        If rtn < 0 Then
            rmack = 1
        Else
            rcp_id = rcpinfo.rcpid

            rtn = CYVADOR.EngAPI.M_RCP.set(rcp_id, rcpinfo)
            If rtn < 0 Then
                rmack = 1
            End If
        End If
        ' Also applies when the recipe was stored but formAckSet gave a nonzero value. For
        ' example, a value of 2 stores the recipe yet replies rmack 2 with code 1 and the rcpid.
        If rmack <> 0 Then
            err_info.rmack = rmack
            err_info.add_err(err_param_num, rcp_id)
        End If
        CYVADOR.class_S15F13.EncodeS15F14(rDms, err_info)

        ' Send response message
        rtn = CYVADOR.EngAPI.SendResponse(rDms, trid)

        '-----------------------------------
        ' host command
        '-----------------------------------
        If rmack = 0 AndAlso DshWpInfo.wp_proc IsNot Nothing Then
            Dim proc_state As Integer = DshWpInfo.get_proc_state()
            ' Only when the WP proc is waiting for a recipe are SV 8226 and the WP rcpid set and
            ' the proc notified.
            If proc_state = DshWpInfo.SOPE_WAIT_FOR_RCP Then
                CYVADOR.EngAPI.M_SV.set_value(8226UI, rcpinfo.rcpid)
                DshWpInfo.set_rcpid(rcpinfo.rcpid)
                DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_MSG_S15F13, 0, 0, IntPtr.Zero, IntPtr.Zero)
            End If
        End If

        rcpinfo.Dispose()
        err_info.Dispose()
    End Sub

End Class
