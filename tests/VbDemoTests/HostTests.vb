''' <summary>This process's demo is the host, the peer demo the equipment.</summary>
Public Class HostTests
    Implements IClassFixture(Of HostDemos)
    Private ReadOnly d As HostDemos
    Private ReadOnly ui As Ui
    Public Sub New(ByVal d As HostDemos)
        Me.d = d
        ui = d.Local
    End Sub

    <Fact>
    Public Sub AlarmListComesFromTheEquipment()
        ui.Click("formMain", "btnAl")
        ui.Click("formAL", "btnReset")
        ui.Click("formAL", "btnAdd")
        ui.Click("formAL", "btnS5F5")
        Assert.True(ui.WaitLog("S5F5 send_wait\(\) ei = 0"))
        Assert.True(ui.WaitLog("DshAlarmList Class Information -----\s+\S+ \S+\s+count  = 1"))
        ui.Click("formAL", "btnQuit")
    End Sub

    <Fact>
    Public Sub LocalControlJob()
        ui.Click("formMain", "btnCj")
        ui.Click("formCJ", "btnAlloc")
        ui.Answer("CJ_T1")
        ui.Click("formCJ", "btnSetInfo")
        Assert.True(ui.WaitLog("obj_info.set\(\)  ei=0"))
        Dim mark As Integer = ui.Log().Length
        ui.Click("formCJ", "btnGetInfo")
        Assert.True(ui.WaitLog("obj_info.get\(\) ei=0", skip:=mark))
        Assert.True(ui.WaitLog("objid      = CJ_T1", skip:=mark))
        ' a second job carries its own attributes only, MtrlOutByStatus with its one entry
        ui.Click("formCJ", "btnAlloc")
        ui.Answer("CJ_T2")
        mark = ui.Log().Length
        ui.Click("formCJ", "btnSetInfo")
        Assert.True(ui.WaitLog("objid      = CJ_T2\s+\S+ \S+\s+state .*\s+\S+ \S+\s+attr_count = 11\s[\s\S]+0\. status    = ", skip:=mark))
        ui.Click("formCJ", "btnQuit")
        Assert.True(ui.Enabled("formMain", "btnCj"))
    End Sub

    <Fact>
    Public Sub PortActionIsAnsweredWithS3F26()
        ' J49: 全設定 after an added parameter starts the list anew (so does the group's)
        Dim mark As Integer = Use("btnPort", "formPort", "btnAdd", "btnSetAll", "btnSend")
        Assert.True(ui.WaitLog("S3F25 send_wait\(\) ei = 0"))
        ' the equipment's engine log (..\log of its folder) shows the reply it sent
        Dim eq_log As String = String.Concat(Directory.GetFiles(Path.Combine(d.Root, "log")).Select(AddressOf Ui.ReadFile))
        Assert.Matches("Sent +SECS MSG S3F26", eq_log)
        For Each b As String In {"btnGAdd", "btnGSetAll", "btnGSend"}
            ui.Click("formPort", b)
        Next
        Logged(mark, "para count = 3\s[\s\S]+S3F25 send_wait[\s\S]+para count = 3\s[\s\S]+S3F23 send_wait")
        ui.Click("formPort", "btnQuit")
    End Sub

    <Fact>
    Public Sub ClosedWindowsGiveTheirButtonBack()
        For Each w As String In {"btnEc formEC btnQuit", "btnS3F17 formS3F17 btnQuit", "btnRestore formRestore btnReturn", "btnSpool formSPOOL btnQuit"}
            Dim c() As String = w.Split(" "c)
            ui.Click("formMain", c(0))
            Assert.False(ui.Enabled("formMain", c(0)))
            ui.Click(c(1), c(2))
            Assert.False(ui.IsOpen(c(1)))
            Assert.True(ui.Enabled("formMain", c(0)), c(0))
        Next
        Assert.True(ui.Enabled("formMain", "btnV"))
        ' J11: the restore window shows the saved flags, so confirming it keeps them
        CYVADOR.class_backup.set_restore_flag(CYVADOR.class_backup.BE_SV, 1)
        Use("btnRestore", "formRestore", "btnOK", "btnReturn")
        Assert.Equal(1, CYVADOR.class_backup.get_restore_flag(CYVADOR.class_backup.BE_SV))
        CYVADOR.class_backup.set_restore_flag(CYVADOR.class_backup.BE_SV, 0)
    End Sub

    ' Opens a window from formMain, clicks its buttons in turn and closes it; returns where the log stood.
    Private Function Use(ByVal main_btn As String, ByVal form As String, ByVal ParamArray btns() As String) As Integer
        Dim mark As Integer = ui.Log().Length
        ui.Click("formMain", main_btn)
        For Each b As String In btns
            ui.Click(form, b)
        Next
        Return mark
    End Function

    Private Sub Alloc(ByVal main_btn As String, ByVal form As String, ByVal id As String, Optional ByVal box As String = Nothing, Optional ByVal text As String = Nothing)
        ui.Click("formMain", main_btn)
        ui.Click(form, "btnAlloc")
        ui.Answer(id)
        If box IsNot Nothing Then ui.Type(form, box, text)
        ui.Click(form, "btnSetInfo")
        ui.Click(form, "btnQuit")
    End Sub

    Private Sub Logged(ByVal mark As Integer, ByVal ParamArray patterns() As String)
        For Each p As String In patterns
            Assert.True(ui.WaitLog(p, 10, mark), p)
        Next
    End Sub

    ' A repeat started after mark sends msg again once its answer is in (wait mode); stop ends it.
    Private Sub Repeats(ByVal mark As Integer, ByVal form As String, ByVal [stop] As String, ByVal msg As String)
        Assert.True(ui.WaitLog("(" & msg & " send_wait\(\) ei = 0[\s\S]+){2}", 30, mark), msg)
        ui.Click(form, [stop])
        ui.Click(form, "btnQuit")
    End Sub

    <Fact>
    Public Sub EquipmentConstantsAreRequestedAndSet()
        Dim mark As Integer = Use("btnEc", "formEC", "btnReset", "btnAdd", "btnS2F13", "btnS2F15", "btnS2F29", "btnQuit")
        Logged(mark, "S2F13 send_wait\(\) ei = 0", "S2F15 send_wait\(\) ei = 0", "S2F29 send_wait\(\) ei = 0")
        ' J16: an empty list asks for every EC
        Logged(Use("btnEc", "formEC", "btnReset", "btnS2F13", "btnQuit"), "S2F13 send_wait\(\) ei = 0\s+.*EC value list -----\s+.*vid count = 6\s")
        Repeats(Use("btnEc", "formEC", "btnAdd", "btnEnable"), "formEC", "btnDisable", "S2F13")
        ' a repeat of S2F15 started with no IDs goes on once one is added
        mark = Use("btnEc", "formEC", "btnReset")
        ui.Pick("formEC", "cbSelMsg", 1)
        ui.Click("formEC", "btnEnable")
        Logged(mark, "!! no ID setting")
        ui.Click("formEC", "btnAdd")
        Repeats(mark, "formEC", "btnDisable", "S2F15")
    End Sub

    <Fact>
    Public Sub StatusVariablesAreRequested()
        Dim mark As Integer = Use("btnSv", "formSV", "btnReset", "btnAdd", "btnS1f3", "btnS1F11", "btnQuit")
        Logged(mark, "S1F3 send_wait\(\) ei = 0", "S1F11 send_wait\(\) ei = 0")
        Repeats(Use("btnSv", "formSV", "btnAdd", "btnCont"), "formSV", "btnCont", "S1F3")
        ' J17: the list SV alone, then every SV (an empty list); the list comes with its linked values
        mark = Use("btnSv", "formSV")
        ui.Pick("formSV", "cbId", 28)
        For Each b As String In {"btnReset", "btnAdd", "btnS1f3", "btnReset", "btnS1f3", "btnQuit"}
            ui.Click("formSV", b)
        Next
        Logged(mark, "vid count = 1\s+(.*\s+){4}.* 0\. vid = 0 [\s\S]*vid count = \d+[\s\S]*size   = 2\s+.*\s+.* 0\. vid = 0 ")
    End Sub

    <Fact>
    Public Sub TraceIsSetUpOnTheEquipment()
        ui.Click("formMain", "btnTrace")
        ui.Click("formTRACE", "btnAlloc")
        ui.Answer("5")
        ' two samples 0.2 s apart a report, four in all
        ui.Type("formTRACE", "txtDsper", "00000020")
        ui.Type("formTRACE", "txtTotSmp", "4x")
        ui.Type("formTRACE", "txtRepgsz", "2")
        Dim mark As Integer = ui.Log().Length
        ' a sample count that is no number is refused
        ui.Click("formTRACE", "btnSet")
        ui.Type("formTRACE", "txtTotSmp", "4")
        For Each b As String In {"btnAddSvid", "btnSet", "btnS2F23", "btnQuit"}
            ui.Click("formTRACE", b)
        Next
        Logged(mark, " !!-1 ", "tiaack = 0", "S6F1 : Trace Data[\s\S]+smpln     = 4")
        ' All Set then Set traces every SV listed, and All Set still lists them all; the id allocated last deleted, Get List and Get take the first
        mark = Use("btnTrace", "formTRACE", "btn_AllSet", "btnSet", "btn_AllSet", "btnAlloc")
        ui.Answer("5B")
        For Each b As String In {"btnDel", "btnGetList", "btnGet", "btnQuit"}
            ui.Click("formTRACE", b)
        Next
        Logged(mark, "# of SVID = (\d+)\n[\s\S]*trace_class.set\(\)  ei=0\n[\s\S]*svid_count   = \1\n[\s\S]*# of SVID = \1\n", "trace_class.delete\(\)\n[\s\S]*trace_class.get\(\) ei = 0")
        ' the list SV's samples show the values the list holds, one level in
        Dim ids(4095) As UInteger, names(4095) As String
        CYVADOR.EngAPI.M_SV.get_id_name_list(ids, names, 4096)
        mark = Use("btnTrace", "formTRACE", "btnAlloc")
        ui.Answer("7")
        ui.Type("formTRACE", "txtDsper", "00000020")
        ui.Type("formTRACE", "txtTotSmp", "1")
        ui.Type("formTRACE", "txtRepgsz", "1")
        ui.Pick("formTRACE", "cbSvId", Array.IndexOf(names, "SV_LinkList"))
        For Each b As String In {"btnAddSvid", "btnSet", "btnS2F23", "btnQuit"}
            ui.Click("formTRACE", b)
        Next
        Logged(mark, "\n\S+ \S+ {12}L-size = 2\n\S+ \S+ {14}sval = .*\n\S+ \S+ {14}sval = ")
    End Sub

    <Fact>
    Public Sub ReportsAndEventLinksAreDefinedAndTheEventReportArrives()
        ' S2F33 goes out with a callback: its answer is awaited before the next request, as a user sees it
        Dim mark As Integer = Use("btnRp", "formRP", "btnS2F33AllSend")
        Logged(mark, "send_S2F33 Callback\(\) end_status = 0\s+\S+ \S+\s+upara = 233\s+\S+ \S+\s+drack   = 0")
        ui.Click("formRP", "btnS6F19")
        ui.Click("formRP", "btnQuit")
        Logged(mark, "S6F19 send_wait\(\) ei = 0\s+\S+ \S+ ----- TRP_CONTENT Class Information-----\s+\S+ \S+\s+rpid      = 1 .*\s+\S+ \S+\s+v count   = 7")
        ' J26 J27: a report the host defines is listed by the name the equipment gives it; formRP and formCE open again
        mark = Use("btnRp", "formRP")
        ui.Type("formRP", "txtNewRpid", "300")
        For Each b As String In {"btnNewRpid", "btnInitLink", "btnAddVid", "btnS2F33", "btnRefresh", "btnQuit"}
            ui.Click("formRP", b)
        Next
        Use("btnRp", "formRP", "btnGetList", "btnQuit")
        Use("btnCe", "formCE", "btnRefresh", "btnQuit")
        Logged(mark, "drack = 0", "\d\. =   300 RP_300")
        ' a send-all answered through the callback leaves the host's links as they were (CE 3: RP_LoadPort)
        ui.Pick("formMain", "cbBlock", 0)
        mark = Use("btnCe", "formCE", "btnInit", "btnS2F35AllSend")
        Logged(mark, "send_S2F35 Callback\(\) end_status = 0\s+\S+ \S+\s+upara = \d+\s+\S+ \S+\s+lrack   = 0")
        ui.Pick("formMain", "cbBlock", 1)
        ui.Pick("formCE", "cbId", 3)
        ui.Click("formCE", "btnCount")
        ui.Click("formCE", "btnQuit")
        Logged(mark, "rp_count = 1")
        mark = Use("btnCe", "formCE", "btnS2F35AllSend", "btnS2F37", "btnS6F15", "btnQuit")
        Logged(mark, "lrack = 0", "erack = 0", "S6F15 send_wait\(\) ei = 0")
        ' J24: a CE linked to one RP, then unlinked by an S2F35 with no RPIDs
        ui.Click("formMain", "btnCe")
        For Each b As String In {"btnInit", "btnInitLink", "btnAddRpid", "btnS2F35", "btnCount", "txtRpidCount", "btnInit", "btnInitLink", "btnS2F35", "btnCount", "btnQuit"}
            If b.StartsWith("txt") Then ui.Type("formCE", b, "0") Else ui.Click("formCE", b)
        Next
        Logged(mark, "rp_count = 1[\s\S]+S2F35 send_wait\(\) ei = 0\s+\S+ \S+\s+lrack = 0[\s\S]+rp_count = 0")
        ui.Pick("formMain", "cbCeDisp", 0)       ' J05: the simple S6F11 line
        d.Remote.Do("click formMain btnCe")
        d.Remote.Do("click formCE btnCount")
        d.Remote.Do("click formCE btnNEvent")
        d.Remote.Do("click formCE btnQuit")
        Logged(mark, "-----> S6F11 trid", "S6F11 received ceid=\d+ name = ")
        Assert.True(d.Remote.WaitLog("rp_count = 0"))    ' J24: the equipment's CE was unlinked too
        ui.Pick("formMain", "cbCeDisp", 1)
        ' J27: a report defined with no VIDs is deleted on the equipment; its formRP and formCE list the others
        mark = Use("btnRp", "formRP")
        ui.Type("formRP", "txtNewRpid", "300")
        ui.Type("formRP", "txtVidCount", "0")
        For Each b As String In {"btnNewRpid", "btnInitLink", "btnS2F33", "btnQuit"}
            ui.Click("formRP", b)
        Next
        Logged(mark, "drack = 0")
        mark = d.Remote.Log().Length
        For Each c As String In {"click formMain btnRp", "click formRP btnGetList", "click formRP btnQuit", "click formMain btnCe", "click formCE btnQuit"}
            d.Remote.Do(c)
        Next
        Assert.Matches("no. of Report = \d+\s", d.Remote.Log().Substring(mark))
        Assert.DoesNotContain("RP_300", d.Remote.Log().Substring(mark))
    End Sub

    <Fact>
    Public Sub ProcessProgramsAreSentAndManaged()
        ui.Click("formMain", "btnPp")
        ui.Click("formPP", "btnAlloc")
        ui.Answer("PP_H1")
        ui.Click("formPP", "btnQuit")
        Dim mark As Integer = Use("btnPp", "formPP", "btnSetInfo", "btnSendS7F1", "btnSendS7F3", "btnSendS7F5", "btnReset", "btnAdd", "btnSendS7F17", "btnSendS7F19", "btnQuit")
        Logged(mark, "S7F1 send_wait\(\) ei = 0", "S7F3 send_wait\(\) ei = 0", "S7F5 send_wait\(\) ei = 0\s+\S+ \S+ ----- PP Information", "S7F17 send_wait\(\) ei = 0", "S7F19 send_wait\(\) ei = 0")
        ' J32: a program the equipment lacks is refused, and the host keeps its own body
        ui.Click("formMain", "btnPp")
        mark = ui.Log().Length
        ui.Click("formPP", "btnGetInfo")       ' the program asked for in wait mode keeps its id once its form is closed
        Logged(mark, "PP get\(\) ei = 0\s+\S+ \S+ ----- PP Information -----\s+\S+ \S+\s+ppid   = PP_")
        ui.Click("formPP", "btnAlloc")
        ui.Answer("PP_HOST_ONLY")
        ui.Type("formPP", "txtPpbody", "BODY_H9")
        mark = ui.Log().Length
        For Each b As String In {"btnSetInfo", "btnSendS7F5", "btnGetInfo", "btnQuit"}
            ui.Click("formPP", b)
        Next
        Logged(mark, "S7F5 send_wait\(\) ei = -1[\s\S]+PP get\(\) ei = 0\s+\S+ \S+ ----- PP Information -----\s+\S+ \S+\s+ppid   = PP_HOST_ONLY\s+\S+ \S+\s+ppbody = BODY_H9")
        Assert.True(d.Remote.WaitLog("ppid not exists"))
    End Sub

    <Fact>
    Public Sub FormattedProcessProgramIsSentAndRequested()
        ui.Click("formMain", "btnFpp")
        ui.Click("formFPP", "btnAlloc")
        ui.Answer("FPP_H1")
        Dim mark As Integer = ui.Log().Length
        ui.Click("formFPP", "btnSetInfo")
        ui.Click("formFPP", "btnS7F23")
        ui.Click("formFPP", "btnS7F25")
        ui.Click("formFPP", "btnSendS7F23_big")     ' refused (ackc7 1); the requests below are answered
        Logged(mark, "send s7f23 Callback\(\) end_status = 0\s+\S+ \S+\s+ackc7 = 0", "s7f25_send callback\(\) end_status = 0", "ackc7 = 1")
        ' J10: the acks set on the equipment's formAckSet answer the same program and the other
        ' requests (code 2, the S16 ones False); J66: a refused port action is answered too
        d.Remote.Do("click formMain btnAck")
        For Each c As String In {"S7F23", "S7F1", "S2F23", "S10F3", "S10F5", "S14F11", "S3F17", "S3F23", "S3F25", "S3F27", "S16F5", "S16F11", "S16F15", "S16F17", "S16F27"}
            d.Remote.Do("pick formAckSet cb" & c & If(c.StartsWith("S16"), " 0", " 2"))
        Next
        d.Remote.Do("click formAckSet btnSet")
        Try
            ui.Click("formFPP", "btnS7F23")
            ui.Click("formFPP", "btnQuit")
            Logged(mark, "ackc7 = 2")
            ui.Click("formMain", "btnPp")
            ui.Click("formPP", "btnAlloc")
            ui.Answer("PP_H6")
            ui.Click("formPP", "btnSendS7F1")
            ui.Click("formPP", "btnQuit")
            ui.Click("formMain", "btnTrace")
            ui.Click("formTRACE", "btnAlloc")
            ui.Answer("6")
            ui.Type("formTRACE", "txtTotSmp", "1")
            For Each b As String In {"btnAddSvid", "btnSet", "btnS2F23", "btnQuit"}
                ui.Click("formTRACE", b)
            Next
            Use("btnTermMsg", "formS10F1", "btnSendS10F3", "btnAdd", "btnSendS10F5", "btnCancel")
            Use("btnS3F17", "formS3F17", "btnSetAll", "btnSend", "btnQuit")
            Use("btnPort", "formPort", "btnGSetAll", "btnGSend", "btnAddAllPort", "btnSendA", "btnSetAll", "btnSend", "btnQuit")
            Alloc("btnCar", "formCAR", "CAR_H6")
            Alloc("btnRcp", "formRCP", "RCP_H6", "txtRcpbody", "BODY_H6")
            Alloc("btnPrj", "formPRJ", "PRJ_H6")
            Use("btnPrj", "formPRJ", "btnS16F11", "btnS16F15", "btnS16F5", "btnS16F17", "btnQuit")
            Alloc("btnCj", "formCJ", "CJ_H6")
            Use("btnCj", "formCJ", "btnS14F9", "btnS16F27")
            Dim no As String = "\s+\S+ \S+\s+acka      = false"
            Logged(mark, "Class TCJ_CMD_ERR_INFO ------" & no)     ' its callback logs before the next waiting send
            ui.Click("formCJ", "btnS14F11")
            ui.Click("formCJ", "btnQuit")
            Logged(mark, "S7F1 send_wait\(\) ei = 0\s+\S+ \S+\s+ackc7 = 2", "tiaack = 2", "S10F3 send_wait\(\) ei = 0\s+\S+ \S+\s+ackc10 = 2",
                   "S10F5 send_wait\(\) ei = 0\s+\S+ \S+\s+ackc10 = 2", "S3F17 send_wait\(\) ei = 0[\s\S]+?caack    = 2",
                   "S3F23 send_wait\(\) ei = 0[\s\S]+?caack    = 2", "S3F27 send_wait\(\) ei = 0[\s\S]+?caack    = 2", "S3F25 send_wait\(\) ei = 0[\s\S]+?caack    = 2",
                   "S16F12 -----" & no, "S16F16 -----[\s\S]+?acka      = false", "S16F6 -----\s+\S+ \S+\s+prjobid .*" & no, "S16F18 -----[\s\S]+?acka      = false",
                   "S14F11 send_wait\(\) ei = 0\s+\S+ \S+ ----- Class TOBJ_S14_ERR_INFO - S14F12 -----\s+\S+ \S+\s+objack    = 2")
        Finally
            d.Remote.Do("click formAckSet btnDefault")
            d.Remote.Do("click formAckSet btnQuit")
        End Try
    End Sub

    <Fact>
    Public Sub ProcessJobMessages()
        Alloc("btnCar", "formCAR", "CAR_H1")
        Alloc("btnRcp", "formRCP", "RCP_H1", "txtRcpbody", "BODY_H1")
        ' a job on material (MF 14) with two MIDs
        ui.Click("formMain", "btnPrj")
        ui.Click("formPRJ", "btnAlloc")
        ui.Answer("PRJ_H1")
        ui.Pick("formPRJ", "cbMF", 1)
        ui.Type("formPRJ", "txtMidCount", "2")
        Dim mark As Integer = ui.Log().Length
        ui.Click("formPRJ", "btnSetInfo")
        ui.Click("formPRJ", "btnQuit")
        Logged(mark, "mid_count      = 2")
        mark = Use("btnPrj", "formPRJ", "btnS16F11", "btnS16F15", "btnS16F17", "btnS16F19", "btnS16F21", "btnS16F5", "btnQuit")
        Dim job As String = "prj_count = 1\s+\S+ \S+\s+0\. prjid   = PRJ_\S+\s+\S+ \S+\s+acka      = true"
        Logged(mark, "S16F11 send_wait\(\) ei = 0\s+\S+ \S+ ----- TPRJ_ERR_INFO Class - S16F12 -----\s+\S+ \S+\s+acka      = true",
               "S16F15 send_wait\(\) ei = 0\s+\S+ \S+ ----- TMPRJ_ERR_INFO Class - S16F16 -----\s+\S+ \S+\s+" & job,
               "S16F17 send_wait\(\) ei = 0\s+\S+ \S+ ----- TMPRJ_ERR_INFO Class - S16F18 -----\s+\S+ \S+\s+" & job,
               "S16F19 send_wait\(\) ei = 0", "S16F21 send_wait\(\) ei = 0", "S16F5 send_wait\(\) ei = 0")
        Repeats(Use("btnPrj", "formPRJ", "btnEnable"), "formPRJ", "btnDisable", "S16F11")
        ' a repeat started with no job picked goes on once one is picked
        mark = Use("btnPrj", "formPRJ")
        ui.Pick("formPRJ", "cbId", -1)
        ui.Click("formPRJ", "btnEnable")
        Logged(mark, " no id available")
        ui.Pick("formPRJ", "cbId", 0)
        Repeats(mark, "formPRJ", "btnDisable", "S16F11")
        ' a job of 26 carriers is set; 26 MIDs, or no CEID picked, are refused
        Dim cars() As String = Enumerable.Range(0, 26).Select(Function(i) "CAR_M" & i).ToArray()
        Array.ForEach(cars, Sub(c) CYVADOR.EngAPI.M_CAR.allocate_id(c))
        mark = Use("btnPrj", "formPRJ", "btnAlloc")
        ui.Answer("PRJ_H2")
        ui.Type("formPRJ", "txtCarCount", "26")
        ui.Click("formPRJ", "btnSetInfo")
        ui.Pick("formPRJ", "cbMF", 1)
        ui.Type("formPRJ", "txtMidCount", "26")
        ui.Click("formPRJ", "btnSetInfo")
        ui.Pick("formPRJ", "cbCeid", -1)
        For Each b As String In {"btnSetInfo", "btnDelIno", "btnQuit"}
            ui.Click("formPRJ", b)
        Next
        Array.ForEach(cars, AddressOf CYVADOR.EngAPI.M_CAR.delete)
        Logged(mark, "carid_count    = 26\n[\s\S]* !! mid not set\n[\s\S]* !! ceid not set\n[\s\S]*obj_info.delete")
    End Sub

    <Fact>
    Public Sub ControlJobMessages()
        Alloc("btnCar", "formCAR", "CAR_H2")
        Alloc("btnCj", "formCJ", "CJ_H1")
        Dim mark As Integer = Use("btnCj", "formCJ", "btnS14F9", "btnS16F27")
        Logged(mark, "S14F9 send_wait\(\) ei = 0", "send_S16F27 Callback\(\) end_status = 0\s+\S+ \S+ ----- Class TCJ_CMD_ERR_INFO ------\s+\S+ \S+\s+acka      = true")
        ui.Click("formCJ", "btnS14F11")
        ui.Click("formCJ", "btnQuit")
        Logged(mark, "S14F11 send_wait\(\) ei = 0")
        Repeats(Use("btnCj", "formCJ", "btnCont"), "formCJ", "btnCont", "S14F9")
    End Sub

    <Fact>
    Public Sub WorkProcessLoadsTheCarrierOfTheJob()     ' J52 J53
        Dim mark As Integer = ui.Log().Length
        ui.Click("formMain", "btnWpStart")
        d.Remote.Do("click formMain btnWpStart")
        Assert.True(d.Remote.WaitLog("s6f11 ceid=15798", 90))
        ' the carrier the host registers from the job holds its slots, each in state 0
        Dim carid As String = Text.RegularExpressions.Regex.Match(Mid(ui.Log(), mark + 1), "carid=(\S+)").Groups(1).Value
        Dim car As CYVADOR.TCAR_INFO = CYVADOR.EngAPI.M_CAR.get_TCAR_INFO(carid)
        Assert.Equal(25, car.slot_count)
        Assert.All(car.slot_list, Sub(x) Assert.Equal(0, x.state))
        d.Remote.Do("click formMain btnLoadStop")
        Assert.True(d.Remote.WaitLog("s6f11 ceid=15861", 60))
        ui.Click("formMain", "btnWpStop")
    End Sub

    <Fact>
    Public Sub TerminalMessagesReachTheEquipment()
        Dim mark As Integer = Use("btnTermMsg", "formS10F1", "btnSendS10F3", "btnAdd", "btnSendS10F5", "btnCancel")
        Logged(mark, "S10F3 send_wait\(\) ei = 0\s+\S+ \S+\s+ackc10 = 0", "S10F5 send_wait\(\) ei = 0\s+\S+ \S+\s+ackc10 = 0")
        Assert.True(d.Remote.WaitLog("-----> S10F5 trid"))
    End Sub

    <Fact>
    Public Sub RemoteCommandIsAccepted()
        Alloc("btnCar", "formCAR", "CAR_H3")
        Dim mark As Integer = Use("btnS2F41", "formS2F41", "btnSend", "btnQuit")
        Logged(mark, "S2F41 send_wait\(\) ei = 0", "hcack  = 0")
        Assert.True(ui.Enabled("formMain", "btnS2F41"))
    End Sub

    <Fact>
    Public Sub EnhancedRemoteCommandIsAccepted()
        Dim mark As Integer = Use("btnS2F49", "formS2F49", "btnCmdSet", "btnCpName", "btnCpName", "btnCpName", "btnSend", "btnQuit")
        Logged(mark, "S2F49 send_wait\(\) ei = 0", "hcack  = 0")
        Assert.True(d.Remote.WaitLog("TRANSFER\s+\S+ \S+\s+para count = 3"))
    End Sub

    <Fact>
    Public Sub PortGroupAndAccessModeActionsAreAccepted()
        Dim mark As Integer = Use("btnPort", "formPort", "btnGSetAll", "btnGSend", "btnAddAllPort", "btnSendA", "btnQuit")
        Logged(mark, "S3F23 send_wait\(\) ei = 0[\s\S]+caack    = 0[\s\S]+S3F27 send_wait\(\) ei = 0[\s\S]+caack    = 0")
    End Sub

    <Fact>
    Public Sub LimitsAreRequested()
        Dim mark As Integer = Use("btnLimit", "formLIMIT", "btnReset", "btnAdd", "btnS2F47", "btnQuit")
        Logged(mark, "S2F47 send_wait\(\) ei = 0\s+\S+ \S+ ----- TLIMIT_RSP_LIST Class Information -----\s+\S+ \S+\s+count    = 1")
    End Sub

    <Fact>
    Public Sub LimitsAreDefinedOnTheEquipment()
        ' the limit rows are made at run time (txtId1, txtLow1, txtUpp1 in grpSet); one row each on
        ' ANIM and LCNOM (U4), both in one S2F45, then asked back with S2F47
        ui.Click("formMain", "btnLimit")
        Dim mark As Integer = ui.Log().Length
        For Each v As Integer In {2, 4}
            ui.Pick("formLIMIT", "cbId", v)
            ui.Pick("formLIMIT", "cbCount", 1)
            For Each t As String In {"txtId1 1", "txtLow1 10", "txtUpp1 20"}
                ui.Type("formLIMIT", t.Split(" "c)(0), t.Split(" "c)(1))
            Next
            ui.Click("formLIMIT", "btnSetVLimit")
        Next
        ui.Click("formLIMIT", "btnReset")
        For Each v As Integer In {2, 4}
            ui.Pick("formLIMIT", "cbId", v)
            ui.Click("formLIMIT", "btnAdd")
        Next
        For Each b As String In {"btnS2F45", "btnS2F47", "btnQuit"}
            ui.Click("formLIMIT", b)
        Next
        Logged(mark, "obj_info.set\(\) ei = 0", "S2F45 send_wait\(\) ei = 0\s+\S+ \S+ ----- TLIMIT_ERR_LIST Class Information -----\s+\S+ \S+\s+vlaack   = 0",
               "S2F47 send_wait\(\) ei = 0\s+\S+ \S+ ----- TLIMIT_RSP_LIST Class Information -----\s+\S+ \S+\s+count    = 2([\s\S]+limitid count  = 1[\s\S]+upperdb  = 20\s+\S+ \S+\s+lowerdb  = 10){2}")
        Assert.True(d.Remote.WaitLog("s2f45 : Define Variable Limit Attribute[\s\S]+vlaack   = 0"))
        ' a VID without limits (Clock) stops the S2F45; a reopened window sends what its list shows
        mark = ui.Log().Length
        Dim r As Integer = d.Remote.Log().Length
        ui.Click("formMain", "btnLimit")
        For Each v As Integer In {4, 6}
            ui.Pick("formLIMIT", "cbId", v)
            ui.Click("formLIMIT", "btnAdd")
        Next
        ui.Click("formLIMIT", "btnS2F45")
        Logged(mark, "!! vid = Clock has no limit definition")
        ui.Click("formLIMIT", "btnQuit")
        ui.Click("formMain", "btnLimit")
        ui.Pick("formLIMIT", "cbId", 4)
        For Each b As String In {"btnAdd", "btnS2F45", "btnQuit"}
            ui.Click("formLIMIT", b)
        Next
        Logged(mark, "S2F45 send_wait\(\) ei = 0")
        Assert.Matches("\A(?![\s\S]*vid count  = [^1])[\s\S]*vid count  = 1\s", Mid(d.Remote.Log(), r + 1))
    End Sub

    <Fact>
    Public Sub CarrierActionIsAccepted()
        Dim mark As Integer = Use("btnS3F17", "formS3F17", "btnSetAll", "btnSend", "btnQuit")
        Logged(mark, "S3F17 send_wait\(\) ei = 0", "caack    = 0")
        Repeats(Use("btnS3F17", "formS3F17", "btnSetAll", "btnCont"), "formS3F17", "btnCont", "S3F17")
    End Sub

    <Fact>
    Public Sub TimeIsSetOnTheEquipment()
        ui.Click("formMain", "btnPp")
        ui.Click("formPP", "btnAlloc")
        ui.Answer("PP_H5")
        For Each b As String In {"btnSetInfo", "btnSendS7F3", "btnAlloc"}
            ui.Click("formPP", b)
        Next
        ui.Answer("PP_H7")          ' a body longer than the hand-built S7F5's 1024-byte buffer
        ui.Type("formPP", "txtPpbody", New String("7"c, 2000))
        For Each b As String In {"btnSetInfo", "btnSendS7F3", "btnQuit"}
            ui.Click("formPP", b)
        Next
        Dim ids(255) As String
        CYVADOR.EngAPI.M_PP.get_id_list(ids, 256)
        Dim mark As Integer = Use("btnMsgSend", "formSendReq", "btnS2F31", "btnS2F17")
        Logged(mark, "S2F32 ack = 0", "S2F17 SendRequest_wait\(\) ei=0[\s\S]+DateTime = ")
        ' J51: the hand-built S7F5 asks for a program the equipment holds
        ui.Pick("formSendReq", "cbPpid", Array.IndexOf(ids, "PP_H5"))
        ui.Click("formSendReq", "btnS7F5")
        Logged(mark, "S7F5 SendRequest_wait\(\) ei=0[\s\S]+ppid     = PP_H5")
        mark = ui.Log().Length
        ui.Pick("formSendReq", "cbPpid", Array.IndexOf(ids, "PP_H7"))
        ui.Click("formSendReq", "btnS7F5")
        Logged(mark, "S7F5 SendRequest_wait\(\) ei=0[\s\S]+!! Message format error")
        ' J05: with the callback send mode the answer comes through the callback
        ui.Pick("formMain", "cbBlock", 0)
        ui.Click("formSendReq", "btnS1F1")
        ui.Pick("formMain", "cbBlock", 1)
        ui.Click("formSendReq", "btnQuit")
        Logged(mark, "send_request callback\(\) end_status = 0[\s\S]+Mdln    = DEMO01")
    End Sub

    <Fact>
    Public Sub SpoolAndAlarmEnableAreAnswered()   ' J30 J45, eq J65 J79
        ui.Click("formMain", "btnSpool")
        ui.Pick("formSPOOL", "cbRsdc", 0)
        ui.Pick("formSPOOL", "cbStream", 2)           ' S7F1: a pair the equipment refuses: rsack 1, S7F1 strack 1
        ui.Click("formSPOOL", "btnAdd")
        For Each c As String In {"click formMain btnSpool", "pick formSPOOL cbStream 1", "pick formSPOOL cbFunction 5", "click formSPOOL btnAdd"}
            d.Remote.Do(c)                            ' the equipment's own table holds S6F11
        Next
        Dim mark As Integer = ui.Log().Length
        For Each b As String In {"btnS2F43", "btnS6F23", "btnQuit"}
            ui.Click("formSPOOL", b)
        Next
        Use("btnAl", "formAL", "btnS5F3", "btnQuit")
        Logged(mark, "S7F1[\s\S]+send_S2F43 Callback\(\) end_status = 0[\s\S]+?rsack   = 1\s+\S+ \S+\s+count   = 1\s+\S+ \S+\s+stream  = S7\s+\S+ \S+\s+strack  = 1[\s\S]+?  S7F1", "send_S6F23 Callback\(\) end_status = 0", "s5f3 send_wait\(\) ei = 0")
        Logged(mark, "s5f3 send_wait\(\) ei = 0\s+\S+ \S+\s+ackc5 = \d")
        Assert.True(d.Remote.WaitLog("S2F43 Reset Stream"))
        mark = d.Remote.Log().Length
        For Each c As String In {"click formSPOOL btnGet", "click formSPOOL btnReset", "click formSPOOL btnQuit"}
            d.Remote.Do(c)                            ' the refused reset left it (then it is taken out again)
        Next
        Assert.Matches("S6 - Spool info -----\s+\S+ \S+\s+f count   = 1", d.Remote.Log().Substring(mark))
    End Sub
End Class
