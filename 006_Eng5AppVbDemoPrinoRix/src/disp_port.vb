''' <summary>
''' Logs port, port-group, access-mode and error records through DshLog. Each method prints a header
''' and the scalar fields, then loops over the record's count to print one indented block per list
''' item, and ends with a blank line. Parameter values are raw data formatted by
''' class_dsh_lib.ptr_to_string_by_format using each item's own format and size.
''' </summary>
Friend Class disp_port
    Private Shared Sub OutLog(str As String)
        ' A line feed Chr(10) is appended to every line before it is passed to DshLog.
        DshLog.log(str & Chr(10))
    End Sub

    Shared Sub disp_TPORT_INFO(info As CYVADOR.TPORT_INFO)

        OutLog("----- TPORT_INFO Class -----")
        OutLog("    action     = " & info.action)
        OutLog("    port       = " & info.port.ToString())
        ' The count is copied once into c and used as the loop bound. A count of zero prints only
        ' the header, the count line and a blank line.
        Dim c As Integer = info.count
        OutLog("    para count = " & c.ToString())

        Dim fstr As String
        Dim b As Integer
        For b = 0 To c - 1
            OutLog("      " & b.ToString() & ". para name = " & info.list(b).name)
            fstr = class_dsh_lib.ptr_to_string_by_format(info.list(b).value, info.list(b).format, info.list(b).size)
            OutLog("         para val  = " & fstr)
        Next
        OutLog("")
    End Sub
    ''' <summary>
    ''' Matches disp_TPORT_INFO, except that a group name replaces the port number.
    ''' </summary>
    Shared Sub disp_TPORTG_INFO(info As CYVADOR.TPORTG_INFO)

        OutLog("----- TPORTG_INFO Class -----")
        OutLog("    action     = " & info.action)
        OutLog("    group name = " & info.name)
        Dim c As Integer = info.count
        OutLog("    para count = " & c.ToString())

        Dim fstr As String
        Dim b As Integer
        For b = 0 To c - 1
            OutLog("      " & b.ToString() & ". para name = " & info.list(b).name)
            fstr = class_dsh_lib.ptr_to_string_by_format(info.list(b).value, info.list(b).format, info.list(b).size)
            OutLog("         para val  = " & fstr)
        Next
        OutLog("")
    End Sub
    ''' <summary>
    ''' Lists the port numbers affected by one access mode, one per line.
    ''' </summary>
    Shared Sub disp_TACCESS_INFO(info As CYVADOR.TACCESS_INFO)

        OutLog("----- TACCESS_INFO Class -----")
        OutLog("    mode       = " & info.mode.ToString())

        Dim c As Integer = info.count
        OutLog("    port count = " & c.ToString())

        For b As Integer = 0 To c - 1
            OutLog("      " & b.ToString() & ". port = " & info.list(b).ToString())
        Next
        OutLog("")
    End Sub

    ''' <summary>
    ''' Prints the caack code and then each error's code and text.
    ''' </summary>
    Shared Sub disp_TCACT_ERR_INFO(info As CYVADOR.TCACT_ERR_INFO)

        OutLog("----- TCACT_ERR_INFO Class -----")
        OutLog("    caack    = " & info.caack.ToString())
        Dim c As Integer = info.err_count
        OutLog("    err count= " & c.ToString())
        For b As Integer = 0 To c - 1
            OutLog("      " & b.ToString() & ". errcode = " & info.err_list(b).errcode.ToString())
            OutLog("         errtext = " & info.err_list(b).errtext)
        Next
        OutLog("")
    End Sub

    ''' <summary>
    ''' Like disp_TCACT_ERR_INFO, but each error also names the port it belongs to.
    ''' </summary>
    Shared Sub disp_TACCESS_ERR_INFO(info As CYVADOR.TACCESS_ERR_INFO)

        OutLog("----- TACCESS_ERR_INFO Class -----")
        OutLog("    caack    = " & info.caack.ToString())
        Dim c As Integer = info.err_count
        OutLog("    err count= " & c.ToString())

        For b As Integer = 0 To c - 1
            OutLog("      " & b.ToString() & ". port    = " & info.err_list(b).port.ToString())
            OutLog("         errcode = " & info.err_list(b).errcode.ToString())
            OutLog("         errtext = " & info.err_list(b).errtext)
        Next
        OutLog("")
    End Sub

End Class
