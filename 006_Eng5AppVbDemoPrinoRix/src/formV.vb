' The form lets a user pick a variable from the list the engine returns and read, check or change
' its value, limits, array size and link list through class_V, logging each result. Load fills the
' combo box from id_list and name_list, so a combo index maps to the same slot of id_list. get_id
' turns the selection into a lookup that refills the shared v_class, which every button handler
' then reads; get_idx does the same and also logs the name. Buffers built from typed text or
' integers are freed with Marshal.FreeCoTaskMem after the engine call. Closing frees the main
' form's button, and message 3009 re-enables the table view button.
Imports System.Runtime.InteropServices
Imports CYVADOR

Public Partial Class formV
    ''' <summary>
    ''' MAX_ID is passed to get_id_name_list as the capacity of id_list and name_list, which both
    ''' have exactly that many slots.
    ''' </summary>
    Private Const MAX_ID As Integer = 700
    ''' <summary>
    ''' MAX_ARRAY_SIZE bounds the fill loop in setup_int4_list, so it must stay no larger than
    ''' int4_list's 5000 slots.
    ''' </summary>
    Private Const MAX_ARRAY_SIZE As Integer = 5000
    Private id_list As UInteger() = New UInteger(MAX_ID - 1) {}
    Private name_list As String() = New String(MAX_ID - 1) {}
    ''' <summary>
    ''' v_class is shared by all handlers: get_id clears and refills it on each call, so its fields
    ''' describe only the last lookup.
    ''' </summary>
    Private v_class As TV_INFO = New TV_INFO()
    ''' <summary>
    ''' new_asize is the element count handed to IntsToFormatData; it starts at 5000 and becomes 100
    ''' once a resize button is pressed, so later array writes match the resized variable.
    ''' </summary>
    Private new_asize As Integer = 5000
    Private f_dgv As formDgv = Nothing
    Private int4_list As Integer() = New Integer(4999) {}
    Private max_list_size As Integer = 8
    ''' <summary>
    ''' list_vid has 8 slots filled by setup_vid_list; the list set handlers index it by the typed
    ''' count, so that count must be at most 8.
    ''' </summary>
    Private list_vid As UInteger() = New UInteger(7) {}
    ''' <summary>
    ''' t1 to t4 are fields, so the values btnVset writes keep growing from one click to the next.
    ''' </summary>
    Private t1 As Integer = 1000
    Private t2 As Integer = 2000
    Private t3 As Integer = 30000
    Private t4 As Integer = 40000
    Public eqid As Integer
    Private fm As formMain
    Private id_count As Integer
    Public Sub New()
        InitializeComponent()
    End Sub
    
    Private Sub formV_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        fm = formMain.fm
        Me.Top = 0
        ' Puts the form at the top of the screen, just right of the main form.
        Me.Left = fm.Left + fm.Width
        id_count = class_V.get_id_name_list(id_list, name_list, MAX_ID)
        cbId.Items.Clear()
        If id_count > 0 Then
            For i As Integer = 0 To id_count - 1
                cbId.Items.Add(name_list(i))
            Next
            ' Selecting index 0 raises SelectedIndexChanged, which already refreshes the value;
            ' with an empty list the following refresh_val finds no selection and returns early.
            cbId.SelectedIndex = 0
        End If
        refresh_val()
    End Sub
    
    Private Sub formV_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Clearing class_formid.fV and re-enabling btnV lets the main form open this form again.
        class_formid.fV = Nothing
        fm.btnV.Enabled = True
        post_closing()
        class_form_info.reset_form_info(class_form_info.FX_V)
    End Sub
    
    Private Sub btnQuit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnQuit.Click
        Close()
    End Sub
    
    Private Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub
    
    ''' <summary>
    ''' UNDEFID, with every bit set, is get_id's marker for no usable ID; callers compare against
    ''' it.
    ''' </summary>
    Public Const UNDEFID As UInteger = &HffffffffUI
    ''' <summary>
    ''' Same as get_id, but on success also logs the variable's name and vid.
    ''' </summary>
    Private Function get_idx() As UInteger
        Dim id As UInteger = get_id()
        If id = UNDEFID Then
            Return id
        End If
        OutLog("  vid : " & v_class.name & " (" & v_class.vid.ToString() & ")")
        Return id
    End Function
    
    Private Function get_id() As UInteger
        v_class.clear()
        ' With no selection, for example an empty list, v_class stays cleared.
        If cbId.SelectedIndex < 0 Then
            Return UNDEFID
        End If
        Dim id As UInteger = id_list(cbId.SelectedIndex)
        ' Success is judged from v_class.valid, not from the return code.
        Dim retc As Integer = class_V.[get](id, v_class)
        If Not v_class.valid Then
            OutLog("!! dvid invalid")
            Return UNDEFID
        End If
        Return id
    End Function
    
    Private Sub btnGetList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetList.Click
        OutLog("----- VID List -----")
        Dim idcnt As Integer = CYVADOR.class_V.get_id_name_list(id_list, name_list, MAX_ID)
        For i As Integer = 0 To idcnt - 1
            ' For example, index 3 with ID 8200 logs "     3. =  8200 " and the name, since both
            ' numbers are left-padded to widths 3 and 5.
            OutLog("   " & i.ToString().PadLeft(3) & ". = " & id_list(i).ToString().PadLeft(5) & " " & name_list(i) & vbLf)
        Next
    End Sub
    
    Private Sub btnGetAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetAll.Click
        Dim id As UInteger = get_idx()
        disp_v_info.disp_class_V(v_class)
    End Sub
    
    Private Sub btnGetName_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetName.Click
        Dim id As UInteger = get_idx()
        If Not v_class.valid Then
            Return
        End If
        OutLog("    vname = " & v_class.name)
    End Sub
    
    Private Sub btnSetVal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetVal.Click
        Dim id As UInteger = get_idx()
        If v_class Is Nothing Then
            Return
        End If
        Dim str As String = txtVal.Text
        ' The typed text is converted to the variable's own format, tried on the local copy first,
        ' and sent to the engine only when that returns zero or more; the buffer is freed on both
        ' paths.
        Dim val_ptr As IntPtr = class_dsh_lib.StringToFormatData(str, v_class.format)
        Dim retc As Integer = v_class.set_value(val_ptr)
        If retc < 0 Then
            OutLog("  !! set error")
        Else
            class_V.set_value(id, val_ptr)
            OutLog("  set OK")
        End If
        Marshal.FreeCoTaskMem(val_ptr)
    End Sub
    
    Private Sub btnGetVal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetVal.Click
        Dim id As UInteger = get_idx()
        Dim outputString As String = ""
        ' get_value_by_format renders v_class's current value as text into outputString.
        Dim retc As Integer = CYVADOR.class_V_LIB.get_value_by_format(v_class, outputString)
        OutLog(outputString)
        ' R1R7 Link Func
        If v_class.link_v_count > 0 Then
            ' For a list variable, the linked IDs are shown too, starting at index 0.
            OutLog("      - LIST items - v count = " & v_class.link_v_count.ToString())
            disp_v_info.disp_linked_var(v_class.link_v_count, v_class.link_vid_list, 0)
        End If
    End Sub
    
    Private Sub btnGetNominal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetNominal.Click
        Dim id As UInteger = get_idx()
        If v_class Is Nothing Then
            Return
        End If
        ' nominal, min and max are raw pointers rendered with the variable's format and array
        ' size.
        Dim str As String = class_dsh_lib.ptr_to_string_by_format(v_class.nominal, v_class.format, v_class.asize)
        OutLog("    nominal = " & str)
    End Sub
    
    Private Sub btnGetMin_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetMin.Click
        Dim id As UInteger = get_idx()
        If Not v_class.valid Then
            Return
        End If
        Dim str As String = class_dsh_lib.ptr_to_string_by_format(v_class.min, v_class.format, v_class.asize)
        OutLog("    min     = " & str)
    End Sub
    
    Private Sub btnGetMax_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetMax.Click
        Dim id As UInteger = get_idx()
        If Not v_class.valid Then
            Return
        End If
        Dim str As String = class_dsh_lib.ptr_to_string_by_format(v_class.max, v_class.format, v_class.asize)
        OutLog("    max     = " & str)
    End Sub
    
    Private Sub btnGetFormat_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetFormat.Click
        Dim id As UInteger = get_idx()
        If v_class Is Nothing Then
            Return
        End If
        OutLog("    vname = " & v_class.name)
        OutLog("    fmt   = " & HSMS.get_ic_name(v_class.format))
    End Sub
    
    Private Sub btnGetArraySize_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetArraySize.Click
        Dim id As UInteger = get_idx()
        If v_class Is Nothing Then
            Return
        End If
        OutLog("    size    = " & v_class.asize.ToString())
    End Sub
    
    Private Sub btnCheckVal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCheckVal.Click
        Dim id As UInteger = get_idx()
        If v_class Is Nothing Then
            Return
        End If
        Dim str As String = txtVal.Text
        Dim val_ptr As IntPtr = class_dsh_lib.StringToFormatData(str, v_class.format)
        ' Return codes: 0 means inside the limits, -2 below min, -3 above max; any other value is
        ' logged as an ID error.
        Dim retc As Integer = v_class.check_value(val_ptr)
        If retc = 0 Then ' OK
            OutLog("        min >= val <= max")
        ElseIf retc = -2 Then
            OutLog("        min < val")
        ElseIf retc = -3 Then
            OutLog("        val > max")
        Else
            OutLog("  !! id error")
        End If
        Marshal.FreeCoTaskMem(val_ptr)
    End Sub
    
    Private Sub btnGetUnits_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetUnits.Click
        Dim id As UInteger = get_idx()
        If v_class Is Nothing Then
            Return
        End If
        OutLog("    units = " & v_class.units)
    End Sub
    
    Private Sub cbId_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbId.SelectedIndexChanged
        refresh_val()
    End Sub
    
    Private Sub refresh_val()
        Dim id As UInteger = get_id()
        If id = UNDEFID Then
            Return
        End If
        ' The text box is loaded with the stored value, so an edit starts from the current value.
        txtVal.Text = class_dsh_lib.ptr_to_string_by_format(v_class.value, v_class.format)
    End Sub
    
    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' FormClosing
        '
        Select Case m.Msg
            ' Message 3009 re-enables btnShowDgv and drops the reference, so a new table view can
            ' be opened.
            Case 3009
                btnShowDgv.Enabled = True
                f_dgv = Nothing
            Case Else
        End Select
        MyBase.WndProc(m)
    End Sub
    
    '  ====================================================================
    Private Sub btnShowDgv_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnShowDgv.Click
        ' The view is given this form as its caller and the V table kind; btnShowDgv stays off
        ' until message 3009 arrives.
        f_dgv = New formDgv()
        f_dgv.f_caller = Me
        f_dgv.set_XDGV(formDgv.XDGV_V)
        btnShowDgv.Enabled = False
        f_dgv.Show()
    End Sub
    
    Private Sub post_closing()
        If f_dgv IsNot Nothing Then
            ' An open table view gets close_flag = 1; with none open nothing happens.
            f_dgv.close_flag = 1
        End If
    End Sub
    
    Private Sub btnGetArrayVal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetArrayVal.Click
        Dim id As UInteger = get_idx()
        If Not v_class.valid Then
            Return
        End If
        get_array_value_by_format()
    End Sub
    
    '=====================================
    Private Sub setup_int4_list()
        For i As Integer = 0 To MAX_ARRAY_SIZE - 1
            ' Element i holds i + 5, so with new_asize 100 the written values run 5, 6, … 104.
            int4_list(i) = i + 5
        Next
    End Sub
    
    '===============
    Private Sub btnSetArrayVal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetArrayVal.Click
        setup_int4_list()
        Dim id As UInteger = get_idx()
        If v_class Is Nothing Then
            Return
        End If
        ' Each element is written in the variable's own format, a 0 byte after the last one.
        Dim val_ptr As IntPtr = class_dsh_lib.IntsToFormatData(int4_list, new_asize, v_class.format)
        Dim retc As Integer = v_class.set_value(val_ptr)
        If retc < 0 Then
            OutLog("  !! set error")
        Else
            class_V.set_value(id, val_ptr)
            OutLog("  set OK")
        End If
        Marshal.FreeCoTaskMem(val_ptr)
    End Sub
    
    '===================================== get array data
    Private Sub get_array_value_by_format()
        Dim kosuu As Integer = v_class.asize
        ' L and A variables are refused, and a null value pointer logs no data; otherwise asize
        ' elements are formatted.
        If v_class.format = HSMS.ICODE_L OrElse v_class.format = HSMS.ICODE_A Then
            OutLog("!! this variable : L or A , no operation")
        ElseIf v_class.value = IntPtr.Zero Then
            OutLog(" !! no data")
        Else
            OutLog("    value = " & class_dsh_lib.FormatDataToString(v_class.value, kosuu, v_class.format))
        End If
    End Sub
    
    Private Sub btnChangeSize_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnChangeSize.Click
        ' Both resize buttons use 100, which also becomes the count for the next array write.
        new_asize = 100 ' hard coding
        Dim id As UInteger = get_idx()
        Dim retc As Integer = class_V.resize_V_array(id, new_asize)
        ' Only a negative return is logged; success is silent.
        If retc < 0 Then
            OutLog("!! ec_class.resize_array() error")
        End If
    End Sub
    
    Private Sub btnChangeSizeZero_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnChangeSizeZero.Click
        new_asize = 100 ' hard coding
        Dim id As UInteger = get_idx()
        Dim retc As Integer = class_V.resize_V_array(id, new_asize)
        If retc < 0 Then
            OutLog("!! v_class.resize_array() error")
        End If
    End Sub
    
    '////////////////// R1R7 
    Private Sub setup_vid_list()
        ' The IDs go in descending order, 20007 at index 0 down to 20000 at index 7.
        list_vid(0) = 20007 ' TEST
        list_vid(1) = 20006 ' TEST
        list_vid(2) = 20005 ' TEST
        list_vid(3) = 20004 ' TEST
        list_vid(4) = 20003 ' TEST
        list_vid(5) = 20002 ' TEST
        list_vid(6) = 20001 ' TEST
        list_vid(7) = 20000 ' TEST
        ' set vid values
        CYVADOR.class_V.set_value(1601UI, 201)
        CYVADOR.class_V.set_value(1602UI, 200)
        CYVADOR.class_V.set_value(1603UI, 3111)
        CYVADOR.class_V.set_value(1604UI, 15829)
        CYVADOR.class_V.set_value(1605UI, 15859)
        CYVADOR.class_V.set_value(1606UI, 15812)
        CYVADOR.class_V.set_value(1607UI, 15826)
        CYVADOR.class_V.set_value(1608UI, 15808)
    End Sub
    
    Private Sub btnVidListSize_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnVidListSize.Click
        ' Integer.Parse throws if the box holds no number.
        Dim size As Integer = Integer.Parse(txtListSize.Text.Trim())
        max_list_size = size
        setup_vid_list()
        Dim id As UInteger = get_idx()
        ' setup_vid_list runs first; then the selected variable's link list is resized to the
        ' typed size.
        Dim porc As Integer = class_V.resize_V_Linklist(v_class.vid, max_list_size)
        If porc < 0 Then
            OutLog("resize_L_VidList() error")
        Else
            OutLog("resize_L_VidList() OK")
        End If
    End Sub
    
    Private Sub btnVidListSizeZero_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnVidListSizeZero.Click
        max_list_size = 0
        Dim id As UInteger = get_idx()
        Dim porc As Integer = class_V.resize_V_Linklist(v_class.vid, max_list_size)
        If porc < 0 Then
            OutLog("resize_L_VidListZero() error")
        Else
            OutLog("resize_V_Linklist() OK")
        End If
    End Sub
    
    ' set vid list
    '
    Private Sub btnSetListOne_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetListOne.Click
        ' porc starts at 1, so OK is logged only if at least one set ran and the last returned 0;
        ' a typed count of 0 logs nothing.
        Dim porc As Integer = 1
        setup_vid_list()
        Dim id As UInteger = get_idx()
        Dim openum As Integer = Integer.Parse(txtVidCount.Text.Trim())
        For k As Integer = 0 To openum - 1
            ' k is both the source index and the slot, so a count of 3 writes 20007, 20006 and
            ' 20005 to slots 0, 1 and 2.
            porc = class_V.set_V_Linklist(v_class.vid, list_vid(k), k)
            If porc < 0 Then
                OutLog("set_L_VidList() error  i=" & k.ToString())
                Exit For
            End If
        Next
        If porc = 0 Then
            OutLog("set_L_VidList() OK")
        End If
    End Sub
    
    Private Sub btnSetListAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetListAll.Click
        Dim kosuu As Integer = Integer.Parse(txtVidCount.Text.Trim())
        setup_vid_list()
        Dim id As UInteger = get_idx()
        ' The first kosuu entries of list_vid are written in one call.
        Dim porc As Integer = class_V.set_V_Linklist_all(v_class.vid, list_vid, kosuu)
        If porc < 0 Then
            OutLog("set_L_VidList() error")
        Else
            OutLog("set_L_VidList() OK")
        End If
    End Sub
    
    Private id1 As UInteger
    Private id2 As UInteger
    Private id3 As UInteger
    Private id4 As UInteger
    Private Sub btnVset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnVset.Click
        ' Each click writes to IDs 1, 2, 8207 and 8300 in 100 passes, adding 100, 200, 300 and 500
        ' after each pass. From the start values, the first pass writes 1000 to ID 1 and the last
        ' writes 10900, leaving t1 at 11000 for the next click.
        id1 = 1
        id2 = 2
        id3 = 8207
        id4 = 8300
        Dim i As Integer = 0
        Dim str As String
        For i = 0 To 99
            str = t1.ToString()
            class_V.set_value(id1, str)
            str = t2.ToString()
            class_V.set_value(id2, str)
            str = t3.ToString()
            class_V.set_value(id3, str)
            str = t4.ToString()
            class_V.set_value(id4, str)
            OutLog("i=" & i.ToString())
            t1 += 100
            t2 += 200
            t3 += 300
            t4 += 500
        Next
    End Sub
    
End Class
