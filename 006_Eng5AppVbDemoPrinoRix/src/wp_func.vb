' Polls a worker queue every 10 ms until a message arrives or abort_flag becomes nonzero. It then
' copies out the block that send_wp_msg allocated and frees it.
Imports System.Threading

Public Class wp_func
  Public Shared Function wait_msg(ByRef abort_flag As Integer, ByRef msg_queue As Queue, ByRef wp_info As DshWpInfo.DSH_WP_MSG) As Integer
    Dim msg_ptr As IntPtr = Nothing

    While (abort_flag = 0)
      If (msg_queue.Count > 0) Then
        Exit While
      End If
      Threading.Thread.Sleep(10)
    End While

    If (msg_queue.Count > 0) Then
      msg_ptr = CType(msg_queue.Dequeue(), IntPtr)
    End If
    ' Abort takes priority: any message already dequeued is freed unread, and the call returns -1.
    If (abort_flag <> 0) Then
      Runtime.InteropServices.Marshal.FreeCoTaskMem(msg_ptr)
      Return -1
    End If

    wp_info = CType(Runtime.InteropServices.Marshal.PtrToStructure(msg_ptr, GetType(DshWpInfo.DSH_WP_MSG)), DshWpInfo.DSH_WP_MSG)
    Runtime.InteropServices.Marshal.FreeCoTaskMem(msg_ptr)
    Return (0)
  End Function

End Class
