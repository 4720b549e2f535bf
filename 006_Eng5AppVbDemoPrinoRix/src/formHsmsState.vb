' Shows a popup at 100,100 saying whether the HSMS-SS selection was established (state 0) or
' disconnected (any other value), then closes on the first timer tick; state must be set before
' the form loads.
Public Partial Class formHsmsState
	Public state As Integer
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub
    Private Sub formHsmsState_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Top = 100
        Me.Left = 100
        If state = 0 Then
            txtState.Text = "HSMS-SS Selection確立しました。" + ChrW(2)
            txtState.ForeColor = Color.Green
        Else
            txtState.Text = "HSMS-SS Selection切断しました。" + ChrW(2)
            txtState.ForeColor = Color.Red
        End If
        timer1.Enabled = True
    End Sub

    Private Sub timer1_Tick(sender As Object, e As EventArgs) Handles timer1.Tick
        ' Stopped first so the reset and close run only once.
        timer1.Enabled = False
        formMain.fm.reset_fhsms()
        Me.Close()
    End Sub
	
	Public Sub set_state(st as Integer)
        state = st
	End Sub
End Class
