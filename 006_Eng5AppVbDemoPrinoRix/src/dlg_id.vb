''' <summary>
''' Shows two modal forms and disposes each when it closes. DlgBox passes back the edited text
''' through newmsg and returns formDLG's result. DlgConfirm returns the shared result of
''' formDlgOkCancel.
''' </summary>
Class dlg_id
  Public Shared Function DlgBox(ByVal tit As String, ByVal inst As String, ByVal msg As String, ByRef newmsg As String) As Integer
    Using dlg As New formDLG()

      dlg.setCaption(tit)
      dlg.setLabCap(inst)
      dlg.setMsg(msg)
      dlg.ShowDialog()
      newmsg = dlg.newmsg

      Return dlg.result
    End Using
  End Function

  Public Shared Function DlgConfirm(ByVal tit As String, ByVal inst As String) As Boolean
    Using dlg As New formDlgOkCancel()

      dlg.caption = tit
      dlg.message = inst
      dlg.ShowDialog()

      Return formDlgOkCancel.result
    End Using
  End Function
End Class
