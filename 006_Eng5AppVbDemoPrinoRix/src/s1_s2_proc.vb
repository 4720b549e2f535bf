''' <summary>
''' Handles S1F15. Offline is acknowledged with the code set on formAckSet, and the request body
''' is not read.
''' </summary>
Friend Class s1f15_proc
    Public Shared Sub s1f15(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        DshLog.log(" S1F15 : Offline Request" + ControlChars.Lf)

        Dim ret As Integer = 0
        Dim onst As Integer = formAckSet.get_ack_data(formAckSet.ACK_S1F15)
        Dim ackmsg As New CYVADOR.DSHMSG 'response message set 
        ret = CYVADOR.class_S1F15.EncodeS1F16(ackmsg, onst)

        '----- response message send -----
        ret = CYVADOR.EngAPI.SendResponse(ackmsg, trid)
    End Sub
End Class

''' <summary>
''' Handles S1F17. Online is acknowledged with the code set on formAckSet, and no local state is
''' changed here.
''' </summary>
Friend Class s1f17_proc
    Public Shared Sub s1f17(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        Dim ret As Integer = 0
        Dim onst As Integer = formAckSet.get_ack_data(formAckSet.ACK_S1F17)
        Dim ackmsg As New CYVADOR.DSHMSG 'response message set 
        ret = CYVADOR.class_S1F17.EncodeS1F18(ackmsg, onst)

        '----- response message send -----
        ret = CYVADOR.EngAPI.SendResponse(ackmsg, trid)
    End Sub
End Class

Friend Class s2f17_proc
    ''' <summary>
    ''' Replies with S2F18 without decoding the request; EncodeS2F18 is given only the reply
    ''' message.
    ''' </summary>
    Public Shared Sub s2f17(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        Dim ret As Integer = 0
        Dim ackmsg As New CYVADOR.DSHMSG 'response message set 
        ret = CYVADOR.class_S2F17.EncodeS2F18(ackmsg)

        '----- response message send -----
        ret = CYVADOR.EngAPI.SendResponse(ackmsg, trid)
    End Sub
End Class

Friend Class s2f23_proc
    Public Shared Sub s2f23(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        DshLog.log(" S2F23 : Trace Condition Received***" + ControlChars.Lf)
        Dim ret As Integer = 0
        Dim ackmsg As New CYVADOR.DSHMSG 'response message set 

        ' The code set on formAckSet. It becomes 1 when decode, store or enable returns a
        ' negative value.
        Dim ackc7 As Integer = formAckSet.get_ack_data(formAckSet.ACK_S2F23)
        '--- decode condition info ---
        Dim tinfo As New CYVADOR.TTRACE_INFO
        ret = CYVADOR.class_S2F23.DecodeS2F23(smsg, tinfo)
        ' Store runs only when decode returns 0, and enable only when store returns 0, so the
        ' trace is enabled under the id it was stored with. A positive return skips the later
        ' steps without touching ackc7.
        If ret = 0 Then
            ret = CYVADOR.EngAPI.M_TRACE.set(tinfo.trid, tinfo)
            If ret = 0 Then
                ret = CYVADOR.EngAPI.M_TRACE.enable(tinfo.trid)
            End If
        End If

        If ret < 0 Then
            ackc7 = 1
        End If

        ret = CYVADOR.class_S2F23.EncodeS2F24(ackmsg, ackc7)

        ret = CYVADOR.EngAPI.SendResponse(ackmsg, trid)
        tinfo.clear()
    End Sub
End Class

Friend Class s2f41_proc
#Region "log"
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + ControlChars.Lf)
    End Sub
#End Region
    Public Shared Sub s2f41(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        OutLog(" S2F41 : Remote Host Command Received")

        Dim ret As Integer = 0
        Dim rc_ack As Integer
        Dim rc_info As CYVADOR.TRCMD_INFO
        Dim err_cnt As Integer
        Dim rc_err_info As CYVADOR.TRCMD_ERR_INFO

        '--- for response message ---
        Dim ackmsg As New CYVADOR.DSHMSG
        '------------------------------
        ret = 0
        err_cnt = 0
        rc_info = New CYVADOR.TRCMD_INFO
        rc_err_info = New CYVADOR.TRCMD_ERR_INFO

        '--- decode ---
        ret = CYVADOR.class_S2F41.DecodeS2F41(smsg, rc_info)
        ' Decode failure gives ack 1 with one error entry. A nonzero form code is turned into 3
        ' with three entries; for example, form code 5 gives hc_ack 3 and entries numbered 1, 2
        ' and 3. A zero form code adds no entries.
        If ret < 0 Then
            err_cnt = 1
            rc_ack = 1
        Else
            disp_rc_info.disp_TRCMD_INFO(rc_info)
            rc_ack = formAckSet.get_ack_data(formAckSet.ACK_S2F41)
            If rc_ack <> 0 Then
                err_cnt = 3
                rc_ack = 3   ' error
            End If
        End If
        rc_info.clear()

        '--- set for response ---
        rc_err_info.hc_ack = rc_ack
        If rc_ack <> 0 Then
            Dim i As Integer
            For i = 0 To err_cnt - 1
                Dim name As String = "?????"
                OutLog(" s2f41 count=" + rc_err_info.err_count.ToString())
                ' Each entry is named "?????" unless rc_err_info.err_count already exceeds the
                ' loop index; in that case the name at that index of rc_info.list is used.
                If rc_err_info.err_count > i Then
                    name = rc_info.list(i).name
                End If
                ' i + 1 numbers the entries from 1.
                rc_err_info.add_err(name, i + 1)
            Next
        End If
        CYVADOR.class_S2F41.EncodeS2F42(ackmsg, rc_err_info)

        '--- response message send ---
        ret = CYVADOR.EngAPI.SendResponse(ackmsg, trid)
        rc_info.Dispose()
        rc_err_info.Dispose()
    End Sub
End Class

''' <summary>
''' Handles S2F43 (reset spooling). The spool table is rebuilt from the stream and function list in
''' the request, and put back as it was when the request is refused.
''' </summary>
Friend Class s2f43_proc
#Region "log"
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + ControlChars.Lf)
    End Sub
#End Region
    Public Shared Sub s2f43(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        OutLog("  S2F43 Reset Stream and Function(Spooling)")

        Dim ret As Integer
        Dim rsp_ack As Integer
        Dim err_info As CYVADOR.TSPOOL_ERR_INFO
        Dim spool_info As CYVADOR.TSPOOL_INFO
        Dim stream As Integer
        Dim func As Integer

        '--- for response message ---
        Dim ackmsg As New CYVADOR.DSHMSG
        '------------------------------
        rsp_ack = 0
        ret = 0
        spool_info = New CYVADOR.TSPOOL_INFO
        err_info = New CYVADOR.TSPOOL_ERR_INFO(0)

        '--- decode ---
        ret = CYVADOR.class_S2F43.DecodeS2F43(smsg, spool_info)

        ' The spool table is touched only when decode returns 0; otherwise the reply carries the
        ' initial error info.
        If ret = 0 Then
            ' The table is emptied before the new list is checked. A rejected request puts back
            ' the table it found (clear gives the table a new stream array).
            Dim old_list As CYVADOR.TSTRE_INFO() = CYVADOR.EngAPI.M_SPOOL.spool_tab.stre_list
            Dim old_count As Integer = CYVADOR.EngAPI.M_SPOOL.spool_tab.s_count
            CYVADOR.EngAPI.M_SPOOL.clear()
            Dim i As Integer = 0
            ' With s_count 0 the loop never runs, so the table is left empty and rsack is not
            ' assigned.
            While i < spool_info.s_count

                stream = spool_info.stre_list(i).stream
                ' A stream with no functions is not checked and keeps whatever rsp_ack the
                ' previous stream left.
                If spool_info.stre_list(i).f_count > 0 Then
                    Dim j As Integer
                    For j = 0 To spool_info.stre_list(i).f_count - 1
                        func = spool_info.stre_list(i).func_list(j)
                        ' The first rejected pair marks its stream, records the pair and stops.
                        ' For example, stream 5 function 2 gives set_strack(5, 1), add_err(5, 2)
                        ' and rsp_ack 1; the loop then exits and the old table is restored.
                        ret = check_spool_SF(stream, func)
                        If ret < 0 Then
                            err_info.set_strack(stream, 1)
                            err_info.add_err(stream, func)
                            rsp_ack = 1
                            Exit For
                        End If
                        disp_spool.disp_DshSpool(spool_info)
                        ' rsp_ack is re-read from the form after every accepted pair. A nonzero
                        ' form code therefore lets all of the current stream's functions be added,
                        ' then ends the loop, and the table is restored as for a rejection.
                        rsp_ack = formAckSet.get_ack_data(formAckSet.ACK_S2F43)
                        ret = CYVADOR.EngAPI.M_SPOOL.spool_tab.add_spool_SF(stream, spool_info.stre_list(i).func_list(j))
                    Next
                End If

                err_info.rsack = rsp_ack
                If rsp_ack <> 0 Then
                    Exit While
                End If
                i = i + 1
            End While
            ' Restoring assigns the saved array and count back, so the entries added during this
            ' request are dropped along with the new array.
            If rsp_ack <> 0 Then
                CYVADOR.EngAPI.M_SPOOL.spool_tab.stre_list = old_list
                CYVADOR.EngAPI.M_SPOOL.spool_tab.s_count = old_count
            End If
        End If

        CYVADOR.class_S2F43.EncodeS2F44(ackmsg, err_info)

        '--- response message send ---
        ret = CYVADOR.EngAPI.SendResponse(ackmsg, trid)
    End Sub
    ''' <summary>
    ''' Returns 0 only for stream 5 function 1 and stream 6 function 11, and -1 for anything else.
    ''' For example, (6, 1) passes the stream test but matches neither pair, while (7, 1) fails at
    ''' the first test.
    ''' </summary>
    Public Shared Function check_spool_SF(ByVal s As Integer, ByVal f As Integer) As Integer
        If s = 5 OrElse s = 6 Then
        Else
            Return -1
        End If
        If s = 5 AndAlso f = 1 Then
            Return 0
        End If
        If s = 6 AndAlso f = 11 Then
            Return 0
        End If
        Return -1
    End Function

End Class

Friend Class s2f45_proc
#Region "log"
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + ControlChars.Lf)
    End Sub
#End Region
    Public Shared Sub s2f45(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        OutLog("s2f45 : Define Variable Limit Attribute")

        Dim ret As Integer
        Dim rsp_ack As Integer
        Dim err_list As CYVADOR.TLIMIT_ERR_LIST
        Dim limit_id_err_info As CYVADOR.TLIMIT_INFO
        Dim d_limit_list As CYVADOR.TLIMIT_LIST
        Dim lv_ack As Integer
        Dim vid As UInteger
        Dim id_tmp As CYVADOR.TLIMIT_ID_INFO

        '--- for response message ---
        Dim ackmsg As New CYVADOR.DSHMSG
        Dim v_info As New CYVADOR.TV_INFO
        '------------------------------
        rsp_ack = 0
        ret = 0
        d_limit_list = New CYVADOR.TLIMIT_LIST
        err_list = New CYVADOR.TLIMIT_ERR_LIST
        limit_id_err_info = New CYVADOR.TLIMIT_INFO
        ' vid starts at all ones and lv_ack at 1, so a decode failure reports that vid with lvack
        ' 1.
        vid = &HFFFFFFFFUI
        lv_ack = 1

        '--- decode ---
        ret = CYVADOR.class_S2F45.DecodeS2F45(smsg, d_limit_list)

        If ret < 0 Then
            OutLog("  !! S2F45 decode error")
            rsp_ack = 1
        Else
            disp_limit_info.disp_TLIMIT_LIST(d_limit_list)
            ' An empty variable list clears the limits of every EC, SV and DV instead of defining
            ' any.
            If d_limit_list.vid_count = 0 Then	'''' Cllear All Limit ID ''''
                clear_all_vid_limit()
            Else
                Dim i As Integer
                For i = 0 To d_limit_list.vid_count - 1
                    vid = d_limit_list.limit_list(i).vid
                    ret = CYVADOR.class_V.get(vid, v_info)
                    ' A vid that class_V cannot find gives lvack 1, a format rejected by
                    ' check_limit_v_format gives 2, and a failed add_limitid gives 4. Each case
                    ' stops at the first failing vid, and vids stored before it keep their new
                    ' limits.
                    If ret < 0 Then
                        rsp_ack = 1
                        lv_ack = 1
                        Exit For
                    End If
                    ret = check_limit_v_format(v_info.format)
                    If ret < 0 Then
                        rsp_ack = 1
                        lv_ack = 2
                        Exit For
                    End If
                    ' A new TLIMIT_INFO replaces the variable's limit, so the limit ids in the
                    ' request replace any defined before.
                    v_info.limit = New CYVADOR.TLIMIT_INFO(vid)
                    Dim j As Integer
                    For j = 0 To d_limit_list.limit_list(i).limitid_count - 1
                        id_tmp = d_limit_list.limit_list(i).limitid_list(j)
                        ret = v_info.limit.add_limitid(id_tmp.limit_id, id_tmp.upperdb, id_tmp.lowerdb)
                        If ret < 0 Then
                            id_tmp.Dispose()
                            rsp_ack = 1
                            lv_ack = 4
                            Exit For
                        End If
                    Next
                    ' Needed because Exit For in the inner loop leaves only that loop.
                    If rsp_ack <> 0 Then
                        Exit For
                    End If
                    ' The variable is stored only after all its limit ids were added.
                    ret = CYVADOR.class_V.set(vid, v_info)
                Next
            End If
            v_info.Dispose()
            If rsp_ack = 0 Then
                ' The form code is used only when every vid was stored. For example, two vids
                ' stored with form code 2 give vlaack 2 and one entry with the second vid and
                ' lvack 1.
                rsp_ack = CShort(formAckSet.get_ack_data(formAckSet.ACK_S2F45))
            End If
            ' vlaack is assigned only on decode success.
            err_list.vlaack = rsp_ack
        End If

        ' Exactly one entry is written for any nonzero ack, carrying the last vid read and the
        ' lv_ack of its outcome.
        If rsp_ack <> 0 Then
            err_list.err_count = 1
            ReDim err_list.limit_list(0)
            err_list.limit_list(0) = New CYVADOR.TLIMIT_ERR_INFO
            err_list.limit_list(0).vid = vid
            err_list.limit_list(0).lvack = lv_ack
        End If

        disp_limit_info.disp_TLIMIT_ERR_LIST(err_list)
        CYVADOR.class_S2F45.EncodeS2F46(ackmsg, err_list)

        '--- response message send ---
        ret = CYVADOR.EngAPI.SendResponse(ackmsg, trid)

        d_limit_list.Dispose()
        err_list.clear()
    End Sub
    Public Shared Sub clear_all_vid_limit()
        Dim i As Integer
        ' Each array holds max_count ids of its kind, and every slot is passed to del_limit_info,
        ' EC first, then SV, then DV.
        Dim eclist(CYVADOR.EngAPI.M_EC.max_count - 1) As UInteger
        Dim svlist(CYVADOR.EngAPI.M_SV.max_count - 1) As UInteger
        Dim dvlist(CYVADOR.EngAPI.M_DV.max_count - 1) As UInteger

        CYVADOR.EngAPI.M_EC.get_id_list(eclist, CYVADOR.EngAPI.M_EC.max_count)
        i = 0
        While i < CYVADOR.EngAPI.M_EC.max_count
            CYVADOR.class_V.del_limit_info(eclist(i))
            i += 1
        End While

        CYVADOR.EngAPI.M_SV.get_id_list(svlist, CYVADOR.EngAPI.M_SV.max_count)
        i = 0
        While i < CYVADOR.EngAPI.M_SV.max_count
            CYVADOR.class_V.del_limit_info(svlist(i))
            i += 1
        End While

        CYVADOR.EngAPI.M_DV.get_id_list(dvlist, CYVADOR.EngAPI.M_DV.max_count)
        i = 0
        While i < CYVADOR.EngAPI.M_DV.max_count
            CYVADOR.class_V.del_limit_info(dvlist(i))
            i += 1
        End While
    End Sub

    ''' <summary>
    ''' Formats 0, 9, 16 and 17 give -1; any other format gives 0.
    ''' </summary>
    Private Shared Function check_limit_v_format(ByVal format As Integer) As Integer
        Select Case format
            Case 0, 16, 17, 9
                Return -1
        End Select
        Return 0
    End Function
End Class

Friend Class s2f49_proc
#Region "log"
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + ControlChars.Lf)
    End Sub
#End Region
    Public Shared Sub s2f49(ByVal trid As UInteger, ByRef smsg As CYVADOR.DSHMSG)
        OutLog("  S2F49 : Enhanced Remote Command Received")

        Dim ret As Integer
        Dim rsp_ack As Integer
        Dim rc_info As CYVADOR.TERCMD_INFO
        Dim rc_err_info As CYVADOR.TRCMD_ERR_INFO

        '--- for response message ---
        Dim ackmsg As New CYVADOR.DSHMSG
        '------------------------------

        rsp_ack = 0
        ret = 0
        rc_info = New CYVADOR.TERCMD_INFO
        rc_err_info = New CYVADOR.TRCMD_ERR_INFO

        '--- decode ---
        ret = CYVADOR.class_S2F49.DecodeS2F49(smsg, rc_info)

        If ret < 0 Then
            OutLog("          decode error")
            ' Decode failure gives hc_ack 3; otherwise the form's S2F49 code is sent. No error
            ' entries are added in either case.
            rsp_ack = 3
        Else
            disp_erc_info.disp_TERCMD_INFO(rc_info)
            rsp_ack = formAckSet.get_ack_data(formAckSet.ACK_S2F49)
        End If

        '--- set for response ---
        rc_err_info.hc_ack = rsp_ack
        rc_info.clear()
        ret = CYVADOR.class_S2F49.EncodeS2F50(ackmsg, rc_err_info)

        '--- response message send ---
        ret = CYVADOR.EngAPI.SendResponse(ackmsg, trid)
        rc_info.Dispose()
        rc_err_info.Dispose()
    End Sub
End Class
