' Registers the SECS-II stream/function pairs the program handles by calling
' class_TPRI_PASS.set_stream_func once per pair. The caller's comm_side picks one of two sets (1
' versus any other value), and then seven pairs common to both sides are registered. Every pair
' listed has an odd function number, which SECS-II uses for primary messages. The first
' registration that reports failure stops the sequence and makes the function return 1.
Imports CYVADOR

Public Class SECS2_MsgReg
    Public eng_class As class_TPRI_PASS

    ''' <summary>
    ''' Returns 0 when all registrations succeed and 1 at the first failure; pairs registered before
    ''' the failing one are not undone here. With comm_side = 1 this makes 23 + 7 = 30 calls, and
    ''' with any other value 8 + 7 = 15.
    ''' </summary>
    Public Shared Function set_SECS2_msg(comm_side As Integer) As Integer
        Dim ei As Integer = 0
        If comm_side = 1 Then
            ' A True result from set_stream_func counts as failure and jumps to a_err, skipping
            ' every remaining pair.
            If class_TPRI_PASS.set_stream_func(1, 15) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(1, 17) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(2, 17) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(2, 23) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(2, 41) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(2, 43) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(2, 45) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(2, 49) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(3, 17) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(3, 23) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(3, 25) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(3, 27) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(3, 35) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(10, 3) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(10, 5) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(14, 9) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(14, 11) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(14, 19) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(16, 5) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(16, 11) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(16, 15) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(16, 17) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(16, 27) Then GoTo a_err
        Else
            If class_TPRI_PASS.set_stream_func(5, 1) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(6, 1) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(6, 11) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(6, 13) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(7, 27) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(7, 29) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(10, 1) Then GoTo a_err
            If class_TPRI_PASS.set_stream_func(14, 21) Then GoTo a_err
        End If
        ' Common pairs, reached from either branch.
        If class_TPRI_PASS.set_stream_func(7, 1) Then GoTo a_err
        If class_TPRI_PASS.set_stream_func(7, 3) Then GoTo a_err
        If class_TPRI_PASS.set_stream_func(7, 5) Then GoTo a_err
        If class_TPRI_PASS.set_stream_func(7, 23) Then GoTo a_err
        If class_TPRI_PASS.set_stream_func(15, 3) Then GoTo a_err
        If class_TPRI_PASS.set_stream_func(15, 5) Then GoTo a_err
        If class_TPRI_PASS.set_stream_func(15, 13) Then GoTo a_err
a_valid:
        Return 0
a_err:
        Return 1
    End Function

End Class
