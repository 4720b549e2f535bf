''' <summary>
''' Maps incoming event ids to state changes for three separate stages (load, proc, unload), each
''' with its own table, active flag and current state kept in DshWpInfo. The setup routines fill the
''' tables and must run before any scan, since a table left zeroed has ceid 0 in row 0 and its scan
''' then consumes nothing. Each scan returns 0 while its stage's active flag is 0. Otherwise it
''' looks for a row matching both the event id and the current state, applies that row's next_state
''' and returns 1.
''' </summary>
Public Class WP_MSG
'
' One-shot transitions.
'
Public Structure TCE_WP_TAB
	''' <summary>
	''' Event id compared with the scan argument; 0 ends a table, so 0 can never be a real entry.
	''' </summary>
	Dim ceid As UInteger
	''' <summary>
	''' The row applies only while the stage's current state equals this value.
	''' </summary>
	Dim state As Integer
	Dim sub_state As Integer
	''' <summary>
	''' A next_state of -1 leaves the state unchanged. sub_state is never read by the scan
	''' functions.
	''' </summary>
	Dim next_state As Integer
End Structure
'
' Generic commands XLOAD, XPROC and XUNLOAD
'
Public Const XLOAD As Integer = 1
Public Const XPROC As Integer = 2
Public Const XUNLOAD As Integer = 3
'
Public Shared load_ce_wp_tab(63) As TCE_WP_TAB
Public Shared proc_ce_wp_tab(63) As TCE_WP_TAB
Public Shared unload_ce_wp_tab(63) As TCE_WP_TAB
'
' Returns 0 if not consumed.
'
Public Shared Function scan_ce_for_load(ceid As UInteger) As Integer
Dim i As Integer
Dim load_state As Integer

	If( WpLoad.active_flag = 0 ) Then
		Return 0
	End If

	' The state is read once before the loop, so a transition made by one row cannot trigger
	' another row in the same call.
	load_state = DshWpInfo.get_load_state()

	i = 0
	' The scan stops at the first ceid of 0, so later rows are ignored.
	While( load_ce_wp_tab(i).ceid <> 0 )
		If( load_ce_wp_tab(i).ceid = ceid AndAlso load_state = load_ce_wp_tab(i).state ) Then
			If( load_ce_wp_tab(i).next_state <> -1 ) Then
				DshWpInfo.set_load_state(load_ce_wp_tab(i).next_state)
			End If
			Return 1
		End If
		i = i + 1
	End While
	Return 0
End Function
'
Public Shared Function scan_ce_for_proc(ceid As UInteger) As Integer
Dim i As Integer
Dim proc_state As Integer

	If WpProc.active_flag = 0 Then
		Return 0
	End If

	proc_state = DshWpInfo.get_proc_state()

	i = 0
	' Example: in proc state 11, 15809 returns 1 and leaves the state at 11, while 15810 moves it
	' to 12.
	While( proc_ce_wp_tab(i).ceid <> 0 )
		If( proc_ce_wp_tab(i).ceid = ceid AndAlso proc_state = proc_ce_wp_tab(i).state ) Then
			If( proc_ce_wp_tab(i).next_state <> -1 ) Then
				DshWpInfo.set_proc_state(proc_ce_wp_tab(i).next_state)
			End If
			Return 1
		End If
		i = i + 1
	End While
		Return 0
End Function
'
Public Shared Function scan_ce_for_unload(ceid As UInteger) As Integer
Dim i As Integer = 0
Dim unload_state As Integer

	If( WpUnload.active_flag = 0 ) Then
		Return 0
	End If

	' Unload keeps its own state, separate from the load and proc states.
	unload_state = DshWpInfo.get_unload_state()

	i = 0
	While( unload_ce_wp_tab(i).ceid <> 0 )
		If( unload_ce_wp_tab(i).ceid = ceid AndAlso unload_state = unload_ce_wp_tab(i).state ) Then
			If( unload_ce_wp_tab(i).next_state <> -1 ) Then
				DshWpInfo.set_unload_state(unload_ce_wp_tab(i).next_state)
			End If
			Return 1
		End If
		i = i + 1
	End While
	Return 0
End Function
'
Public Shared Sub setup_load_ce_wp_tab()
Dim i As Integer
'
	i = 0
	' Load begins at state 100: 15792 moves it to 1, then 15793 moves it to 2.
	load_ce_wp_tab(i).ceid = 15792
	load_ce_wp_tab(i).state = 100
	load_ce_wp_tab(i).sub_state = -1
	load_ce_wp_tab(i).next_state = 1
'
	i = i + 1
	load_ce_wp_tab(i).ceid = 15793
	load_ce_wp_tab(i).state = 1
	load_ce_wp_tab(i).sub_state = -1
	load_ce_wp_tab(i).next_state = 2
'
	i = i + 1
	' 15794 appears for states 3, 2, 7 and 6. In state 2 it moves to 3, in state 6 to 7, and in
	' states 3 and 7 it is consumed without moving.
	load_ce_wp_tab(i).ceid = 15794
	load_ce_wp_tab(i).state = 3
	load_ce_wp_tab(i).sub_state = -1
	load_ce_wp_tab(i).next_state = -1
'
	i = i + 1
	load_ce_wp_tab(i).ceid = 15794
	load_ce_wp_tab(i).state = 2
	load_ce_wp_tab(i).sub_state = -1
	load_ce_wp_tab(i).next_state = 3
'
	i = i + 1
	load_ce_wp_tab(i).ceid = 15794
	load_ce_wp_tab(i).state = 7
	load_ce_wp_tab(i).sub_state = -1
	load_ce_wp_tab(i).next_state = -1
'
	i = i + 1
	load_ce_wp_tab(i).ceid = 15795
	load_ce_wp_tab(i).state = 4
	load_ce_wp_tab(i).sub_state = -1
	load_ce_wp_tab(i).next_state = 5
'
	i = i + 1
	' In state 4, 15795 or 15800 moves to 5, while 15796 is consumed and stays at 4.
	load_ce_wp_tab(i).ceid = 15796
	load_ce_wp_tab(i).state = 4
	load_ce_wp_tab(i).sub_state = -1
	load_ce_wp_tab(i).next_state = -1
'
	i = i + 1
	load_ce_wp_tab(i).ceid = 15800
	load_ce_wp_tab(i).state = 4
	load_ce_wp_tab(i).sub_state = -1
	load_ce_wp_tab(i).next_state = 5
'
	i = i + 1
	load_ce_wp_tab(i).ceid = 15797
	load_ce_wp_tab(i).state = 5
	load_ce_wp_tab(i).sub_state = -1
	load_ce_wp_tab(i).next_state = 6
'
	i = i + 1
	load_ce_wp_tab(i).ceid = 15794
	load_ce_wp_tab(i).state = 6
	load_ce_wp_tab(i).sub_state = -1
	load_ce_wp_tab(i).next_state = 7
'
	i = i + 1
	load_ce_wp_tab(i).ceid = 15798
	load_ce_wp_tab(i).state = 7
	load_ce_wp_tab(i).sub_state = -1
	load_ce_wp_tab(i).next_state = 8
'
	i = i + 1
	' Terminator row; only ceid is written, because the scans read nothing else from it.
	load_ce_wp_tab(i).ceid = 0
End Sub
'
Public Shared Sub setup_proc_ce_wp_tab()
Dim i As Integer
'
	i = 0
	' Rows for states 10, 11 and 13 with next_state -1 consume their event but leave the state as
	' it is.
	proc_ce_wp_tab(i).ceid = 15801
	proc_ce_wp_tab(i).state = 10
	proc_ce_wp_tab(i).sub_state = -1
	proc_ce_wp_tab(i).next_state = -1
'
	i = i + 1
	proc_ce_wp_tab(i).ceid = 15809
	proc_ce_wp_tab(i).state = 11
	proc_ce_wp_tab(i).sub_state = -1
	proc_ce_wp_tab(i).next_state = -1
'
	i = i + 1
	proc_ce_wp_tab(i).ceid = 15810
	proc_ce_wp_tab(i).state = 11
	proc_ce_wp_tab(i).sub_state = -1
	proc_ce_wp_tab(i).next_state = 12
'
	i = i + 1
	proc_ce_wp_tab(i).ceid = 15817
	proc_ce_wp_tab(i).state = 13
	proc_ce_wp_tab(i).sub_state = -1
	proc_ce_wp_tab(i).next_state = -1
'
	i = i + 1
	' next_state equals state, so 15825 is consumed on every repeat while in state 14.
	proc_ce_wp_tab(i).ceid = 15825
	proc_ce_wp_tab(i).state = 14
	proc_ce_wp_tab(i).sub_state = -1
	proc_ce_wp_tab(i).next_state = 14
'
	i = i + 1
	proc_ce_wp_tab(i).ceid = 15826
	proc_ce_wp_tab(i).state = 14
	proc_ce_wp_tab(i).sub_state = -1
	proc_ce_wp_tab(i).next_state = 15
'
	i = i + 1
	proc_ce_wp_tab(i).ceid = 15827
	proc_ce_wp_tab(i).state = 15
	proc_ce_wp_tab(i).sub_state = -1
	proc_ce_wp_tab(i).next_state = 16
'
	i = i + 1
	proc_ce_wp_tab(i).ceid = 0
End Sub
'
Public Shared Sub setup_unload_ce_wp_tab()
Dim i As Integer
	i = 0
	' Unload begins at state 102: 15828 moves it to 17, 15792 to 18 and 15861 to 19.
	unload_ce_wp_tab(i).ceid = 15828
	unload_ce_wp_tab(i).state = 102
	unload_ce_wp_tab(i).sub_state = -1
	unload_ce_wp_tab(i).next_state = 17
'
	i = i + 1
	' 15792 is also the first load event. Which row applies depends on the table scanned and its
	' current state.
	unload_ce_wp_tab(i).ceid = 15792 ' RemoteOp 1
	unload_ce_wp_tab(i).state = 17
	unload_ce_wp_tab(i).sub_state = -1
	unload_ce_wp_tab(i).next_state = 18
'
	i = i + 1
	unload_ce_wp_tab(i).ceid = 15861 ' Foup Removed
	unload_ce_wp_tab(i).state = 18
	unload_ce_wp_tab(i).sub_state = -1
	unload_ce_wp_tab(i).next_state = 19
'
	i = i + 1
	' Terminator row that ends the unload scan after three rows.
	unload_ce_wp_tab(i).ceid = 0
End Sub
End Class
