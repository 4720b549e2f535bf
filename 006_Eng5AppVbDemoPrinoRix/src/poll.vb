' Moves host messages from the CYVADOR callback onto a worker thread and routes each one to a
' per-message handler. start_poll starts poll_thread and then installs poll_event_handler as
' CYVADOR.MsgPassReq.ev_handler. The handler copies each message, with its data buffer, into
' unmanaged memory and queues a pointer to it in the shared mlist under a lock. poll_thread takes
' entries from mlist, rebuilds the structures, calls do_poll_msg_proc for the stream/function
' pair, and then frees all three blocks the handler allocated. stop_poll sets abort_flag, and the
' loop checks it before each entry.
Imports System.Runtime.InteropServices

Public Class poll

    '-------------------------------------------------------------------------------
    ' poll messages structure
    '-------------------------------------------------------------------------------
    Structure POLL_MSG
        Dim eqid As Integer
        ''' <summary>
        ''' Transaction id of the incoming message; handlers pass it to SendResponse so the reply
        ''' matches this request.
        ''' </summary>
        Dim trid As UInt32
        ''' <summary>
        ''' Points to an unmanaged DSHMSG copy made in poll_event_handler, with its own data buffer;
        ''' poll_thread frees both once the message has been handled.
        ''' </summary>
        Dim mmsg As IntPtr
    End Structure

    '-------------------------------------------------------------------------------
    ' Externals
    '-------------------------------------------------------------------------------
    Public fm As formMain = formMain.fm

    '-------------------------------------------------------------------------------
    ' globals
    '-------------------------------------------------------------------------------
    Dim thread As Threading.Thread
    ''' <summary>
    ''' Shared flag checked at the top of each poll_thread pass: 0 keeps the loop running and any
    ''' other value ends it.
    ''' </summary>
    Shared abort_flag As Integer = 0
    ''' <summary>
    ''' Pending POLL_MSG pointers in arrival order; 128 is only the starting capacity. Enqueue and
    ''' Dequeue both lock on this object.
    ''' </summary>
    Public Shared mlist As New Queue(128)
    ''' <summary>
    ''' The delegate is kept in a shared field so start_poll can install this same instance as the
    ''' engine's event handler.
    ''' </summary>
    Public Shared poll_event As CYVADOR.class_CALLBACK.DshMsgPollEventHandler = AddressOf poll_event_handler

    ''' <summary>
    ''' Resets the stop flag before starting the worker, then installs the handler; messages
    ''' arriving before the last line runs are not queued here.
    ''' </summary>
    Public Sub start_poll()
        abort_flag = 0
        thread = New Threading.Thread(AddressOf poll_thread)
        thread.Start()

        CYVADOR.MsgPassReq.ev_handler = poll_event
    End Sub

    ''' <summary>
    ''' Only raises the flag; the worker finishes the message it is handling and leaves the loop on
    ''' its next check.
    ''' </summary>
    Public Sub stop_poll()
        abort_flag = 1
    End Sub

    ':--------------------------------------------------------------------
    Private Shared Sub poll_event_handler(ByVal trid As UInt32, ByRef mmsg As CYVADOR.DSHMSG)
        ' Builds a self-contained copy of the message that the worker thread can use after this
        ' callback returns: one block for POLL_MSG, one for the DSHMSG and one for its data.
        Dim msg As POLL_MSG = New POLL_MSG
        Dim pmsg As IntPtr = Marshal.AllocCoTaskMem(Marshal.SizeOf(msg))
        Dim pmmsg As IntPtr = Marshal.AllocCoTaskMem(Marshal.SizeOf(mmsg))
        Dim wk As CYVADOR.DSHMSG = mmsg

        If mmsg.length > 0 Then
            ' Allocates one byte more than is copied; for a length of 10, 11 bytes are reserved
            ' and 10 are filled.
            wk.buffer = Marshal.AllocCoTaskMem(mmsg.length + 1)
            Call WinAPI.CopyMemory(wk.buffer, mmsg.buffer, mmsg.length)
        Else
            ' An empty message gets a zero buffer, which poll_thread checks before freeing.
            wk.buffer = IntPtr.Zero
        End If

        msg.trid = trid
        ' False because pmmsg is fresh memory with no earlier structure to release.
        Marshal.StructureToPtr(wk, pmmsg, False)
        msg.mmsg = pmmsg
        Marshal.StructureToPtr(msg, pmsg, False)
        ' Shares this lock with the Dequeue in poll_thread, so the callback and the worker never
        ' change the queue at the same time.
        SyncLock mlist
            mlist.Enqueue(pmsg)
        End SyncLock
    End Sub
    '--------------------------------------------------------------------

    Private Sub poll_thread()
        While abort_flag = 0
            ' When the queue is empty the thread sleeps 10 ms and checks again, so a new message
            ' waits at most about one sleep before it is picked up.
            If mlist.Count = 0 Then
                Threading.Thread.Sleep(10)
                Continue While
            Else
                Dim pmsg As IntPtr
                SyncLock mlist
                    pmsg = mlist.Dequeue()
                End SyncLock
                ' Reverses the marshalling done in poll_event_handler: first the wrapper, then the
                ' DSHMSG it points to.
                Dim msg As POLL_MSG = Marshal.PtrToStructure(pmsg, GetType(POLL_MSG))
                Dim mmsg As CYVADOR.DSHMSG = Marshal.PtrToStructure(msg.mmsg, GetType(CYVADOR.DSHMSG))

                ' Handlers run one at a time on this thread in queue order, so a slow handler
                ' delays every later message.
                Call do_poll_msg_proc(msg.trid, mmsg)

                '-------------------------------------------------------------------------------
                ' Clear
                '-------------------------------------------------------------------------------
                If mmsg.buffer <> IntPtr.Zero Then Marshal.FreeCoTaskMem(mmsg.buffer)

                ' Frees the DSHMSG block and then the wrapper; msg.mmsg was already read into a
                ' managed copy, so freeing pmsg last is fine.
                Marshal.FreeCoTaskMem(msg.mmsg)
                Marshal.FreeCoTaskMem(pmsg)
            End If
        End While

    End Sub

    '-------------------------------------------------------------------------------
    ' Specify message process
    '-------------------------------------------------------------------------------
    Private Sub do_poll_msg_proc(ByVal trid As UInt32, ByRef mmsg As CYVADOR.DSHMSG)
        ' Routes in two steps, first by stream and then by function. For example, S2F41 goes to
        ' s2f41_proc.s2f41. Pairs with an empty Case, and pairs not listed at all, get only the
        ' log line below.
        Dim s As Integer = mmsg.stream
        Dim f As Integer = mmsg.function
        DshLog.log("-----> S" & s.ToString & "F" & f.ToString & " trid = " & trid.ToString & "----" & vbLf)

        Select Case s
            Case 1
                Select Case f
                    Case 15
                        Call s1f15_proc.s1f15(trid, mmsg)
                    Case 16
                    Case 17
                        Call s1f17_proc.s1f17(trid, mmsg)
                End Select

            Case 2

                Select Case f
                    Case 17
                        Call s2f17_proc.s2f17(trid, mmsg)
                    Case 18, 19, 20, 21, 22, 24, 25, 26, 27, 28, 29, 30, 31, 32, 33, 34, 35, 36, 37, 38, 39, 40, 42, 44, 46, 47, 48
                    Case 49
                        Call s2f49_proc.s2f49(trid, mmsg)
                    Case 23
                        Call s2f23_proc.s2f23(trid, mmsg)
                    Case 41
                        Call s2f41_proc.s2f41(trid, mmsg)
                    Case 43
                        Call s2f43_proc.s2f43(trid, mmsg)
                    Case 45
                        Call s2f45_proc.s2f45(trid, mmsg)
                End Select

            Case 3

                Select Case f
                    Case 17
                        Call s3f17_proc.s3f17(trid, mmsg)
                    Case 18, 19, 20, 21, 22, 24, 26, 28, 29, 30, 31, 32, 33, 34
                    Case 35
                        Call s3f35_proc.s3f35(trid, mmsg)
                    Case 23
                        Call s3f23_proc.s3f23(trid, mmsg)
                    Case 25
                        Call s3f25_proc.s3f25(trid, mmsg)
                    Case 27
                        Call s3f27_proc.s3f27(trid, mmsg)
                End Select

            Case 5
                Select Case f
                    Case 1
                        Call s5f1_proc.s5f1(trid, mmsg)
                End Select

            Case 6
                Select Case f
                    Case 1
                        Call s6f1_proc.s6f1(trid, mmsg)
                    Case 11
                        Call s6f11_proc.s6f11(trid, mmsg)
                    Case 13
                        Call s6f13_proc.s6f13(trid, mmsg)
                End Select

            Case 7
                Select Case f
                    Case 27
                        Call s7f27_proc.s7f27(trid, mmsg)
                    Case 1
                        Call s7f1_proc.s7f1(trid, mmsg)
                    Case 3
                        Call s7f3_proc.s7f3(trid, mmsg)
                    Case 5
                        Call s7f5_proc.s7f5(trid, mmsg)
                    Case 23
                        Call s7f23_proc.s7f23(trid, mmsg)
                    Case 25
                        Call s7f25_proc.s7f25(trid, mmsg)
                    Case 29
                        Call class_S7F29_proc.s7f29(trid, mmsg)
                    Case 2, 4, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 24, 26
                End Select

            Case 10
                Select Case f
                    Case 1
                        Call s10f1_proc.s10f1(trid, mmsg)
                    Case 3
                        Call s10f3_proc.s10f3(trid, mmsg)
                    Case 2, 4
                    Case 5
                        Call s10f5_proc.s10f5(trid, mmsg)
                End Select

            Case 14
                Select Case f
                    Case 9
                        Call s14f9_proc.s14f9(trid, mmsg)
                    Case 10, 12, 13, 14, 15, 16, 17, 18
                    Case 11
                        Call s14f11_proc.s14f11(trid, mmsg)
                    Case 19
                        Call s14f19_proc.s14f19(trid, mmsg)
                    Case 21
                        Call s14f21_proc.s14f21(trid, mmsg)
                End Select

            Case 15
                Select Case f
                    Case 3
                        Call s15f3_proc.s15f3(trid, mmsg)
                    Case 5
                        Call s15f5_proc.s15f5(trid, mmsg)
                    Case 13
                        Call s15f13_proc.s15f13(trid, mmsg)
                    Case 17
                        Call s15f17_proc.s15f17(trid, mmsg)
                End Select

            Case 16
                Select Case f
                    Case 5
                        Call s16f5_proc.s16f5(trid, mmsg)
                    Case 11
                        Call s16f11_proc.s16f11(trid, mmsg)
                    Case 15
                        Call s16f15_proc.s16f15(trid, mmsg)
                    Case 17
                        Call s16f17_proc.s16f17(trid, mmsg)
                    Case 27
                        Call s16f27_proc.s16f27(trid, mmsg)
                End Select

        End Select
    End Sub

    ''' <summary>
    ''' Sends text to the main form's log with a line feed added, unlike DshLog used in
    ''' do_poll_msg_proc.
    ''' </summary>
    Private Sub OutLog(ByVal str As String)
        formMain.fm.OutLog(str & vbLf)
    End Sub
End Class
