' Handles a host S10F1 terminal request. It decodes the terminal text, shows it, and passes it to
' the monitor window when one is open. It then replies S10F2 with ack 0, or 1 if decoding failed.
' rsp_mode chooses between the library encoder and a reply built by hand as a single binary item.
Imports System.Runtime.InteropServices

''' <summary>
''' S10F1 Terminal Request Proc. 
''' </summary>
''' <remarks></remarks>
Friend Class s10f1_proc

    ''' <summary>
    ''' 0 selects EncodeS10F2 and any other value selects the hand-built reply; this class sets it
    ''' only here, to 1.
    ''' </summary>
    Private Shared rsp_mode As Integer = 1

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    Public Shared Sub s10f1(ByVal trid As UInt32, ByRef smsg As CYVADOR.DSHMSG)
        Dim ack As Integer = 0
        Dim rtn As Integer
        Dim tinfo As CYVADOR.TTERM_INFO
        Dim rmsg As CYVADOR.DSHMSG = Nothing
        Dim ptr As IntPtr

        tinfo = New CYVADOR.TTERM_INFO
        ' Only a return of 0 counts as success; any other value sets ack to 1 and skips the
        ' display.
        rtn = CYVADOR.class_S10F1.DecodeS10F1(smsg, tinfo)
        If rtn = 0 Then
            disp_DshTMsg.disp_TTERM_INFO(tinfo)
            '----------------------------------
            ' for MCS Demo : WP Information
            '----------------------------------
            If DshWpInfo.wp_monitor IsNot Nothing Then
                ' The ANSI copy can be freed straight after the call because SendMessage returns
                ' only after the window has processed the message.
                ptr = Marshal.StringToCoTaskMemAnsi(tinfo.text)
                Call WinAPI.SendMessage(class_wp_ope.h_monitor, wm_msg.WM_term_msg, ptr, 0)
                Marshal.FreeCoTaskMem(ptr)
            End If
            '----------------------------------
        Else
            Call OutLog("  !! S10F1 decode error")
            ack = 1
        End If

        If rsp_mode = 0 Then
            CYVADOR.class_S10F1.EncodeS10F2(rmsg, ack)
            rtn = CYVADOR.EngAPI.SendResponse(rmsg, trid)

        Else
            '-------------------------------------------------------------------------------
            ' for other vendor only
            '-------------------------------------------------------------------------------
            rmsg.stream = 10
            ' Function 2 is the reply to F1, and a W-bit of 0 means no further reply is expected.
            rmsg.function = 2
            rmsg.wbit = 0
            '
            Dim lgt As Integer = 128
            ' 128 bytes is enough room for the one one-byte binary item put below.
            Dim buff As IntPtr = Marshal.AllocCoTaskMem(lgt)
            rmsg.buffer = buff
            rmsg.length = lgt
            Call CYVADOR.HSMS.D_InitItemPut(rmsg)
            ' Writes ack as a single binary value, the whole S10F2 body.
            Call CYVADOR.HSMS.D_PutItem(rmsg, CYVADOR.HSMS.ICODE_B, ack, 1)

            ' Send response message
            rtn = CYVADOR.EngAPI.SendResponse(rmsg, trid)

        End If
    End Sub

End Class
