' Simulates the load sequence of a work port as a state machine on a background thread, in one of
' two modes that start_load picks from the main form's side setting. In the EQ mode the thread
' walks states 100 and 1 to 8 itself, sending an S6F11 collection event at each step and pausing
' at states 4 and 8 for a host S3F17 request. In the HOST mode it reads the carrier id, loads the
' job's carrier and recipe data, sends S3F17 carrier actions and otherwise mostly follows state
' changes made through DshWpInfo as S6F11 messages arrive. Both loops block on trigEvent, take the
' next request into qmsg and reread the state from DshWpInfo on every pass, which is why set_state
' writes both places. Progress goes to a monitor window through synchronous SendMessage calls and
' to the engine's SV and carrier tables.
Imports System.Threading
Imports System.Threading.Thread
Imports System.Runtime.InteropServices
Imports CyvaDor5_64
Imports DshDgvLib64
Imports ElriVan

Public Class WpLoad
    ''' <summary>
    ''' Main form taken from formMain.fm; its handle receives the load-lamp messages and its
    ''' get_side result chooses the thread mode.
    ''' </summary>
    Private fm As formMain
    ''' <summary>
    ''' Shared, so all instances use the handle stored by the last constructor or start_load call.
    ''' </summary>
    Private Shared h_main As IntPtr

    '------ SV value ------
    Public load_transfer_status As Integer = 0
    ''' <summary>
    ''' These status values reach SVs 8199 and 8202 to 8205 only when set_SV_value runs;
    ''' init_SV_value starts the transfer status at 2 and the rest at 0.
    ''' </summary>
    Public load_carid_status As Integer = 0
    Public load_slotmap_status As Integer = 0
    ''' <summary>
    ''' The EQ flow sets this to 1 at state 4, just before set_SV_value publishes it.
    ''' </summary>
    Public load_port_association_status As Integer = 0
    Public load_car_access_status As Integer = 0

    '---  local variavles ---
    Private port As Integer
    ''' <summary>
    ''' Port for the next EQ load; starts at 1 and flips between 1 and 2 each time a load begins.
    ''' </summary>
    Private next_port As Integer
    ''' <summary>
    ''' Cursor for get_next_carid, always 0, 1 or 2.
    ''' </summary>
    Private carid_index As Integer
    ''' <summary>
    ''' Current carrier id: produced by get_next_carid in EQ mode, read from SV 8201 in HOST mode,
    ''' and overwritten by setup_all_carid.
    ''' </summary>
    Private carid As String
    Private sv_class As CYVADOR.TV_INFO
    ''' <summary>
    ''' Carrier record shared by EQ state 4, set_SV_value and send_S3F17_info_content; the last two
    ''' dispose it, so it is rebuilt or fetched again before each use.
    ''' </summary>
    Private car_class As CYVADOR.TCAR_INFO
    Private wp_info As DshWpInfo
    ''' <summary>
    ''' Auto-reset, so each Set releases exactly one WaitOne in the running thread loop.
    ''' </summary>
    Public trigEvent As AutoResetEvent

    '---- Data Display Handle ----
    Public Shared h_monitor As IntPtr   ' Spin Dialog Handle

    ' ---- thread control ----
    Private thread As Thread
    ''' <summary>
    ''' Mirrors the load state last written by set_state or read back from DshWpInfo.
    ''' </summary>
    Public state As Integer = 0
    ''' <summary>
    ''' Any nonzero value ends the running thread loop at its next check.
    ''' </summary>
    Public abort_flag As Integer = 0

    ' ---- work port load/unload request msg queue and msg ----
    Public msg_queue As New Queue(16)
    ''' <summary>
    ''' Last request read from msg_queue; it stays in place on passes where run_flag skips the wait,
    ''' so cases testing qmsg.code see that same request again.
    ''' </summary>
    Public qmsg As DshWpInfo.DSH_WP_MSG


    ' ----- egor constant value ----
    Private Const K_INTERVAL = 100

    ' ==== thread status  ====
    Public Shared active_flag As Integer

    ' ======= constructor ======
    Public Sub New()
        ' Also resets DshWpInfo's load state to 0.
        set_state(0)
        fm = formMain.fm
        h_main = fm.Handle
        trigEvent = New AutoResetEvent(False)
        wp_info = New DshWpInfo()
        qmsg = New DshWpInfo.DSH_WP_MSG()
        ' Registers this instance with DshWpInfo so code reaching the loader through it finds this
        ' object.
        DshWpInfo.wp_load = Me
        carid_index = 0
        next_port = 1
        ' Only resets fields here; no SV is written until set_SV_value runs.
        init_SV_value()
    End Sub

    ' ======= set abort ======
    Public Sub set_abort_flag()
        ' A thread blocked in trigEvent.WaitOne sees this only after the event is next signalled;
        ' a running pass sees it at the loop test.
        abort_flag = 1
    End Sub

    '----- CARIDをCARID_01からサイクリックに作成 -----
    Private Function get_next_carid(ByRef index As Integer) As String
        Dim carid As String = ""
        ' index receives the value before advancing: the first call returns CARID_01 with index 0
        ' and moves carid_index to 1; the third returns CARID_03 with index 2 and wraps
        ' carid_index to 0.
        index = carid_index
        Select Case carid_index
            Case 0
                carid_index = carid_index + 1
                carid = "CARID_01"
            Case 1
                carid_index = carid_index + 1
                carid = "CARID_02"
            Case 2
                carid_index = 0
                carid = "CARID_03"
        End Select
        Return carid
    End Function

    ' ------ load state control ------
    Private Sub set_state(st As Integer)
        state = st
        ' The thread loops reread the state from DshWpInfo each pass, so writing only the field
        ' would be lost on the next pass.
        DshWpInfo.set_load_state(st)
    End Sub

    ' --------- start load --------
    Public Sub start_load()

        h_main = fm.Handle
        ' The monitor handle is fetched here rather than in the constructor, so the handle current
        ' at start time is used.
        h_monitor = DshWpInfo.get_monitor_handle()
        ' Both modes start at 100 (K_INTERVAL): in EQ mode this is the idle state awaiting
        ' REQ_LOAD; in HOST mode each pass redraws the monitor until another state is set.
        set_state(K_INTERVAL)

        ' Side 0 runs the HOST flow and any other value the EQ flow; job info is prepared only for
        ' the HOST flow, before its thread starts.
        If fm.get_side() = 0 Then
            '---- HOST set type ----
            DshWpInfo.setup_job_info()
            thread = New Thread(AddressOf HOST_load_thread)
        Else
            '---- EQ set type ----
            thread = New Thread(AddressOf EQ_load_thread)
        End If
        '--- start thread ----
        thread.Start()
    End Sub

    ' -------- stop load -------
    Public Sub stop_load()
        ' Ends the thread from outside with Thread.Abort, unlike set_abort_flag, which lets the
        ' loop finish and reset active_flag.
        thread.Abort()
    End Sub

    ' ----- error abort -----
    Private Sub error_abort(err_str As String)
        OutLog(err_str)
        ' The caller's following Continue Do then leaves the loop, because the Do While test sees
        ' abort_flag = 1.
        abort_flag = 1
        trigEvent.Set()
    End Sub

    ' -------------------------------------
    '           EQ load thread
    ' -------------------------------------
    Private Sub EQ_load_thread()
        Dim wait_status As Integer = 0

        active_flag = 1
        state = K_INTERVAL
        ' 1 means the last pass advanced the state, so the next pass runs after a K_INTERVAL (100
        ' ms) sleep instead of waiting for a new request.
        Dim run_flag As Integer = 0
        car_class = New CYVADOR.TCAR_INFO()

        disp_state("IDLE状態")
        Do While (abort_flag = 0)
            ' ------ wait HSMS selected state ------
            If (CYVADOR.class_EngStatus.HSMS_comm_state <> 0) OrElse (CYVADOR.class_EngStatus.comm_state <> sim_const.ST_COMMUNICATING) Then
                ' Polls every 10 ms until HSMS_comm_state is 0 and comm_state is ST_COMMUNICATING;
                ' no request is taken from the queue meanwhile.
                Sleep(10)
                Continue Do
            End If

            ' ----- request wait ------
            If run_flag = 0 Then
                trigEvent.WaitOne()
                ' Only after the event is signalled is the next request read into qmsg.
                wait_status = wp_func.wait_msg(abort_flag, msg_queue, qmsg)
                If (qmsg.code = DshWpInfo.REQ_STOP) Then
                    ' A stop request ends the loop before any state case runs.
                    abort_flag = 1
                End If
                If (abort_flag <> 0) Then
                    Exit Do
                End If
            Else
                Sleep(K_INTERVAL)
            End If

            ' Cleared on every pass, so each case must set it again to keep the sequence moving
            ' without a new request.
            run_flag = 0

            '-------------------------
            '---- load state loop ----
            '-------------------------
            state = DshWpInfo.get_load_state()
            ' The state comes from DshWpInfo, so the value stored by the previous pass's
            ' set_state, or set there by other code, picks the case.
            Select Case state
                ' -------------------------------------------
                '               IDLE state
                ' -------------------------------------------
                Case 100
                    ' In the idle state only REQ_LOAD starts a load; any other request leaves the
                    ' state at 100.
                    If (qmsg.code = DshWpInfo.REQ_LOAD) Then
                        init_monitor_display()
                        Sleep(1000)
                        WinAPI.SendMessage(h_main, wm_msg.WM_load_lamp, 1, 0)

                        '   -----  work port number get ----
                        port = next_port
                        ' With next_port 1 this load uses port 1 and the next load uses port 2,
                        ' then 1 again.
                        If next_port = 1 Then next_port = 2 Else next_port = 1
                        send_monitor_msg(wm_msg.WM_btnResetAll, 0)
                        send_monitor_msg(wm_msg.WM_btnLoad, port)
                        DshWpInfo.set_port(port)
                        ' SV 8200 holds the port before the event is sent, so the report carries
                        ' it.
                        CYVADOR.EngAPI.M_SV.set_value(8200UI, port)
                        ' ......... S6F11 CEID = 15600 CE_ReadyToLoad }@Port[port] send .........
                        DshWpInfo.v_portid = port
                        ' Returns 0 only when the send succeeded and the host accepted it;
                        ' anything else aborts the loop.
                        wait_status = send_s6f11_wait(15600)
                        If (wait_status <> 0) Then
                            error_abort("S6F11 send error CEID = CE_ReadyToLoad")
                            ' Ends the loop, because error_abort has set abort_flag.
                            Continue Do
                        End If
                        set_state(1)
                        disp_state(" Load 開始, ﾛｰﾄﾞ終了待ち")
                        run_flag = 1
                    End If

                    ' -------------------------------------------
                    '               LOAD_START state
                    ' -------------------------------------------
                Case 1
                    ' ----- S6F11 CEID = CE_LoadTransferBlocked {@Port[1]} send ------
                    CYVADOR.EngAPI.M_SV.set_value(8200UI, port)
                    ' SV 8200 is set to the port again before this event.
                    wait_status = send_s6f11_wait(15792)
                    If (wait_status <> 0) Then
                        error_abort("S6F11 send error CEID = CE_LoadTransferBlocked")
                        Continue Do
                    End If
                    set_state(2)
                    disp_state(" Load 終了, CarID照合待ち")
                    run_flag = 1

                    ' -------------------------------------------
                    '               LOAD_LOAD_END state
                    ' -------------------------------------------
                Case 2

                '------ Icon DOCKING Start -------
                    send_monitor_msg(wm_msg.WM_btnLoadEnd, 0)
                    WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 1, port)

                    ' The carrier text shows "???" until the id has been read at state 3.
                    send_monitor_pt_dock(port, "???", " ", " ")

                    ' ----- S6F11 CEID = CE_LoadMaterialArrived {@Port[1]} send ------
                    wait_status = send_s6f11_wait(15793)
                    If (wait_status <> 0) Then
                        error_abort("S6F11 send error CEID = CE_LoadMaterialArrived")
                        Continue Do
                    End If
                    set_state(3)
                    disp_state(" CardID照合開始, ﾎｽﾄ S3F17 ContentMap待ち")
                    Sleep(100)
                    run_flag = 1

                    ' -------------------------------------------
                    '        CE_CARID_PROCCESS_START state
                    ' -------------------------------------------
                Case 3

                    '----- carid update -------
                    Dim carid_idx As Integer = 0
                    ' carid_idx receives the cycle index 0 to 2, which is then sent to the monitor
                    ' as the WM_carid parameter.
                    carid = get_next_carid(carid_idx)
                    DshWpInfo.set_carid(carid)
                    send_monitor_msg(wm_msg.WM_btnVerifyId, 0)

                    send_monitor_pt_dock(port, carid, "", "")

                    ' ----- SV update -----
                    CYVADOR.EngAPI.M_SV.set_value(8201, carid)
                    ' Sends the cycle index, not the id text; the text went out through
                    ' send_monitor_pt_dock.
                    send_monitor_msg(wm_msg.WM_carid, carid_idx)

                    ' ----- S6F11 CEID = CE_LoadWaitingForHost {@Port[1]} send ------
                    wait_status = send_s6f11_wait(15794)
                    If (wait_status <> 0) Then
                        error_abort("S6F11 send error CEID = CE_LoadWaitingForHost")
                        Continue Do
                    End If
                    ' run_flag stays 0 here, so the thread waits for the next request, which state
                    ' 4 needs to be an S3F17.
                    set_state(4)
                    disp_state("ID照合完了, FOUP ｵｰﾌﾟﾝ待ち")


                    ' -------------------------------------------
                    '        CE_CARID_PROCCESS_END state
                    ' -------------------------------------------
                Case 4
                    ' -------  wait S3F17 request ---------
                    If (qmsg.code = DshWpInfo.REQ_MSG_S3F17) Then

                        '------ setup car info ------
                        car_class = New CYVADOR.TCAR_INFO(carid)
                        ' The record is stored under carid before set_SV_value disposes car_class.
                        CYVADOR.EngAPI.M_CAR.[set](carid, car_class)

                        send_monitor_msg(wm_msg.WM_location, car_class.location)
                        send_monitor_msg(wm_msg.WM_usage, car_class.usage)

                        '-------- set port assocition ---------
                        load_port_association_status = 1

                        ' Runs at state 4, inside set_SV_value's range of 3 to 18, so the
                        ' carrier's id, map and access statuses are written as well as the SVs.
                        set_SV_value()
                        ' ------ S6F11 CEID = CE_LoadAssociated { @CARRIER[ObjID] , @Port[1] set ------

                        wait_status = send_s6f11_wait(15795)
                        If (wait_status <> 0) Then
                            error_abort("S6F11 send error CEID = CE_LoadAssociated")
                            Continue Do
                        End If
                        set_state(5)
                        run_flag = 1
                    End If

                    ' -------------------------------------------
                    '        CE_CAR_INFO_END state
                    ' -------------------------------------------
                Case 5
                    send_monitor_pt_dock(port, "", carid, "")
                    ' ------- S6F11 CEID = CE_IdVerifyOK { @CARRIER[carID}  ------
                    wait_status = send_s6f11_wait(15796)
                    If (wait_status <> 0) Then
                        error_abort("S6F11 send error CEID = CE_IdVerifyOK")
                        Continue Do
                    End If
                    '-------- CE_SubstAtSource send -----
                    wait_status = send_s6f11_wait(15799)
                    If (wait_status <> 0) Then
                        error_abort("S6F11 send error CEID = CE_SubstAtSource")
                        Continue Do
                    End If
                    '-------- CE_SubstOccupied send -----
                    wait_status = send_s6f11_wait(15800)
                    If (wait_status <> 0) Then
                        error_abort("S6F11 send error CEID = CE_SubstOccupied")
                        Continue Do
                    End If
                    set_state(6)
                    run_flag = 1

                    ' -------------------------------------------
                    '            open FOUP request
                    ' -------------------------------------------
                Case 6
                    send_monitor_msg(wm_msg.WM_btnOpenFoup, 0)

                    ' ------ S6F11 CEID = OpenFoup} ------
                    wait_status = send_s6f11_wait(15797)
                    If (wait_status <> 0) Then
                        error_abort("S6F11 send error CEID = CE_OpenFoup")
                        Continue Do
                    End If
                    set_state(7)
                    disp_state(" FOUPｵｰﾌﾟﾝ完了, SlotMap照合待ち")
                    run_flag = 1

                    ' -------------------------------------------
                    '        CE_OPEN_FOUP_END state
                    ' -------------------------------------------
                Case 7
                    send_monitor_msg(wm_msg.WM_btnSlotMap, 0)
                    '   ---------  CE_LoadWaitingForHost send -------------
                    wait_status = send_s6f11_wait(15794)
                    If (wait_status <> 0) Then
                        error_abort("S6F11 send error CEID = CE_LoadWaitingForHost")
                        Continue Do
                    End If

                    ' Again without run_flag: state 8 waits for the host's next S3F17 request.
                    set_state(8)
                    disp_state(" SlotMap照合開始, ﾎｽﾄ S3F17 Proceed待ち")

                    ' -------------------------------------------
                    '        CE_SLOTPROCESS_START state
                    ' -------------------------------------------
                Case 8
                    ' ----------- wait S3F17 request -------------
                    If (qmsg.code = DshWpInfo.REQ_MSG_S3F17) Then
                        ' On success the loop returns to idle state 100 and the lamp goes off; the
                        ' next load uses the other port.
                        wait_status = send_s6f11_wait(15798)
                        If (wait_status <> 0) Then
                            error_abort("S6F11 send error CEID = CE_SlotMapVerifyOK")
                            Continue Do
                        End If
                        set_state(100)
                        WinAPI.SendMessage(h_main, wm_msg.WM_load_lamp, 0, 0)
                        disp_state(" SlotMap照合完了, ﾎｽﾄ Process Program待ち")
                    End If

            End Select

        Loop
        active_flag = 0
    End Sub


    ' ----------------------------------------------
    '           HOST load operation
    ' ----------------------------------------------
    Private Sub HOST_load_thread()
        WP_MSG.setup_load_ce_wp_tab()
        Dim ret As Integer
        Dim tv_carid As CYVADOR.TV_INFO
        Dim wait_status As Integer = 0

        ' Unlike the EQ loop, this loop does not wait for the HSMS communication state.
        active_flag = 1
        state = K_INTERVAL
        Dim run_flag As Integer = 0
        sv_class = New CYVADOR.TV_INFO
        car_class = New CYVADOR.TCAR_INFO()

        disp_state("IDLE状態")
        tv_carid = New CYVADOR.TV_INFO()

        Do While (abort_flag = 0)
            ' ----- request wait ------
            If run_flag = 0 Then
                trigEvent.WaitOne()
                ' Same wait as in the EQ loop: the event first, then the next request into qmsg.
                wait_status = wp_func.wait_msg(abort_flag, msg_queue, qmsg)
                If (qmsg.code = DshWpInfo.REQ_STOP) Then
                    abort_flag = 1
                End If
                If (abort_flag <> 0) Then
                    Exit Do
                End If
            Else
                Sleep(K_INTERVAL)
            End If

            run_flag = 0

            state = DshWpInfo.get_load_state()
            Select Case state
                ' -------------------------------------------
                '               IDLE state
                ' -------------------------------------------
                Case 0
                    ' State 0 is this mode's idle; a REQ_LOAD moves to 100 and runs the next pass
                    ' at once.
                    If (qmsg.code = DshWpInfo.REQ_LOAD) Then
                        set_state(100)
                        run_flag = 1
                    End If

                    ' -------------------------------------------
                Case 100
                    ' Runs on every pass while the state is 100; this loop never leaves 100
                    ' itself, so the next state must be set through DshWpInfo.
                    init_monitor_display()

                    ' -------------------------------------------
                    '        CE_LOAD/UNLOAD START state
                    ' -------------------------------------------
                Case 1

                '------------------------------------------------------
                '   LOAD_UNLOAD START, {@CEID[15600] = CE_ReadyToLoad}
                '------------------------------------------------------
                    If (qmsg.code = DshWpInfo.REQ_MSG_S6F11) Then
                        ' States 1 to 8 act only on REQ_MSG_S6F11; states 1, 2, 5, 6 and 7 update
                        ' the monitor without changing the state.
                        WinAPI.SendMessage(h_main, wm_msg.WM_load_lamp, 1, 0)
                        ' The port comes from DshWpInfo rather than alternating as in EQ mode.
                        port = DshWpInfo.get_port()
                        send_monitor_msg(wm_msg.WM_btnLoad, port)
                        disp_state(" Load 開始, ﾛｰﾄﾞ終了待ち")
                    End If
                    ' -------------------------------------------
                    '        LOAD_UNLOAD END state
                    ' -------------------------------------------
                Case 2
                    If (qmsg.code = DshWpInfo.REQ_MSG_S6F11) Then
                        send_monitor_msg(wm_msg.WM_btnLoadEnd, 0)
                        WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 1, port)
                        send_monitor_pt_dock(port, "???", " ", " ")
                        disp_state(" CardID照合開始, ﾎｽﾄ S3F17 ContentMap待ち")
                        Sleep(100)
                    End If

                    ' -------------------------------------------
                    '        CE_CARID_PROCCESS_START state
                    ' -------------------------------------------
                Case 3

                    If (qmsg.code = DshWpInfo.REQ_MSG_S6F11) Then

                        ' ----- setp global carID ----
                        tv_carid = New CYVADOR.TV_INFO(8201)
                        ' SV 8201 is read as an ANSI string pointer and copied before its TV_INFO
                        ' is disposed.
                        carid = Marshal.PtrToStringAnsi(tv_carid.value)
                        tv_carid.Dispose()
                        DshWpInfo.set_carid(carid)
                        OutLog(" WP SOPE_READ_CARID : carid=" & carid)

                        ' ------ setup TJOB_INFO ------
                        DshWpInfo.job_index = class_setting.JOB_src_job_index(carid)
                        OutLog("???? ReadCarid job_index = " + DshWpInfo.job_index.ToString)

                        ' A nonzero result means a job-list lookup failed; setup_job_info has then
                        ' already set abort_flag, so the loop ends at its next test.
                        ret = setup_job_info(DshWpInfo.job_index)
                        If ret <> 0 Then
                            abort_flag = 1
                        Else
                            send_monitor_msg(wm_msg.WM_btnVerifyId, 0)

                            send_monitor_pt_dock(port, carid, "", "")
                            CYVADOR.EngAPI.M_SV.set_value(8201, carid)
                            ' Here WM_carid carries the job index, whereas the EQ flow sends the 0
                            ' to 2 cycle index.
                            send_monitor_msg(wm_msg.WM_carid, DshWpInfo.job_index)
                            Sleep(100)
                            ' Only a negative result aborts; state 4 is set just when the
                            ' content-map request succeeds.
                            ret = send_S3F17_info_content(carid)

                            If (ret < 0) Then
                                abort_flag = 1
                            Else
                                send_monitor_msg(wm_msg.WM_usage, DshWpInfo.get_usage())
                                send_monitor_msg(wm_msg.WM_location, DshWpInfo.get_location())

                                set_state(4)
                                disp_state("ID照合完了, FOUP ｵｰﾌﾟﾝ待ち")

                            End If
                        End If
                    End If

                    ' -------------------------------------------
                    '        CE_CARID_PROCCESS_END state
                    ' -------------------------------------------
                Case 4
                    If (qmsg.code = DshWpInfo.REQ_MSG_S6F11) Then
                        ' Written straight to DshWpInfo; the state field catches up when the next
                        ' pass rereads it.
                        DshWpInfo.set_load_state(5)
                    End If

                    ' -------------------------------------------
                    '        CE_CAR_INFO_END state
                    ' -------------------------------------------
                Case 5
                    If (qmsg.code = DshWpInfo.REQ_MSG_S6F11) Then
                        disp_state("ID照合完了, FOUP ｵｰﾌﾟﾝ待ち")
                        send_monitor_pt_dock(port, "", carid, "")
                    End If

                    ' -------------------------------------------
                    '            open FOUP request
                    ' -------------------------------------------
                Case 6
                    If (qmsg.code = DshWpInfo.REQ_MSG_S6F11) Then

                        send_monitor_msg(wm_msg.WM_btnOpenFoup, 0)
                        disp_state(" FOUPｵｰﾌﾟﾝ完了, SlotMap照合待ち")
                    End If
                    ' -------------------------------------------
                    '        CE_OPEN_FOUP_END state
                    ' -------------------------------------------
                Case 7
                    If (qmsg.code = DshWpInfo.REQ_MSG_S6F11) Then

                        send_monitor_msg(wm_msg.WM_btnSlotMap, 0)
                        disp_state(" SlotMap照合開始, ﾎｽﾄ S3F17 Proceed待ち")

                        Sleep(100)
                        ' The proceed request is sent; its result leaves both the state and
                        ' abort_flag unchanged.
                        ret = send_S3F17_info_proceed()

                    End If

                    ' -------------------------------------------
                    '        CE_SLOTPROCESS_START state
                    ' -------------------------------------------
                Case 8
                    ' ----------- wait S3F17 request -------------
                    If (qmsg.code = DshWpInfo.REQ_MSG_S6F11) Then
                        ' Returns to this mode's idle state 0, not 100, and turns the monitor
                        ' direction back with WM_dir 0.
                        set_state(0)
                        WinAPI.SendMessage(h_main, wm_msg.WM_load_lamp, 0, 0)
                        WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 0, port)

                        disp_state(" SlotMap照合完了, ﾎｽﾄ Process Program待ち")
                        WinAPI.SendMessage(h_main, wm_msg.WM_load_lamp, 0, 0)
                        ' ----- delete on_load_trace_data -----
                        DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_PROC, 0, 0, IntPtr.Zero, IntPtr.Zero)
                    End If

            End Select

        Loop
        ' Reached only when the loop exits through abort_flag or a stop request.
        active_flag = 0
    End Sub

    ' ----- monitor display initalize -----
    Private Sub init_monitor_display()

        ' Uses -1 as the WM_carid parameter, below the 0 and up indices sent elsewhere.
        send_monitor_msg(wm_msg.WM_carid, -1)

        ' These go through the string overload, each as a freed ANSI copy.
        send_monitor_msg(wm_msg.WM_rcpid, "")
        send_monitor_msg(wm_msg.WM_prjid, "")
        send_monitor_msg(wm_msg.WM_cjid, "")
        send_monitor_msg(wm_msg.WM_usage, "")
        send_monitor_msg(wm_msg.WM_location, "")

        send_monitor_msg(wm_msg.WM_btnResetAll, 0)

        send_monitor_msg(wm_msg.WM_btnLoad, 0)
        ' Blank texts reset the port, dock and work fields on the monitor.
        send_monitor_pt_dock(0, " ", " ", " ")

        ' ---- loader spin up start ----
        WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 1, 0)
    End Sub


    '----------------------------------------
    ' send S6F11, CEID = EngCEID, port = port
    '----------------------------------------
    Private Function send_s6f11_wait(ceid As UInteger) As Integer
        Dim err_rsp As Integer = 0
        Dim sv As CYVADOR.TCE_INFO
        Dim ei As Integer
        Dim sender As CYVADOR.class_SendS6F11

        sender = New CYVADOR.class_SendS6F11()

        ' ei is the send result; only when the send itself succeeded does the host's error
        ' response replace it, so 0 means sent and accepted.
        ei = sender.SendS6F11_wait(ceid, err_rsp)

        If (ei = 0) Then
            ei = err_rsp
        End If

        ' Looked up only to put the event name in the log, then disposed.
        sv = New CYVADOR.TCE_INFO(ceid)
        If (ei = 0) Then
            OutLog("  s6f11 ceid=" + ceid.ToString() + "  " + sv.name)
        Else
            OutLog("  s6f11 send error ei=" + ei.ToString + " ceid=" + ceid.ToString + "  " + sv.name)
        End If
        sv.Dispose()
        Return ei
    End Function

    '-----------------------------------
    ' send monitor message wm, wPar
    '-----------------------------------
    Private Sub send_monitor_msg(wm As Integer, wPar As Integer)
        ' With the monitor inactive no message is sent.
        If DshWpInfo.get_monitor_state = DshWpInfo.SOPE_INACTIVE Then
            Exit Sub
        End If
        WinAPI.SendMessage(h_monitor, wm, wPar, 0)
    End Sub

    '------------------------------------
    ' send monitor message wm, wPar
    '------------------------------------
    Private Sub send_monitor_msg(wm As Integer, wPar As String)
        Dim ptr As IntPtr
        If DshWpInfo.get_monitor_state = DshWpInfo.SOPE_INACTIVE Then
            Exit Sub
        End If
        ' The ANSI copy lives only for the call; SendMessage is synchronous, so freeing it right
        ' after returning is in order.
        ptr = Marshal.StringToCoTaskMemAnsi(wPar)
        WinAPI.SendMessage(h_monitor, wm, ptr, 0)
        Marshal.FreeCoTaskMem(ptr)
    End Sub

    ' ----- send Monitor PT DOCK -------
    Private Sub send_monitor_pt_dock(port As Integer, pt_txt As String, dock_txt As String, work_txt As String)
        Dim ptr As IntPtr
        ' Unlike the other monitor helpers, this one sends without checking the monitor state;
        ' each of the three messages carries the port field as its lParam.
        ptr = Marshal.StringToCoTaskMemAnsi(pt_txt)
        WinAPI.SendMessage(h_monitor, wm_msg.WM_txtPt, ptr, Me.port)
        Marshal.FreeCoTaskMem(ptr)
        ptr = Marshal.StringToCoTaskMemAnsi(dock_txt)
        WinAPI.SendMessage(h_monitor, wm_msg.WM_txtDock, ptr, Me.port)
        Marshal.FreeCoTaskMem(ptr)
        ptr = Marshal.StringToCoTaskMemAnsi(work_txt)
        WinAPI.SendMessage(h_monitor, wm_msg.WM_txtWork, ptr, Me.port)
        Marshal.FreeCoTaskMem(ptr)

    End Sub


    '　---------  State display ---------
    Private Sub disp_state(str As String)
        Dim ptr As IntPtr
        ' Same inactive-monitor guard as send_monitor_msg, so no state text is sent then.
        If DshWpInfo.get_monitor_state = DshWpInfo.SOPE_INACTIVE Then
            Exit Sub
        End If
        ptr = Marshal.StringToCoTaskMemAnsi(str)
        WinAPI.SendMessage(h_monitor, wm_msg.WM_state, ptr, 0)
        Marshal.FreeCoTaskMem(ptr)
    End Sub

    '---------------------------------
    ' SV, CARIDs および関連SVの初期化
    '---------------------------------
    Private Sub init_SV_value()

        carid = ""
        ' The transfer status starts at 2 while the other statuses start at 0.
        load_transfer_status = 2
        load_carid_status = 0
        load_slotmap_status = 0
        load_port_association_status = 0
        load_car_access_status = 0
    End Sub

    '----------------------------------------------
    '   スレッドで操作した carid関連 SVのセット
    '-----------------------------------------------
    Private Sub set_SV_value()

        ' The carrier statuses are written only for states 3 to 18; for example at state 2 only
        ' the SVs below would change.
        If state >= 3 AndAlso state <= 18 Then
            Me.OutLog("      set_id_status() ei=" + CYVADOR.EngAPI.M_CAR.set_id_status(carid, load_carid_status).ToString)
            Me.OutLog("      set_map_status() ei=" + CYVADOR.EngAPI.M_CAR.set_map_status(carid, load_slotmap_status).ToString)
            Me.OutLog("      set_acc_status() ei=" + CYVADOR.EngAPI.M_CAR.set_acc_status(carid, load_car_access_status).ToString)
        End If
        ' SV 8201 gets carid and SVs 8199 and 8202 to 8205 get the status fields in a fixed order.
        CYVADOR.EngAPI.M_SV.set_value(8201, carid)
        CYVADOR.EngAPI.M_SV.set_value(8199UI, load_transfer_status)
        CYVADOR.EngAPI.M_SV.set_value(8202UI, load_carid_status)
        CYVADOR.EngAPI.M_SV.set_value(8203UI, load_slotmap_status)
        CYVADOR.EngAPI.M_SV.set_value(8204UI, load_port_association_status)
        CYVADOR.EngAPI.M_SV.set_value(8205UI, load_car_access_status)

        ' Disposes the shared car_class, so callers must finish with it before calling this
        ' method.
        car_class.Dispose()
    End Sub

    '------------------------------------------------
    '  TJOB_INFO setup
    '------------------------------------------------
    Private Function setup_job_info(job_index As Integer) As Integer
        ' Returns abort_flag; a missing rcpid, prjid, cjid, usage or location logs, sets
        ' abort_flag to 1 and stops the remaining lookups.
        Dim ei As Integer
        Dim cjid, prjid, rcpid As String
        Dim location, usage As String
        prjid = ""
        cjid = ""
        usage = ""
        rcpid = ""
        location = ""

        ' Port and carid are handed to DshWpInfo before any lookup runs.
        DshWpInfo.set_port(port)
        DshWpInfo.set_carid(carid)

        ' The carrier record is built first, so it is stored even when a later lookup fails.
        setup_car_class(job_index, carid)

        ei = dsh_job_list.JOB_get_rcpid(job_index, rcpid)
        If ei < 0 Then
            OutLog(" !!!! rcpがjob_listに登録されておりません。")
            abort_flag = 1
            Return abort_flag
        End If
        ' Each value found is kept in a DshWpInfo v_ field and also passed to the matching setter.
        DshWpInfo.v_rcpid = rcpid
        DshWpInfo.set_rcpid(DshWpInfo.v_rcpid)

        ' The recipe object is built and stored right after its id is found, before the project id
        ' is checked.
        setup_rcp_class(job_index, DshWpInfo.v_rcpid)

        ei = dsh_job_list.JOB_get_prjid(job_index, prjid)
        If ei < 0 Then
            OutLog(" !!!! prjがjob_listに登録されておりません。")
            abort_flag = 1
            Return abort_flag
        End If

        DshWpInfo.v_prjid = prjid
        DshWpInfo.set_prjid(DshWpInfo.v_prjid)

        '--- CJ id SVに登録 ----
        ei = dsh_job_list.JOB_get_cjid(job_index, cjid)
        If ei < 0 Then
            OutLog(" !!!! cjがjob_listに登録されておりません。" + ChrW(2))
            abort_flag = 1
            Return abort_flag
        End If
        DshWpInfo.v_cjid = cjid
        DshWpInfo.set_cjid(DshWpInfo.v_cjid)

        ei = dsh_job_list.JOB_get_usage(job_index, usage)
        If ei < 0 Then
            OutLog(" !!!! usage がob_listに登録されておりません。" + ChrW(2))
            abort_flag = 1
            Return abort_flag
        End If
        DshWpInfo.v_usage = usage
        DshWpInfo.set_usage(DshWpInfo.v_usage)

        ei = dsh_job_list.JOB_get_location(job_index, location)
        If ei < 0 Then
            OutLog(" !!!! usage がob_listに登録されておりません。" + ChrW(2))
            abort_flag = 1
            Return abort_flag
        End If
        DshWpInfo.v_location = location
        DshWpInfo.set_location(DshWpInfo.v_location)

        ' On success this is abort_flag as it stands, which is 0 unless set_abort_flag was called
        ' meanwhile.
        Return abort_flag

    End Function

    '-----------------------------------------
    ' setup TRCP_INFOをrcpidをキーにセット
    '-----------------------------------------
    Public Sub setup_rcp_class(job_index As Integer, rcpid As String)
        Dim i, count As Integer
        Dim para, valu As IntPtr
        Dim rcp_class As New CYVADOR.TRCP_INFO()

        para = Marshal.AllocCoTaskMem(256)
        valu = Marshal.AllocCoTaskMem(256)
        Dim rcpbody As String = ""
        dsh_job_list.JOB_get_rcpbody(job_index, rcpbody)
        rcp_class.rcpbody = rcpbody
        ' A count of 0 or less leaves the recipe with its body and no parameters.
        count = dsh_job_list.JOB_get_rcp_para_count(job_index)
        For i = 0 To count - 1
            Dim para_name As String = ""
            Dim value As String = ""
            dsh_job_list.JOB_get_rcp_para(job_index, i, para_name, value)
            rcp_class.add_para(para_name, value)
        Next

        ' The recipe is stored under rcpid, shown on the display, then disposed here.
        CYVADOR.EngAPI.M_RCP.[set](rcpid, rcp_class)
        disp_rcp_info.disp_TRCP_INFO(rcp_class)

        rcp_class.Dispose()

    End Sub

    '-----------------------------------------
    ' setp TCAR_INFO setup
    '-----------------------------------------
    Public Sub setup_car_class(job_index As Integer, carid As String)

        Dim i As Integer
        ' The local car_class hides the field, so the shared carrier record is untouched.
        Dim car_class As New CYVADOR.TCAR_INFO()

        Dim location As String = ""
        Dim lotid As String
        Dim slot_count, slotid, state As Integer
        Dim substid As String
        Dim usage As String = ""

        dsh_job_list.JOB_get_location(job_index, location)
        dsh_job_list.JOB_get_usage(job_index, usage)

        ' Always 25 slots per carrier, whatever the job holds.
        slot_count = 25
        slotid = 0
        lotid = ""
        substid = ""
        state = 0
        ' The new carrier starts with no slots.
        car_class.slot_count = 0

        For i = 0 To slot_count - 1
            dsh_job_list.JOB_get_slot_info(job_index, i, slotid, lotid, substid, location)
            ' Every slot is added with state 0 and the values the job list returned for that
            ' index.
            car_class.add_slot(slotid, state, substid, lotid, location)
        Next i

        ' The carrier record is stored under the given carid, replacing nothing in the shared
        ' field.
        CYVADOR.EngAPI.M_CAR.[set](carid, car_class)
        car_class.Dispose()

    End Sub

    '-----------------------------------------------
    '  dsh_job_list内の全てのcarid classを更新
    '-----------------------------------------------
    Public Sub setup_all_carid()
        ' With no jobs nothing is built.
        If DshWpInfo.job_count <= 0 Then
            Exit Sub
        End If

        Dim i As Integer
        For i = 0 To DshWpInfo.job_count - 1
            ' Writes into the carid field, so afterwards it holds the last id read.
            If dsh_job_list.JOB_get_carid(i, carid) < 0 Then
                ' Stops at the first job whose carid cannot be read; carriers built for earlier
                ' jobs remain.
                MessageBox.Show("  !! Host WP operation - ** Job List, carid setup error **")
                Exit For
            End If
            setup_car_class(i, carid)

        Next

    End Sub

    ' ---------------------------------------------------------
    '   SendS3F17 cmd_index=11:TE_CARRIER_CONTENTMAPPING
    ' ---------------------------------------------------------
    Private Function send_S3F17_info_content(carid As String) As Integer
        Dim s3f17_class As CYVADOR.TCACT_INFO
        Dim s3f17_attr As CYVADOR.TCACT_ATTR
        Dim ei As Integer = 0
        Dim sender As CYVADOR.class_SendS3F17
        Dim ret As CYVADOR.TCACT_ERR_INFO

        ' Fetches into the shared field using the carid field.
        ei = CYVADOR.EngAPI.M_CAR.[get](Me.carid, car_class)
        If (ei < 0) Then
            Me.OutLog("  !! S3F17 car info get error")
            Return -1
        End If
        ' ---- TCACT_INFO 初期化 ----
        Dim i As Integer
        Dim attr_count As Integer = 0
        ' The request is a ProceedWithCarrier action for the current carid and port, followed by
        ' four attributes.
        s3f17_class = New CYVADOR.TCACT_INFO(CYVADOR.class_CACT_TAB.CA_ProceedWithCarrier, Me.carid, port)
        s3f17_attr = New CYVADOR.TCACT_ATTR(CYVADOR.TCACT_INFO_DEFINE.TCACT_CONTENT_MAP)
        ' ---- TCACT_ATTR ----
        s3f17_attr.content_map = New CYVADOR.TCACT_CONTENT()
        i = 0
        ' Adds one (mid, substid) pair per slot, slot_count pairs in all.
        While (i < car_class.slot_count)
            s3f17_attr.content_map.add_content(car_class.slot_list(i).mid, (car_class.slot_list(i).substid))
            i = i + 1
        End While
        s3f17_class.add_attr(s3f17_attr)
        ' The same attribute object is cleared and reused for the usage, location and slot map
        ' attributes that follow.
        s3f17_attr.clear()
        attr_count = attr_count + 1

        ' ----  cact_attr 5 used 10 ----
        s3f17_attr.attr_index = CYVADOR.TCACT_INFO_DEFINE.TCACT_USAGE
        ' The attribute id name is derived from attr_index.
        s3f17_attr.attrid = CYVADOR.class_CACT_TAB.get_cact_attrid_name(s3f17_attr.attr_index)
        s3f17_attr.usage = Me.car_class.usage
        s3f17_class.add_attr(s3f17_attr)
        s3f17_attr.clear()
        attr_count = attr_count + 1

        ' ----  cact_attr 11 used 6 ----
        s3f17_attr.attr_index = CYVADOR.TCACT_INFO_DEFINE.TCACT_LOCATION
        s3f17_attr.attrid = CYVADOR.class_CACT_TAB.get_cact_attrid_name(s3f17_attr.attr_index)
        s3f17_attr.location = Me.car_class.location
        s3f17_class.add_attr(s3f17_attr)
        s3f17_attr.clear()
        attr_count = attr_count + 1

        ' ----  cact_attr 12 used 7 ----
        s3f17_attr.attr_index = CYVADOR.TCACT_INFO_DEFINE.TCACT_SLOT_MAP
        s3f17_attr.attrid = CYVADOR.class_CACT_TAB.get_cact_attrid_name(s3f17_attr.attr_index)
        s3f17_attr.slot_map = New CYVADOR.TCACT_SLOT_INFO()
        i = 0
        While i < car_class.slot_count
            ' Folds each slot's slotid into slot_map.slot with the + operator, in slot order.
            s3f17_attr.slot_map.slot = (s3f17_attr.slot_map.slot) + (car_class.slot_list(i).slotid)
            i = i + 1
        End While
        s3f17_class.add_attr(s3f17_attr)
        s3f17_attr.clear()
        attr_count = attr_count + 1

        ' -------- TCACT_INFO send ---------
        ret = New CYVADOR.TCACT_ERR_INFO
        sender = New CYVADOR.class_SendS3F17()
        ' A send result of 0 still becomes -1 when the host's caack is nonzero, so only send
        ' succeeded and caack 0 returns 0.
        ei = sender.SendS3F17_wait(s3f17_class, ret)
        If ei = 0 Then
            If ret.caack <> 0 Then
                OutLog("!! S3F17 response error caack=" + ret.caack.ToString)
                ei = -1
            End If
            ret.Dispose()
        Else
            Me.OutLog("  !! S3F17-1 cmd_index = 0 send error")
        End If

        ' Disposes the shared carrier record and the request object.
        car_class.Dispose()
        s3f17_class.Dispose()

        Return ei
    End Function

    ' ---------------------------------------------------------
    '   send S3F17 cmd_index = 0, @carid, 0
    ' --------------------------------------------------------
    Private Function send_S3F17_info_proceed() As Integer
        Dim s3f17_class As CYVADOR.TCACT_INFO
        Dim car_class As CYVADOR.TCAR_INFO
        Dim sender As CYVADOR.class_SendS3F17
        Dim ret As CYVADOR.TCACT_ERR_INFO
        Dim ei As Integer = 0

        ' ---- SECS parameter TCAR_INFO 取得 ---
        car_class = CYVADOR.EngAPI.M_CAR.get_TCAR_INFO(carid)
        If Me.car_class Is Nothing Then
            Me.car_class = Nothing
            Me.OutLog("  !! S3F17 car info get error")
            Return -1
        End If
        ' ---- TCACT_INFO 初期化 ----
        s3f17_class = New CYVADOR.TCACT_INFO(CYVADOR.class_CACT_TAB.CA_ProceedWithCarrier, carid, port)
        ' -------- TCACT_INFO send ---------
        sender = New CYVADOR.class_SendS3F17()
        ret = New CYVADOR.TCACT_ERR_INFO
        ' Unlike the content-map request, this one carries no attributes, only the action, carid
        ' and port; the same caack rule decides the result.
        ei = sender.SendS3F17_wait(s3f17_class, ret)
        If ei = 0 Then
            If ret.caack <> 0 Then
                OutLog("!! S3F17 response error caack=" + ret.caack.ToString)
                ei = -1
            End If
            ret.Dispose()
        Else
            Me.OutLog("  !! S3F17-2 cmd_index = 0 send error")
        End If

        s3f17_class.Dispose()

        Return ei
    End Function

    '　------ LOG出力 -------
    Private Sub OutLog(str As String)
        ' A line feed is appended before the text goes to the main form's log.
        formMain.fm.OutLog(str & vbLf)
    End Sub

End Class
