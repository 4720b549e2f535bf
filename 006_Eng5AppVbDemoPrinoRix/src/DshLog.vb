' Sends each log string to the window set by init_log as ANSI task memory in a WM_log message,
' freeing it after the send; output is skipped while dbg is 0 or no handle is set.
Imports System.Runtime.InteropServices

Public Class DshLog
    Private Shared h As IntPtr
    Private Shared syncObject As New Object()

    Public Shared dbg As Integer = 1
    Public Shared dbg_N As Integer = 0


    Shared Sub init_log(ByVal logform_handle As IntPtr)
        h = logform_handle
    End Sub

    Shared Sub log(ByVal str As String)
        If dbg = 0 Then Return
        If h = IntPtr.Zero Then Return
        Try
            Dim ptr As IntPtr = Marshal.StringToCoTaskMemAnsi(str)
            WinAPI.SendMessage(h, wm_msg.WM_log, ptr, 0)
            Marshal.FreeCoTaskMem(ptr)
        Finally
        End Try
    End Sub

End Class
