Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

''' <summary>
''' A run tree like the start script's: cnf/ (the shipped files, HSMS port moved to a free one) and
''' one folder per demo with the helper programs the engine starts; the host's folder also holds
''' CyvaDor5\cnf\JobSche.txt. A trial is registered first, so the demos start behind the licence
''' check. Local is this process's demo, Remote the peer demo in a second process.
''' </summary>
Public MustInherit Class Demos
    Implements IDisposable

    <DllImport("PrilavelRegDll-64.dll")> Shared Function PRILAVEL_TestRegisterTrial(ByVal index As Integer, ByVal days_ago As Integer) As Integer
    End Function
    <DllImport("PrilavelRegDll-64.dll")> Shared Sub PRILAVEL_TestClearTrial()
    End Sub

    Public Shared ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "vbdemotests-" & Process.GetCurrentProcess().Id & "-" & Me.GetType().Name)
    Public Local As Ui
    Public Remote As PeerDemo

    Protected Sub New(ByVal local_side As Integer)
        MakeTree(Root)
        Assert.Equal(0, PRILAVEL_TestRegisterTrial(12, 0))
        Dim local_dir As String = If(local_side = 0, "host", "eq")
        Dim remote_dir As String = If(local_side = 0, "eq", "host")
        ' the equipment listens, so it starts first
        If local_side = 1 Then Local = StartLocal(local_dir, local_side)
        Remote = New PeerDemo(Path.Combine(Root, remote_dir), remote_dir)
        If local_side = 0 Then Local = StartLocal(local_dir, local_side)
        Assert.True(Local.WaitLog("enable callback\(\) end_status = 0", 60), "communication not established")
    End Sub

    Public Shared Sub MakeTree(ByVal root As String)
        Dim repo As String = Bin
        While Not File.Exists(Path.Combine(repo, "cnf", "comm_EQ.def"))
            repo = Path.GetDirectoryName(repo)
        End While
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Directory.CreateDirectory(Path.Combine(root, "cnf"))
        ' T3 at E37's 45 s: under Mono the log window's rebuild (its last 2500 lines, each 500 lines) holds the UI thread,
        ' and with it every handler that logs, for 10-20 s, past the shipped 10 s
        For Each f As String In Directory.GetFiles(Path.Combine(repo, "cnf"))
            File.WriteAllText(Path.Combine(root, "cnf", Path.GetFileName(f)), Regex.Replace(Regex.Replace(File.ReadAllText(f), "(?m)^PORT\s*=.*$", "PORT = " & port), "(?m)^T3\s*=.*$", "T3        = 45"))
        Next
        Directory.CreateDirectory(Path.Combine(root, "logmon2"))
        File.Copy(Path.Combine(Bin, "logmon2", "logmon2.exe"), Path.Combine(root, "logmon2", "logmon2.exe"))
        For Each d As String In {"eq", "host"}
            Directory.CreateDirectory(Path.Combine(root, d, "CyvaDor5", "cnf"))
            File.Copy(Path.Combine(root, "cnf", "JobSche.txt"), Path.Combine(root, d, "CyvaDor5", "cnf", "JobSche.txt"))
            For Each f As String In Directory.GetFiles(Bin, "*.exe").Where(Function(x) Not Path.GetFileName(x).StartsWith("VbDemoTests") AndAlso Not Path.GetFileName(x).StartsWith("Eng5AppVbDemo"))
                File.Copy(f, Path.Combine(root, d, Path.GetFileName(f)), True)
            Next
        Next
    End Sub

    Private Function StartLocal(ByVal d As String, ByVal side As Integer) As Ui
        Dim u As New Ui(Path.Combine(Root, d))
        u.Start(side)
        Assert.True(u.WaitLog("Engine Started successfully", 60))
        Return u
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Remote.Dispose()
        Local.Close()
        PRILAVEL_TestClearTrial()
        Try
            Directory.Delete(Root, True)
        Catch ex As Exception
        End Try
    End Sub
End Class

Public Class EquipmentDemos
    Inherits Demos
    Public Sub New()
        MyBase.New(1)
    End Sub
End Class

Public Class HostDemos
    Inherits Demos
    Public Sub New()
        MyBase.New(0)
    End Sub
End Class

''' <summary>The peer demo (Peer.vb) in a second process, driven line by line.</summary>
Public Class PeerDemo
    Implements IDisposable
    Public ReadOnly Dir As String
    Private ReadOnly p As Process

    Public Sub New(ByVal dir As String, ByVal role As String, Optional ByVal trial As Boolean = True)
        Me.Dir = dir
        Dim si As New ProcessStartInfo("mono", """" & Path.Combine(Demos.Bin, "VbDemoTests.exe") & """ " & role) With {
            .WorkingDirectory = dir, .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        si.EnvironmentVariables("MONO_IOMAP") = "all"
        If Not trial Then si.EnvironmentVariables.Remove("PRILAVEL_TRIAL_FILE")
        p = Process.Start(si)
        Assert.Equal("ok", Answer())
    End Sub

    Private Function Answer() As String
        While True
            Dim t = p.StandardOutput.ReadLineAsync()
            If Not t.Wait(90000) OrElse t.Result Is Nothing Then Return Nothing
            If t.Result = "ok" OrElse t.Result.StartsWith("err ") Then Return t.Result
        End While
        Return Nothing
    End Function

    Public Sub [Do](ByVal cmd As String)
        p.StandardInput.WriteLine(cmd)
        Assert.Equal("ok", Answer())
    End Sub

    Public Function Log() As String
        Return Ui.ReadLog(Dir)
    End Function

    Public Function WaitLog(ByVal pattern As String, Optional ByVal seconds As Integer = 30) As Boolean
        Return Ui.Wait(Function() Regex.IsMatch(Log(), pattern), seconds)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            p.StandardInput.WriteLine("quit")
        Catch ex As IOException
        End Try
        If Not p.WaitForExit(30000) Then p.Kill()
    End Sub
End Class
