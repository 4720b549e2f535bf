''' <summary>
''' Handles S14F19 (generic service request). Answered with S14F20 like the other S14 object
''' services: the ack from the form value and an empty error list.
''' </summary>
Friend Class s14f19_proc
    Public Shared Sub s14f19(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        DshLog.log("  S14F19 : Generic Service Request" + ControlChars.Lf)
        Dim ack As Integer = formAckSet.get_ack_data(formAckSet.ACK_S14F19)
        Dim ackmsg As New CYVADOR.DSHMSG
        CYVADOR.HSMS_LIB.setup_DSHMSG(ackmsg, 14, 20, 0, 64)
        CYVADOR.HSMS.D_PutITEM_L(ackmsg, 2)
        CYVADOR.HSMS.D_PutItem(ackmsg, CYVADOR.HSMS.ICODE_U1, ack, 1)
        CYVADOR.HSMS.D_PutITEM_L(ackmsg, 0)
        CYVADOR.EngAPI.SendResponse(ackmsg, trid)
    End Sub
End Class
