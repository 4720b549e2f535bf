' Builds and sends three host messages from one form: S3F25 port actions, S3F27 access-mode
' changes for a set of ports, and S3F23 actions for a named port group. Each section keeps its
' message data in a form field and its reply in a response field. Init and Add buttons fill the
' message data. Send shows it, then either sends asynchronously with a shared callback or waits
' for the reply, depending on formMain's send mode. Send then clears the data, so the next message
' starts with Init. Load runs the S3F25 and S3F27 Init handlers, so those two structures hold the
' default selections before any Add.
Imports CYVADOR

Partial Public Class formPort
	Public Sub New()
           InitializeComponent()
       End Sub
#Region "S3F25__S3F26"

	Public eqid As Integer = 0

	Private port_info As New TPORT_INFO()
	Private para_count As Integer = 0
	''' <summary>
	''' Stored in a Shared field, so one delegate instance is reused for every asynchronous S3F25
	''' send rather than a new one being created per click.
	''' </summary>
	Private Shared cback_s3f25 As class_CALLBACK.callback_S3F26 = AddressOf callback_s3f25

	''' <summary>
	''' Replaced with a new instance on every S3F25 send and filled only by the synchronous path;
	''' the callback's parameter of the same name shadows this field.
	''' </summary>
	Private Shared rsp_info As TCACT_ERR_INFO

       ''' <summary>
       ''' Writes the text to DshLog, then calls formMain's CrLf to add a line break.
       ''' </summary>
       Private Shared Sub OutLog(str As String)
           DshLog.log(str)
           formMain.fm.CrLf()
       End Sub
	''' <summary>
	''' for S3F25 send
	''' </summary>
	Private Sub formPort_Load(sender As Object, e As EventArgs) Handles MyBase.Load

		'setup form
		Top = 0
           ' Puts this form at the top of the screen, just to the right of the main window.
           Left = formMain.fm.Left + formMain.fm.Width
		cbAction.Items.Clear()
		cbAction.Items.Add("ReserveAtPort")
		cbAction.Items.Add("CancelReserveAtPort")
		cbAction.Items.Add("ChangeServiceStatus")
		cbAction.SelectedIndex = 0
		cbPort.Items.Clear()
		cbPort.Items.Add("Port-1")
		cbPort.Items.Add("Port-2")
		cbPort.SelectedIndex = 0
		cbPname.Items.Clear()
		cbPname.Items.Add("PARA00001")
		cbPname.Items.Add("PARA00002")
		cbPname.Items.Add("PARA00003")
		cbPname.SelectedIndex = 0
		cbPval.Items.Clear()
		cbPval.Items.Add("PVAL00001")
		cbPval.Items.Add("PVAL00002")
		cbPval.Items.Add("PVAL00003")
		cbPval.SelectedIndex = 0

		cbAccess.Items.Clear()
		cbAccess.Items.Add("Manual")
		cbAccess.Items.Add("Auto")
		cbAccess.SelectedIndex = 0
		cbPortA.Items.Clear()
		cbPortA.Items.Add("Port-1")
		cbPortA.Items.Add("Port-2")
		cbPortA.SelectedIndex = 0

		cbGAction.Items.Clear()
		cbGAction.Items.Add("ReserveAtPort")
		cbGAction.Items.Add("CancelReserveAtPort")
		cbGAction.Items.Add("ChangeServiceStatus")
		cbGAction.SelectedIndex = 0
		cbGroup.Items.Clear()
		cbGroup.Items.Add("Group-1")
		cbGroup.Items.Add("Group-2")
		cbGroup.SelectedIndex = 0
		cbGPname.Items.Clear()
		cbGPname.Items.Add("PARA00001")
		cbGPname.Items.Add("PARA00002")
		cbGPname.Items.Add("PARA00003")
		cbGPname.SelectedIndex = 0
		cbGPval.Items.Clear()
		cbGPval.Items.Add("PVAL00001")
		cbGPval.Items.Add("PVAL00002")
		cbGPval.Items.Add("PVAL00003")
		cbGPval.SelectedIndex = 0

		' The S3F23 Init handler is not called here, so gport_info keeps its constructed state
		' until the group Init button is pressed.
		btnInit_Click(sender, e)
		btnInitA_Click(sender, e)
	End Sub
	Private Sub formPort_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

		' Releases the message structures, clears the fPORT slot and re-enables the main form's
		' Port button, so a new instance of this form can be opened later.
		port_info.Dispose()
		acc_info.clear()
		class_formid.fPORT = Nothing
           formMain.fm.btnPort.Enabled = True
		class_form_info.reset_form_info(FORM_ID.ID_PORT)
	End Sub

	Private Sub btnQuit_Click(sender As Object, e As EventArgs) Handles btnQuit.Click
		Close()
	End Sub

	Private Sub btnInit_Click(sender As Object, e As EventArgs) Handles btnInit.Click
		'Init PorrActionList
		para_count = 0
		txtCount.Text = para_count.ToString()

		Dim action As String = cbAction.Text
		' Port numbers are 1-based: index 0 ("Port-1") gives 1 and index 1 gives 2.
		Dim port As Integer = cbPort.SelectedIndex + 1

		port_info.clear()
		' Resets the structure first, then stores the chosen action text and port number as the
		' base for the parameters that Add appends.
		port_info.init_set(action, port)
           lstPara.Items.Clear()
	End Sub

	Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click

		' The counter is for display only; the list box shows just the parameter names, while the
		' name/value pairs go into port_info.
		para_count = para_count + 1
		txtCount.Text = para_count.ToString()
		Dim pname As String = cbPname.Text
		Dim pval As String = cbPval.Text

		port_info.add_para(pname, pval)
           lstPara.Items.Add(pname)
	End Sub
	Private Sub btnSetAll_Click(sender As Object, e As EventArgs) Handles btnSetAll.Click
		Dim i As Integer
		Const count As Integer = 3
		' The Init call below resets txtCount to 0, and the three Add calls bring it back to 3.
		txtCount.Text = count.ToString()

		btnInit_Click(sender, e)
		' Pairs by index: i = 0 adds PARA00001/PVAL00001, up to i = 2 with PARA00003/PVAL00003.
		For i = 0 To count - 1
			cbPname.SelectedIndex = i
			cbPval.SelectedIndex = i
			btnAdd_Click(sender, e)
		Next
	End Sub

	Private Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click

		disp_port.disp_TPORT_INFO(port_info)

           Dim s3f25_info As New class_SendS3F25()

		rsp_info = New TCACT_ERR_INFO()
           ' SEND mode sends asynchronously, and the reply arrives in callback_s3f25. Any other
           ' mode blocks until rsp_info is filled.
           If formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND Then

               'send async
               Dim ei As Integer = s3f25_info.SendS3F25(port_info, cback_s3f25, 315)
               OutLog("  s3f25_info.send_s3f25() ei = " & ei.ToString())

           Else

               'send sync
               Dim ei As Integer = s3f25_info.SendS3F25_wait(port_info, rsp_info)
               OutLog("  S3F25 send_wait() ei = " & ei.ToString())
               ' The reply is shown only when the send returns 0.
               If ei = 0 Then
                   disp_port.disp_TCACT_ERR_INFO(rsp_info)
               End If
		End If

		' Runs in both modes and whatever ei is; para_count and txtCount are not reset, so they
		' show the previous count until Init.
		port_info.clear()
           lstPara.Items.Clear()
	End Sub

	''' <summary>
	''' Shows the reply only when end_status is 0, then disposes the reply it was given in either
	''' case; upara is not used.
	''' </summary>
	Private Shared Function callback_s3f25(end_status As Integer, rsp_info As TCACT_ERR_INFO, upara As UInteger) As Integer
           DshLog.log("  ! callback_s3f25() callback end_status = " & end_status.ToString() & vbCrLf)
		If end_status = 0 Then
			disp_port.disp_TCACT_ERR_INFO(rsp_info)
		End If

		rsp_info.Dispose()
		Return 0
	End Function

#End Region
#Region "S3F27"
	Private acc_info As New TACCESS_INFO()

	Private pt_count As Integer = 0

	''' <summary>
	''' for S3F27 sednd
	''' </summary>
	Private Sub btnInitA_Click(sender As Object, e As EventArgs) Handles btnInitA.Click

		' The access value is the combo index: Manual gives 0 and Auto gives 1.
		Dim access As Integer = cbAccess.SelectedIndex
		'Init PorrActionList
		pt_count = 0
		txtCountA.Text = pt_count.ToString()

		' Replaces the structure with a new one built from the access value, instead of clearing
		' the existing one.
		acc_info = New TACCESS_INFO(access)
           lstPort.Items.Clear()
	End Sub

	Private Sub btnAddPort_Click(sender As Object, e As EventArgs) Handles btnAddPort.Click
		Dim port As Integer = cbPortA.SelectedIndex + 1
           lstPort.Items.Add(cbPortA.Text)
		' Adds the 1-based port number to acc_info.port through its += operator; for example,
		' Port-2 adds 2.
		acc_info.port += (cbPortA.SelectedIndex + 1)

		pt_count += 1
		txtCountA.Text = pt_count.ToString()
	End Sub
	Private Sub btnAddAllPort_Click(sender As Object, e As EventArgs) Handles btnAddAllPort.Click
		Dim i As Integer
		' The Init call below resets the count, and the loop then adds Port-1 and Port-2 in that
		' order, leaving txtCountA at 2.
		Const count As Integer = 2
		txtCountA.Text = count.ToString()

		btnInitA_Click(sender, e)
		For i = 0 To count - 1
			cbPortA.SelectedIndex = i
			btnAddPort_Click(sender, e)
		Next
	End Sub

	''' <summary>
	''' This is an instance field, unlike the Shared reply fields of the other two sections; a new
	''' one is created on each send.
	''' </summary>
	Private rspacc_info As TACCESS_ERR_INFO
	Private Shared cback_s3f27 As class_CALLBACK.callback_S3F28 = AddressOf callback_s3f27

	Private Sub btnSendA_Click(sender As Object, e As EventArgs) Handles btnSendA.Click

		disp_port.disp_TACCESS_INFO(acc_info)

           Dim s3f27_info As New class_SendS3F27()

           rspacc_info = New TACCESS_ERR_INFO()
           If formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND Then

               'send async
               Dim ei As Integer = s3f27_info.SendS3F27(acc_info, cback_s3f27, 327)
               OutLog("  s3f27_info.send_s3f27() ei = " & ei.ToString())

           Else

               'send sync
               Dim ei As Integer = s3f27_info.SendS3F27_wait(acc_info, rspacc_info)
               OutLog("  S3F27 send_wait() ei = " & ei.ToString())
               If ei = 0 Then
                   disp_port.disp_TACCESS_ERR_INFO(rspacc_info)
               End If
           End If

           ' Only acc_info is cleared here; lstPort and pt_count keep their contents until Init is
           ' pressed.
           acc_info.clear()
	End Sub

	Private Shared Function callback_s3f27(end_status As Integer, rsp_info As TACCESS_ERR_INFO, upara As UInteger) As Integer
           DshLog.log("  ! send_s3f27() callback() end_status = " & end_status.ToString() & vbCrLf)
		If end_status = 0 Then
			disp_port.disp_TACCESS_ERR_INFO(rsp_info)
		End If
		' This callback clears the reply with clear, where the S3F25 and S3F23 callbacks call
		' Dispose.
		rsp_info.clear()
		Return 0
	End Function

#End Region
#Region "S3F23"
	Private gport_info As New TPORTG_INFO()

	Private gpara_count As Integer = 0
	Private Shared grsp_info As TCACT_ERR_INFO
	Private Shared cback_s3f23 As class_CALLBACK.callback_S3F24 = AddressOf callback_s3f23

       Private Sub btnGInit_Click(sender As Object, e As EventArgs) Handles btnGInit.Click
		'Init PorrActionList
		gpara_count = 0
		txtGCount.Text = gpara_count.ToString()

		Dim action As String = cbGAction.Text
		Dim name As String = cbGroup.Text

		' The group structure is cleared, then its action and group name are set directly as
		' fields rather than through an init method.
		gport_info.clear()
		gport_info.action = action
		gport_info.name = name
           lstGPara.Items.Clear()
	End Sub

	Private Sub btnGAdd_Click(sender As Object, e As EventArgs) Handles btnGAdd.Click

		gpara_count += 1
		txtGCount.Text = gpara_count.ToString()
		Dim pname As String = cbGPname.Text
		Dim pval As String = cbGPval.Text

		' Appends the pair to the group structure; gpara_count only drives the text box.
		gport_info.add_para(pname, pval)
           lstGPara.Items.Add(pname)
	End Sub
       Private Sub btnGSetAll_Click(sender As Object, e As EventArgs) Handles btnGSetAll.Click
		Dim i As Integer
		Const count As Integer = 3
		txtGCount.Text = count.ToString()

           btnGInit_Click(sender, e)
		For i = 0 To count - 1
			cbGPname.SelectedIndex = i
			cbGPval.SelectedIndex = i
			btnGAdd_Click(sender, e)
		Next
	End Sub

	Private Sub btnGSend_Click(sender As Object, e As EventArgs) Handles btnGSend.Click

		disp_port.disp_TPORTG_INFO(gport_info)

           Dim s3f23_info As New class_SendS3F23()

           grsp_info = New TCACT_ERR_INFO()
           ' Follows the same pattern as the S3F25 send, but passes 323 as the third argument to
           ' the asynchronous send.
           If formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND Then

               'send async
               Dim ei As Integer = s3f23_info.SendS3F23(gport_info, cback_s3f23, 323)
               OutLog("  s3f23_info.send_s3f23() ei = " & ei.ToString())

           Else

               'send sync
               Dim ei As Integer = s3f23_info.SendS3F23_wait(gport_info, grsp_info)
               OutLog("  S3F23 send_wait() ei = " & ei.ToString())
               If ei = 0 Then
                   disp_port.disp_TCACT_ERR_INFO(grsp_info)
               End If
           End If

           ' Clears the group data and its list in both modes; gpara_count keeps its value.
           gport_info.clear()
	    lstGPara.Items.Clear()
	End Sub

	''' <summary>
	''' The grsp_info parameter shadows the Shared field of the same name, so the Dispose below acts
	''' on the reply passed in by the caller.
	''' </summary>
	Private Shared Function callback_s3f23(end_status As Integer, grsp_info As TCACT_ERR_INFO, upara As UInteger) As Integer
           DshLog.log("  ! callback_s3f23() callback end_status = " & end_status.ToString() & vbCrLf)
           If end_status = 0 Then
               disp_port.disp_TCACT_ERR_INFO(grsp_info)
           End If

           grsp_info.Dispose()
           Return 0
       End Function


#End Region

End Class
