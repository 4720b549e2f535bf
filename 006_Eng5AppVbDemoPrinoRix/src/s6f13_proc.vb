''' <summary>
''' Handles S6F13 (annotated event report) on the host. Answered with S6F14, ACKC6 0, as s6f11_proc
''' answers S6F11.
''' </summary>
Friend Class s6f13_proc
    Public Shared Sub s6f13(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        DshLog.log("  S6F13 : Annotated Event Report" + ControlChars.Lf)
        Dim ackmsg As New CYVADOR.DSHMSG
        CYVADOR.class_S6F11.EncodeS6F12(ackmsg, 0)
        ackmsg.function = 14
        CYVADOR.EngAPI.SendResponse(ackmsg, trid)
    End Sub
End Class
