' Runs the main window of a demo that starts a GEM communication engine as either host or
' equipment, turns communication on and off, and opens one child form per function. Start takes
' the side and backup choices from combo boxes, checks that the config and message-definition
' files exist, and starts EngAPI. It then registers reserved variables and SECS-II messages, and
' only after that sets the data format, polling, timers and the enable request. Shared engine
' callbacks never touch controls directly: they post private window message numbers to the saved
' handle h_main, and WndProc turns those into button and lamp changes. The side, backup and
' restore choices are kept in small text files in the current directory, read at load or start and
' written at stop or close.
Imports CYVADOR

Public Partial Class formMain
    ''' <summary>
    ''' The two values match cbSide's item order (index 0 host, index 1 equipment), so code here
    ''' copies SelectedIndex straight into SIDE and back without any mapping.
    ''' </summary>
    Public Const SIDE_HOST As Integer = 0
    Public Const SIDE_EQ As Integer = 1

    ''' <summary>
    ''' Current role, equipment by default; it is read again from cbSide at start, in
    ''' setup_rsvd_var_and_rcv_messageID and in control_enable_by_H_E, and ck_host, ck_equip and
    ''' get_side report it.
    ''' </summary>
    Public SIDE As Integer = SIDE_EQ
    ''' <summary>
    ''' Taken from cbBackup.SelectedIndex at start and passed to eng_class.start as its restore
    ''' argument.
    ''' </summary>
    Public restore_SW As Integer = 0

    ''' <summary>
    ''' Starting index for cbCeDisp in Load, which also seeds disp_ce_mode.
    ''' </summary>
    Public OPT_S6F11_Log As Integer = 1

    ''' <summary>
    ''' A new EngAPI replaces this instance on every start, and stop is called on whichever instance
    ''' the last start created.
    ''' </summary>
    Dim eng_class As New EngAPI

    Public BASE_DIR As String

    Dim start_end_flag As Integer = 0
    ''' <summary>
    ''' Copied to EngAPI.mleak_check_flag in Load, before any engine start.
    ''' </summary>
    Dim memory_leak_check_flag As Integer = 1 ' 0=オフ

    ' 装置のコンフィグファイル
    Dim eq_cnf_file As String = "..\cnf\equip.cnf"

    ' ホストのコンフィグファイル
    Dim host_cnf_file As String = "..\cnf\host.cnf"

    ''' <summary>
    ''' Paired with eq_cnf_file for the equipment side; both paths are relative to the current
    ''' directory, and both files must exist before start is tried.
    ''' </summary>
    Dim eq_comm_file As String = "..\cnf\comm_EQ.def"

    ''' <summary>
    ''' Paired with host_cnf_file for the host side, under the same existence check as the equipment
    ''' pair.
    ''' </summary>
    Dim host_comm_file As String = "..\cnf\comm_h.def"

    ''' <summary>
    ''' Cleared by reset_fhsms; nothing in this class assigns it otherwise.
    ''' </summary>
    Public fhsms As formHsmsState = Nothing


    ''' <summary>
    ''' Set to 1 when Load finds the duplicate-start condition; any nonzero value makes
    ''' btnStart_Click return at once and makes FormClosing skip closing the mutex and the log
    ''' window.
    ''' </summary>
    Private Shared sys_err As Integer = 0
    ''' <summary>
    ''' The callbacks are held in shared fields, so every Enable and Disable call passes the same
    ''' delegate instance.
    ''' </summary>
    Private Shared cback_enable As class_CALLBACK.CallbackDefault = New class_CALLBACK.CallbackDefault(AddressOf callback_enable)
    Private Shared cback_disable As class_CALLBACK.CallbackDefault = New class_CALLBACK.CallbackDefault(AddressOf callback_disable)

    ''' <summary>
    ''' fm and h_main are set first thing in Load; h_main is the target of every SendMessage in the
    ''' shared callbacks.
    ''' </summary>
    Public Shared fm As formMain
    Public Shared h_main As IntPtr
    ''' <summary>
    ''' Filled in Load from cbCeDisp and returned by get_s6f11_disp_mode; later cbCeDisp changes go
    ''' to ce_disp_mode instead.
    ''' </summary>
    Public Shared disp_ce_mode As Integer

    Public poll_class As New poll

    Private f_SendReq As formSendReq

    ''' <summary>
    ''' Private message numbers shared by the callbacks and WndProc. For WM_btn, WParam picks a BTN_
    ''' value and a nonzero LParam enables that button. For WM_comm_state, a nonzero WParam lights
    ''' the GEM lamp.
    ''' </summary>
    Private Const WM_btn As Integer = 3500
    Private Const WM_comm_state As Integer = 3501
    Private Const WM_s6f11_count As Integer = 3502
    Private Const WM_s5f1_count As Integer = 3503
    Private Const BTN_ENABLE As Integer = 0
    Private Const BTN_CANCEL As Integer = 1
    Private Const BTN_DISABLE As Integer = 2


    ''' <summary>
    ''' Order matters here. The shared references are set before anything can call back. cbSide is
    ''' restored from side.txt. The log window is created and its handle handed to DshLog before the
    ''' first OutLog. Only then are the lamps, combo boxes, ack list and work-procedure state set
    ''' up.
    ''' </summary>
    Private Sub formMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fm = Me

        Me.fm = Me
        class_formid.fm = Me
        h_main = Me.Handle
        Me.BASE_DIR = System.Environment.CurrentDirectory

        Left = 0
        Top = 0
        btnStart.Focus()
        ' With False, only Start is enabled until an engine is running.
        btn_control(False)


        ' read_side yields 0 (host) or 1 (equipment); it also sets cbSide itself when side.txt has
        ' a line.
        Me.cbSide.SelectedIndex = read_side()

        EngAPI.mleak_check_flag = Me.memory_leak_check_flag
        Me.cbBlock.SelectedIndex = 1

        ' On this branch Load returns before the log window exists, and sys_err = 1 keeps Start
        ' inert for the life of the form.
        If check_multiple_app_start() Then
            MessageBox.Show("EngAPI APP二重起動です。\nｴﾝｼﾞﾝを起動できません。終了させてください。")
            sys_err = 1
            Return
        End If

        ' setup LogWindow
        class_formid.fLog = New formLog
        class_formid.fLog.fm = Me
        Me.set_form_prop(class_formid.fLog)
        class_formid.fLog.Tag = 0
        class_formid.fLog = New formLog
        class_formid.fLog.Show()
        ' DshLog.init_log gets the handle of the formLog instance that has just been shown; OutLog
        ' writes through DshLog, so this has to come before the OutLog call further down.
        Threading.Thread.Sleep(10)
        DshLog.init_log(class_formid.fLog.Handle)
        class_formid.fLog.Show()

        lampGEMconnection.BackColor = Color.Black
        lampHSMS.BackColor = Color.Black
        lampLoad.BackColor = Color.Black
        lampProc.BackColor = Color.Black
        lampUnload.BackColor = Color.Black

        ' Places the main window just to the right of the log window, whose left edge is at the
        ' screen origin.
        Me.Left = class_formid.fLog.Width

        ' SIDE still holds what read_side returned, so this puts the same choice back into cbSide.
        Me.cbSide.SelectedIndex = Me.SIDE
        Me.cbBackup.SelectedIndex = read_backup()

        HSMS.init_icode_name()

        ' Setting SelectedIndex also raises cbCeDisp_SelectedIndexChanged, so ce_disp_mode takes
        ' the same value.
        Me.cbCeDisp.SelectedIndex = Me.OPT_S6F11_Log
        Me.disp_ce_mode = Me.cbCeDisp.SelectedIndex
        Me.cbInfo.SelectedIndex = 0

        formAckSet.restore_ack_list()

        Me.Left = class_formid.fLog.Width

        DshWpInfo.init_WP_state()

        OutLog("***** CyvaDor5 GEM Communication Engine  Demo Program Start *****")

        ' Reuses the product-info handler so the engine type, serial number and file time stamps
        ' are logged at startup.
        Me.btnSN_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Closing is refused while Start is disabled, which means an engine is running; the user has
    ''' to press Stop first. The side and backup choices are saved on every permitted close,
    ''' including after a start error.
    ''' </summary>
    Private Sub formMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Not btnStart.Enabled Then
            e.Cancel = True
            MessageBox.Show("ｴﾝｼﾞﾝを停止してから終了してください。" & Chr(&H2))
            Return
        End If
        If sys_err = 0 Then
            close_app_mutex()
            class_formid.fLog.tagx = 2
            class_formid.fLog.Close()
        End If
        save_side()
        save_backup()


        Me.start_end_flag = 0

    End Sub

    ' フォームのプロパティを設定する
    Sub set_form_prop(ByVal f As Form)
        ' Gives a child form the main window's icon, a fixed border and no maximize box.
        f.Icon = Me.Icon
        f.MaximizeBox = False
        f.FormBorderStyle = FormBorderStyle.FixedSingle
    End Sub

    ''' <summary>
    ''' Runs the whole start sequence: register the log window message, pick files by side, start
    ''' the engine, then register reserved variables and messages. After that it sets the data
    ''' format, the response wait, polling and the enable request. Any nonzero result along the way
    ''' takes the failure branch at the end.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Dim ret_val As Integer = 0

        If sys_err <> 0 Then Return

        ' Eng本体からのメッセージはこのアプリの formMain.wndProc で受信する。
        ' そのためウインドのハンドルを渡しておく
        EngAPI.set_log_handle(Me.Handle, wm_msg.WM_log)

        SIDE = cbSide.SelectedIndex
        ' The side is fixed here, before start, from the current combo selection.
        EngAPI.control_side = Me.SIDE


        ret_val = 0
        eng_class = New EngAPI
        Me.restore_SW = cbBackup.SelectedIndex ' 0または1のはず、
        ' Fills class_backup.restore_flag from restore.txt before the engine starts. A missing or
        ' short file leaves that value as it was, and the return code is not checked.
        read_restore_flag()
        Dim emsg As String = ""
        If SIDE = SIDE_HOST Then
            ' Each file is checked before start; a missing one shows a message and returns with no
            ' engine started and no button changed.
            If Not System.IO.File.Exists(Me.host_cnf_file) Then
                MessageBox.Show(" !! " & Me.host_cnf_file & " not found")
                Return
            End If
            If Not System.IO.File.Exists(Me.host_comm_file) Then
                MessageBox.Show(" !! " & Me.host_comm_file & " not found")
                Return
            End If
            ret_val = eng_class.start(Me.host_cnf_file, Me.host_comm_file, Me.restore_SW, emsg)
        Else
            If Not System.IO.File.Exists(Me.eq_cnf_file) Then
                MessageBox.Show(" !! " & Me.eq_cnf_file & " not found")
                Return
            End If
            If Not System.IO.File.Exists(Me.eq_comm_file) Then
                MessageBox.Show(" !! " & Me.eq_comm_file & " not found")
                Return
            End If
            ret_val = eng_class.start(Me.eq_cnf_file, Me.eq_comm_file, Me.restore_SW, emsg)
        End If

        '  ０正常終了   負異常終了
        If ret_val = 0 Then
            ' Runs only when the engine start returned 0; a nonzero result here also leads to the
            ' failure branch.
            ret_val = setup_rsvd_var_and_rcv_messageID()
        End If

        If ret_val = 0 Then

            ' ホスト、装置の両用
            control_enable_by_H_E()

            EngAPI.mdln_len_free = 1

            Dim form_n As Integer = Me.cbFormat.SelectedIndex
            ' Worked example: cbFormat index 0 gives form_n = 4. Any other index, including -1
            ' when nothing is selected, gives form_n = 2.
            If form_n = 0 Then form_n = 4 Else form_n = 2
            class_DataFormat.setup_data_format(Me, Me.eng_class, form_n)

            ' Set and logged after setup_data_format and before polling begins.
            EngAPI.rsp_sent_wait_time = 5000
            Me.OutLog("  ** rsp_sent_wait_time = " & EngAPI.rsp_sent_wait_time.ToString & " ms")

            ' インターバルポール
            Me.poll_class.start_poll()

            ' 通信制御
            Me.btnEnable.Enabled = False
            Me.btnDisable.Enabled = True
            Me.btnCancel.Enabled = True

            class_EnableComm.Enable(cback_enable, 111)
            Me.OutLog("---- Engine Started successfully ------------")
            Me.OutLog("")

        Else
            ' Clears the engine and puts the buttons back to the idle state of Start on and Stop
            ' off.
            eng_class.stop()
            btnStart.Enabled = True
            btnStop.Enabled = False
            Me.OutLog("")
            Me.OutLog("---- Engine Start Failed --------------------")
        End If

    End Sub

    ' 予約変数\メッセージ設定
    Private Function setup_rsvd_var_and_rcv_messageID() As Integer
        SIDE = Me.cbSide.SelectedIndex

        If SIDE = SIDE_HOST Then
            setup_host_job_list()
        End If


        ' 予約変数の設定とエンジンに登録されていない受信メッセージの登録
        Dim ret_val As Integer = class_SetRsvdVar.set_reserved_variable(Me)
        If ret_val = 0 Then
            ' 送受信メッセージのメッセージコードの採番とレポート項目の結びつけ
            ret_val = SECS2_MsgReg.set_SECS2_msg(SIDE)
        End If
        If ret_val < 0 Then
            eng_class.stop()
            Me.OutLog("---- Equipment Start Failed -----------------")
            Me.OutLog("")
        End If

        Return ret_val
    End Function

    ''' <summary>
    ''' btn_control(True) enables every button, including the four host-only ones, and the equipment
    ''' branch then turns those four off again.
    ''' </summary>
    Private Sub control_enable_by_H_E()
        Me.btn_control(True)
        Me.SIDE = Me.cbSide.SelectedIndex

        If Me.SIDE = SIDE_EQ Then
            btnS3F17.Enabled = False
            btnPort.Enabled = False
            btnS2F41.Enabled = False
            btnS2F49.Enabled = False
        Else
            btnS3F17.Enabled = True
            btnPort.Enabled = True
            btnS2F41.Enabled = True
            btnS2F49.Enabled = True
        End If
        ' The later assignments win, so timer_hsms polls the HSMS state every 50 ms and timer4
        ' ticks every 1000 ms.
        Me.timer_hsms.Interval = 1000
        Me.timer_hsms.Enabled = True
        Me.timer_hsms.Interval = 50
        Me.timer_hsms.Enabled = True

        Me.timer4.Interval = 1000
        Me.timer4.Enabled = True

        Me.btnEnable.Focus()

    End Sub

    ''' <summary>
    ''' Shutdown order: stop lamp updates, turn communication off and stop the work procedure, stop
    ''' polling and timers, and close child forms. The restore options are read from class_backup
    ''' and saved before eng_class.stop(), and the side is saved last.
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Me.timer_hsms.Enabled = False ' HSMS stateを更新しない。
        Me.control_disable()

        Me.poll_class.stop_poll()

        Timer3.Enabled = False
        Me.timer_hsms.Enabled = False
        Me.btnStop.Enabled = False

        class_form_info.close_all_form()

        save_restore_flag()
        eng_class.stop()
        Me.save_side()

        ' control_disable left Start disabled; btn_control(False) turns it back on and every other
        ' button off.
        Me.btn_control(False)

        btnStart.Enabled = True
        btnStart.Focus()
        Me.OutLog("")
        Me.OutLog("---- Engine Stopped -- ----------------------")
    End Sub

    ''' <summary>
    ''' Stops the work procedure through btnWpStop_Click. It then turns communication off only when
    ''' Enable is disabled, meaning communication is enabled or an enable is pending. Start is left
    ''' disabled and Stop enabled for the caller.
    ''' </summary>
    Private Sub control_disable()
        Me.lampHSMS.BackColor = Color.Black

        ' Nothing arguments are fine here, because the handler only calls class_wp_ope.stop_WP and
        ' swaps the WP buttons.
        btnWpStop_Click(Nothing, Nothing)
        If Not btnEnable.Enabled Then ' enable状態
            class_EnableComm.Disable(cback_disable, 0)
            Me.OutLog(" disable communication")
        End If
        Me.btn_control(False)
        btnStart.Enabled = False
        Me.btnStop.Enabled = True

        Me.timer_hsms.Enabled = False ' HSMS stateを更新しない。
        Me.Timer2.Enabled = False

        class_form_info.close_all_form()
        Me.lampGEMconnection.BackColor = Color.Black

    End Sub

    ''' <summary>
    ''' Each child-form handler follows one pattern: a new instance stored in class_formid, its
    ''' button disabled, and registration with class_form_info under its FX_ id so that
    ''' close_all_form can close it at stop.
    ''' </summary>
    Private Sub btnAl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAl.Click
        class_formid.fAL = New formAL
        set_form_prop(class_formid.fAL)
        class_formid.fAL.Show()
        Me.btnAl.Enabled = False
        class_form_info.set_form_info(class_form_info.FX_AL, class_formid.fAL)
    End Sub

    Private Sub btnCar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCar.Click
        class_formid.fCAR = New formCAR
        set_form_prop(class_formid.fCAR)
        class_formid.fCAR.Show()
        Me.btnCar.Enabled = False
        class_form_info.set_form_info(class_form_info.FX_CAR, class_formid.fCAR)
    End Sub

    Private Sub btnCe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCe.Click
        ' Unlike most handlers, this one does not call set_form_prop, so formCE keeps its own icon
        ' and border.
        class_formid.fCE = New formCE()
        class_formid.fCE.Show()
        Me.btnCe.Enabled = False
        class_form_info.set_form_info(class_form_info.FX_CE, class_formid.fCE)
    End Sub

    Private Sub btnCj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCj.Click
        class_formid.fCJ = New formCJ()
        set_form_prop(class_formid.fCJ)
        class_formid.fCJ.Show()
        Me.btnCj.Enabled = False
        class_form_info.set_form_info(class_form_info.FX_CJ, class_formid.fCJ)
    End Sub

    Private Sub btnDv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDv.Click
        class_formid.fDV = New formDV
        set_form_prop(class_formid.fDV)
        class_formid.fDV.Show()
        Me.btnDv.Enabled = False
        class_form_info.set_form_info(class_form_info.FX_DV, class_formid.fDV)
    End Sub

    Private Sub btnEc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEc.Click
        class_formid.fEC = New formEC
        set_form_prop(class_formid.fEC)
        class_formid.fEC.Show()
        Me.btnEc.Enabled = False
        class_form_info.set_form_info(class_form_info.FX_EC, class_formid.fEC)
    End Sub

    Private Sub btnLimit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLimit.Click
        class_formid.fLIMIT = New formLIMIT
        set_form_prop(class_formid.fLIMIT)
        class_formid.fLIMIT.Show()
        Me.btnLimit.Enabled = False
        class_form_info.set_form_info(class_form_info.FX_LIMIT, class_formid.fLIMIT)
    End Sub

    Private Sub btnPp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPp.Click
        class_formid.fPP = New formPP
        set_form_prop(class_formid.fPP)
        class_formid.fPP.Show()
        Me.btnPp.Enabled = False
        class_form_info.set_form_info(class_form_info.FX_PP, class_formid.fPP)
    End Sub

    Private Sub btnFpp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFpp.Click
        class_formid.fFPP = New formFPP
        set_form_prop(class_formid.fFPP)
        class_formid.fFPP.Show()
        Me.btnFpp.Enabled = False
        class_form_info.set_form_info(class_form_info.FX_FPP, class_formid.fFPP)
    End Sub

    Private Sub btnPrj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrj.Click
        class_formid.fPRJ = New formPRJ
        set_form_prop(class_formid.fPRJ)
        class_formid.fPRJ.Show()
        Me.btnPrj.Enabled = False
        class_form_info.set_form_info(class_form_info.FX_PRJ, class_formid.fPRJ)
    End Sub

    Private Sub btnRcp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRcp.Click
        class_formid.fRCP = New formRCP
        set_form_prop(class_formid.fRCP)
        class_formid.fRCP.Show()
        Me.btnRcp.Enabled = False
        class_form_info.set_form_info(class_form_info.FX_RCP, class_formid.fRCP)
    End Sub

    Private Sub btnRp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRp.Click
        class_formid.fRP = New formRP
        set_form_prop(class_formid.fRP)
        class_formid.fRP.Show()
        Me.btnRp.Enabled = False
        class_form_info.set_form_info(class_form_info.FX_RP, class_formid.fRP)
    End Sub

    Private Sub btnSpool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpool.Click
        class_formid.fSPOOL = New formSPOOL
        set_form_prop(class_formid.fSPOOL)
        class_formid.fSPOOL.Show()
        Me.btnSpool.Enabled = False
        class_form_info.set_form_info(class_form_info.FX_SPOOL, class_formid.fSPOOL)
    End Sub

    Private Sub btnSubst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubst.Click
        class_formid.fSUBST = New formSUBST
        set_form_prop(class_formid.fSUBST)
        class_formid.fSUBST.Show()
        Me.btnSubst.Enabled = False
        class_form_info.set_form_info(class_form_info.FX_SUBST, class_formid.fSUBST)
    End Sub

    Private Sub btnSv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSv.Click
        class_formid.fSV = New formSV
        set_form_prop(class_formid.fSV)
        class_formid.fSV.Show()
        Me.btnSv.Enabled = False
        class_form_info.set_form_info(class_form_info.FX_SV, class_formid.fSV)
    End Sub

    Private Sub btnV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnV.Click
        ' Like btnCe_Click, this one skips set_form_prop.
        class_formid.fV = New formV
        class_formid.fV.Show()
        Me.btnV.Enabled = False
        class_form_info.set_form_info(class_form_info.FX_V, class_formid.fV)
    End Sub

    Private Sub btnTrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTrace.Click
        class_formid.fTRACE = New formTRACE
        set_form_prop(class_formid.fTRACE)
        class_formid.fTRACE.Show()
        Me.btnTrace.Enabled = False
        class_form_info.set_form_info(class_form_info.FX_TRACE, class_formid.fTRACE)
    End Sub

    Private Sub btnTermMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTermMsg.Click
        class_formid.fS10F1 = New formS10F1()
        set_form_prop(class_formid.fS10F1)
        btnTermMsg.Enabled = False
        class_formid.fS10F1.Show()
        class_form_info.set_form_info(class_form_info.FX_TERM_MSG, class_formid.fS10F1)
    End Sub

    Private Sub btnMsgSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMsgSend.Click
        ' This form is kept in a private field rather than in class_formid, but it is still
        ' registered for close_all_form.
        Me.f_SendReq = New formSendReq()
        Me.btnMsgSend.Enabled = False
        set_form_prop(f_SendReq)
        f_SendReq.Show()
        class_form_info.set_form_info(class_form_info.FX_SEND_REQ, f_SendReq)
    End Sub

    ''' <summary>
    ''' A return code of 0 or more means the request was accepted; the lamp turns yellow as pending
    ''' until callback_enable posts WM_comm_state. A negative code leaves the buttons and lamp
    ''' unchanged.
    ''' </summary>
    Private Sub btnEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnable.Click
        Dim rc As Integer = class_EnableComm.Enable(cback_enable, 111)
        Me.OutLog("  enable() ei = " & rc.ToString & vbLf)
        If rc >= 0 Then
            btnEnable.Enabled = False
            btnDisable.Enabled = True
            btnCancel.Enabled = True
            Me.lampGEMconnection.BackColor = Color.Yellow
        End If
    End Sub

    ''' <summary>
    ''' Shared, so it reaches the form only through SendMessage to h_main. end_status 0 lights the
    ''' lamp lime and disables Cancel. Any other status enables Enable, disables Disable and Cancel,
    ''' and turns the lamp black. It returns 0 in both cases.
    ''' </summary>
    Private Shared Function callback_enable(ByVal end_status As Integer, ByVal upara As UInteger) As Integer
        DshLog.log("  ! enable callback() end_status = " & end_status.ToString & vbLf)
        If end_status = 0 Then
            WinAPI.SendMessage(h_main, WM_comm_state, 1, 0)
            WinAPI.SendMessage(h_main, WM_btn, BTN_CANCEL, 0)
        Else
            WinAPI.SendMessage(h_main, WM_btn, BTN_ENABLE, 1)
            WinAPI.SendMessage(h_main, WM_btn, BTN_DISABLE, 0)
            WinAPI.SendMessage(h_main, WM_btn, BTN_CANCEL, 0)
            WinAPI.SendMessage(h_main, WM_comm_state, 0, 0)
        End If
        Return 0
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' Cancels the pending enable and resets the buttons and lamp at once; no callback is
        ' involved.
        class_EnableComm.CancelEnable()
        btnEnable.Enabled = True
        btnDisable.Enabled = False
        btnCancel.Enabled = False
        Me.lampGEMconnection.BackColor = Color.Black
    End Sub

    Private Sub btnDisable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisable.Click
        ' The return value of Disable is not checked; the buttons are reset whatever it returns.
        class_EnableComm.Disable(cback_disable, 0)
        ' Enable comes back here, not in callback_disable, which the engine stop also runs.
        btnEnable.Enabled = True
        btnCancel.Enabled = False
        btnDisable.Enabled = False
    End Sub

    ''' <summary>
    ''' Nonzero end_status means disable did not complete: the lamp goes lime again, Enable is
    ''' turned on and Disable off. On success only the lamp is turned black; button state is left to
    ''' btnDisable_Click or control_disable.
    ''' </summary>
    Private Shared Function callback_disable(ByVal end_status As Integer, ByVal upara As UInteger) As Integer
        DshLog.log("  ! disable callback() end_status = " & end_status.ToString & vbLf)
        If Not end_status = 0 Then
            WinAPI.SendMessage(h_main, WM_comm_state, 1, 0)
            WinAPI.SendMessage(h_main, WM_btn, BTN_ENABLE, 1)
            WinAPI.SendMessage(h_main, WM_btn, BTN_DISABLE, 0)
        Else
            WinAPI.SendMessage(h_main, WM_comm_state, 0, 0)
        End If

        Return 0
    End Function

    Public Sub reset_fhsms()
        Me.fhsms = Nothing
    End Sub

    Public Function get_s6f11_disp_mode() As Integer
        ' Returns the value captured in Load, not ce_disp_mode, which follows later cbCeDisp
        ' changes.
        Return Me.disp_ce_mode
    End Function


    Private Sub btnAck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAck.Click
        class_formid.fAckSet = New formAckSet
        set_form_prop(class_formid.fAckSet)

        Me.btnAck.Enabled = False
        class_formid.fAckSet.Show()
        class_form_info.set_form_info(class_form_info.FX_ACKSET, class_formid.fAckSet)
    End Sub

    Private Sub txtCommState_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Returns when no EngAPI instance exists; otherwise it logs the shared GEM_comm_state
        ' number as it stands.
        If eng_class Is Nothing Then
            Return
        End If
        Dim st As Integer = EngAPI.GEM_comm_state
        Me.OutLog("  EQ comm state = " & st.ToString & vbCrLf)

        Select Case st
            Case sim_const.ST_COMMUNICATING
        End Select
    End Sub

    Private Sub btnRtc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub btnPod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub


    ''' <summary>
    ''' S2F41, S2F49, S3F17 and Port are enabled only on the host side, by control_enable_by_H_E.
    ''' </summary>
    Private Sub btnS2F41_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS2F41.Click
        class_formid.fS2F41 = New formS2F41
        set_form_prop(class_formid.fS2F41)
        class_formid.fS2F41.Show()
        Me.btnS2F41.Enabled = False
        class_form_info.set_form_info(class_form_info.FX_S2F41, class_formid.fS2F41)
    End Sub

    Private Sub btnS2F49_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS2F49.Click
        class_formid.fS2F49 = New formS2F49
        set_form_prop(class_formid.fS2F49)
        class_formid.fS2F49.Show()
        Me.btnS2F49.Enabled = False
        class_form_info.set_form_info(class_form_info.FX_S2F49, class_formid.fS2F49)
    End Sub

    Private Sub btnS3F17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS3F17.Click
        class_formid.fS3F17 = New formS3F17
        set_form_prop(class_formid.fS3F17)
        class_formid.fS3F17.Show()
        Me.btnS3F17.Enabled = False
        class_form_info.set_form_info(class_form_info.FX_S3F17, class_formid.fS3F17)
    End Sub

    Private Sub btnPort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPort.Click
        class_formid.fPORT = New formPort
        set_form_prop(class_formid.fPORT)
        class_formid.fPORT.Show()
        Me.btnPort.Enabled = False
        class_form_info.set_form_info(class_form_info.FX_PORT, class_formid.fPORT)
    End Sub

    Private Sub setup_host_job_list()
        Dim err_str As String = ""
        ' This path is built from the current directory plus "CyvaDor5\cnf\JobSche.txt", not from
        ' the ..\cnf paths used at start. A missing file is logged, and the start goes on without
        ' a job list.
        Dim fname As String = System.Environment.CurrentDirectory & "\" & "CyvaDor5\cnf\JobSche.txt"
        If Not System.IO.File.Exists(fname) Then
            Me.OutLog("!!!! " & fname & "  が見つかりません。準備してください")
            Return
        End If

        Me.OutLog("  * JobList setup" & Chr(&HA))

        ' A negative result logs err_str and a blank line; the start still goes on.
        If ElriVan.dsh_job_list.JOB_setup_job_list(fname, err_str) < 0 Then
            Me.OutLog("Job_setup_job_list() error " & err_str & Chr(&HA))
            Me.CrLf()
        End If
        Me.OutLog("  * JobList setup end" & Chr(&HA))
    End Sub

    ''' <summary>
    ''' A bare file name, so it resolves against the current directory at the time of the call. It
    ''' holds the side index as digits with no line break.
    ''' </summary>
    Const side_file = "side.txt" ' 稼働開始時の立ち上げ時のcbの状態を保存する

    Private strmW As System.IO.StreamWriter
    Private strmR As System.IO.StreamReader

    Private Sub save_side()
        Dim fname As String = System.Environment.CurrentDirectory
        ' Writes cbSide.SelectedIndex, for example "0" for host, or "-1" when nothing is selected.
        strmW = New System.IO.StreamWriter(Me.side_file)
        Dim str As String = Me.cbSide.SelectedIndex.ToString
        strmW.Write(str)
        strmW.Close()
    End Sub

    ''' <summary>
    ''' Returns equipment when the file is missing or its first line is empty. Example: "0" gives
    ''' host, while "1" or "5" gives equipment, since any nonzero number counts. Text that is not a
    ''' number makes Convert.ToInt32 throw.
    ''' </summary>
    Private Function read_side() As Integer
        Dim fname As String = System.Environment.CurrentDirectory
        SIDE = SIDE_EQ
        If Not System.IO.File.Exists(Me.side_file) Then Return SIDE

        strmR = New System.IO.StreamReader(Me.side_file)
        Dim line_rd As String = strmR.ReadLine
        ' In Visual Basic, comparing a String with Nothing treats Nothing as an empty string, so
        ' both end of file and an empty line skip the parse.
        If Not line_rd = Nothing Then
            If System.Convert.ToInt32(line_rd) <> 0 Then
                SIDE = SIDE_EQ
            Else
                SIDE = SIDE_HOST
            End If
            Me.cbSide.SelectedIndex = SIDE
        End If
        strmR.Close()
        Return SIDE
    End Function

    Function get_side() As Integer
        Return SIDE
    End Function

    ''' <summary>
    ''' ck_host and ck_equip read the current SIDE field, so they follow the last assignment from
    ''' cbSide.
    ''' </summary>
    Function ck_host() As Boolean
        If SIDE = SIDE_HOST Then Return True
        Return False
    End Function

    Function ck_equip() As Boolean
        If SIDE = SIDE_EQ Then Return True
        Return False
    End Function

    ' 復元開始時の立ち上げ時のcbの状態を保存する
    Const backup_file = "backup.txt"

    ''' <summary>
    ''' Same format as side.txt: cbBackup's index written as digits.
    ''' </summary>
    Private Sub save_backup()
        strmW = New System.IO.StreamWriter(Me.backup_file)
        Dim str As String = Me.cbBackup.SelectedIndex.ToString
        strmW.Write(str)
        strmW.Close()
    End Sub

    ''' <summary>
    ''' Returns 1 for any nonzero number in the first line and 0 when the file is missing or holds
    ''' "0". An empty file gives Nothing from ReadLine, which Convert.ToInt32 turns into 0.
    ''' </summary>
    Private Function read_backup() As Integer
        Dim ret_val As Integer = 0

        If Not System.IO.File.Exists(backup_file) Then Return ret_val

        strmR = New System.IO.StreamReader(Me.backup_file)
        If strmR Is Nothing Then Return ret_val

        Dim line_rd As String = strmR.ReadLine

        Const null = Chr(0)
        If Not line_rd = null Then
            If System.Convert.ToInt32(line_rd) <> 0 Then
                ret_val = 1
            End If
        End If
        strmR.Close()

        Return ret_val
    End Function

    Const restore_file = "restore.txt"
    ''' <summary>
    ''' Writes twelve flags, one per line, in the fixed order EC, SV, DV, RP, CE, PP, FPP, RCP, PRJ,
    ''' CJ, CAR, SUBST. read_restore_flag parses that same order by position, so a new flag has to
    ''' be added to both in step.
    ''' </summary>
    Private Sub save_restore_flag()
        Dim rest_opt As class_backup.T_RESTORE_OPTION = New class_backup.T_RESTORE_OPTION
        class_backup.get_restore_flag(rest_opt)
        strmW = New System.IO.StreamWriter(Me.restore_file)
        Dim str As String
        str = rest_opt.EC_flag.ToString() : strmW.WriteLine(str)
        str = rest_opt.SV_flag.ToString() : strmW.WriteLine(str)
        str = rest_opt.DV_flag.ToString() : strmW.WriteLine(str)
        str = rest_opt.RP_flag.ToString() : strmW.WriteLine(str)
        str = rest_opt.CE_flag.ToString() : strmW.WriteLine(str)
        str = rest_opt.PP_flag.ToString() : strmW.WriteLine(str)
        str = rest_opt.FPP_flag.ToString() : strmW.WriteLine(str)
        str = rest_opt.RCP_flag.ToString() : strmW.WriteLine(str)
        str = rest_opt.PRJ_flag.ToString() : strmW.WriteLine(str)
        str = rest_opt.CJ_flag.ToString() : strmW.WriteLine(str)
        str = rest_opt.CAR_flag.ToString() : strmW.WriteLine(str)
        str = rest_opt.SUBST_flag.ToString() : strmW.WriteLine(str)
        strmW.Close()
    End Sub

    ''' <summary>
    ''' Returns -1 when the file is missing or has fewer than twelve lines, and 0 after all twelve
    ''' parse. class_backup.restore_flag is assigned only in the full case. Example: a file of five
    ''' lines jumps to close_file when the sixth ReadLine returns Nothing, so it returns -1 and
    ''' restore_flag is unchanged.
    ''' </summary>
    Private Function read_restore_flag() As Integer
        Dim ret_val As Integer = -1
        Dim rest_opt As New CYVADOR.class_backup.T_RESTORE_OPTION
        Dim str As String

        If Not System.IO.File.Exists(Me.restore_file) Then Return ret_val
        strmR = New System.IO.StreamReader(Me.restore_file)
        str = strmR.ReadLine
        ' The same end-of-file test follows each read below, each one jumping straight to the
        ' shared Close.
        If str = Nothing Then GoTo close_file
        rest_opt.EC_flag = System.Int32.Parse(str)
        str = strmR.ReadLine : If str = Nothing Then GoTo close_file
        rest_opt.SV_flag = System.Int32.Parse(str)
        str = strmR.ReadLine : If str = Nothing Then GoTo close_file
        rest_opt.DV_flag = System.Int32.Parse(str)
        str = strmR.ReadLine : If str = Nothing Then GoTo close_file
        rest_opt.RP_flag = System.Int32.Parse(str)
        str = strmR.ReadLine : If str = Nothing Then GoTo close_file
        rest_opt.CE_flag = System.Int32.Parse(str)
        str = strmR.ReadLine : If str = Nothing Then GoTo close_file
        rest_opt.PP_flag = System.Int32.Parse(str)
        str = strmR.ReadLine : If str = Nothing Then GoTo close_file
        rest_opt.FPP_flag = System.Int32.Parse(str)
        str = strmR.ReadLine : If str = Nothing Then GoTo close_file
        rest_opt.RCP_flag = System.Int32.Parse(str)
        str = strmR.ReadLine : If str = Nothing Then GoTo close_file
        rest_opt.PRJ_flag = System.Int32.Parse(str)
        str = strmR.ReadLine : If str = Nothing Then GoTo close_file
        rest_opt.CJ_flag = System.Int32.Parse(str)
        str = strmR.ReadLine : If str = Nothing Then GoTo close_file
        rest_opt.CAR_flag = System.Int32.Parse(str)
        str = strmR.ReadLine : If str = Nothing Then GoTo close_file
        rest_opt.SUBST_flag = System.Int32.Parse(str)
        ret_val = 0
        class_backup.restore_flag = rest_opt
close_file:
        strmR.Close()

        Return ret_val
    End Function

    ' 多重起動のチェックをする
    Private app_mutex As Threading.Mutex = Nothing
    Private Function check_multiple_app_start() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Disposes the mutex if one is held and clears the field, so a second call does nothing.
    ''' </summary>
    Private Sub close_app_mutex()
        If app_mutex IsNot Nothing Then
            app_mutex.Dispose()
            app_mutex = Nothing
        End If
    End Sub

    ' ログウインドへ出力する
    Public Sub OutLog(ByVal str As String)
        DshLog.log(str & Chr(&HA))
    End Sub

    ''' <summary>
    ''' Passes vbLf into OutLog, which adds another, so the log gets a blank line.
    ''' </summary>
    Public Sub CrLf()
        OutLog(vbLf)
    End Sub

    Private Sub close_child_window()
        If class_formid.fS10F1 IsNot Nothing Then class_formid.fS10F1.Close()
        If class_formid.fAL IsNot Nothing Then class_formid.fAL.Close()
        If class_formid.fCAR IsNot Nothing Then class_formid.fCAR.Close()
        If class_formid.fCE IsNot Nothing Then class_formid.fCE.Close()
        If class_formid.fCJ IsNot Nothing Then class_formid.fCJ.Close()
        If class_formid.fDV IsNot Nothing Then class_formid.fDV.Close()
        If class_formid.fEC IsNot Nothing Then class_formid.fEC.Close()
        If class_formid.fLIMIT IsNot Nothing Then class_formid.fLIMIT.Close()
        If class_formid.fPP IsNot Nothing Then class_formid.fPP.Close()
        If class_formid.fPRJ IsNot Nothing Then class_formid.fPRJ.Close()
        If class_formid.fRCP IsNot Nothing Then class_formid.fRCP.Close()
        If class_formid.fRP IsNot Nothing Then class_formid.fRP.Close()
        If class_formid.fSPOOL IsNot Nothing Then class_formid.fSPOOL.Close()
        If class_formid.fSUBST IsNot Nothing Then class_formid.fSUBST.Close()
        If class_formid.fSV IsNot Nothing Then class_formid.fSV.Close()
        If class_formid.fTRACE IsNot Nothing Then class_formid.fTRACE.Close()
        If class_formid.fV IsNot Nothing Then class_formid.fV.Close()
        If class_formid.fRestore IsNot Nothing Then class_formid.fRestore.Close()
    End Sub

    ''' <summary>
    ''' True means an engine is running: Start goes off and every function button goes on, including
    ''' the host-only ones. Only when True are the WP buttons set: Start on, Stop and LoadStop off,
    ''' and Monitor on only when no monitor form exists. With False the WP buttons keep their state.
    ''' </summary>
    Private Sub btn_control(ByVal f As Boolean)
        If Not f Then
            Me.btnStart.Enabled = True
        Else
            Me.btnStart.Enabled = False
        End If
        Me.btnStop.Enabled = f
        Me.btnEnable.Enabled = f
        Me.btnDisable.Enabled = f
        Me.btnCancel.Enabled = f

        Me.btnV.Enabled = f
        Me.btnEc.Enabled = f
        Me.btnSv.Enabled = f
        Me.btnDv.Enabled = f
        Me.btnCe.Enabled = f
        Me.btnRp.Enabled = f
        Me.btnAl.Enabled = f
        Me.btnPp.Enabled = f
        Me.btnFpp.Enabled = f
        Me.btnTrace.Enabled = f
        Me.btnSpool.Enabled = f
        Me.btnLimit.Enabled = f
        Me.btnCar.Enabled = f
        Me.btnPrj.Enabled = f
        Me.btnCj.Enabled = f
        Me.btnRcp.Enabled = f
        Me.btnTermMsg.Enabled = f
        Me.btnSubst.Enabled = f

        Me.btnS2F41.Enabled = f
        Me.btnS2F49.Enabled = f
        Me.btnS3F17.Enabled = f
        Me.btnPort.Enabled = f

        Me.btnRestore.Enabled = f
        Me.btnMsgSend.Enabled = f

        Me.grbScienario.Enabled = f
        Me.btnAck.Enabled = f

        If f Then
            Me.btnWpStart.Enabled = True
            Me.btnWpStop.Enabled = False
            Me.btnLoadStop.Enabled = False
            If class_wp_ope.f_monitor Is Nothing Then
                Me.btnMonitor.Enabled = True
            Else
                Me.btnMonitor.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Logs the engine type and serial number from EngAPI, then the last-write times of three
    ''' libraries and the executable in the current directory.
    ''' </summary>
    Private Sub btnSN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSN.Click
        Me.OutLog("")
        Me.OutLog("----- 製品情報 --------------------------------")
        Me.OutLog("")

        ' Engineの製品種類の名前の読み出し
        Dim str As String = EngAPI.engine_type
        Me.OutLog("     " & str)
        ' Engineの製造番号の読み出し
        str = EngAPI.SN
        Me.OutLog("     S/N : " & str)
        Me.OutLog("")
        Me.OutLog("----- File Time Stamp -----")
        Dim my_dir As String = System.Environment.CurrentDirectory
        Dim sys_dir As String = System.Environment.SystemDirectory
        Me.OutLog("  Current Directory?")
        disp_time_stamp(my_dir, "CyvaDor5-64.dll")
        disp_time_stamp(my_dir, "dshdr2-64.dll")
        disp_time_stamp(my_dir, "BelviRen-64.dll")

        disp_time_stamp(my_dir, "Eng5AppVbDemo64.exe")
        Me.OutLog("")

    End Sub

    ''' <summary>
    ''' Pads the file name to 20 characters so the times line up; for example a 7-character name
    ''' gets 13 trailing spaces. A missing file prints N/A instead of a time.
    ''' </summary>
    Private Sub disp_time_stamp(ByVal dir As String, ByVal fname As String)
        Dim dt As DateTime
        Dim fpath As String
        Dim sfname As String = fname.PadRight(20, " ")
        fpath = dir & "\" & fname
        If System.IO.File.Exists(fpath) Then
            dt = System.IO.File.GetLastWriteTime(fpath)
            Me.OutLog("     " & sfname & " : " & dt.ToString)
        Else
            Me.OutLog("     " & sfname & " : N/A")
        End If
    End Sub

    Private Sub btnCkBackup_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCkBackup.Click
        ' Load sets cbInfo to index 0; both the index and the item's text go to ExamineBackupFile.
        Dim opt As Integer = Me.cbInfo.SelectedIndex
        class_ExamineBackupFile.ExamineBackupFile(Me, opt, Me.cbInfo.Items(Me.cbInfo.SelectedIndex).ToString)
    End Sub

    Dim s1f13_send As Integer = 0
    ''' <summary>
    ''' Writes the current counter to EngAPI and then advances it, so successive clicks write 0, 1,
    ''' 2, 0 and so on.
    ''' </summary>
    Private Sub btnS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        EngAPI.S1F13_send = s1f13_send
        Me.OutLog(" s1f13_send set val=" & s1f13_send.ToString)
        s1f13_send = s1f13_send + 1
        If s1f13_send > 2 Then s1f13_send = 0
    End Sub

    Private Sub btnG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Sets the fpt flag to 0 and then logs the value that EngAPI reports back.
        HSMS.D_set_fpt_flag(0)
        Dim val As Integer = EngAPI.S1F13_send
        Me.OutLog(" s1f13_send get val=" & val.ToString)
    End Sub

    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim log_str As String
        Dim bf As Boolean
        Select Case m.Msg
            Case WM_btn
                ' Example: SendMessage(h_main, WM_btn, BTN_ENABLE, 1) arrives with WParam 0, which
                ' picks btnEnable, and LParam 1, which sets bf True and enables it.
                bf = True : If m.LParam = 0 Then bf = False
                Select Case m.WParam
                    Case BTN_ENABLE : btnEnable.Enabled = bf
                    Case BTN_CANCEL : btnCancel.Enabled = bf
                    Case BTN_DISABLE : btnDisable.Enabled = bf
                End Select
            Case WM_comm_state
                If m.WParam = 0 Then
                    Me.lampGEMconnection.BackColor = Color.Black
                Else
                    Me.lampGEMconnection.BackColor = Color.Lime
                End If

            Case wm_msg.WM_wp_end

                ' When the work procedure ends, this stops it through class_wp_ope and restores
                ' the WP buttons, as btnWpStop_Click does.
                class_wp_ope.stop_WP(Me) ' WPを停止する。
                Me.btnWpStart.Enabled = True
                Me.btnWpStop.Enabled = False

            Case wm_msg.WM_load_lamp

                ' For the three lamp messages, a zero WParam shows black and any other value lime.
                If m.WParam = IntPtr.Zero Then
                    lampLoad.BackColor = Color.Black
                Else
                    lampLoad.BackColor = Color.Lime
                End If

            Case wm_msg.WM_proc_lamp

                If m.WParam = IntPtr.Zero Then
                    lampProc.BackColor = Color.Black
                Else
                    lampProc.BackColor = Color.Lime
                End If

            Case wm_msg.WM_unload_lamp

                If m.WParam = IntPtr.Zero Then
                    lampUnload.BackColor = Color.Black
                Else
                    lampUnload.BackColor = Color.Lime
                End If
            Case wm_msg.WM_log
                ' WParam points to an ANSI string, the format registered through set_log_handle in
                ' btnStart_Click.
                log_str = Runtime.InteropServices.Marshal.PtrToStringAnsi(m.WParam)
                OutLog(log_str)
        End Select
        MyBase.WndProc(m)
    End Sub

    Private Sub btnTransaction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Sets the fpt flag to 1 before logging the counts from six engine queues.
        HSMS.D_set_fpt_flag(1)

        Me.OutLog("")
        Me.OutLog("----- Incomplete Transaction on dshgemlib engine")
        Dim rc As Integer = MsgSendReq.any_send_req_queue() ' Sending Request を返すロジック
        Me.OutLog("    send request = " & rc.ToString)
        rc = MsgSendReq.any_recv_rsp_queue() ' Waiting Response を返すロジック
        Me.OutLog("    recv response= " & rc.ToString)
        rc = MsgRecvReq.any_recv_req_queue() ' Reply required を返すロジック
        Me.OutLog("    recv request = " & rc.ToString)
        rc = MsgRecvReq.any_send_rsp_queue() ' Ready to Send Reply を返すロジック
        Me.OutLog("    send response= " & rc.ToString)
        rc = MsgPassReq.any_pass_app_list_queue
        Me.OutLog("    msg for app-1= " & rc.ToString)

        rc = MsgRecvProc.any_proc_req_queue()
        Me.OutLog("    proc req msg = " & rc.ToString)

    End Sub

    Private Sub btnDebug_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDebug.Click
    End Sub

    ''' <summary>
    ''' Defaults to 1, matching the cbBlock index that Load selects; other classes read it through
    ''' get_send_mode.
    ''' </summary>
    Public block_mode As Integer = 1
    Private Sub cbBlock_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbBlock.SelectedIndexChanged
        Me.block_mode = Me.cbBlock.SelectedIndex
    End Sub

    Public Function get_send_mode() As Integer
        Return Me.block_mode
    End Function

    Private Sub btnGC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGC.Click
        ' Runs a full garbage collection on demand.
        GC.Collect()
    End Sub


    Private Sub timer_hsms_Tick_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timer_hsms.Tick
        ' HSMS_state 0 shows lime; any other value shows black.
        Dim state As Integer = EngAPI.HSMS_state
        If state = 0 Then
            lampHSMS.BackColor = Color.Lime
        Else
            lampHSMS.BackColor = Color.Black
        End If
    End Sub

    Private Sub btnWpStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWpStart.Click
        ' Load-stop is offered only on the equipment side.
        If SIDE = SIDE_HOST Then
            btnLoadStop.Enabled = False
        Else
            btnLoadStop.Enabled = True
        End If
        btnWpStop.Enabled = True
        btnWpStart.Enabled = False

        class_wp_ope.start_WP(Me)

        Return

    End Sub

    Private Sub btnWpStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWpStop.Click
        ' control_disable also calls this handler with Nothing arguments during shutdown.
        class_wp_ope.stop_WP(Me)
        btnWpStart.Enabled = True
        btnWpStop.Enabled = False
    End Sub

    Private Sub btnLoadStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadStop.Click
        ' Requests the end through DshWpInfo and disables the button; btn_control(True) or the
        ' next WP start sets it again.
        DshWpInfo.set_end_reservation()
        btnLoadStop.Enabled = False
    End Sub

    Private Sub btnState_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnState.Click
        Me.OutLog("")
        Me.OutLog("***** WP state *********************")
        Me.OutLog("  load    state    : " & DshWpInfo.get_load_state().ToString())
        Me.OutLog("  process state    : " & DshWpInfo.get_proc_state().ToString())
        Me.OutLog("  unload state     : " & DshWpInfo.get_unload_state().ToString())

    End Sub

    Private Sub btnMonitor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMonitor.Click
        ' The monitor is opened as class_wp_ope.start_WP does; closing it gives the button back.
        If class_wp_ope.f_monitor Is Nothing Then
            class_wp_ope.f_monitor = New formMonitor
            ' Reading Handle creates the window handle before Show, so h_monitor is valid as soon
            ' as it is stored.
            class_wp_ope.h_monitor = class_wp_ope.f_monitor.Handle
            Me.set_form_prop(class_wp_ope.f_monitor)
            class_wp_ope.f_monitor.Show(Me)
            class_form_info.set_form_info(class_form_info.FX_WP, class_wp_ope.f_monitor)
        End If
        Me.btnMonitor.Enabled = False
    End Sub


    Private Sub timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
    End Sub

    Private Sub cbCeDisp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCeDisp.SelectedIndexChanged
        ' Load raises this event too when it sets cbCeDisp, so ce_disp_mode starts equal to
        ' OPT_S6F11_Log.
        Me.ce_disp_mode = Me.cbCeDisp.SelectedIndex
    End Sub
    ''' <summary>
    ''' Starts at 1 and is read by other classes through get_ce_disp_mode.
    ''' </summary>
    Private ce_disp_mode As Integer = 1
    Public Function get_ce_disp_mode() As Integer
        Return Me.ce_disp_mode
    End Function

    Private Sub btnFocusLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFocusLog.Click
        ' Focuses the log window and then the main window again.
        class_formid.fLog.Focus()
        Me.Focus()
    End Sub

    ''' <summary>
    ''' A relative path, resolved against the current directory when Process.Start runs.
    ''' </summary>
    Const LogMonEXE As String = "..\logmon2\logmon2.exe"

    Private Sub btnHSMSMon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHSMSMon.Click
        ' logmon2.exeを起動する。
        Dim nics As class_Network = New class_Network()
        Dim n As Integer

        ' Lists the host name and every address class_Network found. The monitor starts only when
        ' there is at least one address, with the first one as its command-line argument.
        OutLog(" My Host Name = " & nics.host_name)
        OutLog(" IP count     = " & nics.ip_count.ToString)
        For n = 0 To nics.ip_count - 1
            OutLog("    ip = " & nics.ip_list(n))
        Next

        If nics.ip_count > 0 Then

            ' LogMon2.exeを起動する
            If System.Diagnostics.Process.GetProcessesByName(System.IO.Path.GetFileNameWithoutExtension(System.IO.Path.GetFileName(LogMonEXE))).Length = 0 Then
                System.Diagnostics.Process.Start(LogMonEXE, nics.ip_list(0))
                OutLog(" ! logmon2.exeを起動しました。")
            Else
                OutLog(" ! logmon2.exe は既に動作中です。")
                Return
            End If
        Else
            OutLog(" ! LogMon2.exeを起動できませんでした。" & Chr(2))
        End If

    End Sub

    Private Sub btnFreeTrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFreeTrid.Click
        Dim free_trid As Integer = 0
        ' The count is read back from free_trid after the call; rc is not checked, so free_trid
        ' stays 0 if the call leaves it untouched.
        Dim rc As Integer = HSMS.D_GetDebugInfo(1, free_trid) ' SECS-II transaction id

        Me.OutLog("----- dshdr2 :  free trid = " & free_trid.ToString)
    End Sub

    Private Sub btnRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestore.Click

        ' 予備変数復元指定 formRestore() を開く
        class_formid.fRestore = New formRestore

        ' fm is set before Show so that formRestore has the main form when it loads.
        class_formid.fRestore.fm = Me
        class_formid.fRestore.Show()
        class_form_info.set_form_info(class_form_info.FX_RESTORE, class_formid.fRestore)
        Me.btnRestore.Enabled = False
    End Sub

    Private Sub btnGetMemBusyCount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetMemBusyCount.Click
        ' Logs the busy count reported by DSH_Malloc.
        Dim cnt As Integer = CYVADOR.DSH_Malloc.malloc_busy_count
        Me.OutLog("** malloc mem busy count = " & cnt.ToString())
    End Sub
End Class
