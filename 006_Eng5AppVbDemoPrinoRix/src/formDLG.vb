''' <summary>
''' Lets the user edit a message. Load places the window and sets result to 1, so closing it any
''' other way counts as cancel. OK sets result to 0 and copies the text box into newmsg, and Cancel
''' sets 1. setMsg fills both the box and newmsg, so newmsg keeps the preset text unless OK replaces
''' it.
''' </summary>
Public Class formDLG
    Public result As Integer
    Public newmsg As String
    Private Sub formDLG_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Top = 200
        Me.Left = 400
        result = 1
    End Sub


    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        result = 0
        newmsg = txtMsg.Text
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        result = 1
        Me.Close()
    End Sub
    Public Sub setCaption(ByVal str As String)
        Me.Text = str
    End Sub
    Public Sub setLabCap(ByVal str As String)
        labCap.Text = str

    End Sub
    Public Sub setMsg(ByVal str As String)
        Me.txtMsg.Text = str
        newmsg = str
    End Sub
End Class
