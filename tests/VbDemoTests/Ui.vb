Imports System.Text.RegularExpressions
Imports Eng5AppVbDemo.PrinoRix

''' <summary>
''' Runs the VB demo's formMain on its own UI thread, in dir as the current directory, and uses it
''' as a person would: finds a window and a control by name, clicks, picks and types. What the demo
''' did is read back from its log file (Eng5AppCsDemo.log in dir).
''' </summary>
Public Class Ui
    Public ReadOnly Dir As String
    Private main As Form

    Public Sub New(ByVal dir As String)
        Me.Dir = dir
        Environment.CurrentDirectory = dir
        Dim ready As New ManualResetEvent(False)
        Dim t As New Thread(Sub()
                                ' a handler that throws fails the test instead of opening an error dialog
                                AddHandler Application.ThreadException, Sub(o, ev)
                                                                            errors &= ev.Exception.ToString() & vbLf
                                                                            ready.Set()
                                                                        End Sub
                                main = New formMain()
                                AddHandler main.Shown, Sub() ready.Set()
                                Application.Run(main)
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        If Not ready.WaitOne(60000) Then Throw New TimeoutException("formMain not shown")
        If errors <> "" Then Throw New InvalidOperationException(errors)
    End Sub

    Private errors As String = ""

    Private Function Find(ByVal form As String, ByVal ctrl As String) As Control
        Return main.Invoke(Function()
                               For Each f As Form In Application.OpenForms
                                   If f.Name = form Then Return If(ctrl = "", f, f.Controls.Find(ctrl, True).FirstOrDefault())
                               Next
                               Return Nothing
                           End Function)
    End Function

    Public Function IsOpen(ByVal form As String) As Boolean
        Return Find(form, "") IsNot Nothing
    End Function

    Public Function Enabled(ByVal form As String, ByVal ctrl As String) As Boolean
        Dim c As Control = Find(form, ctrl)
        Return main.Invoke(Function() c.Enabled)
    End Function

    Public Function Color(ByVal form As String, ByVal ctrl As String) As Drawing.Color
        Dim c As Control = Find(form, ctrl)
        Return main.Invoke(Function() c.BackColor)
    End Function

    Public Function Text(ByVal form As String, ByVal ctrl As String) As String
        Dim c As Control = Find(form, ctrl)
        Return main.Invoke(Function() c.Text)
    End Function

    ' A click runs on the UI thread; this returns once it has run, or while the dialog it opened
    ' waits for an answer.
    Private busy As Integer
    Public Sub Click(ByVal form As String, ByVal ctrl As String)
        Dim c As Control = Find(form, ctrl)
        If c Is Nothing Then Throw New ArgumentException(form & "." & ctrl & " not found")
        If Not Enabled(form, ctrl) Then Throw New InvalidOperationException(form & "." & ctrl & " is disabled")
        Interlocked.Increment(busy)
        main.BeginInvoke(Sub()
                             Try
                                 If TypeOf c Is CheckBox Then CType(c, CheckBox).Checked = Not CType(c, CheckBox).Checked Else DirectCast(c, Button).PerformClick()
                             Catch ex As Exception     ' a handler that throws fails the test
                                 errors &= ex.ToString() & vbLf
                             Finally
                                 Interlocked.Decrement(busy)
                             End Try
                         End Sub)
        Wait(Function() busy = 0 OrElse IsOpen("formDLG") OrElse IsOpen("formDlgOkCancel"), 60)
        If errors <> "" Then Throw New InvalidOperationException(errors)
    End Sub

    ' Clicks an item of a window's menu bar; returns once it has run, or while the dialog it opened waits.
    Public Sub Menu(ByVal form As String, ByVal item As String)
        Dim f As Control = Find(form, "")
        Dim bar As List(Of ToolStripMenuItem) = main.Invoke(Function() f.Controls.OfType(Of MenuStrip)().First().Items.OfType(Of ToolStripMenuItem)().ToList())
        Interlocked.Increment(busy)
        main.BeginInvoke(Sub()
                             Try
                                 bar.Concat(bar.SelectMany(Function(x) x.DropDownItems.OfType(Of ToolStripMenuItem)())).First(Function(x) x.Name = item).PerformClick()
                             Finally
                                 Interlocked.Decrement(busy)
                             End Try
                         End Sub)
        Wait(Function() busy = 0 OrElse Dialog() IsNot Nothing, 60)
        If errors <> "" Then Throw New InvalidOperationException(errors)
    End Sub

    Private Function Dialog() As Form
        Return main.Invoke(Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Modal))
    End Function

    ' Answers the file dialog a menu opened with file, and returns once the menu has run to its end.
    Public Sub SaveAs(ByVal file As String)
        If Not Wait(Function() Dialog() IsNot Nothing, 10) Then Throw New InvalidOperationException("no dialog " & errors)
        main.Invoke(Sub()
                        Dim all As New List(Of Control) From {Dialog()}
                        Dim i As Integer = 0
                        While i < all.Count
                            all.AddRange(all(i).Controls.Cast(Of Control)())
                            i += 1
                        End While
                        all.OfType(Of ComboBox)().First(Function(c) c.Text.EndsWith(".html")).Text = file
                        CType(CType(all(0), Form).AcceptButton, Button).PerformClick()
                    End Sub)
        Wait(Function() busy = 0, 60)
        If errors <> "" Then Throw New InvalidOperationException(errors)
    End Sub

    Public Sub Pick(ByVal form As String, ByVal ctrl As String, ByVal index As Integer)
        Dim c As ComboBox = Find(form, ctrl)
        main.Invoke(Sub() c.SelectedIndex = index)
    End Sub

    Public Sub Type(ByVal form As String, ByVal ctrl As String, ByVal s As String)
        Dim c As Control = Find(form, ctrl)
        main.Invoke(Sub() c.Text = s)
    End Sub

    ' Answers the ID dialog (formDLG) a click opened, and returns once the click that opened it
    ' has run to its end.
    Public Sub Answer(ByVal s As String)
        Wait(Function() IsOpen("formDLG"), 10)
        Type("formDLG", "txtMsg", s)
        Click("formDLG", "btnOk")
        Wait(Function() busy = 0, 60)
    End Sub

    Public Function Log() As String
        Return ReadLog(Dir)
    End Function

    Public Shared Function ReadLog(ByVal dir As String) As String
        Return ReadFile(Path.Combine(dir, "Eng5AppCsDemo.log"))
    End Function

    Public Shared Function ReadFile(ByVal f As String) As String
        If Not File.Exists(f) Then Return ""
        Using r As New StreamReader(New FileStream(f, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Return r.ReadToEnd()
        End Using
    End Function

    Public Shared Function Wait(ByVal cond As Func(Of Boolean), ByVal seconds As Integer) As Boolean
        Dim t As DateTime = DateTime.Now.AddSeconds(seconds)
        While DateTime.Now < t
            If cond() Then Return True
            Thread.Sleep(50)
        End While
        Return cond()
    End Function

    ' True once pattern shows in the log after the first skip characters.
    Public Function WaitLog(ByVal pattern As String, Optional ByVal seconds As Integer = 30, Optional ByVal skip As Integer = 0) As Boolean
        Return Wait(Function() Regex.IsMatch(Mid(Log(), skip + 1), pattern), seconds)
    End Function

    ' Starts the engine in the given role (0 host, 1 equipment) as the Start button does.
    Public Sub Start(ByVal side As Integer)
        Pick("formMain", "cbSide", side)
        Click("formMain", "btnStart")
    End Sub

    Public Sub Close()
        If Enabled("formMain", "btnStop") Then Click("formMain", "btnStop")
        main.Invoke(Sub() main.Close())
    End Sub
End Class
