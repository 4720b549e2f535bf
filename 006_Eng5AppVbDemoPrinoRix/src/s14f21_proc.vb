''' <summary>
''' Handles S14F21 (generic service completion) on the host. Answered with S14F22: the ack from the
''' form value and an empty error list.
''' </summary>
Friend Class s14f21_proc
    Public Shared Sub s14f21(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        DshLog.log("  S14F21 : Generic Service Completion" + ControlChars.Lf)
        Dim ack As Integer = formAckSet.get_ack_data(formAckSet.ACK_S14F21)
        Dim ackmsg As New CYVADOR.DSHMSG
        CYVADOR.HSMS_LIB.setup_DSHMSG(ackmsg, 14, 22, 0, 64)
        CYVADOR.HSMS.D_PutITEM_L(ackmsg, 2)
        CYVADOR.HSMS.D_PutItem(ackmsg, CYVADOR.HSMS.ICODE_U1, ack, 1)
        CYVADOR.HSMS.D_PutITEM_L(ackmsg, 0)
        CYVADOR.EngAPI.SendResponse(ackmsg, trid)
    End Sub
End Class
