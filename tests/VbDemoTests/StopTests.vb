''' <summary>
''' Stops and restarts the engine as equipment, with the fixture's Local Ui driving the demo
''' windows. The test sets an EC value to DEMO02, disables communication and stops the engine. It
''' then restarts from the second backup entry and reads the value back. Log checks after the stop
''' skip the first mark characters, so only restart output counts.
''' </summary>
Public Class StopDemos
    Inherits Demos
    Public Sub New()
        MyBase.New(1)
    End Sub
End Class

''' <summary>The equipment with a host peer: communication disabled, the engine stopped and started again from its backup.</summary>
Public Class StopTests
    Implements IClassFixture(Of StopDemos)
    Private ReadOnly ui As Ui
    Public Sub New(ByVal d As StopDemos)
        ui = d.Local
    End Sub

    <Fact>
    Public Sub StopAndRestartFromBackup()      ' J02 J03 J11 J15 J82
        ui.Click("formMain", "btnEc")
        ui.Type("formEC", "txtVal", "DEMO02")
        ui.Click("formEC", "btnSetVal")
        ui.Click("formEC", "btnQuit")
        ui.Click("formMain", "btnRestore")
        ui.Click("formRestore", "ckbEC")
        ui.Click("formRestore", "btnOK")
        ui.Click("formRestore", "btnReturn")
        ' Disable is clicked only once the busy flag reads zero, polled for up to ten seconds.
        Ui.Wait(Function() CYVADOR.class_EnableComm.get_enable_busy_flag() = 0, 10)
        ui.Click("formMain", "btnDisable")
        Assert.True(ui.WaitLog("disable callback\(\) end_status = 0"))
        Assert.True(ui.Enabled("formMain", "btnEnable"))
        Assert.Equal(Drawing.Color.Black, ui.Color("formMain", "lampGEMconnection"))
        ui.Click("formMain", "btnStop")
        Assert.True(ui.WaitLog("Engine Stopped"))
        Dim mark As Integer = ui.Log().Length
        ui.Pick("formMain", "cbBackup", 1)
        CYVADOR.HSMS_LIB.set_data_format(CYVADOR.HSMS_LIB.DSH_FMT_VID, 42)    ' as a start with U2 leaves it
        ui.Start(1)
        Assert.True(ui.WaitLog("VID format    = U4 44[\s\S]+Engine Started successfully[\s\S]+enable callback\(\) end_status = 0", 60, mark))
        ui.Click("formMain", "btnEc")
        ui.Click("formEC", "btnGetVal")
        ui.Click("formEC", "btnQuit")
        ' Finding DEMO02 after mark shows that the value set before the stop survived the restart.
        Assert.True(ui.WaitLog("DEMO02", 10, mark))
    End Sub
End Class
