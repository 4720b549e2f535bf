''' <summary>The licence check: with no trial registered the demo's Start is refused; with one it starts.</summary>
Public Class StartTests
    <Fact>
    Public Sub StartWithoutTrialIsRefused()
        Dim root As String = Path.Combine(Path.GetTempPath(), "vbdemotests-" & Diagnostics.Process.GetCurrentProcess().Id & "-plain")
        Demos.MakeTree(root)
        Using peer As New PeerDemo(Path.Combine(root, "eq"), "eq", False)
            Assert.True(peer.WaitLog("Engine Start Failed"))
            Assert.DoesNotContain("Engine Started successfully", peer.Log())
            peer.Do("disabled formMain btnEc")      ' the run-only buttons stay off
        End Using
        Dim vf As String = Path.Combine(root, "cnf", "eqinfo.fil")     ' with a variable file that defines no EC the EC window's buttons find no ID
        File.WriteAllLines(vf, File.ReadAllLines(vf).Where(Function(l) Not l.StartsWith("EC:")))
        Assert.Equal(0, Demos.PRILAVEL_TestRegisterTrial(12, 0))
        For Each r As String In {"eq btnGetVal btnGetList", "host btnAdd"}     ' 変数値取得, IDﾘｽﾄ表示 and, as host, ECIDﾘｽﾄAdd run
            Using peer As New PeerDemo(Path.Combine(root, r.Split(" "c)(0)), r.Split(" "c)(0))
                Assert.True(peer.WaitLog("Engine Started successfully"))
                peer.Do("click formMain btnEc")
                For Each b As String In r.Split(" "c).Skip(1)
                    peer.Do("click formEC " & b)
                Next
            End Using
        Next
        Demos.PRILAVEL_TestClearTrial()
        Directory.Delete(root, True)
    End Sub
End Class
