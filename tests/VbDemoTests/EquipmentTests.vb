''' <summary>This process's demo is the equipment, the peer demo the host.</summary>
Public Class EquipmentTests
    Implements IClassFixture(Of EquipmentDemos)
    Private ReadOnly d As EquipmentDemos
    Private ReadOnly ui As Ui
    Public Sub New(ByVal d As EquipmentDemos)
        Me.d = d
        ui = d.Local
    End Sub

    <Fact>
    Public Sub StartConnectsBothRoles()
        Assert.True(Ui.Wait(Function() ui.Color("formMain", "lampGEMconnection") = Drawing.Color.Lime, 10))
        Assert.True(Ui.Wait(Function() ui.Color("formMain", "lampHSMS") = Drawing.Color.Lime, 10))
        Assert.False(ui.Enabled("formMain", "btnStart"))
        Assert.True(d.Remote.WaitLog("enable callback\(\) end_status = 0"))
    End Sub

    <Fact>
    Public Sub AlarmReportReachesTheHost()
        ui.Click("formMain", "btnAl")
        Assert.False(ui.Enabled("formMain", "btnAl"))
        ' J28: 有効/無効設定 OFF is what get then shows
        Dim mark As Integer = ui.Log().Length
        For Each s As String In {"0 btnSetEnable", "0 btnGetEnabled", "1 btnSetEnable"}
            ui.Pick("formAL", "cbOnOff", CInt(s.Split(" "c)(0)))
            ui.Click("formAL", s.Split(" "c)(1))
        Next
        Assert.True(ui.WaitLog("aled get \(on/off\) -----\s+\S+ \S+\s+OFF", 10, mark))
        ui.Pick("formAL", "cbAlFlag", 1)
        ui.Click("formAL", "btnNAlarm")
        Assert.True(d.Remote.WaitLog("S5F1 : Alarm Report"))
        ui.Pick("formAL", "cbAlFlag", 0)        ' J29: a clear shows as on_off = 0
        ui.Click("formAL", "btnNAlarm")
        Assert.True(d.Remote.WaitLog("on_off= 1[\s\S]+on_off= 0"))
        ui.Click("formAL", "btnQuit")
        Assert.False(ui.IsOpen("formAL"))
        Assert.True(ui.Enabled("formMain", "btnAl"))
    End Sub

    <Fact>
    Public Sub PpVerificationIsAnsweredByTheHost()
        ui.Click("formMain", "btnPp")
        ui.Click("formPP", "btnAlloc")
        ui.Answer("PP_E1")
        ui.Click("formPP", "btnSendS7F27")
        Assert.True(d.Remote.WaitLog("S7F27 : Process Program Send[\s\S]+ppid    = PP_E1"))
        Assert.True(ui.WaitLog("S7F27 send_wait\(\) ei = 0"))
        ui.Click("formPP", "btnSendS7F29")
        Assert.True(d.Remote.WaitLog("S7F29 : Process Program Verification Send"))
        Assert.True(ui.WaitLog("S7F29 send_wait\(\) ei = 0"))
        ui.Click("formPP", "btnQuit")
    End Sub

    <Fact>
    Public Sub HandBuiltEventReportIsAccepted()
        ' J51: the shipped definitions hold the report (RPTID 15792 of CE 15794) the hand-built S6F11 names
        ui.Click("formMain", "btnMsgSend")
        Dim mark As Integer = ui.Log().Length
        ui.Click("formSendReq", "button1")
        Assert.True(ui.WaitLog("ackc6 = 0", 10, mark))
        ui.Click("formSendReq", "btnQuit")
    End Sub

    <Fact>
    Public Sub TerminalRequestReachesTheHost()
        ui.Click("formMain", "btnTermMsg")
        ui.Click("formS10F1", "btnSendS10F1")
        Assert.True(ui.WaitLog("S10F1 send_wait\(\) ei = 0\s+\S+ \S+\s+ackc10 = 0"))
        Assert.True(d.Remote.WaitLog("-----> S10F1 trid"))
        ui.Click("formS10F1", "btnCancel")
    End Sub

    <Fact>
    Public Sub LocalVariableCarrierAndRecipeObjects()
        ui.Click("formMain", "btnV")
        ui.Click("formV", "btnGetName")
        Assert.True(ui.WaitLog("vname = \S+"))
        ui.Click("formV", "btnQuit")
        Assert.True(ui.Enabled("formMain", "btnV"))

        ui.Click("formMain", "btnCar")
        ui.Click("formCAR", "btnAlloc")
        ui.Answer("CAR_T1")
        ui.Click("formCAR", "btnSetInfo")
        ui.Click("formCAR", "btnGetInfo")
        Assert.True(ui.WaitLog("get\(\)  carid = CAR_T1  ei=0"))
        ui.Click("formCAR", "btnQuit")

        ui.Click("formMain", "btnRcp")
        ui.Click("formRCP", "btnAlloc")
        ui.Answer("RCP_T1")
        ui.Type("formRCP", "txtRcpbody", "BODY_T1")
        ui.Type("formRCP", "txtParaName", "TEMP")
        ui.Type("formRCP", "txtParaVal", "25")
        ui.Click("formRCP", "btnSetInfo")
        ui.Click("formRCP", "btnGetInfo")
        Assert.True(ui.WaitLog("M_RCP.get\(\) ei = 0"))
        Assert.True(ui.WaitLog("rcpbody   = BODY_T1"))
        ui.Click("formRCP", "btnQuit")
        Assert.True(ui.Enabled("formMain", "btnRcp"))
    End Sub

    <Fact>
    Public Sub WorkProcessRunsACarrierToUnload()
        d.Remote.Do("click formMain btnWpStart")
        ui.Click("formMain", "btnWpStart")
        ' CE_SlotMapVerifyOK goes out after the host's second S3F17 (ProceedWithCarrier)
        Assert.True(ui.WaitLog("s6f11 ceid=15798", 90))
        ' the end of loading is reserved: the process phase runs the host's job, the unload phase
        ' ends with CE_LoadNotAssociated, and then the simulation stops by itself
        ui.Click("formMain", "btnLoadStop")
        Assert.True(ui.WaitLog("s6f11 ceid=15827  CE_CJobDeleted", 30))
        ' the monitor shows the recipe, process job and control job the host sent (J54 J59)
        Assert.Equal("RCP_01 PJ_01 CJ_01", String.Join(" ", {"txtPPID", "txtPrjId", "txtCjId"}.Select(Function(t) ui.Text("formMonitor", t))))
        Assert.True(ui.WaitLog("s6f11 ceid=15861", 30))
        Assert.True(Ui.Wait(Function() Not ui.Enabled("formMain", "btnWpStop"), 10))
        ' J58 J59 J61: the host goes offline and online again from its monitor window,
        ' answered with the acks set here (J10)
        ui.Click("formMain", "btnState")
        ui.Click("formMain", "btnAck")
        ui.Pick("formAckSet", "cbS1F15", 1)
        ui.Pick("formAckSet", "cbS1F17", 1)
        ui.Click("formAckSet", "btnSet")
        d.Remote.Do("click formMonitor btnOffline")
        d.Remote.Do("click formMonitor btnOnline")
        Assert.True(ui.WaitLog("load    state    : "))
        Assert.True(ui.WaitLog(" S1F15 : Offline Request"))
        Assert.True(d.Remote.WaitLog("send_s1f15 callback\(\) end_status = 0\s+\S+ \S+\s+oflack = 1[\s\S]+s1f17_send callback  end_status = 0\s+\S+ \S+\s+onlack = 1"))
        ui.Click("formAckSet", "btnDefault")
        ui.Click("formAckSet", "btnQuit")
        d.Remote.Do("click formMain btnWpStop")
        ' a refused S14F9 ends the host's run: a control job then sent by hand runs on the
        ' equipment, and no host flow deletes it
        ui.Click("formMain", "btnAck")
        ui.Pick("formAckSet", "cbS14F9", 1)
        ui.Click("formAckSet", "btnSet")
        d.Remote.Do("click formMain btnWpStart")
        ui.Click("formMain", "btnWpStart")
        Assert.True(d.Remote.WaitLog("S14F9 objack error", 90))
        ui.Click("formAckSet", "btnDefault")
        ui.Click("formAckSet", "btnQuit")
        Dim mark As Integer = ui.Log().Length
        For Each c As String In {"click formMain btnCj", "click formCJ btnAlloc", "answer CJ_HAND", "click formCJ btnSetInfo", "click formCJ btnS14F9", "click formCJ btnQuit"}
            d.Remote.Do(c)
        Next
        Assert.True(ui.WaitLog("s6f11 ceid=15826", 60, mark))
        Assert.False(ui.WaitLog("S14F11 : Delete Object Request", 5, mark))
        ui.Click("formMain", "btnWpStop")
        d.Remote.Do("click formMain btnWpStop")
    End Sub

    <Fact>
    Public Sub MainWindowTools()              ' J06 J07 J08 J09 J12
        ' a very long line reaches the log window (and its file) at once
        Dim sw As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        Eng5AppVbDemo.PrinoRix.DshLog.log(" para = " & String.Concat(Enumerable.Range(0, 2000).Select(Function(i) i.ToString("x04"))) & vbLf)
        Assert.InRange(sw.ElapsedMilliseconds, 0, 5000)
        Assert.Contains("07ce07cf", ui.Text("formLog", "txtLog"))
        ' ﾓﾆﾀｰ画面 opens the monitor and is off while it is open
        ui.Click("formMain", "btnMonitor")
        Assert.True(ui.IsOpen("formMonitor"))
        Assert.False(ui.Enabled("formMain", "btnMonitor"))
        Dim mark As Integer = ui.Log().Length
        For Each b As String In {"btnSN", "btnFreeTrid", "btnGetMemBusyCount", "btnHSMSMon", "btnCkBackup"}
            ui.Click("formMain", b)
        Next
        Assert.True(ui.WaitLog("S/N : [\s\S]+free trid = [\s\S]+malloc mem busy count[\s\S]+logmon2.exeを起動しました[\s\S]+Backup File Check Result = 0", 10, mark))
        ui.Click("formLog", "btnResetFile")
        ui.Click("formDlgOkCancel", "btnOk")
        Assert.True(Ui.Wait(Function() ui.Log().Length < mark, 10))
    End Sub

    <Fact>
    Public Sub ArraysAndLists()               ' J14 J15 J17: array and list buttons, read back from the engine
        For Each f As String In {"Ec:formEC:OBJ:7", "Sv:formSV:SV_LoadportID:8200", "V:formV:SV_LoadportTransferStatus:8199"}
            Dim p As String() = f.Split(":"c)       ' U2, U1, U1: set in the variable's own format
            Dim mark As Integer = ui.Log().Length
            ui.Click("formMain", "btn" & p(0))
            Dim cb As ComboBox = Application.OpenForms(p(1)).Controls.Find("cbId", True)(0)
            If p(0) = "Ec" Then             ' an A value (MDLN) is not resized: it stays A[6]
                cb.Invoke(Sub() cb.SelectedIndex = cb.Items.IndexOf("MDLN"))
                ui.Click(p(1), "btnChangeSize")
                Assert.True(ui.WaitLog("resize_array\(\) error", 10, mark))
                Dim a As New CYVADOR.TV_INFO()
                CYVADOR.class_V.get(1, a)
                Assert.Equal(6, a.asize)
            End If
            cb.Invoke(Sub() cb.SelectedIndex = cb.Items.IndexOf(p(2)))
            ui.Type(p(1), "txtVal", "7")
            For Each b As String In {"btnSetVal", "btnChangeSize", "btnGetArrayVal", "btnSetArrayVal", "btnGetArrayVal"}
                ui.Click(p(1), b)
            Next
            Assert.True(ui.WaitLog("value = 7(, 0){99}, [\s\S]*set OK[\s\S]*value = 5, 6, (\d+, ){97}104, ", 10, mark), p(1))
            CYVADOR.class_V.resize_V_array(UInteger.Parse(p(3)), 1)
            If p(0) <> "Ec" Then            ' the list SV: resized to 8, 3 set one by one twice (the same slots), then 3 at once
                cb.Invoke(Sub() cb.SelectedIndex = cb.Items.IndexOf("SV_LinkList"))
                ui.Click(p(1), "btnVidListSize")
                ui.Type(p(1), "txtVidCount", "3")
                ui.Click(p(1), "btnSetListOne")
                ui.Click(p(1), "btnSetListOne")
                Dim one As String = Links()
                ui.Click(p(1), "btnSetListAll")
                Assert.True(ui.WaitLog("resize_L_VidList\(\) OK[\s\S]*set_L_VidList\(\) OK[\s\S]*set_(L_VidList|V_Linklist_all)\(\) OK", 10, mark), p(1))
                Dim ids As String = String.Join(",", Enumerable.Range(0, 3).Select(Function(i) 20000 + If(p(0) = "Sv", i, 7 - i)))
                Assert.Equal("8:" & ids & " 3:" & ids, one & " " & Links())
            End If
            ui.Click(p(1), "btnQuit")
        Next
        ' formDV's 配列ｻｲｽﾞ変更 resizes the DV's value array (DV_Count, U4), and 配列値設定 writes it
        ui.Click("formMain", "btnDv")
        Dim dv As ComboBox = Application.OpenForms("formDV").Controls.Find("cbId", True)(0)
        dv.Invoke(Sub() dv.SelectedIndex = dv.Items.IndexOf("DV_Count"))
        ui.Click("formDV", "btnChangeSize")
        ui.Click("formDV", "btnSetArrayVal")
        Dim v As New CYVADOR.TV_INFO()
        CYVADOR.class_V.get(2001, v)
        Assert.Equal("100 5 104", v.asize & " " & Runtime.InteropServices.Marshal.ReadInt32(v.value) & " " & Runtime.InteropServices.Marshal.ReadInt32(v.value, 396))
        CYVADOR.class_V.resize_V_array(2001, 1)
        ui.Click("formDV", "btnQuit")
    End Sub

    Private Shared Function Links() As String
        Dim v As New CYVADOR.TV_INFO()
        CYVADOR.class_V.get(8254, v)
        Return v.link_v_size & ":" & String.Join(",", v.link_vid_list.Take(v.link_v_count))
    End Function

    ' Opens form from formMain, clicks btn and closes it again; pattern shows in the log.
    Private Sub Shows(ByVal main_btn As String, ByVal form As String, ByVal btn As String, ByVal pattern As String)
        Dim mark As Integer = ui.Log().Length
        ui.Click("formMain", main_btn)
        ui.Click(form, btn)
        Assert.True(ui.WaitLog(pattern, 10, mark), form)
        ui.Click(form, "btnQuit")
        Assert.True(ui.Enabled("formMain", main_btn), main_btn)
    End Sub

    <Fact>
    Public Sub LocalTablesAndObjects()        ' J17 J18 J19 J23 J26 J28 J39 J44
        Shows("btnSv", "formSV", "btnGetFormat", "fmt   = ")
        Shows("btnDv", "formDV", "btnGetFormat", "fmt   = ")
        Shows("btnCe", "formCE", "btnGetContent", "TCE_CONTENT Class Information")
        ' J23: CE_ReadyToLoad's content holds the 7 values of its report
        ui.Click("formMain", "btnCe")
        ui.Pick("formCE", "cbId", 3)
        Dim at As Integer = ui.Log().Length
        ui.Click("formCE", "btnGetContent")
        Assert.True(ui.WaitLog("RP_LoadPort\s+\S+ \S+\s+v count = 7\s", 10, at))
        ui.Click("formCE", "btnQuit")
        Shows("btnRp", "formRP", "btnGetContent", "TRP_CONTENT Class Information")
        Shows("btnAl", "formAL", "btnName", "name = ")
        Shows("btnSpool", "formSPOOL", "btnSet", "req_class.set\(\) OK")
        ui.Click("formMain", "btnSubst")
        ui.Click("formSUBST", "btnAlloc")
        ui.Answer("SUBST_T1")
        ui.Click("formSUBST", "btnSetInfo")
        at = ui.Log().Length                ' an ID with no stored record keeps none of SUBST_T1's fields
        ui.Type("formSUBST", "cbId", "SUBST_T2")
        ui.Click("formSUBST", "btnGetInfo")
        ui.Click("formSUBST", "btnGetLotId")
        Assert.True(ui.WaitLog("SUBST_T2 not found\n.*obj_info.lot_id\(get\) = \n", 10, at))
        ui.Click("formSUBST", "btnQuit")
        Shows("btnSubst", "formSUBST", "btnGetInfo", "TSUBST_INFO Class Information")
        ' the table view: its timer switched on is kept in timer_sv.txt when the view is closed
        ui.Click("formMain", "btnSv")
        ui.Click("formSV", "btnShowDgv")
        ui.Menu("formDgv", "menuTimerOn")
        ui.Menu("formDgv", "menuExit")
        Assert.True(ui.Enabled("formSV", "btnShowDgv"))
        Assert.Equal("ON", File.ReadAllLines(Path.Combine(ui.Dir, "timer_sv.txt"))(0))
        ui.Click("formSV", "btnQuit")
        ' so do the EC and CE table views; the CE table is exported as HTML
        Dim html As String = Path.Combine(ui.Dir, "CE_info.html")
        For Each f As String In {"btnEc formEC", "btnCe formCE"}
            Dim c() As String = f.Split(" "c)
            ui.Click("formMain", c(0))
            ui.Click(c(1), "btnShowDgv")
            If c(1) = "formCE" Then ui.Menu("formDgv", "menuHtml") : ui.SaveAs(html)
            ui.Menu("formDgv", "menuExit")
            Assert.True(ui.Enabled(c(1), "btnShowDgv"), c(1))
            ui.Click(c(1), "btnQuit")
        Next
        Assert.Contains("<td>", Ui.ReadFile(html))
    End Sub
End Class
