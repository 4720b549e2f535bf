Imports System.Runtime.InteropServices

''' <summary>
''' windows API 宣言
''' </summary>
Public Class WinAPI

    ''' <summary>
    ''' windows message を送信する関数
    ''' </summary>
    ''' <param name="hWnd">ウインドウハンドル</param>
    ''' <param name="msg">メッセージ ID</param>
    ''' <param name="wp">第3引数</param>
    ''' <param name="lp">第4引数</param>
    <DllImport("USER32.dll")>
    Overloads Public Shared Function SendMessage(ByVal hWnd As IntPtr,
               ByVal msg As Integer, ByVal wp As Integer, ByVal lp As Integer) As IntPtr
    End Function
    ''' <summary>
    ''' These overloads differ only in which of wp and lp is IntPtr. An Integer argument is always
    ''' passed as 32 bits, so a handle or pointer must go through an IntPtr parameter to keep its
    ''' full width in a 64-bit process.
    ''' </summary>
    <DllImport("USER32.dll")>
    Overloads Public Shared Function SendMessage(ByVal hWnd As IntPtr,
               ByVal msg As Integer, ByVal wp As IntPtr, ByVal lp As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Use this form when lp carries a pointer and wp a plain number.
    ''' </summary>
    <DllImport("USER32.dll")>
    Overloads Public Shared Function SendMessage(ByVal hWnd As IntPtr,
               ByVal msg As Integer, ByVal wp As Integer, ByVal lp As IntPtr) As IntPtr
    End Function
    ''' <summary>
    ''' Use this form when both wp and lp carry handles or pointers.
    ''' </summary>
    <DllImport("USER32.dll")>
    Overloads Public Shared Function SendMessage(ByVal hWnd As IntPtr,
               ByVal msg As Integer, ByVal wp As IntPtr, ByVal lp As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Mutexhandleを生成する（server版)
    ''' </summary>
    ''' <param name="name">Mutexの名称として指定するbyte[]</param>
    ''' <returns>生成されたmutexのハンドル値</returns>
    Overloads Public Declare Function CreateMutex Lib "kernel32.dll" (ByVal attr As IntPtr, ByVal own As Boolean, ByVal name As Byte()) As IntPtr
    ''' <summary>
    ''' Mutexhandleを生成する(client版)
    ''' </summary>
    ''' <param name="name">Mutexの名称として指定する文字列(String)</param>
    ''' <returns>生成されたmutexのハンドル値</returns>
    Overloads Public Declare Function CreateMutex Lib "kernel32.dll" (ByVal attr As IntPtr, ByVal own As Boolean, ByVal name As String) As IntPtr

    ''' <summary>
    ''' Passing IntPtr.Zero as evt_name creates an unnamed event. With man_reset True, the event
    ''' stays signaled until ResetEvent is called. A zero return means creation failed.
    ''' </summary>
    Public Declare Function CreateEvent Lib "kernel32.dll" (
        ByVal security As Integer,
        ByVal man_reset As Boolean,
        ByVal init_state As Boolean,
        ByVal evt_name As IntPtr) As IntPtr

    ''' <summary>
    ''' イベントをセットし、スレッド実行ロックを解除する
    ''' </summary>
    ''' <param name="hevent">イベントハンドル</param>
    ''' <returns>処理結果 true:セットした false:失敗した</returns>
    Public Declare Function SetEvent Lib "kernel32.dll" (ByVal hevent As IntPtr) As Boolean


    ''' <summary>
    ''' イベントをリセットしスレッド実行ロックする
    ''' </summary>
    ''' <param name="hevent">イベントハンドル</param>
    ''' <returns>処理結果 true:リセットした false:失敗した</returns>
    Public Declare Function ResetEvent Lib "kernel32.dll" (ByVal hevent As IntPtr) As Boolean

    ''' <summary>
    ''' windows API WaitForSingleObject()
    ''' </summary>
    ''' <param name="h">イベントハンドル</param>
    ''' <param name="t">タイムアウト時間(msec)</param>
    Public Declare Function WaitForSingleObject Lib "kernel32.dll" (ByVal h As IntPtr, ByVal t As UInt32) As UInt32

    ''' <summary>
    ''' windows API ReleaseMutex()
    ''' </summary>
    ''' <param name="h">mutex handle</param>
    Public Declare Sub ReleaseMutex Lib "kernel32.dll" (ByVal h As IntPtr)

    ''' <summary>
    ''' windows API CloseHandle()
    ''' </summary>
    ''' <param name="h">クローズするハンドル</param>
    ''' <returns>処理結果 [true:成功] [false:失敗]</returns>
    Public Declare Function CloseHandle Lib "kernel32.dll" (ByVal h As IntPtr) As Boolean

    ''' <summary>
    ''' メッセージを取り出す API GetLastError()
    ''' </summary>
    ''' <returns>エラーコード</returns>
    Public Declare Function GetLastError Lib "kernel32.dll" () As Integer

    ''' <summary>
    ''' windows API
    ''' メモリをコピーするための API
    ''' </summary>
    ''' <param name="outDest">コピー先バッファ ByVal オブジェクトでないと動作しない</param>
    ''' <param name="inSrc">コピー元バッファ</param>
    ''' <param name="inNumOfBytes">コピーするデータ長</param>
    ''' <remarks>byte 型配列からコピーする場合
    ''' BytesToStruct で使用し byte配列から構造体に変換するために使用するウインドウズ関数です
    ''' outDest は 
    ''' TStruct st = new TStruct() で領域を確保した構造体オブジェクトでなくてはなりません
    ''' inSrc は byte[array] オブジェクトでなくてはなりません
    ''' inNumOfBytes = Marshal.SizeOf(st) を使用して構造体オブジェクトのoutDest用バッファサイズを取得します
    ''' </remarks>
    Public Declare Sub CopyMemory Lib "Kernel32.Dll" Alias "RtlMoveMemory" (ByVal outDest As IntPtr, ByVal inSrc As IntPtr, ByVal inNumOfBytes As UInt32)

End Class


''' <summary>
''' windows message 定数クラス
''' </summary>
Public Class wm_msg
    ''' <summary>
    ''' パスを転送するためのメッセージ ID formMain_a.OnLogEvent() で使用する
    ''' </summary>
    Public Const WM_pass_info As Integer = &HBB8   ' 3000
    ''' <summary>
    ''' ログを出力するためのメッセージ ID formMain_a.OnLog() で使用する
    ''' </summary>
    Public Const WM_log As Integer = &HBB9         ' 3001
    ''' <summary>
    ''' トレースログを出力するためのメッセージ ID formMain_a.OnTraceLog() で使用する
    ''' </summary>
    Public Const WM_trace_log As Integer = &HBBA          ' 3002
    ''' <summary>
    ''' HSMS コマンドのラスト確認 主にdummy　使用していない
    ''' </summary>
    Public Const WM_hsms_state As Integer = &HBBB          ' 3003
    ''' <summary>
    ''' S1F13 送信後 S1F14 ACK 確認
    ''' </summary>
    Public Const WM_comm_state As Integer = &HBBC          ' 3004
    ''' <summary>
    ''' formMain_a.watch_ces() で確認した COLOR_OBJ_SEND_END　ONビット数をログ出力する
    ''' </summary>
    Public Const WM_s6f11_count As Integer = &HBBD         ' 3005
    ''' <summary>   
    ''' formMain_a.watch_ces() で確認した  COLOR_CES_ACTIVE ONビットを全てのCEID検索する
    ''' </summary>
    Public Const WM_bump_ceid_index As Integer = &HBBE     ' 3006
    ''' <summary>   
    ''' formMain_a.watch_als() で確認した  COLOR_ALM_SET ONビット数をログ出力する
    ''' </summary>
    Public Const WM_s5f1_count As Integer = &HBBF          ' 3007
    ''' <summary>   
    ''' formMain_a.watch_ces() で確認した  COLOR_ALM_ACTIVE ONビットを全てのALID検索する
    ''' </summary>
    Public Const WM_bump_alid_index As Integer = &HBC0     ' 3008
    ''' <summary>
    ''' The formMain_a IDs are in the WM_USER range 0x0400 to 0x7FFF, which is meant for private
    ''' window messages.
    ''' </summary>
    Public Const WM_btn As Integer = &HBC1                 ' 3009

    ''' <summary>
    ''' 3010 to 3013 report load, process and unload state and the end of a wafer.
    ''' </summary>
    Public Const WM_load_state As Integer = &HBC2   '3010
    Public Const WM_proc_state As Integer = &HBC3   '3011
    Public Const WM_unload_state As Integer = &HBC4 '3012
    Public Const WM_wp_end As Integer = &HBC5       '3013

    ''' <summary>
    ''' 3014 to 3019 have no formMain_a name.
    ''' </summary>
    Public Const WM_load_lamp As Integer = &HBCC    '3020
    Public Const WM_proc_lamp As Integer = &HBCD    '3021
    Public Const WM_unload_lamp As Integer = &HBCE  '3022

    ' 以下formMain_c 関連
    Public Const WM_init As Integer = &HBB8            '3000
    ''' <summary>
    ''' The formMain_c IDs reuse the numbers 3000 to 3022 from the formMain_a group. For example,
    ''' WM_dir and WM_log are both 3001. A message ID only has a meaning together with the window it
    ''' is sent to.
    ''' </summary>
    Public Const WM_dir As Integer = &HBB9             '3001
    Public Const WM_proc_info As Integer = &HBBA       '3002
    Public Const WM_state As Integer = &HBBB           '3003
    Public Const WM_wp_count As Integer = &HBBC        '3004
    Public Const WM_lamp_set As Integer = &HBBD        '3005
    Public Const WM_cycle_time As Integer = &HBBE      '3006
    Public Const WM_carid As Integer = &HBBF           '3007
    Public Const WM_rcpid As Integer = &HBC0           '3008
    Public Const WM_prjid As Integer = &HBC1           '3009
    Public Const WM_cjid As Integer = &HBC2             '3010
    Public Const WM_usage As Integer = &HBC3           '3011
    Public Const WM_location As Integer = &HBC4        '3012
    Public Const WM_control As Integer = &HBC5         '3013
    Public Const WM_access As Integer = &HBC6          '3014
    Public Const WM_term_msg As Integer = &HBC7        '3015
    Public Const WM_alarm As Integer = &HBC8           '3016
    ''' <summary>
    ''' 3017 has no name, so WM_refresh is 3018.
    ''' </summary>
    Public Const WM_refresh As Integer = &HBCA         '3018
    Public Const WM_dgv_tab As Integer = &HBCB         '3019

    ''' <summary>
    ''' Button IDs run without gaps from 3020 to 3029. They share values with WM_load_lamp,
    ''' WM_proc_lamp and WM_unload_lamp.
    ''' </summary>
    Public Const WM_btnLoad As Integer = &HBCC         '3020
    Public Const WM_btnLoadEnd As Integer = &HBCD      '3021
    Public Const WM_btnVerifyId As Integer = &HBCE     '3022
    Public Const WM_btnOpenFoup As Integer = &HBCF     '3023
    Public Const WM_btnSlotMap As Integer = &HBD0      '3024
    Public Const WM_btnProcStart As Integer = &HBD1     '3025
    Public Const WM_btnProcEnd As Integer = &HBD2       '3026
    Public Const WM_btnCloseFoup As Integer = &HBD3     '3027
    Public Const WM_btnUnload As Integer = &HBD4        '3028  
    Public Const WM_btnResetAll As Integer = &HBD5      '3029

    ''' <summary>
    ''' Text field IDs 3030 to 3032 follow straight after the last button ID.
    ''' </summary>
    Public Const WM_txtPt As Integer = &HBD6            '3030
    Public Const WM_txtDock As Integer = &HBD7          '3031
    Public Const WM_txtWork As Integer = &HBD8          '3032
End Class
