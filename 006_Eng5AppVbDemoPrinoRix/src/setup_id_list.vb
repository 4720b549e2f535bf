' Fills DshIdList objects with the alarm IDs or collection event IDs and their names taken from
' EngAPI, and copies a list's names into a ComboBox. A setup function is run first to populate the
' list, and setup_cb_items then shows that list's names in the box.
Imports CYVADOR

Class setup_id_list

    ' ===============================================================
    ' setup_al_list
    '
    ' リストに アラームIDをセットする
    ' ===============================================================
    Public Shared Function setup_al_list(id_list As DshIdList) As Integer

        ' Resetting to empty first means that a count of zero or less returns 0 with a cleared
        ' list, not with stale entries.
        id_list.init_list(0, 0, 0)

        Dim id_count As Integer = EngAPI.M_AL.id_count
        If id_count <= 0 Then Return 0

        id_list.init_list(id_count, 0, id_count)
        EngAPI.M_AL.get_id_name_list(id_list.id_list, id_list.name_list, id_count)
        Return id_list.get_id_count
    End Function

    ' ===============================================================
    ' setup_ce_list
    '
    ' リストに CE IDをセットする
    ' ===============================================================
    Public Shared Function setup_ce_list(id_list As DshIdList) As Integer

        id_list.init_list(0, 0, 0)

        Dim id_count As Integer = EngAPI.M_CE.id_count
        If id_count <= 0 Then Return 0

        id_list.init_list(id_count, 0, id_count)
        EngAPI.M_CE.get_id_name_list(id_list.id_list, id_list.name_list, id_count)
        Return id_list.get_id_count
    End Function


    Public Shared Sub setup_cb_items(cb As System.Windows.Forms.ComboBox,
                                     list As DshIdList)
        cb.Items.Clear()

        If list.get_id_count > 0 Then
            For i As Integer = 0 To list.get_id_count - 1
                cb.Items.Add(list.get_name(i))
            Next
            ' Selecting index 0 shows the first name; an empty list gets placeholder text instead,
            ' because there is no item to select.
            cb.SelectedIndex = 0
        Else
            cb.Text = "(----)"

        End If

    End Sub

End Class
