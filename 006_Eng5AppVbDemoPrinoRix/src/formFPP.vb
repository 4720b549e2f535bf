Imports CYVADOR

Public Partial Class formFPP
    Public eqid As Integer = 0 ' EQID
    Private Const MAX_ID As Integer = 256
    Private fm As formMain
    ' -------
    ' FPP
    Private id_count As Integer
    Private id_list As String() = New String(MAX_ID - 1) {}
    Private name_list As String() = New String(MAX_ID - 1) {}
    Private fpp_class As TFPP_INFO = New TFPP_INFO()
    Public Sub New()
        InitializeComponent()
    End Sub
    
    '--------------------------------------
    ' Event
    Private Sub formFPP_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Top = 0
        fm = formMain.fm
        ' Opens right next to the main window.
        Me.Left = fm.Left + fm.Width
        fpp_class = New TFPP_INFO()
        setup_list()
        cbBlock.SelectedIndex = 0
    End Sub
    
    Private Sub formFPP_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Frees the form's program info before the main window's button is enabled again and the
        ' form's slot is reset.
        fpp_class.Dispose()
        fm.btnFpp.Enabled = True
        class_form_info.reset_form_info(class_form_info.FX_FPP)
    End Sub
    
    ' =============================================================
    ' quit
    Private Sub btnQuit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnQuit.Click
        Close()
    End Sub
    
    '---------------------------------------------------------------
    ' ID listを更新、表示する
    Private Sub setup_list()
        ' get_id_list fills at most MAX_ID entries and returns the count; only that many entries
        ' are read.
        id_count = EngAPI.M_FPP.get_id_list(id_list, MAX_ID)
        cbId.Items.Clear()
        cbId.Text = "----"
        ' When no IDs come back, the combo shows "----" with no selection, and get_id then
        ' returns "".
        If id_count > 0 Then
            For i As Integer = 0 To id_count - 1
                cbId.Items.Add(id_list(i))
            Next
            cbId.SelectedIndex = 0
        End If
    End Sub
    
    Private Sub OutLog(ByVal str As String)
        formMain.fm.OutLog(str & vbLf)
    End Sub
    
    Private Sub disp_fpp_class()
        disp_fpp_info.disp_class_FPP(fpp_class)
        OutLog("")
    End Sub
    
    ' ----------------------------------------------------------------
    ' 新しいFPP IDを作る
    Private Sub btnAlloc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAlloc.Click
        Dim str As String = ""
        Dim ret As Integer = dlg_id.DlgBox("Allocate FPPID ", "AllocateするFPPIDを入力してください。", "FPPID001", str)
        If ret = 0 Then
            ret = EngAPI.M_FPP.allocate_id(str)
            OutLog("  fpp_class.alloc_id() ei = " & ret.ToString())
            setup_list() ' ID listを更新、表示する
            ' Selects the new ID only if it is in the reloaded list; otherwise the first entry
            ' stays selected.
            For i As Integer = 0 To id_count - 1
                If id_list(i) = str Then
                    cbId.SelectedIndex = i
                    Exit For
                End If
            Next
        End If
    End Sub
    
    ' id コンボ値を返す
    Private Function get_id() As String
        ' A SelectedIndex of -1 means nothing is chosen, and every caller treats the "" it gets
        ' back as a reason to stop.
        If cbId.SelectedIndex = -1 Then
            OutLog(" no FPP ID found")
            Return ""
        Else
            Return cbId.Text
        End If
    End Function
    
    ' =========================================================================
    ' ID list を表示
    Private Sub btnGetList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetList.Click
        OutLog("----- ID List ------")
        id_count = EngAPI.M_FPP.get_id_list(id_list, MAX_ID)
        If id_count = 0 Then
            OutLog("   No ID available")
        Else
            For i As Integer = 0 To id_count - 1
                OutLog("   " & i.ToString().PadLeft(3) & ". = " & id_list(i) & vbLf)
            Next
        End If
        setup_list()
    End Sub
    
    ' ==========================================================================
    ' cbId.SelectedIndexが示すFPPIDに、エディット上のFPP情報を記録する。
    Private Sub btnSetInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetInfo.Click
        Dim id As String = get_id()
        If id = "" Then
            Return
        End If
        Dim ret As Integer = 0
        fpp_class.clear()
        fpp_class.fppid = id
        '  編集画面からClassに値を取得する。
        ret = set_fppinfo()
        If ret <> 0 Then
            Return
        End If
        ret = EngAPI.M_FPP.[set](id, fpp_class)
        OutLog("  fpp_class.set()  ei=" & ret.ToString())
        disp_fpp_class()
    End Sub
    
    ' fpp_class に読み込んだ値を、編集画面に表示する
    Private Sub btnGetInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetInfo.Click
        fpp_class.clear() ' 内容を初期化しておく
        Dim id As String = get_id()
        If id = "" Then
            Return
        End If
        Dim ret As Integer = EngAPI.M_FPP.[get](id, fpp_class)
        OutLog("  fpp_class.get() ei=" & ret.ToString())
        ' Negative results mean an error; zero and positive results are both shown.
        If ret >= 0 Then ' エラーでなければ部品リストを表示する
            disp_fpp_class() ' 表示する
        Else
            Return
        End If
    End Sub
    
    Private Sub btnDelIno_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelIno.Click
        Dim id As String = get_id()
        If id = "" Then
            Return
        End If
        EngAPI.M_FPP.delete(id)
        OutLog("  fpp_class.delete()=")
        setup_list() ' ID listを更新、表示する
    End Sub
    
    ' =========================
    ' state
    ' 設定シーケンス
    Private Sub btnSetState_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetState.Click
        ' Only the in-memory fpp_class is changed; nothing is written to the engine here, and
        ' text that is not a number throws.
        fpp_class.state = Convert.ToInt32(txtState.Text)
    End Sub
    
    ''' <summary>
    '''  state取得
    ''' </summary>
    Private Sub btnGetState_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetState.Click
        OutLog(" state = " & fpp_class.state.ToString())
    End Sub
    
    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRefresh.Click
        setup_list()
    End Sub
    
    Private Function set_fppinfo() As Integer
        Dim ccode_no As Integer = 0 ' 配列番号
        Dim ud As IntPtr
        Dim i_value As Integer = 0
        fpp_class.mdln = txtMdln.Text
        fpp_class.softrev = txtSoftrev.Text
        ' The two ccode entries are fixed and match the two CCODE group boxes on the form.
        fpp_class.ccode_list = New TFPP_CCODE(1) {}
        fpp_class.ccode_count = 2
        ccode_no = 0
        fpp_class.ccode_list(ccode_no) = New TFPP_CCODE()
        fpp_class.ccode_list(ccode_no).ccode_fmt = &H10 ' list
        fpp_class.ccode_list(ccode_no).ccode_size = class_str.get_str_byte_length(txtCcode_1.Text)
        ' The ccode text is placed in unmanaged ANSI memory; the size given for it comes from
        ' the byte length of the text, not from its character count.
        fpp_class.ccode_list(ccode_no).ccode = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(txtCcode_1.Text)
        ' Starts with an empty parameter array so the add_para calls that follow each add one
        ' parameter in order.
        fpp_class.ccode_list(ccode_no).para_list = New TFPP_PARA(-1) {} ' 配列数 0は
        fpp_class.ccode_list(ccode_no).add_para(txtPpara_1_1.Text)
        ' Convert.ToInt32 throws on text that is not a number, so the method stops partway and
        ' fpp_class is left half filled.
        i_value = Convert.ToInt32(txtPpara_1_2.Text)
        ud = class_dsh_lib.set_value_to_ptr(i_value)
        fpp_class.ccode_list(ccode_no).add_para(TKIND.I4, 1, ud)
        ' The value is freed right after add_para, so add_para must finish with the pointer
        ' before this line.
        System.Runtime.InteropServices.Marshal.FreeCoTaskMem(ud)
        ccode_no = 1
        fpp_class.ccode_list(ccode_no) = New TFPP_CCODE()
        fpp_class.ccode_list(ccode_no).ccode_fmt = &H10 ' list
        fpp_class.ccode_list(ccode_no).ccode_size = class_str.get_str_byte_length(txtCcode_2.Text)
        fpp_class.ccode_list(ccode_no).ccode = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(txtCcode_2.Text)
        fpp_class.ccode_list(ccode_no).para_list = New TFPP_PARA(-1) {} ' 配列数 0は
        ' パラ 3つ分
        fpp_class.ccode_list(ccode_no).add_para(txtPpara_2_1.Text)
        fpp_class.ccode_list(ccode_no).add_para(txtPpara_2_2.Text)
        i_value = Convert.ToInt32(txtPpara_2_3.Text)
        ud = class_dsh_lib.set_value_to_ptr(i_value)
        fpp_class.ccode_list(ccode_no).add_para(TKIND.U4, 1, ud)
        System.Runtime.InteropServices.Marshal.FreeCoTaskMem(ud)
        Return 0
    End Function
    
    ' エディットの情報でS7F23 を送信
    Private Sub btnS7F23_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnS7F23.Click
        ' FPP情報ロード
        Dim id As String = get_id()
        If id = "" Then
            Return
        End If
        fpp_class.clear()
        Dim ret As Integer = EngAPI.M_FPP.[get](id, fpp_class)
        If ret < 0 Then
            OutLog(" fpp info get error")
            Return
        End If
        If cbBlock.SelectedIndex = 0 Then
            Dim ss As class_SendS7F23 = New class_SendS7F23()
            ' The callback mode returns at once and logs the result later from callback_S7F23; the
            ' number 723 is passed through as the user parameter.
            ret = ss.SendS7F23(fpp_class, cback_s7f23, 723)
            OutLog("  s7f23_class.send() ei = " & ret.ToString())
        Else
            Dim ss As class_SendS7F23 = New class_SendS7F23()
            ' The blocking mode writes the received ackc7 into the static field, and the callback
            ' form passes the value as its own argument.
            ret = ss.SendS7F23_wait(fpp_class, ackc7)
            OutLog("  S7F23 send_wait(block mode) ei=" & ret.ToString())
        End If
        ' The send call is finished with fpp_class here, in both modes, so it is cleared for the
        ' next use.
        fpp_class.clear()
    End Sub
    
    ' CALLBACK for S7F23  send
    Private Shared ackc7 As Integer = 0
    Private Shared Function callback_S7F23(ByVal end_status As Integer, ByVal ackc7 As Integer, ByVal upara As UInteger) As Integer
        formMain.fm.OutLog("  ! send s7f23 Callback() end_status = " & end_status.ToString() & vbLf)
        If end_status = 0 Then
            formMain.fm.OutLog("     ackc7 = " & ackc7.ToString() & vbLf)
        End If
        Return 0
    End Function
    
    ''' <summary>
    ''' The delegate is held in a static field so it stays reachable for as long as the engine
    ''' may call it back.
    ''' </summary>
    Private Shared cback_s7f23 As class_CALLBACK.callback_S7F24 = New class_CALLBACK.callback_S7F24(AddressOf callback_S7F23)
    ' =========================================================
    ' S7F25を送信する
    ' =========================================================
    Private Sub btnS7F25_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnS7F25.Click
        ' FPPID取得
        Dim id As String = get_id()
        If id = "" Then
            Return
        End If
        Dim s7f25 As class_SendS7F25 = New class_SendS7F25()
        ' In callback mode this object is created but not filled or freed by this method; the
        ' engine passes its own info to callback_S7F25.
        fpp_rsp = New TFPP_INFO()
        Dim ret As Integer
        If cbBlock.SelectedIndex = 0 Then
            ret = s7f25.SendS7F25(id, cback_s7f25, 725) ' コールバックを使って送信
            OutLog("  s7f25_class.send() ei = " & ret.ToString())
        Else
            ' wait
            ret = s7f25.SendS7F25_wait(id, fpp_rsp)
            OutLog("  S7F25 send_wait(block mode) ei=" & ret.ToString())
            If ret = 0 Then
                disp_fpp_info.disp_class_FPP(fpp_rsp)
                OutLog("")
                fpp_rsp.Dispose()
            End If
        End If
    End Sub
    
    ''' <summary>
    ''' Static, so only the latest S7F25 request is held here; each click replaces it with a new
    ''' object.
    ''' </summary>
    Private Shared fpp_rsp As TFPP_INFO ' wait 処理用、グローバル変数
    Private Shared Function callback_S7F25(ByVal end_status As Integer, ByVal info As TFPP_INFO, ByVal upara As UInteger) As Integer
        formMain.fm.OutLog("  ! s7f25_send callback() end_status = " & end_status.ToString() & vbLf)
        If end_status = 0 Then
            disp_fpp_info.disp_class_FPP(info)
        End If
        ' The callback frees the received info itself, even when end_status is not 0; the
        ' display call has to come before it.
        info.Dispose() ' これも必要
        Return 0
    End Function
    
    ''' <summary>
    ''' Held in a static field for the same reason as cback_s7f23.
    ''' </summary>
    Private Shared cback_s7f25 As class_CALLBACK.callback_S7F26 = New class_CALLBACK.callback_S7F26(AddressOf callback_S7F25)
    '-----------------------------------------------------------
    ' CCODEパラメータのバイナリが大きく、通信境界を超える場合、送れなくなるのを確認する
    ' -----------------------------
    Private Sub btnSendS7F23_big_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSendS7F23_big.Click
        fpp_class.clear()
        set_fppinfo_big()
        Dim ret As Integer
        If cbBlock.SelectedIndex = 0 Then
            Dim ss As class_SendS7F23 = New class_SendS7F23()
            ret = ss.SendS7F23(fpp_class, cback_s7f23, 723)
            OutLog("  s7f23_class.send() ei = " & ret.ToString())
        Else
            Dim ss As class_SendS7F23 = New class_SendS7F23()
            ret = ss.SendS7F23_wait(fpp_class, ackc7)
            OutLog("  S7F23 send_wait(block mode) ei=" & ret.ToString())
        End If
        fpp_class.clear()
    End Sub
    
    Private big_para_data_size1 As Integer = 4000
    Private big_para_data_size2 As Integer = 1000
    Private big_para_data As String = ""
    Private Function set_fppinfo_big() As Integer
        ' Sets a static size on class_S7F23 before the message is built, so it reaches every
        ' later S7F23 send, including those from the normal S7F23 button. With the defaults
        ' the value is (4000 + 1000) * 4 + 64 = 20064, four characters for each counted value
        ' plus 64.
        class_S7F23.S7F23_MSG_size = (big_para_data_size1 + big_para_data_size2) * 4 + 64
        Dim ccode_no As Integer = 0 ' 配列番号
        fpp_class.clear()
        fpp_class.fppid = "DEMO-ENG-SAMPLE"
        fpp_class.mdln = "AAB6"
        fpp_class.softrev = "1.00"
        fpp_class.ccode_list = New TFPP_CCODE(1) {}
        fpp_class.ccode_count = 2
        ccode_no = 0
        make_big_para_data(big_para_data_size1) ' 4000 * 4 = 16000 byte
        fpp_class.ccode_list(ccode_no) = New TFPP_CCODE()
        fpp_class.ccode_list(ccode_no).ccode_fmt = &H10 ' list
        fpp_class.ccode_list(ccode_no).ccode_size = 3
        fpp_class.ccode_list(ccode_no).ccode = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi("C10")
        fpp_class.ccode_list(ccode_no).para_list = New TFPP_PARA(-1) {}
        fpp_class.ccode_list(ccode_no).add_para(big_para_data)
        '------------------------------------------------
        ' バイナリ長を変えて、200番が送れるか確認する
        '-------------
        ccode_no = 1
        make_big_para_data(big_para_data_size2) ' 1000 * 4 = 4000 byte
        fpp_class.ccode_list(ccode_no) = New TFPP_CCODE()
        fpp_class.ccode_list(ccode_no).ccode_fmt = &H10 ' list
        fpp_class.ccode_list(ccode_no).ccode_size = 3
        fpp_class.ccode_list(ccode_no).ccode = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi("C11")
        ' This array starts with one element before add_para, unlike ccode 0 which starts with
        ' none.
        fpp_class.ccode_list(ccode_no).para_list = New TFPP_PARA(0) {}
        fpp_class.ccode_list(ccode_no).add_para(big_para_data)
        Dim ret As Integer = 0
        ' The big program is also stored in the engine under its fixed ID, so it appears in
        ' the ID list next time that list is loaded.
        ret = EngAPI.M_FPP.[set](fpp_class.fppid, fpp_class)
        OutLog("  fpp_class.set()  ei=" & ret.ToString())
        disp_fpp_class()
        Return 0
    End Function
    
    'バイナリの長さを変更して、電文レンジャ等で確認する
    Private Sub make_big_para_data(ByVal max As Integer)
        ' The string is rebuilt from empty on every call, so the second ccode never carries the
        ' first one's data.
        big_para_data = ""
        For i As Integer = 0 To max - 1
            ' Each value adds exactly four hex characters, so max values give max * 4
            ' characters; 4000 gives 16000 and 1000 gives 4000.
            big_para_data &= i.ToString("x04")
        Next
    End Sub
    
End Class
