''' <summary>
''' S15F17 create or update recipe request proc. 
''' </summary>
''' <remarks></remarks>
Friend Class s15f17_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    ''' <summary>
    ''' Looks up the requested recipe in M_RCP and replies S15F18 with its body. A decode failure
    ''' gives error code 1, a missing recipe gives code 10, and both reply with rmack 1 and the
    ''' rcpid.
    ''' </summary>
    Public Shared Sub s15f17(ByVal trid As UInt32, ByRef smsg As CYVADOR.DSHMSG)
        Dim rmack As Integer = 0
        Dim rtn As Integer
        Dim err_info As CYVADOR.TRCP_ERR_INFO
        Dim err_param_num As Integer
        Dim rcp_data As CYVADOR.TRCP_S15F18_INFO
        Dim rcpid As String
        Dim rcp_info As CYVADOR.TRCP_INFO
        Dim rmsg As CYVADOR.DSHMSG = Nothing

        rtn = 0
        rcp_data = New CYVADOR.TRCP_S15F18_INFO
        rcp_info = New CYVADOR.TRCP_INFO
        err_info = New CYVADOR.TRCP_ERR_INFO
        rcpid = ""
        Dim total As Integer = 0
        err_param_num = 0

        ' Also returns total, which later becomes the reply's q_count.
        rtn = CYVADOR.class_S15F17.DecodeS15F17(smsg, rcpid, total)
        If rtn < 0 Then
            rmack = 1
            err_param_num = 1
        Else
            rtn = CYVADOR.EngAPI.M_RCP.get(rcpid, rcp_info)
            If rtn < 0 Then
                rmack = 1
                err_param_num = 10
            Else
                rmack = 0
                ' The body is copied into the reply structure only on a successful lookup.
                rcp_data.rcpbody = rcp_info.rcpbody
            End If
            rcp_info.Dispose()
        End If

        err_info.rmack = rmack
        If rmack <> 0 Then
            err_info.add_err(err_param_num, rcpid)
        End If
        ' Copies the status and error list into the reply structure that EncodeS15F18 reads.
        rcp_data.rmack = err_info.rmack
        rcp_data.err_count = err_info.err_count
        rcp_data.err_list = err_info.err_list
        ' A total of 0 is sent as 1; for example, a decoded total of 0 gives q_count 1 and a total
        ' of 3 gives 3.
        If total = 0 Then total = 1
        rcp_data.q_count = total

        CYVADOR.class_S15F17.EncodeS15F18(rmsg, rcp_data)

        ' Send response message
        rtn = CYVADOR.EngAPI.SendResponse(rmsg, trid)

        rcp_info.Dispose()
        rcp_data.Dispose()
    End Sub

End Class
