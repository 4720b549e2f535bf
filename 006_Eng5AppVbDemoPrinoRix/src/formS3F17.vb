' Builds an S3F17 carrier action request from user choices and sends it, once or repeatedly on a
' timer. Init creates a TCACT_INFO from the chosen action, carrier id and port. Add appends one
' TCACT_ATTR per click until the chosen attribute count is reached. Send passes the request to
' class_SendS3F17, either with a Shared callback or by waiting for the reply. In continuous mode
' the Shared ready_flag acts as a handshake: the timer sends only when the previous send's
' callback or wait has re-armed it.
Imports System.Runtime.InteropServices

Imports System.Security.Permissions

Imports CYVADOR

Public Partial Class formS3F17
	Inherits Form
    '
    '
    Const MAX_ID As Integer = 256
    '
    Dim carid_count As Integer
    ''' <summary>
    ''' Filled by setup_list from EngAPI.M_CAR; holds up to MAX_ID ids at indices 0 to MAX_ID-1, and
    ''' only the first carid_count entries are valid.
    ''' </summary>
    Dim carid_list(MAX_ID - 1) As String

    '
    Dim obj_info As New TCACT_INFO       ' 開始指示
    ''' <summary>
    ''' Set to 1 by btnInit_Click; btnSend_Click refuses to send unless it is 1, so Init must run
    ''' before any Send.
    ''' </summary>
    Dim cact_info_flag As Integer        '

    ''' <summary>
    ''' Shared so the Shared callback can reach this form with SendMessage; it is set in the Load
    ''' handler before any send can happen.
    ''' </summary>
    Private Shared h_this As IntPtr    ' thie window(form) handle
    ''' <summary>
    ''' Number of attributes added since the last Init; btnAdd_Click stops accepting attributes once
    ''' it reaches attr_count.
    ''' </summary>
    Dim next_attr As Integer = 0    '
    ''' <summary>
    ''' Limit taken from cbAttrCount at Init, as the selected index plus one.
    ''' </summary>
    Dim attr_count As Integer = 0   '


    ''' <summary>
    ''' The callback delegate is kept in a Shared field, so the same instance is passed on every
    ''' asynchronous send and stays referenced while a reply is pending.
    ''' </summary>
    Private Shared cback_s3f17 As New class_CALLBACK.callback_S3F18(AddressOf callback_s3f17)

    ''' <summary>
    ''' Writes to the shared log and then asks the main form for a line break.
    ''' </summary>
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str)
        formMain.fm.CrLf()
    End Sub

    '---------------------------------------------------------------
    ' フォームロード
    '---------------------------------------------------------------
    Private Sub formS3F17_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        '位置指定
        Me.Top = 0
        ' Docks this form against the right edge of the main form.
        Me.Left = formMain.fm.Left + formMain.fm.Width

        ' Must be captured before any send, because callback_s3f17 posts its count message to this
        ' handle.
        h_this = Me.Handle   ' my window handle

        '   コンボボックス初期化
        setup_list()
        ' The action and attribute lists are refilled on every load, so their item order is fixed
        ' by these setup routines.
        setup_action()
        setup_attr()
        lstAttr.Items.Clear()

        '---- Content 設定用 ----
        setup_mid()
        setup_subst()

        ' Index 2 makes Init set attr_count to 3.
        cbAttrCount.SelectedIndex = 2       ' Capacity,Objtype2個を自動クリア
        cbPort.SelectedIndex = 0

        ' The selected text is parsed later as the timer interval in milliseconds when continuous
        ' sending starts.
        cbInterval.SelectedIndex = 4        ' 連続送信間隔

    End Sub
    '---------------------------------------------------------------
    '  Form Closing 処理
    '---------------------------------------------------------------
    Private Sub formS3F17_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        '
        obj_info.Dispose()
        '  formid clear
        class_formid.fS3F17 = Nothing

        '  ボタン制御
        formMain.fm.btnS3F17.Enabled = True

        ' Together with clearing class_formid.fS3F17 and re-enabling the main form's button, this
        ' lets the main form open a fresh instance later.
        class_form_info.reset_form_info(class_form_info.FX_S3F17)
    End Sub


    '---------------------------------------------------------------
    ' ボタン処理
    '---------------------------------------------------------------
    Private Sub btnQuit_Click(sender As Object, e As EventArgs) Handles btnQuit.Click
        ' Closing raises FormClosing, which disposes obj_info and clears the form registration.
        Me.Close()
    End Sub


    '初期化＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
    ' コンボ初期化
    '初期化＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
    ' Carrier info 更新
    '
    Private Sub setup_list()

        Dim carinfo As TCAR_INFO
        carinfo = New TCAR_INFO()

        ' 取得
        carid_count = EngAPI.M_CAR.get_id_list(carid_list, MAX_ID)

        ' クリア
        cbCarId.Items.Clear()         ' clear list
        ' The "----" text remains only when no carrier ids are returned; otherwise selecting index
        ' 0 replaces it.
        cbCarId.Text = "----"

        '表示
        If (carid_count > 0) Then
            ' Uses the count returned by get_id_list, so stale entries from an earlier call beyond
            ' that count are not shown.
            For i As Integer = 0 To carid_count - 1
                cbCarId.Items.Add(carid_list(i))   '  list box
            Next
            cbCarId.SelectedIndex = 0         '0 set
        End If

    End Sub

    '
    'action list 設定
    '
    Private Sub setup_action()

        ' The selected text, not the index, is passed to TCACT_INFO at Init, so these strings are
        ' what goes into the request.
        cbAction.Items.Clear()
        cbAction.Items.Add("Bind")
        cbAction.Items.Add("CancelBind")
        cbAction.Items.Add("CancelCarrier")
        cbAction.Items.Add("CancelCarrierAtPort")
        cbAction.Items.Add("CancelCarrierNotification")
        cbAction.Items.Add("CancelCarrierOu")
        cbAction.Items.Add("CarrierIn")
        cbAction.Items.Add("CarrierNotification")
        cbAction.Items.Add("CarrierOut")
        cbAction.Items.Add("CarrierReCreate")
        cbAction.Items.Add("CarrierRelease")
        cbAction.Items.Add("ProceedWithCarrier")
        cbAction.SelectedIndex = 0

    End Sub
    '
    ' attr list  設定
    '
    Private Sub setup_attr()

        ' Order matters: btnAdd_Click compares SelectedIndex against the TCACT_INFO_DEFINE
        ' constants, and btnSetAll_Click walks indexes 0 to 10.
        cbAttrId.Items.Clear()
        cbAttrId.Items.Add("ObjType")
        cbAttrId.Items.Add("ObjId")
        cbAttrId.Items.Add("Capacity")
        cbAttrId.Items.Add("CarrierAccessingStatus")
        cbAttrId.Items.Add("CarrierIDStatus")
        cbAttrId.Items.Add("ContentMap")
        cbAttrId.Items.Add("LocationID")
        cbAttrId.Items.Add("SlotMap")
        cbAttrId.Items.Add("SlotMapStatus")
        cbAttrId.Items.Add("SubStrateCount")
        cbAttrId.Items.Add("Usage")
        cbAttrId.SelectedIndex = 0

    End Sub

    Private Sub setup_mid()
        ' btnAdd_Click reads these entries by position for ContentMap, so a substrate count larger
        ' than the item count makes Items(i) throw.
        cbMid.Items.Clear()
        cbMid.Items.Add("MID-0001")
        cbMid.Items.Add("MID-0002")
        cbMid.Items.Add("MID-0003")
        cbMid.Items.Add("MID-0004")
        cbMid.Items.Add("MID-0005")
        cbMid.Items.Add("MID-0006")
        cbMid.Items.Add("MID-0007")
        cbMid.Items.Add("MID-0008")
        cbMid.Items.Add("MID-0009")
        cbMid.Items.Add("MID-0010")
        cbMid.Items.Add("MID-0011")
        cbMid.Items.Add("MID-0012")
        cbMid.Items.Add("MID-0013")
        cbMid.Items.Add("MID-0014")
        cbMid.Items.Add("MID-0015")
        cbMid.Items.Add("MID-0016")
        cbMid.Items.Add("MID-0017")
        cbMid.Items.Add("MID-0018")
        cbMid.Items.Add("MID-0019")
        cbMid.Items.Add("MID-0020")
        cbMid.Items.Add("MID-0021")
        cbMid.Items.Add("MID-0022")
        cbMid.Items.Add("MID-0023")
        cbMid.Items.Add("MID-0024")
        cbMid.Items.Add("MID-0024")

        cbMid.SelectedIndex = 0
    End Sub
    '
    Private Sub setup_subst()

        ' Paired by position with cbMid, so content entry i uses MID item i and SUBST item i.
        cbSubstId.Items.Clear()

        cbSubstId.Items.Add("SUBST-0001")
        cbSubstId.Items.Add("SUBST-0002")
        cbSubstId.Items.Add("SUBST-0003")
        cbSubstId.Items.Add("SUBST-0004")
        cbSubstId.Items.Add("SUBST-0005")
        cbSubstId.Items.Add("SUBST-0006")
        cbSubstId.Items.Add("SUBST-0007")
        cbSubstId.Items.Add("SUBST-0008")
        cbSubstId.Items.Add("SUBST-0009")
        cbSubstId.Items.Add("SUBST-0010")
        cbSubstId.Items.Add("SUBST-0011")
        cbSubstId.Items.Add("SUBST-0012")
        cbSubstId.Items.Add("SUBST-0013")
        cbSubstId.Items.Add("SUBST-0014")
        cbSubstId.Items.Add("SUBST-0015")
        cbSubstId.Items.Add("SUBST-0016")
        cbSubstId.Items.Add("SUBST-0017")
        cbSubstId.Items.Add("SUBST-0018")
        cbSubstId.Items.Add("SUBST-0019")
        cbSubstId.Items.Add("SUBST-0020")
        cbSubstId.Items.Add("SUBST-0021")
        cbSubstId.Items.Add("SUBST-0022")
        cbSubstId.Items.Add("SUBST-0023")
        cbSubstId.Items.Add("SUBST-0024")
        cbSubstId.Items.Add("SUBST-0024")

        cbSubstId.SelectedIndex = 0
    End Sub

    '
    'クリック処理
    '
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        ' Re-queries the carrier ids, for example after carriers are created or removed elsewhere.
        setup_list()
    End Sub


    '====================================================================================
    ' CARRIER ACTION INFO 作成

    Private Sub btnInit_Click(sender As Object, e As EventArgs) Handles btnInit.Click
        '----------------------
        '   開始指示
        '----------------------
        Dim port As Integer
        Dim carid As String

        ' Ports are 1-based, so the first combo entry maps to port 1.
        port = cbPort.SelectedIndex + 1
        carid = cbCarId.Text

        '#### attr count ####
        attr_count = cbAttrCount.SelectedIndex + 1
        next_attr = 0    '

        ' The previous request is disposed before it is replaced; lstAttr is cleared so the list
        ' shows only attributes of the new request.
        obj_info.Dispose()
        obj_info = New TCACT_INFO(cbAction.Text, carid, port)
        lstAttr.Items.Clear()        ' クリア
        cact_info_flag = 1

        OutLog("BtnInit - next_attr=" + next_attr.ToString() + " attr_count=" + attr_count.ToString())
    End Sub

    '
    ' #### Attr 追加
    '
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Dim index As Integer

        Dim attrid_str, carid_str, obj_str As String
        Dim cap, slot_count, subst_count As Integer

        Dim ei As Integer

        ' Guarding on next_attr means extra clicks after the limit add nothing until Init runs
        ' again.
        OutLog("BtnAdd - next_attr=" + next_attr.ToString() + " attr_count=" + attr_count.ToString())

        '--- control---
        If (next_attr >= attr_count) Then
            OutLog("  !! all attr set already")
            Return
        End If

        index = cbAttrId.SelectedIndex
        attrid_str = cbAttrId.Text
        obj_str = "Objtype"
        carid_str = cbCarId.Text
        ' Slot and substrate counts are parsed on every Add, whichever attribute is chosen, so
        ' non-numeric text in either box throws FormatException before anything is added.
        cap = Convert.ToInt32(Me.txtSlotCount.Text)
        slot_count = cap
        subst_count = Convert.ToInt32(txtSubstCount.Text)
        Dim i As Integer

        Dim attr As TCACT_ATTR
        attr = New TCACT_ATTR()
        attr.attrid = attrid_str
        attr.attr_index = index

        i = 0
        Select Case index
            ' ObjType always carries the fixed string from obj_str, not user input.
            Case TCACT_INFO_DEFINE.TCACT_OBJTYPE  ' objtype
                attr.objtype = obj_str

            Case TCACT_INFO_DEFINE.TCACT_OBJID  ' objid ( carid )
                attr.objid = carid_str

            Case TCACT_INFO_DEFINE.TCACT_CAPACITY  ' Capacity
                attr.capacity = cap

            Case TCACT_INFO_DEFINE.TCACT_CAR_ACCESS_STATUS ' CarrierAccessingStatus
                attr.car_access_status = Convert.ToInt32(txtAccStatus.Text)

            Case TCACT_INFO_DEFINE.TCACT_ID_STATUS ' CarrierIDStatus
                attr.id_status = Convert.ToInt32(txtIdStatus.Text)

            Case TCACT_INFO_DEFINE.TCACT_CONTENT_MAP ' ContentMap
                attr.content_map = New TCACT_CONTENT()
                i = 0
                ' With subst_count 3, entries (MID-0001, SUBST-0001) to (MID-0003, SUBST-0003) are
                ' added.
                While (i < subst_count)
                    Dim mid As String = cbMid.Items(i).ToString()
                    Dim subst_id As String = cbSubstId.Items(i).ToString()
                    attr.content_map.add_content(mid, subst_id)
                    i = i + 1
                End While

            Case TCACT_INFO_DEFINE.TCACT_LOCATION  ' Location
                attr.location = txtLocation.Text

            Case TCACT_INFO_DEFINE.TCACT_SLOT_MAP ' SlotMap
                attr.slot_map = New TCACT_SLOT_INFO()
                i = 0
                ' Accumulates i+1 onto slot for each i from 0 to slot_count-1.
                While (i < slot_count)
                    attr.slot_map.slot = attr.slot_map.slot + (i + 1)
                    i = i + 1
                End While

            Case TCACT_INFO_DEFINE.TCACT_SLOTMAP_STATUS ' SlotMapStatus
                attr.map_status = Convert.ToInt32(txtMapStatus.Text)

            Case TCACT_INFO_DEFINE.TCACT_SUBST_COUNT ' SubstrateCount
                attr.subst_count = Convert.ToInt32(Me.txtSubstCount.Text)

            Case TCACT_INFO_DEFINE.TCACT_USAGE    ' Usage
                attr.usage = Me.txtUsage.Text

            Case Else
                ' Reached when nothing is selected (index -1); no attribute is added and next_attr
                ' is left unchanged.
                OutLog(" !! attr error ")
                Return
        End Select

        ' The result is not checked; the list entry and next_attr advance regardless of ei.
        ei = obj_info.add_attr(attr)
        lstAttr.Items.Add(cbAttrId.Text)

        next_attr = next_attr + 1
    End Sub

    Private Sub btnSetAll_Click(sender As Object, e As EventArgs) Handles btnSetAll.Click
        ' Index 10 makes Init set attr_count to 11, one for each attribute type.
        cbAttrCount.SelectedIndex = 10
        Me.btnInit_Click(sender, e)

        ' Selecting each index in turn and reusing the Add handler adds all 11 attributes in list
        ' order.
        For i As Integer = 0 To 10 Step + 1
            cbAttrId.SelectedIndex = i
            btnAdd_Click(sender, e)
        Next
    End Sub

    '
    '  CROSS THREAD 回避　
    '
    Private rsp_info As TCACT_ERR_INFO

    ''' <summary>
    ''' The request built since Init is kept after sending; only lstAttr is cleared, so repeated or
    ''' continuous sends reuse the same obj_info.
    ''' </summary>
    Private Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click
        Dim ei As Integer
        Dim s3f17_info As class_SendS3F17

        '-----------------------------------------------------
        '  control
        If (cact_info_flag <> 1) Then
            OutLog(" !! no data setting")
            ' In continuous mode, ready_flag is re-armed so the timer keeps retrying instead of
            ' stalling.
            If (cont_flag = 1) Then ready_flag = 1
            Return
        End If

        rsp_info = New TCACT_ERR_INFO()
        '-----------------------------------------------------

        ' 内容表示
        disp_car_act_info.disp_class_CARdAction(Me.obj_info)

        s3f17_info = New class_SendS3F17()
        '
        If (formMain.fm.get_send_mode() = COMMON_SEND_MODE.SEND) Then
            ' In asynchronous mode the reply arrives through cback_s3f17; 317 is passed as the
            ' user parameter.
            ei = s3f17_info.SendS3F17(obj_info, cback_s3f17, 317)
            OutLog("  s3f17_info.send_s3f17() ei = " + ei.ToString())
            ' If the send fails immediately, ready_flag is re-armed here so continuous mode does
            ' not wait for a reply.
            If (ei <> 0 AndAlso cont_flag = 1) Then ready_flag = 1
        Else                                            ' SEND WAIT
            '
            ei = s3f17_info.SendS3F17_wait(obj_info, rsp_info)
            OutLog("  S3F17 send_wait() ei = " & ei.ToString())
            ' In wait mode the call returns with the reply, so the result is shown here rather
            ' than in the callback.
            If (ei = 0) Then
                disp_port.disp_TCACT_ERR_INFO(rsp_info)
            End If
            ' Disposed here whether or not the wait succeeded.
            rsp_info.Dispose()
            If (cont_flag = 1) Then ready_flag = 1
        End If

        lstAttr.Items.Clear()

    End Sub

    ' s3f17 送信後CALLBACK
    Private Shared Function callback_s3f17(end_status As Integer, _
                                           rsp_info As TCACT_ERR_INFO, _
                                           upara As UInteger) As Integer

        ' Shared and free of control access; it updates the form only through the window message
        ' handled in WndProc.
        DshLog.log("  ! class_SendS3F17 Callback() end_status = " & end_status.ToString() & vbCrLf)

        If (end_status = 0) Then
            disp_port.disp_TCACT_ERR_INFO(rsp_info)

            ' Only counts and re-arms while continuous mode is on, so a late reply after Stop does
            ' not restart sending.
            If (t1_enabled = True) Then
                send_count = send_count + 1
                ' SendMessage runs WndProc on the form's thread and returns after it has updated
                ' txtCount.
                WinAPI.SendMessage(h_this, WM_s3f17count, 0, 0)
                ready_flag = 1   ' yoi (interval proceccs yobidasi-ok)
            End If

        End If
        ' Failed replies in continuous mode also re-arm, so the next tick sends again without
        ' raising send_count.
        If (end_status <> 0 AndAlso t1_enabled = True) Then ready_flag = 1

        ' The callback disposes the reply info it receives, after displaying it.
        rsp_info.Dispose()

        Return 0
    End Function


#Region "s3f17 cont"
    '
    Private Const WM_s3f17count As Integer = 3000
    '
    '
    ' = -=interval 用のstatic 変数
    Private Shared ready_flag, cont_flag As Integer
    ''' <summary>
    ''' Counts successful replies in continuous mode; it is reset only when continuous mode starts.
    ''' </summary>
    Private Shared send_count As Integer
    ''' <summary>
    ''' Mirrors timer1.Enabled for the Shared callback, which cannot reach the instance timer.
    ''' </summary>
    Private Shared t1_enabled As Boolean

    ' s3f17連続送信
    Private Sub btnCont_Click(sender As Object, e As EventArgs) Handles btnCont.Click
        '
        If (cont_flag = 0) Then
            ' clear
            send_count = 0
            ' Counting restarts from zero each time continuous mode is turned on.
            txtCount.Text = send_count.ToString()

            '
            cont_flag = 1


            ' The interval text is used as milliseconds; non-numeric text throws here before the
            ' timer starts.
            Me.timer1.Interval = Convert.ToInt32(Me.cbInterval.Text.Trim())
            Me.timer1.Enabled = True

            t1_enabled = True
            '
            btnCont.Text = "S3F17送信停止"

            ' start
            ready_flag = 1
        Else
            ' Clearing ready_flag and t1_enabled stops both the timer path and any re-arming from
            ' a reply still in flight.
            cont_flag = 0
            ready_flag = 0
            t1_enabled = False
            Me.timer1.Enabled = False
            Me.timer1.Enabled = False

            btnCont.Text = "S3F17連続送信"
        End If
    End Sub
    '
    ' ==== timer tick 
    '
    Private Sub timer1_Tick(sender As Object, e As EventArgs) Handles timer1.Tick

        '  yoi set
        If (cont_flag = 1) Then   '  buttonsend change
            ' ready_flag is cleared before sending so later ticks skip until a reply, failure or
            ' wait completes, keeping one send outstanding at a time.
            If (ready_flag = 1) Then   ' yobidasi-pass
                ready_flag = 0
                Me.btnSend_Click(sender, e)
            End If
        End If
    End Sub

    '
    ' =====
    <PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As Message)

        ' Handles the private count message posted by callback_s3f17, on the form's own thread.
        Select Case m.Msg
            Case WM_s3f17count
                txtCount.Text = send_count.ToString()

                ' yoi set (callback sousinn ok)
                ready_flag = 1

        End Select

        ' Every message, this one included, still passes to the base form handler.
        MyBase.WndProc(m)
    End Sub
#End Region

End Class
