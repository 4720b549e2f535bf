Imports System.Runtime.InteropServices

''' <summary>
''' S10F3 Terminal Request Proc. 
''' </summary>
''' <remarks></remarks>
Friend Class s10f3_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    ''' <summary>
    ''' Shows the decoded terminal text and forwards it to the monitor window when one is open. It
    ''' always answers S10F4, with the ack set on formAckSet or 1.
    ''' </summary>
    Public Shared Sub s10f3(ByVal trid As UInt32, ByRef smsg As CYVADOR.DSHMSG)
        Dim ack As Integer = formAckSet.get_ack_data(formAckSet.ACK_S10F3)
        Dim rtn As Integer
        Dim tinfo As CYVADOR.TTERM_INFO
        Dim rmsg As CYVADOR.DSHMSG = Nothing
        Dim ptr As IntPtr

        tinfo = New CYVADOR.TTERM_INFO
        rtn = CYVADOR.class_S10F3.DecodeS10F3(smsg, tinfo)
        If rtn = 0 Then
            disp_DshTMsg.disp_TTERM_INFO(tinfo)
            '----------------------------------
            ' for MCS Demo : WP Information
            '----------------------------------
            If DshWpInfo.wp_monitor IsNot Nothing Then
                ptr = Marshal.StringToCoTaskMemAnsi(tinfo.text)
                Call WinAPI.SendMessage(class_wp_ope.h_monitor, wm_msg.WM_term_msg, ptr, 0)
                ' Safe to free here because SendMessage has already returned from the monitor.
                Marshal.FreeCoTaskMem(ptr)
            End If
            '----------------------------------
        Else
            Call OutLog("  !! S10F3 decode error")
            ' Decode failure is reported only through the ack; the reply is still sent.
            ack = 1
        End If

        CYVADOR.class_S10F3.EncodeS10F4(rmsg, ack)
        rtn = CYVADOR.EngAPI.SendResponse(rmsg, trid)

    End Sub

End Class
