''' <summary>
''' Asks OK / Cancel (dlg_id.DlgConfirm). caption and message are set before ShowDialog; the
''' answer is left in the shared result, True for OK.
''' </summary>
Public Class formDlgOkCancel
    Public caption As String = ""
    Public message As String = ""
    Public Shared result As Boolean = False

    Private Sub formDlgOkCancel_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Top = 200
        Me.Left = 400
        result = False
        Me.Text = caption
        labMsg.Text = message
    End Sub

    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        result = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        result = False
        Me.Close()
    End Sub
End Class
