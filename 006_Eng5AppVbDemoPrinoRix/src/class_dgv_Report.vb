' Shows every report definition in a DataGridView with the variables linked to it. A report with n
' linked variables takes n rows: the first row carries every column, and later rows fill only the
' order, variable-name and VID cells. show_data counts the rows first by opening a TRP_INFO for
' each RPID, sizes the grid through DshDgv, and then calls disp_data, which advances its row index
' in the same way. refresh_dgv clears the cells and fills them again from the RPID list fetched
' earlier.
Imports DshDgvLib
Imports CYVADOR

Class class_dgv_Report
    Private caller As Form = Nothing
    Private f_dgv As Form = Nothing
    Private dgv As DataGridView = Nothing
    Private v_index As Integer = 0

    Private MAX_VISIBLE_ROW_COUNT As Integer = 40
    Private CHAR_SIZE As Integer = 8
    Private ROW_HEIGHT As Integer = 16
    Private N_CLM As Integer = 6

    Private header As String() = New String(5) {"番号", "名前", "ID", "順位", "Link VName", "VID"}
    Private align_list As DataGridViewContentAlignment() = New DataGridViewContentAlignment(5) {DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.MiddleRight}
    Private clm_size() As Integer = New Integer(5) {5, 28, 6, 6, 28, 6}

    Const CLM_NAME As Integer = 1
    Const CLM_ID As Integer = 2
    Const CLM_ORDER As Integer = 3
    Const CLM_VNAME As Integer = 4
    Const CLM_VID As Integer = 5

    Dim id_list() As UInteger ' RPID info_list
    Dim name_list() As String 'Name info_list
    Dim id_count As Integer = 0 ' xxID number
    Dim rp_class As TRP_INFO
    Private class_dgv As New DshDgv
    Dim title As String = "Report - 最大1レベルのみ表示\0?h"


    Public Sub New(ByVal caller As Form, ByVal f_dgv As Form, ByVal dgv As DataGridView, ByVal v_index As Integer)
        Me.caller = caller
        Me.f_dgv = f_dgv
        Me.dgv = dgv
        Me.v_index = v_index
    End Sub

    Public Sub show_data()
        f_dgv.Text = title
        Call get_id_list()

        'Count total number of rows
        Dim n_row As Integer = id_count
        ' The total is id_count plus v_count - 1 for each report with more than one variable. For
        ' example, reports with 2 and 0 variables give 2 + 1 = 3 rows; a report without variables
        ' still takes its own row.
        If (id_count <= 0) Then
            n_row = 1
        Else
            Dim cnt As Integer
            For cnt = 0 To id_count - 1
                rp_class = New TRP_INFO(id_list(cnt))
                If (rp_class.v_count > 1) Then
                    n_row = n_row + (rp_class.v_count - 1)
                End If
                rp_class.Dispose()
            Next cnt
        End If
        class_dgv.InitSet(dgv, N_CLM, n_row, CHAR_SIZE, ROW_HEIGHT, MAX_VISIBLE_ROW_COUNT)
        class_dgv.SetHeaderColumnSize(clm_size, header)
        class_dgv.SetColumnAlignment(align_list)
        class_dgv.SetColumnHeaderBackColor(formDgv.CLM_HEADER_BACK_COLOR)
        class_dgv.SetColor(Color.White, Color.Black)
        class_dgv.Draw()

        Call disp_data()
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
        Dim v As Integer
        Dim r_index As Integer = 0
        For cnt = 0 To id_count - 1
            ' Each report's TRP_INFO stays open while all of its rows are written and is disposed
            ' after them.
            rp_class = New TRP_INFO(id_list(cnt))
            ' No.
            clm_data(0) = (cnt + 1).ToString()
            ' Name 
            clm_data(CLM_NAME) = rp_class.name
            ' RPID
            clm_data(CLM_ID) = rp_class.rpid.ToString()
            ' Linked V
            Dim v_count As Integer = rp_class.v_count
            ' A report without variables gets one row with its three link cells blanked. This is
            ' needed because clm_data is reused and would otherwise still hold the previous
            ' report's values.
            If (rp_class.v_count = 0) Then
                clm_data(CLM_ORDER) = ""
                clm_data(CLM_VNAME) = ""
                clm_data(CLM_VID) = ""
                class_dgv.PutRowData(r_index, clm_data)
                r_index = r_index + 1
            Else
                For v = 0 To v_count - 1
                    ' Only the first variable row writes the whole row. Later rows set just the
                    ' order, name and VID cells, so the report's number, name and RPID appear
                    ' once, at the top of its block.
                    If (v = 0) Then
                        ' The order is zero-based; vname_list and vid_list are read at the same
                        ' index, so each name stays beside its own VID.
                        clm_data(CLM_ORDER) = v.ToString()                ' Order
                        clm_data(CLM_VNAME) = rp_class.vname_list(v)       ' Link VName
                        clm_data(CLM_VID) = rp_class.vid_list(v).ToString()   ' Link VID
                        class_dgv.PutRowData(r_index, clm_data)
                    Else
                        class_dgv.PutCellData(CLM_ORDER, r_index, v.ToString())
                        class_dgv.PutCellData(CLM_VNAME, r_index, rp_class.vname_list(v))
                        class_dgv.PutCellData(CLM_VID, r_index, rp_class.vid_list(v).ToString())

                    End If
                    r_index = r_index + 1
                Next v
            End If
            rp_class.Dispose()
        Next cnt
    End Sub

    Private Sub adjust_form_size()

        class_dgv.AdjustFormSize(f_dgv, 2, 0, True, False)

    End Sub

    ''' <summary>
    ''' get_id_name_list fills the ID and name arrays in one call, after both have been sized to
    ''' id_count. With a count of 0 they are left as they were, and disp_data shows the placeholder.
    ''' </summary>
    Private Function get_id_list() As Integer	 ' return RPID list
        id_count = EngAPI.M_RP.id_count
        If (id_count > 0) Then
            ReDim id_list(id_count - 1)
            ReDim name_list(id_count - 1)
            EngAPI.M_RP.get_id_name_list(id_list, name_list, id_count)
        End If
        Return id_count
    End Function


    ''' <summary>
    ''' The row count is not recalculated here; the grid keeps the size set by the last show_data.
    ''' </summary>
    Public Sub refresh_dgv()
        class_dgv.ClearAllData()
        disp_data()
    End Sub
End Class
