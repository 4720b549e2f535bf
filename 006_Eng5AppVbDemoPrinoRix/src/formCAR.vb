' Edits the carrier records the engine keeps, through its M_CAR calls. Carrier ids fill cbId, and
' the selected carrier is read into obj_info and shown in the text boxes and in 25 slot-id boxes
' built at load time. The single-attribute Set and Get buttons only change or print the in-memory
' obj_info. btnSetInfo rebuilds obj_info from all the text boxes and writes it to the engine.
' Changing the selection reloads obj_info from the engine through refresh_val.
Imports CYVADOR

Public Partial Class formCAR
    Private Const MAX_ID As Integer = 256
    Private Const MAX_SLOT As Integer = 25
    Public eqid As Integer
    Private fm As formMain
    ''' <summary>
    ''' Sized for 256 ids, the limit passed to get_id_list. cbId's items keep the same order.
    ''' </summary>
    Private id_list As String() = New String(255) {}
    Private id_count As Integer
    Private name_list As String() = New String(255) {}
    Private obj_info As TCAR_INFO = New TCAR_INFO()
    ''' <summary>
    ''' Holds the numbers that set_slot_id reads from the slot boxes, and is refreshed only inside
    ''' setup_car_info.
    ''' </summary>
    Private car_slot_id As Integer() = New Integer(24) {}
    Private slot_text_blk As TextBox() = New TextBox(24) {}
    Public Sub New()
        Me.InitializeComponent()
    End Sub
    
    Private Sub formCAR_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.fm = formMain.fm
        Me.Top = 0
        Me.Left = Me.fm.Left + Me.fm.Width
        ' The order matters. The slot boxes must exist before setup_list, because selecting the
        ' first id runs refresh_val, which writes into them. setup_slotid then resets them to
        ' 1..25, and the final refresh_val shows the selected carrier again.
        Me.obj_info = New TCAR_INFO(" ")
        Me.init_slot_text()
        Me.setup_list()
        Me.setup_slotid()
        Me.refresh_val()
    End Sub
    
    Private Sub formCAR_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        class_formid.fCAR = Nothing
        Me.fm.btnCar.Enabled = True
        class_form_info.reset_form_info(class_form_info.FX_CAR)
    End Sub
    
    Private Sub btnQuit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub
    
    Private Sub setup_list()
        ' With no carriers, cbId keeps the "----" placeholder and has no selection. refresh_val
        ' and the Get and Delete buttons check for that case.
        Me.id_count = EngAPI.M_CAR.get_id_list(Me.id_list, 256)
        Me.cbId.Items.Clear()
        Me.cbId.Text = "----"
        If Me.id_count <= 0 Then
            Return
        End If
        For index As Integer = 0 To Me.id_count - 1
            Me.cbId.Items.Add(Me.id_list(index))
        Next
        ' Selecting entry 0 raises SelectedIndexChanged, so the first carrier is loaded at once.
        Me.cbId.SelectedIndex = 0
    End Sub
    
    Private Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub
    
    Public Sub disp_obj_info()
        disp_car_info.disp_TCAR_INFO(Me.obj_info)
        Me.OutLog("")
    End Sub
    
    Private Sub btnAlloc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAlloc.Click
        Dim repl As String = ""
        ' A nonzero return from DlgBox is treated as cancel, and "CARID001" is offered as the
        ' default.
        If dlg_id.DlgBox("Allocate CARID ", "AllocateするCARIDを入力してください。", "CARID001", repl) <> 0 Then
            Return
        End If
        Dim ei As Integer = EngAPI.M_CAR.allocate_id(repl)
        Me.OutLog("  obj_info.alloc_id() ei = " & ei.ToString())
        Me.setup_list()
        ' After the list is reloaded, the new id is selected if the engine lists it, which loads
        ' that carrier through refresh_val.
        For index As Integer = 0 To Me.id_count - 1
            If Me.id_list(index) = repl Then
                Me.cbId.SelectedIndex = index
                Exit For
            End If
        Next
    End Sub
    
    Private Sub btnGetList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetList.Click
        Me.id_count = EngAPI.M_CAR.get_id_list(Me.id_list, 256)
        Me.OutLog("  GetList() id_count = " & Me.id_count.ToString())
        For index As Integer = 0 To Me.id_count - 1
            Me.OutLog("   " & index.ToString().PadLeft(3) & ". = " & Me.id_list(index) & vbLf)
        Next
        ' The list was already read for the log; setup_list reads it again and refills cbId.
        Me.setup_list()
    End Sub
    
    Private Sub btnSetInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetInfo.Click
        ' Builds a fresh record from the text boxes rather than from the loaded obj_info. Values
        ' changed only through the single-attribute buttons are therefore replaced by what the
        ' boxes hold now.
        Me.obj_info = New TCAR_INFO(Me.cbId.Text)
        If Me.setup_car_info() <> 0 Then
            Return
        End If
        Dim ei As Integer = EngAPI.M_CAR.[set](Me.obj_info.carid, Me.obj_info)
        Me.OutLog("  obj_info.set()  ei=" & ei.ToString())
        Me.disp_obj_info()
    End Sub
    
    Private Sub btnGetInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetInfo.Click
        ' Reads into a separate object and keeps it only when ei is 0, so a failed get leaves the
        ' previous obj_info in place.
        Dim pout As TCAR_INFO = New TCAR_INFO()
        If Me.cbId.SelectedIndex = -1 Then
            Me.OutLog("!!  no carrier available")
        Else
            Dim carid As String = Me.cbId.Text
            Dim ei As Integer = EngAPI.M_CAR.[get](carid, pout)
            Me.OutLog("  get()  carid = " & Me.cbId.Text & "  ei=" & ei.ToString())
            If ei <> 0 Then
                Return
            End If
            Me.obj_info = pout
            Me.disp_obj_info()
        End If
    End Sub
    
    Private Sub btnDelIno_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelIno.Click
        If Me.cbId.SelectedIndex = -1 Then
            Me.OutLog("!!  no carrier available")
        Else
            Dim carid As String = Me.cbId.Text
            ' Reloads the list so the deleted id leaves cbId.
            EngAPI.M_CAR.delete(carid)
            Me.OutLog("  " & carid & " deleted")
            Me.setup_list()
        End If
    End Sub
    
    Private Sub btnSetIdState_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetIdState.Click
        ' Changes only the in-memory obj_info; nothing reaches the engine until btnSetInfo.
        ' Convert.ToInt32 throws a FormatException for text that is not a whole number.
        Me.obj_info.id_status = Convert.ToInt32(Me.txtIdStatus.Text)
        Me.OutLog("  obj_info.id_status = " & Me.obj_info.id_status.ToString())
    End Sub
    
    Private Sub btnGetState_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetState.Click
        Me.OutLog("  obj_info.id_status")
        Me.OutLog("    IdStatus = " & Me.obj_info.id_status.ToString())
    End Sub
    
    Private Sub btnSetMapStatus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetMapStatus.Click
        Me.obj_info.map_status = Convert.ToInt32(Me.txtMapStatus.Text)
        Me.OutLog("  obj_info.map_status = " & Me.obj_info.map_status.ToString())
    End Sub
    
    Private Sub btnGetMapStatus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetMapStatus.Click
        Me.OutLog("  obj_info.map_status")
        Me.OutLog("    MapStatus = " & Me.obj_info.map_status.ToString())
    End Sub
    
    Private Sub btnSetAccStatus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetAccStatus.Click
        Me.obj_info.acc_status = Convert.ToInt32(Me.txtAccStatus.Text)
        Me.OutLog("  obj_acc_status = " & Me.obj_info.acc_status.ToString())
    End Sub
    
    Private Sub btnGetAccStatus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetAccStatus.Click
        Me.OutLog("  obj_info.acc_status")
        Me.OutLog("    AccessStatus = " & Me.obj_info.acc_status.ToString())
    End Sub
    
    Private Sub btnSetLocation_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetLocation.Click
        Me.obj_info.location = Me.txtLocation.Text
        Me.OutLog("  obj_info.location = " & Me.obj_info.location)
    End Sub
    
    Private Sub btnGetLocation_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetLocation.Click
        Me.OutLog("  obj_info.locatin")
        Me.OutLog("    location = " & Me.obj_info.location)
    End Sub
    
    Private Sub btnSetUsage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetUsage.Click
        Me.obj_info.usage = Me.txtUsage.Text
        Me.OutLog("  obj_info.usage = " & Me.obj_info.usage)
    End Sub
    
    Private Sub btnGetUsage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetUsage.Click
        Me.OutLog("  obj_info.usage")
        Me.OutLog("    usage    = " & Me.obj_info.usage)
    End Sub
    
    Private Sub btnSetSlotMap_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetSlotMap.Click
        Dim slotId As Integer = Me.get_slot_id()
        If slotId = -1 Then
            Return
        End If
        ' The slot id comes from car_slot_id, captured at the last setup_car_info, not from the
        ' slot box as it reads now.
        Me.obj_info.slot_list(slotId).slotid = Me.car_slot_id(slotId)
        disp_car_info.disp_slot_info(slotId, Me.obj_info.slot_list(slotId))
    End Sub
    
    Private Sub btnGetSlotMap_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetSlotMap.Click
        Dim slotId As Integer = Me.get_slot_id()
        If slotId = -1 Then
            Return
        End If
        Me.OutLog("  obj_info.slot_list[" & slotId.ToString() & "]")
        disp_car_info.disp_slot_info(slotId, Me.obj_info.slot_list(slotId))
    End Sub
    
    Private Sub btnSetContent_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    
    Private Sub btnGetContent_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    
    Private Function setup_car_info() As Integer
        ' Slot counts outside 1..25 become 25 and are written back, so "0" or "30" gives 25 while
        ' "12" stays 12.
        Dim slot_count As Integer = Convert.ToInt32(Me.txtSlotCount.Text)
        If slot_count <= 0 OrElse slot_count > 25 Then
            slot_count = 25
            Me.txtSlotCount.Text = slot_count.ToString()
        End If
        Me.set_slot_id()
        ' The record is always created for 25 slots; slot_count only limits how many add_slot
        ' calls follow.
        Dim max_slot As Integer = 25
        Dim usage As String = Me.txtUsage.Text
        Dim location As String = Me.txtLocation.Text
        Dim map_status As Integer = Convert.ToInt32(Me.txtMapStatus.Text)
        Dim id_status As Integer = Convert.ToInt32(Me.txtIdStatus.Text)
        Dim acc_status As Integer = Convert.ToInt32(Me.txtAccStatus.Text)
        Me.obj_info.initial_set(Me.cbId.Text, max_slot, usage, map_status, id_status, acc_status, location)
        ' Each added slot gets its own id from car_slot_id, but the same substrate id, mid and
        ' location from the text boxes.
        For index As Integer = 0 To slot_count - 1
            Dim pin As TSLOT_INFO = New TSLOT_INFO(Me.car_slot_id(index), Me.txtSubstid.Text, Me.txtMid.Text, Me.txtLocation.Text)
            Me.obj_info.add_slot(pin)
        Next
        Return 0
    End Function
    
    Private Sub setup_slotid()
        For index As Integer = 0 To 24
            Me.slot_text_blk(index).Text = (index + 1).ToString()
        Next
    End Sub
    
    Private Sub init_slot_text()
        For index As Integer = 0 To 24
            Me.slot_text_blk(index) = New TextBox()
            Controls.Add(Me.slot_text_blk(index))
            Me.slot_text_blk(index).Name = "txtSlot_" & (index + 1).ToString()
            Me.slot_text_blk(index).Text = (index + 1).ToString()
            Me.slot_text_blk(index).Width = 32
            ' Ten boxes per column, 40 px apart horizontally and 24 px vertically. For example,
            ' index 13 goes to column 1, row 3, at (277, 262).
            Me.slot_text_blk(index).Location = New Point(237 + index \ 10 * 40, 190 + index Mod 10 * 24)
            Me.slot_text_blk(index).TextAlign = HorizontalAlignment.Right
        Next
    End Sub
    
    Private Sub set_slot_id()
        For index As Integer = 0 To 24
            ' All 25 boxes are read, even those past the slot count. Each must hold a whole
            ' number, or Convert.ToInt32 throws.
            Me.car_slot_id(index) = Convert.ToInt32(Me.slot_text_blk(index).Text)
        Next
    End Sub
    
    Private Sub disp_slot_id()
    End Sub
    
    Private Function get_slot_id() As Integer
        ' Valid positions run from 0 to slot_count - 1 of the loaded record. With slot_count 12,
        ' position 11 is accepted, while 12 logs the error and returns -1.
        Dim slot_pos As Integer = Convert.ToInt32(Me.txtSlotPos.Text, 10)
        If slot_pos >= 0 AndAlso slot_pos < Me.obj_info.slot_count Then
            Return slot_pos
        End If
        Me.OutLog(" !! slot pos error(0-24) " & vbLf)
        Return -1
    End Function
    
    Private Sub cbId_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbId.SelectedIndexChanged
        Me.refresh_val()
    End Sub
    
    Private Sub refresh_val()
        ' With no carriers, cbId holds only the placeholder text, so there is nothing to load.
        If Me.id_count = 0 Then
            Return
        End If
        Dim carid As String = Me.cbId.Text
        ' Reads straight into obj_info. A negative ei skips the display and leaves the boxes as
        ' they were.
        Dim ei As Integer = EngAPI.M_CAR.[get](carid, Me.obj_info)
        If ei < 0 Then
            Return
        End If
        Me.disp_info(Me.obj_info)
    End Sub
    
    Public Sub disp_info(ByVal info As TCAR_INFO)
        Me.txtUsage.Text = info.usage
        Me.txtIdStatus.Text = info.id_status.ToString()
        Me.txtAccStatus.Text = info.acc_status.ToString()
        Me.txtMapStatus.Text = info.map_status.ToString()
        Me.txtSlotCount.Text = info.slot_count.ToString()
        Me.txtLocation.Text = info.location
        ' Only the first slot_count boxes are rewritten; the others keep whatever they showed
        ' before.
        If info.slot_count <= 0 Then
            Return
        End If
        For index As Integer = 0 To info.slot_count - 1
            Me.slot_text_blk(index).Text = info.slot_list(index).slotid.ToString()
        Next
    End Sub
    
End Class
