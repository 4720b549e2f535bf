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
        ui.Click("formCJ", "btnQuit")
        Assert.True(ui.Enabled("formMain", "btnCj"))
    End Sub

    <Fact>
    Public Sub PortActionIsAnsweredWithS3F26()
        ui.Click("formMain", "btnPort")
        ui.Click("formPort", "btnSetAll")
        ui.Click("formPort", "btnSend")
        Assert.True(ui.WaitLog("S3F25 send_wait\(\) ei = 0"))
        ' the equipment's engine log (..\log of its folder) shows the reply it sent
        Dim eq_log As String = String.Concat(Directory.GetFiles(Path.Combine(d.Root, "log")).Select(AddressOf Ui.ReadFile))
        Assert.Matches("Sent +SECS MSG S3F26", eq_log)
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
    End Sub
End Class
