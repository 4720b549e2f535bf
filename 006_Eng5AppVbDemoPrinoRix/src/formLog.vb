' A log window that receives text through a custom window message, shows it in a text box and
' appends it with a timestamp to a log file. Load records layout offsets, opens the file writer
' and sets tagx to 1, and Resize uses those offsets only once tagx is non-zero. Each WM_log
' message is written to the file, and it is also shown when DshLog.dbg is 1. Displayed lines are
' kept in the shared LogList, which is trimmed and used to rebuild the text box when it grows too
' long.
Imports System
Imports System.IO
Imports System.Security.Permissions
Imports System.Runtime.InteropServices

Public Class formLog    ' Log Form
    ''' <summary>
    ''' Holds every displayed line and is the source used to refill txtLog after trimming.
    ''' </summary>
    Public Shared LogList As New ListBox
    Private   Shared log_count As Integer = 0

    Public fm As formMain
    Public tagx As Integer

    Private org_h, org_w As Integer
    Private ofs_T, ofs_L As Integer
    Private   td_H As Integer   ' txt側-右/下端とFrom-Size(H/W)の差
    Private   bd_H As Integer   ' ｱｲｺﾝ/メッセージ側-右/下端とFrom-Size(H)の差
    Private   td_W As Integer   ' txt側-左/下端とFrom-Size(W)の差

    Private strm As StreamWriter

    Private syncObject As New Object
    Private Const MAX_LOG_LINE As Integer = 3000    ' 全体行数
    ''' <summary>
    ''' For example, the 3001st line removes the 500 oldest, which leaves 2501.
    ''' </summary>
    Private Const LOG_MARGINE As Integer = 500      ' 溢れた時に削る行数
    Private log_file As String = "Eng5AppCsDemo.log"

    Private Sub formLog_Load(sender As Object, e As EventArgs) _
        Handles MyBase.Load
        Me.Left = 0
        Me.Top = 0
        Me.org_h = Me.Height
        Me.org_w = Me.Width
        ofs_T = txtLog.Location.Y
        ofs_L = txtLog.Location.X
        ' Distances from the form's bottom and right edges, so Resize can keep the controls
        ' anchored.
        Me.td_H = Me.Height - txtLog.Height
        Me.td_W = Me.Width  - txtLog.Width
        Me.bd_H = Me.Height - btnErase.Top
        txtLog.Clear()
        cbLogOnOff.SelectedIndex = 1      ' Log動作=ONにする
        strm = New StreamWriter(log_file)   ' StreamWriter作成

        DshLog.init_log(Handle)
        ' Set last, because Resize does nothing while tagx is 0, before the offsets exist.
        tagx = 1
    End Sub

    Private Sub formLog_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Closing is refused unless tagx has been set to 2; tagx is then reset to 0, so later
        ' Resize events do nothing.
        If (tagx <> 2) Then
            e.Cancel = True
            Return
        End If

        strm.Close()
        tagx = 0
    End Sub
    Private Sub formLog_Resize(sender As Object, e As EventArgs) _
        Handles Me.Resize
        Dim dY, dX As Integer
        If (tagx = 0) Then
            Return
        End If

        dY = Me.Height - org_h
        dX = Me.Width  - org_w

        ' Example: form 600 high, text box 500, so td_H is 100; resized to 800, the text box
        ' becomes 700.
        txtLog.Height = Me.Height - td_H
        txtLog.Width  = Me.Width  - td_W
        btnErase.Top  = Me.Height - bd_H
        label6.Top    = Me.Height - bd_H + 3
        cbLogOnOff.Top= Me.Height - bd_H
        labCount.Top  = Me.Height - bd_H + 3
        Return
    End Sub
    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As Message)
        Dim rec_str As String, str As IntPtr, now As Date

        Select Case m.Msg

            Case wm_msg.WM_log                  ' Log Message
                str = m.WParam
                ' WParam carries a pointer to an ANSI string, which is copied into a managed
                ' string here.
                rec_str = Marshal.PtrToStringAnsi(str)
                If (m.Msg = wm_msg.WM_log) Then
                    If (DshLog.dbg = 1) Then
                        display_log(rec_str)
                    End If
                End If

                Dim head_str As String = ""
                ' A bare line ending gets no timestamp, so it does not start a new stamped entry
                ' in the file.
                If (rec_str <> vbLf AndAlso rec_str <> vbCrLf) Then
                    now = Date.Now()
                    head_str = now.ToString("yyyy/MM/dd HH:mm:ss.fff") + " "
                End If
                If (strm IsNot Nothing) Then
                    strm.Write(head_str + rec_str)
                    ' Flushing after each write keeps the file current.
                    strm.Flush()
                End If
                labCount.Text = log_count.ToString()
        End Select

        MyBase.WndProc(m)
        Return
    End Sub
    Private Sub display_log (byval str As String)
        Dim log_str As String
        ' Line feeds are removed and one newline is appended, so each entry ends on its own line.
        log_str = str.Replace(vbLf, "") + Environment.NewLine
        If (cbLogOnOff.SelectedIndex = 1) Then
            txtLog.AppendText(log_str) ' log Message append
            log_count += 1

            LogList.Items.Add (log_str)
            If (LogList.Items.Count > MAX_LOG_LINE) Then
                For i As Integer = 0 To LOG_MARGINE - 1
                    LogList.Items.RemoveAt(0)
                Next
                txtLog.Clear()
                txtLog.Visible = false

                ' Refilling from the trimmed list keeps txtLog and LogList in step; hiding the box
                ' meanwhile avoids redrawing on each append.
                For i As Integer = 0 To LogList.Items.Count - 1
                    txtLog.AppendText(LogList.Items(i).ToString())
                Next

                txtLog.Visible = true
            End If
        End If
    End Sub
    Private Sub btnErase_Click(sender As Object, e As EventArgs) Handles btnErase.Click
        ' log消去ｸﾘｯｸ
        txtLog.Clear()
        GC.Collect()
        LogList.Items.Clear()
    End Sub

    Private Sub btnResetFile_Click(sender As Object, e As EventArgs) _
        Handles btnResetFile.Click
        Dim yesno = dlg_id.DlgConfirm("ﾛｸﾞﾌｧｲﾙのﾘｾｯﾄ確認",
                                      "リセットしてもよろしいですか ?")
        ' On confirmation, the file is closed, deleted and reopened empty under the same name.
        If (yesno) Then
            strm.Close()
            System.IO.File.Delete(log_file)
            strm = New StreamWriter(log_file)   ' StreamWriter再作成
        End If
        Return
    End Sub
End Class
