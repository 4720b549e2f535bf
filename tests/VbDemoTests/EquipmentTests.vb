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
        ui.Pick("formAL", "cbAlFlag", 1)
        ui.Click("formAL", "btnNAlarm")
        Assert.True(d.Remote.WaitLog("S5F1 : Alarm Report"))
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
        Assert.True(d.Remote.WaitLog("S7F27 : Process Program Send"))
        Assert.True(ui.WaitLog("S7F27 send_wait\(\) ei = 0"))
        ui.Click("formPP", "btnSendS7F29")
        Assert.True(d.Remote.WaitLog("S7F29 : Process Program Verification Send"))
        Assert.True(ui.WaitLog("S7F29 send_wait\(\) ei = 0"))
        ui.Click("formPP", "btnQuit")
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
        Assert.True(ui.WaitLog("s6f11 ceid=15861", 30))
        Assert.True(Ui.Wait(Function() Not ui.Enabled("formMain", "btnWpStop"), 10))
        d.Remote.Do("click formMain btnWpStop")
    End Sub
End Class
