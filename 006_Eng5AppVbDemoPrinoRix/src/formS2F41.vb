' Sends an S2F41 host command built from the form's combo boxes and shows the response. On load,
' the carrier ID list is read into carid_list and the carrier combo box. On each send,
' setup_cmd_info builds a new cmd_info, which is displayed and then sent. The send runs either
' asynchronously, with callback_s2f41 receiving the reply, or as a blocking send_wait that fills
' rsp_info. Closing clears the form's registration and re-enables the main form's S2F41 button.
Imports System.Runtime.InteropServices
Imports CYVADOR
Imports DshLib
Imports Eng5AppVbDemo

''' <summary>
''' S2F41送信画面 （Host Command送信)
''' </summary>
Partial Public Class formS2F41

    ''' <summary>
    ''' Capacity of carid_list, also passed to get_id_list as the most IDs it may return.
    ''' </summary>
    Private Const MAX_ID As Integer = 256

    ''' <summary>
    ''' Count of valid entries in carid_list, set at load; zero makes btnSend_Click refuse to send.
    ''' </summary>
    Private carid_count As Integer
    Private carid_list(MAX_ID - 1) As String

    ''' <summary>
    ''' Reply buffer for the blocking send, created anew on every click.
    ''' </summary>
    Private rsp_info As CYVADOR.TRCMD_ERR_INFO
    ''' <summary>
    ''' Rebuilt by setup_cmd_info on each send and disposed at the end of btnSend_Click.
    ''' </summary>
    Private cmd_info As CYVADOR.TRCMD_INFO


    '' コールバック関数
    Private Shared cback_s2f41 As CYVADOR.class_CALLBACK.callback_S2F42 = AddressOf callback_s2f41

    ''' <summary>
    ''' 画面load 時 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub formS2F41_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MyBase.Load
        Me.Top = 0
        ' Places this form just right of the main form.
        Me.Left = formMain.fm.Left + formMain.fm.Width

        ' Needs at least one design-time item in cbCmd, or setting index 0 throws.
        cbCmd.SelectedIndex = 0

        Dim cinfo As CYVADOR.TCAR_INFO = New CYVADOR.TCAR_INFO()

        ' キャリアID取得
        carid_count = CYVADOR.EngAPI.M_CAR.get_id_list(carid_list, MAX_ID)

        cbCarid.Items.Clear()
        cbCarid.Text = "----"
        ' With no IDs the combo box stays empty and shows "----".
        If carid_count > 0 Then
            For idx As Integer = 0 To carid_count - 1
                cbCarid.Items.Add(carid_list(idx))
            Next
            cbCarid.SelectedIndex = 0
        End If

        ' PPid
        cbPara.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' formやじるしbutton を無効とする
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub formS2F41_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Clearing these lets the main form open a fresh instance later.
        class_formid.fS2F41 = Nothing
        formMain.fm.btnS2F41.Enabled = True
        class_form_info.reset_form_info(class_form_info.FX_S2F41)
    End Sub

    ''' <summary>
    ''' ［閉じる］ 押下処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Log出力
    ''' </summary>
    ''' <param name="str"></param>
    Private Shared Sub OutLog(ByVal str As String)
        ' Every log line is followed by a line break on the main form.
        DshLog.log(str)
        formMain.fm.CrLf()
    End Sub

    ''' <summary>
    ''' ［S2F41送信］ 押下処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click

        ' No carrier can be put into CARRIERID, so the send is refused.
        If (Me.carid_count < 1) Then
            MessageBox.Show("キャリアIDが定義されていません。", "No Carrier ID", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        ' コマンドの設定
        setup_cmd_info()
        Dim si As CYVADOR.class_SendS2F41 = New CYVADOR.class_SendS2F41()

        disp_rc_info.disp_TRCMD_INFO(cmd_info)

        rsp_info = New CYVADOR.TRCMD_ERR_INFO()

        ' Chooses between an asynchronous send and a blocking send_wait.
        If (formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND) Then
            ' Returns right away; the reply is handled later in callback_s2f41.
            Dim ei As Integer = si.SendS2F41(cmd_info, cback_s2f41, 241UI)
            OutLog("  s2f41_info.sends2f41() ei = " + ei.ToString())
        Else
            Dim ei As Integer = si.SendS2F41_wait(cmd_info, rsp_info)

            OutLog("  S2F41 send_wait() ei = " + ei.ToString())
            ' The reply is displayed and disposed only when ei is 0.
            If (ei = 0) Then
                disp_rc_info.disp_TRCMD_ERR_INFO(rsp_info)
                rsp_info.Dispose()
            End If
        End If
        ' Disposed in both modes once the send call returns.
        cmd_info.Dispose()
    End Sub 'btnSend_Click

    ''' <summary>
    ''' S2F41送信 の コールバック関数
    ''' </summary>
    ''' <param name="end_status"></param>
    ''' <param name="rspinfo"></param>
    ''' <param name="upara"></param>
    ''' <returns></returns>
    Private Shared Function callback_s2f41(ByVal end_status As Integer, ByVal rspinfo As TRCMD_ERR_INFO, ByVal upara As UInteger) As Integer ' DELEGATE callback_S2F42
        DshLog.log("  ! s2f41_info.send_S2f41 end_status = " + end_status.ToString() + ControlChars.CrLf)

        ' A nonzero status skips the display, but rspinfo is still disposed below.
        If (end_status = 0) Then
            disp_rc_info.disp_TRCMD_ERR_INFO(rspinfo)
        End If
        rspinfo.Dispose()
        Return 0
    End Function

    ''' <summary>
    ''' 共通変数からコマンドを設定
    ''' </summary>
    Private Sub setup_cmd_info()
        Dim para_idx = 0
        Dim sstr As String

        ' コマンド名の設定
        cmd_info = New CYVADOR.TRCMD_INFO(cbCmd.Text)
        sstr = cbCarid.Text
        ' パラメータの設定
        ' パラメータ 1: CarrierID(ASCII)
        cmd_info.add_para("CARRIERID", sstr)
        para_idx += 1
        ' パラメータ 2: PPID(ASCII)
        cmd_info.add_para("PPNAME", cbPara.Text.ToString())
        para_idx += 1

        ' パラメータ 3: List(BINARY)
        cmd_info.add_para("LIST1", 0, 2, IntPtr.Zero)
        cmd_info.add_link_data("A12345")
        cmd_info.add_link_data("X12345")

    End Sub

End Class
