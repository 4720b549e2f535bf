' Holds process-wide shared state for a simulated host workflow: control-job step constants, SECS
' message codes, the current carrier, recipe and job identifiers, and a state value for each
' worker and the monitor. send_wp_msg packs a code and its parameters into an unmanaged block and
' puts the pointer on the load, process or unload worker's queue, then wakes that worker.
' wp_func.wait_msg reads the block back and frees it. The shared getters and setters hold values
' that the workers and the monitor form read and write between messages. setup_job_info asks the
' engine for jobs and caches the count it gets.
Imports ElriVan

Public Class DshWpInfo
  '********************************************************************************
  ' DSH defined the WP status in Control job scope, as per CYVADOR.VID_ECID.Ver_Rev
  ' variables excerpt from document
  '*******************************************************************************
  '-------------------------------------
  ' Control Job status value of V_CTLJOB_STATE (V9:DVVal46)
  '-------------------------------------
  Public Const SOPE_INACTIVE As Integer = -1
  ''' <summary>
  ''' The idle values 100 to 102 sit apart from the step sequence 0 to 19. Some names share a value:
  ''' SOPE_PROC_IDLE and SOPE_WAIT_FOR_RCP are both 101, and SOPE_PROC_END and SOPE_PRJ_COMPLETE are
  ''' both 14. A state compared by value therefore cannot tell these pairs apart.
  ''' </summary>
  Public Const SOPE_LOAD_IDLE As Integer = 100
  Public Const SOPE_PROC_IDLE As Integer = 101
  Public Const SOPE_UNLOAD_IDLE As Integer = 102
  Public Const SOPE_IDLE As Integer = 0
  Public Const SOPE_LOAD_START As Integer = 1
  Public Const SOPE_LOAD_END As Integer = 2
  Public Const SOPE_READ_CARID As Integer = 3
  Public Const SOPE_PORT_ASSOCIATED As Integer = 4
  Public Const SOPE_ID_VERIFY_END As Integer = 5
  Public Const SOPE_OPEN_FOUP As Integer = 6
  Public Const SOPE_READ_SLOTMAP As Integer = 7
  Public Const SOPE_SLOTMAP_VERIFY_END As Integer = 8
  Public Const SOPE_WAIT_FOR_RCP As Integer = 101
  Public Const SOPE_PPID_READY As Integer = 9
  Public Const SOPE_WAIT_FOR_PRJ As Integer = 9
  Public Const SOPE_PRJ_READY As Integer = 10
  Public Const SOPE_WAIT_FOR_CJ As Integer = 10
  Public Const SOPE_CJ_READY As Integer = 11
  Public Const SOPE_WAIT_FOR_PROC_START As Integer = 12
  Public Const SOPE_WAIT_FOR_PROC_END As Integer = 13
  Public Const SOPE_PROC_END As Integer = 14
  Public Const SOPE_PRJ_COMPLETE As Integer = 14
  Public Const SOPE_CJ_COMPLETE As Integer = 15
  Public Const SOPE_WAIT_FOR_CJ_DELETE As Integer = 16
  Public Const SOPE_CLOSE_FOUP As Integer = 17
  Public Const SOPE_UNLOAD_START As Integer = 18
  Public Const SOPE_UNLOAD_END As Integer = 19

  ''' <summary>
  ''' The ATTR values choose which worker's queue send_wp_msg delivers to.
  ''' </summary>
  Public Const ATTR_LOAD As Integer = 1
  Public Const ATTR_PROC As Integer = 2
  Public Const ATTR_UNLOAD As Integer = 3
  ' The message handlers' names for the workers, the states in which a worker waits for a host
  ' message and the code it waits for: the load worker waits for S3F17 (785) in states 4 and 8,
  ' the process worker for S16F11 (4107) in state 9. The monitor window takes control and access
  ' mode changes as wm_msg.WM_control and WM_access.
  Public Const WPTYPE_LOAD As Integer = ATTR_LOAD
  Public Const WPTYPE_PROC As Integer = ATTR_PROC
  Public Const WPST_LOAD_LOADING As Integer = 4
  Public Const WPST_LOAD_UNLOADING As Integer = 8
  Public Const LOADWP_ACTION_REQ_END As Integer = 785
  Public Const WPST_PROC_RDY As Integer = 9
  Public Const WPST_PROC_STARTING As Integer = 9
  Public Const PROCWP_START As Integer = 4107
  Public Const WM_SET_CTLMODE As Integer = wm_msg.WM_control
  Public Const WM_SET_ACCESSMODE As Integer = wm_msg.WM_access

  '------------------------------------------------------------------------------------------------------------
  Public Shared wp_load As WpLoad
  Public Shared wp_proc As WpProc
  Public Shared wp_unload As WpUnload
  Public Shared wp_monitor As formMonitor

  ''' <summary>
  ''' wp_complete_count is only changed by bump_wp_count, which adds one. Nothing in this class
  ''' resets it.
  ''' </summary>
  Public Shared wp_complete_count As Integer
  ''' <summary>
  ''' Holds 0 or 1; set_end_reservation sets it and reset_end_reservation clears it.
  ''' </summary>
  Public Shared wp_end_reservation As Integer

  Private Shared control_mode As Integer
  Private Shared access_mode As Integer

  ' load
  Public Shared v_transfer_status As Integer
  Public Shared v_portid As Integer
  Public Shared v_carid As String
  Public Shared v_load_carid_status As Integer
  Public Shared v_slotmap_status As Integer
  Public Shared v_slot_count As Integer
  Public Shared v_subst_count As Integer
  Public Shared v_location As String
  Public Shared v_usage As String
  Public Shared v_association_status As Integer

  'unload
  Public Shared v_access_status As Integer

  'process param
  Public Shared v_rcpid As String
  Public Shared v_prjid As String
  Public Shared v_cjid As String

  ' DVVal installation
  Private Shared load_state As Integer
  Private Shared proc_state As Integer
  Private Shared unload_state As Integer
  Private Shared monitor_state As Integer

  ''' <summary>
  ''' SECS request codes are stream*256+function. For example, S1F15 = 1*256+15 = 271, S3F17 =
  ''' 3*256+17 = 785 and S16F11 = 16*256+11 = 4107. The reply S6F12 (1548) is one above its request
  ''' S6F11 (1547).
  ''' </summary>
  Public Const REQ_MSG_START As Integer = 1
  Public Const REQ_MSG_S1F15 As Integer = 271
  Public Const REQ_MSG_S1F17 As Integer = 273
  Public Const REQ_MSG_S3F17 As Integer = 785
  Public Const REQ_MSG_S3F23 As Integer = 791
  Public Const REQ_MSG_S15F13 As Integer = 3853
  Public Const REQ_MSG_S16F11 As Integer = 4107
  Public Const REQ_MSG_S14F9 As Integer = 3593
  Public Const REQ_MSG_S14F11 As Integer = 3595
  Public Const REQ_MSG_S6F11 As Integer = 1547
  Public Const RSP_MSG_S6F12 As Integer = 1548
  ''' <summary>
  ''' Internal requests start at 32768. This is above 127*256+255 = 32767, the largest code a 7-bit
  ''' SECS stream can produce, so they cannot collide with a SECS code.
  ''' </summary>
  Public Const REQ_LOAD As Integer = 32768
  Public Const REQ_PROC As Integer = 32769
  Public Const REQ_UNLOAD As Integer = 32770
  Public Const REQ_STOP As Integer = 65534
  Public Const REQ_ERR_STOP As Integer = 65535

   ''' <summary>
   ''' The identifier strings start empty, while active_port and eqid start at 1.
   ''' </summary>
   Public Shared carid As String = ""
   Public Shared rcpid As String = ""
   Public Shared prjid As String = ""
   Public Shared cjid As String = ""
   Public Shared usage As String = ""
   Public Shared location As String = ""
   Public Shared active_port As Integer = 1
   Public Shared eqid As Integer = 1
  ''' <summary>
  ''' job_count caches the result of setup_job_info. job_setup_flag records whether that result was
  ''' positive.
  ''' </summary>
  Public Shared job_count As Integer = 0
  Public Shared job_index As Integer = 0
  Private Shared job_setup_flag As Integer = 0

  ''' <summary>
  ''' wp_monitor must be assigned before this is called; otherwise reading Handle raises
  ''' NullReferenceException.
  ''' </summary>
  Public Shared Function get_monitor_handle() As IntPtr
    Return wp_monitor.Handle
  End Function
  Public Shared Sub bump_wp_count()
  wp_complete_count = wp_complete_count + 1
  End Sub
  Public Shared Function get_wp_count() As Integer
    Return wp_complete_count
  End Function

  Public Shared Sub set_carid(ByVal cid As String)
    carid = cid
  End Sub
  Public Shared Function get_carid() As String
    Return carid
  End Function
  Public Shared Sub set_rcpid(ByVal rid As String)
    rcpid = rid
  End Sub
  Public Shared Function get_rcpid() As String
    Return rcpid
  End Function
  Public Shared Sub set_prjid(ByVal pid As String)
    prjid = pid
  End Sub
  Public Shared Function get_prjid() As String
    Return prjid
  End Function
  Public Shared Sub set_cjid(ByVal cid As String)
    cjid = cid
  End Sub
  Public Shared Function get_cjid() As String
    Return cjid
  End Function
  Public Shared Sub set_usage(ByVal usg As String)
    usage = usg
  End Sub
  Public Shared Function get_usage() As String
    Return usage
  End Function
  Public Shared Sub set_location(ByVal loc As String)
    location = loc
  End Sub
  Public Shared Function get_location() As String
    Return location
  End Function

  Public Shared Sub set_port(ByVal ptn As Integer)
    active_port = ptn
  End Sub
  Public Shared Function get_port() As Integer
    Return active_port
  End Function
  Public Shared Sub reset_end_reservation()
    wp_end_reservation = 0
  End Sub
  Public Shared Sub set_end_reservation()
    wp_end_reservation = 1
  End Sub
  Public Shared Function get_end_reservation() As Integer
    Return (wp_end_reservation)
  End Function

  Public Shared Sub set_control_mode(ByVal mode As Integer)
    control_mode = mode
  End Sub
  Public Shared Function get_control_mode() As Integer
    Return (control_mode)
  End Function
  Public Shared Sub set_access_mode(ByVal mode As Integer)
    access_mode = mode
  End Sub
  Public Shared Function get_access_mode() As Integer
    Return (access_mode)
  End Function
  ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
  Public Shared Sub set_load_state(ByVal st As Integer)
    load_state = st
  End Sub
  Public Shared Sub set_proc_state(ByVal st As Integer)
    proc_state = st
  End Sub
  Public Shared Sub set_unload_state(ByVal st As Integer)
    unload_state = st
  End Sub
  Public Shared Sub set_monitor_state(ByVal st As Integer)
    monitor_state = st
  End Sub

  Public Shared Function get_load_state() As Integer
    Return (load_state)
  End Function
  Public Shared Function get_proc_state() As Integer
    Return (proc_state)
  End Function
  Public Shared Function get_unload_state() As Integer
    Return (unload_state)
  End Function
  Public Shared Function get_monitor_state() As Integer
    Return (monitor_state)
  End Function

  ''' <summary>
  ''' Sets all four states to SOPE_INACTIVE (-1), a value below every step value and every idle
  ''' value.
  ''' </summary>
  Public Shared Sub init_WP_state()
    set_load_state(SOPE_INACTIVE)
    set_proc_state(SOPE_INACTIVE)
    set_unload_state(SOPE_INACTIVE)
    set_monitor_state(SOPE_INACTIVE)
  End Sub

  ''' <summary>
  ''' send_wp_msg copies this structure into unmanaged memory and wait_msg reads it back. The field
  ''' order and types fix the layout of that block, so both sides must use this same structure.
  ''' </summary>
  Public Structure DSH_WP_MSG
    Public code As Integer
    Public end_status As Integer
    Public para1 As Integer
    Public para2 As IntPtr
    Public para3 As IntPtr
  End Structure

  ''' <summary>
  ''' Allocates a CoTaskMem block sized to DSH_WP_MSG and copies the message into it. Ownership of
  ''' the block passes to whoever dequeues it, and that consumer must free it with FreeCoTaskMem.
  ''' </summary>
  Public Shared Sub send_wp_msg(ByVal attr As Integer, ByVal code As Integer, ByVal end_status As Integer, ByVal para1 As Integer, _
                            ByVal para2 As IntPtr, ByVal para3 As IntPtr)
    Dim msg_ptr As IntPtr
    Dim s_msg As DSH_WP_MSG

    s_msg = New DSH_WP_MSG()
    s_msg.code = code
    s_msg.end_status = end_status
    s_msg.para1 = para1
    s_msg.para2 = para2
    s_msg.para3 = para3
    msg_ptr = Runtime.InteropServices.Marshal.AllocCoTaskMem(Runtime.InteropServices.Marshal.SizeOf(s_msg))
    ' False is passed because the block was just allocated and holds no earlier structure that
    ' would need releasing.
    Runtime.InteropServices.Marshal.StructureToPtr(s_msg, msg_ptr, False)

    ' Only the three ATTR values route the pointer. The matching worker object must already be
    ' assigned. The pointer is enqueued before trigEvent is set, so the woken worker finds the
    ' message already in its queue.
    Select Case attr
      Case ATTR_LOAD
        wp_load.msg_queue.Enqueue(msg_ptr)
        wp_load.trigEvent.Set()
      Case ATTR_PROC
        wp_proc.msg_queue.Enqueue(msg_ptr)
        wp_proc.trigEvent.Set()
      Case ATTR_UNLOAD
        wp_unload.msg_queue.Enqueue(msg_ptr)
        wp_unload.trigEvent.Set()
    End Select
  End Sub

  ''' <summary>
  ''' The engine is asked for jobs until it returns a positive count. After that, job_setup_flag is
  ''' 1 and later calls return the cached job_count without asking again. A zero or negative count
  ''' is logged and shown in a message box. In that case the flag stays 0, so the next call tries
  ''' again, and the count is still returned to the caller.
  ''' </summary>
  Public Shared Function setup_job_info() As Integer
    If (job_setup_flag = 0) Then
      ' We just need one job now
    job_count = dsh_job_list.JOB_set_info_on_engine(1)
    If (job_count <= 0) Then
    formMain.fm.OutLog(" !! job_count = " + job_count.ToString)
    System.Windows.Forms.MessageBox.Show("  !! Host WP Simulation - ** No Job available **")
    Else
      job_setup_flag = 1
    End If

    End If
    Return job_count
  End Function

End Class
