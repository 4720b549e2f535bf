''' <summary>
''' Decodes S6F1 trace data, displays it when decoding succeeds, and replies with S6F2. The ack is
''' 0, or 1 after a decode failure; the decoded data is cleared before the reply is encoded.
''' </summary>
Public Class s6f1_proc
#Region "log"
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + ControlChars.Lf)
    End Sub
#End Region
    Public Shared Sub s6f1(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        OutLog("  S6F1 : Trace Data")

        Dim ret As Integer
        Dim acka As Integer = 0
        Dim trace_data As CYVADOR.TTRACE_DATA
        Dim td As New CYVADOR.TTRACE_DATA

        '----- for response message -----
        Dim ackmsg As New CYVADOR.DSHMSG
        '--------------------------------
        ret = 0
        trace_data = New CYVADOR.TTRACE_DATA

        ret = CYVADOR.class_S6F1.DecodeS6F1(smsg, trace_data)
        If ret < 0 Then
            acka = 1
        Else
            disp_trace_info.disp_TTRACE_DATA(trace_data)
        End If
        trace_data.clear()

        ret = CYVADOR.class_S6F1.EncodeS6F2(ackmsg, acka)

        ret = CYVADOR.EngAPI.SendResponse(ackmsg, trid)
        trace_data.Dispose()
        td.Dispose()
    End Sub
End Class
