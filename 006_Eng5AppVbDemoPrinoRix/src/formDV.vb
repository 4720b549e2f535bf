' Provides a form for inspecting and changing engine DV variables chosen from a combo box of IDs
' loaded on startup. Most button handlers first call get_idx or get_id, which look up the selected
' ID through M_DV.get into the shared dv_class object, and then log or change its fields. Values
' typed by the user or built in test arrays are turned into unmanaged buffers, checked by
' dv_class.set_value, written to the engine with M_DV.set_value, then released with FreeCoTaskMem.
' Other handlers resize the DV array or its linked-VID list and reload dv_class to pick up the
' change. A child grid form is tracked through f_dgv, message 3009 and post_closing.
Imports System.Runtime.InteropServices    ' FreeCoTaskMem() を使う時に必要

Imports CYVADOR  ' Engine Interface
Imports CYVADOR.EngAPI


'*****************************************************************************
''' <summary>
''' TV関数の値操作系インターフェース
''' </summary>
Public Partial Class formDV

    '*****************************************************************************
    '   Class および グローバル 変数の定義 
    '*****************************************************************************
    Private fm As formMain
    ' DvId選択関係
    Private id_count As Integer
    ''' <summary>
    ''' Passed to get_id_name_list as the capacity, so the call is told the real length of id_list
    ''' and name_list.
    ''' </summary>
    Private Const MAX_ID As Integer = 4096 ' 少し大きめに確保

    'VID関係
    Private id_list(MAX_ID - 1) As UInteger
    ''' <summary>
    ''' name_list(i) belongs with id_list(i), and combo item i is name_list(i), so get_id can index
    ''' id_list by cbId.SelectedIndex.
    ''' </summary>
    Private name_list(MAX_ID - 1) As String

    ''' <summary>
    ''' Single shared lookup result: each get_id clears and refills it, so handlers read its fields
    ''' only after a lookup; it is disposed when the form closes.
    ''' </summary>
    Private dv_class As New TV_INFO  ' テレメータ関数変数関連の処理を担う。

    ''' <summary>
    ''' Sentinel returned by get_id when the lookup is not valid; refresh_val compares against it,
    ''' while other handlers test dv_class.valid instead.
    ''' </summary>
    Private UNDEFID As UInteger = UInteger.MaxValue  ' ID無効を表す

    '-----------------------------------------------------------------------------
    ' 配列 操作関係
    ' Const 変数 の定義 
    Private MAX_ARRAY_SIZE As Integer = 256
    ''' <summary>
    ''' btnChangeSize_Click overwrites this with 100 before passing it on.
    ''' </summary>
    Private new_asize As Integer = MAX_ARRAY_SIZE

    '-----------------------------------------------------------------------------
    Private f_dgv As formDgv = Nothing
    ''' <summary>
    ''' btnSetArrayVal_Click copies dv_class.asize elements out of these arrays, so that copy needs
    ''' asize no larger than MAX_ARRAY_SIZE (256).
    ''' </summary>
    Private int4_list(MAX_ARRAY_SIZE - 1) As Integer
    Private int2_list(MAX_ARRAY_SIZE - 1) As Short
    Private int1_list(MAX_ARRAY_SIZE - 1) As Byte
    ''' <summary>
    ''' Starts equal to list_vid's 8 slots; btnVidListSize_Click replaces it with user input, but
    ''' list_vid itself keeps 8 entries.
    ''' </summary>
    Private max_list_size As Integer = 8
    Private list_vid(7) As UInteger  ' 必ず max_list_size と同じサイズで定義

    '*****************************************************************************
    '   このフォームの Conctstructor
    '*****************************************************************************
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    '*****************************************************************************
    Private Sub formDV_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Places this form at the top of the screen, just right of the main form.
        fm = formMain.fm
        Me.Top = 0
        Me.Left = (fm.Left + fm.Width)

        ' ****** ID 選択に必要な設定  *******
        id_count = M_DV.get_id_name_list(id_list, name_list, MAX_ID)
        cbId.Items.Clear()
        If id_count > 0 Then
            For i As Integer = 0 To id_count - 1 Step 1
                cbId.Items.Add(name_list(i))
            Next
            cbId.SelectedIndex = 0
        End If
        ' This overrides the index set above when there are at least four IDs.
        If id_count > 3 Then cbId.SelectedIndex = 3
        ' Setting SelectedIndex already raises cbId_SelectedIndexChanged, which calls refresh_val;
        ' this refreshes again for the final choice. With zero IDs nothing is selected, so no
        ' lookup is attempted.
        If id_count > 0 Then refresh_val()
    End Sub

    Private Sub formDV_FormClosing(ByVal sender As System.Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' dv_class is released first, so nothing after this point may use it.
        dv_class.Dispose()

        ' Clearing the shared reference and re-enabling btnDv lets the main form open a new
        ' instance of this form.
        class_formid.fDV = Nothing
        fm.btnDv.Enabled = True

        ' Flags the child grid form, if open, before the form-info entry for FX_DV is reset.
        post_closing()
        class_form_info.reset_form_info(class_form_info.FX_DV)
    End Sub
    '------------------------------------------------------------------------------
    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    '------------------------------------------------------------------------------
    Private Sub OutLog(ByVal str As String)
        DshLog.log(str + vbLf)
    End Sub
    '******************************************************************************************
    '   get_idx  2009/12/09  新規作成
    '       コンボボックス内INDEXに対応したIIDを返す
    '******************************************************************************************
    '  入力  なし
    ' 効果   コマンド入力有なら対応するIDを返し、dv_class のメンバーが cbId_SelectedIndexChanged
    '        と同様に設定される。応答が不正なら、dv_class.valid が false に設定されている。
    ' 備考   idx 0- idx名
    '****************************************************************************************
    Private Function get_idx() As UInteger
        Dim id As UInteger
        id = get_id()
        If id <> UNDEFID Then
            OutLog("  vid : " & dv_class.name & " (" & dv_class.vid.ToString & ")")
        End If
        Return id
    End Function
    Private Function get_id() As UInteger
        ' Cleared before the lookup so the state of a previously selected ID is not carried into
        ' this one.
        dv_class.clear()
        ' Needs cbId.SelectedIndex to be 0 or above; refresh_val and the handlers reach here only
        ' after an item is selected.
        Dim id As UInteger = id_list(cbId.SelectedIndex)
        Dim ircode As Integer
        ' 変数情報を取得するAPI
        ircode = M_DV.[get](id, dv_class)
        ' Success is judged only by dv_class.valid; ircode from M_DV.get is not examined.
        If Not dv_class.valid Then
            OutLog("!! dvid invalid")
            Return UNDEFID
        End If

        Return id
    End Function
    '------------------------------------------------------------------------------
    ' 群管制IDコードリスト（タイトル群）の表示
    '------------------------------------------------------------------------------
    Private Sub btnGetList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetList.Click
        OutLog("----- DVID List -----")
        ' Logs the current selection first; the returned id itself is not used here.
        Dim id As UInteger = get_idx()
        ' Refills id_list and name_list in place; the combo box items are not rebuilt from the new
        ' list.
        Dim count As Integer = M_DV.get_id_name_list(id_list, name_list, MAX_ID)
        Dim i As Integer = 0
        While i < count
            ' For i = 2 and id 105 this logs "     2. =   105 name"; the extra vbLf plus the one
            ' added by OutLog leaves a blank line after each entry.
            OutLog("   " + i.ToString.PadLeft(3) + ". = " + (id_list(i)).ToString.PadLeft(5) + " " + name_list(i) + vbLf)
            i = i + 1
        End While
    End Sub
    '------------------------------------------------------------------------------
    '   全情報
    '------------------------------------------------------------------------------
    Private Sub btnGetAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetAll.Click
        Dim id As UInteger = get_idx()

        ' Shows every field of whatever get_idx just loaded into dv_class.
        disp_v_info.disp_class_DV(dv_class)
    End Sub

    '------------------------------------------------------------------------------
    '   ID name
    '------------------------------------------------------------------------------
    Private Sub btnGetName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetName.Click
        Dim id As UInteger = get_idx()
        If Not dv_class.valid Then
            Return
        End If
        OutLog("    vname = " & dv_class.name)
    End Sub

    '------------------------------------------------------------------------------
    '   set値 設定
    '------------------------------------------------------------------------------
    Private Sub btnSetVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetVal.Click
        Dim id As UInteger = get_idx()

        If Not dv_class.valid Then
            Return
        End If


        Dim valStr As String = txtVal.Text
        ' Converts the text box into an unmanaged buffer laid out for the DV's format; it is
        ' released at the end on both branches.
        Dim ptrval As IntPtr = class_dsh_lib.StringToFormatData(valStr, dv_class.format)

        ' dv_class.set_value acts as the gate: a negative result logs an error and the engine is
        ' not written; otherwise the same buffer is sent to M_DV.set_value.
        If dv_class.set_value(ptrval) < 0 Then
            OutLog("  !! set error")
        Else
            M_DV.set_value(id, ptrval)
            OutLog("  set OK")
        End If

        ' ptrval のメモリ開放
        Marshal.FreeCoTaskMem(ptrval)
    End Sub
    '------------------------------------------------------------------------------
    '   値取得
    '------------------------------------------------------------------------------
    Private Sub btnGetVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetVal.Click
        Dim id As UInteger = get_idx()
        Dim ircode As Integer

        Dim lcm As String = "" ' HS message
        ' Fills lcm with the value formatted for dv_class.format; ircode is not examined.
        ircode = class_V_LIB.get_value_by_format(dv_class, lcm)
        OutLog(lcm)

        ' When the DV has linked variables, they are listed using the count and vid list that the
        ' lookup stored in dv_class.
        If dv_class.link_v_count > 0 Then
            OutLog("      - LIST items - v count = " + dv_class.link_v_count.ToString)
            disp_v_info.disp_linked_var(dv_class.link_v_count, dv_class.link_vid_list, 0)
        End If
    End Sub

    '------------------------------------------------------------------------------
    '   ユーザー i/f データ取得
    '------------------------------------------------------------------------------
    Private Sub btnGetNominal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetNominal.Click
        get_idx()
        ' nominal, min and max are pointers, decoded by format and asize so array values print in
        ' full.
        OutLog("    nominal = " + class_dsh_lib.ptr_to_string_by_format(dv_class.nominal, dv_class.format, dv_class.asize))
    End Sub
    '------------------------------------------------------------------------------
    '   ユーザー i/f データ取得
    '------------------------------------------------------------------------------
    Private Sub btnGetMin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetMin.Click
        get_idx()
        OutLog("    min     = " + class_dsh_lib.ptr_to_string_by_format(dv_class.min, dv_class.format, dv_class.asize))
    End Sub
    '------------------------------------------------------------------------------
    '   ユーザー i/f データ取得
    '------------------------------------------------------------------------------
    Private Sub btnGetMax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetMax.Click
        get_idx()
        OutLog("    max     = " + class_dsh_lib.ptr_to_string_by_format(dv_class.max, dv_class.format, dv_class.asize))
    End Sub
    '------------------------------------------------------------------------------
    '   ユーザー i/f データ取得
    '------------------------------------------------------------------------------
    Private Sub btnGetFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetFormat.Click
        get_idx()
        OutLog("    vname = " + dv_class.name)
        ' The numeric format code is turned into its name by HSMS.get_ic_name.
        OutLog("    fmt   = " + HSMS.get_ic_name(dv_class.format))
    End Sub
    '------------------------------------------------------------------------------
    ' ユーザー i/f データ取得
    '------------------------------------------------------------------------------
    Private Sub btnGetArraySize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetArraySize.Click
        get_idx()
        OutLog("    size    = " + dv_class.asize.ToString)
    End Sub
    '------------------------------------------------------------------------------
    '   値 妥当性チェック
    '------------------------------------------------------------------------------
    Private Sub btnCheckVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckVal.Click
        get_idx()
        Dim id As UInteger = get_idx()

        Dim ircode As Integer
        If Not dv_class.valid Then
            Return
        End If
        Dim valStr As String = txtVal.Text
        Dim ptrval As IntPtr = class_dsh_lib.StringToFormatData(valStr, dv_class.format)
        ' Result codes map as 0 in range, -2 below min, -3 above max; any other code is logged as
        ' an ID error.
        ircode = dv_class.check_value(ptrval)
        If ircode = 0 Then
            OutLog("        min >= val <= max")
        ElseIf ircode = -2 Then
            OutLog("        min < val")
        ElseIf ircode = -3 Then
            OutLog("        val > max")
        Else
            OutLog("  !! id error")
        End If
        ' ptrval のメモリ開放
        Marshal.FreeCoTaskMem(ptrval)
    End Sub
    '------------------------------------------------------------------------------
    'ユーザー i/f データ取得
    '------------------------------------------------------------------------------
    Private Sub btnGetUnits_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetUnits.Click
        Dim id As UInteger = get_idx()
        If Not dv_class.valid Then Return

        OutLog("    units = " + dv_class.units)
    End Sub

    '------------------------------------------------------------------------------
    '   ユーザー ID コード変更通知
    '------------------------------------------------------------------------------
    Private Sub cbId_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbId.SelectedIndexChanged
        refresh_val()
    End Sub
    Private Sub refresh_val()
        Dim id As UInteger = get_id()
        ' On a failed lookup the text box keeps its previous contents.
        If id = UNDEFID Then Return
        ' Unlike nominal, min and max, asize is not passed here.
        txtVal.Text = class_dsh_lib.ptr_to_string_by_format(dv_class.value, dv_class.format)
    End Sub
    '*****************************************************************************
    <System.Security.Permissions.PermissionSetAttribute(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            ' Message 3009 is handled here and then still passed on to MyBase.WndProc.
            Case 3009

                ' Re-enabling the button and dropping the reference lets a new grid open and keeps
                ' post_closing from flagging a form that is gone.
                btnShowDgv.Enabled = True
                f_dgv = Nothing
        End Select
        MyBase.WndProc(m)
    End Sub

    '------------------------------------------------------------------------------
    '   一覧表表示
    '------------------------------------------------------------------------------
    Private Sub btnShowDgv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowDgv.Click
        ' Only one grid at a time: the button stays disabled until message 3009 arrives.
        f_dgv = New formDgv()
        f_dgv.f_caller = Me
        f_dgv.set_XDGV(formDgv.XDGV_DV)
        btnShowDgv.Enabled = False
        f_dgv.Show()
    End Sub
    Private Sub post_closing()
        If f_dgv IsNot Nothing Then
            ' The grid is asked to close through its close_flag rather than closed directly from
            ' here.
            f_dgv.close_flag = 1
        End If
    End Sub
    '------------------------------------------------------------------------------
    '   配列値データ取得
    '------------------------------------------------------------------------------
    Private Sub btnGetArrayVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetArrayVal.Click
        Dim id As UInteger = get_idx()

        If Not dv_class.valid Then
            Return
        End If
        ' Runs only after a valid lookup; the helper logs and returns early for ICODE_L or ICODE_A
        ' formats or an empty value pointer.
        get_array_value_by_format()
    End Sub

    Private Sub setup_int4_list()
        For i As Integer = 0 To MAX_ARRAY_SIZE - 1
            ' Test pattern i + 5, so element 0 is 5 and element 255 is 260.
            int4_list(i) = i + 5
        Next
    End Sub
    Private Sub setup_int2_list()
        For i As Integer = 0 To MAX_ARRAY_SIZE - 1
            ' Test pattern i + 7; the largest value, 262, fits in Short.
            int2_list(i) = CType((i + 7), Short)
        Next
    End Sub
    Private Sub setup_int1_list()
        For i As Integer = 0 To MAX_ARRAY_SIZE - 1
            ' Masking keeps the byte in range: i = 247 gives 256 And &HFF = 0, and i = 255 gives
            ' 8.
            int1_list(i) = CByte((i + 9) And &HFF)
        Next
    End Sub
    '------------------------------------------------------------------------------
    '   配列値設定
    '------------------------------------------------------------------------------
    Private Sub btnSetArrayVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetArrayVal.Click
        ' All three patterns are rebuilt each click, before the lookup decides which one is used.
        setup_int1_list()
        setup_int2_list()
        setup_int4_list()
        Dim id As UInteger = get_idx()

        If Not dv_class.valid Then
            Return
        End If

        ' 形式から、1データ当たりの要素サイズを取得
        Dim integer_size As Integer = HSMS.D_GetItemCodeSize(dv_class.format)
        Dim buffer_ptr As IntPtr = Marshal.AllocCoTaskMem(dv_class.asize * integer_size)
        ' integer_size はサイズ単位のため、必ず 1, 2, 4 のいずれか。
        Select Case integer_size
            Case 1
                Marshal.Copy(int1_list, 0, buffer_ptr, dv_class.asize)
            Case 2
                Marshal.Copy(int2_list, 0, buffer_ptr, dv_class.asize)
            Case 4
                Marshal.Copy(int4_list, 0, buffer_ptr, dv_class.asize)
        End Select

        ' As in btnSetVal_Click, the engine's DV is written once dv_class accepts the array.
        If dv_class.set_value(buffer_ptr) < 0 Then
            OutLog("  !! set error")
        Else
            M_DV.set_value(id, buffer_ptr)
            OutLog("  set OK")
        End If

        ' buffer_ptr のメモリ開放
        Marshal.FreeCoTaskMem(buffer_ptr)

    End Sub

    Private Sub get_array_value_by_format()
        Dim list_size As Integer = dv_class.asize

        ' Variables of ICODE_L or ICODE_A format are refused with a log line.
        If dv_class.format = HSMS.ICODE_L OrElse dv_class.format = HSMS.ICODE_A Then
            OutLog("!! this variable : L or A , no operation")
            Return
        End If
        If dv_class.value = IntPtr.Zero Then
            OutLog(" !! no data")
            Return
        End If
    End Sub

    '------------------------------------------------------------------------------
    '  配列サイズ変更 
    '------------------------------------------------------------------------------
    Private Sub btnChangeSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeSize.Click
        Dim id As UInteger
        Dim ircode As Integer

        ' The new size is always 100, whatever is in the text boxes.
        new_asize = 100

        id = get_idx()

        ' dv_class is not reloaded after the resize, so its asize shows the old size until the
        ' next lookup.
        ircode = M_DV.resize_V_array(id, new_asize)
        If ircode < 0 Then
            OutLog("!! dv_class.resize_array() error")
        End If
    End Sub
    Private Sub btnChangeSizeZero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeSizeZero.Click
        Dim id As UInteger
        Dim ircode As Integer

        id = get_idx()

        ' Same as btnChangeSize_Click but with a requested size of 0.
        ircode = M_DV.resize_V_array(id, 0)
        If ircode < 0 Then
            OutLog("!! dv_class.resize_array_ZERO() error")
        End If
    End Sub

    ''' <summary>
    ''' Fills the 8 slots of list_vid in descending ID order; btnSetListOne_Click and
    ''' btnSetListAll_Click read from it.
    ''' </summary>
    Private Sub setup_vid_list()
        ' 最大 16 個までが設定可能
        list_vid(0) = 8608      '//   ECT ﾐﾗｰｸﾗｯﾁ制御ﾓｰﾄﾞ              M_FORMAT_CHAR_SHORTINT
        list_vid(1) = 8607      '//   ECT ｸﾗｯﾁ制御有効/無効            M_FORMAT_CHAR_SHORTINT
        list_vid(2) = 8606      '//   ECT WT制御有効/無効              M_FORMAT_CHAR_SHORTINT
        list_vid(3) = 8605      '//   目標回転数(ﾕｰｻﾞｰ設定)            M_FORMAT_CHAR_INT
        list_vid(4) = 8604      '//   目標回転数(自動設定)              M_FORMAT_CHAR_INT
        list_vid(5) = 8603      '//   WT制御相当回転数(自動設定)        M_FORMAT_CHAR_INT
        list_vid(6) = 8602      '//   目標回転数Flag(ｽﾃｯﾌﾟ上昇)        M_FORMAT_CHAR_SHORTINT
        list_vid(7) = 8601      '//   目標回転数Flag(ｽﾃｯﾌﾟ保持)        M_FORMAT_CHAR_SHORTINT

        ' Writes a fixed value to each of the eight IDs just placed in list_vid, before any of
        ' them are linked.
        M_DV.set_value(8601UI, 201UI)
        M_DV.set_value(8602UI, 200UI)
        M_DV.set_value(8603UI, 3111UI)
        M_DV.set_value(8604UI, 15829UI)
        M_DV.set_value(8605UI, 15859UI)
        M_DV.set_value(8606UI, 15812UI)
        M_DV.set_value(8607UI, 15826UI)
        M_DV.set_value(8608UI, 15808UI)

    End Sub
    '------------------------------------------------------------------------------
    '  VIDリスト配列 サイズ変更
    '------------------------------------------------------------------------------
    Private Sub btnVidListSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVidListSize.Click
        Dim ircode As Integer

        Dim size As Integer

        ' Integer.Parse throws on empty or non-numeric text, and nothing here catches it.
        size = Integer.Parse(txtListSize.Text.Trim())
        max_list_size = size

        setup_vid_list()

        ' Uses dv_class.vid from the last lookup; no get_idx is called here, so a combo change not
        ' followed by a lookup is not picked up.
        ircode = M_DV.resize_V_Linklist(dv_class.vid, max_list_size)

        If ircode < 0 Then
            OutLog("resize_L_VidList() error")
        Else
            ' Reloads dv_class so link_v_count and link_vid_list reflect the new list size.
            M_DV.[get](dv_class.vid, dv_class)
            OutLog("resize_L_VidList() OK")
        End If

    End Sub

    '------------------------------------------------------------------------------
    '  VIDリスト配列 サイズ０
    '------------------------------------------------------------------------------
    Private Sub btnVidListSizeZero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVidListSizeZero.Click
        Dim ircode As Integer

        max_list_size = 0

        ircode = M_DV.resize_V_Linklist(dv_class.vid, max_list_size)
        If ircode < 0 Then
            OutLog("resize_L_VidListZero() error")
        Else
            M_DV.[get](dv_class.vid, dv_class)
            ' Keeps the size text box in step with the zero-length list.
            txtListSize.Text = "0"
            OutLog("resize_V_Linklist() OK")
        End If

    End Sub
    '------------------------------------------------------------------------------
    '  VIDリスト配列 vid1項目設定
    '------------------------------------------------------------------------------
    Private Sub btnSetListOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetListOne.Click
        Dim ircode As Integer

        Dim list_index As Integer

        ' Preset to 1 so a count of 0 skips the loop and also skips the success branch, which
        ' needs exactly 0.
        ircode = 1

        setup_vid_list()

        Dim list_count As Integer = Integer.Parse(txtVidCount.Text.Trim())

        list_index = 0
        ' list_index indexes list_vid, so list_count must be no more than its 8 entries.
        While (list_index < list_count)
            ircode = M_DV.set_V_Linklist(dv_class.vid, list_vid(list_index), list_index)
            If ircode < 0 Then
                OutLog("set_L_VidList() error  i=" + list_index.ToString)
                Exit While
            End If
            list_index = list_index + 1
        End While
        ' Reloads only when the last call returned exactly 0; a positive return skips both the
        ' reload and the error log.
        If ircode = 0 Then
            M_DV.[get](dv_class.vid, dv_class)
            OutLog("set_L_VidList() OK")
        End If

    End Sub

    '------------------------------------------------------------------------------
    '  VIDリスト配列 全て設定
    '------------------------------------------------------------------------------
    Private Sub btnSetListAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetListAll.Click
        Dim ircode As Integer

        Dim list_count As Integer = Integer.Parse(txtVidCount.Text.Trim())

        setup_vid_list()

        ' One call sets the first list_count entries, instead of one call per index as in
        ' btnSetListOne_Click.
        ircode = M_DV.set_V_Linklist_all(dv_class.vid, list_vid, list_count)
        If ircode < 0 Then
            OutLog("set_L_VidList() error")
        Else
            ' Reloads dv_class so the linked-VID fields show what was just set.
            M_DV.[get](dv_class.vid, dv_class)
            OutLog("set_V_Linklist_all() OK")
        End If

    End Sub

End Class
