''' <summary>
''' S15F5 reqcipe name rename request proc. 
''' </summary>
''' <remarks></remarks>
Friend Class s15f5_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    ''' <summary>
    ''' Renames a recipe by reading it under rmnsspec, storing it again under rmnewns, and deleting
    ''' the old name only after the new store succeeds.
    ''' </summary>
    Public Shared Sub s15f5(ByVal trid As UInt32, ByRef smsg As CYVADOR.DSHMSG)
        Call OutLog("  S15F5 : Recipe Rename Request")
        Dim rtn As Integer
        Dim err_info As CYVADOR.TRCP_ERR_INFO
        Dim rinfo As CYVADOR.TRCP_RENAME_INFO
        Dim rDms As CYVADOR.DSHMSG = Nothing

        rtn = 0
        rinfo = New CYVADOR.TRCP_RENAME_INFO
        err_info = New CYVADOR.TRCP_ERR_INFO
        ' The default reply status comes from formAckSet and is kept unless one of the steps below
        ' fails.
        err_info.rmack = formAckSet.get_ack_data(formAckSet.ACK_S15F5)

        rtn = CYVADOR.class_S15F5.DecodeS15F5(smsg, rinfo)
        '
        ' エラー応答作成はここで設定してください
        '
        If rtn = 0 Then
            'get recipe
            Dim rcp_info As New CYVADOR.TRCP_INFO
            ' The steps are chained on rtn = 0, so the first failing step skips the rest and
            ' leaves its result in rtn.
            rtn = CYVADOR.EngAPI.M_RCP.get(rinfo.rmnsspec, rcp_info)
            If rtn = 0 Then
                rcp_info.rcpid = rinfo.rmnewns
                rtn = CYVADOR.EngAPI.M_RCP.set(rcp_info.rcpid, rcp_info)
                If rtn = 0 Then
                    ' The delete result is not assigned to rtn, so a failed delete still gives a
                    ' success reply.
                    CYVADOR.EngAPI.M_RCP.delete(rinfo.rmnsspec)
                End If
            End If
        End If

        ' A negative result from decode, get or set sets rmack to 1. For example, a missing source
        ' recipe makes get return a negative value and the reply carries "not found".
        If rtn < 0 Then
            err_info.rmack = 1
            ReDim err_info.err_list(0)
            err_info.err_list(0) = New CYVADOR.TERR_INFO

            err_info.err_list(0).errcode = 1 'Attribute Error
            err_info.err_list(0).errtext = "not found"
        End If
        CYVADOR.class_S15F5.EncodeS15F6(rDms, err_info)

        ' Send response message
        rtn = CYVADOR.EngAPI.SendResponse(rDms, trid)

        rinfo.clear()
        err_info.Dispose()
    End Sub
End Class
