' Builds SECS-II request messages (S1F1, S1F13, S2F17, S2F31, S5F1, S6F11, S7F5) in unmanaged
' buffers with D_InitItemPut/D_PutItem, sends them through SendReqSxFy, and decodes each reply
' with D_InitItemGet/D_GetItem. The main form's send mode chooses the path. In SEND mode
' SendRequest returns at once, and a shared callback delegate later passes the reply to a shared
' disp_ method. Otherwise SendRequest_wait blocks, the same disp_ method runs inline, and the
' reply is released with free_DSHMSG. Alarm and process-program choices come from combo boxes
' filled at load from parallel ID arrays, so a combo index is also an array index. Repeated S6F11
' sending is driven by timer1 and shared flags that the reply path updates.
Imports System.Runtime.InteropServices     ' DLLImport を使うのに必要
Imports CYVADOR                            ' CyvaDor5 API 定義
Imports CYVADOR.HSMS
Imports CYVADOR.HSMS_LIB
Imports DshDgvLib                          ' CSVリストデータ読み込み

Partial Public Class formSendReq
    Dim fm As formMain

    ' AL関連
    Private alid_count As Integer
    ''' <summary>
    ''' Capacity handed to the engine list calls as the maximum number of entries to fill; the
    ''' arrays are declared with upper bound MAX_ID - 1, so each holds exactly MAX_ID entries.
    ''' </summary>
    Private Const MAX_ID As Integer = 256     ' 最大数定数
    ''' <summary>
    ''' Parallel to alname_list: entry i of both describes the alarm shown at cbAlid index i, and
    ''' only the first alid_count entries are filled.
    ''' </summary>
    Private alid_list(MAX_ID - 1) As UInteger
    Private alname_list(MAX_ID - 1) As String
    ''' <summary>
    ''' Reused for every S5F1; EngAPI.M_AL.get overwrites it with the selected alarm's code and text
    ''' before each message is built.
    ''' </summary>
    Private al_class As TAL_INFO

    ' PP関連
    Private ppid_count As Integer
    ''' <summary>
    ''' Only the first ppid_count entries are valid, and cbPpid index i maps to ppid_list(i).
    ''' </summary>
    Private ppid_list(MAX_ID - 1) As String
    Private ppname_list(MAX_ID - 1) As String
    Private pp_class As TPP_INFO

    ''' <summary>
    ''' Shared so the shared reply handlers, which have no form instance, can still address this
    ''' window; it is captured in Load, so bump_count_and_send relies on Load having run.
    ''' </summary>
    Private Shared form_h As IntPtr
    ''' <summary>
    ''' Private window message number; sending it to form_h makes WndProc call send_s6f11 from the
    ''' form's window procedure.
    ''' </summary>
    Private Const WM_btn As Integer = &HBB8

    '=====================================================
    '   フォーム処理
    '=====================================================
    Private Sub formSendReq_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Places the window at the top of the screen, directly to the right of the main form.
        Me.Top = 0
        fm = formMain.fm
        Me.Left = fm.Left + fm.Width
        ' Reading Handle creates the window handle if it does not exist yet; the value is kept for
        ' the shared code.
        form_h = Me.Handle
        al_class = New TAL_INFO
        pp_class = New TPP_INFO
        ' Index 1 is turned into the 128 alarm-set value in btnMsgSend_Click; index 0 sends a
        ' clear.
        cbOnOff.SelectedIndex = 1       ' 初期値は 'set'(発生)
        setup_al_list()                 ' SECOMClassのリストから選択項目に設定
        setup_pp_list()                 ' カテゴリ（PPTYPE)リストから選択項目に設定
    End Sub

    ''' <summary>
    ''' Undoes the main form's bookkeeping for this window: it clears the shared form reference,
    ''' re-enables the main form's send button and resets the FX_SEND_REQ slot.
    ''' </summary>
    Private Sub formSendReq_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        class_formid.fSendReq = Nothing
        fm.btnMsgSend.Enabled = True
        class_form_info.reset_form_info(class_form_info.FX_SEND_REQ)
    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    '==============================================
    '   ログ出力
    '==============================================
    Private Shared Sub OutLog(ByVal str As String)
        ' Shared so the shared reply handlers can use it; writes the text to the DSH log, then
        ' asks the main form for a line break.
        DshLog.log(str)
        formMain.fm.CrLf()
    End Sub

    '===============================================
    '   SECOMClassのリストから選択項目に設定
    '===============================================
    Private Sub setup_al_list()

        ' Returns how many ID/name pairs were copied into the parallel arrays; names are added in
        ' that same order, which lets cbAlid.SelectedIndex index alid_list later.
        alid_count = EngAPI.M_AL.get_id_name_list(alid_list, alname_list, MAX_ID)
        cbAlid.Items.Clear()
        ' With a count of zero or less the combo stays empty with SelectedIndex -1, and
        ' btnMsgSend_Click then logs "no alid" instead of sending.
        If (alid_count > 0) Then
            For i = 0 To alid_count - 1
                cbAlid.Items.Add(alname_list(i))
            Next
            cbAlid.SelectedIndex = 0
        End If

    End Sub

    '=====================================================
    '   用リストから選択項目に設定
    '=====================================================
    Private Sub setup_pp_list()

        ' Same scheme as the alarm list: the returned count bounds the loop, and insertion order
        ' keeps combo indexes aligned with ppid_list.
        ppid_count = EngAPI.M_PP.get_id_list(ppid_list, MAX_ID)
        cbPpid.Items.Clear()
        ' The placeholder stays visible only when no IDs come back; otherwise selecting index 0
        ' replaces it.
        cbPpid.Text = "----"
        If (ppid_count > 0) Then
            For i = 0 To ppid_count - 1
                cbPpid.Items.Add(ppid_list(i))
            Next
            cbPpid.SelectedIndex = 0
        End If

    End Sub

    '=====================================================
    '   選択されたS5F1を送信
    '=====================================================
    Private Sub btnMsgSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMsgSend.Click
        ' Guards the array lookups below; -1 means the list was empty at load.
        If (cbAlid.SelectedIndex = -1) Then
            OutLog(" no alid")
            Return
        End If

        ' Loads the selected alarm's code and text into al_class; the same index also supplies the
        ' ALID further down.
        EngAPI.M_AL.get(alid_list(cbAlid.SelectedIndex), al_class)
        Dim ret As Integer

        ' 0=復旧, 128=発生
        Dim onoff As Integer: onoff = cbOnOff.SelectedIndex ' UI:0=復旧, 1=発生
        ' Maps the UI choice onto bit 7 of ALCD, which SEMI E5 uses as the alarm-set flag: with
        ' al_class.alcd = 5, "set" gives 5 + 128 = 133 (0x85) and "clear" leaves 5.
        If (onoff = 1) Then onoff = 128                     ' DSH:0=復旧, 128=発生
        Dim buf As IntPtr
        Dim msg As DSHMSG: msg = New DSHMSG
        Dim rmsg As DSHMSG: rmsg = New DSHMSG

        ret = 0
        ' 1024-byte unmanaged buffer that D_PutItem fills, with msg.length giving its capacity; it
        ' is freed on both the setup-error return and the normal end.
        buf = Marshal.AllocCoTaskMem(1024)          ' アロケートして渡すメッセージ用
        ' W-bit set so the request expects an S5F2 reply.
        msg.wbit = 1                                ' send message
        msg.stream = 5
        msg.function = 1
        msg.buffer = buf
        msg.length = 1024

        ' Must come before the first D_PutItem so that writing starts at the beginning of
        ' msg.buffer.
        D_InitItemPut(msg)                          ' データアイテム書き込み準備
        ' Builds L[3] {B ALCD, U4 ALID, A[40] ALTX}; each following put runs only while the
        ' previous captured ret is non-negative.
        ret = D_PutItem(msg, DEF_LIST, IntPtr.Zero, 3)     ' L, 3
        If (ret >= 0) Then
            ' The combined Integer is written as one binary item.
            Dim alcd As Integer = al_class.alcd + onoff
            ret = D_PutItem(msg, DEF_BIN, alcd, 1)  '   <B 0x80 >
            If (ret >= 0) Then
                Dim alid As UInteger: alid = alid_list(cbAlid.SelectedIndex)
                D_PutItem(msg, DEF_UI4, alid, 1)    '   <U4 0 >
                ' ALTX is written with a fixed length of 40.
                ret = D_PutItem(msg, DEF_ASCII, al_class.altx, 40)  '   <A[40] >
            End If
        End If

        ' A negative ret from a captured put abandons the message before anything is sent.
        If (ret < 0) Then
            Marshal.FreeCoTaskMem(buf)
            DshLog.log("  !! Message setup error" + vbLf)
            Return
        End If

        ' SendRequest() or SendRequest_wait()でメッセージ送信
        If (formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND) Then
            ' *** SendRequest()の場合 ***
            ret = SendReqSxFy.SendRequest(msg, cback_request_s5f1, 501)
            ' In SEND mode the reply arrives later through cback_request_s5f1; the upara 501
            ' matches stream × 100 + function, and the callback does not read it.
            If (ret < 0) Then
                OutLog("  !! SendRequest() error" + vbLf)
            End If
        Else
            ' *** SendRequest_wait()の場合 ***
            ret = SendReqSxFy.SendRequest_wait(msg, rmsg)
            OutLog("  S5F1 SendRequest_wait() ei=" + ret.ToString)
            ' Only a zero status means rmsg holds a reply; it is decoded and then released with
            ' free_DSHMSG, a call the callback path does not make.
            If (ret = 0) Then
                disp_s5f2(rmsg)
                free_DSHMSG(rmsg)
            End If
        End If

        ' Freed after either send path returns.
        Marshal.FreeCoTaskMem(buf)
    End Sub

    ' =============================================================================================
    '   モード０：ＳＥＮＤ・ＲＥＱＵＥＳＴの場合
    '   モード１：ＳＥＮＤ・ＲＥＱＵＥＳＴ・ＷＡＩＴの場合
    ' =============================================================================================
    Private Shared cback_request_s5f1 As New class_CALLBACK.callback_send_request(AddressOf callback_send_request_s5f1)
    ''' <summary>
    ''' Runs when a SEND-mode S5F1 finishes: every end_status is logged, only 0 has a reply to
    ''' decode, and the function returns 0 in all cases.
    ''' </summary>
    Private Shared Function callback_send_request_s5f1(ByVal end_status As Integer, _
                            ByRef rmsg As DSHMSG, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send_request callback() end_status = " + end_status.ToString + vbCrLf)
        If (end_status = 0) Then
            disp_s5f2(rmsg)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Decodes S5F2 as one binary ACKC5 item read into an Integer; ret is the item count and is
    ''' negative on a decode error, so both are logged.
    ''' </summary>
    Private Shared Sub disp_s5f2(ByRef rmsg As DSHMSG)
        formMain.fm.OutLog(" APP S" + rmsg.stream.ToString + "F" + rmsg.function.ToString + " rcvd")
        formMain.fm.OutLog("     length=" + rmsg.length.ToString + "  buffer=" + rmsg.buffer.ToString)
        ' Resets the read position so D_GetItem starts at the first item of rmsg.buffer.
        D_InitItemGet(rmsg)
        Dim ret As Integer: ret = 0
        Dim ackc5 As Integer: ackc5 = 0
        ret = D_GetItem(rmsg, DEF_BIN, ackc5, 1)
        formMain.fm.OutLog("   n = " + ret.ToString + vbLf)
        If (ret >= 0) Then
            formMain.fm.OutLog("   ackc5 = " + ackc5.ToString + vbLf)
        Else
            formMain.fm.OutLog("   D_GetItem Error" + vbLf)
        End If
    End Sub
    '=====================================================
    '   選択されたS7F5を送信
    '=====================================================
    Private Sub btnS7F5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS7F5.Click
        If (cbPpid.SelectedIndex = -1) Then
            OutLog(" no ppid")
            Return
        End If

        ' Loads the selected process program; only pp_class.ppid is used to build S7F5.
        EngAPI.M_PP.get(ppid_list(cbPpid.SelectedIndex), pp_class)
        Dim ret As Integer

        Dim buf As IntPtr
        Dim sendmsg As DSHMSG: sendmsg = New DSHMSG
        Dim rmsg As DSHMSG: rmsg = New DSHMSG

        ret = 0
        buf = Marshal.AllocCoTaskMem(1024)  ' アロケートして渡すメッセージ用
        sendmsg.wbit = 1                    ' 送信メッセージ
        sendmsg.stream = 7
        sendmsg.function = 5
        sendmsg.buffer = buf
        sendmsg.length = 1024

        D_InitItemPut(sendmsg)              ' データアイテム書き込み準備
        ' S7F5 carries just the PPID as one ASCII item, with no surrounding list.
        ret = D_PutITEM_A(sendmsg, pp_class.ppid)   ' <a[20] "TEST04">

        If (ret < 0) Then
            Marshal.FreeCoTaskMem(buf)
            DshLog.log("  !! Message setup error" + vbLf)
            Return
        End If

        ' ***** SendRequest() or SendRequest_wait()でメッセージ送信 *****
        If (formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND) Then
            ' *** SendRequest()の場合 ***
            ret = SendReqSxFy.SendRequest(sendmsg, cback_request_s7f5, 705)
            ' upara 705 follows the same stream × 100 + function pattern and is not read by the
            ' callback.
            If (ret < 0) Then
                DshLog.log("  !! SendRequest() error" + vbLf)
            End If
        Else
            ' *** SendRequest_wait()の場合 ***
            ret = SendReqSxFy.SendRequest_wait(sendmsg, rmsg)
            OutLog("  S7F5 SendRequest_wait() ei=" + ret.ToString + vbLf)
            If (ret = 0) Then
                disp_s7f6(rmsg)
                free_DSHMSG(rmsg)
            End If
        End If
        Marshal.FreeCoTaskMem(buf)
    End Sub

    ' =============================================================================================
    '   モード０：ＳＥＮＤ・ＲＥＱＵＥＳＴの場合
    '   モード１：ＳＥＮＤ・ＲＥＱＵＥＳＴ・ＷＡＩＴの場合
    ' =============================================================================================
    Private Shared cback_request_s7f5 As New class_CALLBACK.callback_send_request(AddressOf callback_send_request_s7f5)
    ''' <summary>
    ''' Same pattern as the S5F1 callback: log end_status, decode only on 0, return 0.
    ''' </summary>
    Private Shared Function callback_send_request_s7f5(ByVal end_status As Integer, _
                            ByRef rmsg As DSHMSG, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send_request callback() end_status = " + end_status.ToString + vbCrLf)
        If (end_status = 0) Then
            disp_s7f6(rmsg)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Decodes S7F6 as L[2] {A PPID, A PPBODY}. ei starts at 0, and a list count other than 2 or
    ''' any failed ASCII read sets it to -1, so only one format-error line is logged.
    ''' </summary>
    Private Shared Sub disp_s7f6(ByRef rmsg As DSHMSG)
        Dim ret As Integer          ' = CYVADOR APIから返された値
        Dim ei As Integer           ' = dshapp内部エラー情報（send_request()のend_status)

        Dim rcv_ppid As String: rcv_ppid = ""
        Dim rcv_ppbody As String: rcv_ppbody = ""
        ' Scratch buffer shared by both ASCII reads; the PPID is converted to a managed string
        ' before the PPBODY read overwrites it.
        Dim pbuf As IntPtr: pbuf = Marshal.AllocCoTaskMem(1024)

        formMain.fm.OutLog(" APP S" + rmsg.stream.ToString + "F" + rmsg.function.ToString + " rcvd")
        formMain.fm.OutLog("     length=" + rmsg.length.ToString + "  buffer=" + rmsg.buffer.ToString)

        D_InitItemGet(rmsg)

        ret = 0
        ei = 0
        ret = D_GetItem(rmsg, DEF_LIST, IntPtr.Zero, 0)
        ' For a list item D_GetItem returns the element count, so anything other than 2 is
        ' rejected.
        If (ret <> 2) Then
            ei = -1
        Else
            ret = D_GetItem(rmsg, DEF_ASCII, pbuf, 1024)      '   <a ppid >
            If (ret < 0) Then
                ei = -1
            Else
                ' ret from the ASCII read is the character count, which limits the conversion to
                ' what was received; a 6-character PPID gives ret = 6.
                rcv_ppid = class_dsh_lib.DshPtrToString(pbuf, 1024, ret)
                ret = D_GetItem(rmsg, DEF_ASCII, pbuf, 1024)      '   <a ppbody >
                If (ret < 0) Then
                    ei = -1
                Else
                    rcv_ppbody = class_dsh_lib.DshPtrToString(pbuf, 1024, ret)
                End If
            End If
        End If

        If (ei = 0) Then
            DshLog.log("    ppid     = " + rcv_ppid + vbLf)
            DshLog.log("    ppbody   = " + rcv_ppbody + vbLf)
        Else
            DshLog.log("  !! Message format error" + vbLf)
        End If
        ' Freed whether or not decoding succeeded.
        Marshal.FreeCoTaskMem(pbuf)
    End Sub

    '=====================================================
    '   ALIDメッセージ送信
    '=====================================================
    Private Shared stop_flag As Integer                 ' "停止"ボタンでON
    ''' <summary>
    ''' Gate for the timer: set to 1 just before a timed send and cleared by bump_count_and_send
    ''' after a good reply, so the timer starts a new S6F11 only after the previous one was
    ''' answered.
    ''' </summary>
    Private Shared busy_flag As Integer = 0             ' =0:Idle, =1:起動中(タイマー使用時用)
    ''' <summary>
    ''' Counts S6F11 replies that decoded successfully; it is raised only in bump_count_and_send and
    ''' cleared by button1_Click.
    ''' </summary>
    Private Shared s6f11_count As Integer               ' 送信回数
    ''' <summary>
    ''' Message number that WndProc answers by copying s6f11_count into txtCount.
    ''' </summary>
    Private Const WM_s6f11_count As Integer = &HBBA     ' 回数変化の表示用
    ''' <summary>
    ''' Selects how repeats are driven in SEND mode: 1 uses timer1 polling, and 0 makes
    ''' bump_count_and_send send WM_btn to start the next S6F11.
    ''' </summary>
    Private Shared timer_mode As Integer = 1            ' =0:同期modeでタイマー不使用

    Private Sub button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles button1.Click

        stop_flag = 0                       ' "停止"ボタンが押されたときにONする
        s6f11_count = 0                     ' カウントクリア
        txtCount.Text = "0"
        ' Start is disabled and Stop enabled for the run; timer1 is stopped before the mode is
        ' chosen, so a tick from a previous run cannot fire in between.
        button1.Enabled = False
        button2.Enabled = True
        timer1.Enabled = False

        ' Timer-driven only when sending asynchronously with timer_mode 1; otherwise one blocking
        ' send_s6f11 is made.
        If (formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND AndAlso timer_mode = 1) Then
            ' *** SendRequest()の場合：非同期ならタイマー処理
            busy_flag = 0
            ' Each 100 ms tick checks busy_flag, so the send rate is bounded by both the interval
            ' and the reply time.
            timer1.Interval = 100           ' 1/10秒
            timer1.Enabled = True
        Else
            ' 同期モードならwait()なので単純ループ処理
            send_s6f11()
        End If

    End Sub

    ''' <summary>
    ''' Builds and sends one S6F11 event report: L[3] {U4 DATAID, U4 CEID, L[1] {L[2] {U4 RPTID,
    ''' L[8] {A[16], U1 2, U1 1, A[8], U1 0 ×4}}}}, with eight values matching the L[8] header.
    ''' </summary>
    Private Sub send_s6f11()
        Dim buf As IntPtr
        Dim ceid As UInteger
        Dim ack As Byte
        Dim dataid As UInteger = 1100
        Dim rptid As UInteger
        Dim stat As Integer
        Dim carrierid As String

        ' CEID, RPTID and DATAID are fixed, so every send in a run carries the same content.
        ceid = 15794                        ' CEID
        rptid = 15792
        ack = 0
        buf = Marshal.AllocCoTaskMem(1024)  ' アロケートして渡すメッセージ用
        Dim sendmsg As DSHMSG: sendmsg = New DSHMSG   ' 送信するメッセージパケット用
        Dim rmsg As DSHMSG: rmsg = New DSHMSG         ' 受信するメッセージパケット用
        sendmsg.wbit = 1
        sendmsg.stream = 6
        sendmsg.function = 11
        sendmsg.buffer = buf
        sendmsg.length = 1024

        D_InitItemPut(sendmsg)
        stat = D_PutItem(sendmsg, DEF_LIST, IntPtr.Zero, 3)           ' L, 3
        ' Each result is OR-ed into stat, so stat ends negative if any put returned a negative
        ' value, because the sign bit survives the OR. Only the sign of stat is meaningful
        ' afterwards, not its value.
        stat = stat Or D_PutItem(sendmsg, DEF_UI4, dataid, 1)     '   <U4 1100 >
        stat = stat Or D_PutItem(sendmsg, DEF_UI4, ceid, 1)       '   <U4 15794 >   CEID
        stat = stat Or D_PutItem(sendmsg, DEF_LIST, IntPtr.Zero, 1)      '   L, 1
        stat = stat Or D_PutItem(sendmsg, DEF_LIST, IntPtr.Zero, 2)      '     L, 2
        stat = stat Or D_PutItem(sendmsg, DEF_UI4, rptid, 1)       '       <U4 15792 >
        stat = stat Or D_PutItem(sendmsg, DEF_LIST, IntPtr.Zero, 8)      '       L, 8
        carrierid = "2010102722500352"
        stat = stat Or D_PutItem(sendmsg, DEF_ASCII, carrierid, 16)     '         <A[16] "2010102722500352" >
        ' ack serves as the value holder for each U1 item and is reassigned before each put that
        ' needs a different value.
        ack = 2
        stat = stat Or D_PutItem(sendmsg, ICODE_U1, ack, 1)
        ack = 1
        stat = stat Or D_PutItem(sendmsg, ICODE_U1, ack, 1)
        carrierid = "CARID_01"
        stat = stat Or D_PutItem(sendmsg, DEF_ASCII, carrierid, 8)      '         <A[8] "CARID_01" >
        ack = 0
        stat = stat Or D_PutItem(sendmsg, ICODE_U1, ack, 1)
        stat = stat Or D_PutItem(sendmsg, ICODE_U1, ack, 1)
        stat = stat Or D_PutItem(sendmsg, ICODE_U1, ack, 1)
        stat = stat Or D_PutItem(sendmsg, ICODE_U1, ack, 1)

        ' Only the sign of the OR-ed stat is checked, so one failed put skips sending entirely.
        If (stat < 0) Then
            ' メッセージアイテム設定エラー
            DshLog.log("  !! Message setup error" + vbLf)
        Else
            ' SendRequest()でメッセージ送信
            If (formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND) Then
                ' *** SendRequest()の場合 ***
                stat = SendReqSxFy.SendRequest(sendmsg, cback_request_s6f11, 611)
                If (stat < 0) Then
                    ' メッセージ送信失敗
                    DshLog.log("  !! SendRequest() error" + vbLf)
                Else
                    ' Shows the replies counted so far, not this send, because s6f11_count rises
                    ' only when a reply is decoded.
                    txtCount.Text = s6f11_count.ToString
                End If
            Else
                ' *** SendRequest_wait()の場合 ***
                timer1.Enabled = False
                button1.Enabled = True
                button2.Enabled = False
                ' disp_s6f12 still calls bump_count_and_send, which raises the count; with
                ' timer_mode 1 it starts nothing further.
                stat = SendReqSxFy.SendRequest_wait(sendmsg, rmsg)
                OutLog("  S6F11 SendRequest_wait() ei=" + stat.ToString + vbLf)
                If (stat = 0) Then
                    disp_s6f12(rmsg)
                    free_DSHMSG(rmsg)
                End If
            End If
        End If

        ' Freed on both the setup-error path and after sending.
        Marshal.FreeCoTaskMem(buf)
    End Sub

    ' =============================================================================================
    '   モード０：ＳＥＮＤ・ＲＥＱＵＥＳＴの場合
    '   モード１：ＳＥＮＤ・ＲＥＱＵＥＳＴ・ＷＡＩＴの場合
    ' =============================================================================================
    Private Shared cback_request_s6f11 As New class_CALLBACK.callback_send_request(AddressOf callback_send_request_s6f11)
    ''' <summary>
    ''' Unlike the other callbacks it logs nothing; a successful reply feeds the repeat loop through
    ''' disp_s6f12.
    ''' </summary>
    Private Shared Function callback_send_request_s6f11(ByVal end_status As Integer, _
                            ByRef rmsg As DSHMSG, ByVal upara As UInteger) As Integer
        If (end_status = 0) Then
            disp_s6f12(rmsg)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Decodes the single ACKC6 binary byte. Exactly one item (ret = 1) counts as success and
    ''' advances the loop; any other result sets stop_flag, so the next timer tick ends the run and
    ''' re-enables Start.
    ''' </summary>
    Private Shared Sub disp_s6f12(ByRef rmsg As DSHMSG)
        D_InitItemGet(rmsg)
        Dim ret As Integer: ret = 0
        Dim ack As Integer: ack = 0
        ret = D_GetItem(rmsg, DEF_BIN, ack, 1)
        If (ret = 1) Then
            formMain.fm.OutLog("    ackc6 = " + ack.ToString)
            bump_count_and_send()
        Else
            stop_flag = 1
            formMain.fm.OutLog("   D_GetItem Error" + vbLf)
        End If
    End Sub

    ' S6F11 送信終了後に回数を更新してS6F11をSEND
    Private Shared Sub bump_count_and_send()
        ' The count rises before the stop check, so a reply that arrives after Stop is still
        ' counted.
        s6f11_count = s6f11_count + 1
        If (stop_flag = 0) Then
            ' Clearing busy_flag lets the next timer tick send again; after Stop it stays set and
            ' nothing more is sent.
            busy_flag = 0
            If (timer_mode = 0) Then
                ' Routes the next send through the window handle to WndProc, so send_s6f11 runs as
                ' a form message rather than inside this shared method.
                WinAPI.SendMessage(form_h, WM_btn, 1, 0)
            End If
        End If
    End Sub

    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' Handles the two private messages, then passes every message, these included, on to the
        ' base window procedure.
        Select Case (m.Msg)
            Case WM_btn                 ' &HBB8
                send_s6f11()
            Case WM_s6f11_count         ' &HBBA
                txtCount.Text = s6f11_count.ToString
        End Select
        MyBase.WndProc(m)
    End Sub

    '=====================================================
    '    停止ボタンクリック
    '=====================================================
    Private Sub button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles button2.Click
        ' Only raises the flag and resets the buttons; a reply already outstanding still completes
        ' and is counted.
        stop_flag = 1
        timer1.Enabled = False
        button2.Enabled = False
        button1.Enabled = True
    End Sub

    Private Sub timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timer1.Tick

        ' While running, a tick sends only when the previous S6F11 has been answered; after Stop
        ' or a bad reply, the timer turns itself off and re-enables Start.
        If (stop_flag = 0) Then
            If (busy_flag = 0) Then
                ' Set before sending, so a tick that comes while send_s6f11 runs or while its
                ' reply is outstanding is skipped.
                busy_flag = 1
                send_s6f11()
            End If
        Else
            timer1.Enabled = False
            button1.Enabled = True
        End If

    End Sub

    '=====================================================
    '   S1F1メッセージ送信
    '   Communication Establishment Request
    '=====================================================
    Private Sub btnS1F1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS1F1.Click

        Dim buf As IntPtr
        Dim sendmsg As DSHMSG: sendmsg = New DSHMSG   ' 送信するメッセージパケット用
        Dim rmsg As DSHMSG: rmsg = New DSHMSG         ' 受信するメッセージパケット用
        Dim ret As Integer: ret = 0
        buf = Marshal.AllocCoTaskMem(1024)
        sendmsg.wbit = 1
        sendmsg.stream = 1
        sendmsg.function = 1
        ' S1F1 is header-only, with zero length and a null buffer, so no item writing is done.
        sendmsg.length = 0
        sendmsg.buffer = System.IntPtr.Zero

        If (formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND) Then
            ' *** SendRequest()の場合 ***
            ' SendRequest()でメッセージ送信
            ret = SendReqSxFy.SendRequest(sendmsg, cback_request_s1f1, 101)   ' upara = 101
            ' upara 101 is stream 1 × 100 + function 1; the callback ignores it.
            If (ret < 0) Then
                OutLog("  !! S1F1 SendRequest() error" + vbLf)
            End If
        Else
            ' *** SendRequest_wait()の場合 ***
            ret = SendReqSxFy.SendRequest_wait(sendmsg, rmsg)
            OutLog("  S1F1 SendRequest_wait() ei=" + ret.ToString)
            ' Decode and free happen only for status 0, as in the other blocking sends.
            If (ret = 0) Then
                disp_s1f2(rmsg)
                free_DSHMSG(rmsg)
            End If
        End If
        Marshal.FreeCoTaskMem(buf)

    End Sub

    ' ----------------------------------------------------------
    '   ＳＥＮＤ・ＲＥＱＵＥＳＴの場合の返事用コールバック関数
    ' ----------------------------------------------------------
    Private Shared cback_request_s1f1 As New class_CALLBACK.callback_send_request(AddressOf callback_send_request_s1f1)
    Private Shared Function callback_send_request_s1f1(ByVal end_status As Integer, _
                            ByRef rmsg As DSHMSG, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send_request callback() end_status = " + end_status.ToString + vbCrLf)
        If (end_status = 0) Then
            disp_s1f2(rmsg)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Expects S1F2 as L[2] {A MDLN, A SOFTREV}; a non-positive list result and a count other than
    ''' 2 are reported separately.
    ''' </summary>
    Private Shared Sub disp_s1f2(ByRef rmsg As DSHMSG)
        OutLog(" APP S" + rmsg.stream.ToString + "F" + rmsg.function.ToString + " rcvd")
        ' 受信メッセージのパース
        D_InitItemGet(rmsg)
        Dim ret As Integer
        ret = D_GetItem(rmsg, DEF_LIST, IntPtr.Zero, 0)
        If (ret > 0) Then
            If (ret = 2) Then   ' ListLength = 2 あり
                ' 64-byte buffer reused for both strings; Marshal.PtrToStringAnsi reads it up to
                ' the first zero byte.
                Dim buf As IntPtr: buf = Marshal.AllocCoTaskMem(64)
                ret = D_GetItem(rmsg, DEF_ASCII, buf, 64)        '   <A[6] Mdln>
                If (ret < 0) Then
                    OutLog("S1F2  msg format error")
                Else
                    OutLog("   Mdln    = " + Marshal.PtrToStringAnsi(buf) + vbLf)
                    ret = D_GetItem(rmsg, DEF_ASCII, buf, 64)    '   <A[6] SoftRev>
                    If (ret < 0) Then
                        OutLog("S1F2  msg format error")
                    Else
                        formMain.fm.OutLog("   SoftRev = " + Marshal.PtrToStringAnsi(buf) + vbLf)

                    End If
                End If
                ' Freed inside the branch that allocated it, whichever string read failed.
                Marshal.FreeCoTaskMem(buf)
            Else
                OutLog("   D_GetItem Error" + vbLf)
            End If
        Else
            OutLog("   S1F2 msg format error" + vbLf)
        End If

    End Sub

    '=====================================================
    '   S2F17メッセージ送信
    '   Date and Time Request
    '=====================================================
    Private Sub btnS2F17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS2F17.Click

        Dim buf As IntPtr
        Dim sendmsg As DSHMSG: sendmsg = New DSHMSG   ' 送信するメッセージパケット用
        Dim rmsg As DSHMSG: rmsg = New DSHMSG         ' 受信するメッセージパケット用
        Dim ret As Integer: ret = 0
        buf = Marshal.AllocCoTaskMem(1024)
        sendmsg.wbit = 1
        sendmsg.stream = 2
        sendmsg.function = 17
        sendmsg.length = 0
        sendmsg.buffer = IntPtr.Zero

        If (formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND) Then
            ' *** SendRequest()の場合 ***
            ' SendRequest()でメッセージ送信
            ret = SendReqSxFy.SendRequest(sendmsg, cback_request_s2f17, 217)
            ' upara 217 follows the stream × 100 + function pattern.
            If (ret < 0) Then
                OutLog("  !! S2F17 SendRequest() error" + vbLf)
            End If
        Else
            ' *** SendRequest_wait()の場合 ***
            ret = SendReqSxFy.SendRequest_wait(sendmsg, rmsg)
            OutLog("  S2F17 SendRequest_wait() ei=" + ret.ToString)
            If (ret = 0) Then
                disp_s2f18(rmsg)
                free_DSHMSG(rmsg)
            End If
        End If
        Marshal.FreeCoTaskMem(buf)
    End Sub

    ' ----------------------------------------------------------
    '   ＳＥＮＤ・ＲＥＱＵＥＳＴの場合の返事用コールバック関数
    ' ----------------------------------------------------------
    Private Shared cback_request_s2f17 As New class_CALLBACK.callback_send_request(AddressOf callback_send_request_s2f17)
    Private Shared Function callback_send_request_s2f17(ByVal end_status As Integer, _
                            ByRef rmsg As DSHMSG, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send_request callback() end_status = " + end_status.ToString + vbCrLf)
        If (end_status = 0) Then
            disp_s2f18(rmsg)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' S2F18 carries one ASCII TIME item, which is read into a 64-byte buffer and logged as text.
    ''' </summary>
    Private Shared Sub disp_s2f18(ByRef rmsg As DSHMSG)
        OutLog(" APP S" + rmsg.stream.ToString + "F" + rmsg.function.ToString + " rcvd")
        ' 受信メッセージのパース
        D_InitItemGet(rmsg)
        Dim buf As IntPtr: buf = Marshal.AllocCoTaskMem(64)
        Dim ret As Integer
        ret = D_GetItem(rmsg, DEF_ASCII, buf, 64)        '   <A[12] DateTime>
        If (ret < 0) Then
            OutLog("S2F18  msg format error")
        Else
            formMain.fm.OutLog("   DateTime = " + Marshal.PtrToStringAnsi(buf))
        End If
        ' Freed whether the read succeeded or not.
        Marshal.FreeCoTaskMem(buf)
    End Sub


    '=====================================================
    '   S1F13メッセージ送信
    '   Establish Communications Request
    '=====================================================
    Private Sub btnS1F13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS1F13.Click

        Dim buf As IntPtr
        ' 32 bytes is enough for the empty-list body of S1F13.
        buf = Marshal.AllocCoTaskMem(32)
        Dim sendmsg As DSHMSG: sendmsg = New DSHMSG   ' 送信するメッセージパケット用
        Dim rmsg As DSHMSG: rmsg = New DSHMSG         ' 受信するメッセージパケット用
        Dim ret As Integer: ret = 0

        sendmsg.wbit = 1
        sendmsg.stream = 1
        sendmsg.function = 13
        sendmsg.length = 32
        sendmsg.buffer = buf

        ' メッセージ内容のList部分設定
        D_InitItemPut(sendmsg)
        ' An empty list L[0] is the whole S1F13 body.
        ret = D_PutItem(sendmsg, DEF_LIST, IntPtr.Zero, 0)     '   <L[0]>
        If (ret < 0) Then
            OutLog("  !! S1F13 D_PutItem() error" + vbLf)
            ' The buffer is released before the early return, just as at the normal end.
            Marshal.FreeCoTaskMem(buf)
            Return
        End If

        If (formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND) Then
            ' *** SendRequest()の場合 ***
            ' SendRequest()でメッセージ送信
            ret = SendReqSxFy.SendRequest(sendmsg, cback_request_s1f13, 113)   ' upara = 113
            If (ret < 0) Then
                OutLog("  !! S1F13 SendRequest() error" + vbLf)
            End If
        Else
            ' *** SendRequest_wait()の場合 ***
            ret = SendReqSxFy.SendRequest_wait(sendmsg, rmsg)
            OutLog("  S1F13 SendRequest_wait() ei=" + ret.ToString)
            If (ret = 0) Then
                disp_s1f14(rmsg)
                free_DSHMSG(rmsg)
            End If
        End If
        Marshal.FreeCoTaskMem(buf)
    End Sub

    ' ----------------------------------------------------------
    '   ＳＥＮＤ・ＲＥＱＵＥＳＴの場合の返事用コールバック関数
    ' ----------------------------------------------------------
    Private Shared cback_request_s1f13 As New class_CALLBACK.callback_send_request(AddressOf callback_send_request_s1f13)
    Private Shared Function callback_send_request_s1f13(ByVal end_status As Integer, _
                            ByRef rmsg As DSHMSG, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send_request callback() end_status = " + end_status.ToString + vbCrLf)
        If (end_status = 0) Then
            disp_s1f14(rmsg)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Expects S1F14 as L[2] {B ack, L[2] {A MDLN, A SOFTREV}}. Each level is checked in turn, and
    ''' the first mismatch logs which part failed and stops further reads.
    ''' </summary>
    Private Shared Sub disp_s1f14(ByRef rmsg As DSHMSG)
        Dim ack As Byte: ack = &H0
        OutLog(" APP S" + rmsg.stream.ToString + "F" + rmsg.function.ToString + " rcvd")
        ' 受信メッセージのパース
        D_InitItemGet(rmsg)
        Dim ret As Integer
        ret = D_GetItem(rmsg, DEF_LIST, IntPtr.Zero, 0)
        If (ret > 0) Then
            If (ret = 2) Then   ' ListLength = 2 あり
                Dim buf As IntPtr: buf = Marshal.AllocCoTaskMem(64)
                ' ret must be exactly 1 for the single ack byte.
                ret = D_GetItem(rmsg, DEF_BIN, ack, 1)        '   <B[1] ack>
                If (ret <> 1) Then
                    OutLog("S1F14  msg format error - ack")
                Else
                    OutLog("S1F14 ack = " + ack.ToString)
                    ' Inner list read: ret must be 2 for the MDLN/SOFTREV pair.
                    ret = D_GetItem(rmsg, DEF_LIST, IntPtr.Zero, 0)      '   <L[2]>
                    If (ret <> 2) Then
                        OutLog("S1F14  msg format error - L2")
                    Else
                        ret = D_GetItem(rmsg, DEF_ASCII, buf, 64)       '   <A[6] Mdln>
                        If (ret < 0) Then
                            OutLog("S1F14  msg format error")
                        Else
                            OutLog("   Mdln    = " + Marshal.PtrToStringAnsi(buf))
                            ret = D_GetItem(rmsg, DEF_ASCII, buf, 64)   '   <A[6] SoftRev>
                            If (ret < 0) Then
                                OutLog("S1F14  msg format error")
                            Else
                                formMain.fm.OutLog("   SoftRev = " + Marshal.PtrToStringAnsi(buf))
                            End If
                        End If
                    End If
                End If
                ' Freed in the count-2 branch whatever the inner checks found.
                Marshal.FreeCoTaskMem(buf)
            Else
                OutLog("   D_GetItem Error" + vbLf)
            End If
        Else
            OutLog("   S1F14 msg format error" + vbLf)
        End If

    End Sub


    '=====================================================
    '   S2F31メッセージ送信
    '   Date and Time Set Request
    '=====================================================
    Private Sub btnS2F31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS2F31.Click

        Dim buf As IntPtr
        ' 32-byte buffer for the 16-character ASCII time item and its item header.
        buf = Marshal.AllocCoTaskMem(32)
        Dim sendmsg As DSHMSG: sendmsg = New DSHMSG   ' 送信するメッセージパケット用
        Dim rmsg As DSHMSG: rmsg = New DSHMSG         ' 受信するメッセージパケット用
        Dim ret As Integer: ret = 0

        sendmsg.wbit = 1
        sendmsg.stream = 2
        sendmsg.function = 31
        sendmsg.length = 32
        sendmsg.buffer = buf

        ' 現在時刻を取得
        Dim dt = DateTime.Now
        ' 16桁の文字列に変換
        Dim dt_str As String = dt.ToString("yyyyMMddHHmmssff")
        ' メッセージ内容設定
        D_InitItemPut(sendmsg)
        ' The format yyyyMMddHHmmssff gives 4+2+2+2+2+2+2 = 16 characters (year, month, day,
        ' 24-hour hour, minute, second, hundredths), matching the length passed here.
        ret = D_PutItem(sendmsg, DEF_ASCII, dt_str, 16)     '   <A[16] DateTime>
        If (ret < 0) Then
            OutLog("  !! S2F31 D_PutItem() error" + vbLf)
            Marshal.FreeCoTaskMem(buf)
            Return
        End If

        If (formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND) Then
            ' *** SendRequest()の場合 ***
            ' SendRequest()でメッセージ送信
            ret = SendReqSxFy.SendRequest(sendmsg, cback_request_s2f31, 231)   ' upara = 231
            ' upara 231 follows the stream × 100 + function pattern.
            If (ret < 0) Then
                OutLog("  !! S2F31 SendRequest() error" + vbLf)
            End If
        Else
            ' *** SendRequest_wait()の場合 ***
            ret = SendReqSxFy.SendRequest_wait(sendmsg, rmsg)
            OutLog("  S2F31 SendRequest_wait() ei=" + ret.ToString)
            If (ret = 0) Then
                disp_s2f32(rmsg)
                free_DSHMSG(rmsg)
            End If
        End If
        Marshal.FreeCoTaskMem(buf)
    End Sub

    ' ----------------------------------------------------------
    '   ＳＥＮＤ・ＲＥＱＵＥＳＴの場合の返事用コールバック関数
    ' ----------------------------------------------------------
    Private Shared cback_request_s2f31 As New class_CALLBACK.callback_send_request(AddressOf callback_send_request_s2f31)
    ''' <summary>
    ''' Same pattern as the other callbacks: log end_status, decode only on 0, return 0.
    ''' </summary>
    Private Shared Function callback_send_request_s2f31(ByVal end_status As Integer, _
                            ByRef rmsg As DSHMSG, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send_request callback() end_status = " + end_status.ToString + vbCrLf)
        If (end_status = 0) Then
            disp_s2f32(rmsg)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' S2F32 is a single binary TIACK byte; exactly one item read counts as success, and its value
    ''' is logged.
    ''' </summary>
    Private Shared Sub disp_s2f32(ByRef rmsg As DSHMSG)
        Dim ack As Byte: ack = &H0
        OutLog(" APP S" + rmsg.stream.ToString + "F" + rmsg.function.ToString + " rcvd")
        ' 受信メッセージのパース
        D_InitItemGet(rmsg)
        Dim ret As Integer
        ret = D_GetItem(rmsg, DEF_BIN, ack, 1)        '   <B[1] ack>
        If (ret <> 1) Then
            OutLog("S2F32  msg format error - ack")
        Else
            OutLog("S2F32 ack = " + ack.ToString)
        End If

    End Sub
End Class
