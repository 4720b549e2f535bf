' Dispatches incoming S6F11 event reports by their CEID and copies the variables they carry into
' the application's state. S6F11_Process first sorts the event into a trigger code using the
' WP_MSG scans, then runs the branch for that CEID. Most branches call RP_LoadPortProc, which
' reads a fixed set of load-port variables into DshWpInfo. The variable search runs through three
' nested levels: scan_ce_link walks an event's reports, scan_rp_link walks a report's variables,
' and scan_set_v recurses into list variables. The shared trig_request holds the trigger code for
' the current event and is what S6F11_Process returns.
Imports System.Runtime.InteropServices
Imports CYVADOR


Class CE_proc
    '******************************
    ' CEイベントの事前処理を行うためのメソッド群です．
    '******************************

    '******************************
    ' プライベート定数の定義
    '******************************
    Const PT_1 = 1
    Const PT_2 = 2
    '******************************
    ' プライベート変数の定義
    '******************************
    Private Shared trig_request As Integer = 0

    '==================================================
    '==================================================
    Private Shared Sub OutLog(ByVal str As String)
        ' A line feed is appended so that each message ends its own line in DshLog.
        DshLog.log((str + ControlChars.Lf))
    End Sub


    '******************************
    ' Wafer Processing System ロードポート関連CE処理プロシージャー
    '******************************
    Public Shared Function S6F11_Process(ByRef info As TCE_CONTENT) As Integer
        Dim rc As Integer
        Dim ce_class As CYVADOR.TCE_INFO
        Dim vid As UInteger
        If (info.ceid = 15799) Then
            Dim t As UInteger = info.ceid
        End If
        trig_request = 0
        ' The scans run in load, process, unload order and only the first hit counts, so a CEID
        ' that both the load and unload scans accept yields 1.
        If WP_MSG.scan_ce_for_load(info.ceid) = 1 Then
            trig_request = 1
        ElseIf WP_MSG.scan_ce_for_proc(info.ceid) = 1 Then
            trig_request = 2
        ElseIf WP_MSG.scan_ce_for_unload(info.ceid) = 1 Then
            trig_request = 3
        End If
        ce_class = EngAPI.M_CE.get_TCE_INFO(info.ceid)
        Dim cls_name As String
        Dim carid As String
        Dim cinfo As TCAR_INFO
        ' CEIDs with empty branches, and CEIDs not listed at all, get no further work, but the
        ' caller still receives the trigger code set above.
        Select Case info.ceid
            Case 2, 999
            Case 100
                vid = 8194
                ' Looks for VID 8194 anywhere in the event's reports and stores the value it
                ' carries; nothing is done with the result.
                rc = scan_ce_link(info, vid)
                If rc = 0 Then

                End If
            Case 200, 201
            Case 2200
                vid = 256
                rc = scan_ce_link(info, vid)
                If rc = 0 Then

                End If

            Case 2201, 2202, 15600
            Case 15792
                ' RP_LoadPortProc returns -1 when any one of its seven VIDs is missing from the
                ' event, so this log line can appear even when the other values were stored.
                rc = RP_LoadPortProc(info)
                If rc <> 0 Then
                    OutLog("  ????????????? RpPortProc() ei=" + rc.ToString())
                End If
            Case 15793
                rc = RP_LoadPortProc(info)
            Case 15794

                rc = RP_LoadPortProc(info)
                If rc <> 0 Then
                    OutLog("**** CE_LoadWaitingForHost Rp_LoadPortProc() error ei=" + rc.ToString())
                Else
                    ' Here the carrier ID from VID 8201 is read only if every load-port VID was
                    ' found and the event has a trigger code; the 15795 branch below reads it
                    ' whatever RP_LoadPortProc returned.
                    If trig_request <> 0 Then
                        cls_name = ""
                        rc = class_V.get_value(8201, cls_name)
                        DshWpInfo.set_carid(cls_name)
                    End If
                End If

            Case 15795

                rc = RP_LoadPortProc(info)
                If trig_request <> 0 Then
                    cls_name = ""
                    rc = class_V.get_value(8201, cls_name)
                    DshWpInfo.set_carid(cls_name)
                    If trig_request <> 0 Then
                        cinfo = New TCAR_INFO(cls_name)
                    End If
                End If

            Case 15796

                rc = RP_LoadPortProc(info)
                If trig_request <> 0 Then
                    If rc = 0 Then
                    End If
                End If
            Case 15799, 15800, 15797, 15798, 15801, 15808, 15809, 15810, 15811, 15812, 15813, 15814, 15815, 15816, 15817, 15824, 15825, 15826, 15827, 15828, 15829, 15856, 15857, 15858, 15859

            Case 15861
        End Select
        ' The result is the trigger code, not rc, so link or lookup failures reach the caller only
        ' through the log lines in the 15792 and 15794 branches.
        Return trig_request

    End Function


    '*****************************************************
    '　CEに関連付けられたVIDを設定する	
    '		引数	info : TCE_CONTENT 構造体
    '				vid:   対象VID
    '		戻り値 0 〜	正常終了
    '				-1	見つからなかった
    '*****************************************************
    Private Shared Function scan_ce_link(ByRef info As TCE_CONTENT, ByVal vid As UInteger) As Integer
        Dim cnt As Integer
        Dim rc As Integer
        If (info.rp_count = 0) Then

            Return -1
        End If
        For cnt = 0 To info.rp_count - 1
            rc = scan_rp_link(info.rp_list(cnt), vid)
            If rc = 0 Then
                Return 0
            End If
        Next cnt
        Return -1
    End Function
    ''' <summary>
    ''' Does the same search over one report's variables, passing each variable to scan_set_v in
    ''' order.
    ''' </summary>
    Private Shared Function scan_rp_link(ByRef rinfo As TRP_CONTENT, ByVal vid As UInteger) As Integer
        Dim cnt As Integer
        Dim rc As Integer
        If (rinfo.v_count = 0) Then

            Return -1
        End If
        For cnt = 0 To rinfo.v_count - 1
            rc = scan_set_v(rinfo.v_list(cnt), vid)
            If rc = 0 Then
                Return 0
            End If
        Next cnt
        Return -1
    End Function


    '*****************************************************
    '	VIDを割り当てる	(Recirsive Call)
    '		引数	vinfo : TV_CONTENT 構造体
    '				vid:    対象VID
    '		戻り値 0 〜	正常終了
    '				-1	見つからなかった
    '*****************************************************
    Private Shared Function scan_set_v(ByVal vinfo As TV_CONTENT, ByVal vid As UInteger) As Integer
        Dim i As Integer
        Dim s As Integer
        Dim ptr_list As IntPtr()
        If (vinfo.vid = vid) Then
            Dim rc As Integer = class_V.set_value(vid, vinfo.value)
            Return rc
        End If
        'Set Value is Listtype
        If (vinfo.format = HSMS.ICODE_L) Then
            s = vinfo.size
            ' An empty list holds no match, so the search goes on with the next variable.
            If (s = 0) Then
                Return -1
            End If
            ' For a list, value points to an unmanaged array of s element pointers. With size 3,
            ' the three pointers are copied into ptr_list(0..2). Each pointer is then marshalled
            ' into the matching link_list entry before the search recurses into it.
            ReDim ptr_list(s - 1)
            Marshal.Copy(vinfo.value, ptr_list, 0, s)
            For i = 0 To s - 1
                Dim cv As TV_CONTENT = vinfo.link_list(i)
                Marshal.PtrToStructure(ptr_list(i), cv)
                Dim rc As Integer = scan_set_v(cv, vid)
                If rc = 0 Then
                    Return 0
                End If
            Next i
        End If
        Return -1
    End Function



    '******************************
    ' Wafer Processing System ロードポート関連CE処理ルーチン
    '******************************
    Private Shared Function RP_LoadPortProc(ByRef info As TCE_CONTENT) As Integer
        Dim rc As Integer
        Dim ei As Integer = 0
        Dim vinfo As New TV_INFO()
        Dim vid As UInteger
        ' Load Port Transfer Status
        vid = &H2007
        rc = scan_ce_link(info, vid)
        If rc = 0 Then
            EngAPI.M_SV.get(vid, vinfo)
            DshWpInfo.v_transfer_status = class_dsh_lib.IntPtr_to_int_by_format(vinfo.value, vinfo.format)
            ' The one vinfo is reused for every read. It is cleared after each use and disposed
            ' once, after the last read.
            vinfo.clear()
        Else
            ei = -1
        End If
        ' Loadport Information
        vid = &H2008
        rc = scan_ce_link(info, vid)
        If rc = 0 Then
            EngAPI.M_SV.get(vid, vinfo)
            Dim lp As Integer = class_dsh_lib.IntPtr_to_int_by_format(vinfo.value, vinfo.format)
            DshWpInfo.set_port(lp)
            vinfo.clear()
        Else
            ei = -1
        End If
        'ロードキャリアID
        vid = &H2009
        rc = scan_ce_link(info, vid)
        If rc = 0 Then
            EngAPI.M_SV.get(vid, vinfo)
            OutLog("  S6F11 SV_LoadCarId = " + Marshal.PtrToStringAnsi(vinfo.value))
            DshWpInfo.v_carid = Marshal.PtrToStringAnsi(vinfo.value)
            vinfo.clear()
        Else
            ei = -1
        End If
        ' Load Carrierr ID Status
        vid = &H200A
        rc = scan_ce_link(info, vid)
        If rc = 0 Then
            EngAPI.M_SV.get(vid, vinfo)
            DshWpInfo.v_load_carid_status = class_dsh_lib.IntPtr_to_int_by_format(vinfo.value, vinfo.format)
            vinfo.clear()
        Else
            ei = -1
        End If
        ' SlotMap Status
        vid = &H200B
        rc = scan_ce_link(info, vid)
        If rc = 0 Then
            EngAPI.M_SV.get(vid, vinfo)
            DshWpInfo.v_slotmap_status = class_dsh_lib.IntPtr_to_int_by_format(vinfo.value, vinfo.format)
            vinfo.clear()
        Else
            ei = -1
        End If
        ' Associateon State
        vid = &H200C
        rc = scan_ce_link(info, vid)
        If rc = 0 Then
            EngAPI.M_SV.get(vid, vinfo)
            DshWpInfo.v_association_status = class_dsh_lib.IntPtr_to_int_by_format(vinfo.value, vinfo.format)
            vinfo.clear()
        Else
            ei = -1
        End If
        ' Accessing State
        vid = &H200D
        rc = scan_ce_link(info, vid)
        If rc = 0 Then
            EngAPI.M_SV.get(vid, vinfo)
            DshWpInfo.v_access_status = class_dsh_lib.IntPtr_to_int_by_format(vinfo.value, vinfo.format)
            vinfo.clear()
        Else
            ei = -1
        End If
        vinfo.Dispose()
        Return ei
    End Function


End Class
