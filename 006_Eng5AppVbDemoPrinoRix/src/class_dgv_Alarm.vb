' Shows every alarm the engine defines in a DataGridView, one row per ALID. show_data sets the
' window title, fetches the ALID list from EngAPI.M_AL, sizes and draws the grid through DshDgv,
' fills the rows with disp_data, colours the first column and then fits the form. refresh_dgv
' clears the cells and runs disp_data again with the list fetched earlier.
Imports DshDgvLib
Imports CYVADOR

Class class_dgv_Alarm
    Private caller As Form = Nothing
    Private f_dgv As Form = Nothing
    Private dgv As DataGridView = Nothing
    Private v_index As Integer = 0

    '未定項目
    Private MAX_VISIBLE_ROW_COUNT As Integer = 40
    Private CHAR_SIZE As Integer = 8
    Private ROW_HEIGHT As Integer = 16
    Private N_CLM As Integer = 6

    ''' <summary>
    ''' header, align_list and clm_size each hold N_CLM (6) entries, indexed by column: 0 for the
    ''' running number, then CLM_NAME through CLM_ALTX.
    ''' </summary>
    Private header() As String = New String(5) {"番号", "名前", "ID", "ALED", "ALCD", "ALTX"}
    Private align_list As DataGridViewContentAlignment() = New DataGridViewContentAlignment(5) {DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.MiddleLeft}
    Private clm_size() As Integer = New Integer(5) {5, 28, 6, 6, 6, 50}
    Const CLM_NAME As Integer = 1
    Const CLM_ID As Integer = 2
    Const CLM_ALED As Integer = 3
    Const CLM_ALCD As Integer = 4
    Const CLM_ALTX As Integer = 5
    Dim id_list() As UInteger	' ALID info_list
    Dim name_list() As String ' Name info_list
    Dim id_count As Integer = 0	' xxID number
    Dim al_class As New TAL_INFO()
    Private class_dgv As New DshDgv
    Dim title As String = "Alarm - 最大1レベルのみ表示\0?h"


    Public Sub New(ByVal caller As Form, ByVal f_dgv As Form, ByVal dgv As DataGridView, ByVal v_index As Integer)
        Me.caller = caller
        Me.f_dgv = f_dgv
        Me.dgv = dgv
        Me.v_index = v_index
    End Sub

    Public Sub show_data()
        f_dgv.Text = title
        Call get_id_list()
        Dim n_row As Integer = id_count
        ' An empty alarm list still gets one row, so that disp_data has a cell at 0,0 for its
        ' "---" placeholder.
        If (id_count <= 0) Then
            n_row = 1
        End If
        class_dgv.InitSet(dgv, N_CLM, n_row, CHAR_SIZE, ROW_HEIGHT, MAX_VISIBLE_ROW_COUNT)
        class_dgv.SetHeaderColumnSize(clm_size, header)
        class_dgv.SetColumnAlignment(align_list)
        class_dgv.SetColumnHeaderBackColor(formDgv.CLM_HEADER_BACK_COLOR)
        class_dgv.SetColor(Color.White, Color.Black)
        class_dgv.Draw()

        Call disp_data()
        ' CLM_NAME - 1 is 0, so it is the running-number column that gets CLM0_BACK_COLOR, applied
        ' after the data is written.
        class_dgv.SetColumnColor(CLM_NAME - 1, formDgv.CLM0_BACK_COLOR, Color.Black)
        Call adjust_form_size()
    End Sub

    Private Sub disp_data()
        If (id_count = 0) Then
            class_dgv.PutCellData(0, 0, "---")
            Return
        End If
        Dim clm_data(N_CLM - 1) As String
        Dim cnt As Integer
        Dim row As Integer = 0
        For cnt = 0 To id_count - 1
            ' A TAL_INFO is built from each ALID and disposed once its row is written. clm_data is
            ' reused, and every one of its six entries is overwritten on each pass.
            al_class = New TAL_INFO(id_list(cnt))
            clm_data(0) = (cnt + 1).ToString()		 ' No
            clm_data(CLM_NAME) = al_class.name ' name
            clm_data(CLM_ID) = al_class.alid.ToString() ' ALID
            ' ALED shows "o" only when enabled is 1; any other value shows "x".
            If (al_class.enabled = 1) Then ' ALED
                clm_data(CLM_ALED) = "o"
            Else
                clm_data(CLM_ALED) = "x"
            End If
            clm_data(CLM_ALCD) = al_class.alcd.ToString() ' ALCD
            clm_data(CLM_ALTX) = al_class.altx ' ALTX
            class_dgv.PutRowData(row, clm_data)	   ' show data
            row = row + 1
            al_class.Dispose()
        Next cnt
    End Sub

    Private Sub adjust_form_size()
        class_dgv.AdjustFormSize(f_dgv, 2, 0, True, False)

    End Sub

    ''' <summary>
    ''' The arrays are sized to exactly id_count before the engine fills them. With a count of 0
    ''' they are left as they were, and disp_data shows the placeholder.
    ''' </summary>
    Private Function get_id_list() As Integer	 ' return ALID list
        id_count = EngAPI.M_AL.id_count
        If (id_count > 0) Then
            ReDim id_list(id_count - 1)
            ReDim name_list(id_count - 1)
            EngAPI.M_AL.get_id_list(id_list, id_count)
            EngAPI.M_AL.get_name_list(name_list, id_count)

        End If
        Return id_count
    End Function


    ''' <summary>
    ''' Reuses the id list and grid size from the last show_data, so it refreshes alarm values but
    ''' not which alarms are listed.
    ''' </summary>
    Public Sub refresh_dgv()
        class_dgv.ClearAllData()
        disp_data()
    End Sub
End Class
