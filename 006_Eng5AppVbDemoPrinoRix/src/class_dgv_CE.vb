' Shows every collection event in a DataGridView with the reports linked to it. An event with n
' linked reports takes n rows: the first row carries all columns, and later rows fill only the
' order and report-name cells. show_data counts the rows first by opening a TCE_INFO for each
' CEID, sizes the grid through DshDgv, and then calls disp_data, which must advance its row index
' in the same way. refresh_dgv clears the cells and fills them again from the CEID list fetched
' earlier.
Imports DshDgvLib
Imports CYVADOR

Class class_dgv_CE
    Private caller As Form = Nothing
    Private f_dgv As Form = Nothing
    Private dgv As DataGridView = Nothing
    Private v_index As Integer = 0

    Private MAX_VISIBLE_ROW_COUNT As Integer = 40
    Private CHAR_SIZE As Integer = 8
    Private ROW_HEIGHT As Integer = 16
    Private N_CLM As Integer = 6

    Private header As String() = New String(5) {"番号", "名前", "ID", "CEED", "順位", "Link Report"}
    Private align_list As DataGridViewContentAlignment() = New DataGridViewContentAlignment(5) {DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleLeft}
    Private clm_size As Integer() = New Integer(5) {5, 28, 6, 6, 6, 28}

    Const CLM_NAME As Integer = 1
    Const CLM_ID As Integer = 2
    Const CLM_CEED As Integer = 3
    Const CLM_ORDER As Integer = 4
    Const CLM_REPORT As Integer = 5
    Dim id_list() As UInteger ' CEID info_list
    Dim name_list() As String 'Name info_list
    Dim id_count As Integer = 0 ' xxID number
    Dim ce_class As TCE_INFO
    Private class_dgv As New DshDgv
    Dim title As String = "CE - 最大4\0?h"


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
        ' The total is id_count plus rp_count - 1 for each event with more than one report. For
        ' example, events with 0, 1 and 3 reports give 3 + 2 = 5 rows; an event with no reports
        ' still takes its own row.
        If (id_count <= 0) Then
            n_row = 1
        Else
            Dim cnt As Integer
            For cnt = 0 To id_count - 1
                ce_class = New TCE_INFO(id_list(cnt))
                If (ce_class.rp_count > 1) Then
                    n_row = n_row + (ce_class.rp_count - 1)
                End If
                ce_class.Dispose()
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
        Dim rp As Integer
        Dim r_index As Integer = 0
        For cnt = 0 To id_count - 1
            ' Each event's TCE_INFO stays open while all of its rows are written and is disposed
            ' after them.
            ce_class = New TCE_INFO(id_list(cnt))
            ' No.
            clm_data(0) = (cnt + 1).ToString()
            ' Name 
            clm_data(CLM_NAME) = ce_class.name
            'CEID
            clm_data(CLM_ID) = ce_class.ceid.ToString()
            ' CEED 
            If (ce_class.enabled = True) Then
                clm_data(CLM_CEED) = "o"
            Else
                clm_data(CLM_CEED) = "x"
            End If

            'Linked REPORT
            Dim rp_count As Integer = ce_class.rp_count
            ' An event without reports gets one row with blank order and report cells. They have
            ' to be blanked because clm_data is reused and would otherwise still hold the previous
            ' event's values.
            If (ce_class.rp_count = 0) Then
                '表示するデータがないので，空欄 にする 
                clm_data(CLM_ORDER) = ""
                clm_data(CLM_REPORT) = ""
                class_dgv.PutRowData(r_index, clm_data)

                r_index = r_index + 1
            Else
                For rp = 0 To rp_count - 1
                    ' Only the first report row writes the whole row. Later rows set just the
                    ' order and report cells, so the number, name, ID and CEED appear only on an
                    ' event's first row.
                    If (rp = 0) Then
                        ' The order is zero-based, so the first linked report shows 0.
                        clm_data(CLM_ORDER) = rp.ToString()
                        clm_data(CLM_REPORT) = ce_class.rpname_list(rp)
                        class_dgv.PutRowData(r_index, clm_data)
                    Else
                        class_dgv.PutCellData(CLM_ORDER, r_index, rp.ToString())
                        class_dgv.PutCellData(CLM_REPORT, r_index, ce_class.rpname_list(rp))

                    End If
                    r_index = r_index + 1
                Next rp
            End If
            ce_class.Dispose()
        Next cnt
    End Sub

    Private Sub adjust_form_size()

        class_dgv.AdjustFormSize(f_dgv, 2, 0, True, False)

    End Sub

    ''' <summary>
    ''' get_id_name_list fills the ID and name arrays in a single call, after both have been sized
    ''' to id_count.
    ''' </summary>
    Private Function get_id_list() As Integer	' return CEID list
        id_count = EngAPI.M_CE.id_count

        If (id_count > 0) Then
            ReDim id_list(id_count - 1)
            ReDim name_list(id_count - 1)
            EngAPI.M_CE.get_id_name_list(id_list, name_list, id_count)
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
