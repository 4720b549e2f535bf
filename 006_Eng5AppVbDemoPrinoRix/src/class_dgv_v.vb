' Fills a DataGridView on the form f_dgv with a numbered list of ids, names, formats and current
' values from one of four CYVADOR sources chosen by v_index (EC, SV, DV or class_V). show_data
' must be called first: it fetches the id list, sets up and draws the grid through
' DshDgvLib.DshDgv, writes the rows and sizes the form. refresh_dgv afterwards only clears and
' rewrites rows from the id list that show_data fetched, so ids added since then are not shown.
Imports CYVADOR
Class class_dgv_v
    Dim caller As Form = Nothing
    Dim f_dgv As Form = Nothing
    Dim dgv As DataGridView = Nothing
    ''' <summary>
    ''' Selects both the window title and the data source; only 0 to 3 are handled, and any other
    ''' value makes title(v_index) throw in show_data.
    ''' </summary>
    Dim v_index As Integer = 0

    Dim MAX_VISIBLE_ROW_COUNT As Integer = 40
    Dim CHAR_SIZE As Integer = 8
    Dim ROW_HEIGHT As Integer = 16

    ''' <summary>
    ''' Must equal the lengths of header, align_list and clm_size, which each hold five entries.
    ''' </summary>
    Dim N_CLM As Integer = 5

    Dim header() As String = {"番号", "名前", "ID", "ﾌｫｰﾏｯﾄ", "値"}

    Dim align_list() As DataGridViewContentAlignment =
        {
            DataGridViewContentAlignment.MiddleCenter,
            DataGridViewContentAlignment.MiddleLeft,
            DataGridViewContentAlignment.MiddleRight,
            DataGridViewContentAlignment.MiddleCenter,
            DataGridViewContentAlignment.MiddleLeft
        }

    Dim clm_size() As Integer = {5, 28, 6, 6, 48}

    Const CLM_NAME As Integer = 1
    Const CLM_ID As Integer = 2
    Const CLM_FMT As Integer = 3
    Const CLM_VAL As Integer = 4

    Dim id_list() As UInteger
    Dim name_list() As String
    Dim v_count As Integer = 0

    Dim class_dgv As New DshDgvLib.DshDgv

    Dim title() As String = {
        "EC - 装置定数一覧表",
        "SV - 装置状態変数一覧表",
        "DVVAL - 装置データ変数一覧表",
        "V  - 装置変数"
    }

    Sub New(caller As Form, f_dgv As Form, dgv As DataGridView, v_index As Integer)
        Me.caller = caller
        Me.f_dgv = f_dgv
        Me.dgv = dgv
        Me.v_index = v_index
    End Sub

    Sub show_data()
        f_dgv.Text = title(v_index)
        get_v_list()
        Dim data_count As Integer = v_count
        ' With no ids the grid still gets one row, so disp_data has a cell for its "---"
        ' placeholder.
        If v_count <= 0 Then
            data_count = 1
        End If
        class_dgv.InitSet(dgv, N_CLM, data_count, CHAR_SIZE, ROW_HEIGHT, MAX_VISIBLE_ROW_COUNT)
        class_dgv.SetHeaderColumnSize(clm_size, header)
        class_dgv.SetColumnAlignment(align_list)
        class_dgv.SetColumnHeaderBackColor(formDgv.CLM_HEADER_BACK_COLOR)
        class_dgv.SetColor(Color.White, Color.Black)
        class_dgv.Draw()
        disp_data()
        adjust_form_size()
        class_dgv.SetColumnColor(0, formDgv.CLM0_BACK_COLOR, Color.Black)
    End Sub

    Private Sub disp_data()
        If v_count = 0 Then
            class_dgv.PutCellData(0, 0, "---")
            Return
        End If
        Dim tv_info As CYVADOR.TV_INFO = Nothing
        Dim dst(N_CLM - 1) As String
        For i As Integer = 0 To v_count - 1
            ' Each TV_INFO is built from one id, read into the row array and disposed before the
            ' next, so dst is reused for every row.
            tv_info = New CYVADOR.TV_INFO(id_list(i))
            dst(0) = (i + 1).ToString
            dst(CLM_NAME) = tv_info.name
            dst(CLM_ID) = tv_info.vid.ToString
            dst(CLM_FMT) = CYVADOR.HSMS.get_ic_name(tv_info.format)
            ' The value is rendered according to its SECS format; for example, a u2 value reads as
            ' an unsigned 16-bit number.
            dst(CLM_VAL) = class_dsh_lib.ptr_to_string_by_format(tv_info.value, tv_info.format)
            class_dgv.PutRowData(i, dst)
            tv_info.Dispose()
        Next
    End Sub

    Private Sub adjust_form_size()
        class_dgv.AdjustFormSize(f_dgv, 2, 0, True, False)
    End Sub

    ''' <summary>
    ''' Returns the count and fills id_list and name_list from the chosen source; a count of 0 or
    ''' less leaves both arrays as they were.
    ''' </summary>
    Private Function get_v_list() As Integer
        Select Case v_index
            Case 0
                v_count = CYVADOR.EngAPI.M_EC.id_count
                If v_count > 0 Then
                    ReDim id_list(v_count - 1)
                    ReDim name_list(v_count - 1)
                    CYVADOR.EngAPI.M_EC.get_id_name_list(id_list, name_list, v_count)
                End If

            Case 1
                v_count = CYVADOR.EngAPI.M_SV.id_count
                If v_count > 0 Then
                    ReDim id_list(v_count - 1)
                    ReDim name_list(v_count - 1)
                    CYVADOR.EngAPI.M_SV.get_id_name_list(id_list, name_list, v_count)
                End If

            Case 2
                v_count = CYVADOR.EngAPI.M_DV.id_count
                If v_count > 0 Then
                    ReDim id_list(v_count - 1)
                    ReDim name_list(v_count - 1)
                    CYVADOR.EngAPI.M_DV.get_id_name_list(id_list, name_list, v_count)
                End If

            Case 3
                v_count = CYVADOR.class_V.id_count
                If v_count > 0 Then
                    ReDim id_list(v_count - 1)
                    ReDim name_list(v_count - 1)
                    CYVADOR.class_V.get_id_name_list(id_list, name_list, v_count)
                End If

        End Select
        Return v_count
    End Function

    Sub refresh_dgv()
        class_dgv.ClearAllData()
        disp_data()
    End Sub

End Class
