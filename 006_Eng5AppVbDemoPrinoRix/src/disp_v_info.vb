''' <summary>
''' Writes variable and SECS reply details to DshLog, one line per field, each ending with a line
''' feed. The four class displays log the name, format and size, then the value, nominal, max and
''' min rendered through class_dsh_lib.ptr_to_string_by_format. For list-format (HSMS.L) variables
''' they go on to expand the linked VIDs. List expansion is recursive: each level adds two spaces to
''' a six-space indent, and a nested list shows its linked count instead of a value. Every TV_INFO
''' built for a VID is disposed before the next one is created. Setting SKIP_LIST_VID to 1 turns off
''' disp_linked_var.
''' </summary>
Class disp_v_info

  Private Shared SKIP_LIST_VID As Integer = 0
  Private Shared Sub OutLog(ByVal str As String)
    DshLog.log(str + ControlChars.Lf)
  End Sub

  '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
  ''' <summary> Display ECID Information </summary>
  Public Shared Sub disp_class_EC(ByVal info As CYVADOR.TV_INFO)
    OutLog("----- class_EC Class Information -----")
    OutLog("    vname = " + info.name)
    OutLog("    fmt   = " + CYVADOR.HSMS.get_ic_name(info.format))
    OutLog("    size  = " + info.asize.ToString())

    Dim str As String = class_dsh_lib.ptr_to_string_by_format(info.value, info.format, info.asize)
    OutLog("    value = " + str)
    str = class_dsh_lib.ptr_to_string_by_format(info.nominal, info.format, info.asize)
    OutLog("    nominal " + str)
    str = class_dsh_lib.ptr_to_string_by_format(info.max, info.format, info.asize)
    OutLog("    max   = " + str)
    str = class_dsh_lib.ptr_to_string_by_format(info.min, info.format, info.asize)
    OutLog("    min   = " + str)
    OutLog("    units = " + info.units)
    OutLog("")

    If info.format = CYVADOR.HSMS.L Then
      disp_linked_var(info.link_v_count, info.link_vid_list, 0)
    End If
  End Sub

  ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
  ''' <summary> dispaly SVID Information </summary>
  Public Shared Sub disp_class_SV(ByVal info As CYVADOR.TV_INFO)
    OutLog("----- class_SV Class Information -----")
    OutLog("    vname = " + info.name)
    OutLog("    fmt   = " + CYVADOR.HSMS.get_ic_name(info.format))
    OutLog("    size  = " + info.asize.ToString())

    Dim str As String = class_dsh_lib.ptr_to_string_by_format(info.value, info.format, info.asize)
    OutLog("    value = " + str)
    str = class_dsh_lib.ptr_to_string_by_format(info.nominal, info.format, info.asize)
    OutLog("    nominal " + str)
    str = class_dsh_lib.ptr_to_string_by_format(info.max, info.format, info.asize)
    OutLog("    max   = " + str)
    str = class_dsh_lib.ptr_to_string_by_format(info.min, info.format, info.asize)
    OutLog("    min   = " + str)
    OutLog("    units = " + info.units)
    OutLog("")

    If info.format = CYVADOR.HSMS.L Then
      disp_linked_var(info.link_v_count, info.link_vid_list, 0)
    End If
  End Sub

  ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
  ''' <summary> dispaly DVID Information </summary>
  Public Shared Sub disp_class_DV(ByVal info As CYVADOR.TV_INFO)
    OutLog("----- class_DV Class Information -----")
    OutLog("    vname = " + info.name)
    OutLog("    fmt   = " + CYVADOR.HSMS.get_ic_name(info.format))
    OutLog("    size  = " + info.asize.ToString())

    Dim str As String = class_dsh_lib.ptr_to_string_by_format(info.value, info.format, info.asize)
    OutLog("    value = " + str)
    str = class_dsh_lib.ptr_to_string_by_format(info.nominal, info.format, info.asize)
    OutLog("    nominal " + str)
    str = class_dsh_lib.ptr_to_string_by_format(info.max, info.format, info.asize)
    OutLog("    max   = " + str)
    str = class_dsh_lib.ptr_to_string_by_format(info.min, info.format, info.asize)
    OutLog("    min   = " + str)
    OutLog("    units = " + info.units)
    OutLog("")

    If info.format = CYVADOR.HSMS.L Then
      disp_linked_var(info.link_v_count, info.link_vid_list, 0)
    End If
  End Sub

  '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
  ''' <summary> Display VID Information </summary>
  Public Shared Sub disp_class_V(ByVal info As CYVADOR.TV_INFO)
    OutLog("----- class_V Class Information -----")
    OutLog("    vname = " + info.name)
    OutLog("    fmt   = " + CYVADOR.HSMS.get_ic_name(info.format))
    OutLog("    size  = " + info.asize.ToString())

    Dim str As String = class_dsh_lib.ptr_to_string_by_format(info.value, info.format, info.asize)
    OutLog("    value = " + str)
    str = class_dsh_lib.ptr_to_string_by_format(info.nominal, info.format, info.asize)
    OutLog("    nominal " + str)
    str = class_dsh_lib.ptr_to_string_by_format(info.max, info.format, info.asize)
    OutLog("    max   = " + str)
    str = class_dsh_lib.ptr_to_string_by_format(info.min, info.format, info.asize)
    OutLog("    min   = " + str)
    OutLog("    units = " + info.units)
    OutLog("")

    If info.format = CYVADOR.HSMS.L Then
      disp_linked_var(info.link_v_count, info.link_vid_list, 0)
    End If
  End Sub

  ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
  ''' <summary>  Read TV_VALUE_LIST information of SECS message  </summary>
  Public Shared Sub disp_TV_VALUE_LIST(ByVal title As String, ByRef rsp_info As CYVADOR.TV_VALUE_LIST)
    OutLog(title)
    OutLog("    vid count = " + rsp_info.count.ToString)

    If (rsp_info.count > 0) Then
      For n As Integer = 0 To rsp_info.count - 1
        OutLog("      " + n.ToString + ". id = " + rsp_info.list(n).vid.ToString)
        OutLog("         format = " + rsp_info.list(n).format.ToString)
        OutLog("         size   = " + rsp_info.list(n).size.ToString)

        Dim str As String = class_dsh_lib.ptr_to_string_by_format(rsp_info.list(n).value, rsp_info.list(n).format, rsp_info.list(n).size)
        OutLog("         v value= " + str)
        If (rsp_info.list(n).format = CYVADOR.HSMS.L) Then
          disp_L_list_value(rsp_info.list(n), 1)
        End If
      Next
    End If
  End Sub

  Public Shared Sub disp_L_list_value(ByVal vinfo As CYVADOR.TV_VALUE, ByVal lvl As Integer)
    Dim spc As String = "      "
    Dim n_vid As CYVADOR.TV_VALUE
    Dim DshVi As CYVADOR.TV_INFO
    Dim msg As String

    For s As Integer = lvl To 1 Step -1
      spc = spc + "  "
    Next

    With vinfo.V_L_list
      For n As Integer = 0 To .count - 1
        n_vid = New CYVADOR.TV_VALUE
        n_vid = .list(n)

        DshVi = New CYVADOR.TV_INFO(n_vid.vid)
        If (n_vid.format = CYVADOR.HSMS.L) Then
          msg = DshVi.link_v_count.ToString
        Else
          msg = class_dsh_lib.ptr_to_string_by_format(n_vid.value, n_vid.format, n_vid.size)
        End If
        OutLog(spc + n.ToString + ". vid = " + n_vid.vid.ToString + "  " + DshVi.name)
        OutLog(spc + "         value = " + msg)
        If (n_vid.format = CYVADOR.HSMS.L) Then
          disp_L_list_value(n_vid, lvl + 1)
        End If
        DshVi.Dispose()
      Next
    End With
  End Sub

  ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
  ''' <summary>  Input TV_VALUE formatted arguement and display it  </summary>
  Public Shared Sub disp_TV_VALUE(ByVal info As CYVADOR.TV_VALUE)
    OutLog("----- TV_VALUE Class -----")
    OutLog("         id     = " + info.vid.ToString)
    OutLog("         format = " + info.format.ToString)
    OutLog("         size   = " + info.size.ToString)

    Dim str As String = class_dsh_lib.ptr_to_string_by_format(info.value, info.format, info.size)
    OutLog("         v value= " + str)
    OutLog("")
  End Sub

  ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
  ''' <summary>  Read S2F30 TEC_NAME_LIST information of SECS message  </summary>
  Public Shared Sub disp_TEC_NAME_LIST(ByVal rsp_info As CYVADOR.TEC_NAME_LIST)
    OutLog("----- S2F30 TEC_NAME_LIST -----")
    OutLog("    vid count = " + rsp_info.count.ToString)
    If (rsp_info.count > 0) Then
      For n As Integer = 0 To rsp_info.count - 1
        OutLog("      " + n.ToString + ". id     = " + rsp_info.name_list(n).ecid.ToString)
        OutLog("         name   = " + rsp_info.name_list(n).name)
        OutLog("         format = " + rsp_info.name_list(n).format.ToString)
        OutLog("         size   = " + rsp_info.name_list(n).asize.ToString)

        With rsp_info.name_list(n)
          Dim str As String = class_dsh_lib.ptr_to_string_by_format(.ecmin, .format, .asize)
          OutLog("         min_val= " + str)
          str = class_dsh_lib.ptr_to_string_by_format(.ecmax, .format, .asize)
          OutLog("         max_val= " + str)
          str = class_dsh_lib.ptr_to_string_by_format(.nominal, .format, .asize)
          OutLog("         default= " + str)
          OutLog("         units  = " + .units)
        End With
      Next
    End If
  End Sub

  ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
  ''' <summary>  Read S1F12 TSV_NAME_LIST information of SECS message  </summary>
  Public Shared Sub disp_TSV_NAME_LIST(ByVal rsp_info As CYVADOR.TSV_NAME_LIST)
    OutLog("----- S1F12 TSV_NAME_LIST -----")
    OutLog("    vid count = " + rsp_info.count.ToString)
    If (rsp_info.count > 0) Then
      For n As Integer = 0 To rsp_info.count - 1
        OutLog("      " + n.ToString + ". id     = " + rsp_info.name_list(n).svid.ToString)
        OutLog("         name   = " + rsp_info.name_list(n).name)
        OutLog("         units  = " + rsp_info.name_list(n).units)
      Next
    End If
  End Sub

  ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
  Public Shared Sub disp_linked_var(ByVal v_count As Integer, ByVal v_list() As UInteger, ByVal lvl As Integer)
    Dim DshVi As CYVADOR.TV_INFO
    Dim msg As String
    Dim spc As String = "      "

    If (SKIP_LIST_VID = 1) Then
      Return
    End If
    For s As Integer = lvl To 1 Step -1
      spc = spc + "  "
    Next

    For n As Integer = 0 To v_count - 1
      DshVi = New CYVADOR.TV_INFO(v_list(n))
      If (DshVi.format = CYVADOR.HSMS.L) Then
        msg = DshVi.link_v_count.ToString
      Else
        msg = class_dsh_lib.ptr_to_string_by_format(DshVi.value, DshVi.format, DshVi.asize)
      End If
      OutLog(spc + n.ToString + ". vid = " + DshVi.vid.ToString + "  " + DshVi.name)
      OutLog(spc + "         value = " + msg)
      If (DshVi.format = CYVADOR.HSMS.L) Then
        disp_linked_var(DshVi.link_v_count, DshVi.link_vid_list, lvl + 1)
      End If
      DshVi.Dispose()
    Next
  End Sub
End Class
