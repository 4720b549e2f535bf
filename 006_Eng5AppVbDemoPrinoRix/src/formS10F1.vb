' Lets the user build terminal text and send it as S10F1, S10F3 or S10F5 messages through the
' CYVADOR classes, logging each result. Whether formMain.fm.ck_equip() is true decides which
' buttons are usable: only the S10F1 button, or the S10F3, S10F5, list and timer controls. Each
' send either returns at once and logs its reply later in a shared callback, or waits and logs the
' reply itself. S10F5 sends the texts gathered by btnAdd, and the timer repeats the S10F3 send
' every two seconds.
Imports System.Threading
Imports System.Threading.Thread

Imports CYVADOR.class_CALLBACK
Imports CYVADOR


Partial Public Class formS10F1

    ''' <summary>
    ''' The delegates are created once and shared by every instance. Their targets are Shared, so
    ''' the callbacks can only log and cannot reach this form's controls.
    ''' </summary>
    Private Shared cback_s10f1 As New callback_S10F2(AddressOf callback_s10f1)
    Private Shared cback_s10f3 As New callback_S10F4(AddressOf callback_s10f3)
    Private Shared cback_s10f5 As New callback_S10F6(AddressOf callback_s10f5)

    ''' <summary>
    ''' Counts timer ticks since the last btnEnable click and is shown in txtCount.
    ''' </summary>
    Private Shared t_count As Integer = 0 'timer counter

    Private fm As formMain
    Private t_info As New TTERM_INFO
    Private tm_info As New TTERM_MULTI_INFO

    ''' <summary>
    ''' Index of the next free slot in txt_list, so slots 0 to txt_count-1 hold the added texts and
    ''' the array has 32 slots in all.
    ''' </summary>
    Private txt_count As Integer = 0
    Private txt_list(31) As String

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

    Private Sub formS10F1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' fm must be set before the position is computed, because the form is placed at the top of
        ' the screen, just right of the main form.
        fm = formMain.fm

        Me.Top = 0
        Me.Left = fm.Left + fm.Width
        ' When ck_equip() is true, the S10F3, S10F5, list and timer buttons are disabled;
        ' otherwise only S10F1 is disabled.
        If (fm.ck_equip()) Then
            btnAdd.Enabled = False
            btnErase.Enabled = False
            btnSendS10F3.Enabled = False
            btnSendS10F5.Enabled = False
            btnDisable.Enabled = False
            btnEnable.Enabled = False
        Else
            btnSendS10F1.Enabled = False
        End If

        cbTid.SelectedIndex = 0
        txtMsg.Text = "This is a sample text."

        '初期化
        txt_count = 0
        txtMsgs.Clear()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clearing the form reference, re-enabling the main form's btnTermMsg and resetting the S10Fx
    ''' slot lets the main form open this window again.
    ''' </summary>
    Private Sub formS10F1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        t_info.clear()
        tm_info.clear()
        class_formid.fS10F1 = Nothing
        formMain.fm.btnTermMsg.Enabled = True
        class_form_info.reset_form_info(CLASS_FORMS_NO.S10Fx)
    End Sub

    Private Shared Sub OutLog(ByVal str As String)
        Call DshLog.log(str + ControlChars.Lf)
    End Sub

#Region "btnSendS10F1_Click()"
    Private Shared ackc10 As Integer

    ''' <summary>
    ''' The terminal id is the combo index plus one, so the first entry sends id 1. In SEND mode the
    ''' reply goes to callback_s10f1; in any other mode the call waits, and ackc10 is logged only
    ''' when ei is 0.
    ''' </summary>
    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendS10F1.Click
        t_info.set_msg(cbTid.SelectedIndex + 1, txtMsg.Text)
        Dim s10f1_info As New class_SendS10F1()
        If formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND Then
            Dim ei As Integer = s10f1_info.SendS10F1(t_info.tid, t_info.text, cback_s10f1, 1001)
            OutLog("  s10f1_info.send_s10f1() ei = " + ei.ToString())
            OutLog("    [text] = " + txtMsg.Text)
            formMain.fm.CrLf()
        Else
            Dim ei As Integer = s10f1_info.SendS10F1_wait(t_info.tid, t_info.text, ackc10)
            OutLog("  S10F1 send_wait() ei = " + ei.ToString())
            If ei = 0 Then
                OutLog("    ackc10 = " + ackc10.ToString())
                OutLog("    [text] = " + txtMsg.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Logs ackc10 only when end_status is 0 and always returns 0.
    ''' </summary>
    Private Shared Function callback_s10f1(ByVal end_status As Integer, ByVal ackc10 As Integer, ByVal upara As UInteger) As Integer
        OutLog("  ! callback_s10f1()  end_status = " + end_status.ToString() + ControlChars.Lf)
        If end_status = 0 Then
            OutLog("                      ackc10     = " + ackc10.ToString() + ControlChars.Lf)
        End If
        Return 0
    End Function
#End Region

#Region "btnSend_Click()"
    ''' <summary>
    ''' This tests for SEND_WAIT, not SEND, so every other mode takes the callback path. The waiting
    ''' send runs on a new thread with its own copy of the id and text, so the UI thread and the
    ''' timer are not blocked.
    ''' </summary>
    Private Sub btnSendS10F3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendS10F3.Click
        t_info.set_msg(cbTid.SelectedIndex + 1, txtMsg.Text)
        Dim s10f3_class As New class_SendS10F3()
        If formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND_WAIT Then
            Dim info As New TTERM_INFO
            info.set_msg(t_info.tid, t_info.text)
            Dim th As New Thread(AddressOf s10f3_thread)
            th.Start(info)
        Else
            Dim ei As Integer = s10f3_class.SendS10F3(t_info.tid, t_info.text, cback_s10f3, 1003)
            OutLog("  s10f3_class.send_s10f3() ei = " + ei.ToString())
            OutLog("    [text] = " + txtMsg.Text)
            formMain.fm.CrLf()
        End If
    End Sub

    ''' <summary>
    ''' info.text is logged here because the textbox belongs to the UI thread and may have changed
    ''' since the thread started.
    ''' </summary>
    Private Sub s10f3_thread(ByVal info As TTERM_INFO)
        Dim ei As Integer
        Dim s10f3_class As New class_SendS10F3()
        ei = s10f3_class.SendS10F3_wait(info.tid, info.text, ackc10)
        OutLog("  S10F3 send_wait() ei = " + ei.ToString())
        If ei = 0 Then
            OutLog("    ackc10 = " + ackc10.ToString())
            OutLog("    [text] = " + info.text)
        End If
    End Sub

    Private Shared Function callback_s10f3(ByVal end_status As Integer, ByVal ackc10 As Integer, ByVal upara As UInteger) As Integer
        OutLog("  ! callback_s10f3()  end_status = " + end_status.ToString() + ControlChars.Lf)
        If end_status = 0 Then
            OutLog("                      ackc10     = " + ackc10.ToString() + ControlChars.Lf)
        End If
        Return 0
    End Function
#End Region

    ''' <summary>
    ''' Stores the text in the next slot and echoes it to txtMsgs, one line per entry.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        txt_list(txt_count) = txtMsg.Text
        txt_count += 1
        txtMsgs.Text += txtMsg.Text + ControlChars.CrLf
    End Sub


    ''' <summary>
    ''' Resetting txt_count makes later adds overwrite the old slots, so the stale strings are never
    ''' sent.
    ''' </summary>
    Private Sub btnErase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnErase.Click
        '初期化
        txt_count = 0
        txtMsgs.Clear()
    End Sub

    ''' <summary>
    ''' Joins the stored texts with no separator, so "ab" then "cd" send as "abcd". Unlike S10F3,
    ''' the waiting send here blocks the UI thread.
    ''' </summary>
    Private Sub btnSendS10F5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendS10F5.Click
        tm_info.clear()

        tm_info.tid = cbTid.SelectedIndex + 1
        Dim cnt As Integer = 0
        While (cnt < txt_count)
            tm_info.msg += txt_list(cnt)
            cnt += 1
        End While
        Dim s10f5_class As New class_SendS10F5()
        If (formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND) Then
            Dim ei As Integer = s10f5_class.SendS10F5(tm_info, cback_s10f5, 1005)
            OutLog("  s10f5_info.send_s10f5() ei = " + ei.ToString())
            OutLog("    [text] = ")
            cnt = 0
            While (cnt < txt_count)
                OutLog("      " + txt_list(cnt))
                cnt += 1
            End While
            formMain.fm.CrLf()
        Else
            Dim ei As Integer = s10f5_class.SendS10F5_wait(tm_info, ackc10)
            OutLog("  S10F5 send_wait() ei = " + ei.ToString())
            If (ei = 0) Then
                OutLog("    ackc10 = " + ackc10.ToString())
                OutLog("    [text] = ")

                cnt = 0
                While (cnt < txt_count)
                    OutLog("      " + txt_list(cnt))
                    cnt += 1
                End While
                formMain.fm.CrLf()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same handling as the other callbacks: ackc10 is shown only on end_status 0.
    ''' </summary>
    Private Shared Function callback_s10f5(ByVal end_status As Integer, ByVal ackc10 As Integer, ByVal upara As UInteger) As Integer
        OutLog("  ! callback_s10f5()  end_status = " + end_status.ToString() + ControlChars.Lf)
        If (end_status = 0) Then
            OutLog("                      ackc10     = " + ackc10.ToString() + ControlChars.Lf)
        End If
        Return 0
    End Function

    Private Sub btnDisable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisable.Click
        timer1.Enabled = False
        btnEnable.Enabled = True
        btnDisable.Enabled = False
    End Sub
    ''' <summary>
    ''' Restarts the tick count and fires every 2000 ms, and the two buttons swap their enabled
    ''' state.
    ''' </summary>
    Private Sub btnEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnable.Click
        t_count = 0
        timer1.Interval = 2000
        timer1.Enabled = True
        btnEnable.Enabled = False
        btnDisable.Enabled = True
    End Sub

    ''' <summary>
    ''' The timer is stopped while the handler runs and restarted afterwards, so the next 2-second
    ''' wait counts from the end of this send.
    ''' </summary>
    Private Sub timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timer1.Tick
        timer1.Enabled = False

        t_count += 1
        txtCount.Text = t_count.ToString()
        OutLog("**?? timer1_Tick()")
        btnSendS10F3_Click(sender, e)

        timer1.Enabled = True
    End Sub

End Class
