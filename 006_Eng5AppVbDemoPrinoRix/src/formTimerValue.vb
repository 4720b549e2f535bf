''' <summary>
''' Dialog that shows the current interval, reset to 3 when outside 1 to 10, and on OK sends the
''' chosen value to the calling window as message 3018 in wParam before closing; Cancel closes
''' without sending.
''' </summary>
Public Class formTimerValue

    Public f_h As IntPtr = IntPtr.Zero '呼び元フォームのハンドル
    Public cur_time_value As Integer = 0 ' 現在設定値

    Public new_time_value As Integer = 0
   
    Private Sub formTimerValue_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        If (cur_time_value < 1) OrElse (cur_time_value > 10) Then cur_time_value = 3
        txtV.Text = cur_time_value.ToString() ' [現在設定時間] を更新
        txtV.[Select](0, 0) ' 以上現在設定時間  : 秒 

        new_time_value = cur_time_value
        ' Value 3 selects index 2; btnOK_Click adds 1 back.
        cbInterval.SelectedIndex = cur_time_value - 1 ' [新設定時間] を初期化

    End Sub
  
    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        new_time_value = cbInterval.SelectedIndex + 1
        WinAPI.SendMessage(f_h, 3018, new_time_value, 0)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
