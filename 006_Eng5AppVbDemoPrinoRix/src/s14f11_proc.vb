''' <summary>
''' S14F11 Delete Object Request(Cj) Proc.
''' </summary>
''' <remarks></remarks>
Friend Class s14f11_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    ''' <summary>
    ''' Deletes the host-named control job from M_CJ. objack is the code set on formAckSet when
    ''' deleted, 1 when decode fails and 3 when no job has that cjid.
    ''' </summary>
    Public Shared Sub s14f11(ByVal trid As UInt32, ByRef smsg As CYVADOR.DSHMSG)
        Call OutLog("  S14F11 : Delete Object Request(Cj)")

        Dim rtn As Integer
        Dim ack As CYVADOR.TOBJ_S14_ERR_INFO
        Dim cj As CYVADOR.TCJ_INFO
        Dim rmsg As CYVADOR.DSHMSG = Nothing

        cj = New CYVADOR.TCJ_INFO
        ack = New CYVADOR.TOBJ_S14_ERR_INFO
        ack.objack = formAckSet.get_ack_data(formAckSet.ACK_S14F11)
        rtn = 0

        rtn = CYVADOR.class_S14F11.DecodeS14F11(smsg, cj)
        If rtn < 0 Then
            ack.objack = 1 'Not denied.
        Else
            Dim cj_data As CYVADOR.TCJ_INFO = CYVADOR.EngAPI.M_CJ.get_TCJ_INFO(cj.cjid)
            If cj_data Is Nothing Then
                ack.objack = 3 'Invalid Object.
            Else
                CYVADOR.EngAPI.M_CJ.delete(cj.cjid)
            End If
        End If

        CYVADOR.class_S14F11.EncodeS14F12(rmsg, ack)

        ' Send response message
        rtn = CYVADOR.EngAPI.SendResponse(rmsg, trid)

        ' Cleared only after the reply has gone out. Nothing below reads cj.
        If cj IsNot Nothing Then cj.clear()

        If ack.objack = 0 AndAlso DshWpInfo.wp_proc IsNot Nothing Then
            Dim proc_state As Integer = DshWpInfo.get_proc_state()
            ' The work-process notice goes out only after a successful delete and only in state
            ' 16.
            If proc_state = DshWpInfo.SOPE_WAIT_FOR_CJ_DELETE Then
                DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_MSG_S14F11, 0, 0, IntPtr.Zero, IntPtr.Zero)
            End If
        End If

        cj.Dispose()
        ack.Dispose()
    End Sub

End Class
