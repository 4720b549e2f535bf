''' <summary>The licence check: with no trial registered the demo's Start is refused.</summary>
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
        Directory.Delete(root, True)
    End Sub
End Class
