' Answers an S7F29 Process Program Verification Send: the message is decoded for a PPID, and an
' S7F30 is sent back with ack 0 when decoding succeeds or 1 when decoding returns a negative
' index.
Imports CYVADOR

''' <summary>
''' secs msg S7F29 から S7F30
''' </summary>
Public Class class_S7F29_proc

    Private Shared Sub OutLog(str As String)
        formMain.fm.OutLog(str & vbLf)

    End Sub

    Public Shared Sub s7f29(trid As UInteger, ByRef smsg As DSHMSG)
        OutLog(" S7F29 : Process Program Verification Send - Rcvd ")

        Dim index As Integer
        Dim ack_code As Integer = 0

        ' decode s7f29
        Dim ppid As UInteger = 0
        Dim pp_info As New TPP_INFO()
        Dim rmsg As New DSHMSG()       ' response msg

        index = class_S7F29.DecodeS7F29(smsg, ppid)

        If index < 0 Then
            ack_code = 1
        End If

        class_S7F29.EncodeS7F30(rmsg, ack_code)

        ' s7f30 ack 返信
        EngAPI.SendResponse(rmsg, trid)

    End Sub

End Class
