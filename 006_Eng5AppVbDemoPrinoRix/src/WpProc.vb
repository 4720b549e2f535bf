' Runs one work-piece processing cycle on a worker thread as a state machine whose state is stored
' in DshWpInfo and read back at the top of every pass. start_proc picks the loop. When fm.get_side
' is 0 it runs the host loop, which sends S15F13, S16F11, S14F9 and S14F11 itself and moves on as
' S6F11 notifications arrive. Otherwise it runs the equipment loop, which reacts to incoming
' S15F13, S16F11, S14F9 and S14F11 requests and reports each step with S6F11 events. Both loops
' block on trigEvent, then call wp_func.wait_msg with abort_flag, msg_queue and qmsg, unless the
' previous step set immed to run the next state at once. Progress goes into EngAPI.M_SV values and
' to the monitor window via SendMessage, and a finished cycle posts REQ_UNLOAD, the code
' WpUnload's state 102 waits for.
Imports CyvaDor5x

Public Class WpProc

    Dim fm As formMain
    ''' <summary>
    ''' Shared handle of the main form, taken again in start_proc. Lamp messages go to this window.
    ''' </summary>
    Private Shared h_main As IntPtr
    Public eqid As Integer = 0

    ''' <summary>
    ''' Shared, so it reflects whichever instance ran last. It is 1 while a loop runs and is reset
    ''' to 0 only when the loop leaves its While normally.
    ''' </summary>
    Public Shared active_flag As Integer
    Dim car_class As CYVADOR.TCAR_INFO
    Dim carid As String
    Dim rcpid As String
    Dim prjid As String
    Dim prj_state As String
    Dim cjid As String
    Dim cj_state As Integer
    Dim load_car_access_status As Integer

    Dim wp_info As DshWpInfo
    ''' <summary>
    ''' The loops block on this before every message read. As an AutoResetEvent, one Set releases
    ''' one WaitOne and then resets itself.
    ''' </summary>
    Public trigEvent As System.Threading.AutoResetEvent
    Public Shared h_monitor As IntPtr
    Dim thread As Threading.Thread

    ''' <summary>
    ''' Local copy of the state. The value that drives the loops is the one kept in DshWpInfo,
    ''' written by set_state and read by get_proc_state.
    ''' </summary>
    Public state As Integer = 0
    ''' <summary>
    ''' Any non-zero value ends the loop, either at the While test or right after a message wait. It
    ''' is also handed to wp_func.wait_msg.
    ''' </summary>
    Public abort_flag As Integer = 0
    ''' <summary>
    ''' Defaults to 1 and is replaced by DshWpInfo.get_port when a cycle starts. It is sent as
    ''' lParam with the dock texts and the WM_dir message.
    ''' </summary>
    Public port As Integer = 1

    ''' <summary>
    ''' Non-generic Queue with an initial capacity of 16. It is passed to wp_func.wait_msg together
    ''' with qmsg.
    ''' </summary>
    Public msg_queue As New Queue(16)
    ''' <summary>
    ''' Holds the last message read. A pass run through immed does not read a new one, so code
    ''' checks in that pass see the previous message again.
    ''' </summary>
    Public qmsg As DshWpInfo.DSH_WP_MSG
    Dim rsp_s15f13 As New CYVADOR.TRCP_ERR_INFO
    Private Shared s16f11_rsp As CYVADOR.TPRJ_ERR_INFO
    Private Shared s14f9_rsp As CYVADOR.TOBJ_S14_ERR_INFO
    Private Shared s14f11_rsp As CYVADOR.TOBJ_S14_ERR_INFO
    Public Shared activated As Boolean = False
    ''' <summary>
    ''' Sets state 0 in DshWpInfo and registers this instance as DshWpInfo.wp_proc. Because h_main
    ''' is shared, every new instance overwrites it.
    ''' </summary>
    Public Sub New()
        Call set_state(0)
        fm = formMain.fm
        h_main = fm.Handle
        trigEvent = New System.Threading.AutoResetEvent(False)
        wp_info = New DshWpInfo
        qmsg = New DshWpInfo.DSH_WP_MSG
        DshWpInfo.wp_proc = Me
    End Sub
    ''' <summary>
    ''' Writes both copies of the state. Each loop reloads the DshWpInfo copy on every pass, so a
    ''' state set here or elsewhere takes effect on the next pass.
    ''' </summary>
    Private Sub set_state(ByVal st As Integer)
        state = st
        Call DshWpInfo.set_proc_state(st)

    End Sub
    ''' <summary>
    ''' Must run before stop_proc, which uses the thread created here. The state is set to
    ''' SOPE_WAIT_FOR_RCP before the thread starts, so the first message is read in that state.
    ''' </summary>
    Public Sub start_proc()
        eqid = DshWpInfo.eqid
        h_main = fm.Handle
        h_monitor = DshWpInfo.get_monitor_handle
        Call set_state(DshWpInfo.SOPE_WAIT_FOR_RCP)
        If fm.get_side = 0 Then
            thread = New System.Threading.Thread(AddressOf HOST_proc_thread)
        Else
            thread = New System.Threading.Thread(AddressOf EQ_proc_thread)
        End If
        thread.Start()

    End Sub
    ''' <summary>
    ''' Thread.Abort throws ThreadAbortException inside the loop, so the final active_flag = 0 is
    ''' not reached on this path.
    ''' </summary>
    Public Sub stop_proc()
        thread.Abort()
    End Sub
    Public Sub set_carid(ByVal cid As String)
        carid = cid
    End Sub
    ''' <summary>
    ''' Only raises the flag. A loop blocked in WaitOne notices it only after the event is next
    ''' signalled.
    ''' </summary>
    Public Sub set_abort_flag()
        abort_flag = 1
    End Sub
    ''' <summary>
    ''' Setting the event as well lets a pending WaitOne return, so the raised flag is seen without
    ''' waiting for another message.
    ''' </summary>
    Private Sub error_abort(ByVal err_str As String)
        Call OutLog(err_str)
        abort_flag = 1
        trigEvent.Set()
    End Sub
#Region "EQ_proc_thread"
    ''' <summary>
    ''' Equipment-side loop: the host's requests advance it, and it reports each step with S6F11
    ''' events. Any failed event ends the thread through error_abort.
    ''' </summary>
    Private Sub EQ_proc_thread()
        active_flag = 1
        Dim ret As Integer = 0
        state = DshWpInfo.SOPE_WAIT_FOR_RCP
        ' When immed is 1, the next pass sleeps 100 ms instead of waiting for a message and reuses
        ' the current qmsg.
        Dim immed As Integer = 0    '処理の即時実行フラグ1:immed exec=0
        car_class = New CYVADOR.TCAR_INFO

        While abort_flag = 0
            '-------- wait msg
            If immed = 0 Then
                trigEvent.WaitOne()
                ret = wp_func.wait_msg(abort_flag, msg_queue, qmsg)
                ' Tested again here because the flag may have been raised while this thread sat in
                ' WaitOne.
                If abort_flag <> 0 Then
                    Exit While
                End If
            Else
                Threading.Thread.Sleep(100)
            End If

            immed = 0
            ' Reloaded from DshWpInfo, so a state stored there by other code overrides the local
            ' copy.
            state = DshWpInfo.get_proc_state
            Select Case state

                '-------------------------------------------- prj wait
                Case DshWpInfo.SOPE_WAIT_FOR_RCP
                    ' Only an S15F13 request starts a cycle. Any other code leaves the state
                    ' unchanged and the loop waits again.
                    If qmsg.code = DshWpInfo.REQ_MSG_S15F13 Then
                        Call WinAPI.SendMessage(h_main, wm_msg.WM_proc_lamp, 1, 0)  'run load
                        port = DshWpInfo.get_port
                        carid = DshWpInfo.get_carid
                        Call Me.send_monitor_pt_dock("", "", carid)
                        rcpid = DshWpInfo.get_rcpid
                        ' Stores the recipe id in SV 8226 before the state moves on to the
                        ' process-job wait.
                        Call CYVADOR.EngAPI.M_SV.set_value(8226UI, rcpid)
                        Call Me.send_monitor_msg(wm_msg.WM_rcpid, rcpid)
                        Call Me.set_state(DshWpInfo.SOPE_WAIT_FOR_PRJ)
                    End If
                '-------------------------------------------- prj ready
                Case DshWpInfo.SOPE_WAIT_FOR_PRJ
                    If qmsg.code = DshWpInfo.REQ_MSG_S16F11 Then
                        prjid = DshWpInfo.get_prjid
                        Call CYVADOR.EngAPI.M_SV.set_value(CYVADOR.DSHCONST.SVID_CURR_RECIPE_PRJID, prjid)
                        Call Me.send_monitor_msg(wm_msg.WM_prjid, prjid)
                        prj_state = "PRJOBPOOLED"

                        Call CYVADOR.EngAPI.M_SV.set_value(8228UI, prj_state)
                        ' The state moves on before the event goes out: the host's S14F9 may
                        ' come before the S6F12, and s14f9_proc takes it only in state 10.
                        Call Me.set_state(DshWpInfo.SOPE_WAIT_FOR_CJ)
                        '============== CE_PrJobPooled
                        ret = Me.send_s6f11_wait(15801UI)
                        ' error_abort raises abort_flag, so the While test ends the thread after
                        ' Exit Select.
                        If ret <> 0 Then
                            Call Me.error_abort("S6F11 send error CEID = CE_PrJobPooled")
                            Exit Select
                        End If
                        Call Me.disp_state(" Process Job Ready, ﾎｽﾄ Control Job待ち")
                    End If
                '-------------------------------------------- wait cj seup
                Case DshWpInfo.SOPE_WAIT_FOR_CJ
                    ' Only S14F9 moves this state on; other codes are ignored.
                    If qmsg.code = DshWpInfo.REQ_MSG_S14F9 Then
                        cjid = DshWpInfo.get_cjid
                        Call CYVADOR.EngAPI.M_CJ.set_state(cjid, sim_const.ST_CJ_Queued)
                        Call CYVADOR.EngAPI.M_SV.set_value(8229UI, cjid)
                        Call Me.send_monitor_msg(wm_msg.WM_cjid, cjid)
                        ' Writes whatever cj_state holds now: 0 on the first cycle, and
                        ' ST_CJ_Queued after a cycle has passed the delete step.
                        Call CYVADOR.EngAPI.M_SV.set_value(8230UI, cj_state)
                        '============== CE_CJobSelected
                        ret = Me.send_s6f11_wait(15809UI)
                        If ret <> 0 Then
                            Call Me.error_abort("S6F11 send error CEID = CE_CJobSelected")
                            Exit Select
                        End If
                        Call Me.set_state(DshWpInfo.SOPE_CJ_READY)
                        ' Lets SOPE_CJ_READY run on the next pass without another message.
                        immed = 1
                    End If

                '-------------------------------------------- cj ready
                Case DshWpInfo.SOPE_CJ_READY
                    ' This state ignores qmsg and moves straight to SOPE_WAIT_FOR_PROC_START, so
                    ' on this side processing starts without a host trigger.
                    Call Me.disp_state(" Control Job Ready, 処理開始待ち")
                    Call Me.set_state(DshWpInfo.SOPE_WAIT_FOR_PROC_START)
                    Threading.Thread.Sleep(100)
                    immed = 1

                '------------------------------------------- finish cj
                Case DshWpInfo.SOPE_WAIT_FOR_PROC_START
                    ' Five events go out in a fixed order, and SV 8228 is changed before the event
                    ' that reports it. The first failure stops the thread, and the later events
                    ' are never sent.
                    Call Me.send_monitor_msg(wm_msg.WM_btnProcStart, 0)
                    cj_state = sim_const.ST_CJ_Executing
                    Call CYVADOR.EngAPI.M_SV.set_value(8230UI, cj_state)
                    Call Me.disp_state(" 処理中, 処理終了待ち")
                    ret = Me.send_s6f11_wait(15810UI)  '============== CE_ExecBegan
                    If ret <> 0 Then
                        Call Me.error_abort("S6F11 send error CEID = CE_ExecBegan")
                        Exit Select
                    End If
                    prj_state = "SETTINGUP"
                    Call CYVADOR.EngAPI.M_SV.set_value(8228UI, prj_state)
                    ret = Me.send_s6f11_wait(15811UI)  '============== CE_PrJobSetup
                    If ret <> 0 Then
                        Call Me.error_abort("S6F11 send error CEID = CE_PrJobSetup")
                        Exit Select
                    End If
                    ret = Me.send_s6f11_wait(15812UI)  '============== CE_CarInAccess
                    If ret <> 0 Then
                        Call Me.error_abort("S6F11 send error CEID = CE_CarInAccess")
                        Exit Select
                    End If
                    ret = Me.send_s6f11_wait(15814UI)  '============== CE_SubstInProcess
                    If ret <> 0 Then
                        Call Me.error_abort("S6F11 send error CEID = CE_SubstInProcess")
                        Exit Select
                    End If
                    prj_state = "PROCESSING"
                    Call CYVADOR.EngAPI.M_SV.set_value(8228UI, prj_state)
                    ret = Me.send_s6f11_wait(15815UI)  '============== CE_PrJobProcessing
                    If ret <> 0 Then
                        Call Me.error_abort("S6F11 send error CEID = CE_PrJobProcessing")
                        Exit Select
                    End If
                    ' The only delay between the start group and the end group of events on this
                    ' side.
                    System.Threading.Thread.Sleep(1000)
                    Call Me.set_state(DshWpInfo.SOPE_WAIT_FOR_PROC_END)
                    Call Me.disp_state(" 処理終了")
                    immed = 1

                Case DshWpInfo.SOPE_WAIT_FOR_PROC_END
                    Call Me.send_monitor_msg(wm_msg.WM_btnProcEnd, 0)
                    ' wParam 2 is the same value the host loop sends at process end. WpUnload
                    ' sends 0 when the carrier leaves.
                    Call WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 2, port)
                    load_car_access_status = 2
                    Call CYVADOR.EngAPI.M_SV.set_value(8221UI, load_car_access_status)

                    ' End events follow the same pattern: each prj_state value is stored in SV
                    ' 8228 before the event that follows it.
                    ret = Me.send_s6f11_wait(15816UI) '============== CE_SubstProcessingComplete
                    If ret <> 0 Then
                        Call Me.error_abort("S6F11 send error CEID = CE_SubstProcessingComplete")
                        Exit Select
                    End If
                    prj_state = "PROCCOMPLETE"
                    Call CYVADOR.EngAPI.M_SV.set_value(8228UI, prj_state)
                    ret = Me.send_s6f11_wait(15817UI) '============== CE_ProcessingComplete
                    If ret <> 0 Then
                        Call Me.error_abort("S6F11 send error CEID = CE_ProcessingComplete")
                        Exit Select
                    End If
                    prj_state = "PRJOBCOMPLETE"
                    Call CYVADOR.EngAPI.M_SV.set_value(8228UI, prj_state)
                    ret = Me.send_s6f11_wait(15825UI) '============== CE_PrJobComplete
                    If ret <> 0 Then
                        Call Me.error_abort("S6F11 send error CEID = CE_PrJobComplete")
                        Exit Select
                    End If
                    ' SOPE_PRJ_COMPLETE only forwards to SOPE_CJ_COMPLETE, again through immed, so
                    ' one pass completes both jobs.
                    Call Me.set_state(DshWpInfo.SOPE_PRJ_COMPLETE)
                    Call Me.disp_state(" PRJ COMPLETE")
                    immed = 1


                Case DshWpInfo.SOPE_PRJ_COMPLETE
                    Call Me.set_state(DshWpInfo.SOPE_CJ_COMPLETE)
                    immed = 1

                Case DshWpInfo.SOPE_CJ_COMPLETE
                    cj_state = sim_const.ST_CJ_Completed
                    Call CYVADOR.EngAPI.M_SV.set_value(8230UI, cj_state)
                    Call CYVADOR.EngAPI.M_CJ.set_state(cjid, cj_state)
                    ' No immed here, so state 16 waits for a real message. Any code other than
                    ' 3595 leaves the state at 16. It is set before the event, as state 10 is.
                    Call Me.set_state(DshWpInfo.SOPE_WAIT_FOR_CJ_DELETE)
                    ret = Me.send_s6f11_wait(15826UI) '============== CE_CJobComplete
                    If ret <> 0 Then
                        Call Me.error_abort("S6F11 send error CEID = CE_CJobComplete")
                        Exit Select
                    End If
                    Call Me.disp_state(" CJ COMPLETE, ﾎｽﾄ CJ削除要求待ち")
                '----------------------------------------------------------- id=16
                Case DshWpInfo.SOPE_WAIT_FOR_CJ_DELETE
                    Select Case qmsg.code
                        Case DshWpInfo.REQ_MSG_S14F11
                            ' The job is deleted and then marked Queued under the same cjid.
                            ' cj_state is reset so the next cycle's SV 8230 write reports Queued.
                            Call CYVADOR.EngAPI.M_CJ.delete(cjid)
                            cj_state = sim_const.ST_CJ_Queued
                            Call CYVADOR.EngAPI.M_CJ.set_state(cjid, cj_state)
                            ret = Me.send_s6f11_wait(15827UI) '============== CE_CJobDeleted
                            If ret <> 0 Then
                                Call Me.error_abort("S6F11 send error CEID = CE_CJobDeleted")
                                ' Exit Select leaves only the inner Select. Nothing follows it in
                                ' the outer case, so the effect is the same as leaving both.
                                Exit Select
                            End If

                            Call WinAPI.SendMessage(h_main, wm_msg.WM_proc_lamp, 0, 0)  'N down

                            ' Hands the carrier to the unload thread and returns to the recipe
                            ' wait, so the next S15F13 can start another cycle.
                            Call DshWpInfo.send_wp_msg(DshWpInfo.ATTR_UNLOAD, DshWpInfo.REQ_UNLOAD, 0, 0, Nothing, Nothing)
                            Call Me.disp_state(" CJ 削除完了, FOUP閉待ち")
                            Call Me.set_state(DshWpInfo.SOPE_WAIT_FOR_RCP)
                    End Select
            End Select


        End While

        ' Reached only when the While ends, after an abort flag, not after Thread.Abort.
        active_flag = 0
    End Sub
#End Region
#Region "HOST_proc_thread"
    ''' <summary>
    ''' Host-side loop: it sends the job messages itself and then advances as S6F11 notifications
    ''' (REQ_MSG_S6F11) arrive. A failed send only raises abort_flag, with no error_abort log.
    ''' </summary>
    Private Sub HOST_proc_thread()
        Call WP_MSG.setup_proc_ce_wp_tab()
        active_flag = 1
        Dim ret As Integer = 0
        state = DshWpInfo.SOPE_WAIT_FOR_RCP
        Dim immed As Integer = 0    '処理の即時実行フラグ1:immed exec=0
        car_class = New CYVADOR.TCAR_INFO

        While abort_flag = 0
            '-------- wait msg
            If immed = 0 Then
                trigEvent.WaitOne()
                ret = wp_func.wait_msg(abort_flag, msg_queue, qmsg)
                If abort_flag <> 0 Then
                    Exit While
                End If
            Else
                Threading.Thread.Sleep(100)
            End If

            immed = 0
            state = DshWpInfo.get_proc_state
            Select Case state
                '-------------------------------------------- prj wait
                Case DshWpInfo.SOPE_WAIT_FOR_RCP
                    ' Only REQ_PROC starts a cycle here.
                    If qmsg.code = DshWpInfo.REQ_PROC Then   '----- S16F5
                        Call WinAPI.SendMessage(h_main, wm_msg.WM_proc_lamp, 1, 0)  'run load
                        port = DshWpInfo.get_port
                        carid = DshWpInfo.get_carid
                        Call Me.send_monitor_pt_dock("", "", carid)
                        Call OutLog("Proc carid=" & carid)
                        rcpid = DshWpInfo.get_rcpid
                        Call CYVADOR.EngAPI.M_SV.set_value(8226UI, rcpid)
                        Call Me.send_monitor_msg(wm_msg.WM_rcpid, rcpid)
                        '-------------------------------- S15F13
                        ret = Me.send_rcp_info()
                        ' Only a negative result aborts. A positive error code returned by the
                        ' send passes as success.
                        If ret < 0 Then
                            abort_flag = 1
                            Exit Select
                        End If
                        Call Me.set_state(DshWpInfo.SOPE_WAIT_FOR_PRJ)
                        Call Me.disp_state(" Process Program Ready, ﾎｽﾄ Process Job待ち")
                        Threading.Thread.Sleep(100)
                        ' Runs the process-job step on the next pass without a message. That step
                        ' does not check qmsg.
                        immed = 1
                    End If
                '-------------------------------------------- prj ready
                Case DshWpInfo.SOPE_WAIT_FOR_PRJ
                    prjid = DshWpInfo.get_prjid
                    Call CYVADOR.EngAPI.M_SV.set_value(CYVADOR.DSHCONST.SVID_CURR_RECIPE_PRJID, prjid)
                    Call Me.send_monitor_msg(wm_msg.WM_prjid, prjid)
                    ' The state moves to SOPE_WAIT_FOR_CJ before the S16F11 send, so the next
                    ' message read is handled in the control-job state.
                    Call Me.set_state(DshWpInfo.SOPE_WAIT_FOR_CJ)
                    '-----------------------------------------------  S16F11
                    ret = Me.send_prj_info()
                    If ret < 0 Then
                        abort_flag = 1
                        Exit Select
                    End If
                    Call OutLog(" ****prj_State = PRJOBPOOLED")
                    prj_state = "PRJOBPOOLED"
                    Call CYVADOR.EngAPI.M_SV.set_value(8228UI, prj_state)
                    Call Me.disp_state(" Process Job Ready, ﾎｽﾄ Control Job待ち")

                '-------------------------------------------- wait cj seup
                Case DshWpInfo.SOPE_WAIT_FOR_CJ
                    ' Needs both an S6F11 notification and a control job that M_CJ knows for cjid.
                    ' An unknown id ends the thread.
                    If qmsg.code = DshWpInfo.REQ_MSG_S6F11 Then
                        cjid = DshWpInfo.get_cjid
                        Dim ci As CYVADOR.TCJ_INFO = CYVADOR.EngAPI.M_CJ.get_TCJ_INFO(cjid)
                        If ci Is Nothing Then
                            abort_flag = 1
                            Exit Select
                        End If
                        cj_state = sim_const.ST_CJ_Queued
                        Call CYVADOR.EngAPI.M_CJ.set_state(cjid, cj_state)
                        Call CYVADOR.EngAPI.M_SV.set_value(8229UI, cjid)
                        Call Me.send_monitor_msg(wm_msg.WM_cjid, cjid)
                        '------------------------------- S14F9
                        ret = Me.send_cj_info()
                        If ret < 0 Then
                            abort_flag = 1
                            Exit Select
                        End If
                        ' SV 8230 is written only after S14F9 was accepted.
                        Call CYVADOR.EngAPI.M_SV.set_value(8230UI, cj_state)
                        Call Me.set_state(DshWpInfo.SOPE_CJ_READY)
                        Call Me.disp_state(" Control Job Ready")
                    End If

                '-------------------------------------------- cj ready
                Case DshWpInfo.SOPE_CJ_READY
                    ' This loop never leaves SOPE_CJ_READY itself. It moves on only if the state
                    ' stored in DshWpInfo is changed elsewhere.
                    If qmsg.code = DshWpInfo.REQ_MSG_S6F11 Then
                        Call Me.disp_state(" Control Job Ready, ﾎｽﾄ処理開始待ち")
                    End If
                '------------------------------------------- finish prj
                Case DshWpInfo.SOPE_WAIT_FOR_PROC_START
                    If qmsg.code = DshWpInfo.REQ_MSG_S6F11 Then
                        Call Me.send_monitor_msg(wm_msg.WM_btnProcStart, 0)
                        cj_state = sim_const.ST_CJ_Executing
                        Call CYVADOR.EngAPI.M_CJ.set_state(cjid, cj_state)
                        Call Me.disp_state(" 処理中, 処理終了待ち")
                        Call Me.set_state(DshWpInfo.SOPE_WAIT_FOR_PROC_END)
                        ' SETTINGUP and PROCESSING are written back to back, so SV 8228 holds
                        ' PROCESSING afterwards.
                        prj_state = "SETTINGUP"
                        Call CYVADOR.EngAPI.M_SV.set_value(8228UI, prj_state)
                        prj_state = "PROCESSING"
                        Call CYVADOR.EngAPI.M_SV.set_value(8228UI, prj_state)
                    End If
                '----------------------------------------------------------- id=13
                Case DshWpInfo.SOPE_WAIT_FOR_PROC_END
                    If qmsg.code = DshWpInfo.REQ_MSG_S6F11 Then
                        Call Me.disp_state(" 処理終了")
                        Call Me.send_monitor_msg(wm_msg.WM_btnProcEnd, 1)
                        Call WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 2, port)
                        load_car_access_status = 2
                        Call CYVADOR.EngAPI.M_SV.set_value(8221UI, load_car_access_status)

                        prj_state = "PROCCOMPLETE"
                        Call CYVADOR.EngAPI.M_SV.set_value(8228UI, prj_state)
                        prj_state = "PRJOBCOMPLETE"
                        Call CYVADOR.EngAPI.M_SV.set_value(8228UI, prj_state)

                        ' The host loop does not move past SOPE_PRJ_COMPLETE or SOPE_CJ_COMPLETE
                        ' on its own; those states advance only through DshWpInfo.
                        Call Me.set_state(DshWpInfo.SOPE_PRJ_COMPLETE)
                    End If
                '-------------------------------------------- finis prj
                Case DshWpInfo.SOPE_PRJ_COMPLETE
                    If qmsg.code = DshWpInfo.REQ_MSG_S6F11 Then
                        Call Me.disp_state(" PRJ COMPLETE")
                    End If
                '-------------------------------------------- 
                Case DshWpInfo.SOPE_CJ_COMPLETE
                    If qmsg.code = DshWpInfo.REQ_MSG_S6F11 Then
                        cj_state = sim_const.ST_CJ_Completed
                        Call CYVADOR.EngAPI.M_CJ.set_state(cjid, cj_state)
                        System.Threading.Thread.Sleep(20)   'event check
                        '-------------------------- S14F11
                        ret = Me.send_cj_delete()
                        If ret < 0 Then
                            abort_flag = 1
                            Exit Select
                        End If
                        Call Me.disp_state(" CJ COMPLETE, ﾎｽﾄ CJ削除要求待ち")
                    End If
                '----------------------------------------------------------- id=16
                Case DshWpInfo.SOPE_WAIT_FOR_CJ_DELETE
                    ' Final host step: on the next S6F11 the control-job state is written as
                    ' Queued, the unload thread gets REQ_UNLOAD, and the loop returns to the
                    ' recipe wait.
                    If qmsg.code = DshWpInfo.REQ_MSG_S6F11 Then
                        cj_state = sim_const.ST_CJ_Queued
                        Call CYVADOR.EngAPI.M_SV.set_value(8230UI, cj_state)

                        Call WinAPI.SendMessage(h_main, wm_msg.WM_proc_lamp, 0, 0)  'N down
                        Call DshWpInfo.send_wp_msg(DshWpInfo.ATTR_UNLOAD, DshWpInfo.REQ_UNLOAD, 0, 0, Nothing, Nothing)
                        Call Me.disp_state(" CJ 削除完了, FOUP閉待ち")
                        Call Me.set_state(DshWpInfo.SOPE_WAIT_FOR_RCP)
                    End If

            End Select
            '---------------- end select

        End While
        active_flag = 0
    End Sub
#End Region
#Region "send_s6f11"
    ''' <summary>
    ''' Returns 0 only when the send call returns 0 and the errno value it fills is also 0.
    ''' Otherwise the non-zero value is returned. Example: a call result of 0 with errno = 3
    ''' returns 3 and is logged as an error.
    ''' </summary>
    Private Function send_s6f11_wait(ByVal ceid As UInt32) As Integer
        Dim errno As Integer = 0
        Dim ce_info As CYVADOR.TCE_INFO
        Dim ret As Integer
        Dim class_send As New CYVADOR.class_SendS6F11
        ret = class_send.SendS6F11_wait(ceid, errno)
        If ret = 0 Then
            ret = errno
        End If
        ce_info = New CYVADOR.TCE_INFO(ceid)
        If ret = 0 Then
            Call OutLog("  s6f11 ceid=" & ceid.ToString & "  " & ce_info.name)
        Else
            Call OutLog("  s6f11 send error ei=" & ret.ToString & " ceid=" & ceid.ToString & "  " & ce_info.name)
        End If
        ce_info.Dispose()
        send_s6f11_wait = ret
    End Function
#End Region
#Region "WM_FUNC"
    ''' <summary>
    ''' Sends the integer as wParam with lParam 0.
    ''' </summary>
    Private Sub send_monitor_msg(ByVal wm As Integer, ByVal wPar As Integer)
        Call WinAPI.SendMessage(h_monitor, wm, wPar, 0)
    End Sub
    ''' <summary>
    ''' The text is copied to ANSI COM task memory and its pointer is sent as wParam. SendMessage
    ''' waits for the receiver, so the block can be freed right after, and the receiver must copy
    ''' the text before it returns.
    ''' </summary>
    Private Sub send_monitor_msg(ByVal wm As Integer, ByVal wPar As String)
        Dim p_addr As IntPtr
        p_addr = Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(wPar)
        Call WinAPI.SendMessage(h_monitor, wm, p_addr, 0)
        Call Runtime.InteropServices.Marshal.FreeCoTaskMem(p_addr)
    End Sub
    ''' <summary>
    ''' Sends three texts as separate messages in the order pt, dock, work, each with the port field
    ''' as lParam. Every buffer is freed as soon as its SendMessage returns.
    ''' </summary>
    Private Sub send_monitor_pt_dock(ByVal pt_txt As String, ByVal dock_txt As String, ByVal work_txt As String)
        Dim p_addr As IntPtr
        p_addr = Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(pt_txt)
        Call WinAPI.SendMessage(h_monitor, wm_msg.WM_txtPt, p_addr, port)
        Call Runtime.InteropServices.Marshal.FreeCoTaskMem(p_addr)

        p_addr = Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(dock_txt)
        Call WinAPI.SendMessage(h_monitor, wm_msg.WM_txtDock, p_addr, port)
        Call Runtime.InteropServices.Marshal.FreeCoTaskMem(p_addr)

        p_addr = Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(work_txt)
        Call WinAPI.SendMessage(h_monitor, wm_msg.WM_txtWork, p_addr, port)
        Call Runtime.InteropServices.Marshal.FreeCoTaskMem(p_addr)
    End Sub
    ''' <summary>
    ''' Does nothing while DshWpInfo.get_monitor_state returns -1.
    ''' </summary>
    Private Sub disp_state(ByVal str As String)
        If DshWpInfo.get_monitor_state = -1 Then
            Exit Sub
        End If
        Dim p_addr As IntPtr
        p_addr = Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(str)   'step info
        Call WinAPI.SendMessage(h_monitor, wm_msg.WM_state, p_addr, 0)
        Call Runtime.InteropServices.Marshal.FreeCoTaskMem(p_addr)
    End Sub
#End Region
    ''' <summary>
    ''' Adds a line feed and writes through the shared main form instance.
    ''' </summary>
    Private Sub OutLog(ByVal str As String)
        formMain.fm.OutLog(str & vbLf)
    End Sub
#Region "Send"
    ''' <summary>
    ''' Looks up the recipe id for DshWpInfo.job_index and sends S15F13. Returns -1 when the lookup
    ''' fails or rmack is non-zero, and otherwise the send's own result. On failure, MessageBox.Show
    ''' blocks this worker thread until the box is closed.
    ''' </summary>
    Private Function send_rcp_info() As Integer
        Call OutLog("===== send_s15f13_info() ")
        Dim ret As Integer
        ret = ElriVan.dsh_job_list.JOB_get_rcpid(DshWpInfo.job_index, rcpid)
        If ret < 0 Then
            Call OutLog("  !! rcpid not get")
            Call MessageBox.Show("  !! rcpid not found")
            Return -1
        End If
        Dim class_send As New CYVADOR.class_SendS15F13
        Dim err_info As New CYVADOR.TRCP_ERR_INFO
        ret = class_send.SendS15F13_wait(rcpid, True, rsp_s15f13)
        If ret = 0 Then
            If rsp_s15f13.rmack <> 0 Then
                Call OutLog("  !! S15F13 rmack = " & rsp_s15f13.rmack.ToString)
                ret = -1
            End If
            rsp_s15f13.Dispose()
        End If
        If ret < 0 Then
            Call OutLog("  !! S15F13 Send error")
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Looks up the process-job id and sends S16F11 with a fresh reply object. Returns -1 on lookup
    ''' failure or when acka is False, and otherwise the send result.
    ''' </summary>
    Private Function send_prj_info() As Integer
        Dim ret As Integer
        Call OutLog("  send_prj_info() DshWpInfo.job_index=" & DshWpInfo.job_index.ToString)
        ret = ElriVan.dsh_job_list.JOB_get_prjid(DshWpInfo.job_index, prjid)
        If ret < 0 Then
            Call OutLog("  !! prjid not get")
            Call MessageBox.Show("  !! prjid not found")
            Return -1
        End If
        '--------------------- S16F11
        Dim class_send As New CYVADOR.class_SendS16F11
        s16f11_rsp = New CYVADOR.TPRJ_ERR_INFO
        ret = class_send.SendS16F11_wait(prjid, s16f11_rsp)
        If ret = 0 Then
            If s16f11_rsp.acka = False Then
                Call OutLog("  !! S16F11 acka error")
                ret = -1
            End If
            s16f11_rsp.Dispose()
        Else
            Call OutLog("  !! S16F11 Send error")
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Looks up the control-job id and sends S14F9. A non-zero objack turns a successful send into
    ''' -1.
    ''' </summary>
    Private Function send_cj_info() As Integer
        Call OutLog("  send_cj_info() DshWpInfo.job_index=" & DshWpInfo.job_index.ToString)
        Dim ret As Integer = ElriVan.dsh_job_list.JOB_get_cjid(DshWpInfo.job_index, cjid)
        If ret < 0 Then
            Call OutLog("  !! cjid not get")
            Call MessageBox.Show("  !! cjid not found")
            Return -1
        End If
        '--------------------- S14F9
        Dim class_send As New CYVADOR.class_SendS14F9
        s14f9_rsp = New CYVADOR.TOBJ_S14_ERR_INFO
        ret = class_send.SendS14F9_wait(cjid, s14f9_rsp)
        If ret = 0 Then
            If s14f9_rsp.objack <> 0 Then
                Call OutLog("  S14F9 objack error")
                ret = -1
            End If
            s14f9_rsp.Dispose()
        Else
            Call OutLog("  !! S14F9 Send error")
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Same pattern as send_cj_info but with S14F11. cjid is taken again from the job list rather
    ''' than reused from the earlier step.
    ''' </summary>
    Private Function send_cj_delete() As Integer
        Call OutLog("  send_cj_delete() DshWpInfo.job_index=" & DshWpInfo.job_index.ToString)
        Dim ret As Integer = ElriVan.dsh_job_list.JOB_get_cjid(DshWpInfo.job_index, cjid)
        If ret < 0 Then
            Call OutLog("  !! cjid not get")
            Call MessageBox.Show("  !! cjid not found")
            Return -1
        End If
        '--------------------- S14F11
        Dim class_send As New CYVADOR.class_SendS14F11
        s14f11_rsp = New CYVADOR.TOBJ_S14_ERR_INFO
        ret = class_send.SendS14F11_wait(cjid, s14f11_rsp)
        If ret = 0 Then
            If s14f11_rsp.objack <> 0 Then
                Call OutLog("  S14F11 objack error")
                ret = -1
            End If
            s14f11_rsp.Dispose()
        Else
            Call OutLog("  !! S14F11 Send error")
        End If
        Return ret
    End Function
#End Region

End Class
